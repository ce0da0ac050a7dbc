Namespace AppSharedCS

    ''' <summary>
    ''' The program's folders, each ending with a separator: data (the program's own folder, read only),
    ''' Res (the user's resources, under the user's application data) and temp (under the user's temp folder).
    ''' </summary>
    Public Class AppParameterSet

        ' The folder the program's assemblies were loaded from (the same as the executable's).
        Public Shared Function GetDataFolder() As String
            Return ConSeparatore(IO.Path.GetDirectoryName(GetType(AppParameterSet).Assembly.Location))
        End Function

        Public Shared Function GetResFolder() As String
            Return Cartella(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), NomeProgramma(), "Res"))
        End Function

        Public Shared Function GetTempFolder() As String
            Return Cartella(IO.Path.Combine(IO.Path.GetTempPath(), NomeProgramma()))
        End Function

        Private Shared Function NomeProgramma() As String
            Dim entry As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
            Return If(entry Is Nothing, "CubeLib", entry.GetName().Name)
        End Function

        Private Shared Function Cartella(ByVal percorso As String) As String
            IO.Directory.CreateDirectory(percorso)
            Return ConSeparatore(percorso)
        End Function

        Private Shared Function ConSeparatore(ByVal percorso As String) As String
            If percorso.EndsWith(IO.Path.DirectorySeparatorChar) Then Return percorso
            Return percorso & IO.Path.DirectorySeparatorChar
        End Function

    End Class

End Namespace

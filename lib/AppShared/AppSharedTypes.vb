Namespace AppShared

    ' The files import AppShared and AppSharedCS together and name these classes unqualified.
    ' Nested in a module they rank below the AppSharedCS classes of the same name, so such names
    ' are not ambiguous, while AppShared.StringUtils, AppShared.NumFormat and AppShared.AngleUtils
    ' (and their Imports) still resolve, to the same shared members.
    <HideModuleName()> Public Module AppSharedTypes

        Public Class StringUtils
            Inherits AppSharedCS.StringUtils
        End Class

        Public Class NumFormat
            Inherits AppSharedCS.NumFormat
        End Class

        Public Class AngleUtils
            Inherits AppSharedCS.AngleUtils
        End Class

        ' StringUtils.estrai, StringUtils.StrEstr and FileUtils.FileReady, for the files that
        ' name them unqualified with Imports AppShared only.
        Public Function estrai(ByVal sep As String, ByVal s As String) As Integer
            Return AppSharedCS.StringUtils.estrai(sep, s)
        End Function

        Public Property StrEstr As String()
            Get
                Return AppSharedCS.StringUtils.StrEstr
            End Get
            Set(ByVal value As String())
                AppSharedCS.StringUtils.StrEstr = value
            End Set
        End Property

        Public Function FileReady(ByVal percorso As String, Optional ByVal attendi As Boolean = False) As Boolean
            Return FileUtils.FileReady(percorso, attendi)
        End Function

    End Module

End Namespace

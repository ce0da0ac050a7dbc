Namespace AppShared

    Public Class ColorMng
        ''' <summary>Palette index of the drawing background.</summary>
        Public Shared SfondoGrafica As Short = 0
    End Class

    Public Class FileUtils

        ''' <summary>
        ''' True when the file exists and can be opened exclusively (no other program is writing it).
        ''' With attendi, a locked file is tried again for up to two seconds.
        ''' </summary>
        Public Shared Function FileReady(ByVal percorso As String, Optional ByVal attendi As Boolean = False) As Boolean
            If String.IsNullOrEmpty(percorso) OrElse Not IO.File.Exists(percorso) Then Return False
            Dim tentativi As Integer = If(attendi, 20, 1)
            For i As Integer = 1 To tentativi
                Try
                    Using IO.File.Open(percorso, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                    End Using
                    Return True
                Catch ex As IO.IOException
                    If i < tentativi Then Threading.Thread.Sleep(100)
                Catch ex As UnauthorizedAccessException
                    Return False
                End Try
            Next
            Return False
        End Function

    End Class

    Public Class GUIUtils

        ''' <summary>Sets the label's text and sizes the label to it.</summary>
        Public Shared Sub SetLabelTextAndAutoSizeIt(ByVal etichetta As Label, ByVal testo As String)
            etichetta.Text = testo
            etichetta.Size = etichetta.PreferredSize
        End Sub

    End Class

    Public Class Disposable

        ''' <summary>Folder where temporary files are made.</summary>
        Public Shared TempFilesRepository As String = IO.Path.GetTempPath()

        Public Shared Sub setTempFilesRepository(ByVal cartella As String)
            TempFilesRepository = cartella
        End Sub

    End Class

    ''' <summary>Font sizes of the cross-section and 3D wire-frame drawings.</summary>
    Public Class ModDimensioneFont
        Public Shared FontSpseudoSection As Single = 2.0F
        Public Shared Font3DFarfalla As Single = 2.0F
    End Class

    Public Class DateTimeUtils
        Public Enum DateFormatEnum
            formatDateNET = 0
            YYYYMMDD = 1
        End Enum
    End Class

End Namespace

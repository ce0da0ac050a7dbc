' Stand-in for the editor library ThEditor. ShowEditor.VisualizzaEditor shows a text file (the logs,
' lists and reports the program writes) in a plain read-only window: that much is real. The
' editors of point symbols (FrmEdSimb), line types (frmEdLine) and hatches (frmEdCampit) are not
' available in this build; frmEdLine closes as cancelled, so no line type is reloaded.
Imports CubeStubs

Namespace ThEditor

    Public Class globalVariables_ThEditor
        Public Shared ReadOnly globalVariables As New ExternalValues
    End Class

    Public Class LocalizedFileSetter
        Public Class LocalizedFileSetter
            Inherits LocalizedFileSetterBase
        End Class
    End Class

    Public Class ShowEditor
        Implements IDisposable

        Public Class VisualizzaEditorParams
            Public Filename As String
            Public Tipo As Integer
            Public PosFin As Point
            Public FinW As Integer
            Public FinH As Integer
            Public NotModal As Boolean
            Public LanguageID As Integer
        End Class

        Private mForm As Form
        Private mModale As Boolean

        ' Tipo 2 files are reports of ADDTEXT records (rito.DroneArchivioPulsanti FormattedText): the line after each
        ' ADDTEXT is the text shown.
        Public Sub VisualizzaEditor(ByVal params As VisualizzaEditorParams)
            Dim righe() As String = IO.File.ReadAllLines(params.Filename, System.Text.Encoding.Default)
            If params.Tipo = 2 Then
                Dim testi As New List(Of String)
                For i As Integer = 0 To righe.Length - 2
                    If righe(i) = "ADDTEXT" Then testi.Add(righe(i + 1))
                Next
                righe = testi.ToArray()
            End If
            Dim testo As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False,
                                           .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9.0F), .Lines = righe}
            mForm = New Form With {.Text = IO.Path.GetFileName(params.Filename), .ShowInTaskbar = False}
            mForm.Controls.Add(testo)
            If params.FinW > 0 And params.FinH > 0 Then
                mForm.StartPosition = FormStartPosition.Manual
                mForm.Location = params.PosFin
                mForm.Size = New Size(params.FinW, params.FinH)
            Else
                mForm.Size = New Size(700, 500)
            End If
            mModale = Not params.NotModal
            If mModale Then
                mForm.ShowDialog()
            Else
                mForm.Show()
            End If
        End Sub

        ' A window shown not modal stays open after the editor object is disposed.
        Public Sub Dispose() Implements IDisposable.Dispose
            If mModale Then mForm.Dispose()
        End Sub
    End Class

    Public Class FrmEdSimb
        Inherits StandInForm

        Public ThpDataDir As String
        Public ThpResDir As String
        Public ThpTempDir As String

        Public Sub New()
            MyBase.New("Editor simboli")
        End Sub
    End Class

    Public Class frmEdLine
        Inherits StandInForm

        Public ThpResDir As String
        Public ThpTempDir As String
        Public Annulla As Boolean = True ' the stand-in always cancels

        Public Sub New()
            MyBase.New("Editor tipi linea")
        End Sub
    End Class

    Public Class frmEdCampit
        Inherits StandInForm

        Public Sub New()
            MyBase.New("Editor campiture")
        End Sub
    End Class

End Namespace

Namespace ArchPunti

    ' Choice of a text file to import: the file, the field separator and whether the first line is a
    ' header. InputCosa "pregeo" offers Pregeo booklets (.dat), any other value point files.
    Public Class frmImpFileTesto
        Inherits Form

        ''' <summary>
        ''' Set by the caller before the dialog is shown. Only the exact value "pregeo" changes the
        ''' file filter in Sfoglia.
        ''' </summary>
        Public InputCosa As String
        ''' <summary>
        ''' Used as the browse dialog's starting folder, but only when the folder exists.
        ''' </summary>
        Public CartellaLavoroAttuale As String
        ''' <summary>
        ''' FileTesto, Separatore and Intestazione hold the user's choice only after the dialog ends
        ''' with OK; otherwise they keep these defaults.
        ''' </summary>
        Public FileTesto As String = ""
        Public Separatore As String = ","
        Public Intestazione As Boolean

        Private ReadOnly txtFile As New TextBox With {.Left = 10, .Top = 25, .Width = 380}
        Private ReadOnly cmbSeparatore As New ComboBox With {.Left = 10, .Top = 75, .Width = 150, .DropDownStyle = ComboBoxStyle.DropDownList}
        Private ReadOnly chkIntestazione As New CheckBox With {.Left = 180, .Top = 75, .Width = 250, .Text = "Prima riga di intestazione"}
        ''' <summary>
        ''' Kept in the same order as the combo's items (comma, semicolon, tab, space). Conferma
        ''' maps the selected index straight into this array, so the two lists must change together.
        ''' </summary>
        Private Shared ReadOnly Separatori() As String = {",", ";", ControlChars.Tab, " "}

        Public Sub New()
            Text = "Importazione file di testo"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False : MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(440, 150)
            cmbSeparatore.Items.AddRange(New Object() {"Virgola", "Punto e virgola", "Tabulazione", "Spazio"})
            ' With a drop-down list and index 0 set here, SelectedIndex is never -1 when Conferma
            ' reads it.
            cmbSeparatore.SelectedIndex = 0
            Dim btnSfoglia As New Button With {.Left = 395, .Top = 24, .Width = 35, .Text = "..."}
            Dim btnOk As New Button With {.Left = 270, .Top = 115, .Width = 75, .Text = "OK"}
            ' Its DialogResult closes the modal dialog with Cancel without any handler. OK has
            ' none, so it closes only when Conferma sets DialogResult.
            Dim btnAnnulla As New Button With {.Left = 355, .Top = 115, .Width = 75, .Text = "Annulla", .DialogResult = DialogResult.Cancel}
            AddHandler btnSfoglia.Click, AddressOf Sfoglia
            AddHandler btnOk.Click, AddressOf Conferma
            Controls.AddRange(New Control() {New Label With {.Left = 10, .Top = 8, .AutoSize = True, .Text = "File"}, txtFile, btnSfoglia,
                                             New Label With {.Left = 10, .Top = 58, .AutoSize = True, .Text = "Separatore"}, cmbSeparatore,
                                             chkIntestazione, btnOk, btnAnnulla})
            AcceptButton = btnOk
            CancelButton = btnAnnulla
        End Sub

        Private Sub Sfoglia(ByVal sender As Object, ByVal e As EventArgs)
            Using dlg As New OpenFileDialog
                If InputCosa = "pregeo" Then
                    dlg.Filter = "Libretto Pregeo (*.dat)|*.dat|Tutti i file (*.*)|*.*"
                Else
                    dlg.Filter = "File di testo (*.txt;*.csv)|*.txt;*.csv|Tutti i file (*.*)|*.*"
                End If
                If IO.Directory.Exists(CartellaLavoroAttuale) Then dlg.InitialDirectory = CartellaLavoroAttuale
                If dlg.ShowDialog(Me) = DialogResult.OK Then txtFile.Text = dlg.FileName
            End Using
        End Sub

        Private Sub Conferma(ByVal sender As Object, ByVal e As EventArgs)
            ' A missing file keeps the dialog open and leaves the result fields unchanged.
            If Not IO.File.Exists(txtFile.Text) Then
                MessageBox.Show("Il file indicato non esiste.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            FileTesto = txtFile.Text
            Separatore = Separatori(cmbSeparatore.SelectedIndex)
            Intestazione = chkIntestazione.Checked
            DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace

Namespace CubeOfficeAppCore

    ' Where and how to write a text file: its path (FileTesto) and the field separator.
    Public Class frm_esportaASCII
        Inherits Form

        ''' <summary>
        ''' The caller sets it before showing and it appears in the box; after OK it holds the
        ''' trimmed typed path, and after a cancel it keeps the value it had before.
        ''' </summary>
        Public FileTesto As String = ""
        Private ReadOnly TxtFile As New TextBox With {.Width = 300}
        Private ReadOnly ListSep As ComboBox = Lista(False, "Tabulazione", "Virgola", "Punto e virgola", "Spazio")

        Public Sub New()
            Dim t = Tabella(Me, "Esporta file di testo")
            Riga(t, "File", TxtFile)
            Dim sfoglia As New Button With {.Text = "Sfoglia...", .AutoSize = True}
            t.Controls.Add(New Label)
            t.Controls.Add(sfoglia)
            ' The separator starts on tab.
            ListSep.SelectedIndex = 0
            Riga(t, "Separatore", ListSep)
            OkAnnulla(Me, t)
            AddHandler sfoglia.Click, Sub()
                                          Using d As New SaveFileDialog With {.Filter = "Testo (*.txt)|*.txt|CSV (*.csv)|*.csv|Tutti i file (*.*)|*.*"}
                                              If d.ShowDialog(Me) = DialogResult.OK Then TxtFile.Text = d.FileName
                                          End Using
                                      End Sub
        End Sub

        Public ReadOnly Property Separatore As String
            Get
                ' The order matches the list: 0 tab, 1 comma, 2 semicolon, 3 space; with no
                ' selection the index -1 is raised to 0 and gives tab.
                Return {vbTab, ",", ";", " "}(Math.Max(0, ListSep.SelectedIndex))
            End Get
        End Property

        Protected Overrides Sub OnShown(e As EventArgs)
            ' Copied when the form is shown and not in the constructor, so a value set after the
            ' form is created is still shown.
            TxtFile.Text = FileTesto
            MyBase.OnShown(e)
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            ' An empty path is not refused here, unlike in frmExpGoogle; it comes back as "".
            If DialogResult = DialogResult.OK Then FileTesto = TxtFile.Text.Trim()
        End Sub

    End Class

    ' Export to Google Earth: the file (the caller writes .kml and .kmz beside it) and what goes in.
    Public Class frmExpGoogle
        Inherits Form

        ''' <summary>
        ''' Filled by the caller or by the browse dialog and read back after OK.
        ''' </summary>
        Public txt_file As New TextBox With {.Width = 300}
        Public CheckBoxGPS As New CheckBox With {.Checked = True}, CheckBoxDB As New CheckBox With {.Checked = True}
        Public CheckBoxFotografie As New CheckBox With {.Checked = True}, CheckBoxCAD As New CheckBox

        Public Sub New()
            Dim t = Tabella(Me, "Esporta in Google Earth")
            Riga(t, "File", txt_file)
            Dim sfoglia As New Button With {.Text = "Sfoglia...", .AutoSize = True}
            t.Controls.Add(New Label)
            t.Controls.Add(sfoglia)
            Opzione(t, CheckBoxGPS, "Rilievi GPS")
            Opzione(t, CheckBoxDB, "Schede del database")
            Opzione(t, CheckBoxFotografie, "Fotografie")
            Opzione(t, CheckBoxCAD, "Entità CAD")
            OkAnnulla(Me, t)
            AddHandler sfoglia.Click, Sub()
                                          ' The browse dialog offers only .kmz names.
                                          Using d As New SaveFileDialog With {.Filter = "Google Earth (*.kmz)|*.kmz"}
                                              If d.ShowDialog(Me) = DialogResult.OK Then txt_file.Text = d.FileName
                                          End Using
                                      End Sub
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            ' A name of only spaces counts as empty, and the dialog then stays open; a cancel is
            ' never blocked.
            If DialogResult = DialogResult.OK AndAlso txt_file.Text.Trim() = "" Then
                MessageBox.Show("Indicare il file da creare.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True
            End If
        End Sub

    End Class

End Namespace

Namespace CubeOfficeAppCore

    ' New job: empty (opNuovoVuoto) or from a template file.
    Public Class frm_NewJobOpts
        Inherits Form

        ''' <summary>
        ''' Public and checked by default, so the caller reads this button. The template choice is
        ''' simply "not opNuovoVuoto", as opDaModello is private.
        ''' </summary>
        Public opNuovoVuoto As New RadioButton With {.Checked = True}
        Private ReadOnly opDaModello As New RadioButton

        Public Sub New()
            Dim t = Tabella(Me, MsgLoaderImp.GetMsg(430))
            Opzione(t, opNuovoVuoto, "Lavoro vuoto")
            Opzione(t, opDaModello, "Lavoro da modello")
            OkAnnulla(Me, t)
        End Sub

    End Class

    ' Release notes: the program's version and the notes file shipped beside it, if any.
    Public Class frm_UpdInfo
        Inherits Form

        Public Sub New()
            Dim t = Tabella(Me, "Note di versione")
            Dim file = IO.Path.Combine(Application.StartupPath, "NoteVersione.txt")
            ' The notes are read whole when the form is built. When no file sits beside the
            ' program, a fixed sentence is shown instead.
            Dim testo = If(IO.File.Exists(file), IO.File.ReadAllText(file), "Nessuna nota di versione disponibile.")
            Dim txt As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Size = New Size(480, 300),
                .Text = Application.ProductName & " " & Application.ProductVersion & vbCrLf & vbCrLf & testo}
            Intera(t, txt)
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Anchor = AnchorStyles.Right}
            Intera(t, ok)
            AcceptButton = ok
            ' OK is both the accept and the cancel button, so Enter and Esc both close the form
            ' with DialogResult.OK.
            CancelButton = ok
        End Sub

    End Class

End Namespace

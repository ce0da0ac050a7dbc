Imports CubeDoc
Imports RefSystemDatum

Namespace CubeOfficeAppCore

    ''' <summary>
    ''' Chooses the predefined reference system from the database. The choice goes into
    ''' params.SistemaRiferimento on OK; Annulla stays True otherwise.
    ''' </summary>
    Public Class Frm_refDatum
        Inherits Form

        Public Class RefDatumDlgParams
            Public SistemaRiferimento As CubeRefSys.SistemaRiferimento
        End Class

        Public Annulla As Boolean = True
        ''' <summary>Ticked: the caller also saves the system as the default for new jobs.</summary>
        Public cbSetDefault As New CheckBox With {.Text = "Imposta come sistema predefinito", .AutoSize = True}

        Private ReadOnly mParams As RefDatumDlgParams
        Private ReadOnly selettore As New SelettoreSistema With {.Location = New Point(10, 10)}
        Private WithEvents btn_OK As New Button With {.Text = "OK"}
        Private ReadOnly btn_Annulla As New Button With {.Text = "Annulla", .DialogResult = DialogResult.Cancel}

        ''' <param name="sempreDefault">True where the caller saves the choice as default anyway: the box is hidden.</param>
        Public Sub New(params As RefDatumDlgParams, sempreDefault As Boolean)
            mParams = params
            Text = "Sistema di riferimento"
            FormBorderStyle = FormBorderStyle.FixedDialog
            ClientSize = New Size(440, 280)
            cbSetDefault.Location = New Point(10, 218)
            cbSetDefault.Visible = Not sempreDefault
            btn_OK.SetBounds(230, 244, 95, 28)
            btn_Annulla.SetBounds(335, 244, 95, 28)
            Controls.AddRange({selettore, cbSetDefault, btn_OK, btn_Annulla})
            CancelButton = btn_Annulla
            selettore.Sistema = params.SistemaRiferimento
        End Sub

        Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click
            If selettore.HaSistema Then mParams.SistemaRiferimento = selettore.Sistema
            Annulla = False
            Close()
        End Sub

    End Class

End Namespace

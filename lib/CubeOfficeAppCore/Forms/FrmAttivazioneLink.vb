Namespace CubeOfficeAppCore

    ' Activation of the link variant. No key can be issued or checked here, so the activation
    ' always fails and Annulla stays True: the caller then closes the program.
    Public Class FrmAttivazioneLink
        Inherits Dialogo

        Public Annulla As Boolean = True

        Public Sub New()
            Text = "Attivazione"
            RigaIntera(New Label With {.Text = "Il programma deve essere attivato." & vbCrLf & "Attivazione non disponibile in questa versione.", .AutoSize = True})
            BtnOK.Text = "Attiva"
        End Sub

        Protected Overrides Function Conferma() As Boolean
            MessageBox.Show("Attivazione non riuscita.", MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Function
    End Class

End Namespace

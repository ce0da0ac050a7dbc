' Stand-in for the activation module ActivationCube (globalVariables_ActivationCube). It cannot
' compute the activation question of this machine nor its answer: ComponeDomanda gives an answer
' that no line of the activation file can equal (ReadLine never returns a line break), so the
' activation check in rito.DroneArchivioPulsanti always refuses.
Namespace ActivationCube

    Public Class globalVariables_ActivationCube

        Public Shared ReadOnly globalVariables As New CubeStubs.ExternalValues

        Public Shared Sub ComponeDomanda(ByRef domanda As String, ByRef risposta As String)
            domanda = "-"
            risposta = vbLf
        End Sub

    End Class

End Namespace

' Stand-in for the levelling part of the LibrettoMisure library: the levelling-network adjustment
' dialog frm_CompensazioneAltimetrica (rito.42 fills its tables from a file, then shows it), and the
' library's module globals. No adjustment is computed in this build.
Namespace LibrettoMisure

    Public Class globalVariables_LibrettiMisure
        Public Shared ReadOnly globalVariables As New CubeStubs.ExternalValues
    End Class

    Public Class LocalizedFileSetter
        Public Class LocalizedFileSetter
            Inherits CubeStubs.LocalizedFileSetterBase
        End Class
    End Class

    Public Class frm_CompensazioneAltimetrica
        Inherits CubeStubs.StandInForm

        Public Structure PuntoQuota
            Public Nome As String
            Public Quota As Double
        End Structure

        Public Structure Coefficiente
            Public IndOriginale_1 As Integer
            Public indOriginale_2 As Integer
            Public IndNuovo_1 As Integer
            Public indNuovo_2 As Integer
            Public Mat1 As Integer
            Public Mat2 As Integer
            Public Tn As Double
            Public Dislivello As Double
            Public Distanza As Double
            Public Valido As Integer
        End Structure

        ' Rows the measurement table starts with; rito.42 adds one for each loaded row beyond them.
        Public ReadOnly NumeroRigheFisse As Integer = 20
        Public ReadOnly DataGridViewMisure As DataGridView = CubeStubs.Griglia(7)
        Public ReadOnly ColoreQuotaNota As Color = Color.LightGreen
        Public NumeroEquazioni As Integer
        Public NumeroNoti As Integer
        Public PuntiNoti() As PuntoQuota
        Public NumeroIncogniti As Integer
        Public PuntiIncogniti() As PuntoQuota
        Public ListaCoefficienti() As Coefficiente
        Public NomeLibretto As String
        Public FileQuote As String
        Public ThpTempDir As String

        Public Sub New(ByVal documento As CubeDoc.CubeDocument)
            MyBase.New("Compensazione altimetrica")
            Controls.Add(DataGridViewMisure)
        End Sub

    End Class

End Namespace

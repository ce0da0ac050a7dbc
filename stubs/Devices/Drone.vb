' Stand-in for the drone flight missions: CubeOfficeAppCore.ClsDrone (mission over an area or a
' polyline, photo check) and its dialog frm_drone. No mission is planned in this build.
Namespace CubeOfficeAppCore

    Public Class ClsDrone

        Public Sub New(ByVal finestraAttiva As AppWindowIDs.ActiveWindowEnum)
        End Sub

        Public Sub CreaMissioneVolo(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal indicePolilinea As Integer)
            CubeStubs.NonDisponibile("Missioni drone")
        End Sub

        Public Sub MissioneSuPolilinea(ByVal indicePolilinea As Integer)
            CubeStubs.NonDisponibile("Missioni drone")
        End Sub

        Public Sub VerificaFotoMissione(ByVal indicePolilinea As Integer)
            CubeStubs.NonDisponibile("Missioni drone")
        End Sub

    End Class

    Public Class frm_drone
        Inherits CubeStubs.StandInForm

        Public idxP As Integer
        Public idxL As Integer

        Public Sub New(ByVal finestraAttiva As AppWindowIDs.ActiveWindowEnum)
            MyBase.New("Missioni drone")
        End Sub

    End Class

End Namespace

' Stand-in for the stake-out dialogs CubeOfficeAppCore.frm_StakeOut (GPS receiver) and
' frm_StakeOutTopo (total station), which guide the instrument to the points to stake out. No
' instrument is reachable here.
Namespace CubeOfficeAppCore

    Public Class frm_StakeOut
        Inherits CubeStubs.StandInForm

        Public pointCADselected As Boolean

        Public Sub New()
            MyBase.New("Picchettamento GPS")
        End Sub

    End Class

    Public Class frm_StakeOutTopo
        Inherits CubeStubs.StandInForm

        Public pointCADselected As Boolean

        Public Sub New()
            MyBase.New("Picchettamento con stazione totale")
        End Sub

    End Class

End Namespace

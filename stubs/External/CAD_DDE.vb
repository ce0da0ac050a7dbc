' Stand-in for CubeOfficeAppCore.CAD_DDE, which sends entities and rasters to a running AutoCAD by
' DDE. No CAD is reachable here: each send says so and reports that nothing was sent.
Namespace CubeOfficeAppCore

    Public Class CAD_DDE

        Public Function TrasmettiEntita() As Boolean
            Return NessunCAD()
        End Function

        Public Function TrasmettiRaster(ByVal indiceRaster As Integer) As Boolean
            Return NessunCAD()
        End Function

        Private Shared Function NessunCAD() As Boolean
            MessageBox.Show("Nessun programma CAD raggiungibile via DDE.", "AutoCAD", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Function

    End Class

End Namespace

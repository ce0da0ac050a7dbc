' Stand-in data holders of the GPS post-processing library (namespace CaratteristichePuntiGPS): the
' layers, colours and symbols that its dialogs return for the GPS points and error ellipses they
' produce. The stand-in dialogs never produce any, so these stay unfilled.
Namespace CaratteristichePuntiGPS

    Public Class CaratteristichePuntiGPSData
        Public DimSimboliTopo As Integer
        Public ColoreTestiFonte As Short
        Public NomeFonteTXT As String
        Public DimTestiFonte As Double
        Public LayerStations As String
        Public InvisibleStations As Boolean
        Public ColoreStations As Short
        Public NumeroSimboloStations As Short
        Public LayerKinematic As String
        Public ColoreKinematic As Short
        Public NumeroSimboloKinematic As Short
        Public LayerSingle As String
        Public ColoreSingle As Short
        Public NumeroSimboloSingle As Short
        Public LayerFixed As String
        Public ColoreFixed As Short
        Public NumeroSimboloFixed As Short
        Public LayerFloat As String
        Public ColoreFloat As Short
        Public NumeroSimboloFloat As Short
        Public LayerSbas As String
        Public ColoreSbas As Short
        Public NumeroSimboloSbas As Short
        Public LayerDgps As String
        Public ColoreDgps As Short
        Public NumeroSimboloDGps As Short
        Public LayerPPP As String
        Public ColorePPP As Short
        Public NumeroSimboloPPP As Short
    End Class

    Public Class CaratteristicheEllisseData
        Public ColoreEll As Short
        Public ColoreAssiEll As Short
        Public LayerEll As String
        Public FScalaEll As Double
        Public EllissiAttive As Boolean
    End Class

End Namespace

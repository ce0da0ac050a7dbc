Namespace CaratteristichePuntiGPS

    ''' <summary>
    ''' How imported GPS points are drawn, by solution type: layer, colour (palette index) and
    ''' symbol number, plus the label font. The GPS import dialogs hand one to the caller.
    ''' </summary>
    Public Class CaratteristichePuntiGPSData
        Public DimSimboliTopo As Single = 1
        Public DimTestiFonte As Single = 1.5
        Public NomeFonteTXT As String = "Arial"
        Public ColoreTestiFonte As Short = 7

        Public LayerStations As String = "GPS_Stazioni"
        Public InvisibleStations As Boolean = False
        Public ColoreStations As Short = 1
        Public NumeroSimboloStations As Short = 3

        Public LayerKinematic As String = "GPS_Cinematico"
        Public ColoreKinematic As Short = 4
        Public NumeroSimboloKinematic As Short = 1

        Public LayerSingle As String = "GPS_Singolo"
        Public ColoreSingle As Short = 6
        Public NumeroSimboloSingle As Short = 1

        Public LayerFixed As String = "GPS_Fixed"
        Public ColoreFixed As Short = 3
        Public NumeroSimboloFixed As Short = 1

        Public LayerFloat As String = "GPS_Float"
        Public ColoreFloat As Short = 2
        Public NumeroSimboloFloat As Short = 1

        Public LayerSbas As String = "GPS_Sbas"
        Public ColoreSbas As Short = 5
        Public NumeroSimboloSbas As Short = 1

        Public LayerDgps As String = "GPS_Dgps"
        Public ColoreDgps As Short = 30
        Public NumeroSimboloDGps As Short = 1

        Public LayerPPP As String = "GPS_PPP"
        Public ColorePPP As Short = 40
        Public NumeroSimboloPPP As Short = 1
    End Class

    ''' <summary>How error ellipses are drawn: colours, layer, scale factor and whether they are drawn at all.</summary>
    Public Class CaratteristicheEllisseData
        Public ColoreEll As Short = 1
        Public ColoreAssiEll As Short = 5
        Public LayerEll As String = "GPS_Ellissi"
        Public FScalaEll As Double = 1000
        Public EllissiAttive As Boolean = True
    End Class

End Namespace

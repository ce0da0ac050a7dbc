Imports CubeDoc.Types

Namespace CubeDoc

    ''' <summary>A satellite count over an occupation: its least, greatest and mean value.</summary>
    Public Structure SatCount
        ''' <summary>
        ''' The minimum and maximum hold the extremes of the count during the occupation, and the
        ''' mean is a Double, so it can fall between whole counts.
        ''' </summary>
        Public minCount As Integer
        Public maxCount As Integer
        Public avgCount As Double

        ''' <summary>
        ''' Gives all three fields one value, as for a count that never changed: 7 gives minimum 7,
        ''' maximum 7 and mean 7.0.
        ''' </summary>
        Public Sub setAllTo(n As Integer)
            minCount = n : maxCount = n : avgCount = n
        End Sub
    End Structure

    ''' <summary>
    ''' What GPS stations and baselines share: the position at ground (ECEF, metres), its plane
    ''' coordinates, quality figures and how the point is drawn.
    ''' </summary>
    Public Class CubeBaseGPSStation
        ''' <summary>
        ''' CubeGPSStation.AddNewGPSBaseline sets this for a baseline, and goes through the survey's
        ''' NewChildUID when the station has a survey.
        ''' </summary>
        Public UID As Long
        Public Deleted As Boolean
        Public name As String = ""
        Public info As String = ""
        ''' <summary>
        ''' The earth-centred position of the ground point in metres. All three components at
        ''' exactly zero mean the point has no position yet (see HasValidGPSCoords).
        ''' </summary>
        Public ECEFAtGround As co3d
        ''' <summary>
        ''' Stored with the position by SetECEFAtGround, SetGeogDegAtGround and SetECEFAtAPC. Only
        ''' SetECEFAtAPC uses it to move the point.
        ''' </summary>
        Public antennaHeight As Double
        Public gridCoordsAtGround As co3d
        Public tiltDeltas As co3d
        Public PDOP As Double
        Public HDOP As Double
        Public VDOP As Double
        Public GDOP As Double
        Public TDOP As Double
        Public GpsErr As co3d
        Public solutionStatus As String = ""
        Public gpsMat As String = ""
        Public gpsEpoche As Integer
        Public satLockedCount As SatCount
        Public satTrackedCount As SatCount
        Public startWeek As Short
        Public startSeconds As Double
        Public endWeek As Short
        Public endSeconds As Double
        Public gpsLayer As Short
        Public gpsColoreSimb As Integer
        Public gpsColoreTxt As Integer
        Public gpsSimbolo As Short
        Public gpsDimSimb As Double
        Public gpsRotSimb As Double
        Public gpsHFont As Single
        Public gpsNomeFont As String = ""
        Public gpsOffset As co2d
        Public gpsIdLib As Short
        Public gpsAttivo As Short
        Public gpsScheda As Short
        Public gpsPhoto As Short
        Public gpsTipo As Short
        ''' <summary>Extra data read with the point: names and values, pairwise.</summary>
        Public OggettoAssociato As New List(Of String)
        Public ValoreOggetto As New List(Of String)

        Public Function GetUIDValue() As Long
            Return UID
        End Function

        Public Function IsDeleted() As Boolean
            Return Deleted
        End Function

        Public Function GetECEFAtGround() As co3d
            Return ECEFAtGround
        End Function

        ''' <summary>
        ''' A ByRef form of the function above; p receives the same value.
        ''' </summary>
        Public Sub GetECEFAtGround(ByRef p As co3d)
            p = ECEFAtGround
        End Sub

        ''' <summary>
        ''' A read-only second name for ECEFAtGround.
        ''' </summary>
        Public ReadOnly Property gpsGeocentrica As co3d
            Get
                Return ECEFAtGround
            End Get
        End Property

        ''' <summary>False while the point has no position (ECEF at the earth's centre).</summary>
        Public Function HasValidGPSCoords() As Boolean
            ' The comparison with zero is exact, so a point a millimetre from the centre counts as
            ' positioned, and any position set to the origin counts as none.
            Return Not (ECEFAtGround.x = 0 AndAlso ECEFAtGround.y = 0 AndAlso ECEFAtGround.z = 0)
        End Function

        ''' <summary>
        ''' p is stored as the ground point as it stands. h is only recorded and is not subtracted
        ''' here, unlike in SetECEFAtAPC.
        ''' </summary>
        Public Sub SetECEFAtGround(p As co3d, Optional h As Double = 0)
            ECEFAtGround = p
            antennaHeight = h
        End Sub

        Public Function GetAntennaHeight() As Double
            Return antennaHeight
        End Function

        ''' <summary>g receives the WGS84 latitude, longitude (degrees) and ellipsoidal height of the ground
        ''' point; False (and g unchanged) when the point has no position.</summary>
        Public Function GetGeogDegAtGround(ByRef g As co3g) As Boolean
            ' Returning early keeps Wgs84.ToGeog from being called for the origin, where it would
            ' give zero latitude, longitude and height.
            If Not HasValidGPSCoords() Then Return False
            g = Wgs84.ToGeog(ECEFAtGround)
            Return True
        End Function

        ''' <summary>
        ''' The geographic position is converted at once, so only the ECEF form is kept, and later
        ''' reads go back through Wgs84.ToGeog.
        ''' </summary>
        Public Sub SetGeogDegAtGround(g As co3g, Optional h As Double = 0)
            ECEFAtGround = Wgs84.ToECEF(g)
            antennaHeight = h
        End Sub

        Public Sub SetGeogDegAtGround(lat As Double, lon As Double, alt As Double, Optional h As Double = 0)
            ' Packs the three values into a co3g and hands over to the overload above.
            SetGeogDegAtGround(New co3g With {.Lat = lat, .Lon = lon, .Alt = alt}, h)
        End Sub
    End Class

    Partial Public Class CubeGPSStation
        Inherits CubeBaseGPSStation

        Public antennaModel As String = ""
        Public centerPhaseZ_of_baselines As Double
        Public correctionType As String = ""
        Public strumento As String = ""
        Public snStrumento As String = ""
        Public modem As String = ""
        Public ntripServer As String = ""
        Public ntripMountPoint As String = ""
        Public oraInizio As String = ""
        Public oraFine As String = ""
        ''' <summary>Start and end day of the occupation (UTC); Nothing when not valid.</summary>
        Public StartDateUTC As Date?
        Public EndDateUTC As Date?
        ''' <summary>
        ''' The baselines measured from this station, in the order they were added.
        ''' GPSBaselineByIndex reads them 1-based, and deleted ones keep their places.
        ''' </summary>
        Public Baselines As New List(Of CubeGPSBaseline)

        ''' <summary>
        ''' While this is Nothing, AddNewGPSBaseline stores the caller's uid unchanged.
        ''' </summary>
        Friend Survey As CubeSurvey

        ''' <summary>Sets the ground point from the antenna phase centre, h below it along the vertical.</summary>
        Public Sub SetECEFAtAPC(apc As co3d, h As Double)
            ' The height is subtracted in geographic form, so latitude and longitude stay as they
            ' are and the ground point lies below the phase centre along the ellipsoid normal
            ' there. A phase centre at 105.30 m with h = 1.80 gives a ground point at 103.50 m.
            Dim g = Wgs84.ToGeog(apc)
            g.Alt -= h
            ECEFAtGround = Wgs84.ToECEF(g)
            antennaHeight = h
        End Sub

        Public Sub SetStartDateUTC(giorno As Integer, mese As Integer, anno As Integer)
            ' Stores midnight UTC of that day. The Date constructor throws
            ' ArgumentOutOfRangeException for a day that does not exist, such as day 31 of month
            ' 4, and the field then keeps its old value.
            StartDateUTC = New Date(anno, mese, giorno, 0, 0, 0, DateTimeKind.Utc)
        End Sub

        Public Sub SetEndDateUTC(giorno As Integer, mese As Integer, anno As Integer)
            EndDateUTC = New Date(anno, mese, giorno, 0, 0, 0, DateTimeKind.Utc)
        End Sub

        Public Sub SetStartDateNotValid()
            ' Clearing the Date? makes HasValue False, so the formatted getters return an empty
            ' string.
            StartDateUTC = Nothing
        End Sub

        Public Sub SetEndDateNotValid()
            EndDateUTC = Nothing
        End Sub

        ''' <summary>The start day in the current culture's short form, "" when not valid.</summary>
        Public Function GetFormattedStartDateUTC() As String
            Return If(StartDateUTC.HasValue, StartDateUTC.Value.ToShortDateString(), "")
        End Function

        Public Function GetFormattedEndDateUTC() As String
            Return If(EndDateUTC.HasValue, EndDateUTC.Value.ToShortDateString(), "")
        End Function

        Public Function GetGPSBaselineCount() As Integer
            Return Baselines.Count
        End Function

        Public Function GPSBaselineByIndex(i As Integer) As CubeGPSBaseline
            ' The index is 1-based, so index 1 reads Baselines(0).
            Return Baselines(i - 1)
        End Function

        Public Function GetGPSBaselineNotDeletedCount() As Integer
            ' Counts only the baselines whose Deleted flag is False, while GetGPSBaselineCount
            ' counts them all.
            Return Baselines.Where(Function(b) Not b.Deleted).Count()
        End Function

        Public Function AddNewGPSBaseline(nome As String, Optional uid As Long = -1) As CubeGPSBaseline
            ' The back reference to this station is set here, so GetGPSStation works on every
            ' baseline made this way.
            Dim b As New CubeGPSBaseline With {.name = nome, .Station = Me}
            ' With a survey, the uid goes through Survey.NewChildUID. Without one, it is stored as
            ' given, so the default -1 stays -1.
            b.UID = If(Survey Is Nothing, uid, Survey.NewChildUID(uid))
            Baselines.Add(b)
            Return b
        End Function
    End Class

    ''' <summary>A point measured from a GPS station (rover position).</summary>
    Public Class CubeGPSBaseline
        Inherits CubeBaseGPSStation

        Public Enum PointTypeEnum As Short
            RoverPoint = 0
            BasePoint = 1
            CALCULATED_POINT = 2
            RiferimentoGenerico = 3
        End Enum

        Public pointType As PointTypeEnum
        Public localTime_DDMMYYYY_HHMMSS As String = ""
        Public unused_AntennaHeightMode As Short

        ''' <summary>
        ''' Set by CubeGPSStation.AddNewGPSBaseline.
        ''' </summary>
        Friend Station As CubeGPSStation

        Public Function GetGPSStation() As CubeGPSStation
            Return Station
        End Function
    End Class

    ''' <summary>A GPS time: week number and seconds of the week.</summary>
    Public Structure CubeGPSTime
        Public Week As Integer
        Public TimeOfWeek As Double

        ''' <summary>Seconds from t1 to t2.</summary>
        Public Shared Function OccupyTimeSecs(t1 As CubeGPSTime, t2 As CubeGPSTime) As Double
            ' 604800 is the number of seconds in a week, so the difference spans a week rollover.
            ' From week 2000 at 604700 s to week 2001 at 100 s gives 604800 − 604600 = 200 s. A
            ' negative result means t2 comes first.
            Return (t2.Week - t1.Week) * 604800.0 + (t2.TimeOfWeek - t1.TimeOfWeek)
        End Function

        ''' <summary>Takes t when t comes before this time.</summary>
        Public Sub AssignIfBefore(t As CubeGPSTime)
            ' A positive span from t to this time means t is earlier. Equal times leave the value
            ' alone, so calling this over many epochs keeps the earliest.
            If OccupyTimeSecs(t, Me) > 0 Then Week = t.Week : TimeOfWeek = t.TimeOfWeek
        End Sub

        ''' <summary>Takes t when t comes after this time.</summary>
        Public Sub AssignIfAfter(t As CubeGPSTime)
            ' The mirror of AssignIfBefore: repeated calls keep the latest time.
            If OccupyTimeSecs(Me, t) > 0 Then Week = t.Week : TimeOfWeek = t.TimeOfWeek
        End Sub
    End Structure

    ''' <summary>WGS84 geographic (degrees, ellipsoidal height) to and from earth-centred coordinates.</summary>
    Friend NotInheritable Class Wgs84
        ''' <summary>
        ''' The semi-major axis and the flattening come from the shared WGS84 datum constants, so
        ''' both conversions use one ellipsoid.
        ''' </summary>
        Private Const A As Double = RefSystemDatum.Geodesia.AsseMaggioreWGS84
        Private Const F As Double = 1 / RefSystemDatum.Geodesia.InvFlatWGS84
        ''' <summary>
        ''' The first eccentricity squared, e² = f(2 − f).
        ''' </summary>
        Private Shared ReadOnly E2 As Double = F * (2 - F)

        Public Shared Function ToECEF(g As co3g) As co3d
            ' Converts degrees to radians for the trigonometric calls.
            Dim lat = g.Lat * Math.PI / 180, lon = g.Lon * Math.PI / 180
            ' The prime-vertical radius of curvature N at this latitude. It equals A at the
            ' equator and grows toward the poles.
            Dim n = A / Math.Sqrt(1 - E2 * Math.Sin(lat) ^ 2)
            ' The standard geodetic-to-ECEF formula. The z term uses N(1 − e²) for the flattening.
            ' Latitude 0, longitude 0 and height 0 give (A, 0, 0).
            Return New co3d((n + g.Alt) * Math.Cos(lat) * Math.Cos(lon), (n + g.Alt) * Math.Cos(lat) * Math.Sin(lon), (n * (1 - E2) + g.Alt) * Math.Sin(lat))
        End Function

        Public Shared Function ToGeog(p As co3d) As co3g
            ' Left at its default, so for the earth's centre the result is zero latitude,
            ' longitude and height.
            Dim g As co3g
            Dim r = Math.Sqrt(p.x ^ 2 + p.y ^ 2)
            If r = 0 AndAlso p.z = 0 Then Return g
            ' The starting latitude is the geocentric direction scaled for flattening, which is
            ' exact for a point on the ellipsoid's surface.
            Dim lat = Math.Atan2(p.z, r * (1 - E2)), h As Double = 0
            ' A fixed ten passes with no convergence test. Each pass refines N, the height and the
            ' latitude from the previous latitude.
            For i = 1 To 10
                Dim n = A / Math.Sqrt(1 - E2 * Math.Sin(lat) ^ 2)
                ' Near a pole cos(lat) is close to zero and r/cos(lat) would blow up, so the
                ' height comes from z instead. At a pole r is 0 and h = |z| − N(1 − e²).
                h = If(Math.Abs(Math.Cos(lat)) > 0.000001, r / Math.Cos(lat) - n, Math.Abs(p.z) - n * (1 - E2))
                lat = Math.Atan2(p.z, r * (1 - E2 * n / (n + h)))
            Next
            g.Lat = lat * 180 / Math.PI
            ' The longitude needs no iteration; Atan2 gives it in −180..180 degrees.
            g.Lon = Math.Atan2(p.y, p.x) * 180 / Math.PI
            ' The height from the last pass, ellipsoidal and in the same unit as p.
            g.Alt = h
            Return g
        End Function
    End Class

End Namespace

Imports System.Globalization
Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>One GPS point of an exchange file: a base station or a rover point measured from the last base.</summary>
    Public Class RecordGPS
        Public Base As Boolean
        Public Nome As String = ""
        Public Info As String = ""
        Public Lat As Double
        Public Lon As Double
        Public Alt As Double
        Public Antenna As Double
        ''' <summary>East, north, height on the grid; HasGrid False when the file gives none.</summary>
        Public Griglia As co3d
        Public HasGrid As Boolean
    End Class

    ''' <summary>The GPS exchange files: reading them into a survey and writing the job's GPS surveys.</summary>
    Friend Module FileGPS

        Friend ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Friend Function ScegliFileGPS(filtro As String) As String
            Using d As New OpenFileDialog With {.Filter = filtro, .FileName = ""}
                If d.ShowDialog() <> DialogResult.OK OrElse Not IO.File.Exists(d.FileName) Then Return ""
                Return d.FileName
            End Using
        End Function

        ''' <summary>
        ''' A new survey titled by the file with the records: bases as stations, rovers as baselines of the
        ''' last base (of a station "BASE" when none came first). Records with grid coordinates become survey points.
        ''' </summary>
        Friend Function AggiungiRilievo(titolo As String, records As List(Of RecordGPS)) As CubeSurvey
            If records.Count = 0 Then Return Nothing
            Dim doc = var_global.getActiveDocument()
            Dim fb = doc.Fieldbook
            Dim s = fb.AddNewSurvey(fb.FindUniqueSurveyDuplicateName(titolo))
            s.idLibretto = fb.GetSurveyCount
            s.TipoTrasfGPS = CubeSurvey.TipoTrasfGPSEnum.BaseGPS
            Dim st As CubeGPSStation = Nothing
            For Each r In records
                Dim g As CubeBaseGPSStation
                If r.Base OrElse st Is Nothing Then
                    st = s.AddNewGPSStation(If(r.Base, r.Nome, "BASE"))
                End If
                If r.Base Then
                    g = st
                Else
                    g = st.AddNewGPSBaseline(r.Nome)
                    CType(g, CubeGPSBaseline).pointType = CubeGPSBaseline.PointTypeEnum.RoverPoint
                End If
                g.info = r.Info
                g.gpsAttivo = 1
                g.SetGeogDegAtGround(r.Lat, r.Lon, r.Alt, r.Antenna)
                If r.HasGrid Then g.gridCoordsAtGround = r.Griglia
            Next
            InOutData.importaGpsComePuntiTopo(s, s.idLibretto, False, True, False, False)
            Return s
        End Function

        ''' <summary>The records of every GPS survey of the job, bases followed by their rovers.</summary>
        Friend Function RecordDelLavoro() As List(Of RecordGPS)
            Dim r As New List(Of RecordGPS)
            For Each s In var_global.getActiveDocument().Fieldbook.Surveys
                For Each st In s.GPSStations.Where(Function(x) Not x.IsDeleted())
                    r.Add(Record(st, True))
                    For Each b In st.Baselines.Where(Function(x) Not x.IsDeleted())
                        r.Add(Record(b, False))
                    Next
                Next
            Next
            Return r
        End Function

        Private Function Record(g As CubeBaseGPSStation, base As Boolean) As RecordGPS
            Dim geo As co3g
            g.GetGeogDegAtGround(geo)
            Return New RecordGPS With {.Base = base, .Nome = g.name, .Info = g.info, .Lat = geo.Lat, .Lon = geo.Lon, .Alt = geo.Alt,
                .Antenna = g.antennaHeight, .Griglia = g.gridCoordsAtGround, .HasGrid = True}
        End Function

        ''' <summary>Degrees as dd.mmssss (RW5 latitude and longitude), from the seconds rounded to the millionth.</summary>
        Friend Function ToDMS(gradi As Double) As String
            Dim a = Math.Round(Math.Abs(gradi) * 3600, 6)
            Dim d = Math.Floor(a / 3600), m = Math.Floor((a - d * 3600) / 60), s = a - d * 3600 - m * 60
            Return If(gradi < 0, "-", "") & (d + m / 100 + s / 10000).ToString("0.0000000000", Inv)
        End Function

        Friend Function FromDMS(v As String) As Double
            Dim x = Double.Parse(v, Inv)
            Dim a = Math.Abs(x)
            Dim d = Math.Floor(a), mm = (a - d) * 100, m = Math.Floor(mm + 0.0000000001), s = (mm - m) * 100
            Return Math.Sign(x) * (d + m / 60 + s / 3600)
        End Function

        ''' <summary>GeoGIS strings: a Short with the character count plus one, the characters, a NUL.</summary>
        Friend Sub ScriviStringa(w As IO.BinaryWriter, s As String)
            s &= Chr(0)
            w.Write(CShort(s.Length))
            For Each c In s
                w.Write(c)
            Next
        End Sub

        Friend Function LeggiStringa(r As IO.BinaryReader) As String
            Dim n = r.ReadInt16()
            Return New String(r.ReadChars(n)).TrimEnd(Chr(0))
        End Function

    End Module

    ''' <summary>
    ''' Carlson raw files (.rw5): comma-separated records, each field a two-letter tag and its value.
    ''' BP base point and GPS rover point (PN name, LA latitude and LN longitude as dd.mmssss, EL ellipsoidal
    ''' height, AG antenna height, "--" note); the "--GS" line after a point gives its grid N, E, EL;
    ''' SP a stored point with grid N, E, EL only. Other records are skipped.
    ''' </summary>
    Public Class RW5Importer

        Public Shared Function ImportaRW5() As Boolean
            Dim f = ScegliFileGPS("Carlson RW5 (*.rw5)|*.rw5")
            If f = "" Then Return False
            Return ImportaRW5(f) IsNot Nothing
        End Function

        Public Shared Function ImportaRW5(file As String) As CubeSurvey
            Dim recs As New List(Of RecordGPS)
            For Each riga As String In IO.File.ReadAllLines(file)
                Dim c = riga.Split(","c)
                Dim tipo = c(0).Trim().ToUpperInvariant()
                If tipo <> "BP" AndAlso tipo <> "GPS" AndAlso tipo <> "--GS" AndAlso tipo <> "SP" Then Continue For
                Dim campi As New Dictionary(Of String, String)
                For Each x In c.Skip(1)
                    Dim t = x.Trim()
                    If t.StartsWith("--") Then
                        campi("--") = t.Substring(2)
                    Else
                        Dim k = If(t.Length >= 2 AndAlso Char.IsLetter(t(1)), 2, 1)
                        campi(t.Substring(0, k).ToUpperInvariant()) = t.Substring(k).Trim()
                    End If
                Next
                Dim nome = If(campi.ContainsKey("PN"), campi("PN"), "")
                Dim info = If(campi.ContainsKey("--"), campi("--"), "")
                Dim el = If(campi.ContainsKey("EL"), Double.Parse(campi("EL"), Inv), 0)
                If tipo = "--GS" OrElse tipo = "SP" Then
                    Dim g As New co3d(Double.Parse(campi("E"), Inv), Double.Parse(campi("N"), Inv), el)
                    Dim r = recs.LastOrDefault(Function(x) x.Nome = nome)
                    If tipo = "--GS" AndAlso r IsNot Nothing Then
                        r.Griglia = g : r.HasGrid = True
                    ElseIf tipo = "SP" Then
                        Dim p = PtiTopo.ValoriDefaultPuntiTopo(var_global.getActiveDocument().PuntiTopo.AddNewPointWithUniqueName(nome, True))
                        p.AddFixedCoords(False, g)
                        p.Descrizione = info
                    End If
                    Continue For
                End If
                recs.Add(New RecordGPS With {.Base = tipo = "BP", .Nome = nome, .Info = info, .Lat = FromDMS(campi("LA")), .Lon = FromDMS(campi("LN")), .Alt = el,
                    .Antenna = If(campi.ContainsKey("AG"), Double.Parse(campi("AG"), Inv), 0)})
            Next
            Return AggiungiRilievo(IO.Path.GetFileNameWithoutExtension(file), recs)
        End Function

    End Class

    ''' <summary>
    ''' GeoGIS GPS files (.geo). Only the string encoding shows in the code (rito's ScriveStringaGeoGis), so the
    ''' plainest binary layout around it: the string "GEOGIS", an Int32 count, then per point a Byte (1 base,
    ''' 0 rover), name, note, and Doubles latitude, longitude, height, antenna height, grid east, north, height.
    ''' </summary>
    Public Class GeoGISImporter

        Friend Const Firma As String = "GEOGIS"

        Public Shared Function ImportaGeogis() As Boolean
            Dim f = ScegliFileGPS("GeoGIS (*.geo)|*.geo")
            If f = "" Then Return False
            Return ImportaGeogis(f) IsNot Nothing
        End Function

        Public Shared Function ImportaGeogis(file As String) As CubeSurvey
            Dim recs As New List(Of RecordGPS)
            Using r As New IO.BinaryReader(IO.File.OpenRead(file))
                If LeggiStringa(r) <> Firma Then Throw New IO.InvalidDataException(file)
                For i = 1 To r.ReadInt32()
                    Dim x As New RecordGPS With {.Base = r.ReadByte() = 1, .Nome = LeggiStringa(r), .Info = LeggiStringa(r), .Lat = r.ReadDouble(), .Lon = r.ReadDouble(),
                        .Alt = r.ReadDouble(), .Antenna = r.ReadDouble(), .Griglia = New co3d(r.ReadDouble(), r.ReadDouble(), r.ReadDouble()), .HasGrid = True}
                    recs.Add(x)
                Next
            End Using
            Return AggiungiRilievo(IO.Path.GetFileNameWithoutExtension(file), recs)
        End Function

    End Class

    ''' <summary>
    ''' The GPS collector's text files (.cba). Their layout shows nowhere in the code; the plainest one is read:
    ''' a first line "CUBEA;version", then one point a line, ";"-separated: B (base) or R (rover), name,
    ''' latitude, longitude, height (degrees, metres), antenna height, grid east, north, height, note.
    ''' Version 4.2 files have no note column.
    ''' </summary>
    Public Class CubeAImporter_v4_2

        Public Shared Function ImportaCubeA() As Boolean
            Dim f = ScegliFileGPS("CubeA (*.cba)|*.cba")
            If f = "" Then Return False
            Return ImportaCubeA(f) IsNot Nothing
        End Function

        Public Shared Function ImportaCubeA(file As String) As CubeSurvey
            Dim righe = IO.File.ReadAllLines(file)
            If righe.Length = 0 OrElse Not righe(0).StartsWith("CUBEA;") Then Throw New IO.InvalidDataException(file)
            Dim recs As New List(Of RecordGPS)
            For Each l In righe.Skip(1)
                Dim c = l.Split(";"c)
                If c.Length < 9 Then Continue For
                Dim n = Function(i As Integer) Double.Parse(c(i), Inv)
                recs.Add(New RecordGPS With {.Base = c(0) = "B", .Nome = c(1), .Lat = n(2), .Lon = n(3), .Alt = n(4), .Antenna = n(5),
                    .Griglia = New co3d(n(6), n(7), n(8)), .HasGrid = True, .Info = If(c.Length > 9, c(9), "")})
            Next
            Return AggiungiRilievo(IO.Path.GetFileNameWithoutExtension(file), recs)
        End Function

        Friend Shared Sub Scrivi(file As String, recs As List(Of RecordGPS))
            Using w As New IO.StreamWriter(file)
                w.WriteLine("CUBEA;4.3")
                For Each r In recs
                    w.WriteLine(String.Join(";", If(r.Base, "B", "R"), r.Nome.Replace(";", ","), Num(r.Lat), Num(r.Lon), Num(r.Alt), Num(r.Antenna),
                                            Num(r.Griglia.x), Num(r.Griglia.y), Num(r.Griglia.z), r.Info.Replace(";", ",")))
                Next
            End Using
        End Sub

    End Class

    ''' <summary>Version 4.3 of the collector's files: the same reader (see CubeAImporter_v4_2).</summary>
    Public Class CubeAImporter_v4_3

        Public Shared Function ImportaCubeA() As Boolean
            Return CubeAImporter_v4_2.ImportaCubeA()
        End Function

    End Class

    ''' <summary>Writes the job's GPS surveys to a file: what is "cubeaout", "rw5out" or "geogisout".</summary>
    Public Class ExportGPS

        Public what As String = ""

        Public Sub doExport()
            Dim filtro = If(what = "rw5out", "Carlson RW5 (*.rw5)|*.rw5", If(what = "geogisout", "GeoGIS (*.geo)|*.geo", "CubeA (*.cba)|*.cba"))
            Dim recs = RecordDelLavoro()
            If recs.Count = 0 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1995), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            Using d As New SaveFileDialog With {.Filter = filtro, .FileName = ""}
                If d.ShowDialog() = DialogResult.OK Then doExport(d.FileName)
            End Using
        End Sub

        Public Sub doExport(file As String)
            Dim recs = RecordDelLavoro()
            Select Case what
                Case "rw5out"
                    Using w As New IO.StreamWriter(file)
                        w.WriteLine("JB,NM" & IO.Path.GetFileNameWithoutExtension(file) & ",DT" & Date.Now.ToString("MM-dd-yyyy", Inv) & ",TM" & Date.Now.ToString("HH:mm:ss", Inv))
                        For Each r In recs
                            w.WriteLine(If(r.Base, "BP", "GPS") & ",PN" & r.Nome & ",LA" & ToDMS(r.Lat) & ",LN" & ToDMS(r.Lon) & ",EL" & Num(r.Alt) &
                                        If(r.Base, ",AG" & Num(r.Antenna), "") & ",--" & r.Info)
                            w.WriteLine("--GS,PN" & r.Nome & ",N " & Num(r.Griglia.y) & ",E " & Num(r.Griglia.x) & ",EL" & Num(r.Griglia.z) & ",--" & r.Info)
                        Next
                    End Using
                Case "geogisout"
                    Using w As New IO.BinaryWriter(IO.File.Create(file))
                        ScriviStringa(w, GeoGISImporter.Firma)
                        w.Write(recs.Count)
                        For Each r In recs
                            w.Write(CByte(If(r.Base, 1, 0)))
                            ScriviStringa(w, r.Nome) : ScriviStringa(w, r.Info)
                            For Each v In {r.Lat, r.Lon, r.Alt, r.Antenna, r.Griglia.x, r.Griglia.y, r.Griglia.z}
                                w.Write(v)
                            Next
                        Next
                    End Using
                Case Else
                    CubeAImporter_v4_2.Scrivi(file, recs)
            End Select
        End Sub

    End Class

End Namespace

Imports System.Globalization
Imports System.IO
Imports CubeDoc.Types
Imports RefSystemDatum

Namespace CubeDoc

    ''' <summary>
    ''' The job's reference system. gps_predef names the system (country, projection, datum) and
    ''' holds its numbers: DatumR turns WGS84 geocentric coordinates into the local datum (7
    ''' parameters, coordinate-frame rotations), ProiezioneR projects local geographic coordinates
    ''' on the grid.
    ''' </summary>
    Partial Public Class CubeRefSys

        Public Enum RefSysTypeEnum
            CS_DEFAULT_RS = 0
            CS_PREDEF = 1
            refsystypePredefined = CS_PREDEF
            RstGeoAuto = 2
            ''' <summary>Local system: the grid of gps_predef carried onto the job's own axes by Locale.</summary>
            CS_LOCAL = 3
        End Enum

        ''' <summary>
        ''' Plane similarity from grid (x, y) to local (X, Y) about the two centroids, plus a height
        ''' shift: X = XcL + a(x - XcG) - b(y - YcG), Y = YcL + b(x - XcG) + a(y - YcG), Z = h + dQuota.
        ''' </summary>
        Public Structure ParametriLocali
            Public XcG As Double
            Public YcG As Double
            Public XcL As Double
            Public YcL As Double
            Public a As Double
            Public b As Double
            Public dQuota As Double
        End Structure

        Public Structure DatumParams
            Public AsseA As Double
            Public AsseB As Double
            ''' <summary>Inverse flattening (298.257223563); a value below 1 is read as the flattening itself.</summary>
            Public Flat As Double
            ''' <summary>First eccentricity (not squared).</summary>
            Public Ecc As Double
            Public Active_AsseMaggiore As Double
            Public Active_AsseMinore As Double
            Public Tx As Double
            Public Ty As Double
            Public Tz As Double
            Public Rx_arcsec As Double
            Public Ry_arcsec As Double
            Public Rz_arcsec As Double
            Public Fs_ppm As Double
        End Structure

        ''' <summary>Projection numbers; angles in decimal degrees, longitudes from the prime meridian Meridiano.</summary>
        Public Structure ProiezioneParams
            Public NomeTrasformazione As String
            Public NumeroProiezione As Integer
            Public Meridiano As String
            Public MeridianoLong As Double
            Public Lat0 As Double
            Public Long0 As Double
            Public Est0 As Double
            Public Nord0 As Double
            Public FattoreScala As Double
            Public Pnord As Double
            Public Psud As Double
            Public Az As Double
            Public RectG As Double
        End Structure

        Public Structure SistemaRiferimento
            Public NomePaese As String
            Public Proiezione As String
            Public Datum As String
            Public Ellissoide As String
            Public ProiezioneCatastoItaliano As String
            Public GrigliatoPaese As String
            Public DatumR As DatumParams
            Public ProiezioneR As ProiezioneParams
        End Structure

        Public Class RefSysParams
            Public refSysType As RefSysTypeEnum
            Public gps_predef As SistemaRiferimento
            Public Locale As ParametriLocali

            Public Sub New()
                Me.New(RefSysTypeEnum.CS_DEFAULT_RS)
            End Sub

            Public Sub New(tipo As RefSysTypeEnum)
                refSysType = tipo
                InitPredefinedParams()
            End Sub

            ''' <summary>Starts from the first system of the database (WGS84, UTM zone 32N).</summary>
            Public Sub InitPredefinedParams()
                gps_predef = RefSysDatumDB.SistemaUTMWGS84(32, True)
            End Sub

            ''' <summary>
            ''' Puts the system on the UTM zone holding (lat, lon) in degrees. A projection already
            ''' named "UTM zone" keeps its datum and changes only the zone; any other becomes WGS84 UTM.
            ''' automatic turns a default system into one whose zone follows the data.
            ''' </summary>
            Public Sub EnableAutoZoneUTMWGS84(lat As Double, lon As Double, automatic As Boolean)
                Dim zona = Geodesia.ZonaUTM(lon)
                Dim nord = lat >= 0
                Dim utm = RefSysDatumDB.SistemaUTMWGS84(zona, nord)
                If gps_predef.Proiezione IsNot Nothing AndAlso gps_predef.Proiezione.Contains("UTM zone") Then
                    gps_predef.Proiezione = utm.Proiezione
                    gps_predef.ProiezioneR = utm.ProiezioneR
                Else
                    gps_predef = utm
                End If
                If automatic AndAlso refSysType = RefSysTypeEnum.CS_DEFAULT_RS Then refSysType = RefSysTypeEnum.RstGeoAuto
            End Sub

            Public Function Clone() As RefSysParams
                Return CType(MemberwiseClone(), RefSysParams)
            End Function
        End Class

        Private mParams As New RefSysParams

        ''' <summary>The unit of the grid coordinates (0 = metres), as NumFormat.MyOutFormat takes it.</summary>
        Public UnitaMisura As Integer

        ''' <summary>copy True gives a copy the caller may change; False the live parameters.</summary>
        Public Function GetRefSysParams(copy As Boolean) As RefSysParams
            Return If(copy, mParams.Clone(), mParams)
        End Function

        Public Sub SetRefSysParams(p As RefSysParams)
            Geodesia.SceltaProiezione(p.gps_predef)
            mParams = p
        End Sub

        ''' <summary>
        ''' WGS84 latitude/longitude (degrees) and ellipsoidal height to grid E, N and height.
        ''' onLocalEllipsoid: llh is already on the system's own ellipsoid, so no datum shift.
        ''' </summary>
        Public Sub ConvertGPSLLHToGrid(llh As co3g, ByRef grid As co3d, Optional onLocalEllipsoid As Boolean = False)
            Dim s = mParams.gps_predef
            Dim fi = llh.Lat * Math.PI / 180.0, lam = llh.Lon * Math.PI / 180.0, h = llh.Alt
            If Not onLocalEllipsoid Then
                Dim x, y, z As Double
                Geodesia.Da_Geografiche_a_Geocentriche(fi, lam, h, x, y, z, Geodesia.AsseMaggioreWGS84, Geodesia.Ecc2WGS84)
                Geodesia.HelmertDaWGS84(s.DatumR, x, y, z)
                Geodesia.Da_Geocentriche_a_Geografiche(x, y, z, fi, lam, h, s.DatumR.Ecc * s.DatumR.Ecc, s.DatumR.Active_AsseMinore, s.DatumR.Active_AsseMaggiore)
            End If
            Geodesia.Proietta(s, fi, lam, grid.x, grid.y)
            grid.z = h
            If mParams.refSysType = RefSysTypeEnum.CS_LOCAL Then
                Dim l = mParams.Locale, dx = grid.x - l.XcG, dy = grid.y - l.YcG
                grid.x = l.XcL + l.a * dx - l.b * dy
                grid.y = l.YcL + l.b * dx + l.a * dy
                grid.z += l.dQuota
            End If
        End Sub

        ''' <summary>The inverse of ConvertGPSLLHToGrid.</summary>
        Public Sub ConvertGridToGPSLLH(grid As co3d, ByRef llh As co3g, Optional onLocalEllipsoid As Boolean = False)
            Dim s = mParams.gps_predef
            Dim fi, lam As Double, h = grid.z, e = grid.x, n = grid.y
            If mParams.refSysType = RefSysTypeEnum.CS_LOCAL Then
                Dim l = mParams.Locale, dx = e - l.XcL, dy = n - l.YcL, q = l.a * l.a + l.b * l.b
                e = l.XcG + (l.a * dx + l.b * dy) / q
                n = l.YcG + (-l.b * dx + l.a * dy) / q
                h -= l.dQuota
            End If
            Geodesia.ProiettaInversa(s, e, n, fi, lam)
            If Not onLocalEllipsoid Then
                Dim x, y, z As Double
                Geodesia.Da_Geografiche_a_Geocentriche(fi, lam, h, x, y, z, s.DatumR.Active_AsseMaggiore, s.DatumR.Ecc * s.DatumR.Ecc)
                Geodesia.HelmertVersoWGS84(s.DatumR, x, y, z)
                Geodesia.Da_Geocentriche_a_Geografiche(x, y, z, fi, lam, h, Geodesia.Ecc2WGS84, Geodesia.AsseMinoreWGS84, Geodesia.AsseMaggioreWGS84)
            End If
            llh.Lat = fi * 180.0 / Math.PI
            llh.Lon = lam * 180.0 / Math.PI
            llh.Alt = h
        End Sub

        ''' <summary>Reads a file written by WriteOnFile: one "name=value" line a field; False when it can't be read.</summary>
        Public Function ReadFromFile(fileName As String) As Boolean
            If Not File.Exists(fileName) Then Return False
            Dim p As New RefSysParams
            Dim s As ValueType = p.gps_predef
            Dim d As ValueType = p.gps_predef.DatumR
            Dim pr As ValueType = p.gps_predef.ProiezioneR
            Dim lo As ValueType = p.Locale
            Try
                For Each riga In File.ReadAllLines(fileName)
                    Dim i = riga.IndexOf("="c)
                    If i < 0 Then Continue For
                    Dim chiave = riga.Substring(0, i), valore = riga.Substring(i + 1)
                    If chiave = "refSysType" Then
                        p.refSysType = CType(Integer.Parse(valore, CultureInfo.InvariantCulture), RefSysTypeEnum)
                    ElseIf chiave.StartsWith("DatumR.") Then
                        ImpostaCampo(d, chiave.Substring(7), valore)
                    ElseIf chiave.StartsWith("ProiezioneR.") Then
                        ImpostaCampo(pr, chiave.Substring(12), valore)
                    ElseIf chiave.StartsWith("Locale.") Then
                        ImpostaCampo(lo, chiave.Substring(7), valore)
                    Else
                        ImpostaCampo(s, chiave, valore)
                    End If
                Next
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is UnauthorizedAccessException
                Return False
            End Try
            Dim sr = CType(s, SistemaRiferimento)
            sr.DatumR = CType(d, DatumParams)
            sr.ProiezioneR = CType(pr, ProiezioneParams)
            p.gps_predef = sr
            p.Locale = CType(lo, ParametriLocali)
            SetRefSysParams(p)
            Return True
        End Function

        Public Sub WriteOnFile(fileName As String)
            Dim righe As New List(Of String) From {"refSysType=" & CInt(mParams.refSysType).ToString(CultureInfo.InvariantCulture)}
            ScriviCampi(righe, "", mParams.gps_predef)
            ScriviCampi(righe, "DatumR.", mParams.gps_predef.DatumR)
            ScriviCampi(righe, "ProiezioneR.", mParams.gps_predef.ProiezioneR)
            ScriviCampi(righe, "Locale.", mParams.Locale)
            Directory.CreateDirectory(Path.GetDirectoryName(fileName))
            File.WriteAllLines(fileName, righe)
        End Sub

        Private Shared Sub ScriviCampi(righe As List(Of String), prefisso As String, valori As Object)
            For Each f In valori.GetType().GetFields()
                If f.FieldType Is GetType(String) OrElse f.FieldType.IsPrimitive Then
                    righe.Add(prefisso & f.Name & "=" & Convert.ToString(f.GetValue(valori), CultureInfo.InvariantCulture))
                End If
            Next
        End Sub

        Private Shared Sub ImpostaCampo(box As ValueType, nome As String, valore As String)
            Dim f = box.GetType().GetField(nome)
            If f Is Nothing Then Return
            f.SetValue(box, Convert.ChangeType(valore, f.FieldType, CultureInfo.InvariantCulture))
        End Sub
    End Class

End Namespace

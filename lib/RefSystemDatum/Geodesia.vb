Imports CubeDoc

Namespace RefSystemDatum

    ''' <summary>
    ''' Geodesy: geographic/geocentric conversions, 7-parameter datum shifts, map projections
    ''' (Transverse Mercator, Lambert conformal conic, Cassini-Soldner), angle strings and GPS time.
    ''' Angles passed as Fi/Lam are radians; e2 is the first eccentricity squared.
    ''' </summary>
    Public Module Geodesia

        Public Const AsseMaggioreWGS84 As Double = 6378137.0
        Public Const InvFlatWGS84 As Double = 298.257223563
        Public ReadOnly AsseMinoreWGS84 As Double = AsseMaggioreWGS84 * (1 - 1 / InvFlatWGS84)
        Public ReadOnly Ecc2WGS84 As Double = (2 - 1 / InvFlatWGS84) / InvFlatWGS84

        Public Const PROIEZIONE_TM As Integer = 1
        Public Const PROIEZIONE_LAMBERT As Integer = 2
        Public Const PROIEZIONE_CASSINI As Integer = 3

        Private Const RadSec As Double = Math.PI / 648000.0

        Public Sub Da_Geografiche_a_Geocentriche(Fi As Double, Lam As Double, h As Double, ByRef X As Double, ByRef Y As Double, ByRef Z As Double, a As Double, e2 As Double)
            Dim n = a / Math.Sqrt(1 - e2 * Math.Sin(Fi) ^ 2)
            X = (n + h) * Math.Cos(Fi) * Math.Cos(Lam)
            Y = (n + h) * Math.Cos(Fi) * Math.Sin(Lam)
            Z = (n * (1 - e2) + h) * Math.Sin(Fi)
        End Sub

        ''' <summary>Geocentric to geographic (radians, ellipsoidal height) by Bowring's formula and two refinements.</summary>
        Public Sub Da_Geocentriche_a_Geografiche(X As Double, Y As Double, Z As Double, ByRef Fi As Double, ByRef Lam As Double, ByRef h As Double, e2 As Double, b As Double, a As Double)
            Dim p = Math.Sqrt(X * X + Y * Y)
            Lam = Math.Atan2(Y, X)
            Dim ep2 = (a * a - b * b) / (b * b)
            Dim th = Math.Atan2(Z * a, p * b)
            Fi = Math.Atan2(Z + ep2 * b * Math.Sin(th) ^ 3, p - e2 * a * Math.Cos(th) ^ 3)
            Dim n As Double
            For i = 1 To 2
                n = a / Math.Sqrt(1 - e2 * Math.Sin(Fi) ^ 2)
                Fi = Math.Atan2(Z + e2 * n * Math.Sin(Fi), p)
            Next
            n = a / Math.Sqrt(1 - e2 * Math.Sin(Fi) ^ 2)
            If Math.Abs(Math.Cos(Fi)) > 0.000001 Then
                h = p / Math.Cos(Fi) - n
            Else
                h = Math.Abs(Z) - b
            End If
        End Sub

        ''' <summary>WGS84 geocentric to the datum's: X' = (1+ppm)X + Rz Y - Ry Z + Tx, and so on (coordinate frame).</summary>
        Public Sub HelmertDaWGS84(d As CubeRefSys.DatumParams, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
            Dim s = 1 + d.Fs_ppm * 0.000001
            Dim rx = d.Rx_arcsec * RadSec, ry = d.Ry_arcsec * RadSec, rz = d.Rz_arcsec * RadSec
            Dim x1 = s * X + rz * Y - ry * Z + d.Tx
            Dim y1 = s * Y - rz * X + rx * Z + d.Ty
            Dim z1 = s * Z + ry * X - rx * Y + d.Tz
            X = x1 : Y = y1 : Z = z1
        End Sub

        ''' <summary>The inverse of HelmertDaWGS84, by fixed-point iteration.</summary>
        Public Sub HelmertVersoWGS84(d As CubeRefSys.DatumParams, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
            Dim s = 1 + d.Fs_ppm * 0.000001
            Dim rx = d.Rx_arcsec * RadSec, ry = d.Ry_arcsec * RadSec, rz = d.Rz_arcsec * RadSec
            Dim xl = X - d.Tx, yl = Y - d.Ty, zl = Z - d.Tz
            Dim x0 = xl / s, y0 = yl / s, z0 = zl / s
            For i = 1 To 4
                Dim xn = (xl - rz * y0 + ry * z0) / s
                Dim yn = (yl + rz * x0 - rx * z0) / s
                Dim zn = (zl - ry * x0 + rx * y0) / s
                x0 = xn : y0 = yn : z0 = zn
            Next
            X = x0 : Y = y0 : Z = z0
        End Sub

        ''' <summary>Fills the derived numbers of a system: axes, eccentricity and the projection's name.</summary>
        Public Sub SceltaProiezione(ByRef s As CubeRefSys.SistemaRiferimento)
            Dim f = Appiattimento(s.DatumR.Flat)
            If s.DatumR.AsseA <= 0 Then s.DatumR.AsseA = AsseMaggioreWGS84 : f = 1 / InvFlatWGS84
            s.DatumR.AsseB = s.DatumR.AsseA * (1 - f)
            s.DatumR.Ecc = Math.Sqrt(f * (2 - f))
            s.DatumR.Active_AsseMaggiore = s.DatumR.AsseA
            s.DatumR.Active_AsseMinore = s.DatumR.AsseB
            If s.ProiezioneR.FattoreScala = 0 Then s.ProiezioneR.FattoreScala = 1
            For Each p In RefSysDatumDB.ProjectionList
                If p.number = s.ProiezioneR.NumeroProiezione Then s.ProiezioneR.NomeTrasformazione = p.name
            Next
        End Sub

        Private Function Appiattimento(flat As Double) As Double
            If flat <= 0 Then Return 1 / InvFlatWGS84
            Return If(flat < 1, flat, 1 / flat)
        End Function

        ''' <summary>Fills s with the database system named by country, projection and datum; False when there is none.</summary>
        Public Function LeggeDatumProiezioni(paese As String, proiezione As String, datum As String, ByRef s As CubeRefSys.SistemaRiferimento) As Boolean
            For Each r In RefSysDatumDB.SystemList
                If r.NomePaese = paese AndAlso r.Proiezione = proiezione AndAlso r.Datum = datum Then
                    s = r
                    SceltaProiezione(s)
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function ZonaUTM(lonDeg As Double) As Integer
            Return CInt(Math.Floor((lonDeg + 180) / 6)) Mod 60 + 1
        End Function

#Region "Proiezioni"

        ''' <summary>Local geographic (radians) to grid E, N with the system's projection.</summary>
        Public Sub Proietta(s As CubeRefSys.SistemaRiferimento, Fi As Double, Lam As Double, ByRef E As Double, ByRef N As Double)
            Dim pr = s.ProiezioneR
            Dim a = s.DatumR.Active_AsseMaggiore, e2 = s.DatumR.Ecc * s.DatumR.Ecc
            Dim k0 = If(pr.FattoreScala = 0, 1.0, pr.FattoreScala)
            Dim fi0 = pr.Lat0 * Math.PI / 180, lam0 = (pr.Long0 + pr.MeridianoLong) * Math.PI / 180
            Dim dl = Lam - lam0
            Select Case pr.NumeroProiezione
                Case PROIEZIONE_TM
                    Dim nn = a / Math.Sqrt(1 - e2 * Math.Sin(Fi) ^ 2)
                    Dim t = Math.Tan(Fi) ^ 2, ep2 = e2 / (1 - e2), c = ep2 * Math.Cos(Fi) ^ 2
                    Dim aa = dl * Math.Cos(Fi)
                    E = pr.Est0 + k0 * nn * (aa + (1 - t + c) * aa ^ 3 / 6 + (5 - 18 * t + t * t + 72 * c - 58 * ep2) * aa ^ 5 / 120)
                    N = pr.Nord0 + k0 * (ArcoMeridiano(Fi, a, e2) - ArcoMeridiano(fi0, a, e2) + nn * Math.Tan(Fi) *
                        (aa ^ 2 / 2 + (5 - t + 9 * c + 4 * c * c) * aa ^ 4 / 24 + (61 - 58 * t + t * t + 600 * c - 330 * ep2) * aa ^ 6 / 720))
                Case PROIEZIONE_CASSINI
                    Dim nn = a / Math.Sqrt(1 - e2 * Math.Sin(Fi) ^ 2)
                    Dim t = Math.Tan(Fi) ^ 2, c = e2 * Math.Cos(Fi) ^ 2 / (1 - e2)
                    Dim aa = dl * Math.Cos(Fi)
                    E = pr.Est0 + k0 * nn * (aa - t * aa ^ 3 / 6 - (8 - t + 8 * c) * t * aa ^ 5 / 120)
                    N = pr.Nord0 + k0 * (ArcoMeridiano(Fi, a, e2) - ArcoMeridiano(fi0, a, e2) + nn * Math.Tan(Fi) * (aa ^ 2 / 2 + (5 - t + 6 * c) * aa ^ 4 / 24))
                Case PROIEZIONE_LAMBERT
                    Dim nl, f, rho0 As Double
                    CostantiLambert(pr, a, e2, nl, f, rho0)
                    Dim rho = a * k0 * f * LambertT(Fi, e2) ^ nl
                    E = pr.Est0 + rho * Math.Sin(nl * dl)
                    N = pr.Nord0 + rho0 * k0 - rho * Math.Cos(nl * dl)
                Case Else
                    E = Lam * 180 / Math.PI
                    N = Fi * 180 / Math.PI
            End Select
        End Sub

        ''' <summary>Grid E, N to local geographic (radians).</summary>
        Public Sub ProiettaInversa(s As CubeRefSys.SistemaRiferimento, E As Double, N As Double, ByRef Fi As Double, ByRef Lam As Double)
            Dim pr = s.ProiezioneR
            Dim a = s.DatumR.Active_AsseMaggiore, e2 = s.DatumR.Ecc * s.DatumR.Ecc
            Dim k0 = If(pr.FattoreScala = 0, 1.0, pr.FattoreScala)
            Dim fi0 = pr.Lat0 * Math.PI / 180, lam0 = (pr.Long0 + pr.MeridianoLong) * Math.PI / 180
            Dim x = (E - pr.Est0) / k0, y = (N - pr.Nord0) / k0
            Select Case pr.NumeroProiezione
                Case PROIEZIONE_TM, PROIEZIONE_CASSINI
                    Dim fi1 = LatitudineDaArco(ArcoMeridiano(fi0, a, e2) + y, a, e2)
                    Dim sn = Math.Sin(fi1), t = Math.Tan(fi1) ^ 2, ep2 = e2 / (1 - e2), c = ep2 * Math.Cos(fi1) ^ 2
                    Dim n1 = a / Math.Sqrt(1 - e2 * sn * sn), r1 = a * (1 - e2) / (1 - e2 * sn * sn) ^ 1.5
                    Dim d = x / n1
                    If pr.NumeroProiezione = PROIEZIONE_TM Then
                        Fi = fi1 - n1 * Math.Tan(fi1) / r1 * (d ^ 2 / 2 - (5 + 3 * t + 10 * c - 4 * c * c - 9 * ep2) * d ^ 4 / 24 +
                            (61 + 90 * t + 298 * c + 45 * t * t - 252 * ep2 - 3 * c * c) * d ^ 6 / 720)
                        Lam = lam0 + (d - (1 + 2 * t + c) * d ^ 3 / 6 + (5 - 2 * c + 28 * t - 3 * c * c + 8 * ep2 + 24 * t * t) * d ^ 5 / 120) / Math.Cos(fi1)
                    Else
                        Fi = fi1 - n1 * Math.Tan(fi1) / r1 * (d ^ 2 / 2 - (1 + 3 * t) * d ^ 4 / 24)
                        Lam = lam0 + (d - t * d ^ 3 / 3 + (1 + 3 * t) * t * d ^ 5 / 15) / Math.Cos(fi1)
                    End If
                Case PROIEZIONE_LAMBERT
                    Dim nl, f, rho0 As Double
                    CostantiLambert(pr, a, e2, nl, f, rho0)
                    Dim dy = rho0 - (N - pr.Nord0) / k0, dx = (E - pr.Est0) / k0
                    Dim rho = Math.Sign(nl) * Math.Sqrt(dx * dx + dy * dy)
                    Dim tt = (rho / (a * f)) ^ (1 / nl)
                    Dim th = Math.Atan2(Math.Sign(nl) * dx, Math.Sign(nl) * dy)
                    Dim ecc = Math.Sqrt(e2)
                    Fi = Math.PI / 2 - 2 * Math.Atan(tt)
                    For i = 1 To 8
                        Fi = Math.PI / 2 - 2 * Math.Atan(tt * ((1 - ecc * Math.Sin(Fi)) / (1 + ecc * Math.Sin(Fi))) ^ (ecc / 2))
                    Next
                    Lam = th / nl + lam0
                Case Else
                    Fi = N * Math.PI / 180
                    Lam = E * Math.PI / 180
                    Return
            End Select
            ' The series leave some tenths of a millimetre: two steps of the forward formulas take them off.
            For i = 1 To 2
                Dim e1, n1 As Double
                Proietta(s, Fi, Lam, e1, n1)
                Dim w = 1 - e2 * Math.Sin(Fi) ^ 2
                Fi += (N - n1) / (k0 * a * (1 - e2) / w ^ 1.5)
                Lam += (E - e1) / (k0 * a / Math.Sqrt(w) * Math.Cos(Fi))
            Next
        End Sub

        Private Function ArcoMeridiano(fi As Double, a As Double, e2 As Double) As Double
            Dim e4 = e2 * e2, e6 = e4 * e2
            Return a * ((1 - e2 / 4 - 3 * e4 / 64 - 5 * e6 / 256) * fi - (3 * e2 / 8 + 3 * e4 / 32 + 45 * e6 / 1024) * Math.Sin(2 * fi) +
                (15 * e4 / 256 + 45 * e6 / 1024) * Math.Sin(4 * fi) - 35 * e6 / 3072 * Math.Sin(6 * fi))
        End Function

        Private Function LatitudineDaArco(m As Double, a As Double, e2 As Double) As Double
            Dim mu = m / (a * (1 - e2 / 4 - 3 * e2 * e2 / 64 - 5 * e2 ^ 3 / 256))
            Dim e1 = (1 - Math.Sqrt(1 - e2)) / (1 + Math.Sqrt(1 - e2))
            Return mu + (3 * e1 / 2 - 27 * e1 ^ 3 / 32) * Math.Sin(2 * mu) + (21 * e1 ^ 2 / 16 - 55 * e1 ^ 4 / 32) * Math.Sin(4 * mu) +
                151 * e1 ^ 3 / 96 * Math.Sin(6 * mu) + 1097 * e1 ^ 4 / 512 * Math.Sin(8 * mu)
        End Function

        Private Function LambertT(fi As Double, e2 As Double) As Double
            Dim e = Math.Sqrt(e2)
            Return Math.Tan(Math.PI / 4 - fi / 2) / ((1 - e * Math.Sin(fi)) / (1 + e * Math.Sin(fi))) ^ (e / 2)
        End Function

        Private Sub CostantiLambert(pr As CubeRefSys.ProiezioneParams, a As Double, e2 As Double, ByRef n As Double, ByRef f As Double, ByRef rho0 As Double)
            Dim f1 = pr.Psud * Math.PI / 180, f2 = pr.Pnord * Math.PI / 180, fi0 = pr.Lat0 * Math.PI / 180
            Dim m1 = Math.Cos(f1) / Math.Sqrt(1 - e2 * Math.Sin(f1) ^ 2), m2 = Math.Cos(f2) / Math.Sqrt(1 - e2 * Math.Sin(f2) ^ 2)
            Dim t1 = LambertT(f1, e2), t2 = LambertT(f2, e2)
            n = If(Math.Abs(f1 - f2) < 0.0000000001, Math.Sin(f1), (Math.Log(m1) - Math.Log(m2)) / (Math.Log(t1) - Math.Log(t2)))
            f = m1 / (n * t1 ^ n)
            rho0 = a * f * LambertT(fi0, e2) ^ n
        End Sub

#End Region

#Region "Stringhe e tempo"

        ''' <summary>Degrees, minutes and seconds of a latitude; Orario is N or S, Gradi the magnitude.</summary>
        Public Sub EstraeStringheLatitudine(Valore As Double, ByRef Orario As String, ByRef Gradi As String, ByRef Primi As String, ByRef Secondi As String, decimali As Integer)
            Orario = If(Valore < 0, "S", "N")
            Sessagesimali(Math.Abs(Valore), Gradi, Primi, Secondi, decimali)
        End Sub

        ''' <summary>As EstraeStringheLatitudine, with E or W.</summary>
        Public Sub EstraeStringheLongitudine(Valore As Double, ByRef Orario As String, ByRef Gradi As String, ByRef Primi As String, ByRef Secondi As String, decimali As Integer)
            Orario = If(Valore < 0, "W", "E")
            Sessagesimali(Math.Abs(Valore), Gradi, Primi, Secondi, decimali)
        End Sub

        Private Sub Sessagesimali(v As Double, ByRef g As String, ByRef p As String, ByRef s As String, decimali As Integer)
            Dim scala = 10 ^ decimali
            Dim totSec = Math.Round(v * 3600 * scala) / scala
            Dim gg = Math.Floor(totSec / 3600)
            Dim pp = Math.Floor((totSec - gg * 3600) / 60)
            Dim ss = totSec - gg * 3600 - pp * 60
            g = gg.ToString("0")
            p = pp.ToString("0")
            s = ss.ToString("0." & New String("0"c, decimali), Globalization.CultureInfo.InvariantCulture)
        End Sub

        Public Class DataConverter
            ''' <summary>Signed degrees as G°P'S" with the seconds to the given decimals.</summary>
            Public Shared Function ConverteInSessagesimale(Valore As Double, decimali As Integer) As String
                Dim g = "", p = "", sec = ""
                Sessagesimali(Math.Abs(Valore), g, p, sec, decimali)
                Return If(Valore < 0, "-", "") & g & "°" & p & "'" & sec & """"
            End Function
        End Class

        ''' <summary>Latitude and longitude (degrees) as 45°30'12.3456"N and 9°10'00.0000"E.</summary>
        Public Sub EstraeStringheLatLong(Lat As Double, ByRef LatStringa As String, Lon As Double, ByRef LonStringa As String)
            Dim o = "", g = "", p = "", s = ""
            EstraeStringheLatitudine(Lat, o, g, p, s, 4)
            LatStringa = g & "°" & p & "'" & s & """" & o
            EstraeStringheLongitudine(Lon, o, g, p, s, 4)
            LonStringa = g & "°" & p & "'" & s & """" & o
        End Sub

        ''' <summary>GPS week and seconds of the week to the calendar date and time (GPS time scale).</summary>
        Public Sub CalcolaData(Settimana As Integer, SecondiSettimana As Double, ByRef Anno As Integer, ByRef Mese As Integer, ByRef Giorno As Integer,
                               ByRef Ore As Integer, ByRef Minuti As Integer, ByRef Secondi As Double)
            Dim giorni = Math.Floor(SecondiSettimana / 86400)
            Dim data = New DateTime(1980, 1, 6).AddDays(Settimana * 7 + giorni)
            Dim resto = SecondiSettimana - giorni * 86400
            Anno = data.Year : Mese = data.Month : Giorno = data.Day
            Ore = CInt(Math.Floor(resto / 3600))
            Minuti = CInt(Math.Floor((resto - Ore * 3600) / 60))
            Secondi = resto - Ore * 3600 - Minuti * 60
        End Sub

#End Region

#Region "Geometria piana"

        ''' <summary>Azimuth of (dx, dy) in radians, clockwise from the Y (north) axis, in [0, 2π).</summary>
        Public Sub ThDir(ByRef Theta As Double, dx As Double, dy As Double)
            Theta = Math.Atan2(dx, dy)
            If Theta < 0 Then Theta += 2 * Math.PI
        End Sub

        Public Class EqRetta
            ''' <summary>
            ''' The line through (x1, y1) and (x2, y2) as x = m*y + k; reale is False for a horizontal
            ''' line, which no horizontal ray crosses at one point.
            ''' </summary>
            Public Shared Sub EquazioneRetta(x1 As Double, y1 As Double, x2 As Double, y2 As Double, ByRef m As Double, ByRef k As Double, ByRef reale As Boolean)
                reale = y2 <> y1
                If Not reale Then Return
                m = (x2 - x1) / (y2 - y1)
                k = x1 - m * y1
            End Sub
        End Class

#End Region

    End Module

End Namespace

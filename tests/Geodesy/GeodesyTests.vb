Imports CubeDoc
Imports CubeDoc.Types
Imports LibrettoMisure
Imports RefSystemDatum
Imports Xunit

Public Class GeodesyTests

    ''' <summary>
    ''' Reads the parameters, switches on the automatic UTM WGS84 zone for the given latitude and
    ''' longitude, and writes the parameters back into the reference system.
    ''' </summary>
    Private Shared Function RefSysUTM(lat As Double, lon As Double) As CubeRefSys
        Dim rs As New CubeRefSys
        Dim p = rs.GetRefSysParams(True)
        p.EnableAutoZoneUTMWGS84(lat, lon, True)
        rs.SetRefSysParams(p)
        Return rs
    End Function

    <Fact>
    Public Sub UTM_WGS84_RoundTripAndReferenceValues()
        ' On the central meridian N is 0.9996 times the meridian arc (4984944.378 m at 45°).
        Dim rs = RefSysUTM(45, 9)
        Dim g As co3d
        rs.ConvertGPSLLHToGrid(New co3g With {.Lat = 45, .Lon = 9, .Alt = 50}, g)
        ' Longitude 9 is the central meridian of zone 32 (6·32 - 183), so the easting equals the
        ' 500000 false easting.
        Assert.Equal(500000, g.x, 3)
        ' 4984944.378 × 0.9996 = 4982950.40.
        Assert.Equal(4982950.4, g.y, 1)
        Assert.Equal("UTM zone 32N", rs.GetRefSysParams(False).gps_predef.Proiezione)

        ' 43°38'33.24"N 79°23'13.7"W is 17T 630084 4833439.
        Dim lat = 43 + 38 / 60.0 + 33.24 / 3600, lon = -(79 + 23 / 60.0 + 13.7 / 3600)
        ' Longitude -79.39 falls in zone floor((-79.39 + 180) / 6) + 1 = 17.
        rs = RefSysUTM(lat, lon)
        rs.ConvertGPSLLHToGrid(New co3g With {.Lat = lat, .Lon = lon, .Alt = 0}, g)
        Assert.InRange(g.x, 630083.5, 630084.5)
        Assert.InRange(g.y, 4833438.5, 4833439.5)
        Dim back As co3g
        rs.ConvertGridToGPSLLH(g, back)
        ' The grid-to-geographic inverse must return the start to 1e-8 degrees, about a
        ' millimetre.
        Assert.Equal(lat, back.Lat, 8)
        Assert.Equal(lon, back.Lon, 8)
    End Sub

    <Fact>
    Public Sub GeographicGeocentric_ReferencePoint()
        ' 53°48'33.82"N 2°07'46.38"E h 73 m on WGS84.
        Dim fi = (53 + 48 / 60.0 + 33.82 / 3600) * Math.PI / 180, lam = (2 + 7 / 60.0 + 46.38 / 3600) * Math.PI / 180
        Dim x, y, z As Double
        ' Angles are passed in radians, and the ellipsoid is given by its semi-major axis and
        ' squared eccentricity.
        Geodesia.Da_Geografiche_a_Geocentriche(fi, lam, 73, x, y, z, Geodesia.AsseMaggioreWGS84, Geodesia.Ecc2WGS84)
        Assert.Equal(3771793.968, x, 2)
        Assert.Equal(140253.342, y, 2)
        Assert.Equal(5124304.349, z, 2)
        Dim f2, l2, h2 As Double
        ' The inverse takes its ellipsoid arguments in a different order: squared eccentricity,
        ' semi-minor axis, then semi-major axis.
        Geodesia.Da_Geocentriche_a_Geografiche(x, y, z, f2, l2, h2, Geodesia.Ecc2WGS84, Geodesia.AsseMinoreWGS84, Geodesia.AsseMaggioreWGS84)
        ' Eleven decimals of a radian is well under a millimetre on the ground.
        Assert.Equal(fi, f2, 11)
        Assert.Equal(lam, l2, 11)
        Assert.Equal(73, h2, 4)
    End Sub

    <Fact>
    Public Sub DatumShiftAndProjection_GaussBoagaRoundTrip()
        Dim s As CubeRefSys.SistemaRiferimento
        ' The lookup takes country, projection and datum names, fills s, and returns True when the
        ' system is found.
        Assert.True(Geodesia.LeggeDatumProiezioni("Italia", "Gauss-Boaga Fuso Ovest", "Roma40", s))
        Dim rs As New CubeRefSys
        Dim p = rs.GetRefSysParams(True)
        ' CS_PREDEF makes the conversions use the system in gps_predef.
        p.refSysType = CubeRefSys.RefSysTypeEnum.CS_PREDEF
        p.gps_predef = s
        rs.SetRefSysParams(p)
        Dim g As co3d, back As co3g
        rs.ConvertGPSLLHToGrid(New co3g With {.Lat = 45.4642, .Lon = 9.19, .Alt = 150}, g)
        ' Milan lies near 1515000 E, 5034000 N in the west zone.
        Assert.InRange(g.x, 1514000, 1516500)
        Assert.InRange(g.y, 5033000, 5035500)
        rs.ConvertGridToGPSLLH(g, back)
        ' The round trip passes through the Roma40 datum shift both ways and must still return the
        ' start to 1e-9 degrees and the height to the millimetre.
        Assert.Equal(45.4642, back.Lat, 9)
        Assert.Equal(9.19, back.Lon, 9)
        Assert.Equal(150, back.Alt, 3)
    End Sub

    <Fact>
    Public Sub LocalSystem_SimilarityOnTheGridAndBack()
        Dim utm = RefSysUTM(45, 9)
        Dim p = utm.GetRefSysParams(True)
        p.refSysType = CubeRefSys.RefSysTypeEnum.CS_LOCAL
        ' Grid (500000, 4982950) maps to local (1000, 2000); a = 0 with b = 1 gives the quarter
        ' turn, and dQuota lowers heights by 10.
        p.Locale = New CubeRefSys.ParametriLocali With {.XcG = 500000, .YcG = 4982950, .XcL = 1000, .YcL = 2000, .a = 0, .b = 1, .dQuota = -10}
        Dim loc As New CubeRefSys
        loc.SetRefSysParams(p)
        Dim llh As New co3g With {.Lat = 45.001, .Lon = 9.002, .Alt = 120}
        Dim g, l As co3d, back As co3g
        utm.ConvertGPSLLHToGrid(llh, g)
        loc.ConvertGPSLLHToGrid(llh, l)
        ' A quarter turn: grid east becomes local north.
        Assert.Equal(1000 - (g.y - 4982950), l.x, 6)
        Assert.Equal(2000 + (g.x - 500000), l.y, 6)
        ' 120 + (-10) = 110.
        Assert.Equal(110, l.z, 6)
        ' The inverse undoes the local similarity and then the UTM projection, returning to the
        ' original latitude and longitude.
        loc.ConvertGridToGPSLLH(l, back)
        Assert.Equal(45.001, back.Lat, 9)
        Assert.Equal(9.002, back.Lon, 9)
    End Sub

    <Fact>
    Public Sub CoordinateConversion_UTMPointIntoGaussBoaga()
        Dim sorgente = RefSysUTM(45, 9)
        Dim s As CubeRefSys.SistemaRiferimento
        Geodesia.LeggeDatumProiezioni("Italia", "Gauss-Boaga Fuso Ovest", "Roma40", s)
        Dim dest As New CubeRefSys
        dest.SetRefSysParams(New CubeRefSys.RefSysParams(CubeRefSys.RefSysTypeEnum.CS_PREDEF) With {.gps_predef = s})
        Dim llh As New co3g With {.Lat = 45.2, .Lon = 9.3, .Alt = 100}
        Dim utm, gb As co3d
        sorgente.ConvertGPSLLHToGrid(llh, utm)
        dest.ConvertGPSLLHToGrid(llh, gb)
        Using f As New ConversioneCoordinate.Frm_ConversioneCoordinate
            f.LineeGrigliaCartesiane = 1
            f.RisultatiCartesiane = {New ConversioneCoordinate.Frm_ConversioneCoordinate.RisultatoCartesiano With {.Nome = "1", .CoordinateOrigine = utm}}
            ' The result rows show the path of the conversion: CoordinateProvvisorie holds the
            ' intermediate latitude and longitude, and CoordinateModificate the destination grid.
            f.Converti(sorgente, dest)
            Dim r = f.RisultatiCartesiane(0)
            Assert.Equal(45.2, r.CoordinateProvvisorie.Lat, 9)
            Assert.Equal(9.3, r.CoordinateProvvisorie.Lon, 9)
            Assert.Equal(gb.x, r.CoordinateModificate.x, 4)
            Assert.Equal(gb.y, r.CoordinateModificate.y, 4)
            ' Gauss-Boaga west is UTM 32 on another datum with 1 000 000 m more false east.
            Assert.InRange(r.CoordinateModificate.x - utm.x, 999900, 1000100)
        End Using
    End Sub

    <Fact>
    Public Sub DefaultSystemFile_WrittenAndReadBack()
        ' A unique folder that does not exist yet, so the first read must fail and no other run's
        ' file can interfere.
        Dim f = IO.Path.Combine(IO.Path.GetTempPath(), "geo_" & Guid.NewGuid().ToString("N"), "CubeMgrRefSys.ini")
        Assert.False(New CubeRefSys().ReadFromFile(f))
        Dim rs = RefSysUTM(-33.9, 18.4)
        rs.WriteOnFile(f)
        Dim letto As New CubeRefSys
        Assert.True(letto.ReadFromFile(f))
        Dim p = letto.GetRefSysParams(False)
        ' Longitude 18.4 falls in zone 34, and latitude -33.9 puts it in the southern hemisphere.
        Assert.Equal("UTM zone 34S", p.gps_predef.Proiezione)
        Assert.Equal(CubeRefSys.RefSysTypeEnum.RstGeoAuto, p.refSysType)
        ' Southern UTM zones use a 10,000,000 m false northing.
        Assert.Equal(10000000, p.gps_predef.ProiezioneR.Nord0)
        IO.Directory.Delete(IO.Path.GetDirectoryName(f), True)
    End Sub

    <Fact>
    Public Sub PredefinedSystemDialog_ConfirmsTheSelectedSystem()
        Dim s As CubeRefSys.SistemaRiferimento
        Geodesia.LeggeDatumProiezioni("Italia", "UTM zone 33N", "ED50", s)
        Dim params As New CubeOfficeAppCore.Frm_refDatum.RefDatumDlgParams With {.SistemaRiferimento = s}
        Using f As New CubeOfficeAppCore.Frm_refDatum(params, False)
            ' The system is cleared after the dialog is built, so the value checked below must be
            ' written back by OK.
            params.SistemaRiferimento = Nothing
            f.Show()
            f.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
            Assert.False(f.Annulla)
            Assert.Equal("ED50", params.SistemaRiferimento.Datum)
            ' Zone 33 has central meridian 6·33 - 183 = 15.
            Assert.Equal(15, params.SistemaRiferimento.ProiezioneR.Long0)
        End Using
    End Sub

    <Fact>
    Public Sub SevenParameters_HelmertNormalEquationsRecoverTheShift()
        ' Local geocentric points made from WGS84 ones with a known shift; the form's unknowns in its
        ' order (scale, Rx, Ry, Rz, Tx, Ty, Tz), coordinates scaled by 1e-6 as the form does.
        Dim d As New CubeRefSys.DatumParams With {.Tx = 104.1, .Ty = 49.1, .Tz = 9.9, .Rx_arcsec = 0.971, .Ry_arcsec = -2.917, .Rz_arcsec = 0.714, .Fs_ppm = 11.68}
        ' Coordinates near 6e6 m become about 6, which keeps the coordinate columns close in size
        ' to the unit translation columns.
        Const Scala = 0.000001
        ' ReDim clears the shared arrays before the sums below accumulate into them.
        ReDim VarGlobal.Uda(6, 6), VarGlobal.Udl(6)
        ' Four points give twelve equations for seven unknowns.
        For Each ll In {({45.0, 9.0}), ({45.3, 9.6}), ({44.8, 10.1}), ({45.6, 9.2})}
            Dim x, y, z As Double
            Geodesia.Da_Geografiche_a_Geocentriche(ll(0) * Math.PI / 180, ll(1) * Math.PI / 180, 200, x, y, z, Geodesia.AsseMaggioreWGS84, Geodesia.Ecc2WGS84)
            Dim xl = x, yl = y, zl = z
            Geodesia.HelmertDaWGS84(d, xl, yl, zl)
            x *= Scala : y *= Scala : z *= Scala
            ' Each row holds the coefficients of the seven unknowns, then the observed local
            ' value; the x row is xl = s·x - Ry·z + Rz·y + Tx.
            Dim righe = {({x, 0, -z, y, 1, 0, 0, xl * Scala}), ({y, z, 0, -x, 0, 1, 0, yl * Scala}), ({z, -y, x, 0, 0, 0, 1, zl * Scala})}
            For Each r In righe
                For i = 0 To 6
                    ' Accumulates Aᵀl in Udl and AᵀA in Uda.
                    VarGlobal.Udl(i) += r(i) * r(7)
                    For j = 0 To 6
                        VarGlobal.Uda(i, j) += r(i) * r(j)
                    Next
                Next
            Next
        Next
        ' Solves in place, leaving the seven unknowns in Udl.
        Assert.True(VarGlobal.CalcoloMatrice(7))
        ' Arcseconds per radian, about 206264.8.
        Dim rho = 180 / Math.PI * 3600
        ' The scale unknown is the whole factor 1 + 11.68e-6, so subtracting 1 and multiplying by
        ' 1e6 gives ppm.
        Assert.Equal(11.68, (VarGlobal.Udl(0) - 1) * 1000000.0, 3)
        Assert.Equal(0.971, VarGlobal.Udl(1) * rho, 3)
        Assert.Equal(-2.917, VarGlobal.Udl(2) * rho, 3)
        Assert.Equal(0.714, VarGlobal.Udl(3) * rho, 3)
        ' The translations were solved in scaled units; dividing by Scala gives metres again.
        Assert.Equal(104.1, VarGlobal.Udl(4) / Scala, 2)
        Assert.Equal(9.9, VarGlobal.Udl(6) / Scala, 2)
    End Sub

    <Fact>
    Public Sub SevenParameters_SingularSystemIsRefused()
        ReDim VarGlobal.Uda(1, 1), VarGlobal.Udl(1)
        ' The second row is twice the first (determinant 4 - 4 = 0), so no unique solution exists.
        VarGlobal.Uda(0, 0) = 1 : VarGlobal.Uda(0, 1) = 2 : VarGlobal.Uda(1, 0) = 2 : VarGlobal.Uda(1, 1) = 4
        VarGlobal.Udl(0) = 3 : VarGlobal.Udl(1) = 6
        Assert.False(VarGlobal.CalcoloMatrice(2))
        ' On refusal, Udl is left as it was.
        Assert.Equal(3, VarGlobal.Udl(0))
    End Sub

    Private Shared Function Rete(misure As (A As String, B As String, Dh As Double, D As Double)()) As frm_CompensazioneAltimetrica
        ' Filled the way rito.Livellazione fills it: A is known (100 m), B and C unknown from 0.
        Dim f As New frm_CompensazioneAltimetrica(Nothing)
        f.NumeroNoti = 1
        f.PuntiNoti = {New frm_CompensazioneAltimetrica.PuntoQuota With {.Nome = "A", .Quota = 100}}
        f.NumeroIncogniti = 2
        f.PuntiIncogniti = {New frm_CompensazioneAltimetrica.PuntoQuota With {.Nome = "B"}, New frm_CompensazioneAltimetrica.PuntoQuota With {.Nome = "C"}}
        f.NumeroEquazioni = misure.Length
        ' One coefficient record per measure, filled in the same order as the grid rows.
        ReDim f.ListaCoefficienti(misure.Length - 1)
        Dim quota = Function(n As String) If(n = "A", 100.0, 0.0)
        Dim indice = Function(n As String) If(n = "A", 0, If(n = "B", 1, 2))
        For r = 0 To misure.Length - 1
            Dim m = misure(r)
            ' The first cell, True, marks the measure as used.
            f.DataGridViewMisure.Rows.Add(True, m.A, m.B)
            f.ListaCoefficienti(r).IndNuovo_1 = indice(m.A) : f.ListaCoefficienti(r).indNuovo_2 = indice(m.B)
            ' The start point gets -1 and the end point +1; the known point A gets 0 because its
            ' height is not an unknown.
            f.ListaCoefficienti(r).Mat1 = If(indice(m.A) = 0, 0, -1) : f.ListaCoefficienti(r).Mat2 = If(indice(m.B) = 0, 0, 1)
            ' Known term: approximate height difference minus measured; for A to B this is 0 - 100
            ' - 1 = -101.
            f.ListaCoefficienti(r).Tn = quota(m.B) - quota(m.A) - m.Dh
            f.ListaCoefficienti(r).Dislivello = m.Dh : f.ListaCoefficienti(r).Distanza = m.D
        Next
        Return f
    End Function

    <Fact>
    Public Sub Levelling_LoopMisclosureSpreadByDistance()
        ' Loop A-B-C-A misses by 6 mm over 4 km: each km takes 1.5 mm.
        Using f = Rete({("A", "B", 1.0, 1000), ("B", "C", 2.0, 1000), ("A", "C", 3.006, 2000)})
            Assert.True(f.Calcola())
            ' A-B-C gives 3.000 against 3.006 measured directly; weighted by distance, B (1 km
            ' along) gets 1.5 mm and C gets 3 mm.
            Assert.Equal(101.0015, f.QuoteCompensate(0), 6)
            Assert.Equal(103.003, f.QuoteCompensate(1), 6)
        End Using
    End Sub

    <Fact>
    Public Sub Levelling_PointNotTiedToAKnownOneIsRefused()
        Using f = Rete({("A", "B", 1.0, 1000), ("B", "C", 2.0, 1000)})
            ' With A-B unticked, B and C are tied only to each other and never to A, so the
            ' calculation refuses.
            f.DataGridViewMisure.Rows(0).Cells(0).Value = False
            Assert.False(f.Calcola())
        End Using
    End Sub

End Class

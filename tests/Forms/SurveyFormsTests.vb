Imports CubeDoc.Types
Imports CubeOfficeAppCore
Imports Xunit
Imports RotoParams = CubeOfficeAppCore.Frm_RotoTraslazione.RotoParamsType

Namespace Forms

    Public Class RotoTraslazioneTests

        ''' <summary>
        ''' Checks x, y and z separately, each rounded to six decimal places, so the small floating
        ''' error left by the fitted transforms still passes.
        ''' </summary>
        Private Shared Sub Vicino(atteso As co3d, p As co3d)
            Assert.Equal(atteso.x, p.x, 6)
            Assert.Equal(atteso.y, p.y, 6)
            Assert.Equal(atteso.z, p.z, 6)
        End Sub

        ' Old points turned by 90 degrees about the origin, moved by (100, 200) and raised by 5.
        Private Shared ReadOnly Vecchi As co3d() = {New co3d(0, 0, 10), New co3d(10, 0, 11), New co3d(0, 20, 12)}
        ''' <summary>
        ''' Each new point is the old one turned a quarter turn anticlockwise, then shifted; for
        ''' example, old (10, 0) turns to (0, 10), becomes (100, 210), and its height goes from 11
        ''' to 16.
        ''' </summary>
        Private Shared ReadOnly Nuovi As co3d() = {New co3d(100, 200, 15), New co3d(100, 210, 16), New co3d(80, 200, 17)}

        <Fact>
        Public Sub RototraslazionePianaRitrovaRotazioneETraslazione()
            ' Mode 1 fits the plane roto-translation from the three pairs; .Value is read
            ' directly, so an empty result fails the test here.
            Dim p = RotoParams.Calcola(1, Vecchi, Nuovi).Value
            ' (5, 5) turns to (-5, 5) and shifts to (95, 205); the last argument decides the
            ' height: False leaves z at 3, True adds the fitted 5 to give 8.
            Vicino(New co3d(95, 205, 3), p.rototraslaPunto(5, 5, 3, False))
            Vicino(New co3d(95, 205, 8), p.rototraslaPunto(5, 5, 3, True))
        End Sub

        <Fact>
        Public Sub AffineRichiedeTrePuntiERiproduceLaScala()
            ' The affine mode returns no value when given only two pairs.
            Assert.False(RotoParams.Calcola(3, {Vecchi(0), Vecchi(1)}, {Nuovi(0), Nuovi(1)}).HasValue)
            ' The targets are stretched by 2 along x and 3 along y, so the affine fit must recover
            ' a scale, not just a turn.
            Dim doppi = Nuovi.Select(Function(c) New co3d(2 * c.x, 3 * c.y, c.z)).ToArray()
            Dim p = RotoParams.Calcola(3, Vecchi, doppi).Value
            ' The plane image (95, 205) stretched by (2, 3) gives (190, 615); with False the
            ' height stays 0.
            Vicino(New co3d(190, 615, 0), p.rototraslaPunto(5, 5, 0, False))
        End Sub

        <Fact>
        Public Sub ProiettivaConPuntiAllineatiNonSiCalcola()
            Dim allineati = {New co3d(0, 0, 0), New co3d(1, 1, 0), New co3d(2, 2, 0), New co3d(3, 3, 0)}
            ' Four points on one line leave the projective fit undetermined, so it returns no
            ' value.
            Assert.False(RotoParams.Calcola(4, allineati, allineati).HasValue)
            Dim quadrato = {New co3d(0, 0, 0), New co3d(1, 0, 0), New co3d(1, 1, 0), New co3d(0, 1, 0)}
            Dim trapezio = {New co3d(0, 0, 0), New co3d(2, 0, 0), New co3d(1.5, 1, 0), New co3d(0.5, 1, 0)}
            ' A square onto a trapezoid cannot be matched by an affine map, so this case needs the
            ' projective mode.
            Dim p = RotoParams.Calcola(4, quadrato, trapezio).Value
            Vicino(New co3d(1.5, 1, 0), p.rototraslaPunto(1, 1, 0, False))
            ' The eighth parameter must come out non-zero for this non-affine mapping.
            Assert.NotEqual(0.0, p.ValR(7))
        End Sub

    End Class

    Public Class EsportaCoordinateTests

        <Fact>
        Public Sub GsiScriveNomeECoordinateInMillimetriConSegno()
            ' Coordinates are written in millimetres, rounded, with their sign: 1234.5678 becomes
            ' 1234568, -5.0 becomes -5000, and 100.0 becomes 100000.
            Assert.Equal("*110007+0000000000000A10 81..10+0000000001234568 82..10-0000000000005000 83..10+0000000000100000 ",
                         Frm_EsportaCoordinateLibretto.RigaFile("expgsi16", 7, "A10", 1234.5678, -5.0, 100.0, ""))
            ' In the 8-character format, 1234567.89 m is 1234567890 mm, and only its last eight
            ' digits, 34567890, fit the field.
            Assert.Equal("110001+00000A10 81..10+34567890 82..10+00000000 83..10+00000000 ",
                         Frm_EsportaCoordinateLibretto.RigaFile("expgsi8", 1, "A10", 1234567.89, 0, 0, ""))
        End Sub

    End Class

    Public Class LibrettoTests

        ''' <summary>
        ''' Every measure is horizontal (V 100 gon) with a 1.5 target height, so a point's height
        ''' changes only by the station height minus 1.5.
        ''' </summary>
        Private Shared Function Misura(nome As String, hz As Double, sd As Double) As frm_leggeFileLibretto.MisuraL
            Return New frm_leggeFileLibretto.MisuraL With {.Nome = nome, .Hz = hz, .V = 100, .SD = sd, .Hp = 1.5}
        End Function

        ' A stands on a job point and is oriented on B; C, measured from A, is the next station,
        ' oriented back on A.
        <Fact>
        Public Sub StazioniConcatenateOrientateSuiPuntiNoti()
            Dim a As New frm_leggeFileLibretto.StazioneL With {.Nome = "A", .Hs = 1.5}
            a.Misure.AddRange({Misura("B", 50, 0), Misura("C", 150, 10)})
            Dim c As New frm_leggeFileLibretto.StazioneL With {.Nome = "C", .Hs = 1.6}
            c.Misure.AddRange({Misura("A", 0, 10), Misura("D", 100, 5)})
            Dim noti As New Dictionary(Of String, co3d) From {{"A", New co3d(100, 100, 10)}, {"B", New co3d(100, 200, 0)}}
            ' C is listed before A, so the calculation must solve A, the station on a job point,
            ' before it can place C.
            frm_leggeFileLibretto.Calcola(New List(Of frm_leggeFileLibretto.StazioneL) From {c, a}, noti)
            Assert.Equal(2S, a.Misure(0).TipoPunto)
            Assert.False(a.Misure(0).Calcolata)
            ' A sees B (due north) at Hz 50, so C at Hz 150 lies due east at 10 m: (110, 100),
            ' height 10 + 1.5 - 1.5.
            Vicino(New co3d(110, 100, 10), c.Pos)
            ' From C, A lies due west and is read at Hz 0, so D at Hz 100 lies due north at 5 m:
            ' (110, 105), height 10 + 1.6 - 1.5 = 10.1.
            Vicino(New co3d(110, 105, 10.1), c.Misure(1).Pos)
        End Sub

        <Fact>
        Public Sub GsiSeparaStazioniEMisure()
            ' The first line carries station coordinates (words 84, 85 and 86) and the instrument
            ' height (88); the second carries a measure. The test expects one station holding one
            ' measure.
            Dim l = frm_leggeFileLibretto.LeggiGSI({"*110001+00000000000000S1 84..10+0000000000100000 85..10+0000000000200000 86..10+0000000000010000 88..10+0000000000001500",
                                                    "*110002+0000000000000P10 21.322+0000000010000000 22.322+0000000010000000 31..00+0000000000012345 87..10+0000000000001300"})
            Assert.Single(l)
            Assert.True(l(0).Nota)
            Vicino(New co3d(100, 200, 10), l(0).Pos)
            Assert.Equal("P10", l(0).Misure(0).Nome)
            Assert.Equal(100.0, l(0).Misure(0).Hz, 6)
            Assert.Equal(12.345, l(0).Misure(0).SD, 6)
            Assert.Equal(1.3, l(0).Misure(0).Hp, 6)
        End Sub

        ''' <summary>
        ''' Same check as in RotoTraslazioneTests; each test class has its own private copy.
        ''' </summary>
        Private Shared Sub Vicino(atteso As co3d, p As co3d)
            Assert.Equal(atteso.x, p.x, 6)
            Assert.Equal(atteso.y, p.y, 6)
            Assert.Equal(atteso.z, p.z, 6)
        End Sub

    End Class

    Public Class PuntiComuniTests

        <Fact>
        Public Sub RestanoSoloIPuntiGiaPresentiNelLavoro()
            var_global.createAndActivateDocument(New CubeDoc.CubeDocument.CreateCubeDocumentOptions With {.createLayer0 = True})
            var_global.getActiveDocument().GetPuntiTopo().AddNewPoint("P1").AddFixedCoords(True, New co3d(1, 2, 3))
            ' The points manager holds shared state, so earlier tests' imports are cleared first.
            CommonPtsMgr.Clear()
            CommonPtsMgr.RegisterAsImportedPoint(CubeDoc.PointCoordSourceType.TotalStationShot, 7, "p1", New co3d(1.5, 2, 3))
            CommonPtsMgr.RegisterAsImportedPoint(CubeDoc.PointCoordSourceType.TotalStationShot, 8, "N9", New co3d(0, 0, 0))
            ' "p1" is paired with the job's "P1" even though the case differs, while "N9" has no
            ' match.
            Assert.Equal(1, CommonPtsMgr.RemoveNonCommonPoints())
            ' The pair keeps the job's coordinates (x = 1), not the imported 1.5.
            Assert.Equal(1.0, CommonPtsMgr.Importati(0).Esistenti.x, 6)
            Assert.True(CommonPtsMgr.AreThereExistingTopoPoints)
        End Sub

    End Class

End Namespace

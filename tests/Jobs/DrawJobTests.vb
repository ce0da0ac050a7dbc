Imports Xunit
Imports CubeOffice

Namespace Jobs

    ' The draw commands typed on the command line, each ending with its entity in the drawing.
    <Collection("rito"), Trait("Category", "Rito")>
    Public Class DrawJobTests
        Inherits SenzaSnap

        Public Sub New(f As RitoFixture)
            MyBase.New(f)
            ' Picks by typed point find only what the window shows.
            F.Digita("zoomfi", "-10,-10", "40,20")
        End Sub

        ' Answers the text dialog with this text.
        Private TestoDaDare As String

        ' Types the lines, closing any message box the command shows; returns the new entities and the boxes' texts.
        Private Function Disegna(avvisi As List(Of String), ParamArray righe() As String) As List(Of CubeDoc.Types.Disegno)
            ' The count taken before typing marks where the new entities begin: with 5 entities
            ' before and 7 after, the loop below returns indices 6 and 7, so the entity list is
            ' read as 1-based and new entities as added at its end.
            Dim prima = Ents.GetCount()
            ' Message boxes are answered with Cancel and their texts go into avvisi; the callback
            ' handles the text dialog, and all of this applies only while the lines are typed
            ' inside this Using.
            Using Rispondi(DialogResult.Cancel, avvisi,
                           Sub(fm)
                               ' Only a visible text dialog is filled; its text box is a
                               ' non-public field reached by reflection, and setting DialogResult
                               ' to OK closes the modal form with that text.
                               If TypeOf fm Is CubeOfficeAppCore.frm_txt AndAlso fm.Visible Then
                                   ' GetValue returns Object, so .Text is a late-bound call;
                                   ' TestoDaDare stays Nothing unless a test sets it, because
                                   ' xUnit builds a new class instance for each test.
                                   fm.GetType().GetField("TxtTesto", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(fm).Text = TestoDaDare
                                   fm.DialogResult = DialogResult.OK
                               End If
                           End Sub)
                For Each r In righe
                    ' "clic x,y": a click on the drawing at that point (selection reads the clicked pixel).
                    If r.StartsWith("clic ") Then
                        ' For "clic 23,8" the prefix of 5 characters is cut, leaving "23,8".
                        r = r.Substring(5)
                        Dim c = r.Split(","c)
                        ' The real point is turned into window pixels and stored as the click,
                        ' then the same "23,8" text is typed on the next line as well.
                        F.Main.ScrClick = New Point(CInt(F.Main.mCAD2DWindow.R2S2D.RealToScreenX(Val(c(0)))), CInt(F.Main.mCAD2DWindow.R2S2D.RealToScreenY(Val(c(1)))))
                    End If
                    F.Digita(r)
                Next
            End Using
            Dim nuove As New List(Of CubeDoc.Types.Disegno)
            For i = prima + 1 To Ents.GetCount()
                nuove.Add(Ents.EntDisPiantaByIndex(i))
            Next
            Return nuove
        End Function

        <Fact>
        Public Sub PolilineaChiusaEFineConUnSoloVerticeRifiutata()
            Dim avvisi As New List(Of String)
            ' A polyline ended after one vertex gives no entity and exactly one warning.
            Assert.Empty(Disegna(avvisi, "polilinea", "0,0", "f"))
            Assert.Single(avvisi)
            ' The next call does not retype "polilinea": after the warning the command is still
            ' waiting for vertices, so these points extend it and "c" closes it.
            Dim n = Disegna(Nothing, "10,0", "10,10", "c")
            Assert.Single(n)
            Assert.True(DirectCast(n(0), CubeDoc.Types.PolylineEntity).IsClosed())
        End Sub

        <Fact>
        Public Sub PuntoRettangoloPoligonoConLatiRifiutati()
            Assert.Single(Disegna(Nothing, "punto", "3,4"))
            Dim r = Disegna(Nothing, "rettangolo", "0,0", "4,2")
            ' The rectangle from 0,0 to 4,2 has sides 4 and 2, so area 8.
            Assert.Equal(8.0, r.Single().AreaPoligono(), 6)
            Dim avvisi As New List(Of String)
            ' A count of 2 sides is refused with one warning, and the command keeps asking, so "6"
            ' alone completes it below.
            Assert.Empty(Disegna(avvisi, "poligono", "0,0", "5,0", "2"))
            Assert.Single(avvisi)
            Dim p = Disegna(Nothing, "6")
            ' The test expects the first vertex at y 5, which is the distance from 0,0 to 5,0.
            Assert.Equal(5.0, p.Single().VertexCoords(1).y, 6)
        End Sub

        <Fact>
        Public Sub Cerchi()
            Dim c = Disegna(Nothing, "cerchioce", "0,0", "2")
            Dim d = Disegna(Nothing, "cerchio2p", "0,0", "4,0")
            Dim e = Disegna(Nothing, "cerchio3p", "1,0", "0,1", "-1,0")
            ' Each of the three circle commands is expected to add exactly one entity.
            Assert.Equal(3, c.Count + d.Count + e.Count)
        End Sub

        <Fact>
        Public Sub ArchiConRaggioTroppoCortoRifiutato()
            Assert.Single(Disegna(Nothing, "arco3p", "1,0", "0,1", "-1,0"))
            Dim avvisi As New List(Of String)
            ' Between 1,0 and -1,0 the distance is 2, so a radius of 1 is expected to be refused
            ' while 2 is accepted.
            Assert.Empty(Disegna(avvisi, "arcoinfi", "1,0", "-1,0", "1"))
            Assert.Single(avvisi)
            Assert.Single(Disegna(Nothing, "arcoinfi", "1,0", "-1,0", "2"))
            Assert.Single(Disegna(Nothing, "arcocera", "0,0", "1", "1,0", "0,1"))
        End Sub

        <Fact>
        Public Sub EllisseFaccia3D()
            Assert.Single(Disegna(Nothing, "ellisse", "0,0", "4,0", "2"))
            ' Three typed corners give a face with three vertices.
            Assert.Equal(3, Disegna(Nothing, "faccia3d", "0,0", "4,0", "4,4").Single().VertexCount)
        End Sub

        <Fact>
        Public Sub CerchioTangenteADueLineeConRaggioDigitato()
            Disegna(Nothing, "linea", "28,-9", "38,-9", "")
            Disegna(Nothing, "linea", "28,-9", "28,-2", "")
            ' The typed radius draws the circle at once, 2 away from both lines.
            Dim c = Disegna(Nothing, "cerchiottr", "35,-9", "28,-6", "2").Single()
            Rito_ResettaComandi.ResettaComandi()
            Assert.Equal(2.0, c.VertexCoords(2).x, 6)
            Assert.Equal(2.0, c.VertexCoords(1).x - 28, 6)
            Assert.Equal(2.0, c.VertexCoords(1).y + 9, 6)
            ' Two parallel lines have no circle: it warns and asks for the first entity again.
            Disegna(Nothing, "linea", "33,-8", "33,-2", "")
            Dim avvisi As New List(Of String)
            ' The added line x = 33 is parallel to x = 28, which is picked at 28,-3.
            Assert.Empty(Disegna(avvisi, "cerchiottr", "28,-3", "33,-4", "1"))
            Assert.Single(avvisi)
            ' The instruction label must then show the loader's message 1234.
            Assert.Equal(CubeOfficeAppCore.MsgLoaderImp.GetMsg(1234), F.Main.LblIstruz.Text)
            Rito_ResettaComandi.ResettaComandi()
            ' The picked segment of a polyline stands for a line.
            Using Rispondi(DialogResult.No) : F.Main.NuovoLavoroSub(True) : End Using
            Disegna(Nothing, "polilinea", "40,-2", "40,-9", "50,-9", "f")
            Disegna(Nothing, "linea", "50,-9", "50,-2", "")
            F.Digita("zoomli")
            ' The picks hit the polyline segment y = -9 and the line x = 50; radius 1 puts the
            ' centre at 50-1, -9+1 = 49,-8.
            Dim t = Disegna(Nothing, "cerchiottr", "45,-9", "50,-5", "1").Single()
            Rito_ResettaComandi.ResettaComandi()
            Assert.Equal(49.0, t.VertexCoords(1).x, 6)
            Assert.Equal(-8.0, t.VertexCoords(1).y, 6)
        End Sub

        <Fact>
        Public Sub TestoDinamicoConAltezzaNullaRifiutata()
            Dim avvisi As New List(Of String)
            ' A height of 0 is refused with one warning, and the command then takes 3 as the
            ' height and "ciao" as the text.
            Assert.Empty(Disegna(avvisi, "testodin", "0,0", "10,0", "0"))
            Assert.Single(avvisi)
            Dim t = Disegna(Nothing, "3", "ciao", "x")
            Assert.Equal("ciao", t.Single().Stri)
        End Sub

        <Fact>
        Public Sub CampitureDaVerticiEDaPolilinea()
            ' A fill from typed vertices needs no pick, so these points need not lie inside the
            ' zoom window.
            Assert.Single(Disegna(Nothing, "campvertici", "200,200", "210,200", "210,210", "f"))
            Disegna(Nothing, "polilinea", "12,1", "16,1", "16,5", "c")
            ' 16,3 lies on the side x = 16 of the closed polyline drawn just before.
            Assert.Single(Disegna(Nothing, "campent", "16,3"))
            Dim avvisi As New List(Of String)
            Disegna(Nothing, "linea", "12,8", "16,8")
            ' The pick at 14,8 hits the open line from 12,8 to 16,8, which gives no fill and one
            ' warning.
            Assert.Empty(Disegna(avvisi, "campent", "14,8"))
            Assert.Single(avvisi)
        End Sub

        <Fact>
        Public Sub TestoDalDialogo()
            ' Set before typing so the callback fills the text dialog with it.
            TestoDaDare = "quota"
            Dim t = Disegna(Nothing, "testo", "0,-3", "5,-3")
            Assert.Equal("quota", t.Single().Stri)
        End Sub

        <Fact>
        Public Sub BarbettaTraDuePolilineeStessaLineaRifiutata()
            Disegna(Nothing, "polilinea", "20,1", "26,1", "f")
            Disegna(Nothing, "polilinea", "20,4", "26,4", "f")
            Dim avvisi As New List(Of String)
            ' Both picks at 23,1 fall on the same polyline, which is refused with one warning.
            Assert.Empty(Disegna(avvisi, "barbetta", "23,1", "23,1"))
            Assert.Single(avvisi)
            ' Picking the second polyline at 23,4, then typing 1, completes it with more than
            ' three new entities.
            Assert.True(Disegna(Nothing, "23,4", "1").Count > 3)
        End Sub

        <Fact>
        Public Sub PuntiEquidistantiSuUnaPolilinea()
            Disegna(Nothing, "polilinea", "20,8", "26,8", "f")
            Dim punti = CubeOfficeAppCore.var_global.getActiveDocument().GetPuntiTopo()
            Dim prima = punti.GetCount()
            ' The click lands on the polyline from 20,8 to 26,8; the answers that follow are
            ' expected to add exactly two topographic points.
            Disegna(Nothing, "puntiequistep", "clic 23,8", "ins", "p", "2", "EQ1")
            Assert.Equal(prima + 2, punti.GetCount())
        End Sub

        <Fact>
        Public Sub Arco3pPassaPerIlSecondoPunto()
            Dim a = Disegna(Nothing, "arco3p", "1,0", "0,1", "-1,0").Single()
            ' m is the y of vertex 2 plus half its z; for the arc through 1,0, 0,1 and -1,0 the
            ' centre is 0,0 and the radius 1, so the asserts hold only for m = -π/2 (or 3π/2),
            ' with y measured as minus the sine.
            Dim m = a.VertexCoords(2).y + a.VertexCoords(2).z / 2
            Assert.Equal(0.0, a.VertexCoords(1).x + a.VertexCoords(2).x * Math.Cos(m), 6)
            Assert.Equal(1.0, a.VertexCoords(1).y - a.VertexCoords(2).x * Math.Sin(m), 6)
        End Sub

        ' A zoom factor typed in the middle of a line: the line then goes on from its first point.
        <Fact>
        Public Sub FattoreZoomDigitatoDuranteUnaLinea()
            ' The zoom factor typed is the current one, and the line must still end at x 5.
            Dim l = Disegna(Nothing, "linea", "0,300", "zoomfactor", CStr(F.Main.FattZoom), "5,300", "")
            Assert.Single(l)
            Assert.Equal(5.0, l(0).VertexCoords(2).x, 6)
        End Sub

        ' A point whose foot falls before point 1 of the line takes the height on the side away from point 2.
        <Fact>
        Public Sub CogoproiezPrimaDelPrimoPunto()
            ' The line rises by 10 over 100 units; the foot at x -25 lies 25 units before point 1,
            ' so its height is 10 - 2.5 = 7.5.
            Disegna(Nothing, "cogoproiez", "0,0,10", "100,0,20", "-25,5", "PRJ1", "", "")
            Dim p = Doc.GetPuntiTopo().PointByName("PRJ1")
            Assert.Equal(7.5, p.Pos.z, 4)
            p.Sel = False
            Rito_ResettaComandi.ResettaComandi()
        End Sub

        ' Centre and typed radius, or centre and a point on it: both make a circle (type 3, vertex 2.x the radius).
        <Fact>
        Public Sub CerchioceConRaggioDigitatoOPuntoEUnCerchio()
            Dim c = Disegna(Nothing, "cerchioce", "1,1", "2").Single()
            ' From 1,1 to 4,5 the offsets are 3 and 4, so the radius is 5.
            Dim d = Disegna(Nothing, "cerchioce", "1,1", "4,5").Single()
            For Each e In {c, d}
                Assert.Equal(CubeDoc.Types.EntityTypeEnum.Cerchio, e.EntityType)
                Assert.Equal(1.0, e.VertexCoords(1).x, 6)
                Assert.Equal(1.0, e.VertexCoords(1).y, 6)
            Next
            Assert.Equal(2.0, c.VertexCoords(2).x, 6)
            Assert.Equal(5.0, d.VertexCoords(2).x, 6)
            Rito_ResettaComandi.ResettaComandi()
        End Sub

        ' Two lines that meet at the origin still have their tangent circle.
        <Fact>
        Public Sub CerchioTangenteADueLineeCheSiIncontranoNellOrigine()
            Disegna(Nothing, "linea", "0,0", "10,0", "")
            Disegna(Nothing, "linea", "0,0", "0,10", "")
            Dim avvisi As New List(Of String)
            ' Picks at 5,0 and 0,5 on the two axis lines with radius 2 give centre 2,2 and no
            ' warning.
            Dim c = Disegna(avvisi, "cerchiottr", "5,0", "0,5", "2")
            Rito_ResettaComandi.ResettaComandi()
            Assert.Empty(avvisi)
            Assert.Equal(2.0, c.Single().VertexCoords(2).x, 6)
            Assert.Equal(2.0, c.Single().VertexCoords(1).x, 6)
            Assert.Equal(2.0, c.Single().VertexCoords(1).y, 6)
        End Sub
    End Class

End Namespace

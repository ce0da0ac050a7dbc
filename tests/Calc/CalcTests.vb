Imports Xunit
Imports CubeDoc.Types
Imports CubeOfficeAppCore

Namespace CalcTests

    Public Class CalcTests

        ''' <summary>
        ''' Wraps TriangolaPunti for tests that have only an outline. Heights are all zero, and pq
        ''' lists points 1 to nContorno in order as the outline, leaving index 0 unused like the
        ''' coordinate arrays. The result and the arrays tx and ty come straight from
        ''' TriangolaPunti, and tz is discarded.
        ''' </summary>
        Private Shared Function Triangola(x As Double(), y As Double(), nContorno As Integer, ByRef tx As Double(), ByRef ty As Double()) As Boolean
            Dim z(x.Length - 1) As Double
            Dim pq(nContorno) As Integer
            For i = 1 To nContorno
                pq(i) = i
            Next
            Dim tz() As Double = Nothing
            Return New ClassTri().TriangolaPunti(x, y, z, pq, nContorno, Nothing, Nothing, tx, ty, tz, 0)
        End Function

        <Fact>
        Public Sub SquareWithCentreGivesFourTrianglesAndDuplicateIsLogged()
            Dim tx() As Double = Nothing, ty() As Double = Nothing
            Dim t As New ClassTri
            ' Index 0 of each array is unused. Points 1 to 4 are the square's corners, and points
            ' 5 and 6 both sit at (5,5), so the centre is given twice.
            Dim x = {0.0, 0, 10, 10, 0, 5, 5}, y = {0.0, 0, 0, 10, 10, 5, 5}
            Dim z(6) As Double, tz() As Double = Nothing
            Assert.True(t.TriangolaPunti(x, y, z, {0, 1, 2, 3, 4}, 4, Nothing, Nothing, tx, ty, tz, 0))
            ' Triangle vertices come back in tx as consecutive triples from index 1. Four
            ' triangles therefore end at upper bound 3 × 4 = 12, and the repeated centre adds no
            ' extra triangle.
            Assert.Equal(12, tx.GetUpperBound(0))
            ' The duplicate centre point does not set ErroreTri.
            Assert.False(t.ErroreTri)
        End Sub

        <Fact>
        Public Sub TrianglesAreDelaunay()
            Dim x = {0.0, 0, 10, 12, 1, 5, 3}, y = {0.0, 0, 0, 9, 11, 6, 2}
            Dim tx() As Double = Nothing, ty() As Double = Nothing
            Assert.True(Triangola(x, y, 4, tx, ty))
            ' Triangle f holds indices 3f−2, 3f−1 and 3f, so integer division of the upper bound
            ' by 3 gives the triangle count.
            For f = 1 To tx.GetUpperBound(0) \ 3
                Dim ax = tx(3 * f - 2), ay = ty(3 * f - 2), bx = tx(3 * f - 1), by = ty(3 * f - 1), cx = tx(3 * f), cy = ty(3 * f)
                ' Circumcentre formula: d is four times the triangle's signed area and is zero
                ' only for collinear corners. ux and uy are the point equidistant from all three
                ' corners.
                Dim d = 2 * (ax * (by - cy) + bx * (cy - ay) + cx * (ay - by))
                Dim ux = ((ax * ax + ay * ay) * (by - cy) + (bx * bx + by * by) * (cy - ay) + (cx * cx + cy * cy) * (ay - by)) / d
                Dim uy = ((ax * ax + ay * ay) * (cx - bx) + (bx * bx + by * by) * (ax - cx) + (cx * cx + cy * cy) * (bx - ax)) / d
                Dim r = Math.Sqrt((ax - ux) ^ 2 + (ay - uy) ^ 2)
                For i = 1 To 6
                    ' Empty-circle check: no input point, the corners included, may lie strictly
                    ' inside the circumcircle. The 1e-6 slack lets the triangle's own corners,
                    ' which lie exactly at r, pass despite rounding.
                    Assert.True(Math.Sqrt((x(i) - ux) ^ 2 + (y(i) - uy) ^ 2) >= r - 0.000001)
                Next
            Next
        End Sub

        <Fact>
        Public Sub ConcaveOutlineKeepsOnlyInsideTriangles()
            ' an L: its area (75) is the sum of the triangles kept
            Dim x = {0.0, 0, 10, 10, 5, 5, 0}, y = {0.0, 0, 0, 5, 5, 10, 10}
            Dim tx() As Double = Nothing, ty() As Double = Nothing
            Assert.True(Triangola(x, y, 6, tx, ty))
            Dim area = 0.0
            For f = 1 To tx.GetUpperBound(0) \ 3
                ' Half the absolute cross product of two sides is each triangle's area. The L
                ' covers 10×5 + 5×5 = 75, so any triangle kept in the notch between (5,5), (10,5)
                ' and (5,10) would push the sum above 75.
                area += Math.Abs((tx(3 * f - 1) - tx(3 * f - 2)) * (ty(3 * f) - ty(3 * f - 2)) - (ty(3 * f - 1) - ty(3 * f - 2)) * (tx(3 * f) - tx(3 * f - 2))) / 2
            Next
            Assert.Equal(75, area, 6)
        End Sub

        <Fact>
        Public Sub BreakLineBecomesATriangleSide()
            ' a diamond whose Delaunay diagonal is 2-4; the break line 1-3 forces the other one
            Dim x = {0.0, 0, 5, 10, 5}, y = {0.0, 0, -1, 0, 1}, z(4) As Double
            Dim tx() As Double = Nothing, ty() As Double = Nothing, tz() As Double = Nothing
            ' After the outline indices 0 to 4, the entries 1 and 3 name the break line's two
            ' points.
            Assert.True(New ClassTri().TriangolaPunti(x, y, z, {0, 1, 2, 3, 4, 1, 3}, 4, Nothing, {0, 2}, tx, ty, tz, 0))
            ' Upper bound 6 means exactly two triangles. The circle through points 1, 2 and 3 has
            ' centre (5,12) and radius 13, and point 4 lies 11 from that centre, so the Delaunay
            ' rule alone would never take side 1-3.
            Assert.Equal(6, tx.GetUpperBound(0))
            For f = 1 To 2
                ' Every triangle holding both an x = 0 and an x = 10 vertex means both triangles
                ' share side 1-3.
                Assert.Contains(0.0, {tx(3 * f - 2), tx(3 * f - 1), tx(3 * f)})
                Assert.Contains(10.0, {tx(3 * f - 2), tx(3 * f - 1), tx(3 * f)})
            Next
        End Sub

        ''' <summary>
        ''' Two triangles split the 10×10 square along its diagonal a-c, all at height z, so the
        ''' surface is flat.
        ''' </summary>
        Private Shared Function Quadrato(z As Double) As List(Of co3d())
            Dim a As New co3d(0, 0, z), b As New co3d(10, 0, z), c As New co3d(10, 10, z), d As New co3d(0, 10, z)
            Return New List(Of co3d()) From {New co3d() {a, b, c}, New co3d() {a, c, d}}
        End Function

        <Fact>
        Public Sub VolumeOfAPrismAndOfTheOverlapOnly()
            Dim sopra, sotto, area As Double
            CalcDTM.VolumeTraSuperfici(Quadrato(0), Quadrato(5), sopra, sotto, area)
            ' The second surface lies 5 above the first over all 100 square units. So 5 × 100 =
            ' 500 goes to sopra and nothing goes to sotto.
            Assert.Equal(500, sopra, 6)
            Assert.Equal(0, sotto, 6)
            Assert.Equal(100, area, 6)
            ' a face of one triangle, half the square, sloping from -1 to +1 across it
            Dim inclinata As New List(Of co3d()) From {New co3d() {New co3d(0, 0, -1), New co3d(10, 0, 1), New co3d(10, 10, 1)}}
            CalcDTM.VolumeTraSuperfici(Quadrato(0), inclinata, sopra, sotto, area)
            ' Area counts only where both surfaces exist: the half-square of 50, not the first
            ' surface's 100.
            Assert.Equal(50, area, 6)
            ' The sloping face is the plane z = −1 + x/5. Its mean over the triangle is its value
            ' at the centroid x = 20/3, which is 1/3, so sopra minus sotto must be 50 × 1/3.
            Assert.Equal(sopra, sotto + 50 * (1.0 / 3), 6)
        End Sub

        <Fact>
        Public Sub ContourOfAPlaneTinIsOneJoinedLine()
            ' z = x over the square 0..10: level 2.5 is the line x = 2.5 across both triangles
            Dim a As New co3d(0, 0, 0), b As New co3d(10, 0, 10), c As New co3d(10, 10, 10), d As New co3d(0, 10, 0)
            Dim facce As New List(Of co3d()) From {New co3d() {a, b, c}, New co3d() {a, c, d}}
            Dim linee = CalcCurve.CurveDiLivello(facce, 2.5)
            Assert.Single(linee)
            ' The level cuts edge a-b at (2.5,0), the shared diagonal a-c at (2.5,2.5) and edge
            ' c-d at (2.5,10). The two triangles' pieces meet at the diagonal point and must be
            ' joined into one line of three points.
            Assert.Equal(3, linee(0).Count)
            Assert.All(linee(0), Sub(p) Assert.Equal(2.5, p.x, 9))
            ' The line's two ends are the points at y = 0 and y = 10.
            Assert.Equal(10, Math.Abs(linee(0)(0).y - linee(0)(2).y), 9)
            ' a level through an inner vertex: one line through it, no piece twice
            Dim e As New co3d(5, 5, 5)
            ' Here a and d are at height 0, b and c at 10, and e at 5. The level crosses a-b at
            ' (5,0) and c-d at (5,10) and passes through e, which every triangle touches. The
            ' pieces must merge into one three-point line with no segment repeated.
            Dim ventaglio As New List(Of co3d()) From {New co3d() {a, b, e}, New co3d() {b, c, e}, New co3d() {c, d, e}, New co3d() {d, a, e}}
            linee = CalcCurve.CurveDiLivello(ventaglio, 5)
            Assert.Single(linee)
            Assert.Equal(3, linee(0).Count)
        End Sub

        <Fact>
        Public Sub ImageCropResizeAndRotate()
            Dim bmp As New Bitmap(4, 4)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
            End Using
            ' The single red pixel at (2,1) shows where the crop moves the image content.
            bmp.SetPixel(2, 1, Color.Red)
            Dim c As New CalcRaster
            ' corners in any order
            Assert.True(c.RitagliaImmagine(bmp, New Point(3, 3), New Point(1, 0), Color.Black))
            ' Corners (3,3) and (1,0) give width 3 − 1 = 2 and height 3 − 0 = 3, so the larger
            ' corner's row and column are left out. The red pixel moves from (2,1) to (1,1).
            Assert.Equal(New Size(2, 3), bmp.Size)
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(1, 1).ToArgb())
            ' Corners sharing x = 1 give zero width, and the crop is refused.
            Assert.False(c.RitagliaImmagine(bmp, New Point(1, 1), New Point(1, 2), Color.Black))
            ' Factor 2 doubles both sides, from 2×3 to 4×6.
            Assert.True(c.RidimensionaImmagine(bmp, 2, Color.Black))
            Assert.Equal(New Size(4, 6), bmp.Size)
            Dim ox, oy As Integer
            ' A quarter turn swaps the sides of the 4×6 image to 6×4. The offsets come back
            ' through ox and oy, here 0 and 4.
            Assert.True(c.RuotaImmagine(bmp, Math.PI / 2, Color.Black, ox, oy))
            Assert.Equal(New Size(6, 4), bmp.Size)
            Assert.Equal(0, ox)
            Assert.Equal(4, oy)
        End Sub

        <Fact>
        Public Sub PreviewRoundTripKeepsOnlyTheDrawnPart()
            Dim bmp As New Bitmap(50, 40)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.FillRectangle(Brushes.Blue, 10, 10, 8, 5)
            End Using
            Dim s As String = Nothing
            Dim c As New CalcRaster
            ' StringPreview encodes the bitmap into s, treating white as background. BitmapPreview
            ' decodes s back into a new bitmap.
            Assert.True(c.StringPreview(bmp, Color.White, s))
            Dim letta As Bitmap = Nothing
            Assert.True(c.BitmapPreview(letta, s))
            ' Only the 8×5 blue rectangle comes back; the white margin around it is cut away.
            Assert.Equal(New Size(8, 5), letta.Size)
            ' A new Bitmap starts fully transparent, the same colour as the given background.
            ' There is nothing to encode, so the call fails.
            Assert.False(c.StringPreview(New Bitmap(3, 3), Color.FromArgb(0, 0, 0, 0), s))
        End Sub

        <Fact>
        Public Sub GeoreferenceProposalFromTwoPairs()
            ' map = image turned 90 degrees anticlockwise, doubled, shifted by (100, 200)
            Dim rx = {0.0, 0, 1}, ry = {0.0, 0, 0}, ax = {0.0, 100, 100}, ay = {0.0, 200, 202}
            Dim x = 0.0, y = 1.0
            Assert.True(New CalcRaster().NuoveCoordinateProposte(x, y, rx, ry, ax, ay, 3, 0))
            ' Image point (0,1) turned anticlockwise is (−1,0), doubled is (−2,0), and shifted is
            ' (98,200).
            Assert.Equal(98, x, 9)
            Assert.Equal(200, y, 9)
            ' With the count lowered from 3 to 2, the same pairs no longer give a proposal.
            Assert.False(New CalcRaster().NuoveCoordinateProposte(x, y, rx, ry, ax, ay, 2, 0))
        End Sub

        <Fact>
        Public Sub VectorisingGivesTheOutlineCornersOfEachDarkArea()
            Dim bmp As New Bitmap(6, 4)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                ' A 2×2 black block covers pixels (1,1) to (2,2), and a lone black pixel sits at
                ' (5,0). These are two separate dark areas, hence two rings.
                g.FillRectangle(Brushes.Black, 1, 1, 2, 2)
            End Using
            bmp.SetPixel(5, 0, Color.Black)
            Dim anelli = ras_vect.Contorni(ras_vect.Inchiostro(bmp), 0)
            Assert.Equal(2, anelli.Count)
            Dim blocco = anelli.First(Function(a) a.Contains(New Point(1, 1)))
            ' Corners lie on pixel edges, not pixel centres: the block over pixels 1 and 2 gives
            ' corners at 1 and 3. Sorting both sides by X×10+Y, which is unique here because Y
            ' stays below 10, compares the corners regardless of where the ring starts.
            Assert.Equal({New Point(1, 1), New Point(3, 1), New Point(3, 3), New Point(1, 3)}.OrderBy(Function(p) p.X * 10 + p.Y), blocco.OrderBy(Function(p) p.X * 10 + p.Y))
        End Sub

        <Fact>
        Public Sub CharacteristicPointsAtLineEndsAndCrossingsOnce()
            ' Each test that needs a drawing builds a fresh active document with layer 0.
            var_global.createAndActivateDocument(New CubeDoc.CubeDocument.CreateCubeDocumentOptions With {.createLayer0 = True})
            Dim ents = var_global.getActiveDocument().GetEntDisPianta()
            ' Three lines rise from height 0 to 4: the two diagonals of the 10×10 square, which
            ' cross at (5,5), and a horizontal line starting at the shared corner (10,10).
            For Each l In {New Double() {0, 0, 10, 10}, New Double() {0, 10, 10, 0}, New Double() {10, 10, 20, 10}}
                Dim e = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.Linea)
                e.SetVertexCount(2, False)
                e.VertexCoords(1) = New co3d(l(0), l(1), 0)
                e.VertexCoords(2) = New co3d(l(2), l(3), 4)
                e.Sel = True
            Next
            ' Starting from P0, the new points are numbered from P1, as the assertions below show.
            Dim nome = "P0"
            Call New PtiTopo().CreaPuntiCaratteristici(nome, 0, False, True, False, False, False, False, False, False, True, True)
            Dim punti = var_global.getActiveDocument().GetPuntiTopo()
            ' 5 distinct ends (10,10 is shared) plus the crossing at (5,5), with its height on the first line
            Assert.Equal(6, punti.GetCount())
            Assert.Equal("P1", punti.PointByIndex(1).Nome)
            ' The crossing is named last, P6, after the five line ends.
            Dim incrocio = punti.PointByName("P6")
            Assert.Equal(5, incrocio.Pos.x, 9)
            ' Halfway along a line rising from 0 to 4, the crossing's height is 2.
            Assert.Equal(2, incrocio.Pos.z, 9)
        End Sub

        <Fact>
        Public Sub ProfileOverAPlaneTin()
            Dim a As New co3d(0, 0, 0), b As New co3d(10, 0, 10), c As New co3d(10, 10, 10), d As New co3d(0, 10, 0)
            Dim facce As New List(Of co3d()) From {New co3d() {a, b, c}, New co3d() {a, c, d}}
            ' The axis runs east from (0,5) to (10,5), then north to (10,20), and leaves the faces
            ' at y = 10.
            Dim asse As New List(Of co3d) From {New co3d(0, 5, 0), New co3d(10, 5, 0), New co3d(10, 20, 0)}
            Dim p = CalcProfilo.Profilo(asse, facce, True)
            ' the start, the diagonal at (5,5), the corner once, the last corner of the faces; beyond them no height
            Assert.Equal({0.0F, 5, 10, 15}, p.Select(Function(v) v.X).ToArray())
            Assert.Equal({0.0F, 5, 10, 10}, p.Select(Function(v) v.Y).ToArray())
        End Sub

        <Fact>
        Public Sub OutlineFromItsPointsAndItsTinRebuiltWhenAPointMoves()
            var_global.createAndActivateDocument(New CubeDoc.CubeDocument.CreateCubeDocumentOptions With {.createLayer0 = True})
            Dim doc = var_global.getActiveDocument()
            ' Four corners lie at height 1 and an inner point (4,5) at height 9. Asking for P1
            ' each time yields the unique names P1 to P5.
            For Each p In {New Double() {0, 0, 1}, New Double() {10, 0, 1}, New Double() {10, 10, 1}, New Double() {0, 10, 1}, New Double() {4, 5, 9}}
                doc.GetPuntiTopo().AddNewPointWithUniqueName("P1", False).AddFixedCoords(False, New co3d(p(0), p(1), p(2)))
            Next
            Dim c = doc.GetContorni().AddNewContorno_AutoUID()
            ' The outline is a string of pipe-separated point names. Without P1 repeated at the
            ' end, the outline is not closed.
            c.StriPunti = "P1|P2|P3|P4|"
            CalcDTM.ElaboraContorno(1)
            Assert.False(CalcDTM.ContornoChiuso(1))
            c.StriPunti &= "P1|"
            CalcDTM.ElaboraContorno(1)
            Assert.True(CalcDTM.ContornoChiuso(1))
            ' Closing the ring gives five vertices with the first repeated, area 10 × 10 = 100 and
            ' perimeter 4 × 10 = 40.
            Assert.Equal(5, c.NumV)
            Assert.Equal(100, c.SupCensEsposta, 9)
            Assert.Equal(40, c.Perimetro, 9)
            CalcDTM.TriangolaPuntiInContorno(1, Nothing)
            ' The list is re-read on each call, so it sees the current entities. Deleted entities
            ' are left out, so faces replaced by a rebuild do not count.
            Dim facce = Function() Enumerable.Range(1, doc.GetEntDisPianta().GetCount()).Select(Function(i) doc.GetEntDisPianta().EntDisPiantaByIndex(i)).Where(Function(e) Not e.IsDeleted()).ToList()
            ' A square with one inner point splits into four triangles.
            Assert.Equal(4, facce().Count)
            ' the inner point moves: the outline's TIN follows it
            doc.GetPuntiTopo().PointByName("P5").AddFixedCoords(False, New co3d(6, 5, 3))
            CalcDTM.ElaboraContornoForTINOnly(1)
            Assert.Equal(4, facce().Count)
            ' VertexCoords index 0 is skipped. Some face must now have a vertex at the moved
            ' point's x = 6 and z = 3.
            Assert.Contains(facce(), Function(e) e.VertexCoords.Skip(1).Any(Function(v) v.x = 6 AndAlso v.z = 3))
        End Sub

    End Class

End Namespace

Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    Public Class ElabDEM

        ''' <summary>3D faces of a TIN of the DEM demIdx inside the closed polyline idx: its nodes inside the
        ''' outline (thinned to about 20000) and the outline vertices at the DEM's height.</summary>
        Public Shared Sub DTMdaDEM(ByVal doc As CubeDocument, ByVal idx As Integer, ByVal demIdx As Integer)
            Dim e = doc.GetEntDisPianta().EntDisPiantaByIndex(idx)
            Dim dem = doc.GetDEMs().DEMByIndex(demIdx)
            Dim n = e.Num
            ' A repeated closing vertex is dropped: a square stored as five vertices, the fifth
            ' equal in plan to the first, gives n = 4.
            If n > 1 AndAlso e.VertexCoords(1).Dist2D(e.VertexCoords(n)) = 0 Then n -= 1
            If n < 3 Then Return
            Dim anello(n) As co2d
            ' Slot 0 is a dummy so the lists are 1-based as ClassTri expects.
            Dim X As New List(Of Double) From {0}, Y As New List(Of Double) From {0}, Z As New List(Of Double) From {0}
            Dim pq(n) As Integer
            For i = 1 To n
                Dim v = e.VertexCoords(i)
                anello(i) = v.as_co2d()
                Dim zq = dem.InterpolaQuota(v.x, v.y)
                ' Outline vertex height from the DEM, or its own z where the DEM gives NaN.
                X.Add(v.x) : Y.Add(v.y) : Z.Add(If(Double.IsNaN(zq), v.z, zq))
                pq(i) = i
            Next
            Dim x0 = anello.Skip(1).Min(Function(p) p.x), x1 = anello.Skip(1).Max(Function(p) p.x)
            Dim y0 = anello.Skip(1).Min(Function(p) p.y), y1 = anello.Skip(1).Max(Function(p) p.y)
            ' Only grid nodes inside the outline's box: ceiling on the low side, floor on the
            ' high, clamped to the grid. Origin x 0, mesh 10, x from 25 to 58 gives columns 3 to
            ' 5.
            Dim c0 = Math.Max(0, CInt(Math.Ceiling((x0 - dem.Origine.x) / dem.magliaX))), c1 = Math.Min(dem.NColonne - 1, CInt(Math.Floor((x1 - dem.Origine.x) / dem.magliaX)))
            Dim r0 = Math.Max(0, CInt(Math.Ceiling((y0 - dem.Origine.y) / dem.magliaY))), r1 = Math.Min(dem.NRighe - 1, CInt(Math.Floor((y1 - dem.Origine.y) / dem.magliaY)))
            ' The step keeps the sampled nodes near or under 20000: 400 by 300 nodes gives sqrt(6)
            ' rounded up to 3, about 134 by 100.
            Dim passo = Math.Max(1, CInt(Math.Ceiling(Math.Sqrt(CDbl(c1 - c0 + 1) * (r1 - r0 + 1) / 20000))))
            For c = c0 To c1 Step passo
                For r = r0 To r1 Step passo
                    Dim px = dem.Origine.x + c * dem.magliaX, py = dem.Origine.y + r * dem.magliaY
                    Dim zq = If(dem.Quote Is Nothing, Double.NaN, CDbl(dem.Quote(c, r)))
                    ' Nodes with no height or outside the outline are skipped.
                    If Double.IsNaN(zq) OrElse CubeGeomUtils.PtoInside(anello, n, px, py, var_global.Teta, False) <> CubeGeomUtils.OUTTEST.INSIDE Then Continue For
                    X.Add(px) : Y.Add(py) : Z.Add(zq)
                Next
            Next
            AggiungiFacceTIN(doc, X, Y, Z, pq, n)
        End Sub

        ''' <summary>The TIN of the points X, Y, Z (1-based) inside the outline pq (n sides) added as 3D faces
        ''' in the current style, after one undo record for the added entities.</summary>
        Friend Shared Sub AggiungiFacceTIN(ByVal doc As CubeDocument, ByVal X As List(Of Double), ByVal Y As List(Of Double), ByVal Z As List(Of Double), ByVal pq() As Integer, ByVal n As Integer)
            Dim tx() As Double = Nothing, ty() As Double = Nothing, tz() As Double = Nothing
            ' No closed or open runs, and toll 0 takes the 0.001 default; on failure nothing is
            ' written, not even the undo record.
            If Not New ClassTri().TriangolaPunti(X.ToArray(), Y.ToArray(), Z.ToArray(), pq, n, Nothing, Nothing, tx, ty, tz, 0) Then Return
            Dim ents = doc.GetEntDisPianta()
            var_global.ReindirFileUndo()
            ' The undo record holds the command, the active window and the entity count before any
            ' face is added.
            var_global.MemUndo.Write(CShort(UndoIds.UndoCreaNuovoDisegno))
            var_global.MemUndo.Write(CShort(ActiveWindowModule.getActiveWindow()))
            var_global.MemUndo.Write(ents.GetCount())
            var_global.MemUndo.Close()
            ' Each three slots of the result make one face.
            For f = 1 To tx.GetUpperBound(0) \ 3
                Dim t = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.FACCE3D)
                t.SetVertexCount(3, True)
                ' Colour, line type and thickness come from drawing settings 1 to 3.
                t.Colore = var_global.ImpostDis(1)
                t.TipoLin = var_global.ImpostDis(2)
                t.Spessore = var_global.ImpostDis(3)
                For v = 0 To 2
                    t.SetVertexCoords(v + 1, tx(3 * f - 2 + v), ty(3 * f - 2 + v), tz(3 * f - 2 + v))
                Next
            Next
        End Sub

    End Class

End Namespace

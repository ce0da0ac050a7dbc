Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>Rounding a polyline vertex: a circular arc in plan, or a parabolic vertical curve when the
    ''' polyline is a profile (x distance, y height). The vertex becomes nPunti points.</summary>
    Public Class cls_raccordi

        ''' <summary>Vertex v of entity idx replaced by the arc of radius r tangent to its two sides.</summary>
        Public Sub RaccordoCircolarePlanim(ByVal idx As Integer, ByVal v As Integer, ByVal r As Double, ByVal nPunti As Integer)
            Sostituisci(idx, v, nPunti, Function(p, c, n)
                                            Dim l1 = Math.Sqrt((p.x - c.x) ^ 2 + (p.y - c.y) ^ 2), l2 = Math.Sqrt((n.x - c.x) ^ 2 + (n.y - c.y) ^ 2)
                                            If l1 = 0 OrElse l2 = 0 Then Return Nothing
                                            Dim u1x = (p.x - c.x) / l1, u1y = (p.y - c.y) / l1, u2x = (n.x - c.x) / l2, u2y = (n.y - c.y) / l2
                                            Dim teta = Math.Acos(Math.Max(-1, Math.Min(1, u1x * u2x + u1y * u2y)))
                                            If teta < 0.000001 OrElse Math.PI - teta < 0.000001 Then Return Nothing
                                            Dim t = r / Math.Tan(teta / 2)
                                            If t > l1 OrElse t > l2 Then Return Nothing
                                            Dim bx = u1x + u2x, by = u1y + u2y, bl = Math.Sqrt(bx * bx + by * by)
                                            Dim d = r / Math.Sin(teta / 2)
                                            Dim cx = c.x + bx / bl * d, cy = c.y + by / bl * d
                                            Dim a1 = Math.Atan2(c.y + u1y * t - cy, c.x + u1x * t - cx), a2 = Math.Atan2(c.y + u2y * t - cy, c.x + u2x * t - cx)
                                            Dim da = a2 - a1
                                            If da > Math.PI Then da -= 2 * Math.PI
                                            If da < -Math.PI Then da += 2 * Math.PI
                                            Return Enumerable.Range(0, nPunti).Select(Function(k) New co3d(cx + r * Math.Cos(a1 + da * k / (nPunti - 1)), cy + r * Math.Sin(a1 + da * k / (nPunti - 1)), c.z)).ToList()
                                        End Function)
        End Sub

        ''' <summary>Vertex v of profile idx replaced by the parabola of vertical radius r tangent to the
        ''' grades of its two sides (length r times the change of grade).</summary>
        Public Sub RaccordoParabolicoVerticalePlanim(ByVal idx As Integer, ByVal v As Integer, ByVal r As Double, ByVal nPunti As Integer)
            Sostituisci(idx, v, nPunti, Function(p, c, n)
                                            If c.x = p.x OrElse n.x = c.x Then Return Nothing
                                            Dim g1 = (c.y - p.y) / (c.x - p.x), g2 = (n.y - c.y) / (n.x - c.x)
                                            Dim l = r * Math.Abs(g2 - g1)
                                            If l = 0 OrElse l / 2 > Math.Abs(c.x - p.x) OrElse l / 2 > Math.Abs(n.x - c.x) Then Return Nothing
                                            Dim verso = Math.Sign(n.x - c.x)
                                            Dim x0 = c.x - verso * l / 2, y0 = c.y - g1 * verso * l / 2
                                            Return Enumerable.Range(0, nPunti).Select(Function(k)
                                                                                           Dim s = l * k / (nPunti - 1)
                                                                                           Return New co3d(x0 + verso * s, y0 + g1 * verso * s + (g2 - g1) * verso * s * s / (2 * l), c.z)
                                                                                       End Function).ToList()
                                        End Function)
        End Sub

        Private Shared Sub Sostituisci(idx As Integer, v As Integer, nPunti As Integer, curva As Func(Of co3d, co3d, co3d, List(Of co3d)))
            Dim ents = var_global.getActiveDocument().GetEntDisPianta()
            Dim e = ents.EntDisPiantaByIndex(idx)
            If v < 2 OrElse v >= e.Num OrElse nPunti < 2 Then Return
            Dim nuovi = curva(e.VertexCoords(v - 1), e.VertexCoords(v), e.VertexCoords(v + 1))
            If nuovi Is Nothing Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1837), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(CShort(UndoIds.UndoModificaDisegno))
            var_global.MemUndo.Write(CShort(ActiveWindowModule.getActiveWindow()))
            var_global.MemUndo.Write(ents.GetCount())
            var_global.MemUndo.Write(idx)
            var_global.MemUndo.Write(e.Tipo)
            var_global.MemUndo.Write(e.Num)
            For j = 1 To e.Num
                var_global.MemUndo.Write(e.VertexCoords(j).x) : var_global.MemUndo.Write(e.VertexCoords(j).y) : var_global.MemUndo.Write(e.VertexCoords(j).z)
            Next
            var_global.MemUndo.Close()
            Dim tutti = e.VertexCoords.Skip(1).Take(v - 1).Concat(nuovi).Concat(e.VertexCoords.Skip(v + 1)).ToList()
            e.SetVertexCount(tutti.Count, True)
            For j = 1 To tutti.Count
                e.VertexCoords(j) = tutti(j - 1)
            Next
        End Sub

    End Class

End Namespace

Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    Public Class CalcGeom

        ''' <summary>A closed polyline around the selected survey points (their convex hull in plan), as a new
        ''' entity; nVert gets its vertex count (last = first). nuova stays Nothing under three points.</summary>
        Public Sub PerimetraPunti(ByVal finestra As AppWindowIDs.ActiveWindowEnum, ByRef nVert As Integer, ByRef nuova As Disegno)
            Dim doc = var_global.getActiveDocument()
            Dim punti = doc.GetPuntiTopo()
            Dim pos = Enumerable.Range(1, punti.GetCount()).Select(Function(i) punti.PointByIndex(i)).
                Where(Function(p) p.Sel AndAlso Not p.IsDeleted()).Select(Function(p) p.Pos).ToList()
            Dim giro = Inviluppo(pos)
            nVert = 0
            If giro.Count < 3 Then Return
            Dim ents = doc.GetEntDisPianta()
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(1S)
            var_global.MemUndo.Write(CShort(finestra))
            var_global.MemUndo.Write(ents.GetCount())
            var_global.MemUndo.Close()
            giro.Add(giro(0))
            nuova = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.Polilinea)
            nuova.SetVertexCount(giro.Count, False)
            For j = 1 To giro.Count
                nuova.VertexCoords(j) = giro(j - 1)
            Next
            nuova.Flags = 1
            nuova.Colore = var_global.ImpostDis(1)
            nuova.TipoLin = var_global.ImpostDis(2)
            nuova.Spessore = var_global.ImpostDis(3)
            nVert = giro.Count
        End Sub

        ''' <summary>The convex hull, counter-clockwise (monotone chain); points on its sides are left out.</summary>
        Public Shared Function Inviluppo(ByVal punti As List(Of co3d)) As List(Of co3d)
            Dim p = punti.OrderBy(Function(v) v.x).ThenBy(Function(v) v.y).ToList()
            If p.Count < 3 Then Return p
            Dim croce = Function(o As co3d, a As co3d, b As co3d) (a.x - o.x) * (b.y - o.y) - (a.y - o.y) * (b.x - o.x)
            Dim h As New List(Of co3d)
            For giro = 0 To 1
                Dim inizio = h.Count
                For Each v In p
                    While h.Count >= inizio + 2 AndAlso croce(h(h.Count - 2), h(h.Count - 1), v) <= 0
                        h.RemoveAt(h.Count - 1)
                    End While
                    h.Add(v)
                Next
                h.RemoveAt(h.Count - 1)
                p.Reverse()
            Next
            Return h
        End Function

    End Class

End Namespace

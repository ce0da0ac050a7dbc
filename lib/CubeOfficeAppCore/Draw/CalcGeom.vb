Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>The calculator's "Geometria" functions.</summary>
    Public Class CalcGeom

        ''' <summary>
        ''' Encloses the selected survey points in their convex perimeter: a new closed polyline (first vertex repeated)
        ''' on the active layer with the current drawing settings. NumVert is its vertex count; NewEntCad stays Nothing
        ''' when fewer than three points are selected.
        ''' </summary>
        Public Sub PerimetraPunti(ByVal finestra As Integer, ByRef NumVert As Integer, ByRef NewEntCad As Disegno)
            Dim doc As CubeDocument = var_global.getActiveDocument()
            Dim pts As CubePuntiTopo = doc.GetPuntiTopo()
            Dim sel As New List(Of co3d)
            For i As Integer = 1 To pts.GetCount()
                Dim p As CubePuntoTopo = pts.PointByIndex(i)
                If p.Sel AndAlso Not p.IsDeleted() Then sel.Add(p.Pos)
            Next
            Dim perimetro As List(Of co3d) = InviluppoConvesso(sel)
            NumVert = 0
            If perimetro.Count < 3 Then Return
            perimetro.Add(perimetro(0))
            NewEntCad = doc.GetEntDisPianta().AddNewEntityOfType_AutoUID(EntityTypeEnum.POLIGONO)
            NewEntCad.SetVertexCount(perimetro.Count, False)
            For i As Integer = 1 To perimetro.Count
                NewEntCad.SetVertexCoords(i, perimetro(i - 1))
            Next
            NewEntCad.Layer = doc.GetActiveLayerIndex()
            NewEntCad.Colore = var_global.ImpostDis(1)
            NewEntCad.TipoLin = var_global.ImpostDis(2)
            NewEntCad.Spessore = var_global.ImpostDis(3)
            NewEntCad.Flags = 1
            NumVert = perimetro.Count
        End Sub

        ''' <summary>Convex hull (monotone chain), counter-clockwise, no point repeated.</summary>
        Friend Shared Function InviluppoConvesso(ByVal punti As List(Of co3d)) As List(Of co3d)
            Dim p As List(Of co3d) = punti.OrderBy(Function(q) q.x).ThenBy(Function(q) q.y).ToList()
            If p.Count < 3 Then Return p
            Dim cross = Function(o As co3d, a As co3d, b As co3d) (a.x - o.x) * (b.y - o.y) - (a.y - o.y) * (b.x - o.x)
            Dim h As New List(Of co3d)
            For Each passata As IEnumerable(Of co3d) In {p, Enumerable.Reverse(p)}
                Dim inizio As Integer = h.Count
                For Each q As co3d In passata
                    While h.Count >= inizio + 2 AndAlso cross(h(h.Count - 2), h(h.Count - 1), q) <= 0
                        h.RemoveAt(h.Count - 1)
                    End While
                    h.Add(q)
                Next
                h.RemoveAt(h.Count - 1)
            Next
            Return h
        End Function

    End Class

End Namespace

Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>
    ''' Ground profiles along a line or polyline over the visible 3D faces. The profile is drawn in the plan
    ''' below the drawing, on the active layer (the callers' "layer" is the picked segment): x = progressive
    ''' distance, y = height, with its base line;
    ''' the profiles of a multiple run are stacked one under the other and named.
    ''' </summary>
    Public Class CalcProfilo

        ''' <summary>The profile of the first selected entity; err is True (and nothing drawn) when it is not a
        ''' line or polyline or no face lies under it. chiuso also follows the closing side.</summary>
        Public Shared Sub FormazioneProfilo(ByVal ents As CubeEntDisPianta, ByVal layer As Integer, ByRef err As Boolean, ByVal chiuso As Boolean)
            Dim e As Disegno = Nothing
            Dim idx = ents.GetFirstSelected(e)
            err = Not Disegna(ents, idx, layer, chiuso, True, 1, "")
        End Sub

        ''' <summary>Profile number n (named radice and n) of the entity idx, at its vertices and every crossing of a
        ''' face side, as the single profile; tutti (the caller's "model and drawing entities") adds nothing here.</summary>
        Public Shared Sub FormazioneProfiloMultiplo(ByVal n As Integer, ByVal radice As String, ByVal ents As CubeEntDisPianta, ByVal layer As Integer,
                                                    ByRef err As Boolean, ByVal idx As Integer, ByVal tutti As Boolean)
            If Not Disegna(ents, idx, layer, False, True, n, radice & n) Then err = True
        End Sub

        Private Shared Function Disegna(ents As CubeEntDisPianta, idx As Integer, layer As Integer, chiuso As Boolean, tutti As Boolean, n As Integer, nome As String) As Boolean
            If idx <= 0 Then Return False
            Dim e = ents.EntDisPiantaByIndex(idx)
            If (e.Tipo <> EntityTypeEnum.Linea AndAlso e.Tipo <> EntityTypeEnum.Polilinea) OrElse e.Num < 2 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1677), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            Dim doc = var_global.getActiveDocument()
            Dim facce As New List(Of co3d())
            For i = 1 To ents.GetCount()
                Dim f = ents.EntDisPiantaByIndex(i)
                If f.Tipo = EntityTypeEnum.FACCE3D AndAlso f.Num >= 3 AndAlso doc.GetLayers().IsLayerVisible(f.Layer) Then facce.Add({f.VertexCoords(1), f.VertexCoords(2), f.VertexCoords(3)})
            Next
            Dim asse = e.VertexCoords.Skip(1).ToList()
            If chiuso AndAlso asse(0).Dist2D(asse(asse.Count - 1)) > 0 Then asse.Add(asse(0))
            Dim punti = Profilo(asse, facce, tutti)
            If punti.Count < 2 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(2810), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            Dim lim = doc.Get3DLimits()
            Dim zMin = punti.Min(Function(p) p.y), zMax = punti.Max(Function(p) p.y)
            Dim x0 = If(Double.IsNaN(lim.as_coRect2D().min.x), 0, lim.as_coRect2D().min.x)
            Dim y0 = If(Double.IsNaN(lim.as_coRect2D().min.y), 0, lim.as_coRect2D().min.y) - n * (zMax - zMin + 10)
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(CShort(UndoIds.UndoCreaNuovoDisegno))
            var_global.MemUndo.Write(CShort(ActiveWindowModule.getActiveWindow()))
            var_global.MemUndo.Write(ents.GetCount())
            var_global.MemUndo.Close()
            Dim linea = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.Polilinea)
            linea.SetVertexCount(punti.Count, False)
            For j = 1 To punti.Count
                linea.VertexCoords(j) = New co3d(x0 + punti(j - 1).x, y0 + punti(j - 1).y - zMin, 0)
            Next
            Dim base = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.Linea)
            base.SetVertexCount(2, False)
            base.VertexCoords(1) = New co3d(x0, y0, 0)
            base.VertexCoords(2) = New co3d(x0 + punti(punti.Count - 1).x, y0, 0)
            For Each d In {linea, base}
                d.Colore = var_global.ImpostDis(1)
                d.TipoLin = var_global.ImpostDis(2)
                d.Spessore = var_global.ImpostDis(3)
            Next
            If nome <> "" Then
                Dim t = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.Testo)
                t.SetVertexCount(2, False)
                t.StriNomi = "Arial"
                t.Stri = nome
                t.VertexCoords(1) = New co3d(x0, y0 - 3, 0)
                t.VertexCoords(2) = New co3d(2, 0, 0)
            End If
            Return True
        End Function

        ''' <summary>(progressive distance, height) along the axis where it lies over the faces: at its vertices
        ''' and, when tutti, where it crosses a face side.</summary>
        Public Shared Function Profilo(ByVal asse As List(Of co3d), ByVal facce As List(Of co3d()), ByVal tutti As Boolean) As List(Of PointF)
            Dim r As New List(Of PointF)
            Dim prog = 0.0
            For k = 0 To asse.Count - 2
                Dim a = asse(k), b = asse(k + 1)
                Dim l = a.Dist2D(b)
                Dim ts As New List(Of Double) From {0}
                If tutti Then
                    For Each f In facce
                        For s = 0 To 2
                            Dim xi, yi As Double
                            If ThpCAD.real_intersection(a.x, a.y, b.x, b.y, f(s).x, f(s).y, f((s + 1) Mod 3).x, f((s + 1) Mod 3).y, xi, yi) AndAlso l > 0 Then
                                ts.Add(Math.Sqrt((xi - a.x) ^ 2 + (yi - a.y) ^ 2) / l)
                            End If
                        Next
                    Next
                End If
                If k = asse.Count - 2 Then ts.Add(1)
                For Each t In ts.Distinct().OrderBy(Function(v) v)
                    Dim z = Quota(facce, a.x + t * (b.x - a.x), a.y + t * (b.y - a.y))
                    If Double.IsNaN(z) OrElse (r.Count > 0 AndAlso r(r.Count - 1).X = CSng(prog + t * l)) Then Continue For
                    r.Add(New PointF(CSng(prog + t * l), CSng(z)))
                Next
                prog += l
            Next
            Return r
        End Function

        ''' <summary>Height of the first face holding (x, y) in plan, NaN when none does.</summary>
        Public Shared Function Quota(ByVal facce As List(Of co3d()), ByVal x As Double, ByVal y As Double) As Double
            For Each f In facce
                Dim d = (f(1).x - f(0).x) * (f(2).y - f(0).y) - (f(2).x - f(0).x) * (f(1).y - f(0).y)
                If d = 0 Then Continue For
                Dim l1 = ((f(1).x - x) * (f(2).y - y) - (f(2).x - x) * (f(1).y - y)) / d
                Dim l2 = ((f(2).x - x) * (f(0).y - y) - (f(0).x - x) * (f(2).y - y)) / d
                Dim l3 = 1 - l1 - l2
                Const eps = -0.000000001
                If l1 >= eps AndAlso l2 >= eps AndAlso l3 >= eps Then Return l1 * f(0).z + l2 * f(1).z + l3 * f(2).z
            Next
            Return Double.NaN
        End Function

    End Class

End Namespace

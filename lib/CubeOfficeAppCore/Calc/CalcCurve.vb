Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>Contour lines of the 3D faces, their height labels, and polylines smoothed into B-splines.
    ''' A contour line is a polyline whose vertices all have the height of its level.</summary>
    Public Class CalcCurve

        ''' <summary>
        ''' The interval between two contour levels and the interval of the main ones; because they
        ''' are Shared, the values the user last entered stay for the next run.
        ''' </summary>
        Public Shared EquidistanzaNormali As Double
        Public Shared EquidistanzaPrincipali As Double

        Public Shared Sub ResetToDefaults()
            EquidistanzaNormali = 1
            EquidistanzaPrincipali = 5
        End Sub

        ''' <summary>Asks for the intervals, then draws the contour lines of the visible 3D faces; the main
        ''' ones (multiples of EquidistanzaPrincipali) thicker.</summary>
        Public Sub ElaboraCurveLivello()
            ' A Shared Double starts at 0, so before the first run the defaults 1 and 5 are put in
            ' the dialog.
            If EquidistanzaNormali <= 0 Then ResetToDefaults()
            ' Cancelling the dialog leaves the document untouched.
            If Not ChiediEquidistanze() Then Return
            Dim doc = var_global.getActiveDocument()
            Dim ents = doc.GetEntDisPianta()
            Dim facce As New List(Of co3d())
            For i = 1 To ents.GetCount()
                Dim e = ents.EntDisPiantaByIndex(i)
                ' Only the first three vertices of each 3D face on a visible layer are used.
                If e.Tipo = EntityTypeEnum.FACCE3D AndAlso e.Num >= 3 AndAlso doc.GetLayers().IsLayerVisible(e.Layer) Then facce.Add({e.VertexCoords(1), e.VertexCoords(2), e.VertexCoords(3)})
            Next
            If facce.Count = 0 Then Return
            ' The undo record holds the kind, the active window and the entity count before any
            ' entity is added; it is written only once there are faces to contour, so an empty run
            ' leaves no undo step.
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(CShort(UndoIds.UndoCreaNuovoDisegno))
            var_global.MemUndo.Write(CShort(ActiveWindowModule.getActiveWindow()))
            var_global.MemUndo.Write(ents.GetCount())
            var_global.MemUndo.Close()
            Dim zMin = facce.Min(Function(f) f.Min(Function(v) v.z)), zMax = facce.Max(Function(f) f.Max(Function(v) v.z))
            ' The levels are the whole multiples of the interval within the height range: zMin
            ' 12.3, zMax 17.8 and interval 1 give k from 13 to 17, so the levels 13 to 17.
            Dim k0 = CLng(Math.Ceiling(zMin / EquidistanzaNormali)), k1 = CLng(Math.Floor(zMax / EquidistanzaNormali))
            For k = k0 To k1
                Dim quota = k * EquidistanzaNormali
                ' IEEERemainder returns a value between -P/2 and P/2, so Abs catches levels just
                ' above or just below a multiple of P: with P = 5, level 15 gives 0 and is main,
                ' and level 14 gives -1 and is not; a P of 0 makes no line main.
                Dim principale = EquidistanzaPrincipali > 0 AndAlso Math.Abs(Math.IEEERemainder(quota, EquidistanzaPrincipali)) < EquidistanzaNormali / 1000
                For Each linea In CurveDiLivello(facce, quota)
                    Dim e = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.Polilinea)
                    ' A line counts as closed when it has more than three points and its ends are
                    ' within var_global.Teta in plan; Flags 1 is what PoliToB_Spline reads as
                    ' closed.
                    Dim chiusa = linea.Count > 3 AndAlso linea(0).Dist2D(linea(linea.Count - 1)) < var_global.Teta
                    e.SetVertexCount(linea.Count, False)
                    For j = 1 To linea.Count
                        e.VertexCoords(j) = linea(j - 1)
                    Next
                    e.Flags = If(chiusa, 1S, 0S)
                    e.Colore = var_global.ImpostDis(1)
                    e.TipoLin = var_global.ImpostDis(2)
                    ' Main contour lines get the current thickness plus 2.
                    e.Spessore = var_global.ImpostDis(3) + If(principale, 2, 0)
                Next
            Next
            If AppReferences.RitoIntf IsNot Nothing Then AppReferences.RitoIntf.DoRigeneraGrafica(False)
        End Sub

        Private Shared Function ChiediEquidistanze() As Boolean
            Using f As New Form With {.Text = MsgLoaderImp.GetMsg(100041), .FormBorderStyle = FormBorderStyle.FixedDialog,
                                      .StartPosition = FormStartPosition.CenterParent, .ClientSize = New Size(260, 110), .MaximizeBox = False, .MinimizeBox = False}
                Dim t1 As New TextBox With {.Text = EquidistanzaNormali.ToString(), .Left = 140, .Top = 12, .Width = 100}
                Dim t2 As New TextBox With {.Text = EquidistanzaPrincipali.ToString(), .Left = 140, .Top = 42, .Width = 100}
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Left = 165, .Top = 75}
                f.Controls.AddRange({New Label With {.Text = MsgLoaderImp.GetMsg(854), .Left = 10, .Top = 15, .Width = 125}, t1,
                                     New Label With {.Text = MsgLoaderImp.GetMsg(126), .Left = 10, .Top = 45, .Width = 125}, t2, ok})
                f.AcceptButton = ok
                ' Val reads the leading number of the text, so an empty or non-numeric interval
                ' gives 0 and the dialog counts as cancelled; a negative main interval becomes 0.
                If f.ShowDialog() <> DialogResult.OK OrElse Val(t1.Text) <= 0 Then Return False
                EquidistanzaNormali = Val(t1.Text)
                EquidistanzaPrincipali = Math.Max(Val(t2.Text), 0)
                Return True
            End Using
        End Function

        ''' <summary>The lines where the triangles cut the plane z = quota, pieces joined end to end.</summary>
        Public Shared Function CurveDiLivello(ByVal facce As List(Of co3d()), ByVal quota As Double) As List(Of List(Of co3d))
            Dim pezzi As New List(Of co3d())
            For Each f In facce
                Dim punti As New List(Of co3d)
                For k = 0 To 2
                    Dim a = f(k), b = f((k + 1) Mod 3)
                    ' a vertex on the level counts as above, so a piece is never found twice
                    If (a.z >= quota) <> (b.z >= quota) Then
                        ' The two ends lie on opposite sides of the level, so b.z - a.z is never
                        ' 0; a.z 10, b.z 14 and quota 11 give t = 0.25.
                        Dim t = (quota - a.z) / (b.z - a.z)
                        punti.Add(New co3d(a.x + t * (b.x - a.x), a.y + t * (b.y - a.y), quota))
                    End If
                Next
                ' A triangle with one vertex exactly on the level and the others below yields that
                ' vertex twice, at t = 0 on one edge and t = 1 on the other; that zero-length
                ' piece is dropped.
                If punti.Count = 2 AndAlso punti(0).Dist2D(punti(1)) > 0 Then pezzi.Add(punti.ToArray())
            Next
            ' Ends are matched by their plan coordinates rounded to 6 decimals, so the same
            ' crossing computed from the two triangles that share an edge, possibly with the
            ' edge's ends in opposite order, gets one key.
            Dim chiave = Function(p As co3d) Math.Round(p.x, 6).ToString() & ";" & Math.Round(p.y, 6).ToString()
            ' For each end key, the pieces that have an end there.
            Dim perEstremo As New Dictionary(Of String, List(Of Integer))
            For i = 0 To pezzi.Count - 1
                For Each p In pezzi(i)
                    Dim c = chiave(p)
                    If Not perEstremo.ContainsKey(c) Then perEstremo(c) = New List(Of Integer)
                    perEstremo(c).Add(i)
                Next
            Next
            Dim usato(pezzi.Count - 1) As Boolean
            Dim linee As New List(Of List(Of co3d))
            For i = 0 To pezzi.Count - 1
                If usato(i) Then Continue For
                usato(i) = True
                Dim linea As New List(Of co3d)(pezzi(i))
                ' The line is grown from its tail, reversed and grown from the other end, then
                ' reversed back, so pieces are joined on both sides of the starting piece.
                For verso = 0 To 1
                    Do
                        Dim coda = linea(linea.Count - 1)
                        ' The current piece is already marked as used, so only its neighbours are
                        ' found; at a key shared by more than two pieces the first free one is
                        ' taken.
                        Dim liberi = perEstremo(chiave(coda)).Where(Function(x) Not usato(x))
                        If Not liberi.Any() Then Exit Do
                        Dim j = liberi.First()
                        usato(j) = True
                        ' The piece's far end, the one whose key differs from the tail's, is
                        ' appended.
                        linea.Add(If(chiave(pezzi(j)(0)) = chiave(coda), pezzi(j)(1), pezzi(j)(0)))
                    Loop
                    linea.Reverse()
                Next
                ' A ring ends on a point with the same key as its first point, which is what the
                ' closure test in ElaboraCurveLivello looks for.
                linee.Add(linea)
            Next
            Return linee
        End Function

        ''' <summary>Labels with its height each contour line crossed by the segment (x1,y1)-(x2,y2), the text
        ''' along the segment at the crossing.</summary>
        Public Sub QuotaCurveLivello(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double,
                                     ByVal font As String, ByVal hText As Single, ByVal prec As Short, ByVal prefisso As String, ByVal suffisso As String)
            Dim ents = var_global.getActiveDocument().GetEntDisPianta()
            Dim n = ents.GetCount()
            ' The segment's angle with the y difference negated; it is stored with the text height
            ' in each label's second vertex.
            Dim angolo = Math.Atan2(-(y2 - y1), x2 - x1)
            Dim primo = True
            For i = 1 To n
                Dim e = ents.EntDisPiantaByIndex(i)
                ' Only polylines and splines with at least two vertices are considered.
                If (e.Tipo <> EntityTypeEnum.Polilinea AndAlso e.Tipo <> EntityTypeEnum.Spline) OrElse e.Num < 2 Then Continue For
                ' Only lines whose vertices all have the height of the first count as contour
                ' lines.
                If Not Enumerable.Range(2, e.Num - 1).All(Function(j) e.VertexCoords(j).z = e.VertexCoords(1).z) Then Continue For
                For j = 1 To e.Num - 1
                    Dim xi, yi As Double
                    ' Each segment of the contour line is tested against the given segment, and xi
                    ' and yi are then read as the crossing point, so a line that crosses the
                    ' segment several times gets a label at each crossing.
                    If Not ThpCAD.real_intersection(x1, y1, x2, y2, e.VertexCoords(j).x, e.VertexCoords(j).y, e.VertexCoords(j + 1).x, e.VertexCoords(j + 1).y, xi, yi) Then Continue For
                    ' The undo record is written once, before the first label, and not at all when
                    ' no line is crossed.
                    If primo Then
                        var_global.ReindirFileUndo()
                        var_global.MemUndo.Write(CShort(UndoIds.UndoCreaNuovoDisegno))
                        var_global.MemUndo.Write(CShort(ActiveWindowModule.getActiveWindow()))
                        var_global.MemUndo.Write(ents.GetCount())
                        var_global.MemUndo.Close()
                        primo = False
                    End If
                    Dim t = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.Testo)
                    t.SetVertexCount(2, False)
                    t.Colore = var_global.ImpostDis(1)
                    t.StriNomi = font
                    ' prec is the number of decimals, with a negative value taken as 0: height 15,
                    ' prec 2 and prefix "q=" give "q=15.00" followed by the suffix.
                    t.Stri = prefisso & e.VertexCoords(1).z.ToString("F" & Math.Max(0, CInt(prec))) & suffisso
                    t.VertexCoords(1) = New co3d(xi, yi, e.VertexCoords(1).z)
                    ' The second vertex holds no position: its x is the text height and its y the
                    ' angle.
                    t.VertexCoords(2) = New co3d(hText, angolo, 0)
                Next
            Next
        End Sub

        ''' <summary>The polyline idx replaced by its uniform cubic B-spline (8 points a span; an open one keeps
        ''' its ends, a closed one stays closed).</summary>
        Public Sub PoliToB_Spline(ByVal idx As Integer)
            Dim e = var_global.getActiveDocument().GetEntDisPianta().EntDisPiantaByIndex(idx)
            Dim chiusa = e.Flags = 1
            Dim c As New List(Of co3d)
            For j = 1 To e.Num
                c.Add(e.VertexCoords(j))
            Next
            ' A closed polyline that repeats its first vertex at the end loses the copy, so that
            ' point is not weighted twice.
            If chiusa AndAlso c.Count > 1 AndAlso c(0).Dist3D(c(c.Count - 1)) = 0 Then c.RemoveAt(c.Count - 1)
            Dim n = c.Count
            ' With fewer than three distinct control points the polyline stays as it is.
            If n < 3 Then Return
            ' For control point k, a closed line wraps around (k = -1 gives the last point) and an
            ' open one clamps, so P(-2) = P(-1) = P(0) and the curve starts exactly on the first
            ' point.
            Dim P = Function(k As Integer) If(chiusa, c(((k Mod n) + n) Mod n), c(Math.Min(Math.Max(k, 0), n - 1)))
            Dim r As New List(Of co3d)
            ' A closed line has n spans and an open one n + 1: an open polyline of 4 points gives
            ' spans -2 to 2, which make 40 points, plus the end point added below for 41 vertices.
            Dim primoSpan = If(chiusa, 0, -2), ultimoSpan = If(chiusa, n - 1, n - 2)
            For s = primoSpan To ultimoSpan
                For q = 0 To 7
                    Dim t = q / 8
                    ' The uniform cubic B-spline weights, which sum to 1 for every t; at t = 0
                    ' they are 1/6, 4/6, 1/6 and 0.
                    Dim b0 = (1 - t) ^ 3 / 6, b1 = (3 * t ^ 3 - 6 * t ^ 2 + 4) / 6, b2 = (-3 * t ^ 3 + 3 * t ^ 2 + 3 * t + 1) / 6, b3 = t ^ 3 / 6
                    Dim p0 = P(s), p1 = P(s + 1), p2 = P(s + 2), p3 = P(s + 3)
                    r.Add(New co3d(b0 * p0.x + b1 * p1.x + b2 * p2.x + b3 * p3.x, b0 * p0.y + b1 * p1.y + b2 * p2.y + b3 * p3.y, b0 * p0.z + b1 * p1.z + b2 * p2.z + b3 * p3.z))
                Next
            Next
            ' Each span stops short of t = 1, so the last point is added here: the first point
            ' again for a closed line, or the last control point for an open one, which is where
            ' the last span would end.
            r.Add(If(chiusa, r(0), c(n - 1)))
            e.SetVertexCount(r.Count, True)
            For j = 1 To r.Count
                e.VertexCoords(j) = r(j - 1)
            Next
        End Sub

    End Class

End Namespace

Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>
    ''' Outlines and terrain models: an outline's vertices come from the survey points named in its
    ''' StriPunti ("A|B|C|"); a closed outline ends on its first point. The faces of an outline's TIN
    ''' carry "TIN:" and the outline's UID in Stri, so they can be rebuilt when a point moves.
    ''' </summary>
    Public Class CalcDTM

        ''' <summary>
        ''' Each call fetches the active document again.
        ''' </summary>
        Private Shared Function Doc() As CubeDocument
            Return var_global.getActiveDocument()
        End Function

        ''' <summary>
        ''' CancellaTIN finds an outline's faces by comparing Stri with this label exactly.
        ''' </summary>
        Private Shared Function EtichettaTIN(c As Contorno) As String
            Return "TIN:" & c.UID
        End Function

        Public Shared Function ContornoChiuso(ByVal idx As Integer) As Boolean
            Dim c = Doc().GetContorni().ContornoByIndex(idx)
            ' The trailing "|" leaves an empty last field, so n is the number of names: "A|B|C|A|"
            ' gives five fields and n = 4, and it counts as closed because the first and last
            ' names are both A.
            Dim nomi = c.StriPunti.Split("|"c)
            Dim n = nomi.Length - 1
            If n >= 4 AndAlso nomi(0) <> "" AndAlso nomi(0) = nomi(n - 1) Then Return True
            ' When the names do not match, the vertices decide: there must be at least 4, NumV
            ' must be a valid index of vertex, and ThpCAD.PuntiCoincidenti must place the first
            ' and last in the same spot.
            Return c.NumV >= 4 AndAlso c.NumV < c.vertex.Length AndAlso
                ThpCAD.PuntiCoincidenti(c.vertex(1).x, c.vertex(1).y, c.vertex(c.NumV).x, c.vertex(c.NumV).y)
        End Function

        ''' <summary>Vertices from the named points (an empty or unknown name keeps the vertex it had), then the
        ''' perimeters and the plan area.</summary>
        Public Shared Sub ElaboraContorno(ByVal idx As Integer)
            Dim c = Doc().GetContorni().ContornoByIndex(idx)
            Dim punti = Doc().GetPuntiTopo()
            Dim nomi = c.StriPunti.Split("|"c)
            Dim n = nomi.Length - 1
            ' An empty StriPunti splits into one field, so n = 0 and the outline is left as it is.
            If n < 1 Then Return
            ' ColTl keeps its old values and only the new slots are set to 1: an old length of 3
            ' (indices 0 to 2) with n = 5 sets ColTl(3) through ColTl(5).
            Dim vecchiN = c.ColTl.Length
            ReDim Preserve c.vertex(n)
            ReDim Preserve c.ColTl(n)
            For i = vecchiN To n
                c.ColTl(i) = 1
            Next
            ' Vertex i takes the point named in field i - 1, because vertices count from 1 and
            ' fields from 0.
            For i = 1 To n
                Dim p = If(nomi(i - 1) = "", Nothing, punti.PointByName(nomi(i - 1)))
                If p IsNot Nothing AndAlso Not p.IsDeleted() Then c.vertex(i) = p.Pos
            Next
            c.NumV = n
            ' The area sums trapezoids under consecutive vertices only, so it gives the enclosed
            ' area only when the last vertex repeats the first: the square
            ' (0,0),(1,0),(1,1),(0,1),(0,0) sums to -1.
            Dim sup = 0.0, perim = 0.0, perim3d = 0.0
            For i = 2 To n
                sup += (c.vertex(i).x - c.vertex(i - 1).x) * (c.vertex(i).y + c.vertex(i - 1).y) / 2
                perim += c.vertex(i).Dist2D(c.vertex(i - 1))
                perim3d += c.vertex(i).Dist3D(c.vertex(i - 1))
            Next
            ' Abs makes the area the same for either direction of travel.
            c.SupCensEsposta = Math.Abs(sup)
            c.Perimetro = perim
            c.PerimetroInclinato = perim3d
        End Sub

        ''' <summary>After a vertex point changed: the outline again, and its TIN rebuilt when it has one.</summary>
        Public Shared Sub ElaboraContornoForTINOnly(ByVal idx As Integer)
            ' An index of 0 or less is ignored.
            If idx <= 0 Then Return
            ElaboraContorno(idx)
            Dim c = Doc().GetContorni().ContornoByIndex(idx)
            ' A TIN is rebuilt only if faces labelled for this outline existed and were just
            ' removed; no undo record is written here.
            If CancellaTIN(c) > 0 Then CreaTIN(c, Nothing)
        End Sub

        ''' <summary>True when the points 0..ultimo of the split outline all name one of nomi(1..nNomi).</summary>
        Public Shared Function ContornoValidoTri(ByVal contorno As StringSplitter, ByVal nomi() As String, ByVal nNomi As Integer, ByVal ultimo As Integer) As Boolean
            ' Empty names are left out of the set, so an empty field of the outline never matches.
            Dim noti As New HashSet(Of String)
            For k = 1 To nNomi
                If nomi(k) <> "" Then noti.Add(nomi(k))
            Next
            For j = 0 To ultimo
                ' The first field that names none of the points makes the outline fail.
                If Not noti.Contains(contorno.Campi(j)) Then Return False
            Next
            Return True
        End Function

        ''' <summary>A TIN of the closed outline idx and of the visible survey points inside it, as 3D faces.</summary>
        Public Shared Sub TriangolaPuntiInContorno(ByVal idx As Integer, ByVal barra As ToolStripProgressBar)
            ' Only a closed outline can be triangulated; otherwise the user is warned and nothing
            ' changes.
            If Not ContornoChiuso(idx) Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1868), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            ' The vertices are refreshed from the points first, so the TIN uses their current
            ' positions.
            ElaboraContorno(idx)
            Dim c = Doc().GetContorni().ContornoByIndex(idx)
            Dim ents = Doc().GetEntDisPianta()
            ' The undo record is written before the old faces are removed, with the entity count
            ' as it stands at that moment.
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(CShort(UndoIds.UndoCreaNuovoDisegno))
            var_global.MemUndo.Write(CShort(ActiveWindowModule.getActiveWindow()))
            var_global.MemUndo.Write(ents.GetCount())
            var_global.MemUndo.Close()
            ' The outline's old faces are removed first, so running again replaces the TIN instead
            ' of adding a second one.
            CancellaTIN(c)
            ' When no face is made the user is warned; by then the old faces are already removed
            ' and the undo record stays.
            If CreaTIN(c, barra) = 0 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1687), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            If AppReferences.RitoIntf IsNot Nothing Then AppReferences.RitoIntf.DoRigeneraGrafica(False)
        End Sub

        ''' <summary>
        ''' Faces are not removed from the list but turned into Nullo entities, and entities already
        ''' deleted are skipped; the count tells ElaboraContornoForTINOnly whether a TIN existed.
        ''' </summary>
        Private Shared Function CancellaTIN(c As Contorno) As Integer
            Dim ents = Doc().GetEntDisPianta()
            Dim n = 0
            For i = 1 To ents.GetCount()
                Dim e = ents.EntDisPiantaByIndex(i)
                If Not e.IsDeleted() AndAlso e.Stri = EtichettaTIN(c) Then
                    e.Tipo = EntityTypeEnum.Nullo
                    n += 1
                End If
            Next
            Return n
        End Function

        Private Shared Function CreaTIN(c As Contorno, barra As ToolStripProgressBar) As Integer
            Dim d = Doc()
            ' The closing vertex repeats the first, so the ring uses NumV - 1 vertices, stored in
            ' anello(1..n).
            Dim n = c.NumV - 1
            Dim anello(n) As co2d
            ' Index 0 of X, Y and Z holds a 0 so the points count from 1: indices 1 to n are the
            ' outline's vertices, listed in order in pq, and the interior points follow them.
            Dim X As New List(Of Double) From {0}, Y As New List(Of Double) From {0}, Z As New List(Of Double) From {0}
            Dim pq(n) As Integer
            For i = 1 To n
                anello(i) = c.vertex(i).as_co2d()
                X.Add(c.vertex(i).x) : Y.Add(c.vertex(i).y) : Z.Add(c.vertex(i).z)
                pq(i) = i
            Next
            Dim layers = d.GetLayers()
            Dim punti = d.GetPuntiTopo()
            For i = 1 To punti.GetCount()
                Dim p = punti.PointByIndex(i)
                If p.IsDeleted() OrElse Not layers.IsLayerVisible(p.Layer) Then Continue For
                ' Only undeleted points on visible layers that test INSIDE, with tolerance Teta,
                ' are added; all other points are left out of the TIN.
                If CubeGeomUtils.PtoInside(anello, n, p.Pos.x, p.Pos.y, var_global.Teta, False) = CubeGeomUtils.OUTTEST.INSIDE Then
                    X.Add(p.Pos.x) : Y.Add(p.Pos.y) : Z.Add(p.Pos.z)
                End If
            Next
            Dim tri As New ClassTri
            ' Progress values are clamped to the bar's range before they are set.
            If barra IsNot Nothing Then AddHandler tri.ProgBar, Sub(v) barra.Value = Math.Min(Math.Max(CInt(v), barra.Minimum), barra.Maximum)
            Dim tx() As Double = Nothing, ty() As Double = Nothing, tz() As Double = Nothing
            If Not tri.TriangolaPunti(X.ToArray(), Y.ToArray(), Z.ToArray(), pq, n, Nothing, Nothing, tx, ty, tz, 0) Then Return 0
            Dim ents = d.GetEntDisPianta()
            ' Each face takes three entries of tx, ty and tz, counted from 1: face 2 uses entries
            ' 4, 5 and 6.
            Dim facce = tx.GetUpperBound(0) \ 3
            For f = 1 To facce
                Dim e = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.FACCE3D)
                e.SetVertexCount(3, True)
                e.Colore = var_global.ImpostDis(1)
                e.TipoLin = var_global.ImpostDis(2)
                e.Spessore = var_global.ImpostDis(3)
                e.Layer = c.layer
                ' The label ties the face to its outline, so the next CancellaTIN of that outline
                ' removes it.
                e.Stri = EtichettaTIN(c)
                For v = 0 To 2
                    e.SetVertexCoords(v + 1, tx(3 * f - 2 + v), ty(3 * f - 2 + v), tz(3 * f - 2 + v))
                Next
            Next
            Return facce
        End Function

#Region "Volumi"

        ''' <summary>Asks for two layers of 3D faces and shows the volume between the two surfaces where
        ''' both exist: the part where the second is above the first and the part where it is below.</summary>
        Public Shared Sub CalcoloVolumi()
            Dim d = Doc()
            Dim ents = d.GetEntDisPianta()
            ' The indices of the layers that hold 3D faces; the names are built in the same order,
            ' so a choice in the dialog is also an index into this list.
            Dim layers = ents.GetListOfLayersContainingThisTypeOfEntity(EntityTypeEnum.FACCE3D, True)
            ' Two layers are needed; with fewer the user is warned.
            If layers.Count < 2 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(100068), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Dim nomi = layers.Select(Function(l) d.GetLayers().LayerByIndex(l).Nome).ToArray()
            Dim scelti = ScegliDueLayer(nomi)
            If scelti Is Nothing Then Return
            Dim sopra = 0.0, sotto = 0.0, area = 0.0
            VolumeTraSuperfici(FacceDelLayer(ents, layers(scelti(0))), FacceDelLayer(ents, layers(scelti(1))), sopra, sotto, area)
            ' sotto is positive, so the volume below is shown with a minus sign after the volume
            ' above, and the overlap area follows.
            MessageBox.Show(String.Format("{0} {1} / {2}" & vbCrLf & "{3} {4}", MsgLoaderImp.GetMsg(1676),
                            NumFormatVol(sopra), NumFormatVol(-sotto), MsgLoaderImp.GetMsg(647), NumFormatVol(area)),
                            MsgLoaderImp.GetMsg(100050), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Private Shared Function NumFormatVol(v As Double) As String
            ' Three decimals, in the current culture's number format.
            Return v.ToString("0.000")
        End Function

        Private Shared Function ScegliDueLayer(nomi As String()) As Integer()
            Using f As New Form With {.Text = MsgLoaderImp.GetMsg(100050), .FormBorderStyle = FormBorderStyle.FixedDialog,
                                      .StartPosition = FormStartPosition.CenterParent, .ClientSize = New Size(300, 120), .MaximizeBox = False, .MinimizeBox = False}
                Dim c1 As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Left = 110, .Top = 12, .Width = 180}
                Dim c2 As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Left = 110, .Top = 44, .Width = 180}
                c1.Items.AddRange(nomi) : c2.Items.AddRange(nomi)
                ' The two lists start on the first two layers, which exist because at least two
                ' are offered.
                c1.SelectedIndex = 0 : c2.SelectedIndex = 1
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Left = 130, .Top = 82}
                f.Controls.AddRange({New Label With {.Text = MsgLoaderImp.GetMsg(251) & " 1", .Left = 10, .Top = 15}, c1,
                                     New Label With {.Text = MsgLoaderImp.GetMsg(251) & " 2", .Left = 10, .Top = 47}, c2, ok})
                f.AcceptButton = ok
                ' Returns Nothing when the dialog is cancelled or the same layer is picked twice.
                If f.ShowDialog() <> DialogResult.OK OrElse c1.SelectedIndex = c2.SelectedIndex Then Return Nothing
                Return {c1.SelectedIndex, c2.SelectedIndex}
            End Using
        End Function

        Private Shared Function FacceDelLayer(ents As CubeEntDisPianta, layer As Short) As List(Of co3d())
            Dim r As New List(Of co3d())
            For i = 1 To ents.GetCount()
                Dim e = ents.EntDisPiantaByIndex(i)
                ' Unlike the contour lines, faces on hidden layers are counted here too.
                If e.Tipo = EntityTypeEnum.FACCE3D AndAlso e.Layer = layer AndAlso e.Num >= 3 Then r.Add({e.VertexCoords(1), e.VertexCoords(2), e.VertexCoords(3)})
            Next
            Return r
        End Function

        ''' <summary>Over the plan overlap of the two sets of triangles: sopra = volume where the second
        ''' surface is above the first, sotto = where below (both positive), area = plan area of the overlap.</summary>
        Public Shared Sub VolumeTraSuperfici(ByVal primo As List(Of co3d()), ByVal secondo As List(Of co3d()), ByRef sopra As Double, ByRef sotto As Double, ByRef area As Double)
            ' The outputs start at zero, so two empty lists give zero volumes and zero area.
            sopra = 0 : sotto = 0 : area = 0
            For Each a In primo
                Dim ba = Box(a)
                For Each b In secondo
                    Dim bb = Box(b)
                    ' Box gives minX, minY, maxX and maxY; pairs whose plan boxes do not overlap
                    ' are skipped.
                    If bb(0) > ba(2) OrElse bb(2) < ba(0) OrElse bb(1) > ba(3) OrElse bb(3) < ba(1) Then Continue For
                    Dim poli = {a(0), a(1), a(2)}.ToList()
                    ' b is reordered to run counterclockwise, so the inside of each of its edges
                    ' is where the cross product below is positive.
                    If Segno(b) < 0 Then b = {b(0), b(2), b(1)}
                    For k = 0 To 2
                        Dim p = b(k), q = b((k + 1) Mod 3)
                        ' Each pass keeps the part of the polygon to the left of edge p-q; after
                        ' three passes poli is the plan intersection of a and b.
                        poli = Taglia(poli, Function(v) (q.x - p.x) * (v.y - p.y) - (q.y - p.y) * (v.x - p.x))
                        If poli.Count < 3 Then Exit For
                    Next
                    ' Fewer than three vertices left means the two triangles do not overlap in
                    ' area.
                    If poli.Count < 3 Then Continue For
                    ' the height difference over the piece: dz = second - first, a linear function
                    Dim pa = Piano(a), pb = Piano(b)
                    ' Using the planes of a and b, dz at (x, y) is the second surface's height
                    ' minus the first's.
                    Dim dz As Func(Of co3d, Double) = Function(v) (pb(0) * v.x + pb(1) * v.y + pb(2)) - (pa(0) * v.x + pa(1) * v.y + pa(2))
                    ' The integral is discarded here; only the overlap area is added.
                    area += AreaEValore(poli, dz, 0)
                    ' The piece is split along dz = 0: su is where the second surface is above the
                    ' first, and giu is where it is below.
                    Dim su = Taglia(poli, dz), giu = Taglia(poli, Function(v) -dz(v))
                    Dim v1 = 0.0, v2 = 0.0
                    AreaEValore(su, dz, v1) : AreaEValore(giu, dz, v2)
                    ' v2 is an integral of a value that is never above zero, so subtracting it
                    ' makes sotto grow.
                    sopra += v1 : sotto -= v2
                Next
            Next
        End Sub

        Private Shared Function Box(t As co3d()) As Double()
            Return {t.Min(Function(v) v.x), t.Min(Function(v) v.y), t.Max(Function(v) v.x), t.Max(Function(v) v.y)}
        End Function

        Private Shared Function Segno(t As co3d()) As Double
            ' Twice the signed plan area: positive when the vertices run counterclockwise with x
            ' to the right and y up, and 0 when they are collinear.
            Return (t(1).x - t(0).x) * (t(2).y - t(0).y) - (t(1).y - t(0).y) * (t(2).x - t(0).x)
        End Function

        ' z = a*x + b*y + c of the triangle's plane
        Private Shared Function Piano(t As co3d()) As Double()
            ' Cramer's rule solves a and b from two edges: (0,0,0),(1,0,2),(0,1,3) give d = 1, a =
            ' 2, b = 3 and c = 0, so z = 2x + 3y.
            Dim d = Segno(t)
            ' A triangle with no plan area gets a flat plane at its mean height.
            If d = 0 Then Return {0, 0, (t(0).z + t(1).z + t(2).z) / 3}
            Dim a = ((t(1).z - t(0).z) * (t(2).y - t(0).y) - (t(2).z - t(0).z) * (t(1).y - t(0).y)) / d
            Dim b = ((t(2).z - t(0).z) * (t(1).x - t(0).x) - (t(1).z - t(0).z) * (t(2).x - t(0).x)) / d
            Return {a, b, t(0).z - a * t(0).x - b * t(0).y}
        End Function

        ' Sutherland-Hodgman: the part of the polygon where f >= 0
        Private Shared Function Taglia(poli As List(Of co3d), f As Func(Of co3d, Double)) As List(Of co3d)
            Dim r As New List(Of co3d)
            For k = 0 To poli.Count - 1
                Dim p = poli(k), q = poli((k + 1) Mod poli.Count)
                Dim fp = f(p), fq = f(q)
                ' Vertices with f >= 0 are kept, and where an edge changes sign its crossing point
                ' is inserted; the new points get z = 0, since the callers use only x and y.
                If fp >= 0 Then r.Add(p)
                If (fp >= 0) <> (fq >= 0) Then
                    ' f is linear along the edge, so it is zero at t = fp / (fp - fq); fp 2 and fq
                    ' -6 give t = 0.25. The signs differ, so the denominator is never 0.
                    Dim t = fp / (fp - fq)
                    r.Add(New co3d(p.x + t * (q.x - p.x), p.y + t * (q.y - p.y), 0))
                End If
            Next
            Return r
        End Function

        ' Plan area of the polygon; integrale gets the integral of the linear f over it.
        Private Shared Function AreaEValore(poli As List(Of co3d), f As Func(Of co3d, Double), ByRef integrale As Double) As Double
            ' Fewer than three vertices give zero area and zero integral.
            If poli.Count < 3 Then integrale = 0 : Return 0
            Dim a = 0.0, cx = 0.0, cy = 0.0
            For k = 0 To poli.Count - 1
                Dim p = poli(k), q = poli((k + 1) Mod poli.Count)
                ' The shoelace sum gives twice the signed area, and the same weights give the
                ' centroid.
                Dim w = p.x * q.y - q.x * p.y
                a += w : cx += (p.x + q.x) * w : cy += (p.y + q.y) * w
            Next
            If a = 0 Then integrale = 0 : Return 0
            Dim centro As New co3d(cx / (3 * a), cy / (3 * a), 0)
            ' The integral of a linear function over a polygon is its area times the function's
            ' value at the centroid; the area is taken unsigned, but f keeps its sign.
            integrale = Math.Abs(a / 2) * f(centro)
            Return Math.Abs(a / 2)
        End Function

#End Region

    End Class

End Namespace

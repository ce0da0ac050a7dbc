Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>
    ''' The plan view's drawing helpers (Shared, called as GrafPianta.X): rasters, DEMs, point clouds, contours, survey
    ''' point symbols and labels, grips, the rubber-band previews of the edit commands and single-object buffer updates.
    ''' They work on the active document through the plan view's transform AppReferences.RitoIntf.GetR2S2D().
    ''' </summary>
    Public Class GrafPianta


        ''' <summary>
        ''' The transform is fetched again on every access, so each public method copies it once
        ''' into a local and uses that single instance for all of its points.
        ''' </summary>
        Private Shared ReadOnly Property R2S As CalcR2S2D
            Get
                Return AppReferences.RitoIntf.GetR2S2D()
            End Get
        End Property

        ''' <summary>
        ''' Only x and y are projected; z is dropped, so points that differ only in height land on
        ''' the same pixel.
        ''' </summary>
        Private Shared Function Scr(ByVal r As CalcR2S2D, ByVal p As co3d) As PointF
            Return New PointF(r.RealToScreenX(p.x), r.RealToScreenY(p.y))
        End Function

        ''' <summary>
        ''' Each array is drawn on its own. A single vertex becomes a 3x3 pixel square in the pen's
        ''' colour, so isolated points stay visible. An empty array draws nothing. Two or more
        ''' vertices go to DisegnaSpezzata as one connected line.
        ''' </summary>
        Private Shared Sub DisegnaPolilinee(ByVal g As ExtendedGraphics, ByVal pen As Pen, ByVal polilinee As List(Of co3d()), ByVal r As CalcR2S2D)
            For Each pl As co3d() In polilinee
                If pl.Length = 1 Then
                    Dim p As PointF = Scr(r, pl(0))
                    Using b As New SolidBrush(pen.Color)
                        ' The square runs from p-1 to p+2 on both axes, so the vertex pixel sits
                        ' at its centre.
                        g.FillRectangle(b, p.X - 1, p.Y - 1, 3, 3)
                    End Using
                ElseIf pl.Length > 1 Then
                    Dim pts(pl.Length - 1) As PointF
                    For i As Integer = 0 To pl.Length - 1
                        pts(i) = Scr(r, pl(i))
                    Next
                    DisegnaSpezzata(g, pen, pts)
                End If
            Next
        End Sub

#Region "Grips"

        ''' <summary>Marks the grips of entity i with 8x8 squares.</summary>
        Public Shared Sub PuntiNotevoliEnt(ByVal i As Integer, ByVal g As ExtendedGraphics)
            ' The transform is read once, so every grip of the entity is placed by the same view.
            Dim r = R2S
            Using b As New SolidBrush(Color.FromArgb(255, 0, 0, 128))
                ' The grips are built with ctrl off, which matches the lookup in
                ' EvidenziaPuntoNotevoliEnt.
                For Each gr As GripEnt In Grips(Documento().GetEntDisPianta().EntDisPiantaByIndex(i), False)
                    DisegnaGrip(g, Scr(r, gr.Pos), b)
                Next
            End Using
        End Sub

        ''' <summary>Fills in red the grip of entity i under the cursor (screen X, Y), if any.</summary>
        Public Shared Sub EvidenziaPuntoNotevoliEnt(ByVal i As Integer, ByVal X As Single, ByVal Y As Single, ByVal g As ExtendedGraphics)
            Dim r = R2S
            For Each gr As GripEnt In Grips(Documento().GetEntDisPianta().EntDisPiantaByIndex(i), False)
                Dim p As PointF = Scr(r, gr.Pos)
                ' Only the first grip near the cursor, in the order Grips returns them, is filled;
                ' Exit For stops at it even when grips overlap.
                If Vicino(p, X, Y) Then
                    DisegnaGrip(g, p, Brushes.Red)
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>The grip of entity i under the cursor: its TipoGrips (0 when none), vertex index and the P1/P2 it needs.</summary>
        Public Shared Sub CercaPuntiNotevoliEnt(ByVal i As Integer, ByRef subI As Integer, ByRef tipoGrips As Short,
                                                ByRef p1x As Double, ByRef p1y As Double, ByRef p1z As Double,
                                                ByRef p2x As Double, ByRef p2y As Double, ByRef p2z As Double,
                                                ByVal sx As Single, ByVal sy As Single, ByVal ctrl As Boolean)
            Dim r = R2S
            ' Reset first, so a caller that finds 0 knows no grip was hit; in that case subI and
            ' the P1/P2 outputs are left as the caller passed them.
            tipoGrips = 0
            ' ctrl is passed on to Grips, so the grip set searched here can differ from the one
            ' drawn by PuntiNotevoliEnt.
            For Each gr As GripEnt In Grips(Documento().GetEntDisPianta().EntDisPiantaByIndex(i), ctrl)
                If Vicino(Scr(r, gr.Pos), sx, sy) Then
                    tipoGrips = gr.Tipo
                    ' subI is overwritten only for a positive vertex index; otherwise it keeps the
                    ' caller's value.
                    If gr.SubI > 0 Then subI = gr.SubI
                    p1x = gr.P1.x : p1y = gr.P1.y : p1z = gr.P1.z
                    p2x = gr.P2.x : p2y = gr.P2.y : p2z = gr.P2.z
                    Return
                End If
            Next
        End Sub

        ''' <summary>Grips of a survey point: 101 the point, 102 its label, 103 the symbol rotation handle.</summary>
        Friend Shared Function GripsPuntoTopo(ByVal pt As CubePuntoTopo) As List(Of GripEnt)
            ' The list always has three grips in a fixed order (point, label, rotation handle),
            ' and a lookup returns the first one near the cursor. P2 and SubI are never set here.
            Dim l As New List(Of GripEnt)
            Dim g As GripEnt
            g.Pos = pt.Pos : g.P1 = pt.Pos : g.Tipo = 101
            l.Add(g)
            ' The label grip sits at the point plus its world offset, and its P1 is that label
            ' position, so dragging starts from where the label is.
            g.Pos = Punto(pt.Pos.x + pt.OffsetX, pt.Pos.y + pt.OffsetY, pt.Pos.z) : g.P1 = g.Pos : g.Tipo = 102
            l.Add(g)
            ' The handle lies half the symbol size from the point, with the angle measured
            ' clockwise from +Y. For example, DimSimb 2 and RotSimb 0 give (x, y+1), and RotSimb
            ' PI/2 gives (x+1, y). P1 is the point itself, the centre the rotation turns about.
            g.Pos = Punto(pt.Pos.x + pt.DimSimb / 2 * Sin(pt.RotSimb), pt.Pos.y + pt.DimSimb / 2 * Cos(pt.RotSimb), pt.Pos.z) : g.P1 = pt.Pos : g.Tipo = 103
            l.Add(g)
            Return l
        End Function

        ''' <summary>
        ''' Returns the P1 of the grip under the cursor: the point for 101, the label position for
        ''' 102, and the point again, not the handle, for 103. tipoGrips is 0 and x, y, z are
        ''' untouched when nothing is hit.
        ''' </summary>
        Public Shared Sub CercaPuntiNotevoliPuntiTopo(ByVal i As Integer, ByRef x As Double, ByRef y As Double, ByRef z As Double,
                                                      ByRef tipoGrips As Short, ByVal sx As Single, ByVal sy As Single, ByVal modoRil As Boolean)
            Dim r = R2S
            tipoGrips = 0
            For Each gr As GripEnt In GripsPuntoTopo(Documento().GetPuntiTopo().PointByIndex(i))
                If Vicino(Scr(r, gr.Pos), sx, sy) Then
                    tipoGrips = gr.Tipo
                    x = gr.P1.x : y = gr.P1.y : z = gr.P1.z
                    Return
                End If
            Next
        End Sub

        ''' <summary>
        ''' Uses the same three grips as CercaPuntiNotevoliPuntiTopo, so the highlighted grip is the
        ''' one a click at the same spot would pick.
        ''' </summary>
        Public Shared Sub EvidenziaPuntiNotevoliTopo(ByVal i As Integer, ByVal X As Single, ByVal Y As Single, ByVal g As ExtendedGraphics, ByVal modoRil As Boolean)
            Dim r = R2S
            For Each gr As GripEnt In GripsPuntoTopo(Documento().GetPuntiTopo().PointByIndex(i))
                Dim p As PointF = Scr(r, gr.Pos)
                If Vicino(p, X, Y) Then
                    DisegnaGrip(g, p, Brushes.Red)
                    Exit For
                End If
            Next
        End Sub

#End Region

#Region "Survey points and contours"

        ''' <summary>Draws the symbol of survey point i at world (x, y).</summary>
        Public Shared Sub DisegnaSimboloPuntoTopo(ByVal i As Integer, ByVal pen As Pen, ByVal x As Double, ByVal y As Double, ByVal g As ExtendedGraphics)
            Dim pt As CubePuntoTopo = Documento().GetPuntiTopo().PointByIndex(i)
            ' The symbol goes at the given (x, y), but its z is always the point's own stored
            ' height.
            DisegnaPolilinee(g, pen, TrattiSimbolo(pt, x, y, pt.Pos.z), R2S)
        End Sub

        Private Shared Sub DisegnaEtichetta(ByVal g As ExtendedGraphics, ByVal pt As CubePuntoTopo, ByVal x As Double, ByVal y As Double,
                                            ByVal brush As Brush, ByVal nomeLayer As String, ByVal modoRil As Boolean, ByVal dimEtic As Short)
            Dim r = R2S
            ' The size scales with zoom through FattScreen. For example, HFont 2000, CharFact 1
            ' and FattScreen 10 give 20.
            Dim size As Single = CSng(pt.HFont / 1000 * var_global.CharFact * r.FattScreen)
            ' In survey mode the label size ignores zoom and uses dimEtic, with 1 as the floor.
            If modoRil Then size = Math.Max(dimEtic, 1S)
            ' Below 2 the size is clamped to 2, so zoomed-out labels shrink no further instead of
            ' vanishing.
            If size < 2 Then size = 2
            ' Labels at 3000 or more are skipped entirely rather than built with a huge font.
            If size >= 3000 Then Return
            ' An empty font name falls back to Arial.
            Using f As New Font(CStr(If(String.IsNullOrEmpty(pt.NomeFont), "Arial", pt.NomeFont)), size, FontStyle.Regular)
                Dim testo As String = TestoEtichetta(pt, nomeLayer)
                ' The label's top-left corner is the passed (x, y) plus the point's world offset,
                ' so a label follows its symbol when it is drawn elsewhere.
                Dim sx As Single = r.RealToScreenX(x + pt.OffsetX), sy As Single = r.RealToScreenY(y + pt.OffsetY)
                ' Survey mode ignores the layer brush and draws black text in a white box with a
                ' black border, sized by MeasureString so the box fits the text.
                If modoRil Then
                    Dim dim_ As SizeF = g.MeasureString(testo, f)
                    g.FillRectangle(Brushes.White, sx, sy, dim_.Width, dim_.Height)
                    g.DrawRectangle(Pens.Black, sx, sy, dim_.Width, dim_.Height)
                    g.DrawString(testo, f, Brushes.Black, sx, sy)
                Else
                    g.DrawString(testo, f, brush, sx, sy)
                End If
            End Using
        End Sub

        ''' <summary>Draws survey point i (symbol and label, in its layer's colours) into a buffer.</summary>
        Public Shared Sub UpgradeBufferPuntoTopo2D(ByVal g As ExtendedGraphics, ByVal i As Integer, ByVal backColor As Color, ByVal dimEtic As Short, ByVal modoRil As Boolean)
            Dim doc As CubeDocument = Documento()
            Dim pt As CubePuntoTopo = doc.GetPuntiTopo().PointByIndex(i)
            ' Deleted points and points on hidden layers draw nothing.
            If pt.IsDeleted() OrElse Not doc.GetLayers().IsLayerVisible(pt.Layer) Then Return
            Dim lay As Layer = doc.GetLayers().LayerByIndex(pt.Layer)
            ' A colour of -1 means the layer's colour; the symbol and the text pick their colour
            ' independently.
            Using pen As New Pen(Colore(If(pt.ColoreSimb = -1, lay.Colore, pt.ColoreSimb))),
                  brush As New SolidBrush(Colore(If(pt.ColoreTxt = -1, lay.Colore, pt.ColoreTxt)))
                ' The layer flags SimbOFF and NomiOFF switch off the symbol and the label
                ' separately.
                If Not lay.SimbOFF Then DisegnaPolilinee(g, pen, TrattiSimbolo(pt, pt.Pos.x, pt.Pos.y, pt.Pos.z), R2S)
                If Not lay.NomiOFF Then DisegnaEtichetta(g, pt, pt.Pos.x, pt.Pos.y, brush, lay.Nome, modoRil, dimEtic)
            End Using
        End Sub

        ''' <summary>
        ''' Draws each side from vertex v to v+1 for v = 1 to NumV-1, so NumV 4 gives three sides
        ''' and no side back from the last vertex to the first. Each side gets the style ColTl(v),
        ''' or 0 when ColTl is missing or shorter.
        ''' </summary>
        Private Shared Sub DisegnaContorno(ByVal g As ExtendedGraphics, ByVal c As Contorno, ByVal pen As Pen, ByVal r As CalcR2S2D)
            Dim coloreBase As Color = pen.Color
            ' A fresh pen is made so the per-side styling never changes the caller's pen; the base
            ' colour is passed along to StileLatoContorno with each side's style.
            Using p As New Pen(coloreBase, pen.Width)
                For v As Integer = 1 To c.NumV - 1
                    StileLatoContorno(p, If(c.ColTl Is Nothing OrElse v > c.ColTl.GetUpperBound(0), 0, c.ColTl(v)), coloreBase)
                    DisegnaSpezzata(g, p, {Scr(r, c.vertex(v)), Scr(r, c.vertex(v + 1))})
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Converts the 1-based vertices 1..NumV into a 0-based screen array of NumV points.
        ''' </summary>
        Private Shared Function PoligonoContorno(ByVal c As Contorno, ByVal r As CalcR2S2D) As PointF()
            Dim pts(c.NumV - 1) As PointF
            For v As Integer = 1 To c.NumV
                pts(v - 1) = Scr(r, c.vertex(v))
            Next
            Return pts
        End Function

        ''' <summary>
        ''' Draws the contours on visible layers: sides in their ColTl styles on their layer's colour (pen gives the width),
        ''' selected ones filled with brushSel and outlined with penSel; the name at the centre with brushEtic.
        ''' </summary>
        Public Shared Sub DisegnaContorni(ByVal g As ExtendedGraphics, ByVal brushEtic As Brush, ByVal brushSel As Brush, ByVal pen As Pen, ByVal penSel As Pen)
            Dim doc As CubeDocument = Documento()
            Dim cs As CubeContorni = doc.GetContorni()
            Dim r = R2S
            For i As Integer = 1 To cs.GetCount()
                Dim c As Contorno = cs.ContornoByIndex(i)
                ' Deleted contours, contours with fewer than two vertices and contours on hidden
                ' layers are skipped.
                If c.IsDeleted OrElse c.NumV < 2 OrElse Not doc.GetLayers().IsLayerVisible(c.layer) Then Continue For
                Dim pts As PointF() = PoligonoContorno(c, r)
                ' The fill comes first so that the sides, the selection outline and the name are
                ' all drawn over it.
                If c.sel AndAlso EntroLimiti(pts) Then g.FillPolygon(brushSel, pts)
                ' Only the width comes from pen; the colour is always the layer's.
                Using p As New Pen(Colore(doc.GetLayers().LayerByIndex(c.layer).Colore), pen.Width)
                    DisegnaContorno(g, c, p, r)
                End Using
                ' The selection outline goes through the same vertex list with no closing side,
                ' drawn after the styled sides so it lies on top.
                If c.sel Then DisegnaSpezzata(g, penSel, pts)
                If Not String.IsNullOrEmpty(c.Nome) Then
                    ' The name is placed at the plain mean of the vertices' screen positions, not
                    ' at the area centroid, and the text's top-left corner sits there.
                    Dim cx As Single = pts.Average(Function(p) p.X), cy As Single = pts.Average(Function(p) p.Y)
                    Using f As New Font("Arial", 8)
                        g.DrawString(c.Nome, f, brushEtic, cx, cy)
                    End Using
                End If
            Next
        End Sub

        ''' <summary>
        ''' Redraws a single contour's styled sides with a default-width pen in its layer colour.
        ''' Unlike DisegnaContorni it checks neither layer visibility nor selection, and draws no
        ''' name.
        ''' </summary>
        Public Shared Sub UpgradeBufferContorno2D(ByVal g As ExtendedGraphics, ByVal i As Integer)
            Dim doc As CubeDocument = Documento()
            Dim c As Contorno = doc.GetContorni().ContornoByIndex(i)
            If c.IsDeleted OrElse c.NumV < 2 Then Return
            Using pen As New Pen(Colore(doc.GetLayers().LayerByIndex(c.layer).Colore))
                DisegnaContorno(g, c, pen, R2S)
            End Using
        End Sub

#End Region

#Region "Entities"

        ''' <summary>Pen of an entity: its colour (or its layer's), its width when spessori is on.</summary>
        Friend Shared Function PennaEnt(ByVal ent As Disegno, ByVal spessori As Boolean) As Pen
            ' The caller owns the returned pen and must dispose it, as UpgradeBuffer2D does.
            Dim p As New Pen(ColoreEnt(ent))
            If spessori Then
                ' Spessore -1 takes the layer's width. Only a positive width is applied, so 0
                ' keeps the pen's default width of 1.
                Dim s As Single = If(ent.Spessore = -1, Documento().GetLayers().LayerByIndex(ent.Layer).Spessore, ent.Spessore)
                If s > 0 Then p.Width = s
            End If
            Return p
        End Function

        ''' <summary>Draws one entity into a buffer (after it is created or changed), without a full redraw.</summary>
        Public Shared Sub UpgradeBuffer2D(ByVal ED As Disegno, ByVal g As ExtendedGraphics, ByVal spessori As Boolean, ByVal backColor As Color, ByVal triFill As Boolean)
            ' A missing entity, or a Tipo of zero or below, draws nothing.
            If ED Is Nothing OrElse ED.Tipo <= 0 Then Return
            Dim r = R2S
            ' The fill brush takes the pen's colour, so fills and outlines always match.
            Using pen As Pen = PennaEnt(ED, spessori), brush As New SolidBrush(pen.Color)
                Select Case ED.Tipo
                    Case EntityTypeEnum.Campitura
                        Dim pl = Polilinee(ED)
                        ' Only the first polyline of a hatch is filled, and only when it has at
                        ' least three vertices; the fill has no outline.
                        If pl.Count > 0 AndAlso pl(0).Length > 2 Then
                            Dim pts As PointF() = pl(0).Select(Function(p) Scr(r, p)).ToArray()
                            If EntroLimiti(pts) Then g.FillPolygon(brush, pts)
                        End If
                    Case EntityTypeEnum.FACCE3D
                        ' The first polyline is taken without a count check. It is filled only
                        ' with triFill, and its outline is always drawn.
                        Dim pts As PointF() = Polilinee(ED)(0).Select(Function(p) Scr(r, p)).ToArray()
                        If triFill AndAlso EntroLimiti(pts) Then g.FillPolygon(brush, pts)
                        DisegnaSpezzata(g, pen, pts)
                    Case EntityTypeEnum.Testo
                        DisegnaTesto(g, ED, brush, backColor, r)
                    Case Else
                        DisegnaPolilinee(g, pen, Polilinee(ED), r)
                End Select
            End Using
        End Sub

        ''' <summary>Text as the full redraw places it: top-left corner 1.2 text heights above the anchor, turned by its angle.</summary>
        Private Shared Sub DisegnaTesto(ByVal g As ExtendedGraphics, ByVal ED As Disegno, ByVal brush As Brush, ByVal backColor As Color, ByVal r As CalcR2S2D)
            Dim size As Single, ang As Double, opaco As Boolean
            ' TextEntity supplies the size, angle and opacity itself. Otherwise vertex 2 holds the
            ' height in x and the angle in y (as DisegnaParametratura_1 writes them), and the text
            ' has no background.
            If TypeOf CObj(ED) Is TextEntity Then
                Dim t As TextEntity = CType(CObj(ED), TextEntity)
                size = t.getFontSizePossiblyScaled(var_global.CharFact, r.FattScreen)
                ang = t.getRotation()
                opaco = Not t.getIsTransparent()
            Else
                size = CSng(ED.VertexCoords(2).x * var_global.CharFact * r.FattScreen)
                ang = ED.VertexCoords(2).y
            End If
            ' Text of 0.8 or less, or of 3000 or more, and empty strings are not drawn.
            If size <= 0.8 OrElse size >= 3000 OrElse String.IsNullOrEmpty(ED.Stri) Then Return
            Using f As New Font(CStr(If(String.IsNullOrEmpty(ED.StriNomi), "Arial", ED.StriNomi)), size)
                ' su is 1.2 text heights in world units. For example, size 12 and FattScreen 10
                ' give su 1.44, so with angle 0 the top-left corner sits 1.44 units above the
                ' anchor.
                Dim su As Double = size / r.FattScreen * 1.2
                ' The shift runs along (Sin ang, Cos ang), the same clockwise-from-up direction
                ' the text is turned by, so the offset rotates together with the text.
                g.TranslateTransform(r.RealToScreenX(ED.VertexCoords(1).x + su * Sin(ang)), r.RealToScreenY(ED.VertexCoords(1).y + su * Cos(ang)))
                g.RotateTransform(CSng(ang * 180 / PI))
                ' For opaque text the measured box is filled with the background colour first,
                ' which hides whatever lies under the string.
                If opaco Then
                    Dim dim_ As SizeF = g.MeasureString(ED.Stri, f)
                    Using sfondo As New SolidBrush(backColor)
                        g.FillRectangle(sfondo, 0, 0, dim_.Width, dim_.Height)
                    End Using
                End If
                g.DrawString(ED.Stri, f, brush, 0, 0)
                ' ResetTransform clears the whole transform of g, not only the translation and
                ' rotation added here.
                g.ResetTransform()
            End Using
        End Sub

        ''' <summary>Writes the length of line i beside it (raster georeferencing by alignment).</summary>
        Public Shared Sub LunghezzaLineeGeoref(ByVal i As Integer, ByVal fCAD As ThpCAD, ByVal dimFont As Single, ByVal g As ExtendedGraphics)
            Dim ent As Disegno = Documento().GetEntDisPianta().EntDisPiantaByIndex(i)
            ' Entities with fewer than two vertices get no label; only vertices 1 and 2 are
            ' measured.
            If ent.Num < 2 Then Return
            Dim a As co3d = ent.VertexCoords(1), b As co3d = ent.VertexCoords(2)
            Dim az As Double
            ThpCAD.Azimut(b.x - a.x, b.y - a.y, az)
            ThpCAD.AzimutToDirez(az)
            ' Directions between 90 and 270 degrees are turned by 180 degrees so that the length
            ' never reads upside down.
            If az > PI / 2 AndAlso az < 3 * PI / 2 Then az -= PI
            Dim r = R2S
            ' The font is never smaller than 6.
            Using f As New Font("Arial", Math.Max(dimFont, 6))
                g.TranslateTransform(r.RealToScreenX((a.x + b.x) / 2), r.RealToScreenY((a.y + b.y) / 2))
                g.RotateTransform(CSng(az * 180 / PI))
                ' The text is drawn one font height above the rotated baseline, so it sits beside
                ' the midpoint of the line rather than on it.
                g.DrawString(AppSharedCS.NumFormat.MyOutFormat(Sqrt((b.x - a.x) ^ 2 + (b.y - a.y) ^ 2), var_global.dec_mis, 0), f, Brushes.Red, 0, -f.Height)
                g.ResetTransform()
            End Using
        End Sub

#End Region

#Region "Previews"

        ''' <summary>
        ''' Each call returns a new grey dashed pen that the caller disposes.
        ''' </summary>
        Private Shared Function PennaDinamica() As Pen
            Return New Pen(Color.Gray) With {.DashStyle = DashStyle.Dash}
        End Function

        ''' <summary>Draws every selected entity with each vertex mapped by trasf.</summary>
        Private Shared Sub DisegnaSelezioneTrasformata(ByVal g As ExtendedGraphics, ByVal trasf As Func(Of co3d, co3d))
            Dim ents As CubeEntDisPianta = Documento().GetEntDisPianta()
            Dim r = R2S
            Using pen As Pen = PennaDinamica()
                For i As Integer = 1 To ents.GetCount()
                    Dim ent As Disegno = ents.EntDisPiantaByIndex(i)
                    ' Only selected entities with a positive Tipo are previewed, and each one is
                    ' drawn from its Polilinee geometry, so texts and fills show as outlines.
                    If Not ent.Sel OrElse ent.Tipo <= 0 Then Continue For
                    Dim pl As New List(Of co3d())
                    For Each p As co3d() In Polilinee(ent)
                        ' trasf maps every vertex, and z is passed through unchanged by the
                        ' transforms below.
                        pl.Add(p.Select(trasf).ToArray())
                    Next
                    DisegnaPolilinee(g, pen, pl, r)
                Next
            End Using
        End Sub

        Public Shared Sub DisegnoDinamicoSpostaCAD(ByVal g As ExtendedGraphics, ByVal mx As Double, ByVal my As Double, ByVal bx As Double, ByVal by As Double)
            ' Shifts by cursor minus base point. For example, base (10, 10) and cursor (15, 12)
            ' move everything by (5, 2).
            DisegnaSelezioneTrasformata(g, Function(p) Punto(p.x + mx - bx, p.y + my - by, p.z))
        End Sub

        ''' <summary>Rotation about P1 by azimuth(mouse - P1) - azimuth(P2 - P1) + offset (clockwise, as Cmd_rotate).</summary>
        Public Shared Sub DisegnoDinamicoRuotaCAD(ByVal g As ExtendedGraphics, ByVal mx As Double, ByVal my As Double, ByVal p1x As Double, ByVal p1y As Double,
                                                  ByVal p2x As Double, ByVal p2y As Double, ByVal offset As Single)
            Dim azM, azR As Double
            ThpCAD.Azimut(mx - p1x, my - p1y, azM)
            ' When P2 equals P1, azR stays 0 and the angle is the cursor's azimuth plus offset.
            If p2x <> p1x OrElse p2y <> p1y Then ThpCAD.Azimut(p2x - p1x, p2y - p1y, azR)
            DisegnaSelezioneTrasformata(g, Function(p) RuotaOrario(p, p1x, p1y, azM - azR + offset))
        End Sub

        Friend Shared Function RuotaOrario(ByVal p As co3d, ByVal cx As Double, ByVal cy As Double, ByVal ang As Double) As co3d
            Dim dx = p.x - cx, dy = p.y - cy
            ' A positive angle turns clockwise. With ang PI/2, an offset (0, 1) north of the
            ' centre becomes (1, 0), to the east.
            Return Punto(cx + dx * Cos(ang) + dy * Sin(ang), cy - dx * Sin(ang) + dy * Cos(ang), p.z)
        End Function

        ''' <summary>Mirror about the line from P1 to the cursor.</summary>
        Public Shared Sub DisegnoDinamicoSpecchioCAD(ByVal g As ExtendedGraphics, ByVal mx As Double, ByVal my As Double, ByVal bx As Double, ByVal by As Double)
            ' A cursor on the base point gives no mirror axis, so nothing is drawn.
            If ThpCAD.PuntiCoincidenti(mx, my, bx, by) Then Return
            ' One ThpCAD instance is made per call and captured by the lambda for every vertex.
            Dim f As New ThpCAD
            DisegnaSelezioneTrasformata(g, Function(p)
                                               Dim ox, oy As Double
                                               f.Simmetrico(bx, by, mx, my, p.x, p.y, ox, oy)
                                               Return Punto(ox, oy, p.z)
                                           End Function)
        End Sub

        ''' <summary>Scale about P1 by the distance from P1 to the cursor (as Cmd_scale takes a picked factor).</summary>
        Public Shared Sub DisegnoDinamicoScalaCAD(ByVal g As ExtendedGraphics, ByVal mx As Double, ByVal my As Double, ByVal bx As Double, ByVal by As Double)
            ' The factor is the plain distance in world units. A cursor 2 units from the base
            ' doubles the selection, and a cursor on the base collapses it onto the base point.
            Dim k As Double = Sqrt((mx - bx) ^ 2 + (my - by) ^ 2)
            DisegnaSelezioneTrasformata(g, Function(p) Punto(bx + (p.x - bx) * k, by + (p.y - by) * k, p.z))
        End Sub

        ''' <summary>Survey point i dragged to (x, y): its symbol there, or with soloEtichetta its label there and a leader.</summary>
        Public Shared Sub DisegnoDinamicoPuntiTopo(ByVal i As Integer, ByVal x As Double, ByVal y As Double, ByVal g As ExtendedGraphics, ByVal soloEtichetta As Boolean)
            Dim doc As CubeDocument = Documento()
            Dim pt As CubePuntoTopo = doc.GetPuntiTopo().PointByIndex(i)
            Dim r = R2S
            Using pen As Pen = PennaDinamica()
                If soloEtichetta Then
                    ' With soloEtichetta a leader joins the point's true position to the drag
                    ' position, and the label text is drawn in grey Arial 8 at the drag position.
                    g.DrawLine(pen, Scr(r, pt.Pos), New PointF(r.RealToScreenX(x), r.RealToScreenY(y)))
                    Using f As New Font("Arial", 8)
                        g.DrawString(TestoEtichetta(pt, doc.GetLayers().LayerByIndex(pt.Layer).Nome), f, Brushes.Gray, r.RealToScreenX(x), r.RealToScreenY(y))
                    End Using
                Else
                    ' Otherwise the symbol is drawn at the drag position with a leader back to
                    ' where the point is now.
                    DisegnaPolilinee(g, pen, TrattiSimbolo(pt, x, y, pt.Pos.z), r)
                    g.DrawLine(pen, Scr(r, pt.Pos), New PointF(r.RealToScreenX(x), r.RealToScreenY(y)))
                End If
            End Using
        End Sub

#End Region

#Region "Rasters, DEMs, point clouds, grid"

        ''' <summary>
        ''' Draws the raster images on visible layers, tinted by their layer colour when PaletteByLayer; in fast mode only
        ''' their outline unless zoomRas; bordo adds the outline.
        ''' </summary>
        Public Shared Sub DisegnaRaster(ByVal g As ExtendedGraphics, ByVal fast As Boolean, ByVal zoomRas As Boolean, ByVal bordo As Boolean)
            Dim doc As CubeDocument = Documento()
            Dim lays As CubeLayers = doc.GetLayers()
            Dim rasters As CubeEntRaster = doc.GetEntRaster()
            Dim r = R2S
            ' One ImageAttributes object is shared by all rasters; each tinted raster replaces its
            ' matrix before drawing.
            Using pn As New Pen(Brushes.Gray), ia As New ImageAttributes
                For i As Integer = 1 To rasters.GetCount()
                    Dim ras As RasterImage = rasters.EntRasterByIndex(i)
                    ' Rasters with no layer (0 or below) or with no bitmap are skipped.
                    If ras.Layer <= 0 OrElse ras.Bmp Is Nothing Then Continue For
                    Dim lay As Layer = lays.LayerByIndex(ras.Layer)
                    If Not lay.Visibile Then Continue For
                    Try
                        ' Origine is taken as the bottom-left corner, so the screen top is at
                        ' Origine.y plus the image height in world units. For example, a 1000x500
                        ' bitmap at scale 0.1 with FattScreen 2 becomes 200x100 pixels, with its
                        ' top edge 50 units above the origin.
                        Dim dest As New Rectangle(CInt(r.RealToScreenX(ras.Origine.x)), CInt(r.RealToScreenY(ras.Origine.y + ras.Bmp.Height * ras.FattScalaY)),
                                                  CInt(ras.Bmp.Width * ras.FattScalaX * r.FattScreen), CInt(ras.Bmp.Height * ras.FattScalaY * r.FattScreen))
                        If Not fast OrElse zoomRas Then
                            If ras.PaletteByLayer Then
                                Dim c As Color = Colore(lay.Colore)
                                ' This is the identity matrix plus a last row of the layer
                                ' colour's R, G and B fractions, which GDI+ adds to every pixel.
                                ' With a red layer, black pixels turn red and the red channel
                                ' saturates.
                                ia.SetColorMatrix(New ColorMatrix(New Single()() {New Single() {1, 0, 0, 0, 0}, New Single() {0, 1, 0, 0, 0}, New Single() {0, 0, 1, 0, 0},
                                                                                  New Single() {0, 0, 0, 1, 0}, New Single() {c.R / 255.0F, c.G / 255.0F, c.B / 255.0F, 0, 1}}))
                                g.DrawImage(ras.Bmp, dest, 0, 0, ras.Bmp.Width, ras.Bmp.Height, GraphicsUnit.Pixel, ia)
                            Else
                                g.DrawImage(ras.Bmp, dest, 0, 0, ras.Bmp.Width, ras.Bmp.Height, GraphicsUnit.Pixel)
                            End If
                        Else
                            ' In fast mode without zoomRas only the outline is drawn.
                            g.DrawRectangle(pn, dest)
                        End If
                        If bordo Then g.DrawRectangle(pn, dest)
                    Catch ex As OutOfMemoryException
                        MessageBox.Show(AppShared.MsgLoader.GetMsg(489), AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Try
                Next
            End Using
        End Sub

        ''' <summary>Loaded DEMs on visible layers: their area tinted with brush, and the mesh unless fast.</summary>
        Public Shared Sub DisegnaDEM(ByVal g As ExtendedGraphics, ByVal brush As SolidBrush, ByVal fast As Boolean)
            Dim doc As CubeDocument = Documento()
            Dim dems As CubeDEMs = doc.GetDEMs()
            Dim r = R2S
            ' DEMs are indexed from 0, unlike the 1-based entity and contour lists.
            For i As Integer = 0 To dems.GetCount() - 1
                Dim d As CubeDEM = dems.DEMByIndex(i)
                If Not d.Caricato OrElse Not doc.GetLayers().IsLayerVisible(d.Layer) Then Continue For
                ' y1 is the screen y of the bottom edge and y0 of the top edge, so y1 - y0 is the
                ' positive height.
                Dim x0 As Single = r.RealToScreenX(d.Origine.x), y1 As Single = r.RealToScreenY(d.Origine.y)
                Dim x1 As Single = r.RealToScreenX(d.Origine.x + d.NColonne * d.magliaX), y0 As Single = r.RealToScreenY(d.Origine.y + d.NRighe * d.magliaY)
                ' brush supplies only the colour: the fill uses it at alpha 48 and the outline at
                ' full opacity.
                Using b As New SolidBrush(Color.FromArgb(48, brush.Color)), p As New Pen(brush.Color)
                    g.FillRectangle(b, x0, y0, x1 - x0, y1 - y0)
                    g.DrawRectangle(p, x0, y0, x1 - x0, y1 - y0)
                    ' The mesh is drawn only when each cell is at least 4 pixels in both
                    ' directions. For example, magliaX 1 at FattScreen 3 gives 3 pixels, so no
                    ' mesh is drawn.
                    If Not fast AndAlso d.magliaX * r.FattScreen >= 4 AndAlso d.magliaY * r.FattScreen >= 4 Then
                        For c As Integer = 1 To d.NColonne - 1
                            Dim x As Single = r.RealToScreenX(d.Origine.x + c * d.magliaX)
                            g.DrawLine(p, x, y0, x, y1)
                        Next
                        For rr As Integer = 1 To d.NRighe - 1
                            Dim y As Single = r.RealToScreenY(d.Origine.y + rr * d.magliaY)
                            g.DrawLine(p, x0, y, x1, y)
                        Next
                    End If
                End Using
            Next
        End Sub

        ''' <summary>Loaded point clouds on visible layers, as the outline of their extent.</summary>
        Public Shared Sub DisegnaPointClouds(ByVal g As ExtendedGraphics, ByVal brush As SolidBrush, ByVal fast As Boolean)
            Dim doc As CubeDocument = Documento()
            Dim clouds As CubePointClouds = doc.GetPointClouds()
            Dim r = R2S
            Using p As New Pen(brush.Color) With {.DashStyle = DashStyle.Dot}
                For i As Integer = 0 To clouds.GetCount() - 1
                    Dim c = clouds.PointCloudByIndex_Base0(i)
                    Dim lim As coRect3d
                    ' Clouds that are not loaded, lie on hidden layers, or report no limits are
                    ' skipped.
                    If Not c.Caricata OrElse Not doc.GetLayers().IsLayerVisible(c.Layer) OrElse Not c.Get3DLimits(lim) Then Continue For
                    ' The top-left corner is (min.x, max.y), because screen y grows downward.
                    Dim x0 As Single = r.RealToScreenX(lim.min.x), y0 As Single = r.RealToScreenY(lim.max.y)
                    g.DrawRectangle(p, x0, y0, r.RealToScreenX(lim.max.x) - x0, r.RealToScreenY(lim.min.y) - y0)
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Builds the reference grid (var_global.Parametratura, ParamMin/Max, ParamPasso, ParamDmCroce, ParamLayer) as drawing
        ''' entities in blocks of four, each block's first entity named "parametratura" so that rito.CancellaParametratura
        ''' removes NumeroElementiParametratura (4) entities from it: a node is its cross and its two coordinates (empty
        ''' texts where the mode writes none; written only with ParamScriveSuParametri), the frame is its four sides.
        ''' Modes (as DisParametratura documents them): 1 every node labelled, 2 labels on the border only, 3 crosses and
        ''' labels on the border only, 4 as 3 with the frame, 5 as 2 with the frame. Then redraws.
        ''' </summary>
        Public Shared Sub DisegnaParametratura_1()
            ' An empty or inverted extent, or a step of zero or below, creates nothing and skips
            ' the redraw.
            If var_global.ParamMinX >= var_global.ParamMaxX OrElse var_global.ParamMinY >= var_global.ParamMaxY OrElse
               var_global.ParamPassoX <= 0 OrElse var_global.ParamPassoY <= 0 Then Return
            Dim ents As CubeEntDisPianta = Documento().GetEntDisPianta()
            Dim modo As Integer = var_global.Parametratura
            Dim mezza As Double = var_global.ParamDmCroce / 2
            Dim nel As Integer = 0
            ' Every entity is a two-vertex entity on ParamLayer with colour -1.
            Dim nuova = Function(tipo As EntityTypeEnum) As Disegno
                            Dim e As Disegno = ents.AddNewEntityOfType_AutoUID(tipo)
                            e.SetVertexCount(2, False)
                            e.Layer = var_global.ParamLayer : e.Colore = -1
                            ' The marker lands on entities 0, 4, 8 and so on. It stays on each
                            ' block's first entity only because every node and the frame each add
                            ' exactly four entities; any other count would shift it.
                            If nel Mod 4 = 0 Then e.StriNomi = "parametratura"
                            nel += 1
                            Return e
                        End Function
            Dim linea = Sub(x1 As Double, y1 As Double, x2 As Double, y2 As Double)
                            Dim e As Disegno = nuova(EntityTypeEnum.LINE)
                            e.SetVertexX(1, x1) : e.SetVertexY(1, y1) : e.SetVertexZ(1, 0)
                            e.SetVertexX(2, x2) : e.SetVertexY(2, y2) : e.SetVertexZ(2, 0)
                        End Sub
            Dim testo = Sub(x As Double, y As Double, s As String, ang As Double)
                            Dim e As Disegno = nuova(EntityTypeEnum.TEXT)
                            e.SetVertexX(1, x) : e.SetVertexY(1, y) : e.SetVertexZ(1, 0)
                            ' Vertex 2 holds the height (ParamDmFont / 1000) and the angle, the
                            ' layout DisegnaTesto reads for texts that are not TextEntity.
                            e.SetVertexX(2, var_global.ParamDmFont / 1000) : e.SetVertexY(2, ang) : e.SetVertexZ(2, 0)
                            e.TipoLin = 0 : e.Spessore = 0
                            ' Texts are always the third and fourth entity of a node, so they
                            ' never get the marker, and StriNomi becomes the font name.
                            If e.StriNomi = "" Then e.StriNomi = var_global.ParamNomeFont
                            e.Stri = s
                        End Sub
            ' x0 is the first multiple of the step at or above the minimum. For example, MinX 103
            ' with step 50 gives 150.
            Dim x0 As Double = Ceiling(var_global.ParamMinX / var_global.ParamPassoX) * var_global.ParamPassoX
            Dim y0 As Double = Ceiling(var_global.ParamMinY / var_global.ParamPassoY) * var_global.ParamPassoY
            ' This is the number of steps to the last multiple at or below the maximum, with a
            ' 1e-6 tolerance against rounding. For example, MaxX 250 gives nx 2, so nodes fall at
            ' 150, 200 and 250. When no multiple fits, say with MinX 101 and MaxX 149, nx is -1
            ' and the loop adds nothing.
            Dim nx As Integer = CInt(Floor((var_global.ParamMaxX - x0) / var_global.ParamPassoX + 0.000001))
            Dim ny As Integer = CInt(Floor((var_global.ParamMaxY - y0) / var_global.ParamPassoY + 0.000001))
            Dim dec As Integer = var_global.dec_coord
            For ix As Integer = 0 To nx
                For iy As Integer = 0 To ny
                    Dim x As Double = x0 + ix * var_global.ParamPassoX, y As Double = y0 + iy * var_global.ParamPassoY
                    ' The border here is the outer row and column of nodes, not the Min/Max frame.
                    Dim bordo As Boolean = ix = 0 OrElse iy = 0 OrElse ix = nx OrElse iy = ny
                    ' Modes 3 and 4 skip interior nodes entirely, so they get no cross and no
                    ' texts.
                    If (modo = 3 OrElse modo = 4) AndAlso Not bordo Then Continue For
                    Dim scrive As Boolean = var_global.ParamScriveSuParametri AndAlso (modo = 1 OrElse bordo)
                    linea(x - mezza, y, x + mezza, y)
                    linea(x, y - mezza, x, y + mezza)
                    ' Empty texts are still created so that each node adds four entities.
                    ' DisegnaTesto skips empty strings, so they draw nothing.
                    testo(x + mezza, y + mezza, If(scrive, AppSharedCS.NumFormat.MyOutFormat(y, dec, 0), ""), 0)
                    ' The X label sits at the cross's top-left corner with angle -PI/2, while the
                    ' Y label sits at the top-right corner, unrotated.
                    testo(x - mezza, y + mezza, If(scrive, AppSharedCS.NumFormat.MyOutFormat(x, dec, 0), ""), -PI / 2)
                Next
            Next
            ' The frame follows the Min/Max bounds exactly, which may lie outside the outermost
            ' nodes.
            If modo = 4 OrElse modo = 5 Then
                linea(var_global.ParamMinX, var_global.ParamMinY, var_global.ParamMaxX, var_global.ParamMinY)
                linea(var_global.ParamMaxX, var_global.ParamMinY, var_global.ParamMaxX, var_global.ParamMaxY)
                linea(var_global.ParamMaxX, var_global.ParamMaxY, var_global.ParamMinX, var_global.ParamMaxY)
                linea(var_global.ParamMinX, var_global.ParamMaxY, var_global.ParamMinX, var_global.ParamMinY)
            End If
            ' This tells rito.CancellaParametratura how many entities to remove after each marked
            ' one.
            var_global.NumeroElementiParametratura = 4
            AppReferences.RitoIntf.DoRigeneraGrafica(False)
        End Sub

#End Region

    End Class

End Namespace

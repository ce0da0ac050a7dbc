Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>
    ''' The 3D view's drawing helpers for one view state: eye origin, angles in gon, viewing distance (the perspective of
    ''' frm_CAD3D.From3Dto2DX/Y) and the screen window (FattScreen3D, FinX3D/FinY3D, MinX3D/MinY3D).
    ''' </summary>
    Public Class Graf3D

        ''' <summary>
        ''' The eye origin is subtracted by Proietta, and dpv enters the perspective. fatt is pixels
        ''' per projected unit, and minX and minY are the projected coordinates shown at the
        ''' lower-left corner.
        ''' </summary>
        Private ReadOnly ox, oy, oz, dpv, fatt, minX, minY As Double
        ''' <summary>
        ''' Sine and cosine of the horizontal angle (s1, c1) and of the vertical angle (s2, c2),
        ''' computed once in the constructor.
        ''' </summary>
        Private ReadOnly s1, s2, c1, c2 As Double
        ''' <summary>
        ''' The screen size in pixels: finY flips y, and finX places the cube.
        ''' </summary>
        Private ReadOnly finX, finY As Integer
        ''' <summary>
        ''' The twelve edges of a box whose corners 0 to 7 are numbered by bits: bit 1 takes max x,
        ''' bit 2 max y and bit 4 max z. Each pair differs in one bit; for example, {0,1} runs along
        ''' x and {0,4} along z.
        ''' </summary>
        Private Shared ReadOnly Spigoli As Integer()() = {New Integer() {0, 1}, New Integer() {2, 3}, New Integer() {4, 5}, New Integer() {6, 7},
            New Integer() {0, 2}, New Integer() {1, 3}, New Integer() {4, 6}, New Integer() {5, 7},
            New Integer() {0, 4}, New Integer() {1, 5}, New Integer() {2, 6}, New Integer() {3, 7}}

        Public Sub New(ByVal ox As Double, ByVal oy As Double, ByVal oz As Double, ByVal angOriz As Double, ByVal angVert As Double,
                       ByVal dpv As Double, ByVal fattScreen As Double, ByVal finX As Integer, ByVal finY As Integer,
                       ByVal minX As Double, ByVal minY As Double)
            Me.ox = ox : Me.oy = oy : Me.oz = oz
            Me.dpv = dpv : Me.fatt = fattScreen : Me.finX = finX : Me.finY = finY
            Me.minX = minX : Me.minY = minY
            ' Gon to radians: 100 gon is π/2, which gives a sine of 1 and a cosine of 0.
            s1 = Sin(angOriz * PI / 200) : c1 = Cos(angOriz * PI / 200)
            s2 = Sin(angVert * PI / 200) : c2 = Cos(angVert * PI / 200)
        End Sub

        ''' <summary>Screen point of a point given relative to the view origin (NaN behind the eye).</summary>
        Public Function ProiettaRel(ByVal x As Double, ByVal y As Double, ByVal z As Double) As PointF
            ' Depth along the view direction, subtracted from 2·dpv. With both angles at 0 this is
            ' 2·dpv − z: a top view with the eye 2·dpv above the origin.
            Dim den As Double = y * c1 * s2 - x * s1 * s2 - z * c2 + dpv * 2
            ' A point at or behind the eye has no image. NaN lets DisegnaSpezzata drop its
            ' segments and makes EntroLimiti refuse fills.
            If den <= 0 Then Return New PointF(Single.NaN, Single.NaN)
            ' Perspective divide. Example: with both angles at 0, dpv = 100 and the point
            ' (10,0,0), den is 200 and x2 is 5, half size at the origin's depth.
            Dim x2 As Double = dpv * (y * s1 + x * c1) / den
            Dim y2 As Double = dpv * (y * c1 * c2 - x * s1 * c2 + z * s2) / den
            ' Projected units to pixels; y is measured up from the bottom, so it is subtracted
            ' from finY to give GDI's downward y.
            Return New PointF(CSng((x2 - minX) * fatt), CSng(finY - (y2 - minY) * fatt))
        End Function

        ''' <summary>
        ''' Takes world coordinates and subtracts the eye origin before projecting.
        ''' </summary>
        Public Function Proietta(ByVal x As Double, ByVal y As Double, ByVal z As Double) As PointF
            Return ProiettaRel(x - ox, y - oy, z - oz)
        End Function

        Private Function Proietta(ByVal p As co3d) As PointF
            Return ProiettaRel(p.x - ox, p.y - oy, p.z - oz)
        End Function

        ''' <summary>
        ''' Draws world polylines. Single points become dots, and longer polylines go through
        ''' DisegnaSpezzata, so far points are clipped and points behind the eye are skipped.
        ''' </summary>
        Private Sub DisegnaPolilinee(ByVal g As ExtendedGraphics, ByVal pen As Pen, ByVal polilinee As List(Of co3d()))
            For Each pl As co3d() In polilinee
                If pl.Length = 1 Then
                    Dim p As PointF = Proietta(pl(0))
                    Using b As New SolidBrush(pen.Color)
                        ' A 3×3 pixel square centred on the point, in the pen's colour.
                        g.FillRectangle(b, p.X - 1, p.Y - 1, 3, 3)
                    End Using
                ElseIf pl.Length > 1 Then
                    DisegnaSpezzata(g, pen, pl.Select(Function(p) Proietta(p)).ToArray())
                End If
            Next
        End Sub

#Region "Scene"

        ''' <summary>Grid on the floor (z = minZ) of the scene extents, given relative to the view origin, about ten steps a side.</summary>
        Public Sub DisegnaGriglia(ByVal gMinX As Double, ByVal gMaxX As Double, ByVal gMinY As Double, ByVal gMaxY As Double,
                                  ByVal gMinZ As Double, ByVal gMaxZ As Double, ByVal g As ExtendedGraphics, ByVal passata As Integer)
            ' The larger horizontal side sets the grid step.
            Dim lato As Double = Max(gMaxX - gMinX, gMaxY - gMinY)
            If lato <= 0 Then Return
            ' The step starts as the largest power of ten not above a tenth of the side, giving 10
            ' to under 100 steps; doubling it above 20 steps leaves 10 to 50. Example: a side of
            ' 350 gives step 10 and 35 steps, then step 20 and about 18 steps.
            Dim passo As Double = 10 ^ Floor(Log10(lato / 10))
            If lato / passo > 20 Then passo *= 2
            ' Lines snap to multiples of the step in world coordinates (the origin is added back),
            ' so the grid stays put when the origin moves.
            Dim x0 As Double = Floor((gMinX + ox) / passo) * passo - ox, y0 As Double = Floor((gMinY + oy) / passo) * passo - oy
            Dim x1 As Double = Ceiling((gMaxX + ox) / passo) * passo - ox, y1 As Double = Ceiling((gMaxY + oy) / passo) * passo - oy
            ' Pass 0 draws in light gray; any other pass draws in gray.
            Using p As New Pen(If(passata = 0, Color.LightGray, Color.Gray))
                ' Half a step of slack keeps the last line despite rounding in the Double loop.
                For x As Double = x0 To x1 + passo / 2 Step passo
                    DisegnaSpezzata(g, p, {ProiettaRel(x, y0, gMinZ), ProiettaRel(x, y1, gMinZ)})
                Next
                For y As Double = y0 To y1 + passo / 2 Step passo
                    DisegnaSpezzata(g, p, {ProiettaRel(x0, y, gMinZ), ProiettaRel(x1, y, gMinZ)})
                Next
            End Using
        End Sub

        ''' <summary>Raster images on visible layers, laid on the plane z = elev (tinted by layer when PaletteByLayer).</summary>
        Public Sub DisegnaRaster3D(ByVal g As ExtendedGraphics, ByVal fast As Boolean, ByVal zoomRas As Boolean, ByVal bordo As Boolean, ByVal elev As Double)
            Dim doc As CubeDocument = Documento()
            Dim rasters As CubeEntRaster = doc.GetEntRaster()
            Using pn As New Pen(Brushes.Gray), ia As New ImageAttributes
                ' The raster list is 1-based.
                For i As Integer = 1 To rasters.GetCount()
                    Dim ras As RasterImage = rasters.EntRasterByIndex(i)
                    ' Rasters on layer 0 or below, or without a bitmap, are skipped.
                    If ras.Layer <= 0 OrElse ras.Bmp Is Nothing Then Continue For
                    Dim lay As Layer = doc.GetLayers().LayerByIndex(ras.Layer)
                    If Not lay.Visibile Then Continue For
                    ' The world size is the pixel count times the scale. Origine is the lower-left
                    ' corner, so the image's top row lies at Origine.y + h.
                    Dim w As Double = ras.Bmp.Width * ras.FattScalaX, h As Double = ras.Bmp.Height * ras.FattScalaY
                    Dim ul As PointF = Proietta(ras.Origine.x, ras.Origine.y + h, elev), ur As PointF = Proietta(ras.Origine.x + w, ras.Origine.y + h, elev)
                    Dim ll As PointF = Proietta(ras.Origine.x, ras.Origine.y, elev), lr As PointF = Proietta(ras.Origine.x + w, ras.Origine.y, elev)
                    ' The outline is closed back to ul.
                    Dim bordoPts As PointF() = {ul, ur, lr, ll, ul}
                    Dim src As New RectangleF(0, 0, ras.Bmp.Width, ras.Bmp.Height)
                    Try
                        ' The full image is drawn unless fast is set, in which case only the
                        ' outline is drawn; zoomRas forces the image even when fast is set.
                        If Not fast OrElse zoomRas Then
                            If ras.PaletteByLayer Then
                                Dim c As Color = Colore(lay.Colore)
                                ' An identity colour matrix with the layer colour as its
                                ' translation row raises each channel by the layer's component.
                                ' Example: a red layer (255,0,0) turns black pixels red and leaves
                                ' white pixels white.
                                ia.SetColorMatrix(New ColorMatrix(New Single()() {New Single() {1, 0, 0, 0, 0}, New Single() {0, 1, 0, 0, 0}, New Single() {0, 0, 1, 0, 0},
                                                                                  New Single() {0, 0, 0, 1, 0}, New Single() {c.R / 255.0F, c.G / 255.0F, c.B / 255.0F, 0, 1}}))
                                ' Only ul, ur and ll are passed, so the image fills the
                                ' parallelogram they span; lr appears only in the outline.
                                g.DrawImage(ras.Bmp, New PointF() {ul, ur, ll}, src, GraphicsUnit.Pixel, ia)
                            Else
                                g.DrawImage(ras.Bmp, New PointF() {ul, ur, ll}, src, GraphicsUnit.Pixel)
                            End If
                        Else
                            g.DrawLines(pn, bordoPts)
                        End If
                        ' With bordo set, the outline is drawn over the image as well.
                        If bordo Then g.DrawLines(pn, bordoPts)
                    Catch ex As OutOfMemoryException
                        ' A raster that GDI+ cannot draw shows a message, and the loop goes on to
                        ' the next raster.
                        MessageBox.Show(AppShared.MsgLoader.GetMsg(489), AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Try
                Next
            End Using
        End Sub

        ''' <summary>
        ''' The box with opposite corners a and b, drawn edge by edge.
        ''' </summary>
        Private Sub DisegnaScatola(ByVal g As ExtendedGraphics, ByVal p As Pen, ByVal a As co3d, ByVal b As co3d)
            Dim v(7) As PointF
            For k As Integer = 0 To 7
                ' Corner k takes b's coordinate wherever its bit is set: k = 5 (bits 1 and 4) is
                ' (b.x, a.y, b.z).
                v(k) = Proietta(If((k And 1) = 0, a.x, b.x), If((k And 2) = 0, a.y, b.y), If((k And 4) = 0, a.z, b.z))
            Next
            For Each s As Integer() In Spigoli
                ' Plain DrawLine, so there is no clipping or NaN skipping here.
                g.DrawLine(p, v(s(0)), v(s(1)))
            Next
        End Sub

        ''' <summary>Loaded point clouds on visible layers, as the box of their extent.</summary>
        Public Sub DisegnaPointClouds3D(ByVal g As ExtendedGraphics, ByVal brush As SolidBrush, ByVal fast As Boolean)
            Dim doc As CubeDocument = Documento()
            Dim clouds As CubePointClouds = doc.GetPointClouds()
            Using p As New Pen(brush.Color) With {.DashStyle = DashStyle.Dot}
                ' Point clouds use a 0-based index, unlike rasters and contours.
                For i As Integer = 0 To clouds.GetCount() - 1
                    Dim c = clouds.PointCloudByIndex_Base0(i)
                    Dim lim As coRect3d
                    ' Only loaded clouds on visible layers, and only when Get3DLimits succeeds.
                    If c.Caricata AndAlso doc.GetLayers().IsLayerVisible(c.Layer) AndAlso c.Get3DLimits(lim) Then DisegnaScatola(g, p, lim.min, lim.max)
                Next
            End Using
        End Sub

        ''' <summary>Loaded DEMs on visible layers: the box of their area between their lowest and highest height.</summary>
        Public Sub DisegnaDEM3D(ByVal r2s As CalcR2S3D, ByVal g As ExtendedGraphics, ByVal brush As SolidBrush, ByVal fast As Boolean)
            Dim doc As CubeDocument = Documento()
            Dim dems As CubeDEMs = doc.GetDEMs()
            Using p As New Pen(brush.Color)
                For i As Integer = 0 To dems.GetCount() - 1
                    Dim d As CubeDEM = dems.DEMByIndex(i)
                    If Not d.Caricato OrElse Not doc.GetLayers().IsLayerVisible(d.Layer) Then Continue For
                    ' The box spans NColonne·magliaX by NRighe·magliaY from Origine, between
                    ' quotaMIN and quotaMAX.
                    DisegnaScatola(g, p, Punto(d.Origine.x, d.Origine.y, d.quotaMIN),
                                   Punto(d.Origine.x + d.NColonne * d.magliaX, d.Origine.y + d.NRighe * d.magliaY, d.quotaMAX))
                Next
            End Using
        End Sub

        ''' <summary>Terrain maps (filled polygons in their colour) that reach the scene extents, given relative to the view origin.</summary>
        Public Sub DisegnaMappaDTM(ByVal gMinX As Double, ByVal gMaxX As Double, ByVal gMinY As Double, ByVal gMaxY As Double, ByVal brush As SolidBrush, ByVal g As ExtendedGraphics)
            Dim mappe As CubeMappeTerreno = Documento().GetMappeTerreno()
            For i As Integer = 0 To mappe.GetCount() - 1
                Dim m As CubeMappaTerreno = mappe.MappaByIndex(i)
                ' Fewer than 3 vertices cannot form an area.
                If m.NumV < 3 Then Continue For
                Dim pts(m.NumV - 1) As PointF
                Dim dentro As Boolean = False
                For v As Integer = 0 To m.NumV - 1
                    Dim c As co3d = m.Vertex(v)
                    pts(v) = Proietta(c)
                    ' gMin and gMax are relative to the eye origin, hence the subtraction; one
                    ' vertex inside the extents is enough to draw the whole map.
                    If c.x - ox >= gMinX AndAlso c.x - ox <= gMaxX AndAlso c.y - oy >= gMinY AndAlso c.y - oy <= gMaxY Then dentro = True
                Next
                If Not dentro Then Continue For
                ' The caller's brush is recoloured for each map and keeps the last map's colour
                ' afterwards.
                brush.Color = m.Colore
                ' The map is filled only when every projected vertex is in range, because fills
                ' are not clipped.
                If EntroLimiti(pts) Then g.FillPolygon(brush, pts)
            Next
        End Sub

        ''' <summary>Contours on visible layers: sides in their ColTl styles on their layer's colour, selected ones filled and outlined with penSel.</summary>
        Public Sub DisegnaContorni(ByVal g As ExtendedGraphics, ByVal brushEtic As Brush, ByVal brushSel As Brush, ByVal pen As Pen, ByVal penSel As Pen)
            Dim doc As CubeDocument = Documento()
            Dim cs As CubeContorni = doc.GetContorni()
            ' The contour list and each contour's vertex list are 1-based.
            For i As Integer = 1 To cs.GetCount()
                Dim c As Contorno = cs.ContornoByIndex(i)
                If c.IsDeleted OrElse c.NumV < 2 OrElse Not doc.GetLayers().IsLayerVisible(c.layer) Then Continue For
                Dim pts(c.NumV - 1) As PointF
                For v As Integer = 1 To c.NumV
                    pts(v - 1) = Proietta(c.vertex(v))
                Next
                ' The fill goes first so that the sides and the selection outline are drawn over
                ' it.
                If c.sel AndAlso EntroLimiti(pts) Then g.FillPolygon(brushSel, pts)
                ' Sides take the layer colour at the caller's pen width.
                Using p As New Pen(Colore(doc.GetLayers().LayerByIndex(c.layer).Colore), pen.Width)
                    DisegnaContorno(g, c, p, pts)
                End Using
                ' A selected contour also gets penSel along its whole outline, on top of the
                ' sides.
                If c.sel Then DisegnaSpezzata(g, penSel, pts)
                If Not String.IsNullOrEmpty(c.Nome) Then
                    Using f As New Font("Arial", 8)
                        ' The name is placed at the mean of the projected vertices.
                        g.DrawString(c.Nome, f, brushEtic, pts.Average(Function(p) p.X), pts.Average(Function(p) p.Y))
                    End Using
                End If
            Next
        End Sub

        Private Sub DisegnaContorno(ByVal g As ExtendedGraphics, ByVal c As Contorno, ByVal pen As Pen, ByVal pts As PointF())
            ' A copy of the pen is used because StileLatoContorno changes its colour and dash
            ' pattern side by side, and the caller's pen must stay as it was.
            Using p As New Pen(pen.Color, pen.Width)
                For v As Integer = 1 To c.NumV - 1
                    ' Side v joins vertex v to vertex v+1 and takes style ColTl(v). Style 0 (base
                    ' colour, solid) is used when ColTl is Nothing or too short. The last vertex
                    ' is not joined back to the first.
                    StileLatoContorno(p, If(c.ColTl Is Nothing OrElse v > c.ColTl.GetUpperBound(0), 0, c.ColTl(v)), pen.Color)
                    DisegnaSpezzata(g, p, {pts(v - 1), pts(v)})
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Redraws one contour, by 1-based index, in its layer colour at width 1. Unlike
        ''' DisegnaContorni, it does not check layer visibility and draws no fill, name or selection
        ''' outline.
        ''' </summary>
        Public Sub UpgradeBufferContorno3D(ByVal g As ExtendedGraphics, ByVal i As Integer)
            Dim doc As CubeDocument = Documento()
            Dim c As Contorno = doc.GetContorni().ContornoByIndex(i)
            If c.IsDeleted OrElse c.NumV < 2 Then Return
            Dim pts(c.NumV - 1) As PointF
            For v As Integer = 1 To c.NumV
                pts(v - 1) = Proietta(c.vertex(v))
            Next
            Using pen As New Pen(Colore(doc.GetLayers().LayerByIndex(c.layer).Colore))
                DisegnaContorno(g, c, pen, pts)
            End Using
        End Sub

        ''' <summary>Direction of a world axis on screen, orthographic, y down.</summary>
        Private Function Direzione(ByVal x As Double, ByVal y As Double, ByVal z As Double) As PointF
            ' The same terms as ProiettaRel's numerators without the perspective divide, with y
            ' negated for the screen. Example: with both angles at 0, X maps to (1,0), Y to (0,−1)
            ' (up), and Z to (0,0).
            Return New PointF(CSng(y * s1 + x * c1), CSng(-(y * c1 * c2 - x * s1 * c2 + z * s2)))
        End Function

        ''' <summary>The X (red), Y (green) and Z (blue) axes in the lower-left corner.</summary>
        Public Sub DisegnaIconaAssi3D(ByVal g As ExtendedGraphics)
            ' The icon's origin is 40 px from the left and bottom edges; each axis is 30 px long.
            Dim o As New PointF(40, finY - 40)
            Using f As New Font("Arial", 8)
                For Each a In {Tuple.Create(Direzione(1, 0, 0), Color.Red, "X"), Tuple.Create(Direzione(0, 1, 0), Color.Green, "Y"), Tuple.Create(Direzione(0, 0, 1), Color.Blue, "Z")}
                    Dim fine As New PointF(o.X + a.Item1.X * 30, o.Y + a.Item1.Y * 30)
                    Using p As New Pen(a.Item2, 2), b As New SolidBrush(a.Item2)
                        g.DrawLine(p, o, fine)
                        g.DrawString(a.Item3, f, b, fine.X, fine.Y)
                    End Using
                Next
            End Using
        End Sub

        ''' <summary>The orientation cube in the top-right corner (the orbit handle): top face filled, north edge marked.</summary>
        Public Sub DisegnaCubo3D(ByVal g As ExtendedGraphics)
            Dim c As New PointF(finX - 50, 50)
            Dim v(7) As PointF
            For k As Integer = 0 To 7
                ' Unit-cube corners are numbered as in Spigoli, then scaled to 18 px around a
                ' centre 50 px in from the top-right corner.
                Dim d As PointF = Direzione(If((k And 1) = 0, -1, 1), If((k And 2) = 0, -1, 1), If((k And 4) = 0, -1, 1))
                v(k) = New PointF(c.X + d.X * 18, c.Y + d.Y * 18)
            Next
            Using b As New SolidBrush(Color.FromArgb(96, Color.SteelBlue)), p As New Pen(Color.SteelBlue)
                ' The top face is formed by the corners with bit 4 set (z = +1), taken around the
                ' face in the order 4, 5, 7, 6.
                g.FillPolygon(b, {v(4), v(5), v(7), v(6)})
                For Each s As Integer() In Spigoli
                    g.DrawLine(p, v(s(0)), v(s(1)))
                Next
                Using f As New Font("Arial", 7)
                    ' Corners 6 and 7 have y = +1 and z = +1, so "N" marks the top edge on the +Y
                    ' side.
                    g.DrawString("N", f, Brushes.Red, (v(6).X + v(7).X) / 2, (v(6).Y + v(7).Y) / 2)
                End Using
            End Using
        End Sub

#End Region

#Region "Survey points"

        ''' <summary>
        ''' Draws the symbol of point i at (x,y,z), which may differ from the point's own position.
        ''' </summary>
        Public Sub DisegnaSimboloPuntoTopo3D(ByVal i As Integer, ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal pen As Pen, ByVal g As ExtendedGraphics)
            Dim pt As CubePuntoTopo = Documento().GetPuntiTopo().PointByIndex(i)
            DisegnaPolilinee(g, pen, TrattiSimbolo(pt, x, y, z))
        End Sub

        Public Sub UpgradeBufferPuntoTopo3D(ByVal g As ExtendedGraphics, ByVal i As Integer, ByVal backColor As Color, ByVal dimEtic As Short, ByVal modoRil As Boolean)
            Dim doc As CubeDocument = Documento()
            Dim pt As CubePuntoTopo = doc.GetPuntiTopo().PointByIndex(i)
            ' Deleted points and points on hidden layers draw nothing.
            If pt.IsDeleted() OrElse Not doc.GetLayers().IsLayerVisible(pt.Layer) Then Return
            Dim lay As Layer = doc.GetLayers().LayerByIndex(pt.Layer)
            ' A colour of −1 means the layer's colour, for the symbol and the text separately. The
            ' font size is at least 6.
            Using pen As New Pen(Colore(If(pt.ColoreSimb = -1, lay.Colore, pt.ColoreSimb))),
                  brush As New SolidBrush(Colore(If(pt.ColoreTxt = -1, lay.Colore, pt.ColoreTxt))),
                  f As New Font("Arial", Max(CSng(dimEtic), 6.0F))
                ' SimbOFF and NomiOFF on the layer hide symbols and labels independently.
                If Not lay.SimbOFF Then DisegnaPolilinee(g, pen, TrattiSimbolo(pt, pt.Pos.x, pt.Pos.y, pt.Pos.z))
                If Not lay.NomiOFF Then
                    Dim p As PointF = Proietta(pt.Pos)
                    Dim testo As String = TestoEtichetta(pt, lay.Nome)
                    ' In modoRil the label is black in a white, black-framed box; otherwise it
                    ' uses the text brush alone. Either way it starts 3 px to the right of and
                    ' below the projected point.
                    If modoRil Then
                        Dim d As SizeF = g.MeasureString(testo, f)
                        g.FillRectangle(Brushes.White, p.X + 3, p.Y + 3, d.Width, d.Height)
                        g.DrawRectangle(Pens.Black, p.X + 3, p.Y + 3, d.Width, d.Height)
                        g.DrawString(testo, f, Brushes.Black, p.X + 3, p.Y + 3)
                    Else
                        g.DrawString(testo, f, brush, p.X + 3, p.Y + 3)
                    End If
                End If
            End Using
        End Sub

        Public Sub DisegnoDinamicoPuntoTopo3D(ByVal i As Integer, ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal g As ExtendedGraphics, ByVal soloEtichetta As Boolean)
            Dim pt As CubePuntoTopo = Documento().GetPuntiTopo().PointByIndex(i)
            Using pen As Pen = PennaDinamica()
                ' A dashed gray line runs from the point's position to the candidate position
                ' (x,y,z).
                g.DrawLine(pen, Proietta(pt.Pos), Proietta(x, y, z))
                ' With soloEtichetta, only the name is shown at the candidate position, instead of
                ' the symbol.
                If soloEtichetta Then
                    Using f As New Font("Arial", 8)
                        Dim p As PointF = Proietta(x, y, z)
                        g.DrawString(pt.Nome, f, Brushes.Gray, p.X, p.Y)
                    End Using
                Else
                    DisegnaPolilinee(g, pen, TrattiSimbolo(pt, x, y, z))
                End If
            End Using
        End Sub

        Public Sub CercaPuntiNotevoliPuntiTopo(ByVal i As Integer, ByRef x As Double, ByRef y As Double, ByRef z As Double,
                                               ByRef tipoGrips As Short, ByVal mx As Single, ByVal my As Single, ByVal modoRil As Boolean)
            ' Reset so that a miss reports 0; x, y and z are written only on a hit.
            tipoGrips = 0
            For Each gr As GripEnt In GrafPianta.GripsPuntoTopo(Documento().GetPuntiTopo().PointByIndex(i))
                ' The first grip within reach wins and hands back its P1 as the point.
                If Vicino(Proietta(gr.Pos), mx, my) Then
                    tipoGrips = gr.Tipo
                    x = gr.P1.x : y = gr.P1.y : z = gr.P1.z
                    Return
                End If
            Next
        End Sub

        Public Sub EvidenziaPuntiNotevoliTopo3D(ByVal i As Integer, ByVal mx As Single, ByVal my As Single, ByVal g As ExtendedGraphics)
            For Each gr As GripEnt In GrafPianta.GripsPuntoTopo(Documento().GetPuntiTopo().PointByIndex(i))
                Dim p As PointF = Proietta(gr.Pos)
                If Vicino(p, mx, my) Then
                    ' Only the first grip hit is marked, in red.
                    DisegnaGrip(g, p, Brushes.Red)
                    Exit For
                End If
            Next
        End Sub

#End Region

#Region "Entities and grips"

        Public Sub PuntiNotevoliEnt3D(ByVal i As Integer, ByVal g As ExtendedGraphics)
            Using b As New SolidBrush(Color.FromArgb(255, 0, 0, 128))
                ' ctrl changes only grip codes, not positions, so False is enough for drawing.
                For Each gr As GripEnt In Grips(Documento().GetEntDisPianta().EntDisPiantaByIndex(i), False)
                    DisegnaGrip(g, Proietta(gr.Pos), b)
                Next
            End Using
        End Sub

        Public Sub EvidenziaPuntoNotevoliEnt(ByVal i As Integer, ByVal mx As Single, ByVal my As Single, ByVal g As ExtendedGraphics)
            For Each gr As GripEnt In Grips(Documento().GetEntDisPianta().EntDisPiantaByIndex(i), False)
                Dim p As PointF = Proietta(gr.Pos)
                If Vicino(p, mx, my) Then
                    DisegnaGrip(g, p, Brushes.Red)
                    Exit For
                End If
            Next
        End Sub

        Public Sub CercaPuntiNotevoliEnt(ByVal i As Integer, ByRef subI As Integer, ByRef tipoGrips As Short,
                                         ByRef p1x As Double, ByRef p1y As Double, ByRef p1z As Double,
                                         ByRef p2x As Double, ByRef p2y As Double, ByRef p2z As Double,
                                         ByVal mx As Single, ByVal my As Single, ByVal ctrl As Boolean)
            ' A tipoGrips of 0 means no grip was hit; the ByRef points are written only on a hit.
            tipoGrips = 0
            For Each gr As GripEnt In Grips(Documento().GetEntDisPianta().EntDisPiantaByIndex(i), ctrl)
                If Vicino(Proietta(gr.Pos), mx, my) Then
                    tipoGrips = gr.Tipo
                    ' subI is written only for per-vertex grips, so for other grips the caller's
                    ' value remains.
                    If gr.SubI > 0 Then subI = gr.SubI
                    p1x = gr.P1.x : p1y = gr.P1.y : p1z = gr.P1.z
                    ' P2 is zero except for arc end grips.
                    p2x = gr.P2.x : p2y = gr.P2.y : p2z = gr.P2.z
                    Return
                End If
            Next
        End Sub

        Public Sub UpgradeBuffer3D(ByVal ED As Disegno, ByVal g As ExtendedGraphics, ByVal backColor As Color, ByVal spessori As Boolean, ByVal triFill As Boolean)
            ' Nothing, or a type code of 0 or below, draws nothing.
            If ED Is Nothing OrElse ED.Tipo <= 0 Then Return
            ' The pen from PennaEnt and the brush in its colour are both disposed when the block
            ' ends.
            Using pen As Pen = GrafPianta.PennaEnt(ED, spessori), brush As New SolidBrush(pen.Color)
                Dim pl As List(Of co3d()) = Polilinee(ED)
                Select Case ED.Tipo
                    Case EntityTypeEnum.Campitura, EntityTypeEnum.FACCE3D
                        ' The shape needs more than two points.
                        If pl.Count > 0 AndAlso pl(0).Length > 2 Then
                            Dim pts As PointF() = pl(0).Select(Function(p) Proietta(p)).ToArray()
                            ' Hatches are always filled and faces only with triFill, and each is
                            ' filled only when fully in range. The outline is drawn in every case.
                            If (ED.Tipo = EntityTypeEnum.Campitura OrElse triFill) AndAlso EntroLimiti(pts) Then g.FillPolygon(brush, pts)
                            DisegnaSpezzata(g, pen, pts)
                        End If
                    Case EntityTypeEnum.Testo
                        Dim p As PointF = Proietta(ED.VertexCoords(1))
                        ' The font height is the stored text height times CharFact times fatt,
                        ' without the perspective divide, and at least 1. An empty StriNomi falls
                        ' back to Arial.
                        Using f As New Font(CStr(If(String.IsNullOrEmpty(ED.StriNomi), "Arial", ED.StriNomi)), Max(CSng(ED.VertexCoords(2).x * var_global.CharFact * fatt), 1.0F))
                            ' The projected insertion point becomes the top-left corner of the
                            ' text.
                            g.DrawString(ED.Stri, f, brush, p.X, p.Y)
                        End Using
                    Case Else
                        DisegnaPolilinee(g, pen, pl)
                End Select
            End Using
        End Sub

#End Region

#Region "Previews"

        ''' <summary>
        ''' A new pen on each call; callers dispose it.
        ''' </summary>
        Private Shared Function PennaDinamica() As Pen
            Return New Pen(Color.Gray) With {.DashStyle = DashStyle.Dash}
        End Function

        Private Sub DisegnaSelezioneTrasformata(ByVal g As ExtendedGraphics, ByVal trasf As Func(Of co3d, co3d))
            Dim ents As CubeEntDisPianta = Documento().GetEntDisPianta()
            Using pen As Pen = PennaDinamica()
                For i As Integer = 1 To ents.GetCount()
                    Dim ent As Disegno = ents.EntDisPiantaByIndex(i)
                    ' Only selected entities with a type code above 0 are drawn.
                    If Not ent.Sel OrElse ent.Tipo <= 0 Then Continue For
                    ' The transform builds new arrays; the entities themselves are not changed.
                    DisegnaPolilinee(g, pen, Polilinee(ent).Select(Function(pl) pl.Select(trasf).ToArray()).ToList())
                Next
            End Using
        End Sub

        Public Sub DisegnoDinamicoSpostaCAD3D(ByVal g As ExtendedGraphics, ByVal px As Double, ByVal py As Double, ByVal pz As Double,
                                              ByVal p1x As Double, ByVal p1y As Double, ByVal p1z As Double)
            ' A translation by P − P1. Example: with P1 at (0,0,0) and P at (5,2,0), every vertex
            ' shifts by (5,2,0).
            DisegnaSelezioneTrasformata(g, Function(p) Punto(p.x + px - p1x, p.y + py - p1y, p.z + pz - p1z))
        End Sub

        Public Sub DisegnoDinamicoSpecchioCAD3D(ByVal g As ExtendedGraphics, ByVal px As Double, ByVal py As Double, ByVal pz As Double,
                                                ByVal p1x As Double, ByVal p1y As Double, ByVal p1z As Double)
            ' Coincident points give no mirror line, so nothing is drawn.
            If ThpCAD.PuntiCoincidenti(px, py, p1x, p1y) Then Return
            Dim f As New ThpCAD
            DisegnaSelezioneTrasformata(g, Function(p)
                                               Dim mx, my As Double
                                               ' Mirrors each point in plan across the line through
                                               ' P1 and P; the height is kept.
                                               f.Simmetrico(p1x, p1y, px, py, p.x, p.y, mx, my)
                                               Return Punto(mx, my, p.z)
                                           End Function)
        End Sub

        Public Sub DisegnoDinamicoRuotaCAD3D(ByVal g As ExtendedGraphics, ByVal px As Double, ByVal py As Double, ByVal pz As Double,
                                             ByVal p1x As Double, ByVal p1y As Double, ByVal p1z As Double,
                                             ByVal p2x As Double, ByVal p2y As Double, ByVal p2z As Double, ByVal offset As Single)
            Dim azM, azR As Double
            ' azM is the azimuth of P as seen from P1.
            ThpCAD.Azimut(px - p1x, py - p1y, azM)
            ' azR is the azimuth of P2 as seen from P1; it stays at 0 when P2 coincides with P1.
            If p2x <> p1x OrElse p2y <> p1y Then ThpCAD.Azimut(p2x - p1x, p2y - p1y, azR)
            ' Each point turns about P1 by azM − azR + offset, through GrafPianta.RuotaOrario.
            DisegnaSelezioneTrasformata(g, Function(p) GrafPianta.RuotaOrario(p, p1x, p1y, azM - azR + offset))
        End Sub

        ''' <summary>Circle preview: mode 0 centre P1 through P, 1 diameter P1-P, 2 through P1, P2 and P.</summary>
        Public Sub DisegnaCerchio3D(ByVal g As ExtendedGraphics, ByVal px As Double, ByVal py As Double, ByVal pz As Double,
                                    ByVal p1x As Double, ByVal p1y As Double, ByVal p1z As Double,
                                    ByVal p2x As Double, ByVal p2y As Double, ByVal p2z As Double, ByVal modo As Short)
            Dim cx, cy, r As Double
            Select Case modo
                Case 0
                    ' Example: P1 at (0,0) and P at (3,4) give a radius of 5.
                    cx = p1x : cy = p1y : r = Sqrt((px - p1x) ^ 2 + (py - p1y) ^ 2)
                Case 1
                    ' The same points give centre (1.5,2) and radius 2.5.
                    cx = (px + p1x) / 2 : cy = (py + p1y) / 2 : r = Sqrt((px - p1x) ^ 2 + (py - p1y) ^ 2) / 2
                Case Else
                    ' When CerchioPer3Pti returns False, nothing is drawn.
                    If Not New ThpCAD().CerchioPer3Pti(p1x, p1y, p2x, p2y, px, py, cx, cy, r) Then Return
            End Select
            ' The circle is drawn at P1's height.
            DisegnaArcoMondo(g, Punto(cx, cy, p1z), r, 0, 2 * PI)
        End Sub

        ''' <summary>
        ''' Arc preview on the circle through P1, P2 and P, clockwise as arcs are stored: mode 0 from P1 to P (the three-point
        ''' arc of Cmd_arc3p), else from P1 to P2 on the side of P.
        ''' </summary>
        Public Sub DisegnaArco3D(ByVal g As ExtendedGraphics, ByVal px As Double, ByVal py As Double, ByVal pz As Double,
                                 ByVal p1x As Double, ByVal p1y As Double, ByVal p1z As Double,
                                 ByVal p2x As Double, ByVal p2y As Double, ByVal p2z As Double, ByVal modo As Short)
            Dim cx, cy, r As Double
            If Not New ThpCAD().CerchioPer3Pti(p1x, p1y, p2x, p2y, px, py, cx, cy, r) Then Return
            ' −Atan2 turns a point into the angle PuntoArco uses, so PuntoArco(c, r,
            ' dirOrario(x,y)) lies on the ray towards (x,y).
            Dim dirOrario = Function(x As Double, y As Double) -Atan2(y - cy, x - cx)
            ' Wraps an angle into [0, 2π): −π/2 becomes 3π/2.
            Dim giro = Function(a As Double) a - 2 * PI * Floor(a / (2 * PI))
            Dim aIni As Double = dirOrario(p1x, p1y)
            Dim sweep As Double
            ' Example for mode 0, with the centre at the origin: P1 at (1,0) gives a start of 0,
            ' and P at (0,−1) gives π/2, so the arc sweeps π/2 and ends at P.
            If modo = 0 Then
                sweep = giro(dirOrario(px, py) - aIni)
            Else
                sweep = giro(dirOrario(p2x, p2y) - aIni)
                ' When P lies beyond P2 in the sweep direction, the other arc is drawn. P1 at 0,
                ' P2 at π/2 and P at π give a start of π/2 and a sweep of 3π/2, which passes P and
                ' ends at P1.
                If giro(dirOrario(px, py) - aIni) > sweep Then
                    aIni = dirOrario(p2x, p2y)
                    sweep = 2 * PI - sweep
                End If
            End If
            DisegnaArcoMondo(g, Punto(cx, cy, p1z), r, aIni, sweep)
        End Sub

        Private Sub DisegnaArcoMondo(ByVal g As ExtendedGraphics, ByVal c As co3d, ByVal r As Double, ByVal a0 As Double, ByVal sweep As Double)
            ' A radius of zero or below draws nothing.
            If r <= 0 Then Return
            ' PassiCerchio + 1 points, as in Polilinee.
            Dim p(PassiCerchio) As co3d
            For i As Integer = 0 To PassiCerchio
                p(i) = PuntoArco(c, r, a0 + sweep * i / PassiCerchio)
            Next
            Using pen As Pen = PennaDinamica()
                DisegnaPolilinee(g, pen, New List(Of co3d()) From {p})
            End Using
        End Sub

#End Region

    End Class

End Namespace

' Draws gray preview ("ghost") graphics for the 2D CAD form while the mouse moves after a first
' click. Each routine shifts stored geometry by the offset from P1Click to the mouse and paints it
' on the supplied ExtendedGraphics, only reading the document data. DisegnoDinamicoSingolaEnt
' draws one drawing entity according to its type. DisegnoDinamicoOffSetToponimi walks the selected
' survey points on visible layers and passes each one to DisegnoDinamicoPuntoTopo, which paints
' the point's symbol and/or its multi-line label. FinestraDiZoom copies a square around the cursor
' from the off-screen buffer into the zoom window, and R2S2D scales every position, radius and
' text height to pixels through FattScreen.
Imports CubeOffice.CmdExternalData
Imports CubeOffice.LayerExternData
Imports CubeOfficeAppCore.var_global
Imports CubeDoc.Types
Imports CubeOfficeAppCore
Imports CubeDoc
Imports stdole
Imports AppShared
Imports AppSharedCS


Partial Public Class frm_CAD2D
    Inherits System.Windows.Forms.Form

#Region " Variabili"

#End Region

#Region " Comandi CAD 2D"

    ''' <summary>
    ''' Paints EntCAD shifted by the vector from P1Click to the mouse, with the geometry chosen by
    ''' EntityType. Vertex data is 1-based, and slot 0 holds per-entity parameters such as spline
    ''' tension, text height or label offset. Types not listed here draw nothing.
    ''' </summary>
    Private Sub DisegnoDinamicoSingolaEnt(ByVal EntCAD As CubeDoc.Types.Disegno,
                                          ByVal gr As ExtendedGraphics,
                                          ByVal mouseX As Double,
                                          ByVal mouseY As Double)
        Dim pen As New Pen(Brushes.Gray)
        pen.DashStyle = Drawing2D.DashStyle.Solid
        pen.Width = 1
        Dim i As Integer
        Dim dX As Double
        Dim dY As Double
        Dim pts() As Point
        Dim Azimuth As Double
        Dim font As Font
        ' Semi-transparent gray (alpha 125 of 255) used for hatch fills and text, so the preview
        ' shows as a ghost over the buffer.
        Dim Brush As New SolidBrush(System.Drawing.Color.FromArgb(125, 96, 96, 96))
        Dim NewWidth As Single
        ' Drag offset in real units, added to every vertex before RealToScreenX/Y: a vertex at
        ' (10,5) with the mouse 3 right of and 2 above P1Click previews at (13,7).
        dX = mouseX - P1Click.x
        dY = mouseY - P1Click.y
        Select Case EntCAD.EntityType
            Case EntityTypeEnum.LINE
                gr.DrawLine(pen, R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y + dY), R2S2D.RealToScreenX(EntCAD.VertexCoords(2).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(2).y + dY))
            Case EntityTypeEnum.CIRCLE
                ' Vertex 1 is the centre and vertex 2.x the radius. DrawEllipse needs the top-left
                ' of the bounding square, so x is centre minus radius and y is centre plus radius,
                ' because real y grows upward here. Centre (10,10) with radius 2 gives the real
                ' corner (8,12) and a box 4·FattScreen pixels wide.
                gr.DrawEllipse(pen, R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x + dX - EntCAD.VertexCoords(2).x), R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y + dY + EntCAD.VertexCoords(2).x), EntCAD.VertexCoords(2).x * 2 * R2S2D.FattScreen, EntCAD.VertexCoords(2).x * 2 * R2S2D.FattScreen)
            Case EntityTypeEnum.ARC
                ' Uses the same bounding square as the circle; vertex 2.y and 2.z are the start
                ' and sweep angles in radians, converted to the degrees DrawArc takes.
                gr.DrawArc(pen, R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x + dX - EntCAD.VertexCoords(2).x), R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y + dY + EntCAD.VertexCoords(2).x), EntCAD.VertexCoords(2).x * 2 * R2S2D.FattScreen, EntCAD.VertexCoords(2).x * 2 * R2S2D.FattScreen, CSng(EntCAD.VertexCoords(2).y * 180 / Math.PI), CSng(EntCAD.VertexCoords(2).z * 180 / Math.PI))
            Case EntityTypeEnum.Point
                ' A point appears as a one-pixel diagonal stroke at its screen position.
                gr.DrawLine(pen, R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y + dY), R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x + dX) + 1, R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y + dY) + 1)
            Case EntityTypeEnum.Spline
                ' Num curve vertices fill a 0-based point array from the 1-based vertex list;
                ' vertex 0.x carries the tension passed to DrawCurve or DrawClosedCurve.
                ReDim pts(EntCAD.Num - 1)
                For i = 1 To EntCAD.Num
                    pts(i - 1).X = R2S2D.RealToScreenX(EntCAD.VertexCoords(i).x + dX)
                    pts(i - 1).Y = R2S2D.RealToScreenY(EntCAD.VertexCoords(i).y + dY)
                Next
                If EntCAD.Flags = 0 Then
                    gr.DrawCurve(pen, pts, CSng(EntCAD.VertexCoords(0).x))
                Else
                    ' DrawClosedCurve joins the last point back to the first by itself, so the
                    ' final stored vertex is trimmed in the closed case.
                    ReDim Preserve pts(pts.GetUpperBound(0) - 1)
                    gr.DrawClosedCurve(pen, pts, CSng(EntCAD.VertexCoords(0).x), Drawing2D.FillMode.Alternate)
                End If

            Case EntityTypeEnum.HATCH
                If EntCAD.TipoLin > 0 Then
                    ' With TipoLin above 0, the vertices after the first Num (the boundary) are
                    ' read in pairs, each pair forming one hatch segment: i to i+1, then i+2 to
                    ' i+3, up to GetVertexCount.
                    For i = EntCAD.Num + 1 To EntCAD.GetVertexCount Step 2
                        gr.DrawLine(pen, R2S2D.RealToScreenX(EntCAD.VertexCoords(i).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(i).y + dY), R2S2D.RealToScreenX(EntCAD.VertexCoords(i + 1).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(i + 1).y + dY))
                    Next
                ElseIf EntCAD.TipoLin = 0 Or EntCAD.TipoLin = -1 Or EntCAD.TipoLin = -2 Then
                    ' TipoLin 0, -1 or -2 fills the boundary polygon with the translucent brush
                    ' instead; any other negative value draws nothing.
                    ReDim pts(EntCAD.Num - 1)
                    For i = 1 To EntCAD.Num
                        pts(i - 1).X = R2S2D.RealToScreenX(EntCAD.VertexCoords(i).x + dX)
                        pts(i - 1).Y = R2S2D.RealToScreenY(EntCAD.VertexCoords(i).y + dY)
                    Next
                    gr.FillPolygon(Brush, pts)
                End If
            Case EntityTypeEnum.TRaCCiaPoLiLiNEa
                ReDim pts(EntCAD.Num - 1)
                For i = 1 To EntCAD.Num
                    pts(i - 1).X = R2S2D.RealToScreenX(EntCAD.VertexCoords(i).x + dX)
                    pts(i - 1).Y = R2S2D.RealToScreenY(EntCAD.VertexCoords(i).y + dY)
                Next
                ' Open polyline: DrawLines joins consecutive points without closing back to the
                ' first.
                gr.DrawLines(pen, pts)
            Case EntityTypeEnum.RECTANGLE
                ReDim pts(3)
                For i = 1 To 3
                    pts(i - 1).X = R2S2D.RealToScreenX(EntCAD.VertexCoords(i).x + dX)
                    pts(i - 1).Y = R2S2D.RealToScreenY(EntCAD.VertexCoords(i).y + dY)
                Next
                ' The last slot repeats the first screen point, so DrawLines returns to the start
                ' and closes the outline.
                pts(3) = pts(0)
                gr.DrawLines(pen, pts)
            Case EntityTypeEnum.TEST_QUOTA
                ' Text height in pixels is vertex 2.x scaled by CharFact and FattScreen. Text is
                ' drawn only for sizes strictly between 0.8 and 3000, so extreme zoom levels skip
                ' it rather than build tiny or huge fonts.
                NewWidth = EntCAD.VertexCoords(2).x * var_global.CharFact * R2S2D.FattScreen
                If (NewWidth > 0.8 And NewWidth < 3000) Then
                    font = New Font(EntCAD.StriNomi, NewWidth)
                    rito.ImpostaFont(font, EntCAD, NewWidth)
                    ' The origin moves to vertex 1 plus 1.2 text heights along (sin θ, cos θ),
                    ' where θ is vertex 2.y. The axes are then rotated by θ in degrees, so
                    ' DrawString at (0,0) writes along that direction. For θ = 0 the anchor rises
                    ' 1.2 heights in real y.
                    gr.TranslateTransform(R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x + dX + EntCAD.VertexCoords(2).x * var_global.CharFact * 1.2 * Math.Sin(EntCAD.VertexCoords(2).y)), R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y + dY + EntCAD.VertexCoords(2).x * var_global.CharFact * 1.2 * Math.Cos(EntCAD.VertexCoords(2).y)))
                    gr.RotateTransform(CSng(EntCAD.VertexCoords(2).y * 180 / Math.PI))
                    gr.DrawString(EntCAD.Stri, font, Brush, 0, 0)
                    ' ResetTransform removes the translate and rotate, so later drawing on the
                    ' same Graphics is not displaced.
                    gr.ResetTransform()
                    font.Dispose()
                End If

            Case EntityTypeEnum.TEST_NOTA_PUNTATA
                ' Leader line from vertex 1 to vertex 2; the label takes its height from vertex
                ' 0.z and its offset from vertex 0.x/0.y.
                gr.DrawLine(pen, R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y + dY), R2S2D.RealToScreenX(EntCAD.VertexCoords(2).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(2).y + dY))
                NewWidth = EntCAD.VertexCoords(0).z * var_global.CharFact * R2S2D.FattScreen
                If (NewWidth > 0.8 And NewWidth < 3000) Then
                    font = New Font(EntCAD.StriNomi, NewWidth, FontStyle.Regular)
                    ' Azimut writes the direction from vertex 1 to vertex 2 into Azimuth. For [0,
                    ' π) the text is anchored at vertex 2 plus the offset. Otherwise π is
                    ' subtracted and the text is anchored at vertex 1 minus the offset, so an
                    ' azimuth of 3π/2 becomes π/2.
                    ThpCAD.Azimut(EntCAD.VertexCoords(2).x - EntCAD.VertexCoords(1).x, EntCAD.VertexCoords(2).y - EntCAD.VertexCoords(1).y, Azimuth)
                    If (Azimuth >= 0 And Azimuth < Math.PI) Then
                        gr.TranslateTransform(R2S2D.RealToScreenX(EntCAD.VertexCoords(2).x + EntCAD.VertexCoords(0).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(2).y + EntCAD.VertexCoords(0).y + dY))
                    Else
                        Azimuth = Azimuth - Math.PI
                        gr.TranslateTransform(R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x - EntCAD.VertexCoords(0).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y - EntCAD.VertexCoords(0).y + dY))
                    End If
                    ' The value AzimutToDirez leaves in Azimuth is converted from radians to
                    ' degrees for RotateTransform.
                    ThpCAD.AzimutToDirez(Azimuth)
                    gr.RotateTransform(CSng(Azimuth * 180 / Math.PI))
                    gr.DrawString(EntCAD.Stri, font, Brush, 0, 0)
                    gr.ResetTransform()
                    font.Dispose()
                End If

            Case EntityTypeEnum.TEST_NOTA_SPEZZATA
                ' Broken leader: all Num vertices are drawn as one open polyline before the label
                ' is placed.
                ReDim pts(EntCAD.Num - 1)
                For i = 1 To EntCAD.Num
                    pts(i - 1).X = R2S2D.RealToScreenX(EntCAD.VertexCoords(i).x + dX)
                    pts(i - 1).Y = R2S2D.RealToScreenY(EntCAD.VertexCoords(i).y + dY)
                Next
                gr.DrawLines(pen, pts)

                NewWidth = EntCAD.VertexCoords(0).z * var_global.CharFact * R2S2D.FattScreen
                If (NewWidth > 0.8 And NewWidth < 3000) Then
                    font = New Font(EntCAD.StriNomi, NewWidth, FontStyle.Regular)
                    ' The label follows the last segment (vertex Num-1 to Num) when its azimuth is
                    ' in [0, π). Otherwise the azimuth is recomputed from the first segment,
                    ' reduced by π, and the label is anchored at vertex 1 minus the offset.
                    ThpCAD.Azimut(EntCAD.VertexCoords(EntCAD.Num).x - EntCAD.VertexCoords(EntCAD.Num - 1).x, EntCAD.VertexCoords(EntCAD.Num).y - EntCAD.VertexCoords(EntCAD.Num - 1).y, Azimuth)
                    If (Azimuth >= 0 And Azimuth < Math.PI) Then
                        gr.TranslateTransform(R2S2D.RealToScreenX(EntCAD.VertexCoords(EntCAD.Num).x + EntCAD.VertexCoords(0).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(EntCAD.Num).y + EntCAD.VertexCoords(0).y + dY))
                    Else
                        ThpCAD.Azimut(EntCAD.VertexCoords(2).x - EntCAD.VertexCoords(1).x, EntCAD.VertexCoords(2).y - EntCAD.VertexCoords(1).y, Azimuth)
                        Azimuth = Azimuth - Math.PI
                        gr.TranslateTransform(R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x - EntCAD.VertexCoords(0).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y - EntCAD.VertexCoords(0).y + dY))
                    End If
                    ThpCAD.AzimutToDirez(Azimuth)
                    gr.RotateTransform(CSng(Azimuth * 180 / Math.PI))
                    gr.DrawString(EntCAD.Stri, font, Brush, 0, 0)
                    gr.ResetTransform()
                    font.Dispose()
                End If

            Case EntityTypeEnum.COTA_MARKED_POINTS
                ' With TipoLin above 0, vertices 1 to 6 are joined by five consecutive segments.
                ' TipoLin then picks the extra marker: 1 adds a line from vertex 2 to 4, 2 a
                ' filled triangle on vertices 2–4, 3 a circle, and 4 a circle with two filled
                ' quarters.
                If EntCAD.TipoLin > 0 Then
                    For i = 1 To 5
                        gr.DrawLine(pen, R2S2D.RealToScreenX(EntCAD.VertexCoords(i).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(i).y + dY), R2S2D.RealToScreenX(EntCAD.VertexCoords(i + 1).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(i + 1).y + dY))
                    Next
                End If
                If EntCAD.TipoLin = 1 Then
                    gr.DrawLine(pen, R2S2D.RealToScreenX(EntCAD.VertexCoords(2).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(2).y + dY), R2S2D.RealToScreenX(EntCAD.VertexCoords(4).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(4).y + dY))
                ElseIf EntCAD.TipoLin = 2 Then
                    ' From here on the brush is opaque in the pen colour, and the label text below
                    ' is drawn with it too.
                    Brush = New SolidBrush(pen.Color)
                    ReDim pts(2)
                    pts(0).X = R2S2D.RealToScreenX(EntCAD.VertexCoords(2).x + dX)
                    pts(0).Y = R2S2D.RealToScreenY(EntCAD.VertexCoords(2).y + dY)
                    pts(1).X = R2S2D.RealToScreenX(EntCAD.VertexCoords(3).x + dX)
                    pts(1).Y = R2S2D.RealToScreenY(EntCAD.VertexCoords(3).y + dY)
                    pts(2).X = R2S2D.RealToScreenX(EntCAD.VertexCoords(4).x + dX)
                    pts(2).Y = R2S2D.RealToScreenY(EntCAD.VertexCoords(4).y + dY)
                    gr.FillPolygon(Brush, pts)
                ElseIf EntCAD.TipoLin = 3 Then
                    ' Circle centred on vertex 2 with diameter 1.5 × vertex 0.y; the 0.75 factor
                    ' is the radius. Vertex 0.y = 2 gives a 3-unit circle whose box starts 1.5
                    ' units left of and above the centre.
                    gr.DrawEllipse(pen, R2S2D.RealToScreenX(EntCAD.VertexCoords(2).x + dX - EntCAD.VertexCoords(0).y * 0.75), R2S2D.RealToScreenY(EntCAD.VertexCoords(2).y + dY + EntCAD.VertexCoords(0).y * 0.75), CSng(EntCAD.VertexCoords(0).y * 1.5 * R2S2D.FattScreen), CSng(EntCAD.VertexCoords(0).y * 1.5 * R2S2D.FattScreen))
                ElseIf EntCAD.TipoLin = 4 Then
                    gr.DrawEllipse(pen, R2S2D.RealToScreenX(EntCAD.VertexCoords(2).x + dX - EntCAD.VertexCoords(0).y * 0.75), R2S2D.RealToScreenY(EntCAD.VertexCoords(2).y + dY + EntCAD.VertexCoords(0).y * 0.75), CSng(EntCAD.VertexCoords(0).y * 1.5 * R2S2D.FattScreen), CSng(EntCAD.VertexCoords(0).y * 1.5 * R2S2D.FattScreen))
                    Brush = New SolidBrush(pen.Color)
                    ' GDI+ measures angles clockwise from the positive x axis, so the sectors from
                    ' 0° to 90° and from 180° to 270° fill two opposite quarters.
                    gr.FillPie(Brush, R2S2D.RealToScreenX(EntCAD.VertexCoords(2).x + dX - EntCAD.VertexCoords(0).y * 0.75), R2S2D.RealToScreenY(EntCAD.VertexCoords(2).y + dY + EntCAD.VertexCoords(0).y * 0.75), CSng(EntCAD.VertexCoords(0).y * 1.5 * R2S2D.FattScreen), CSng(EntCAD.VertexCoords(0).y * 1.5 * R2S2D.FattScreen), 0.0F, 90.0F)
                    gr.FillPie(Brush, R2S2D.RealToScreenX(EntCAD.VertexCoords(2).x + dX - EntCAD.VertexCoords(0).y * 0.75), R2S2D.RealToScreenY(EntCAD.VertexCoords(2).y + dY + EntCAD.VertexCoords(0).y * 0.75), CSng(EntCAD.VertexCoords(0).y * 1.5 * R2S2D.FattScreen), CSng(EntCAD.VertexCoords(0).y * 1.5 * R2S2D.FattScreen), 180.0F, 90.0F)
                End If
                ' Label height comes from vertex 0.x; the text is drawn unrotated with its
                ' top-left at vertex 7.
                NewWidth = EntCAD.VertexCoords(0).x * var_global.CharFact * R2S2D.FattScreen
                If (NewWidth > 0.8 And NewWidth < 3000) Then
                    font = New Font(EntCAD.StriNomi, NewWidth, FontStyle.Regular)
                    gr.DrawString(EntCAD.Stri, font, Brush, R2S2D.RealToScreenX(EntCAD.VertexCoords(7).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(7).y + dY))
                    font.Dispose()
                End If
            Case EntityTypeEnum.COTA_QUOTATA
                ReDim pts(EntCAD.Num - 1)
                For i = 1 To EntCAD.Num
                    pts(i - 1).X = R2S2D.RealToScreenX(EntCAD.VertexCoords(i).x + dX)
                    pts(i - 1).Y = R2S2D.RealToScreenY(EntCAD.VertexCoords(i).y + dY)
                Next
                gr.DrawLines(pen, pts)

                NewWidth = EntCAD.VertexCoords(0).z * var_global.CharFact * R2S2D.FattScreen
                If (NewWidth > 0.8 And NewWidth < 3000) Then
                    font = New Font(EntCAD.StriNomi, NewWidth, FontStyle.Regular)
                    ' Height comes from vertex 0.z. The text sits at vertex 1 plus the vertex 0
                    ' offset and is rotated along the first segment, with no flip for directions
                    ' outside [0, π), unlike the note cases.
                    ThpCAD.Azimut(EntCAD.VertexCoords(2).x - EntCAD.VertexCoords(1).x, EntCAD.VertexCoords(2).y - EntCAD.VertexCoords(1).y, Azimuth)
                    gr.TranslateTransform(R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x + EntCAD.VertexCoords(0).x + dX), R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y + EntCAD.VertexCoords(0).y + dY))
                    ThpCAD.AzimutToDirez(Azimuth)
                    gr.RotateTransform(CSng(Azimuth * 180 / Math.PI))
                    gr.DrawString(EntCAD.Stri, font, Brush, 0, 0)
                    gr.ResetTransform()
                    font.Dispose()
                End If
        End Select
        ' The pen and brush are created on every call, so they are released before returning;
        ' Brush is whichever instance was assigned last.
        Brush.Dispose()
        pen.Dispose()
    End Sub
    ''' <summary>
    ''' Mostra un riquadro sullo schermo che permette di vedere con lo zoom
    ''' cosa è presente sotto al mouse
    ''' </summary>
    Friend Sub FinestraDiZoom(ByVal PosMouseX As Single, ByVal PosMouseY As Single)
        Dim RectRes As Rectangle
        Dim RectDest As Rectangle
        ' Does nothing unless the zoom window exists.
        If Not IsNothing(var_global.frm_ZoomFin) Then
            ' The track bar value is half the side of the sampled square, in buffer pixels.
            Dim dZoom As Short = CShort(var_global.frm_ZoomFin.TrakZoom.Value)
            ' The cursor is kept at least dZoom from every edge of BufferBitmapTemp so the sampled
            ' square stays inside the bitmap: with dZoom 20, a cursor at x = 5 is treated as x =
            ' 20.
            If PosMouseX < dZoom Then
                PosMouseX = dZoom
            End If
            If PosMouseY < dZoom Then
                PosMouseY = dZoom
            End If
            If PosMouseX > GBuffers.BufferBitmapTemp.Width - dZoom Then
                PosMouseX = GBuffers.BufferBitmapTemp.Width - dZoom
            End If
            If PosMouseY > GBuffers.BufferBitmapTemp.Height - dZoom Then
                PosMouseY = GBuffers.BufferBitmapTemp.Height - dZoom
            End If
            ' RectDest is the source area in the buffer and RectRes the 200×200 target, since
            ' DrawImage takes the destination first. Magnification is 200 / (2·dZoom), so dZoom 25
            ' gives 4×.
            RectDest.X = PosMouseX - dZoom
            RectDest.Y = PosMouseY - dZoom
            RectDest.Width = dZoom * 2
            RectDest.Height = dZoom * 2
            RectRes.X = 0
            RectRes.Y = 0
            RectRes.Width = 200
            RectRes.Height = 200
            ' Drawing through CreateGraphics is not kept by the control, so the image stays only
            ' until the picture box next repaints.
            Using gZoom As Graphics = var_global.frm_ZoomFin.PicZoom.CreateGraphics
                gZoom.DrawImage(GBuffers.BufferBitmapTemp, RectRes, RectDest, GraphicsUnit.Pixel)
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Previews label moves: each selected point on a visible layer has only its label redrawn, at
    ''' its position shifted by the drag offset, without the point symbol.
    ''' </summary>
    Private Sub DisegnoDinamicoOffSetToponimi(ByVal gr As ExtendedGraphics,
                                              ByVal mouseX As Double,
                                              ByVal mouseY As Double)
        Dim CubeD As CubeDoc.CubeDocument = getActiveDocument()
        Dim Layers As CubeDoc.CubeLayers = CubeD.GetLayers
        Dim PunTp As CubeDoc.CubePuntiTopo = CubeD.GetPuntiTopo

        Dim ListaPunti As CubeDoc.CubePuntiTopo
        Dim Punto As CubeDoc.CubePuntoTopo
        Dim i As Integer
        Dim n As Integer
        Dim dX As Double
        Dim dY As Double
        dX = mouseX - P1Click.x
        dY = mouseY - P1Click.y
        ListaPunti = PunTp
        n = ListaPunti.GetCount
        ' Points and layers are addressed by 1-based index, and Punto.Layer is used directly as
        ' the layer index.
        For i = 1 To n
            Punto = ListaPunti.PointByIndex(i)
            If Layers.LayerByIndex(Punto.Layer).Visibile And Punto.Sel Then
                DisegnoDinamicoPuntoTopo(Punto, Punto.Pos.x + dX, Punto.Pos.y + dY, gr, True)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Draws one survey point preview. When SoloTesto is False, the symbol is drawn at (mouseX,
    ''' mouseY) and the label starts there plus the point's stored offset. When True, only the label
    ''' is drawn, starting exactly at the given coordinates.
    ''' </summary>
    Private Sub DisegnoDinamicoPuntoTopo(ByVal Punto As CubeDoc.CubePuntoTopo,
                                         ByVal mouseX As Double,
                                         ByVal mouseY As Double,
                                         ByVal BufferGr As ExtendedGraphics,
                                         ByVal SoloTesto As Boolean)
        Dim CubeD As CubeDoc.CubeDocument = getActiveDocument()
        Dim Layers As CubeDoc.CubeLayers = CubeD.GetLayers

        Dim Layer As CubeDoc.Types.Layer
        Dim pen As Pen
        Dim fnt As Font
        Dim StrCheck As Boolean
        Dim Params As String
        Dim NumStri As Short
        Dim i As Short
        Dim Posiz As System.Drawing.Point
        Dim Brush As SolidBrush
        Dim H As Single

        pen = New Pen(Brushes.Gray)
        pen.DashStyle = Drawing2D.DashStyle.Solid
        pen.Width = 1
        Brush = New SolidBrush(System.Drawing.Color.FromArgb(125, 96, 96, 96))
        If Not SoloTesto Then
            DisegnaSimboloPunto(Punto, pen, mouseX, mouseY, BufferGr)
            Posiz.X = R2S2D.RealToScreenX(mouseX + Punto.OffsetX)
            Posiz.Y = R2S2D.RealToScreenY(mouseY + Punto.OffsetY)
        Else
            Posiz.X = R2S2D.RealToScreenX(mouseX)
            Posiz.Y = R2S2D.RealToScreenY(mouseY)
        End If

        ' HFont is in thousandths of a real unit: HFont 2000 with CharFact 1 and FattScreen 5
        ' gives 2 × 5 = 10 pixels. Labels outside 0.1–3000 pixels are skipped.
        H = Punto.HFont / 1000 * var_global.CharFact * R2S2D.FattScreen
        If (H > 0.1 And H < 3000) Then
            fnt = New Font(Punto.NomeFont, H, FontStyle.Regular)
            Layer = Layers.LayerByIndex(Punto.Layer)
            ' Expands the template Etichetta by replacing placeholders with the name, description,
            ' code, coordinates and elevation (dec_coord decimals), layer name, and standard
            ' deviations (dec_scarti decimals); any other text is kept.
            Params = Punto.Etichetta.Replace("[nome]", Punto.Nome).Replace("[descrizione]", Punto.Descrizione).Replace("[codice]", Punto.Code).Replace("[coordx]", NumFormat.MyOutFormat(Punto.Pos.x, var_global.dec_coord, 0)).Replace("[coordy]", NumFormat.MyOutFormat(Punto.Pos.y, var_global.dec_coord, 0)).Replace("[quota]", NumFormat.MyOutFormat(Punto.Pos.z, var_global.dec_coord, 0)).Replace("[layer]", Layer.Nome).Replace("[sqmx]", NumFormat.MyOutFormat(Punto.sqmE, var_global.dec_scarti, 0)).Replace("[sqmy]", NumFormat.MyOutFormat(Punto.sqmN, var_global.dec_scarti, 0)).Replace("[sqmz]", NumFormat.MyOutFormat(Punto.sqmZ, var_global.dec_scarti, 0))
            ' estrai splits the text at CR/LF, returns the line count and leaves the pieces in
            ' StringUtils.StrEstr from index 0; they are read straight after, before another call
            ' can refill them.
            NumStri = StringUtils.estrai(vbCrLf, Params)
            If (NumStri >= 1) Then
                ' The first line uses the full height. Blank lines are skipped without advancing,
                ' and each drawn line moves the next one down by 1.35 heights.
                StrCheck = (StringUtils.StrEstr(0).Trim <> "")
                If StrCheck Then
                    BufferGr.DrawString(StringUtils.StrEstr(0), fnt, Brush, Posiz)
                    Posiz.Y = CInt(Posiz.Y + H * 1.35)
                End If
                If (NumStri > 1) Then
                    ' Later lines use HFont reduced by 0.5 thousandths, falling back to the full
                    ' height if that would be zero or less.
                    H = (Punto.HFont - 0.5) / 1000 * var_global.CharFact * R2S2D.FattScreen
                    If H <= 0 Then H = Punto.HFont / 1000 * var_global.CharFact * R2S2D.FattScreen
                    fnt = New Font(Punto.NomeFont, H, FontStyle.Regular)
                    For i = 2 To NumStri
                        StrCheck = (StringUtils.StrEstr(i - 1).Trim <> "")
                        If StrCheck Then
                            BufferGr.DrawString(StringUtils.StrEstr(i - 1), fnt, Brush, Posiz)
                            Posiz.Y = CInt(Posiz.Y + (H) * 1.35)
                        End If
                    Next
                End If
            End If
            fnt.Dispose()
        End If
        Brush.Dispose()
        pen.Dispose()
    End Sub
#End Region

End Class

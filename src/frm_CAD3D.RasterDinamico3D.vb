' Helpers for the 3D view that draw into an ExtendedGraphics buffer using the view state shared in
' R2S3D. Each world point is first shifted by OrigineVista3D. It is then projected onto the view
' plane by From3Dto2DX/From3Dto2DY, using the sines and cosines of AngOriz and AngVert, and
' finally turned into pixels by RealToScreenX3D/RealToScreenY3D. On top of that pipeline the code
' hit-tests a pick box, draws raster images at a fixed elevation, previews an entity dragged by
' the mouse and outlines a topographic point with its label. ZoomSuCoordinate rewrites the R2S3D
' extents and scale, which changes every screen mapping done afterwards.
Imports CubeOfficeAppCore.var_global
Imports CubeOfficeAppCore
Imports AppShared
Imports AppShared.CommandImplementation

Imports System.Math
Imports CubeDoc


Imports CubeDoc.Types
Imports CubeDoc.CubeEnts
Imports CubeDoc.CubeVectors


Partial Public Class frm_CAD3D
    Inherits AppSharedCS.STX_ControlBehavior_Form

#Region "    GLOBALS and MODULE LEVEL DECLARES"

#Region "   Property del disegno e visualizzazione"

#End Region

#Region "    Frame disegno 3D e coordinate schermo per zoomall/rect"

#End Region

#Region "    Nuovo Zoom window 3D Screen (codice cadseiuno Vb6,  posizionamento sembra buono"

#End Region

#End Region


#Region "     Drawing Support"

    ''' <summary>
    ''' Returns True when the point maps to a pixel inside the square pick box of half-size
    ''' rito.dim_sa centred on (ScreenX, ScreenY), edges included. RealX and RealY go straight to
    ''' RealToScreenX3D/Y3D with no From3Dto2D step, so they must already be view-plane coordinates.
    ''' </summary>
    Private Function SiPuntoSel3D(ByVal RealX As Double, ByVal RealY As Double, ByVal ScreenX As Single, ByVal ScreenY As Single) As Boolean

        ' Example: with dim_sa = 3 and ScreenX = 100, any mapped X from 97 to 103 passes. Y is
        ' tested the same way, and all four comparisons must hold.
        If R2S3D.RealToScreenX3D(RealX) >= ScreenX - rito.dim_sa And R2S3D.RealToScreenX3D(RealX) <= ScreenX + rito.dim_sa And R2S3D.RealToScreenY3D(RealY) >= ScreenY - rito.dim_sa And R2S3D.RealToScreenY3D(RealY) <= ScreenY + rito.dim_sa Then
            Return True
        Else
            Return False
        End If

    End Function

    ' se Fast = true disegna il rettangolo e non la foto

    Private Sub DisegnaRaster3D(ByVal BufferGraphic As ExtendedGraphics, ByVal Fast As Boolean, ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double)
        Dim mDoc As CubeDoc.CubeDocument = getActiveDocument()
        Dim mLayers As CubeDoc.CubeLayers = mDoc.GetLayers()
        Dim mRaster As CubeDoc.CubeEntRaster = mDoc.GetEntRaster()

        Dim Points2D(2) As Point
        Dim rect As Rectangle
        Dim Pen As New System.Drawing.Pen(System.Drawing.Brushes.Gray)
        Dim PointsRasterBordo(3) As Point
        Dim FattScala As Single
        Dim r As Single, g As Single, b As Single
        Dim colorMatrix As Imaging.ColorMatrix ' Create a color matrix object

        Dim imageAtt As New System.Drawing.Imaging.ImageAttributes
        ' Rasters are indexed from 1 to GetCount(). An empty collection draws nothing and only
        ' disposes the pen and attributes.
        For i_q As Integer = 1 To mRaster.GetCount()

            Dim mImage = mRaster.EntRasterByIndex(i_q)
            ' Rasters on layer 0 or on a hidden layer are never drawn. The layer object is also
            ' needed below for its colour.
            If mImage.Layer > 0 Then
                Dim mLayer As CubeDoc.Types.Layer = mLayers.LayerByIndex(mImage.Layer)
                If mLayer.Visibile Then
                    Try

                        ' The three destination points follow the GDI+ order upper-left,
                        ' upper-right, lower-left. Points2D(2) is the origin (x, y), Points2D(1)
                        ' is (x + W·FattScalaX, y + H·FattScalaY) and Points2D(0) is (x, y +
                        ' H·FattScalaY). The bitmap's top row therefore lies at the larger world
                        ' y. Every corner uses rito.Elevazione as z, so the image lies flat at one
                        ' height.
                        Points2D(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, mImage.Origine.x - R2S3D.OrigineVista3D.x, mImage.Origine.y - R2S3D.OrigineVista3D.y, rito.Elevazione - R2S3D.OrigineVista3D.z))
                        Points2D(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, mImage.Origine.x - R2S3D.OrigineVista3D.x, mImage.Origine.y - R2S3D.OrigineVista3D.y, rito.Elevazione - R2S3D.OrigineVista3D.z))
                        Points2D(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, mImage.Origine.x + mImage.Bmp.Width * mImage.FattScalaX - R2S3D.OrigineVista3D.x, mImage.Origine.y + mImage.Bmp.Height * mImage.FattScalaY - R2S3D.OrigineVista3D.y, rito.Elevazione - R2S3D.OrigineVista3D.z))
                        Points2D(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, mImage.Origine.x + mImage.Bmp.Width * mImage.FattScalaX - R2S3D.OrigineVista3D.x, mImage.Origine.y + mImage.Bmp.Height * mImage.FattScalaY - R2S3D.OrigineVista3D.y, rito.Elevazione - R2S3D.OrigineVista3D.z))
                        Points2D(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, mImage.Origine.x - R2S3D.OrigineVista3D.x, mImage.Origine.y + mImage.Bmp.Height * mImage.FattScalaY - R2S3D.OrigineVista3D.y, rito.Elevazione - R2S3D.OrigineVista3D.z))
                        Points2D(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, mImage.Origine.x - R2S3D.OrigineVista3D.x, mImage.Origine.y + mImage.Bmp.Height * mImage.FattScalaY - R2S3D.OrigineVista3D.y, rito.Elevazione - R2S3D.OrigineVista3D.z))
                        PointsRasterBordo(0) = Points2D(0)
                        PointsRasterBordo(1) = Points2D(1)
                        ' This is the fourth corner (x + W·FattScalaX, y), which DrawImage does
                        ' not need. The border visits the corners in order (x, y+h), (x+w, y+h),
                        ' (x+w, y), (x, y), so the polygon goes round without crossing. DrawImage
                        ' instead infers its fourth corner as a parallelogram from the other
                        ' three.
                        PointsRasterBordo(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, mImage.Origine.x + mImage.Bmp.Width * mImage.FattScalaX - R2S3D.OrigineVista3D.x, mImage.Origine.y - R2S3D.OrigineVista3D.y, rito.Elevazione - R2S3D.OrigineVista3D.z))
                        PointsRasterBordo(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, mImage.Origine.x + mImage.Bmp.Width * mImage.FattScalaX - R2S3D.OrigineVista3D.x, mImage.Origine.y - R2S3D.OrigineVista3D.y, rito.Elevazione - R2S3D.OrigineVista3D.z))
                        PointsRasterBordo(3) = Points2D(2)
                        ' The source rectangle is always the whole bitmap in pixels.
                        rect.X = 0
                        rect.Y = 0
                        rect.Width = mImage.Bmp.Width
                        rect.Height = mImage.Bmp.Height
                        ' The photo is drawn unless Fast is True and ZoomRasON is off. In that
                        ' case only the projected outline is drawn, which is much cheaper.
                        If Fast = False Or rito.ZoomRasON Then
                            If mImage.PaletteByLayer Then

                                ' The layer colour goes into the translation row of the matrix, so
                                ' each channel is added to every pixel. Example: layer colour
                                ' (255, 0, 0) gives r = 1, g = 0, b = 0. Black pixels then become
                                ' red, while white pixels stay white because the values are
                                ' clamped.
                                r = GlobalColorTable.GlobalColorTable.ColorTable(mLayer.Colore).R / 255
                                g = GlobalColorTable.GlobalColorTable.ColorTable(mLayer.Colore).G / 255
                                b = GlobalColorTable.GlobalColorTable.ColorTable(mLayer.Colore).B / 255
                                colorMatrix = New Imaging.ColorMatrix(New Single()() {New Single() {1, 0, 0, 0, 0}, New Single() {0, 1, 0, 0, 0}, New Single() {0, 0, 1, 0, 0}, New Single() {0, 0, 0, 1, 0}, New Single() {r, g, b, 0, 1}})

                                ' The same ImageAttributes object is reused for every raster.
                                ' SetColorMatrix replaces the previous matrix, so each tinted
                                ' raster gets its own layer's colour.
                                imageAtt.SetColorMatrix(colorMatrix)

                                BufferGraphic.DrawImage(mImage.Bmp, Points2D, rect, GraphicsUnit.Pixel, imageAtt)


                            Else
                                ' This overload takes no attributes, so a matrix set for an
                                ' earlier raster does not affect a raster that is not tinted by
                                ' layer.
                                BufferGraphic.DrawImage(mImage.Bmp, Points2D, rect, GraphicsUnit.Pixel)
                            End If
                        Else

                            BufferGraphic.DrawPolygon(Pen, PointsRasterBordo)
                        End If
                        ' The border is drawn on top of whatever was drawn above whenever
                        ' RasterBordo is set.
                        If rito.RasterBordo Then BufferGraphic.DrawPolygon(Pen, PointsRasterBordo)
                    Catch ex As Exception

                    End Try
                End If
            End If
        Next
        ' The attributes and pen are shared by all iterations, so they are released only after the
        ' loop.
        imageAtt.Dispose()
        Pen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a gray preview of EntCAD moved by the vector from CmdExternalData.P1Click to the mouse
    ''' position, so the shape follows the cursor while a point is being picked. Entity types it
    ''' does not handle draw nothing.
    ''' </summary>
    Private Sub DisegnoDinamicoSingolaEnt3D(ByVal EntCAD As CubeDoc.Types.Disegno, ByVal gr As ExtendedGraphics, ByVal mouseX As Double, ByVal mouseY As Double, ByVal mouseZ As Double)
        Dim dx As Double, dy As Double, dz As Double, Points2D() As Point, i As Integer
        Dim Pen As Drawing.Pen
        Dim brush As System.Drawing.SolidBrush
        ' Angles are in gon, with 200 equal to PI. Example: AngOriz = 100 gives s1 = 1 and c1 = 0.
        Dim s1 As Double = Sin(R2S3D.AngOriz * PI / 200)
        Dim c1 As Double = Cos(R2S3D.AngOriz * PI / 200)
        Dim s2 As Double = Sin(R2S3D.AngVert * PI / 200)
        Dim c2 As Double = Cos(R2S3D.AngVert * PI / 200)
        Pen = New Pen(Brushes.Gray)
        Pen.DashStyle = Drawing2D.DashStyle.Solid
        Pen.Width = 1
        brush = New System.Drawing.SolidBrush(Color.FromArgb(125, 96, 96, 96))
        ' The same (dx, dy, dz) offset is added to every vertex, so the preview is a pure
        ' translation of the stored geometry.
        dx = mouseX - CmdExternalData.P1Click.x
        dy = mouseY - CmdExternalData.P1Click.y
        dz = mouseZ - CmdExternalData.P1Click.z

        Select Case EntCAD.EntityType
            Case EntityTypeEnum.LineEnt, EntityTypeEnum.QuoteLineEnt
                gr.DrawLine(Pen, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(1).x - R2S3D.OrigineVista3D.x + dx, EntCAD.VertexCoords(1).y - R2S3D.OrigineVista3D.y + dy, EntCAD.VertexCoords(1).z - R2S3D.OrigineVista3D.z + dz)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(1).x - R2S3D.OrigineVista3D.x + dx, EntCAD.VertexCoords(1).y - R2S3D.OrigineVista3D.y + dy, EntCAD.VertexCoords(1).z - R2S3D.OrigineVista3D.z + dz)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(2).x - R2S3D.OrigineVista3D.x + dx, EntCAD.VertexCoords(2).y - R2S3D.OrigineVista3D.y + dy, EntCAD.VertexCoords(2).z - R2S3D.OrigineVista3D.z + dz)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(2).x - R2S3D.OrigineVista3D.x + dx, EntCAD.VertexCoords(2).y - R2S3D.OrigineVista3D.y + dy, EntCAD.VertexCoords(2).z - R2S3D.OrigineVista3D.z + dz)))
            Case EntityTypeEnum.CircleEnt
                ' Circle: VertexCoords(1) is the centre and VertexCoords(2).x is the radius. There
                ' are 201 samples at angle 2πi/200, with x taking the sine and y the cosine, so
                ' sample 200 repeats sample 0. The circle lies flat at the centre's z.
                ReDim Points2D(200)
                For i = 0 To 200
                    Points2D(i).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(1).x + dx - R2S3D.OrigineVista3D.x + EntCAD.VertexCoords(2).x * Sin((2 * PI / 200) * i), EntCAD.VertexCoords(1).y + dy - R2S3D.OrigineVista3D.y + EntCAD.VertexCoords(2).x * Cos((2 * PI / 200) * i), EntCAD.VertexCoords(1).z + dz - R2S3D.OrigineVista3D.z))
                    Points2D(i).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(1).x + dx - R2S3D.OrigineVista3D.x + EntCAD.VertexCoords(2).x * Sin((2 * PI / 200) * i), EntCAD.VertexCoords(1).y + dy - R2S3D.OrigineVista3D.y + EntCAD.VertexCoords(2).x * Cos((2 * PI / 200) * i), EntCAD.VertexCoords(1).z + dz - R2S3D.OrigineVista3D.z))
                Next
                ' The circle is skipped when the radius scaled by FattScreen3D is 1 or less, or
                ' 100000 or more. Example: a radius of 5 with FattScreen3D = 0.1 gives 0.5, so
                ' nothing is drawn.
                If EntCAD.VertexCoords(2).x * R2S3D.FattScreen3D > 1 And EntCAD.VertexCoords(2).x * R2S3D.FattScreen3D < 100000 Then
                    gr.DrawPolygon(Pen, Points2D)
                End If

            Case EntityTypeEnum.ArcEnt
                ReDim Points2D(200)
                For i = 0 To 200
                    ' Arc: VertexCoords(2).y is the start angle and VertexCoords(2).z the sweep,
                    ' in radians with no gon conversion, split into 200 steps. Since sin(θ+π/2) =
                    ' cos θ and cos(θ+π/2) = −sin θ, each sample is (cx + r·cos θ, cy − r·sin θ).
                    ' It is drawn as an open polyline.
                    Points2D(i).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(1).x + dx - R2S3D.OrigineVista3D.x + EntCAD.VertexCoords(2).x * Sin(EntCAD.VertexCoords(2).y + EntCAD.VertexCoords(2).z / 200 * i + PI / 2), EntCAD.VertexCoords(1).y + dy - R2S3D.OrigineVista3D.y + EntCAD.VertexCoords(2).x * Cos(EntCAD.VertexCoords(2).y + EntCAD.VertexCoords(2).z / 200 * i + PI / 2), EntCAD.VertexCoords(1).z + dz - R2S3D.OrigineVista3D.z))
                    Points2D(i).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(1).x + dx - R2S3D.OrigineVista3D.x + EntCAD.VertexCoords(2).x * Sin(EntCAD.VertexCoords(2).y + EntCAD.VertexCoords(2).z / 200 * i + PI / 2), EntCAD.VertexCoords(1).y + dy - R2S3D.OrigineVista3D.y + EntCAD.VertexCoords(2).x * Cos(EntCAD.VertexCoords(2).y + EntCAD.VertexCoords(2).z / 200 * i + PI / 2), EntCAD.VertexCoords(1).z + dz - R2S3D.OrigineVista3D.z))
                Next
                If EntCAD.VertexCoords(2).x * R2S3D.FattScreen3D > 1 And EntCAD.VertexCoords(2).x * R2S3D.FattScreen3D < 100000 Then
                    gr.DrawLines(Pen, Points2D)
                End If
            Case EntityTypeEnum.TextEnt
                ' Text is shown only as a 2×2 pixel filled marker at its insertion point.
                gr.FillRectangle(brush, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(1).x - R2S3D.OrigineVista3D.x + dx, EntCAD.VertexCoords(1).y - R2S3D.OrigineVista3D.y + dy, EntCAD.VertexCoords(1).z - R2S3D.OrigineVista3D.z + dz)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(1).x - R2S3D.OrigineVista3D.x + dx, EntCAD.VertexCoords(1).y - R2S3D.OrigineVista3D.y + dy, EntCAD.VertexCoords(1).z - R2S3D.OrigineVista3D.z + dz)), 2, 2)
            Case EntityTypeEnum.PolyLine, EntityTypeEnum.PolyLineQuote, EntityTypeEnum.PolyLineArc, EntityTypeEnum.FreeLine
                ' Vertices 1..Num are copied into a 0-based array, so Num must match the number of
                ' vertices to be drawn.
                ReDim Points2D(EntCAD.Num - 1)
                For n = 1 To EntCAD.Num
                    Points2D(n - 1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(n).x - R2S3D.OrigineVista3D.x + dx, EntCAD.VertexCoords(n).y - R2S3D.OrigineVista3D.y + dy, EntCAD.VertexCoords(n).z - R2S3D.OrigineVista3D.z + dz))
                    Points2D(n - 1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(n).x - R2S3D.OrigineVista3D.x + dx, EntCAD.VertexCoords(n).y - R2S3D.OrigineVista3D.y + dy, EntCAD.VertexCoords(n).z - R2S3D.OrigineVista3D.z + dz))
                Next
                gr.DrawLines(Pen, Points2D)
            Case EntityTypeEnum.PolyLineDotEnt

                If EntCAD.TipoLin > 0 Then
                    ' When TipoLin > 0, the vertices after the first Num are read as pairs (n,
                    ' n+1), and each pair is drawn as a separate segment.
                    For n = EntCAD.Num + 1 To EntCAD.GetVertexCount() Step 2

                        gr.DrawLine(Pen, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(n).x - R2S3D.OrigineVista3D.x + dx, EntCAD.VertexCoords(n).y - R2S3D.OrigineVista3D.y + dy, EntCAD.VertexCoords(n).z - R2S3D.OrigineVista3D.z + dz)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(n).x - R2S3D.OrigineVista3D.x + dx, EntCAD.VertexCoords(n).y - R2S3D.OrigineVista3D.y + dy, EntCAD.VertexCoords(n).z - R2S3D.OrigineVista3D.z + dz)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(n + 1).x - R2S3D.OrigineVista3D.x + dx, EntCAD.VertexCoords(n + 1).y - R2S3D.OrigineVista3D.y + dy, EntCAD.VertexCoords(n + 1).z - R2S3D.OrigineVista3D.z + dz)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(n + 1).x - R2S3D.OrigineVista3D.x + dx, EntCAD.VertexCoords(n + 1).y - R2S3D.OrigineVista3D.y + dy, EntCAD.VertexCoords(n + 1).z - R2S3D.OrigineVista3D.z + dz)))
                    Next
                ElseIf EntCAD.TipoLin = 0 Or EntCAD.TipoLin = -1 Or EntCAD.TipoLin = -2 Then

                    ' When TipoLin is 0, −1 or −2, the outline made of the first Num vertices is
                    ' filled with the half-transparent gray brush. Other negative TipoLin values
                    ' draw nothing.
                    ReDim Points2D(EntCAD.Num - 1)
                    For n = 1 To EntCAD.Num
                        Points2D(n - 1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(n).x - R2S3D.OrigineVista3D.x + dx, EntCAD.VertexCoords(n).y - R2S3D.OrigineVista3D.y + dy, EntCAD.VertexCoords(n).z - R2S3D.OrigineVista3D.z + dz))
                        Points2D(n - 1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(n).x - R2S3D.OrigineVista3D.x + dx, EntCAD.VertexCoords(n).y - R2S3D.OrigineVista3D.y + dy, EntCAD.VertexCoords(n).z - R2S3D.OrigineVista3D.z + dz))
                    Next

                    gr.FillPolygon(brush, Points2D)
                End If
            Case EntityTypeEnum.polygonEnt
                ' Polygon: only vertices 1 to 3 are used. The fourth array slot repeats the first,
                ' so DrawLines closes the triangle.
                ReDim Points2D(3)
                For n = 1 To 3
                    Points2D(n - 1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(n).x - R2S3D.OrigineVista3D.x + dx, EntCAD.VertexCoords(n).y - R2S3D.OrigineVista3D.y + dy, EntCAD.VertexCoords(n).z - R2S3D.OrigineVista3D.z + dz))
                    Points2D(n - 1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, EntCAD.VertexCoords(n).x - R2S3D.OrigineVista3D.x + dx, EntCAD.VertexCoords(n).y - R2S3D.OrigineVista3D.y + dy, EntCAD.VertexCoords(n).z - R2S3D.OrigineVista3D.z + dz))
                Next
                Points2D(3) = Points2D(0)
                gr.DrawLines(Pen, Points2D)

            Case Else

        End Select
        Pen.Dispose()
        brush.Dispose()
    End Sub


#End Region

    ''' <summary>
    ''' Centres the 3D window on the projection of (cx, cy, cz). The window is a square with
    ''' half-size 4 × CharFact × FattoreScreen2D, so the zoomed area depends on the 2D window's
    ''' scale and not on the 3D one.
    ''' </summary>
    Friend Sub ZoomSuCoordinate(ByVal cx As Double, ByVal cy As Double, ByVal cz As Double)

        Dim s1 As Double = Sin(R2S3D.AngOriz * PI / 200)
        Dim c1 As Double = Cos(R2S3D.AngOriz * PI / 200)
        Dim s2 As Double = Sin(R2S3D.AngVert * PI / 200)
        Dim c2 As Double = Cos(R2S3D.AngVert * PI / 200)
        Dim FattoreScreen2D As Double = rito.mCAD2DWindow.R2S2D.FattScreen

        ' 4 caratteri * Fattorescreen
        R2S3D.MinX3D = From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, cx - R2S3D.OrigineVista3D.x, cy - R2S3D.OrigineVista3D.y, cz - R2S3D.OrigineVista3D.z) - ((3 + 1) * CharFact) * FattoreScreen2D
        ' Example: if CharFact × FattoreScreen2D = 2.5, the half-size is 10 and the window spans
        ' 20 view units on each axis around the projected point.
        R2S3D.MaxX3D = From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, cx - R2S3D.OrigineVista3D.x, cy - R2S3D.OrigineVista3D.y, cz - R2S3D.OrigineVista3D.z) + ((3 + 1) * CharFact) * FattoreScreen2D
        R2S3D.MinY3D = From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, cx - R2S3D.OrigineVista3D.x, cy - R2S3D.OrigineVista3D.y, cz - R2S3D.OrigineVista3D.z) - ((3 + 1) * CharFact) * FattoreScreen2D
        R2S3D.MaxY3D = From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, cx - R2S3D.OrigineVista3D.x, cy - R2S3D.OrigineVista3D.y, cz - R2S3D.OrigineVista3D.z) + ((3 + 1) * CharFact) * FattoreScreen2D

        ' The pixel scale is recomputed from the new extents and the 3D frame size. This must come
        ' after the four extents are set, or RealToScreen would keep the old zoom.
        R2S3D.FattoreScalaPixel(rito.FinX3D, rito.FinY3D)

    End Sub

    ''' <summary>
    ''' Outlines topographic point Snap_i with dotted gray lines: its symbol square and its text
    ''' box. When no buffer is passed, it draws into the shared 3D back buffer.
    ''' </summary>
    Friend Sub EvidenziaPuntoTopo3D(ByVal Snap_i As Integer, ByVal BufferGr As ExtendedGraphics)
        If IsNothing(BufferGr) Then BufferGr = GBuffers.BufferGraphic3D
        Dim mDoc As CubeDoc.CubeDocument = getActiveDocument()
        Dim mLayers As CubeDoc.CubeLayers = mDoc.GetLayers()
        Dim mPunti As CubeDoc.CubePuntiTopo = mDoc.GetPuntiTopo()
        Dim pen As Drawing.Pen
        Dim Points2D(4) As Point
        Dim pp As Integer
        Dim rect(4) As CubeDoc.Types.co2d
        Dim s1 As Double = Sin(R2S3D.AngOriz * PI / 200)
        Dim c1 As Double = Cos(R2S3D.AngOriz * PI / 200)
        Dim s2 As Double = Sin(R2S3D.AngVert * PI / 200)
        Dim c2 As Double = Cos(R2S3D.AngVert * PI / 200)
        pen = New Pen(Color.Gray)
        pen.Width = 1
        pen.DashStyle = Drawing2D.DashStyle.Dot
        Dim mPunto As CubeDoc.CubePuntoTopo = mPunti.PointByIndex(Snap_i)
        With mPunto
            ' The symbol is a square of side DimSimb centred on Pos and rotated by RotSimb. Its
            ' corners lie at DimSimb × 0.70710677 (half the diagonal) in the directions π/4, 3π/4,
            ' 5π/4 and 7π/4, and they are projected at the point's own z.
            If .DimSimb > 0 Then
                Points2D(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, .Pos.x - .DimSimb * 0.70710677F * Sin(PI / 4 + .RotSimb) - R2S3D.OrigineVista3D.x, .Pos.y - .DimSimb * 0.70710677F * Cos(PI / 4 + .RotSimb) - R2S3D.OrigineVista3D.y, .Pos.z - R2S3D.OrigineVista3D.z))
                Points2D(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, .Pos.x - .DimSimb * 0.70710677F * Sin(PI / 4 + .RotSimb) - R2S3D.OrigineVista3D.x, .Pos.y - .DimSimb * 0.70710677F * Cos(PI / 4 + .RotSimb) - R2S3D.OrigineVista3D.y, .Pos.z - R2S3D.OrigineVista3D.z))
                Points2D(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, .Pos.x - .DimSimb * 0.70710677F * Sin(PI / 4 * 3 + .RotSimb) - R2S3D.OrigineVista3D.x, .Pos.y - .DimSimb * 0.70710677F * Cos(PI / 4 * 3 + .RotSimb) - R2S3D.OrigineVista3D.y, .Pos.z - R2S3D.OrigineVista3D.z))
                Points2D(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, .Pos.x - .DimSimb * 0.70710677F * Sin(PI / 4 * 3 + .RotSimb) - R2S3D.OrigineVista3D.x, .Pos.y - .DimSimb * 0.70710677F * Cos(PI / 4 * 3 + .RotSimb) - R2S3D.OrigineVista3D.y, .Pos.z - R2S3D.OrigineVista3D.z))
                Points2D(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, .Pos.x - .DimSimb * 0.70710677F * Sin(PI / 4 * 5 + .RotSimb) - R2S3D.OrigineVista3D.x, .Pos.y - .DimSimb * 0.70710677F * Cos(PI / 4 * 5 + .RotSimb) - R2S3D.OrigineVista3D.y, .Pos.z - R2S3D.OrigineVista3D.z))
                Points2D(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, .Pos.x - .DimSimb * 0.70710677F * Sin(PI / 4 * 5 + .RotSimb) - R2S3D.OrigineVista3D.x, .Pos.y - .DimSimb * 0.70710677F * Cos(PI / 4 * 5 + .RotSimb) - R2S3D.OrigineVista3D.y, .Pos.z - R2S3D.OrigineVista3D.z))
                Points2D(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, .Pos.x - .DimSimb * 0.70710677F * Sin(PI / 4 * 7 + .RotSimb) - R2S3D.OrigineVista3D.x, .Pos.y - .DimSimb * 0.70710677F * Cos(PI / 4 * 7 + .RotSimb) - R2S3D.OrigineVista3D.y, .Pos.z - R2S3D.OrigineVista3D.z))
                Points2D(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, .Pos.x - .DimSimb * 0.70710677F * Sin(PI / 4 * 7 + .RotSimb) - R2S3D.OrigineVista3D.x, .Pos.y - .DimSimb * 0.70710677F * Cos(PI / 4 * 7 + .RotSimb) - R2S3D.OrigineVista3D.y, .Pos.z - R2S3D.OrigineVista3D.z))
                ' The fifth point repeats the first so that DrawLines closes the square.
                Points2D(4) = Points2D(0)
                BufferGr.DrawLines(pen, Points2D)
            End If
            ' When RettangoloTestoPuntoTopo returns True, it has filled rect(1)..rect(4) and
            ' rect(0) is unused. These corners go straight to RealToScreen with no From3Dto2D
            ' step, unlike the symbol corners above. The Points2D array is reused, with its slot 4
            ' set again to close the box.
            If rito.RettangoloTestoPuntoTopo(mPunto, rect, True) Then
                For pp = 1 To 4
                    Points2D(pp - 1).X = R2S3D.RealToScreenX3D(rect(pp).x)
                    Points2D(pp - 1).Y = R2S3D.RealToScreenY3D(rect(pp).y)
                Next
                Points2D(4) = Points2D(0)
                BufferGr.DrawLines(pen, Points2D)
            End If

        End With
        pen.Dispose()
    End Sub

#Region "    Modifiche 2013"

#End Region


End Class

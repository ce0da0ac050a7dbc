' Paints the overlays of the 2D plan view and runs the two-click command that sets print limits.
' Every drawing routine converts world coordinates to screen pixels through R2S2D, so its results
' follow the current pan and zoom. Most of them draw onto an ExtendedGraphics buffer passed in by
' the caller. DisegnaCursore2D instead paints straight onto the plan picture box, after first
' copying GBuffers.BufferBitmapPianta over it. LimitiStampa is called once per entered point and
' keeps its progress in rito.CmdIS.VarCmdS and CmdExternalData.P1Click between calls.
Imports CubeDoc
Imports CubeOfficeAppCore
Imports CubeDoc.Types
Imports AppShared
Imports AppSharedCS
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

Partial Public Class frm_CAD2D
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the grip markers of one entity into BufferGr, choosing which points to mark from
    ''' EntCad.EntityType. Each marker is an 8x8 square filled with the dark blue brush and outlined
    ''' in gray. Every marker takes 4 from the screen position so the square is centred on the
    ''' point: a vertex that maps to (100,50) gets a square from (96,46) to (104,54). Entity types
    ''' without a Case draw nothing.
    ''' </summary>
    Private Sub PuntiNotevoliEnt(ByVal EntCad As CubeDoc.Types.Disegno, ByVal BufferGr As ExtendedGraphics)
        Dim PennelloNota As New System.Drawing.SolidBrush(Color.FromArgb(255, 0, 0, 128))
        Dim PennaNota As New System.Drawing.Pen(Color.Gray)
        PennaNota.DashStyle = DashStyle.Solid
        Dim ScrX, ScrY As Single
        Dim BaricPoliline As co2d
        ' Vertex indices start at 1. For several types, VertexCoords(0) carries extra values such
        ' as an offset or a size rather than a point.
        Select Case EntCad.EntityType
            Case EntityTypeEnum.Line
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(2).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(2).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ' The third grip of a line sits at the midpoint of its two endpoints, averaged in
                ' world units before the conversion to screen pixels.
                ScrX = R2S2D.RealToScreenX((EntCad.VertexCoords(1).x + EntCad.VertexCoords(2).x) / 2) - 4
                ScrY = R2S2D.RealToScreenY((EntCad.VertexCoords(1).y + EntCad.VertexCoords(2).y) / 2) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
            ' Vertex 1 is the reference corner. Four more markers are placed at VertexCoords(2).x
            ' above, right of, below and left of it, so five markers are drawn in all.
            Case EntityTypeEnum.Rectangle
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y + EntCad.VertexCoords(2).x) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x + EntCad.VertexCoords(2).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y - EntCad.VertexCoords(2).x) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x - EntCad.VertexCoords(2).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
            ' Vertex 1 is the corner. The other three markers lie at distance VertexCoords(2).x
            ' from it, along azimuths VertexCoords(2).y + π/2, that angle plus VertexCoords(2).z,
            ' and that angle plus half of VertexCoords(2).z.
            Case EntityTypeEnum.Square
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ' Angles are applied with Sin on X and Cos on Y. With VertexCoords(2).y = 0 the
                ' azimuth is π/2, so the marker lands exactly VertexCoords(2).x to the right of
                ' the corner.
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x + EntCad.VertexCoords(2).x * System.Math.Sin(EntCad.VertexCoords(2).y + Math.PI / 2)) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y + EntCad.VertexCoords(2).x * System.Math.Cos(EntCad.VertexCoords(2).y + Math.PI / 2)) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x + EntCad.VertexCoords(2).x * System.Math.Sin(EntCad.VertexCoords(2).y + EntCad.VertexCoords(2).z + Math.PI / 2)) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y + EntCad.VertexCoords(2).x * System.Math.Cos(EntCad.VertexCoords(2).y + EntCad.VertexCoords(2).z + Math.PI / 2)) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x + EntCad.VertexCoords(2).x * System.Math.Sin(EntCad.VertexCoords(2).y + EntCad.VertexCoords(2).z / 2 + Math.PI / 2)) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y + EntCad.VertexCoords(2).x * System.Math.Cos(EntCad.VertexCoords(2).y + EntCad.VertexCoords(2).z / 2 + Math.PI / 2)) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
            Case EntityTypeEnum.Point
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
            ' Marks every vertex from 1 to Num and sums their coordinates so that one more marker
            ' can go at their average. For example, (0,0), (4,0) and (4,2) sum to (8,2), and
            ' dividing by 3 gives about (2.67, 0.67).
            Case EntityTypeEnum.Freehand, EntityTypeEnum.Polyline, EntityTypeEnum.Polygon
                For I1 As Integer = 1 To EntCad.Num
                    ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(I1).x) - 4
                    ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(I1).y) - 4
                    BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                    BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                    BaricPoliline.x = BaricPoliline.x + EntCad.VertexCoords(I1).x : BaricPoliline.y = BaricPoliline.y + EntCad.VertexCoords(I1).y
                Next
                BaricPoliline.x = BaricPoliline.x / EntCad.Num : BaricPoliline.y = BaricPoliline.y / EntCad.Num
                ScrX = R2S2D.RealToScreenX(BaricPoliline.x) - 4
                ScrY = R2S2D.RealToScreenY(BaricPoliline.y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
            ' Marks the first three vertices and adds a sixth marker at their average. The
            ' explicit three-term average on the next line sets the centroid coordinates that are
            ' used.
            Case EntityTypeEnum.CircleTangent
                For I1 As Integer = 1 To 3
                    ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(I1).x) - 4
                    ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(I1).y) - 4
                    BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                    BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                    BaricPoliline.x = BaricPoliline.x + EntCad.VertexCoords(I1).x : BaricPoliline.y = BaricPoliline.y + EntCad.VertexCoords(I1).y
                Next
                BaricPoliline.x = (EntCad.VertexCoords(1).x + EntCad.VertexCoords(2).x + EntCad.VertexCoords(3).x) / 3 : BaricPoliline.y = (EntCad.VertexCoords(1).y + EntCad.VertexCoords(2).y + EntCad.VertexCoords(3).y) / 3
                ScrX = R2S2D.RealToScreenX(BaricPoliline.x) - 4
                ScrY = R2S2D.RealToScreenY(BaricPoliline.y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
            ' Marks vertex 1 and a second point at half of VertexCoords(0).x from it, along
            ' azimuth VertexCoords(2).y + π/2.
            Case EntityTypeEnum.Ellipse
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x + EntCad.VertexCoords(0).x * 0.5 * System.Math.Sin(EntCad.VertexCoords(2).y + Math.PI / 2)) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y + EntCad.VertexCoords(0).x * 0.5 * System.Math.Cos(EntCad.VertexCoords(2).y + Math.PI / 2)) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
            ' Marks both endpoints and the midpoint of the chord between them. A fourth marker's
            ' position depends on the chord direction that ThpCAD.Azimut returns in Alfa.
            Case EntityTypeEnum.Arc
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(2).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(2).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ScrX = R2S2D.RealToScreenX((EntCad.VertexCoords(1).x + EntCad.VertexCoords(2).x) / 2) - 4
                ScrY = R2S2D.RealToScreenY((EntCad.VertexCoords(1).y + EntCad.VertexCoords(2).y) / 2) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                Dim Alfa As Double
                ThpCAD.Azimut(EntCad.VertexCoords(2).x - EntCad.VertexCoords(1).x, EntCad.VertexCoords(2).y - EntCad.VertexCoords(1).y, Alfa)
                ' When Alfa is in [0, π), the extra marker goes at vertex 2 shifted by
                ' VertexCoords(0). Otherwise it goes at vertex 1 shifted by minus VertexCoords(0).
                If Alfa >= 0 And Alfa < Math.PI Then
                    ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(2).x + EntCad.VertexCoords(0).x) - 4
                    ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(2).y + EntCad.VertexCoords(0).y) - 4
                Else
                    ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x - EntCad.VertexCoords(0).x) - 4
                    ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y - EntCad.VertexCoords(0).y) - 4
                End If
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
            ' Only vertices 1, 2, 7, 8 and 9 get markers. The vertices in between are not marked.
            Case EntityTypeEnum.ArcCircleCR
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(2).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(2).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(7).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(7).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(8).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(8).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(9).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(9).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
            ' Marks all vertices and their average, as the polyline case does. It then places one
            ' more marker, choosing its side from the direction of the last segment, between
            ' vertex Num-1 and vertex Num.
            Case EntityTypeEnum.MultiArcCircle
                For I1 As Integer = 1 To EntCad.Num
                    ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(I1).x) - 4
                    ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(I1).y) - 4
                    BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                    BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                    BaricPoliline.x = BaricPoliline.x + EntCad.VertexCoords(I1).x : BaricPoliline.y = BaricPoliline.y + EntCad.VertexCoords(I1).y
                Next
                BaricPoliline.x = BaricPoliline.x / EntCad.Num : BaricPoliline.y = BaricPoliline.y / EntCad.Num
                ScrX = R2S2D.RealToScreenX(BaricPoliline.x) - 4
                ScrY = R2S2D.RealToScreenY(BaricPoliline.y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                Dim Alfa As Double
                ' The direction is that of the last segment. A result in [0, π) puts the marker
                ' past the last vertex; any other result puts it before the first vertex.
                ThpCAD.Azimut(EntCad.VertexCoords(EntCad.Num).x - EntCad.VertexCoords(EntCad.Num - 1).x, EntCad.VertexCoords(EntCad.Num).y - EntCad.VertexCoords(EntCad.Num - 1).y, Alfa)
                If Alfa >= 0 And Alfa < Math.PI Then
                    ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(EntCad.Num).x + EntCad.VertexCoords(0).x) - 4
                    ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(EntCad.Num).y + EntCad.VertexCoords(0).y) - 4
                Else
                    ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x - EntCad.VertexCoords(0).x) - 4
                    ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y - EntCad.VertexCoords(0).y) - 4
                End If
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
            ' Only vertices 2 and 7 are marked for this type.
            Case EntityTypeEnum.MultiArcCircleCR
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(2).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(2).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(7).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(7).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
            ' Marks all vertices and their average, then adds a marker at vertex 1 shifted by
            ' VertexCoords(0), with no test of direction.
            Case EntityTypeEnum.MultiArcCircleSR
                For I1 As Integer = 1 To EntCad.Num
                    ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(I1).x) - 4
                    ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(I1).y) - 4
                    BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                    BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                    BaricPoliline.x = BaricPoliline.x + EntCad.VertexCoords(I1).x : BaricPoliline.y = BaricPoliline.y + EntCad.VertexCoords(I1).y
                Next
                BaricPoliline.x = BaricPoliline.x / EntCad.Num : BaricPoliline.y = BaricPoliline.y / EntCad.Num
                ScrX = R2S2D.RealToScreenX(BaricPoliline.x) - 4
                ScrY = R2S2D.RealToScreenY(BaricPoliline.y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
                ScrX = R2S2D.RealToScreenX(EntCad.VertexCoords(1).x + EntCad.VertexCoords(0).x) - 4
                ScrY = R2S2D.RealToScreenY(EntCad.VertexCoords(1).y + EntCad.VertexCoords(0).y) - 4
                BufferGr.FillRectangle(PennelloNota, ScrX, ScrY, 8, 8)
                BufferGr.DrawRectangle(PennaNota, ScrX, ScrY, 8, 8)
        End Select
        ' The brush and pen are created on every call, so they are released here once the markers
        ' are drawn.
        PennelloNota.Dispose() : PennaNota.Dispose()
    End Sub

    ''' <summary>
    ''' Draws every raster image whose layer is visible. When Fast is True and rito.ZoomRasON is
    ''' off, each image is drawn as a gray outline only, which avoids scaling the bitmaps. A raster
    ''' that throws while drawing is skipped, and the loop moves on to the next one.
    ''' </summary>
    Private Sub DisegnaRaster(ByVal BufferGraphic As ExtendedGraphics, ByVal Fast As Boolean)

        Dim EntRaster As Types.RasterImage
        Dim DatiLayer As Types.Layer
        Dim DatiDoc As CubeDocument = var_global.getActiveDocument()
        Dim CLayer As CubeLayers = DatiDoc.GetLayers()
        Dim CEntRaster As CubeEntRaster = DatiDoc.GetEntRaster
        Dim DestRect As Rectangle
        Dim pn As New Pen(Brushes.Gray)

        Dim redMat, greenMat, blueMat As Single
        Dim ca As ColorMatrix
        ' A single ImageAttributes is shared by all images. Each layer-tinted raster overwrites
        ' its colour matrix before drawing with it.
        Dim ia As New ImageAttributes

        For I1 As Integer = 1 To CEntRaster.GetCount()
            EntRaster = CEntRaster.EntRasterByIndex(I1)
            ' Rasters with layer index 0 or lower are never drawn.
            If EntRaster.Layer > 0 Then
                DatiLayer = CLayer.LayerByIndex(EntRaster.Layer)
                If DatiLayer.Visibile = True Then
                    Try
                        ' Origine is the lower-left corner in world units. Screen Y grows
                        ' downward, so the top edge of the rectangle comes from Origine.y plus the
                        ' scaled bitmap height. For example, a 100-pixel-high bitmap with
                        ' FattScalaY 0.5 at Origine.y 20 has its top edge at world y 70.
                        DestRect.X = R2S2D.RealToScreenX(EntRaster.Origine.x)
                        DestRect.Y = R2S2D.RealToScreenY(EntRaster.Origine.y + EntRaster.Bmp.Height * EntRaster.FattScalaY)
                        ' The size runs from bitmap pixels to world units through FattScala and
                        ' then to screen pixels through R2S2D.FattScreen.
                        DestRect.Width = EntRaster.Bmp.Width * EntRaster.FattScalaX * R2S2D.FattScreen
                        DestRect.Height = EntRaster.Bmp.Height * EntRaster.FattScalaY * R2S2D.FattScreen
                        If Fast = False Or rito.ZoomRasON Then
                            ' The colour matrix is the identity with a translation row that adds
                            ' the layer colour, scaled to 0..1, to every pixel. A layer colour of
                            ' (255,0,0) adds 1 to red, which pushes the red channel of every pixel
                            ' to its maximum and leaves green and blue as they were.
                            If EntRaster.PaletteByLayer Then
                                redMat = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(DatiLayer.Colore).R / 255
                                greenMat = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(DatiLayer.Colore).G / 255
                                blueMat = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(DatiLayer.Colore).B / 255
                                ca = New ColorMatrix(New Single()() {New Single() {1, 0, 0, 0, 0}, New Single() {0, 1, 0, 0, 0}, New Single() {0, 0, 1, 0, 0}, New Single() {0, 0, 0, 1, 0}, New Single() {redMat, greenMat, blueMat, 0, 1}})
                                ia.SetColorMatrix(ca)
                                BufferGraphic.DrawImage(EntRaster.Bmp, DestRect, 0, 0, EntRaster.Bmp.Width, EntRaster.Bmp.Height, GraphicsUnit.Pixel, ia)
                            Else
                                BufferGraphic.DrawImage(EntRaster.Bmp, DestRect, 0, 0, EntRaster.Bmp.Width, EntRaster.Bmp.Height, GraphicsUnit.Pixel)
                            End If
                        Else
                            BufferGraphic.DrawRectangle(pn, DestRect)
                        End If
                        ' The outline is drawn over the image whenever rito.RasterBordo is set, in
                        ' both the full and the fast mode.
                        If rito.RasterBordo Then
                            BufferGraphic.DrawRectangle(pn, DestRect)
                        End If
                    Catch exOme As OutOfMemoryException
                        MessageBox.Show(MsgLoader.GetMsg(489), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Catch ex As Exception
                    End Try
                End If
            End If
        Next
        ia.Dispose()
        pn.Dispose()

    End Sub

    'Operazione di disegno del cursore su un buffer 
    'e trasferimento finale su schermo
    Friend Sub DisegnaCursore2D(ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double, ByVal csx As Integer, ByVal csy As Integer, ByVal PosSnap As co3d, ByVal ValTipoSnap As Short)

        Dim X1, Y1 As Single, X2, Y2 As Single, DimC As Integer
        Dim AngCurs As Double
        Dim sinC, cosC As Double
        Dim Pt3D As co3d

        ' The cursor arm length is 70% of the larger side of the picture box, scaled by the
        ' DimCursore percentage. For example, an 800x600 box with DimCursore 50 gives 800 × 0.7 ×
        ' 50 / 100 = 280 pixels.
        DimC = CInt(System.Math.Max(PicCADPianta.Width, PicCADPianta.Height) * 0.7 * rito.DimCursore / 100)

        ' Turns the screen cursor position into a 3D point through the 3D window's projection at
        ' the current elevation. Only Pt3D.x and Pt3D.y are used afterwards.
        rito.mCAD3DWindow.From2Dto3D(rito.mCAD3DWindow.R2S3D.DistPtoVis, s1, s2, c1, c2,
                                    rito.mCAD3DWindow.R2S3D.ScreenToRealX3D(csx),
                                    rito.mCAD3DWindow.R2S3D.ScreenToRealY3D(csy), rito.Elevazione, Pt3D.x, Pt3D.y, Pt3D.z)

        Dim BufferGr As ExtendedGraphics = Nothing
        Try

            ' The cursor is painted straight onto the control. Copying the back buffer first
            ' erases the previous cursor, so the buffer must already hold the finished plan.
            BufferGr = New ExtendedGraphics(PicCADPianta.CreateGraphics)
            BufferGr.DrawImage(GBuffers.BufferBitmapPianta, 0, 0)

            ' Both axes are turned by the drawing rotation rito.RotazAssi. Each axis is drawn as
            ' two half-lines of length DimC, one each side of the point.
            AngCurs = rito.RotazAssi
            sinC = System.Math.Sin(AngCurs)
            cosC = System.Math.Cos(AngCurs)

            X1 = R2S2D.RealToScreenX(Pt3D.x) : Y1 = R2S2D.RealToScreenY(Pt3D.y)
            X2 = Convert.ToSingle(X1 + DimC * sinC) : Y2 = Convert.ToSingle(Y1 + DimC * cosC)
            BufferGr.DrawLine(Pens.Red, X1, Y1, X2, Y2)
            X2 = Convert.ToSingle(X1 - DimC * sinC) : Y2 = Convert.ToSingle(Y1 - DimC * cosC)
            BufferGr.DrawLine(Pens.Red, X1, Y1, X2, Y2)
            ' Adding π/2 gives the perpendicular axis, which is drawn in green.
            sinC = System.Math.Sin(AngCurs + Math.PI / 2) : cosC = System.Math.Cos(AngCurs + Math.PI / 2)
            X2 = Convert.ToSingle(X1 + DimC * sinC) : Y2 = Convert.ToSingle(Y1 + DimC * cosC)
            BufferGr.DrawLine(Pens.Green, X1, Y1, X2, Y2)
            X2 = Convert.ToSingle(X1 - DimC * sinC) : Y2 = Convert.ToSingle(Y1 - DimC * cosC)
            BufferGr.DrawLine(Pens.Green, X1, Y1, X2, Y2)

            ' The snap symbol is drawn only when a snap type is given, a command step or grip mode
            ' is active, and rito.SiSimboloOsnap is on.
            If ValTipoSnap > 0 And (rito.CmdIS.VarCmdS > 0 Or rito.TipoGrips > 0) AndAlso rito.SiSimboloOsnap Then
                DisegnaSimboloSnap(ValTipoSnap, PosSnap.x, PosSnap.y, BufferGr)
            End If

        Catch ex As Exception
        Finally
            If Not (IsNothing(BufferGr)) Then
                BufferGr.Dispose()
            End If
        End Try

    End Sub

    'Disegna il testo con il valore dell'area (poligoni)
    Friend Sub DisegnaTestoValoreArea(ByVal idPoli As Integer, ByVal BufferGraphic As ExtendedGraphics)

        ' Draws only when the active window is the floor plan, because idPoli indexes the plan
        ' entities of the active document.
        If rito.getActiveWindow = AppWindowIDs.ActiveWindowEnum.wFloor Then
            Dim L As Disegno = var_global.getActiveDocument.GetEntDisPianta.EntDisPiantaByIndex(idPoli)
            Dim FontAreaTestoArea As New Font("Arial", 12, FontStyle.Regular)
            Dim BaricPoliline As co2d
            rito.BaricPoliline(L, BaricPoliline.x, BaricPoliline.y)

            ' The value shown is VertexCoords(0).x with two decimals. It is drawn in orange, with
            ' the text's top-left corner at the barycenter that rito.BaricPoliline computed.
            BufferGraphic.DrawString(NumFormat.MyOutFormat(L.VertexCoords(0).x, "0.00"), FontAreaTestoArea, Brushes.Orange, R2S2D.RealToScreenX(BaricPoliline.x), R2S2D.RealToScreenY(BaricPoliline.y))
            FontAreaTestoArea.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Handles one entered point for the print-limits command, as a two-step state machine on
    ''' rito.CmdIS.VarCmdS. Step 1 stores the first corner. Step 2 takes the opposite corner, sets
    ''' the R2S2D viewport limits and opens the print dialog. A string that EstraiCoordinate cannot
    ''' parse leaves the step unchanged.
    ''' </summary>
    Friend Sub LimitiStampa(ByVal StriCmd As String)

        Dim ActWin As AppWindowIDs.ActiveWindowEnum = rito.getActiveWindow
        Dim Pt1 As co3d, TipoPto As Short
        With rito.CmdIS

            If .VarCmdS = 1 Then

                If rito.EstraiCoordinate(StriCmd, Pt1, TipoPto) Then

                    ' Stores the first corner for step 2, moves to step 2 and shows the next
                    ' prompt.
                    CmdExternalData.P1Click = Pt1 : .VarCmdS = 2 : rito.LblIstruz.Text = MsgLoader.GetMsg(431)

                End If

            ElseIf .VarCmdS = 2 Then

                If rito.EstraiCoordinate(StriCmd, Pt1, TipoPto) Then

                    ' ControlloDirezione is called with the two points only when EstraiCoordinate
                    ' set TipoPto to 0.
                    If TipoPto = 0 Then
                        ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, Pt1.x, Pt1.y, Pt1.z, 0)
                    End If
                    ' When the two corners coincide, a warning is shown and VarCmdS stays at 2, so
                    ' the next point is taken again as the second corner.
                    If ThpCAD.PuntiCoincidenti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, Pt1.x, Pt1.y) = True Then
                        MessageBox.Show(MsgLoader.GetMsg(490), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        ' Orders the corners into minimum and maximum. For example, P1 (10,5) and
                        ' Pt1 (2,8) give X from 2 to 10 and Y from 5 to 8.
                        If Pt1.x < CmdExternalData.P1Click.x Then R2S2D.vwpMinX = Pt1.x : R2S2D.vwpMaxX = CmdExternalData.P1Click.x Else R2S2D.vwpMaxX = Pt1.x : R2S2D.vwpMinX = CmdExternalData.P1Click.x
                        If Pt1.y < CmdExternalData.P1Click.y Then R2S2D.vwpMinY = Pt1.y : R2S2D.vwpMaxY = CmdExternalData.P1Click.y Else R2S2D.vwpMaxY = Pt1.y : R2S2D.vwpMinY = CmdExternalData.P1Click.y

                        ' Ends the command and clears the command line, grip mode and the stored
                        ' selection id before the print dialog opens.
                        .Reset() : rito.LblIstruz.Text = MsgLoader.GetMsg(124)
                        rito.RigaComando.Text = ""
                        rito.TipoGrips = 0 : rito.MemIdSel = 0
                        Dim frm_stampa As frm_stampa = Nothing
                        ' Reuses the kept-alive print form if one exists. Otherwise a new form is
                        ' built for the active window.
                        If Not IsNothing(CubeOfficeAppCore.frm_stampa.keepAliveFrmStampa) Then
                            frm_stampa = CubeOfficeAppCore.frm_stampa.keepAliveFrmStampa
                        Else
                            frm_stampa = New CubeOfficeAppCore.frm_stampa(ActWin)
                        End If

                        ' The fields are filled from the R2S2D limits just set, with
                        ' var_global.dec_coord decimals.
                        frm_stampa.txt_maxX.Text = NumFormat.MyOutFormat(R2S2D.vwpMaxX, var_global.dec_coord)
                        frm_stampa.txt_minX.Text = NumFormat.MyOutFormat(R2S2D.vwpMinX, var_global.dec_coord)
                        frm_stampa.txt_maxY.Text = NumFormat.MyOutFormat(R2S2D.vwpMaxY, var_global.dec_coord)
                        frm_stampa.txt_minY.Text = NumFormat.MyOutFormat(R2S2D.vwpMinY, var_global.dec_coord)

                        frm_stampa.ShowDialog()
                        ' keepAliveFrmStampa is read again after the modal dialog closes. The form
                        ' is closed and disposed only when that field is Nothing, so a form kept
                        ' alive is not destroyed.
                        If IsNothing(CubeOfficeAppCore.frm_stampa.keepAliveFrmStampa) Then
                            frm_stampa.Close() : frm_stampa.Dispose()
                        End If
                    End If
                End If
            End If

        End With

    End Sub

End Class

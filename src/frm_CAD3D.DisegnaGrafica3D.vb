' Renders the 3D CAD view of the active document into an off-screen graphics buffer, then
' optionally copies it to the picture box. The Graf3D helper draws the background layers first.
' Every drawing entity is then projected through From3Dto2DX/Y and R2S3D.RealToScreenX3D/Y3D and
' drawn according to its EntityType. When a shading button is checked, triangle entities are
' collected, sorted by distance and painted back to front after the entity loop. Command overlays,
' topographic points with labels, contours, the late grid and the axes icon follow.
' Me.rito.ElemVista carries state between calls: a full redraw counts the entities it draws, and a
' fast redraw uses that count to skip entities.
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class frm_CAD3D
    Inherits AppSharedCS.STX_ControlBehavior_Form

    ''' <summary>
    ''' Draws the whole 3D view into BufferGraphic. When BufferGraphic is Nothing,
    ''' GBuffers.BufferGraphic3D is used instead. Fast thins out the entity loop and keeps the
    ''' visible-entity counter unchanged. NoVideo skips the final copy of GBuffers.BufferBitmap3D to
    ''' PicCAD3D, so the caller can compose the buffer without showing it. R2S3D must already hold
    ''' the current view, because every projection in this method reads its angles, origin and
    ''' scale.
    ''' </summary>
    Friend Sub DisegnaGrafica3D(ByVal BufferGraphic As CubeOfficeAppCore.ExtendedGraphics, ByVal Fast As Boolean, ByVal NoVideo As Boolean)

        ' A hidden form returns before clearing anything, so the buffer and the picture box keep
        ' whatever was drawn last.
        If Me.Visible = False Then Exit Sub
        ' The fallback buffer is only tried once; if it is also missing there is nothing to draw
        ' on and the method ends.
        If IsNothing(BufferGraphic) Then
            BufferGraphic = GBuffers.BufferGraphic3D
            If IsNothing(BufferGraphic) Then Exit Sub
        End If

        ' Read once so that the error handler's TrovaMaxMin call and the panoramic-view check at
        ' the end both use the window that was active when drawing began.
        Dim ActiveWindow As CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum = Me.rito.getActiveWindow

        Dim Layers As CubeDoc.CubeLayers
        Dim PuntiTopo As CubeDoc.CubePuntiTopo
        Dim LineTable As CubeDoc.CubeLineTable
        Dim EntDisPianta As CubeDoc.CubeEntDisPianta
        Dim DEMs As CubeDoc.CubeDEMs
        Dim PointClouds As CubeDoc.CubePointClouds
        Dim Mappe As CubeDoc.CubeMappeTerreno

        ' A zero or negative picture size ends the call before any pen, brush, font or path is
        ' created, so nothing needs disposing on this path.
        If PicCAD3D.Size.Width <= 0 Or PicCAD3D.Size.Height <= 0 Then Exit Sub
        If IsNothing(BufferGraphic) Then BufferGraphic = GBuffers.BufferGraphic3D

        ' Each collection is fetched once from the active document and used for the whole redraw;
        ' GetCount on them decides which background layers and loops run.
        Dim doc As CubeDoc.CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument

        Layers = doc.GetLayers
        PuntiTopo = doc.GetPuntiTopo
        LineTable = doc.GetLineTable
        EntDisPianta = doc.GetEntDisPianta
        DEMs = doc.GetDEMs
        PointClouds = doc.GetPointClouds
        Mappe = doc.GetMappeTerreno

        Dim Liv As Integer
        Dim I As Integer

        Dim VetScr() As PointF
        Dim RilPt(2) As PointF
        Dim Linea As Pen
        Dim LineaAss As Pen
        Dim LineaAss2 As Pen
        Dim BrushLinea As SolidBrush
        ' Starting label font; it is disposed and rebuilt at size PtDimEtic before the topographic
        ' point loop, and rebuilt again per point when a scaled label is drawn.
        Dim FontEtic As Font = New Font("Arial", 10, FontStyle.Regular)
        Dim EtichettaTrasf As String
        Dim NumLayerEnt As Integer
        Dim NumPuntiTopo As Integer
        ' BufferPath1 is reset and refilled for each type 7 segment entity; both paths are also
        ' reset in the out-of-memory handler so a half-built path is not carried into the next
        ' entity.
        Dim BufferPath1 As New Drawing2D.GraphicsPath
        Dim BufferPath2 As New Drawing2D.GraphicsPath
        Dim FontUnitScale As Single
        ' Shared fill brush: its colour is reassigned for translucent triangle fills, for the
        ' filled end markers of types 11, 13 and 15, and for every shaded triangle.
        Dim FillBrush As New SolidBrush(Color.FromArgb(64, Color.White))
        ' Style of the pen last built by MakePenBrush, compared with each entity's resolved Sp,
        ' ColLin and TipoLin so the pen and brush are rebuilt only when thickness, colour or line
        ' type change.
        Dim CurSp, CurColLin, CurTipoLin As Short
        ' Sp, ColLin and TipoLin are resolved per entity from the entity or its layer; Tipo_ent is
        ' passed to MakePenBrush and then used to look up the line type in LineTable.
        Dim Sp, ColLin, TipoLin, Tipo_ent As Short
        Dim VidX1, VidY1, VidX2, VidY2 As Single
        Dim Ang As Double
        Dim CosAngOriz, SinAngOriz, CosAngVert, SinAngVert As Double
        ' Passed to From3Dto2DX/Y and DrawFieldbookSchemaLines3D in the places of s1, s2, c1, c2.
        CosAngOriz = Sin(R2S3D.AngOriz * PI / 200)
        SinAngOriz = Sin(R2S3D.AngVert * PI / 200)
        CosAngVert = Cos(R2S3D.AngOriz * PI / 200)
        SinAngVert = Cos(R2S3D.AngVert * PI / 200)
        Dim NumV As Integer
        Dim MidPoint As CubeDoc.Types.co2d
        Dim MarkerFact As Integer
        Dim Dimens As SizeF
        Dim ColorTxt As Short

        Dim StatoSuperficie As Boolean

        ' Parallel arrays for the shading pass, both used from index 1; index 0 is left empty so
        ' PunVettNTr can serve as both the count and the last filled index.
        Dim TriangleList() As CubeDoc.Types.Tri3D
        Dim DistList() As Single
        Dim PunVettNTr As Integer
        Dim pos As CubeDoc.Types.co3d
        ' u1, u2 and u3 receive the plane coefficients from Piano3Pti; L normalises the normal
        ' vector built from u1 and u2; dist holds the shading value of each triangle.
        Dim u1, u2, u3, L, dist As Double
        Dim indfill As Short
        ' Step of the entity loop: 1 draws every entity, larger values draw one entity in every
        ' DimZoom during fast redraws.
        Dim DimZoom As Short

        ' Built per call from the current view origin, angles, viewing distance, scale and drawing
        ' area. It draws the grid, raster, point clouds, DEMs, terrain maps, selection grips,
        ' contours and axes icon.
        Dim GA As CubeOfficeAppCore.Graf3D = New CubeOfficeAppCore.Graf3D(R2S3D.OrigineVista3D.x, R2S3D.OrigineVista3D.y, R2S3D.OrigineVista3D.z, R2S3D.AngOriz, R2S3D.AngVert, _
                                                        R2S3D.DistPtoVis, R2S3D.FattScreen3D, Me.rito.FinX3D, Me.rito.FinY3D, R2S3D.MinX3D, R2S3D.MinY3D)

        Dim ColorArraysR() As Color
        Dim ColorArraysG() As Color
        Dim ColorArraysB() As Color
        Dim ColorArraysRG() As Color
        Dim ColorArraysGB() As Color
        Dim ColorArraysRB() As Color
        Dim ColorArraysRGB() As Color

        ' Single-element arrays keep every table valid for Erase and indexing when shading is off;
        ' they are replaced with 257-entry tables only when a shading button is checked.
        ReDim ColorArraysR(0)
        ReDim ColorArraysG(0)
        ReDim ColorArraysB(0)
        ReDim ColorArraysRG(0)
        ReDim ColorArraysGB(0)
        ReDim ColorArraysRB(0)
        ReDim ColorArraysRGB(0)

        Dim cmdState As CubeOfficeAppCore.CmdInputState.CmdInputStateHolder = Me.rito.CmdIS

        ' Each of the seven gradient tables gets 257 entries from CreateGradateColors. The shading
        ' pass clamps its index to 1..256, so entry 0 is never read.
        If Me.btnOmbre3D.Checked Or Me.btnOmbreBordo3D.Checked Then
            ReDim ColorArraysR(256)
            ReDim ColorArraysG(256)
            ReDim ColorArraysB(256)
            ReDim ColorArraysRG(256)
            ReDim ColorArraysGB(256)
            ReDim ColorArraysRB(256)
            ReDim ColorArraysRGB(256)
            CubeOfficeAppCore.ColoriMappeTerr.CreateGradateColors(ColorArraysR, 25, 0, 0, 250, 0, 0)
            CubeOfficeAppCore.ColoriMappeTerr.CreateGradateColors(ColorArraysG, 25, 25, 0, 250, 250, 0)
            CubeOfficeAppCore.ColoriMappeTerr.CreateGradateColors(ColorArraysB, 0, 25, 0, 0, 250, 0)
            CubeOfficeAppCore.ColoriMappeTerr.CreateGradateColors(ColorArraysRG, 0, 25, 25, 0, 250, 250)
            CubeOfficeAppCore.ColoriMappeTerr.CreateGradateColors(ColorArraysGB, 0, 0, 25, 0, 0, 250)
            CubeOfficeAppCore.ColoriMappeTerr.CreateGradateColors(ColorArraysRB, 25, 0, 25, 250, 0, 250)
            CubeOfficeAppCore.ColoriMappeTerr.CreateGradateColors(ColorArraysRGB, 30, 30, 30, 250, 250, 250)
        End If

        ' The clip rectangle equals the drawing area FinX3D by FinY3D, so nothing drawn later
        ' spills past it even when projected points fall outside.
        BufferGraphic.SetClipRegion(New Region(New Rectangle(0, 0, Me.rito.FinX3D, Me.rito.FinY3D)))

        ' The buffer is cleared to the picture box background. LineaAss2 is set to this same
        ' colour below, which is what makes the selection overlay work.
        BufferGraphic.Clear(Me.PicCAD3D.BackColor)
        ' Number of line types in the table, passed to every MakePenBrush call.
        NumLayerEnt = LineTable.GetCount

        LineaAss2 = New Pen(Drawing.Color.Gray)
        LineaAss2.Width = 1
        LineaAss2.DashStyle = Drawing2D.DashStyle.Solid

        LineaAss = New Pen(Drawing.Color.Gray)
        LineaAss.Width = 1
        LineaAss.DashStyle = Drawing2D.DashStyle.Dot
        '----------------------------------------------------------
        Linea = New Pen(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(6))
        BrushLinea = New SolidBrush(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(6))

        Linea.Width = 1

        Dim PosRay As CubeDoc.Types.co3d
        Dim VetN As CubeDoc.Types.co3d
        Dim VetRay As CubeDoc.Types.co3d
        ' Viewer position relative to the view origin: x = DistPtoVis * sin(horizontal), y =
        ' -DistPtoVis * cos(horizontal), z = DistPtoVis * cos(vertical). It is used only to
        ' compute the triangle distances that order the shading pass.
        With PosRay
            .x = R2S3D.DistPtoVis * CosAngOriz
            .y = -R2S3D.DistPtoVis * CosAngVert
            .z = R2S3D.DistPtoVis * SinAngVert
        End With
        ReDim TriangleList(0)
        ReDim DistList(0)
        ' Start values lie far outside any normalised dot product, so the first shaded triangle
        ' sets both bounds; afterwards they give the range that FillFact spreads over the 256
        ' colour steps.
        Dim DistMax As Double = -1000000000000000000000000000000.0
        Dim DistMin As Double = 1000000000000000000000000000000.0
        ' With the light direction fixed at (0, 1, 0), the dot product with a unit normal is just
        ' the normal's y component.
        With VetRay
            .x = 0
            .y = 1
            .z = 0
        End With

        ' The grid goes behind the entities when AngVert is 100 or less (a quarter turn). At
        ' steeper angles it is drawn after the points and contours instead (see the call with last
        ' argument 1), so it sits on top.
        If Me.btnGrid3D.Checked And R2S3D.AngVert <= 100 Then
            GA.DisegnaGriglia(R2S3D.MinX_V3D, R2S3D.MaxX_V3D, _
                                  R2S3D.MinY_V3D, R2S3D.MaxY_V3D, R2S3D.MinZ_V3D, R2S3D.MaxZ_V3D, BufferGraphic, 0)
        End If

        ' The raster goes in before any vector data so that entities and points are painted over
        ' it.
        If Me.rito.Ras3D_ON Then
            GA.DisegnaRaster3D(BufferGraphic, Fast, Me.rito.ZoomRasON, Me.rito.RasterBordo, Me.rito.Elevazione)
        End If

        ' LineaAss2 becomes a 5 pixel dashed pen in the background colour. Drawn over a selected
        ' entity, it cuts gaps into the entity's own stroke and marks it as selected without a
        ' second colour.
        LineaAss2.Color = Me.PicCAD3D.BackColor
        LineaAss2.Width = 5
        LineaAss2.DashStyle = DashStyle.Dash

        'It draws Schema GPS when LibrettoEsec is on
        If Me.rito.mSchemaLibretto.schemaLibrettoOn Then
            ' The fieldbook link lists are rebuilt on every redraw before their counts are read,
            ' so edits to the survey data show up without a separate refresh.
            Me.rito.CostruisceLineeLibretto()
            ' VB's And evaluates both operands, so the visibility flag is read even when the list
            ' is empty.
            If Me.rito.mSchemaLibretto.LineeSchemaLibrettoGPS.Count > 0 And Me.rito.mSchemaLibretto.variabiliSchemaLibretto.visualizzaCollegamentiGPS Then
                DrawFieldbookSchemaLines3D(BufferGraphic, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, Me.rito.mSchemaLibretto.LineeSchemaLibrettoGPS)
            End If

            If Me.rito.mSchemaLibretto.LineeSchemaLibrettoTPS.Count > 0 And Me.rito.mSchemaLibretto.variabiliSchemaLibretto.visualizzaCollegamentiPolare Then
                DrawFieldbookSchemaLines3D(BufferGraphic, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, Me.rito.mSchemaLibretto.LineeSchemaLibrettoTPS)
            End If
        End If

        ' Point clouds, DEMs and terrain maps are drawn before the entities so vector geometry
        ' stays on top; each one is skipped when its collection is empty.
        If PointClouds.GetCount > 0 Then
            GA.DisegnaPointClouds3D(BufferGraphic, BrushLinea, Fast)
        End If

        If DEMs.GetCount > 0 Then
            GA.DisegnaDEM3D(R2S3D, BufferGraphic, BrushLinea, Fast)
        End If

        ' Terrain maps also need their layer to be visible; the other background layers have no
        ' layer test here.
        If Mappe.GetCount > 0 And Layers.IsLayerVisible(Mappe.GetLayer) Then
            GA.DisegnaMappaDTM(R2S3D.MinX_V3D, R2S3D.MaxX_V3D, R2S3D.MinY_V3D, R2S3D.MaxY_V3D, BrushLinea, BufferGraphic)
        End If

        ' Upper bound of the entity loop; entities are indexed from 1 to NumV.
        NumV = EntDisPianta.GetCount

        ' At most one triangle can be stored per entity, so sizing both arrays to NumV guarantees
        ' that PunVettNTr never runs past the end.
        If Me.btnOmbre3D.Checked Or Me.btnOmbreBordo3D.Checked Then
            ReDim TriangleList(NumV)
            ReDim DistList(NumV)
            PunVettNTr = 0
        End If

        ' The step grows with the number of entities drawn in the last full redraw. For example,
        ' ElemVista 150000 falls in the 100001 to 200000 band, giving DimZoom 4, so the loop
        ' visits entities 1, 5, 9 and so on. Exactly 50000 still gives 1, and 50001 gives 2.
        If Fast Then
            If Me.rito.ElemVista <= 50000 Then
                DimZoom = 1
            Else
                If Me.rito.ElemVista > 50000 And Me.rito.ElemVista <= 100000 Then
                    DimZoom = 2
                Else
                    If Me.rito.ElemVista > 100000 And Me.rito.ElemVista <= 200000 Then
                        DimZoom = 4
                    Else
                        If Me.rito.ElemVista > 200000 And Me.rito.ElemVista <= 400000 Then
                            DimZoom = 8
                        Else
                            If Me.rito.ElemVista > 400000 And Me.rito.ElemVista <= 800000 Then
                                DimZoom = 12
                            Else
                                If Me.rito.ElemVista > 800000 And Me.rito.ElemVista <= 1200000 Then
                                    DimZoom = 20
                                Else
                                    If Me.rito.ElemVista > 1200000 And Me.rito.ElemVista <= 2400000 Then
                                        DimZoom = 40
                                    Else
                                        If Me.rito.ElemVista > 2400000 Then
                                            DimZoom = 60
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Else
            DimZoom = 1
        End If
        ' Only a full redraw resets the counter; each branch below then adds one per entity it
        ' actually draws. Fast redraws neither reset nor add, so they keep using the count from
        ' the last full redraw.
        If Not Fast Then Me.rito.ElemVista = 0

        ' The style caches start at -2 so the first drawn entity rebuilds the pen and brush unless
        ' its resolved values are also -2; ColorTxt plays the same role for the colour of filled
        ' shapes.
        CurSp = -2
        CurColLin = -2
        CurTipoLin = -2
        ColorTxt = -2

        For I = 1 To NumV Step DimZoom

            Dim Entity As CubeDoc.Types.Disegno = EntDisPianta.EntDisPiantaByIndex(I)
            ' Entity.Layer is used as an index into the layer table, so every entity's layer index
            ' must exist there.
            Dim Entity_Layer As CubeDoc.Types.Layer = Layers.LayerByIndex(Entity.Layer)

            ' Entities on hidden layers and entities of type 0 are skipped before any style work
            ' or projection.
            If Not Entity_Layer.Visibile Or Entity.EntityType = 0 Then Continue For

            'Give the line type and visibility
            If Me.rito.SpessoriVideo Then
                If Entity.Spessore = -1 Then
                    Sp = Entity_Layer.Spessore
                Else
                    Sp = Entity.Spessore
                End If
            Else
                Sp = 1
            End If

            ' A colour of -1 means the layer colour is used; any other value is an index into the
            ' global colour table.
            If Entity.Colore = -1 Then
                ColLin = Entity_Layer.Colore
            Else
                ColLin = Entity.Colore
            End If

            ' A line type of -1 likewise takes the layer's line type. Type 7 entities read
            ' Entity.TipoLin directly below, where -1 has its own meaning.
            If Entity.TipoLin = -1 Then
                TipoLin = Entity_Layer.Tipo_linea
            Else
                TipoLin = Entity.TipoLin
            End If

            ' Each entity is drawn inside its own Try, so a failure in one entity does not stop
            ' the rest of the loop.
            Try

            Select Case Entity.EntityType

                ' Type 1: a single segment from vertex 1 to vertex 2.
                Case 1

                    ' Projection pipeline used throughout: subtract the view origin, project with
                    ' From3Dto2DX/Y using the viewing distance and the four trigonometric values,
                    ' then convert to pixels with RealToScreenX3D/Y3D.
                    VidX1 = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                    VidY1 = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                    VidX2 = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(2).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(2).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(2).z - R2S3D.OrigineVista3D.z))
                    VidY2 = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(2).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(2).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(2).z - R2S3D.OrigineVista3D.z))

                    'If nella schermata disegna
                    If Not OutOfScreen3D(VidX1, VidY1, VidX2, VidY2, True) Then

                        'Update counter for fast screen
                        If Not Fast Then Me.rito.ElemVista = Me.rito.ElemVista + 1

                        ' MakePenBrush runs only when one of the three style values differs from
                        ' the cached ones, which avoids rebuilding pens for runs of same-styled
                        ' entities.
                        If CurSp <> Sp Or CurColLin <> ColLin Or CurTipoLin <> TipoLin Then
                            Me.rito.mCAD2DWindow.MakePenBrush(Linea, BrushLinea, Entity, NumLayerEnt, Tipo_ent, CurSp, CurColLin, CurTipoLin)
                        End If
                        ' Line types without MultiCaps are drawn as one plain stroke; the others
                        ' repeat a pattern motif along the segment.
                        If LineTable.LineTypeByIndex(Tipo_ent).MultiCaps = False Then
                            BufferGraphic.DrawLine(Linea, VidX1, VidY1, VidX2, VidY2)
                        Else
                            ' DX and DY are taken in projection units, before RealToScreen, so the
                            ' motif spacing below is in those units too rather than in pixels.
                            Dim DX, DY, RADI, SP2, stepx As Double
                            DX = From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                           Entity.VertexCoords(2).x - R2S3D.OrigineVista3D.x, _
                                                           Entity.VertexCoords(2).y - R2S3D.OrigineVista3D.y, _
                                                           Entity.VertexCoords(2).z - R2S3D.OrigineVista3D.z) - _
                                        From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                           Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x, _
                                                           Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y, _
                                                           Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                            DY = From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                           Entity.VertexCoords(2).x - R2S3D.OrigineVista3D.x, _
                                                           Entity.VertexCoords(2).y - R2S3D.OrigineVista3D.y, _
                                                           Entity.VertexCoords(2).z - R2S3D.OrigineVista3D.z) - _
                                        From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                           Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x, _
                                                           Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y, _
                                                           Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                            ' Azimut turns the projected direction into an angle; the loop below
                            ' moves along the segment with Sin(Ang) on x and Cos(Ang) on y.
                            CubeOfficeAppCore.ThpCAD.Azimut(DX, DY, Ang)
                            ' The last motif position stops one scale length before the end. For
                            ' example, a projected length of 10 with LineTypeScale 2 gives RADI 8
                            ' and motifs at 0, 2, 4, 6 and 8. With a positive scale, a segment
                            ' shorter than one scale gives a negative RADI and draws no motif.
                            RADI = System.Math.Sqrt(DX * DX + DY * DY) - Entity_Layer.LineTypeScale
                            SP2 = Entity_Layer.LineTypeScale
                            ' Each motif position is the start point plus stepx along the
                            ' segment's direction; DisegnaMotivoLinea receives it in projection
                            ' units together with the angle.
                            For stepx = 0 To RADI Step SP2
                                MidPoint.x = From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                               Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x, _
                                                               Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y, _
                                                               Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z) + _
                                                               stepx * Sin(Ang)
                                MidPoint.y = From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                               Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x, _
                                                               Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y, _
                                                               Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z) + _
                                                               stepx * Cos(Ang)
                                'Disegna motivo schema
                                DisegnaMotivoLinea(MidPoint, Tipo_ent, Entity_Layer.LineTypeScale, Ang, BufferGraphic, Linea, 3)
                            Next
                        End If

                        'Disegna punti notevoli
                        If Entity.Sel Then
                            ' The background-coloured dashed pen is drawn over the stroke to mark
                            ' the selection.
                            BufferGraphic.DrawLine(LineaAss2, VidX1, VidY1, VidX2, VidY2)
                            ' Selection grips are drawn only when no command is running; an empty
                            ' VarCmdP means idle.
                            If cmdState.VarCmdP = "" Then
                                GA.PuntiNotevoliEnt3D(I, BufferGraphic)
                            End If
                        End If

                    End If

                ' Type 3: a horizontal circle centred on vertex 1, with its radius stored in
                ' VertexCoords(2).x; z stays at the centre height for every point.
                Case 3

                    'Update counter for fast screen
                    If Not Fast Then Me.rito.ElemVista = Me.rito.ElemVista + 1

                    If CurSp <> Sp Or CurColLin <> ColLin Or CurTipoLin <> TipoLin Then
                        Me.rito.mCAD2DWindow.MakePenBrush(Linea, BrushLinea, Entity, NumLayerEnt, Tipo_ent, CurSp, CurColLin, CurTipoLin)
                    End If
                    ' Pattern line types are not applied to circles: the pen is forced solid.
                    ' Setting CurTipoLin to 0 makes the next entity with a non-zero line type
                    ' rebuild its pen, so the forced solid style does not leak.
                    If LineTable.LineTypeByIndex(Tipo_ent).MultiCaps = True Then
                        Linea.DashStyle = Drawing2D.DashStyle.Solid
                        CurTipoLin = 0
                    End If
                    ' 201 points cover Liv 0 to 200, and point 200 lands on point 0, so the
                    ' polygon closes on itself.
                    ReDim VetScr(200)
                    ' The angle step is 2 * PI / 200. Liv 0 gives the offset (0, r) and Liv 50
                    ' gives (r, 0), because Sin drives x and Cos drives y.
                    For Liv = 0 To 200
                        VetScr(Liv).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x + _
                                                                 Entity.VertexCoords(2).x * Sin(2 * Math.PI / 200 * Liv), _
                                                                 Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y + _
                                                                 Entity.VertexCoords(2).x * Cos(2 * Math.PI / 200 * Liv), _
                                                                 Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(Liv).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x + _
                                                                 Entity.VertexCoords(2).x * Sin(2 * Math.PI / 200 * Liv), _
                                                                 Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y + _
                                                                 Entity.VertexCoords(2).x * Cos(2 * Math.PI / 200 * Liv), _
                                                                 Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                    Next
                    ' The radius is checked in pixels (radius times FattScreen3D). Circles of one
                    ' pixel or less, and huge ones of 100000 or more, are skipped. For example,
                    ' radius 0.5 with FattScreen3D 4 gives 2 pixels: it is drawn, but it gets no
                    ' selection overlay because that needs more than 3.
                    If Entity.VertexCoords(2).x * R2S3D.FattScreen3D > 1 And Entity.VertexCoords(2).x * R2S3D.FattScreen3D < 100000 Then
                        BufferGraphic.DrawPolygon(Linea, VetScr)
                    End If
                    'Disegna punti notevoli
                    If Entity.Sel Then
                        ' A stricter lower bound of 3 pixels applies before the selection overlay
                        ' and grips, so tiny selected circles get no overlay.
                        If Entity.VertexCoords(2).x * R2S3D.FattScreen3D > 3 And Entity.VertexCoords(2).x * R2S3D.FattScreen3D < 100000 Then
                            BufferGraphic.DrawPolygon(LineaAss2, VetScr)
                            If Me.rito.CmdIS.VarCmdP = "" Then
                                GA.PuntiNotevoliEnt3D(I, BufferGraphic)
                            End If
                        End If
                    End If

                ' Type 4: an arc centred on vertex 1. VertexCoords(2) holds the radius in x, the
                ' start angle in y and the sweep in z, with angles in radians because they go
                ' straight into Sin and Cos.
                Case 4

                    'Update counter for fast screen
                    If Not Fast Then Me.rito.ElemVista = Me.rito.ElemVista + 1

                    If CurSp <> Sp Or CurColLin <> ColLin Or CurTipoLin <> TipoLin Then
                        Me.rito.mCAD2DWindow.MakePenBrush(Linea, BrushLinea, Entity, NumLayerEnt, Tipo_ent, CurSp, CurColLin, CurTipoLin)
                    End If
                    If LineTable.LineTypeByIndex(Tipo_ent).MultiCaps = True Then
                        Linea.DashStyle = Drawing2D.DashStyle.Solid
                        CurTipoLin = 0
                    End If
                    ReDim VetScr(200)
                    For Liv = 0 To 200
                        ' Point Liv sits at start + sweep / 200 * Liv + PI / 2. For example, start
                        ' 0 and sweep PI give PI / 2 at Liv 0 (offset r, 0) and 3 * PI / 2 at Liv
                        ' 200 (offset -r, 0).
                        VetScr(Liv).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x + _
                                                                 Entity.VertexCoords(2).x * Sin(Entity.VertexCoords(2).y + _
                                                                 Entity.VertexCoords(2).z / 200 * Liv + Math.PI / 2), _
                                                                 Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y + _
                                                                 Entity.VertexCoords(2).x * Cos(Entity.VertexCoords(2).y + _
                                                                 Entity.VertexCoords(2).z / 200 * Liv + Math.PI / 2), _
                                                                 Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(Liv).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x + _
                                                                 Entity.VertexCoords(2).x * Sin(Entity.VertexCoords(2).y + _
                                                                 Entity.VertexCoords(2).z / 200 * Liv + Math.PI / 2), _
                                                                 Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y + _
                                                                 Entity.VertexCoords(2).x * Cos(Entity.VertexCoords(2).y + _
                                                                 Entity.VertexCoords(2).z / 200 * Liv + Math.PI / 2), _
                                                                 Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                    Next
                    If Entity.VertexCoords(2).x * R2S3D.FattScreen3D > 1 And Entity.VertexCoords(2).x * R2S3D.FattScreen3D < 100000 Then
                        ' DrawLines leaves the arc open, unlike DrawPolygon for the circle.
                        BufferGraphic.DrawLines(Linea, VetScr)
                    End If
                    'Disegna punti notevoli
                    If Entity.Sel Then
                        If Entity.VertexCoords(2).x * R2S3D.FattScreen3D > 3 And Entity.VertexCoords(2).x * R2S3D.FattScreen3D < 100000 Then
                            BufferGraphic.DrawLines(LineaAss2, VetScr)
                            If Me.rito.CmdIS.VarCmdP = "" Then
                                GA.PuntiNotevoliEnt3D(I, BufferGraphic)
                            End If
                        End If
                    End If

                ' Type 5: a point shown as a 2 by 2 pixel square at vertex 1.
                Case 5

                    VidX1 = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                    VidY1 = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                    ' The second corner is the same point shifted by one pixel, giving
                    ' OutOfScreen3D a tiny segment to test instead of a degenerate one.
                    VidX2 = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z)) + 1
                    VidY2 = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z)) + 1

                    'If nella schermata disegna
                    If Not OutOfScreen3D(VidX1, VidY1, VidX2, VidY2, False) Then

                        If Not Fast Then Me.rito.ElemVista = Me.rito.ElemVista + 1

                        If CurSp <> Sp Or CurColLin <> ColLin Or CurTipoLin <> TipoLin Then
                            Me.rito.mCAD2DWindow.MakePenBrush(Linea, BrushLinea, Entity, NumLayerEnt, Tipo_ent, CurSp, CurColLin, CurTipoLin)
                        End If
                        ' The point is filled, not stroked, so the pen is set back to solid and
                        ' CurTipoLin to 0 to force a rebuild for the next patterned entity.
                        Linea.DashStyle = Drawing2D.DashStyle.Solid
                        CurTipoLin = 0
                        'Disegna punti 
                        BufferGraphic.FillRectangle(BrushLinea, VidX1, VidY1, 2, 2)

                    End If

                ' Type 7: a filled or segmented shape whose mode is chosen by Entity.TipoLin
                ' itself. A positive value draws separate segments, 0 a solid fill, -1 a path
                ' gradient and -2 a linear gradient.
                Case 7

                    'Update counter for fast screen
                    If Not Fast Then Me.rito.ElemVista = Me.rito.ElemVista + 1

                    If CurSp <> Sp Or CurColLin <> ColLin Or CurTipoLin <> TipoLin Then
                        Me.rito.mCAD2DWindow.MakePenBrush(Linea, BrushLinea, Entity, NumLayerEnt, Tipo_ent, CurSp, CurColLin, CurTipoLin)
                    End If
                    ' Positive TipoLin here selects the segment drawing; the pen is still forced
                    ' solid and the cache set to 0 as for circles.
                    If Entity.TipoLin > 0 Then
                        Linea.DashStyle = Drawing2D.DashStyle.Solid
                        CurTipoLin = 0
                        ' MarkerFact holds the total vertex count; the segment pairs start right
                        ' after the first Entity.Num vertices.
                        MarkerFact = Entity.GetVertexCount
                        BufferPath1.Reset()
                        ' Vertices are taken in pairs. For example, Num 4 and 8 vertices give Liv
                        ' 5 and 7, so segments 5-6 and 7-8.
                        For Liv = Entity.Num + 1 To MarkerFact Step 2
                            BufferPath1.AddLine(Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                     Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                     Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                     Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z)), _
                                                Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                     Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                     Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                     Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z)), _
                                                Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                     Entity.VertexCoords(Liv + 1).x - R2S3D.OrigineVista3D.x, _
                                                                     Entity.VertexCoords(Liv + 1).y - R2S3D.OrigineVista3D.y, _
                                                                     Entity.VertexCoords(Liv + 1).z - R2S3D.OrigineVista3D.z)), _
                                                Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                     Entity.VertexCoords(Liv + 1).x - R2S3D.OrigineVista3D.x, _
                                                                     Entity.VertexCoords(Liv + 1).y - R2S3D.OrigineVista3D.y, _
                                                                     Entity.VertexCoords(Liv + 1).z - R2S3D.OrigineVista3D.z)))
                            ' Closing each figure keeps the segments apart inside the single path,
                            ' so DrawPath does not join the end of one pair to the start of the
                            ' next.
                            BufferPath1.CloseFigure()
                        Next
                        ' The whole set of segments is drawn with one DrawPath call, and the same
                        ' path is reused for the selection overlay.
                        BufferGraphic.DrawPath(Linea, BufferPath1)
                        'Disegna punti notevoli
                        If Entity.Sel Then
                            BufferGraphic.DrawPath(LineaAss2, BufferPath1)
                            If Me.rito.CmdIS.VarCmdP = "" Then
                                GA.PuntiNotevoliEnt3D(I, BufferGraphic)
                            End If
                        End If

                    ElseIf Entity.TipoLin = 0 Then
                        ' The fill colour cache is keyed on VertexCoords(0).y, so consecutive
                        ' filled shapes that share this key reuse the brush without calling
                        ' MakePenBrush.
                        If ColorTxt <> Entity.VertexCoords(0).y Then
                            Me.rito.mCAD2DWindow.MakePenBrush(Linea, BrushLinea, Entity, NumLayerEnt, Tipo_ent, CurSp, CurColLin, CurTipoLin)
                        End If
                        ' The key is stored whether or not the brush was rebuilt, so the next
                        ' filled shape compares against this entity.
                        ColorTxt = Entity.VertexCoords(0).y

                        ' The outline uses vertices 1 to Num, mapped to array slots 0 to Num - 1.
                        ReDim VetScr(Entity.Num - 1)
                        For Liv = 1 To Entity.Num
                            VetScr(Liv - 1).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                     Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                     Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                     Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z))
                            VetScr(Liv - 1).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                     Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                     Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                     Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z))
                        Next
                        ' The solid fill uses BrushLinea as set by MakePenBrush.
                        BufferGraphic.FillPolygon(BrushLinea, VetScr)
                        If Entity.Sel Then
                            Dim BHAtch As HatchBrush
                            ' For selected fills, a grey cross hatch is laid over the shape. The
                            ' hatch background is white with alpha 1, so the fill below stays
                            ' visible.
                            BHAtch = New HatchBrush(HatchStyle.Cross, Color.Gray, Color.FromArgb(1, 255, 255, 255))
                            BufferGraphic.FillPolygon(BHAtch, VetScr)
                            BHAtch.Dispose()
                            If Me.rito.CmdIS.VarCmdP = "" Then
                                GA.PuntiNotevoliEnt3D(I, BufferGraphic)
                            End If
                        End If

                    Else

                        ' Path gradient mode: the fill colour sits at the centre of the shape and
                        ' fades to a second colour at the edge.
                        If Entity.TipoLin = -1 Then
                            'gestice il riempimento col gradiente

                            If ColorTxt <> Entity.VertexCoords(0).y Then
                                Me.rito.mCAD2DWindow.MakePenBrush(Linea, BrushLinea, Entity, NumLayerEnt, Tipo_ent, CurSp, CurColLin, CurTipoLin)
                            End If
                            ColorTxt = Entity.VertexCoords(0).y

                            ReDim VetScr(Entity.Num - 1)
                            For Liv = 1 To Entity.Num
                                VetScr(Liv - 1).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                         Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                         Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                         Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z))
                                VetScr(Liv - 1).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                         Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                         Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                         Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z))
                            Next

                            Try
                                ' A new gradient brush is made per entity from the projected
                                ' outline and disposed right after filling.
                                Dim BHAtch As Drawing2D.PathGradientBrush = New PathGradientBrush(VetScr)

                                ' Liv is reused here as a colour index taken from
                                ' VertexCoords(0).z. Values outside 0..255 fall back to index 7 so
                                ' the table lookup stays in range.
                                Liv = CShort(Entity.VertexCoords(0).z)
                                If (Liv < 0) Or (Liv > 255) Then Liv = 7

                                Dim CentreColors(0) As Color
                                CentreColors(0) = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(Liv)
                                ' The centre gets the colour MakePenBrush put into BrushLinea; the
                                ' edge gets the table colour picked above.
                                BHAtch.CenterColor = BrushLinea.Color
                                BHAtch.SurroundColors = CentreColors

                                BufferGraphic.FillPolygon(BHAtch, VetScr)
                                BHAtch.Dispose()


                                If Entity.Sel Then
                                    Dim BHAtch2 As HatchBrush
                                    BHAtch2 = New HatchBrush(HatchStyle.Cross, Color.Gray, Color.FromArgb(1, 255, 255, 255))
                                    BufferGraphic.FillPolygon(BHAtch2, VetScr)
                                    BHAtch2.Dispose()
                                    If Me.rito.CmdIS.VarCmdP = "" Then
                                        GA.PuntiNotevoliEnt3D(I, BufferGraphic)
                                    End If
                                End If

                            Catch ex As Exception
                            End Try

                        ElseIf Entity.TipoLin = -2 Then
                            'gestice il riempimento col gradiente lineare

                            If ColorTxt <> Entity.VertexCoords(0).y Then
                                Me.rito.mCAD2DWindow.MakePenBrush(Linea, BrushLinea, Entity, NumLayerEnt, Tipo_ent, CurSp, CurColLin, CurTipoLin)
                            End If
                            ColorTxt = Entity.VertexCoords(0).y

                            ReDim VetScr(Entity.Num - 1)
                            For Liv = 1 To Entity.Num
                                VetScr(Liv - 1).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                         Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                         Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                         Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z))
                                VetScr(Liv - 1).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                         Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                         Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                         Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z))
                            Next

                            ' Same clamping of the second colour index as in the path gradient
                            ' branch: anything outside 0..255 becomes 7.
                            Liv = CShort(Entity.VertexCoords(0).z)
                            If (Liv < 0) Or (Liv > 255) Then Liv = 7

                            Dim ColorStop As Color
                            ColorStop = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(Liv)

                            Try
                                ' The gradient fills the rectangle RettangoloPoli returns for the
                                ' outline. It runs from the brush colour to ColorStop at the angle
                                ' stored in VertexCoords(0).x, in degrees as LinearGradientBrush
                                ' expects. Any exception here only skips this fill, because the
                                ' Catch is empty.
                                Dim BHAtch As LinearGradientBrush = New LinearGradientBrush(Me.rito.RettangoloPoli(VetScr), BrushLinea.Color, ColorStop, CSng(Entity.VertexCoords(0).x), False)
                                BufferGraphic.FillPolygon(BHAtch, VetScr)
                                BHAtch.Dispose()

                                If Entity.Sel Then
                                    Dim BHAtch2 As HatchBrush
                                    BHAtch2 = New HatchBrush(HatchStyle.Cross, Color.Gray, Color.FromArgb(1, 255, 255, 255))
                                    BufferGraphic.FillPolygon(BHAtch2, VetScr)
                                    BHAtch2.Dispose()
                                    If Me.rito.CmdIS.VarCmdP = "" Then
                                        GA.PuntiNotevoliEnt3D(I, BufferGraphic)
                                    End If
                                End If
                            Catch ex As Exception
                            End Try

                        End If

                    End If

                ' Types 6 and 8: open polylines through vertices 1 to Num. The projection loop
                ' also decides visibility and reins in points that lie outside the screen.
                Case 6, 8

                    ReDim VetScr(Entity.Num - 1)
                    StatoSuperficie = False
                    For Liv = 1 To Entity.Num
                        VetScr(Liv - 1).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z))
                        VetScr(Liv - 1).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z))
                        ' Each new segment is tested against the screen. Once any segment is
                        ' visible, StatoSuperficie stays True and the polyline will be drawn.
                        If Liv > 1 Then
                            If Not OutOfScreen3D(VetScr(Liv - 2).X, VetScr(Liv - 2).Y, VetScr(Liv - 1).X, VetScr(Liv - 1).Y, True) Then
                                StatoSuperficie = True
                            Else
                                'gestione linea uscente e rientrante nella schermata
                                If StatoSuperficie = False Then
                                    ' Before anything is visible, an off-screen segment whose ends
                                    ' trip PointOutGDI has its earlier point moved onto the later
                                    ' one. That collapses the leading stretch, so out-of-range
                                    ' coordinates do not reach DrawLines.
                                    If Me.rito.PointOutGDI(VetScr(Liv - 2)) Or Me.rito.PointOutGDI(VetScr(Liv - 1)) Then
                                        VetScr(Liv - 2) = VetScr(Liv - 1)
                                    End If
                                Else
                                    ' After a visible segment, the later point is pulled back onto
                                    ' the earlier one instead, which keeps the visible part intact
                                    ' while collapsing the trailing stretch.
                                    If Me.rito.PointOutGDI(VetScr(Liv - 2)) Or Me.rito.PointOutGDI(VetScr(Liv - 1)) Then
                                        VetScr(Liv - 1) = VetScr(Liv - 2)
                                    End If
                                End If
                            End If
                        End If
                    Next

                    ' A polyline with no visible segment is not drawn and is not counted in
                    ' ElemVista.
                    If StatoSuperficie = True Then
                        'Update counter for fast screen
                        If Not Fast Then Me.rito.ElemVista = Me.rito.ElemVista + 1

                        If CurSp <> Sp Or CurColLin <> ColLin Or CurTipoLin <> TipoLin Then
                            Me.rito.mCAD2DWindow.MakePenBrush(Linea, BrushLinea, Entity, NumLayerEnt, Tipo_ent, CurSp, CurColLin, CurTipoLin)
                        End If
                        ' Type 6 is always drawn as plain lines, even for a pattern line type;
                        ' only type 8 uses the motif loop.
                        If LineTable.LineTypeByIndex(Tipo_ent).MultiCaps = False Or _
                                Entity.EntityType = 6 Then
                            BufferGraphic.DrawLines(Linea, VetScr)
                        Else
                            'gestione tipolina
                            For Liv = 1 To Entity.Num - 1
                                ' Each segment gets its own direction and length, so motifs
                                ' restart at every vertex, with the same spacing rule as for type
                                ' 1.
                                Dim DX, DY, RADI, SP2, stepx As Double
                                DX = From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                               Entity.VertexCoords(Liv + 1).x - R2S3D.OrigineVista3D.x, _
                                                               Entity.VertexCoords(Liv + 1).y - R2S3D.OrigineVista3D.y, _
                                                               Entity.VertexCoords(Liv + 1).z - R2S3D.OrigineVista3D.z) - _
                                            From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                               Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                               Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                               Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z)
                                DY = From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                               Entity.VertexCoords(Liv + 1).x - R2S3D.OrigineVista3D.x, _
                                                               Entity.VertexCoords(Liv + 1).y - R2S3D.OrigineVista3D.y, _
                                                               Entity.VertexCoords(Liv + 1).z - R2S3D.OrigineVista3D.z) - _
                                            From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                               Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                               Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                               Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z)
                                CubeOfficeAppCore.ThpCAD.Azimut(DX, DY, Ang)
                                RADI = System.Math.Sqrt(DX * DX + DY * DY) - Entity_Layer.LineTypeScale
                                SP2 = Entity_Layer.LineTypeScale
                                For stepx = 0 To RADI Step SP2
                                    MidPoint.x = From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                   Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                   Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                   Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z) + _
                                                                   stepx * Sin(Ang)
                                    MidPoint.y = From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                   Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                   Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                   Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z) + _
                                                                   stepx * Cos(Ang)
                                    'Disegna motivo schema
                                    DisegnaMotivoLinea(MidPoint, Tipo_ent, Entity_Layer.LineTypeScale, Ang, BufferGraphic, Linea, 3)
                                Next
                            Next
                        End If

                        'Disegna punti notevoli
                        If Entity.Sel Then
                            ' The selection overlay is drawn segment by segment and only for
                            ' segments on screen, unlike DrawLines for the whole polyline.
                            For Liv = 1 To Entity.Num - 1
                                If Not OutOfScreen3D(VetScr(Liv - 1).X, VetScr(Liv - 1).Y, VetScr(Liv).X, VetScr(Liv).Y, True) Then
                                    BufferGraphic.DrawLine(LineaAss2, VetScr(Liv - 1).X, VetScr(Liv - 1).Y, VetScr(Liv).X, VetScr(Liv).Y)
                                End If
                            Next
                            If Me.rito.CmdIS.VarCmdP = "" Then
                                GA.PuntiNotevoliEnt3D(I, BufferGraphic)
                            End If
                        End If
                    End If

                ' Type 9: a 3D triangle through vertices 1, 2 and 3, either stored for shading or
                ' drawn as a wireframe.
                Case 9

                    ' With shading on, the triangle is only stored here; it is painted in the
                    ' sorted pass after the loop, so it always lands on top of the other entities.
                    If Me.btnOmbre3D.Checked Or Me.btnOmbreBordo3D.Checked Then
                        'Update counter for fast screen
                        If Not Fast Then Me.rito.ElemVista = Me.rito.ElemVista + 1

                        ' The count grows before use, so the first triangle goes to index 1.
                        PunVettNTr = PunVettNTr + 1

                        ' Vertices are stored relative to the view origin, which is why the
                        ' shading pass projects them without subtracting the origin again.
                        TriangleList(PunVettNTr).v1.x = Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x
                        TriangleList(PunVettNTr).v1.y = Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y
                        TriangleList(PunVettNTr).v1.z = Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z
                        TriangleList(PunVettNTr).v2.x = Entity.VertexCoords(2).x - R2S3D.OrigineVista3D.x
                        TriangleList(PunVettNTr).v2.y = Entity.VertexCoords(2).y - R2S3D.OrigineVista3D.y
                        TriangleList(PunVettNTr).v2.z = Entity.VertexCoords(2).z - R2S3D.OrigineVista3D.z
                        TriangleList(PunVettNTr).v3.x = Entity.VertexCoords(3).x - R2S3D.OrigineVista3D.x
                        TriangleList(PunVettNTr).v3.y = Entity.VertexCoords(3).y - R2S3D.OrigineVista3D.y
                        TriangleList(PunVettNTr).v3.z = Entity.VertexCoords(3).z - R2S3D.OrigineVista3D.z

                        ' The resolved line colour is kept to choose both the border pen and the
                        ' gradient table in the shading pass.
                        TriangleList(PunVettNTr).idBorderColor = ColLin
                        rito.Piano3Pti(TriangleList(PunVettNTr).v1, TriangleList(PunVettNTr).v2, TriangleList(PunVettNTr).v3, u1, u2, u3)
                        ' L scales the normal (u1, u2, -1) to unit length. For example, u1 0 and
                        ' u2 1 give L = 1 / sqrt(2), a normal of about (0, 0.707, -0.707), and a
                        ' dist of 0.707.
                        L = 1 / Math.Sqrt(u1 * u1 + u2 * u2 + 1)
                        VetN.x = u1 * L : VetN.y = u2 * L : VetN.z = -1 * L

                        ' Because VetRay is (0, 1, 0), dist is the y component of the unit normal,
                        ' so it lies between -1 and 1.
                        dist = rito.DotProduct(VetN, VetRay)

                        ' The range of dist over all stored triangles sets the colour scale of the
                        ' shading pass.
                        If dist > DistMax Then DistMax = dist
                        If dist < DistMin Then DistMin = dist

                        ' FillColor carries the shading value, not a colour; the pass after the
                        ' loop turns it into a gradient index.
                        TriangleList(PunVettNTr).FillColor = dist

                        ' The centroid stands for the triangle's position when ordering by
                        ' distance.
                        pos.x = (TriangleList(PunVettNTr).v1.x + TriangleList(PunVettNTr).v2.x + TriangleList(PunVettNTr).v3.x) / 3
                        pos.y = (TriangleList(PunVettNTr).v1.y + TriangleList(PunVettNTr).v2.y + TriangleList(PunVettNTr).v3.y) / 3
                        pos.z = (TriangleList(PunVettNTr).v1.z + TriangleList(PunVettNTr).v2.z + TriangleList(PunVettNTr).v3.z) / 3

                        ' Straight-line distance from the viewer position to the centroid; the
                        ' sort uses it as the key, so farther triangles are painted first.
                        DistList(PunVettNTr) = CSng(Math.Sqrt((PosRay.x - pos.x) * (PosRay.x - pos.x) + (PosRay.y - pos.y) * _
                                                             (PosRay.y - pos.y) + (PosRay.z - pos.z) * (PosRay.z - pos.z)))
                        ' The selection flag is copied because the shading pass no longer has the
                        ' entity, only the stored triangle.
                        TriangleList(PunVettNTr).Sel = Entity.Sel

                        ' Exit Select skips the wireframe code below, so a stored triangle is
                        ' never also drawn as lines.
                        Exit Select
                    End If

                    ' When NascondiFacce3D is set and shading is off, triangles are not drawn at
                    ' all.
                    If Me.rito.NascondiFacce3D = True Then
                        Exit Select
                    End If

                    StatoSuperficie = False
                    For Liv = 1 To 3
                        RilPt(Liv - 1).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z))
                        RilPt(Liv - 1).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z))
                    Next

                    ' The triangle counts as visible when at least one of its three edges passes
                    ' the screen test.
                    If Not OutOfScreen3D(RilPt(0).X, RilPt(0).Y, RilPt(1).X, RilPt(1).Y, False) Or _
                       Not OutOfScreen3D(RilPt(1).X, RilPt(1).Y, RilPt(2).X, RilPt(2).Y, False) Or _
                       Not OutOfScreen3D(RilPt(2).X, RilPt(2).Y, RilPt(0).X, RilPt(0).Y, False) Then
                        StatoSuperficie = True
                    End If

                    If StatoSuperficie = True Then
                        'Update counter for fast screen
                        If Not Fast Then Me.rito.ElemVista = Me.rito.ElemVista + 1

                        If CurSp <> Sp Or CurColLin <> ColLin Or CurTipoLin <> TipoLin Then
                            Me.rito.mCAD2DWindow.MakePenBrush(Linea, BrushLinea, Entity, NumLayerEnt, Tipo_ent, CurSp, CurColLin, CurTipoLin)
                        End If
                        BufferGraphic.DrawPolygon(Linea, RilPt)
                        ' The optional fill uses the pen colour at alpha 64, so the faces behind
                        ' stay visible.
                        If Me.rito.TriangleFill Then
                            FillBrush.Color = Drawing.Color.FromArgb(64, Linea.Color)
                            BufferGraphic.FillPolygon(FillBrush, RilPt)
                        End If
                        'Disegna punti notevoli
                        If Entity.Sel Then
                            BufferGraphic.DrawPolygon(LineaAss2, RilPt)
                            If Me.rito.CmdIS.VarCmdP = "" Then
                                GA.PuntiNotevoliEnt3D(I, BufferGraphic)
                            End If
                        End If
                    End If

                ' Type 11: a segment like type 1, plus a filled equilateral triangle at each end.
                Case 11

                    VidX1 = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                    VidY1 = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                    VidX2 = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(2).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(2).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(2).z - R2S3D.OrigineVista3D.z))
                    VidY2 = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(2).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(2).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(2).z - R2S3D.OrigineVista3D.z))

                    'If nella schermata disegna
                    If Not OutOfScreen3D(VidX1, VidY1, VidX2, VidY2, True) Then

                        'Update counter for fast screen
                        If Not Fast Then Me.rito.ElemVista = Me.rito.ElemVista + 1

                        If CurSp <> Sp Or CurColLin <> ColLin Or CurTipoLin <> TipoLin Then
                            Me.rito.mCAD2DWindow.MakePenBrush(Linea, BrushLinea, Entity, NumLayerEnt, Tipo_ent, CurSp, CurColLin, CurTipoLin)
                        End If
                        If LineTable.LineTypeByIndex(Tipo_ent).MultiCaps = False Then
                            BufferGraphic.DrawLine(Linea, VidX1, VidY1, VidX2, VidY2)
                        Else
                            Dim DX, DY, RADI, SP2, stepx As Double
                            DX = From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                           Entity.VertexCoords(2).x - R2S3D.OrigineVista3D.x, _
                                                           Entity.VertexCoords(2).y - R2S3D.OrigineVista3D.y, _
                                                           Entity.VertexCoords(2).z - R2S3D.OrigineVista3D.z) - _
                                        From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                           Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x, _
                                                           Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y, _
                                                           Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                            DY = From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                           Entity.VertexCoords(2).x - R2S3D.OrigineVista3D.x, _
                                                           Entity.VertexCoords(2).y - R2S3D.OrigineVista3D.y, _
                                                           Entity.VertexCoords(2).z - R2S3D.OrigineVista3D.z) - _
                                        From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                           Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x, _
                                                           Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y, _
                                                           Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                            CubeOfficeAppCore.ThpCAD.Azimut(DX, DY, Ang)
                            RADI = System.Math.Sqrt(DX * DX + DY * DY) - Entity_Layer.LineTypeScale
                            SP2 = Entity_Layer.LineTypeScale
                            For stepx = 0 To RADI Step SP2
                                MidPoint.x = From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                               Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x, _
                                                               Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y, _
                                                               Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z) + _
                                                               stepx * Sin(Ang)
                                MidPoint.y = From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                               Entity.VertexCoords(1).x - R2S3D.OrigineVista3D.x, _
                                                               Entity.VertexCoords(1).y - R2S3D.OrigineVista3D.y, _
                                                               Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z) + _
                                                               stepx * Cos(Ang)
                                'Disegna motivo schema
                                DisegnaMotivoLinea(MidPoint, Tipo_ent, Entity_Layer.LineTypeScale, Ang, BufferGraphic, Linea, 3)
                            Next
                        End If

                        'Disegna punti notevoli
                        If Entity.Sel Then
                            BufferGraphic.DrawLine(LineaAss2, VidX1, VidY1, VidX2, VidY2)
                            If Me.rito.CmdIS.VarCmdP = "" Then
                                GA.PuntiNotevoliEnt3D(I, BufferGraphic)
                            End If
                        End If

                        'Task_3577 Barbed wire
                        Dim AZ As Double = Entity.VertexCoords(2).x - Entity.VertexCoords(1).x
                        ' The end-marker direction comes from the world XY difference between
                        ' vertices 1 and 2, not from the projected one, so the markers lie flat in
                        ' the horizontal plane.
                        Dim AZY As Double = Entity.VertexCoords(2).y - Entity.VertexCoords(1).y
                        CubeOfficeAppCore.ThpCAD.Azimut(AZ, AZY, Ang)
                        ' The markers are filled in the line colour. VetScr gets four slots so the
                        ' last one can repeat the first and close the shape.
                        FillBrush.Color = Linea.Color : ReDim VetScr(3)
                        ' With s = VertexCoords(0).z * CharFact * 1.5, the first corner is vertex
                        ' 1 plus s along the direction. The other two corners add s at +60 and
                        ' +120 degrees. Every side is s long: for s 1 and Ang 0 the corners are
                        ' (0, 1), (0.866, 1.5) and (0.866, 0.5) relative to vertex 1.
                        VetScr(0).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                       Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) - R2S3D.OrigineVista3D.x, _
                                                       Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) - R2S3D.OrigineVista3D.y, _
                                                       Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(0).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                       Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) - R2S3D.OrigineVista3D.x, _
                                                       Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) - R2S3D.OrigineVista3D.y, _
                                                       Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(1).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang + Math.PI / 3) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang + Math.PI / 3) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(1).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang + Math.PI / 3) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang + Math.PI / 3) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(2).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang + 2 * Math.PI / 3) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang + 2 * Math.PI / 3) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(2).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang + 2 * Math.PI / 3) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang + 2 * Math.PI / 3) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        ' Repeating the first corner closes the outline explicitly.
                        VetScr(3) = VetScr(0)
                        BufferGraphic.FillPolygon(FillBrush, VetScr)

                        ' Turning the direction by half a turn makes the marker at vertex 2 face
                        ' back along the line. Subtracting 2 * PI keeps the angle within one turn.
                        Ang += Math.PI : If Ang > 2 * Math.PI Then Ang -= 2 * Math.PI

                        ' The second marker mirrors the first, using offsets of -120 and -60
                        ' degrees around vertex 2.
                        VetScr(0).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(2).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(2).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(2).z - R2S3D.OrigineVista3D.z))
                        VetScr(0).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(2).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(2).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(2).z - R2S3D.OrigineVista3D.z))
                        VetScr(1).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(2).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang - 2 * Math.PI / 3) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(2).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang - 2 * Math.PI / 3) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(2).z - R2S3D.OrigineVista3D.z))
                        VetScr(1).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(2).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang - 2 * Math.PI / 3) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(2).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang - 2 * Math.PI / 3) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(2).z - R2S3D.OrigineVista3D.z))
                        VetScr(2).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(2).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang - Math.PI / 3) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(2).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang - Math.PI / 3) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(2).z - R2S3D.OrigineVista3D.z))
                        VetScr(2).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(2).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang - Math.PI / 3) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(2).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang - Math.PI / 3) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(2).z - R2S3D.OrigineVista3D.z))
                        VetScr(3) = VetScr(0)
                        BufferGraphic.FillPolygon(FillBrush, VetScr)

                    End If

                ' Type 12: three separate segments, 1-2, 3-4 and 5-6, each drawn when it passes
                ' the screen test.
                Case 12

                    'Update counter for fast screen
                    If Not Fast Then Me.rito.ElemVista = Me.rito.ElemVista + 1

                    If CurSp <> Sp Or CurColLin <> ColLin Or CurTipoLin <> TipoLin Then
                        Me.rito.mCAD2DWindow.MakePenBrush(Linea, BrushLinea, Entity, NumLayerEnt, Tipo_ent, CurSp, CurColLin, CurTipoLin)
                    End If
                    StatoSuperficie = False
                    ' Liv runs 1, 3 and 5, pairing each odd vertex with the next one.
                    For Liv = 1 To 5 Step 2
                        VidX1 = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z))
                        VidY1 = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z))
                        VidX2 = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(Liv + 1).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(Liv + 1).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(Liv + 1).z - R2S3D.OrigineVista3D.z))
                        VidY2 = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(Liv + 1).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(Liv + 1).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(Liv + 1).z - R2S3D.OrigineVista3D.z))
                        ' Any visible segment marks the entity as shown, which is needed before
                        ' selection is drawn.
                        If Not OutOfScreen3D(VidX1, VidY1, VidX2, VidY2, False) Then
                            'visualizzazione della linea
                            BufferGraphic.DrawLine(Linea, VidX1, VidY1, VidX2, VidY2)
                            StatoSuperficie = True
                        End If
                    Next
                    'Disegna punti notevoli
                    If Entity.Sel And StatoSuperficie Then
                        ' The overlay recomputes the three segments and draws all of them,
                        ' including any that failed the screen test.
                        For Liv = 1 To 5 Step 2
                            BufferGraphic.DrawLine(LineaAss2, Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                     Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                     Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                     Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z)), _
                                                        Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                     Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                     Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                     Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z)), _
                                                        Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                     Entity.VertexCoords(Liv + 1).x - R2S3D.OrigineVista3D.x, _
                                                                     Entity.VertexCoords(Liv + 1).y - R2S3D.OrigineVista3D.y, _
                                                                     Entity.VertexCoords(Liv + 1).z - R2S3D.OrigineVista3D.z)), _
                                                        Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                     Entity.VertexCoords(Liv + 1).x - R2S3D.OrigineVista3D.x, _
                                                                     Entity.VertexCoords(Liv + 1).y - R2S3D.OrigineVista3D.y, _
                                                                     Entity.VertexCoords(Liv + 1).z - R2S3D.OrigineVista3D.z)))
                        Next
                        If Me.rito.CmdIS.VarCmdP = "" Then
                            GA.PuntiNotevoliEnt3D(I, BufferGraphic)
                        End If
                    End If

                ' Type 13: a polyline with the same clipping and pattern rules as type 15, plus an
                ' equilateral end marker at each end.
                Case 13

                    ReDim VetScr(Entity.Num - 1)
                    StatoSuperficie = False
                    For Liv = 1 To Entity.Num
                        VetScr(Liv - 1).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z))
                        VetScr(Liv - 1).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z))
                        If Liv > 1 Then
                            If Not OutOfScreen3D(VetScr(Liv - 2).X, VetScr(Liv - 2).Y, VetScr(Liv - 1).X, VetScr(Liv - 1).Y, True) Then
                                StatoSuperficie = True
                            Else
                                'gestione linea uscente e rientrante nella schermata
                                If StatoSuperficie = False Then
                                    If Me.rito.PointOutGDI(VetScr(Liv - 2)) Or Me.rito.PointOutGDI(VetScr(Liv - 1)) Then
                                        VetScr(Liv - 2) = VetScr(Liv - 1)
                                    End If
                                Else
                                    If Me.rito.PointOutGDI(VetScr(Liv - 2)) Or Me.rito.PointOutGDI(VetScr(Liv - 1)) Then
                                        VetScr(Liv - 1) = VetScr(Liv - 2)
                                    End If
                                End If
                            End If
                        End If
                    Next

                    ' Nothing is drawn, and none of the markers, unless at least one segment was
                    ' visible.
                    If StatoSuperficie = True Then
                        'Update counter for fast screen
                        If Not Fast Then Me.rito.ElemVista = Me.rito.ElemVista + 1

                        If CurSp <> Sp Or CurColLin <> ColLin Or CurTipoLin <> TipoLin Then
                            Me.rito.mCAD2DWindow.MakePenBrush(Linea, BrushLinea, Entity, NumLayerEnt, Tipo_ent, CurSp, CurColLin, CurTipoLin)
                        End If
                        If LineTable.LineTypeByIndex(Tipo_ent).MultiCaps = False Then
                            BufferGraphic.DrawLines(Linea, VetScr)
                        Else
                            'gestione tipolina
                            For Liv = 1 To Entity.Num - 1
                                Dim DX, DY, RADI, SP2, stepx As Double
                                DX = From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                               Entity.VertexCoords(Liv + 1).x - R2S3D.OrigineVista3D.x, _
                                                               Entity.VertexCoords(Liv + 1).y - R2S3D.OrigineVista3D.y, _
                                                               Entity.VertexCoords(Liv + 1).z - R2S3D.OrigineVista3D.z) - _
                                            From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                               Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                               Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                               Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z)
                                DY = From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                               Entity.VertexCoords(Liv + 1).x - R2S3D.OrigineVista3D.x, _
                                                               Entity.VertexCoords(Liv + 1).y - R2S3D.OrigineVista3D.y, _
                                                               Entity.VertexCoords(Liv + 1).z - R2S3D.OrigineVista3D.z) - _
                                            From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                               Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                               Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                               Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z)
                                CubeOfficeAppCore.ThpCAD.Azimut(DX, DY, Ang)
                                RADI = System.Math.Sqrt(DX * DX + DY * DY) - Entity_Layer.LineTypeScale
                                SP2 = Entity_Layer.LineTypeScale
                                For stepx = 0 To RADI Step SP2
                                    MidPoint.x = From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                   Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                   Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                   Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z) + _
                                                                   stepx * Sin(Ang)
                                    MidPoint.y = From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                   Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                   Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                   Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z) + _
                                                                   stepx * Cos(Ang)
                                    'Disegna motivo schema
                                    DisegnaMotivoLinea(MidPoint, Tipo_ent, Entity_Layer.LineTypeScale, Ang, BufferGraphic, Linea, 3)
                                Next
                            Next
                        End If

                        'Disegna punti notevoli
                        If Entity.Sel Then
                            ' The selection overlay covers the whole polyline in one DrawLines
                            ' call.
                            BufferGraphic.DrawLines(LineaAss2, VetScr)
                            If Me.rito.CmdIS.VarCmdP = "" Then
                                GA.PuntiNotevoliEnt3D(I, BufferGraphic)
                            End If
                        End If

                        'Task_3577 Shored barbed
                        Dim AZ As Double = Entity.VertexCoords(2).x - Entity.VertexCoords(1).x
                        ' The start marker takes its direction from the first segment, in world XY
                        ' as for type 11.
                        Dim AZY As Double = Entity.VertexCoords(2).y - Entity.VertexCoords(1).y
                        CubeOfficeAppCore.ThpCAD.Azimut(AZ, AZY, Ang)
                        FillBrush.Color = Linea.Color : ReDim VetScr(3)
                        VetScr(0).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                       Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) - R2S3D.OrigineVista3D.x, _
                                                       Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) - R2S3D.OrigineVista3D.y, _
                                                       Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(0).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                       Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) - R2S3D.OrigineVista3D.x, _
                                                       Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) - R2S3D.OrigineVista3D.y, _
                                                       Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(1).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang + Math.PI / 3) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang + Math.PI / 3) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(1).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang + Math.PI / 3) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang + Math.PI / 3) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(2).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang + 2 * Math.PI / 3) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang + 2 * Math.PI / 3) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(2).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang + 2 * Math.PI / 3) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang + 2 * Math.PI / 3) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(3) = VetScr(0)
                        BufferGraphic.FillPolygon(FillBrush, VetScr)

                        ' The end marker takes its direction from the last segment, vertices Num -
                        ' 1 to Num, so it follows the polyline's final heading.
                        AZ = Entity.VertexCoords(Entity.Num).x - Entity.VertexCoords(Entity.Num - 1).x
                        AZY = Entity.VertexCoords(Entity.Num).y - Entity.VertexCoords(Entity.Num - 1).y
                        CubeOfficeAppCore.ThpCAD.Azimut(AZ, AZY, Ang)

                        ' The direction is reversed and wrapped exactly as for the type 11 end
                        ' marker.
                        Ang += Math.PI : If Ang > 2 * Math.PI Then Ang -= 2 * Math.PI

                        ' The marker sits at the last vertex, with the same size s and the same
                        ' -120 and -60 degree offsets as the type 11 end marker.
                        VetScr(0).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(Entity.Num).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) - _
                                                      R2S3D.OrigineVista3D.x, Entity.VertexCoords(Entity.Num).y + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(Entity.Num).z - R2S3D.OrigineVista3D.z))
                        VetScr(0).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(Entity.Num).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) - _
                                                      R2S3D.OrigineVista3D.x, Entity.VertexCoords(Entity.Num).y + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(Entity.Num).z - R2S3D.OrigineVista3D.z))
                        VetScr(1).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(Entity.Num).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang - 2 * Math.PI / 3) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(Entity.Num).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * _
                                                      Cos(Ang) + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang - 2 * Math.PI / 3) _
                                                      - R2S3D.OrigineVista3D.y, Entity.VertexCoords(Entity.Num).z - R2S3D.OrigineVista3D.z))
                        VetScr(1).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(Entity.Num).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang - 2 * Math.PI / 3) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(Entity.Num).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * _
                                                      Cos(Ang) + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang - 2 * Math.PI / 3) _
                                                      - R2S3D.OrigineVista3D.y, Entity.VertexCoords(Entity.Num).z - R2S3D.OrigineVista3D.z))
                        VetScr(2).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(Entity.Num).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang - 1 * Math.PI / 3) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(Entity.Num).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * _
                                                      Cos(Ang) + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang - 1 * Math.PI / 3) _
                                                      - R2S3D.OrigineVista3D.y, Entity.VertexCoords(Entity.Num).z - R2S3D.OrigineVista3D.z))
                        VetScr(2).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(Entity.Num).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) + _
                                                      Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang - 1 * Math.PI / 3) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(Entity.Num).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * _
                                                      Cos(Ang) + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang - 1 * Math.PI / 3) _
                                                      - R2S3D.OrigineVista3D.y, Entity.VertexCoords(Entity.Num).z - R2S3D.OrigineVista3D.z))
                        VetScr(3) = VetScr(0)
                        BufferGraphic.FillPolygon(FillBrush, VetScr)

                    End If

                ' Type 15: a polyline with one filled triangle at its start.
                Case 15

                    ReDim VetScr(Entity.Num - 1)
                    StatoSuperficie = False

                    For Liv = 1 To Entity.Num
                        VetScr(Liv - 1).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z))
                        VetScr(Liv - 1).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                 Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                 Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                 Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z))
                        If Liv > 1 Then
                            If Not OutOfScreen3D(VetScr(Liv - 2).X, VetScr(Liv - 2).Y, VetScr(Liv - 1).X, VetScr(Liv - 1).Y, True) Then
                                StatoSuperficie = True
                            Else
                                'gestione linea uscente e rientrante nella schermata
                                If StatoSuperficie = False Then
                                    If Me.rito.PointOutGDI(VetScr(Liv - 2)) Or Me.rito.PointOutGDI(VetScr(Liv - 1)) Then
                                        VetScr(Liv - 2) = VetScr(Liv - 1)
                                    End If
                                Else
                                    If Me.rito.PointOutGDI(VetScr(Liv - 2)) Or Me.rito.PointOutGDI(VetScr(Liv - 1)) Then
                                        VetScr(Liv - 1) = VetScr(Liv - 2)
                                    End If
                                End If
                            End If
                        End If
                    Next

                    If StatoSuperficie = True Then
                        'Update counter for fast screen
                        If Not Fast Then Me.rito.ElemVista = Me.rito.ElemVista + 1

                        If CurSp <> Sp Or CurColLin <> ColLin Or CurTipoLin <> TipoLin Then
                            Me.rito.mCAD2DWindow.MakePenBrush(Linea, BrushLinea, Entity, NumLayerEnt, Tipo_ent, CurSp, CurColLin, CurTipoLin)
                        End If
                        If LineTable.LineTypeByIndex(Tipo_ent).MultiCaps = False Then
                            BufferGraphic.DrawLines(Linea, VetScr)
                        Else
                            'gestione tipolina
                            For Liv = 1 To Entity.Num - 1
                                Dim DX, DY, RADI, SP2, stepx As Double
                                DX = From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                               Entity.VertexCoords(Liv + 1).x - R2S3D.OrigineVista3D.x, _
                                                               Entity.VertexCoords(Liv + 1).y - R2S3D.OrigineVista3D.y, _
                                                               Entity.VertexCoords(Liv + 1).z - R2S3D.OrigineVista3D.z) - _
                                            From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                               Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                               Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                               Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z)
                                DY = From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                               Entity.VertexCoords(Liv + 1).x - R2S3D.OrigineVista3D.x, _
                                                               Entity.VertexCoords(Liv + 1).y - R2S3D.OrigineVista3D.y, _
                                                               Entity.VertexCoords(Liv + 1).z - R2S3D.OrigineVista3D.z) - _
                                            From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                               Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                               Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                               Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z)
                                CubeOfficeAppCore.ThpCAD.Azimut(DX, DY, Ang)
                                RADI = System.Math.Sqrt(DX * DX + DY * DY) - Entity_Layer.LineTypeScale
                                SP2 = Entity_Layer.LineTypeScale
                                For stepx = 0 To RADI Step SP2
                                    MidPoint.x = From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                   Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                   Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                   Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z) + _
                                                                   stepx * Sin(Ang)
                                    MidPoint.y = From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                                   Entity.VertexCoords(Liv).x - R2S3D.OrigineVista3D.x, _
                                                                   Entity.VertexCoords(Liv).y - R2S3D.OrigineVista3D.y, _
                                                                   Entity.VertexCoords(Liv).z - R2S3D.OrigineVista3D.z) + _
                                                                   stepx * Cos(Ang)
                                    'Disegna motivo schema
                                    DisegnaMotivoLinea(MidPoint, Tipo_ent, Entity_Layer.LineTypeScale, Ang, BufferGraphic, Linea, 3)
                                Next
                            Next
                        End If

                        'Disegna punti notevoli
                        If Entity.Sel Then
                            BufferGraphic.DrawLines(LineaAss2, VetScr)
                            If Me.rito.CmdIS.VarCmdP = "" Then
                                GA.PuntiNotevoliEnt3D(I, BufferGraphic)
                            End If
                        End If

                        'Task_3577 Aggression line
                        Dim AZ As Double = Entity.VertexCoords(2).x - Entity.VertexCoords(1).x
                        ' The direction comes from the first segment in world XY, using the same
                        ' Sin/Cos convention the pattern loops use to walk along a segment.
                        Dim AZY As Double = Entity.VertexCoords(2).y - Entity.VertexCoords(1).y
                        CubeOfficeAppCore.ThpCAD.Azimut(AZ, AZY, Ang)
                        FillBrush.Color = Linea.Color : ReDim VetScr(3)
                        ' With k = VertexCoords(0).z * CharFact, the corners are 0.75k to either
                        ' side at -90 and +90 degrees and a tip 1.5k ahead. For k 1 and Ang 0 that
                        ' gives (-0.75, 0), (0, 1.5) and (0.75, 0) relative to vertex 1.
                        VetScr(0).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                       Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 0.75 * Sin(Ang - Math.PI / 2) - R2S3D.OrigineVista3D.x, _
                                                       Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 0.75 * Cos(Ang - Math.PI / 2) - R2S3D.OrigineVista3D.y, _
                                                       Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(0).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                       Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 0.75 * Sin(Ang - Math.PI / 2) - R2S3D.OrigineVista3D.x, _
                                                       Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 0.75 * Cos(Ang - Math.PI / 2) - R2S3D.OrigineVista3D.y, _
                                                       Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(1).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(1).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Sin(Ang) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 1.5 * Cos(Ang) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(2).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 0.75 * Sin(Ang + Math.PI / 2) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 0.75 * Cos(Ang + Math.PI / 2) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(2).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                                      Entity.VertexCoords(1).x + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 0.75 * Sin(Ang + Math.PI / 2) - R2S3D.OrigineVista3D.x, _
                                                      Entity.VertexCoords(1).y + Entity.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * 0.75 * Cos(Ang + Math.PI / 2) - R2S3D.OrigineVista3D.y, _
                                                      Entity.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                        VetScr(3) = VetScr(0)
                        BufferGraphic.FillPolygon(FillBrush, VetScr)

                    End If

                ' These types are accepted but draw nothing in the 3D view.
                Case 2, 14, 10, 16

            End Select

            Catch Exc2 As OutOfMemoryException
                ' GDI+ reports some invalid drawing arguments as OutOfMemoryException. The pen
                ' dash, both paths and VetScr are reset so the next entity starts clean, and the
                ' loop goes on without a message.
                Linea.DashStyle = Drawing2D.DashStyle.Solid
                BufferPath1.Reset()
                BufferPath2.Reset()
                ReDim VetScr(0)
            Catch Exc2 As Exception
                ' Any other error shows a message and recomputes the extents of the active window
                ' with TrovaMaxMin; the loop then continues with the next entity.
                MessageBox.Show(Exc2.Message & vbNewLine & AppShared.MsgLoader.GetMsg(471), _
                                AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.rito.TrovaMaxMin(ActiveWindow)
            End Try

        Next I

        ' Shading pass: paints the stored triangles with gradient colours chosen by their slope.
        If Me.btnOmbre3D.Checked Or Me.btnOmbreBordo3D.Checked Then

            ' Trimming both arrays to PunVettNTr makes GetUpperBound equal the triangle count.
            ReDim Preserve TriangleList(PunVettNTr)
            ReDim Preserve DistList(PunVettNTr)

            ' The sort starts at index 1 and covers PunVettNTr elements, so the empty slot 0 stays
            ' in place. DistList is the key, and TriangleList is reordered with it in ascending
            ' distance.
            If PunVettNTr > 0 Then Array.Sort(Of Single, CubeDoc.Types.Tri3D)(DistList, TriangleList, 1, TriangleList.GetUpperBound(0))

            ReDim VetScr(3)
            ' The pen is reset for borders: solid with flat caps, whatever the last entity left;
            ' its width is restored to 1 before the topographic points.
            Linea.Width = 0
            Linea.DashStyle = Drawing2D.DashStyle.Solid
            Linea.EndCap = Drawing2D.LineCap.Flat
            Linea.StartCap = Drawing2D.LineCap.Flat

            ' Spreads the dist range over about 255 steps. For example, DistMin -0.5 and DistMax
            ' 0.5 give about 254.49. The 0.001 avoids a division by zero when every triangle has
            ' the same slope; in that case every index comes out as 1.
            Dim FillFact As Double = 254.745 / (DistMax - DistMin + 0.001)
            ' Walking from the highest index down paints the farthest triangles first, so nearer
            ' ones cover them.
            For I = PunVettNTr To 1 Step -1

                ' Each border takes the triangle's own resolved line colour from the global table.
                Linea.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(TriangleList(I).idBorderColor)

                ' The stored coordinates are already relative to the view origin, so they go
                ' straight into the projection.
                VetScr(0).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                            TriangleList(I).v1.x, TriangleList(I).v1.y, TriangleList(I).v1.z))
                VetScr(0).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                            TriangleList(I).v1.x, TriangleList(I).v1.y, TriangleList(I).v1.z))

                VetScr(1).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                            TriangleList(I).v2.x, TriangleList(I).v2.y, TriangleList(I).v2.z))
                VetScr(1).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                            TriangleList(I).v2.x, TriangleList(I).v2.y, TriangleList(I).v2.z))

                VetScr(2).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                            TriangleList(I).v3.x, TriangleList(I).v3.y, TriangleList(I).v3.z))
                VetScr(2).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                            TriangleList(I).v3.x, TriangleList(I).v3.y, TriangleList(I).v3.z))

                ' The fourth point repeats the first so that the border drawn with DrawLines
                ' closes.
                VetScr(3) = VetScr(0)

                ' CShort rounds to the nearest whole number. With the range above, dist 0 gives 1
                ' + 0.5 * 254.49 = 128.25, so 128; dist 0.5 gives 255.49, so 255. The clamps keep
                ' the index within 1..256 of the 257-entry tables.
                indfill = CShort(1 + (TriangleList(I).FillColor - DistMin) * FillFact)
                If indfill < 1 Then indfill = 1
                If indfill > 256 Then indfill = 256

                ' The border colour index picks one of the seven gradient tables by range. An
                ' index outside every listed range leaves FillBrush with the colour of the
                ' previous triangle.
                Select Case TriangleList(I).idBorderColor
                    Case 1, 10 To 39, 240 To 249
                        FillBrush.Color = ColorArraysR(indfill)
                    Case 2, 40 To 79
                        FillBrush.Color = ColorArraysG(indfill)
                    Case 3, 80 To 119
                        FillBrush.Color = ColorArraysB(indfill)
                    Case 4, 120 To 159
                        FillBrush.Color = ColorArraysRG(indfill)
                    Case 5, 160 To 199
                        FillBrush.Color = ColorArraysGB(indfill)
                    Case 6, 200 To 239
                        FillBrush.Color = ColorArraysRB(indfill)
                    Case 7, 8, 9, 250 To 255
                        FillBrush.Color = ColorArraysRGB(indfill)
                End Select

                BufferGraphic.FillPolygon(FillBrush, VetScr)

                ' The border is drawn only with the edge-shading button; the plain shading button
                ' fills without outlines.
                If Me.btnOmbreBordo3D.Checked Then BufferGraphic.DrawLines(Linea, VetScr)

                'Disegna punti notevoli
                If TriangleList(I).Sel = True Then BufferGraphic.DrawLines(LineaAss2, VetScr)

            Next I

            ' The per-call triangle and gradient arrays are released right after the pass.
            Erase TriangleList
            Erase DistList

            Erase ColorArraysR
            Erase ColorArraysG
            Erase ColorArraysB
            Erase ColorArraysRG
            Erase ColorArraysGB
            Erase ColorArraysRB
            Erase ColorArraysRGB

        End If

        'vista 3D - disegno della bandiera
        If Me.rito.CmdIS.VarCmdP = "vernorm" And Me.rito.CmdIS.VarCmdS = 2 Or Me.rito.CmdIS.VarCmdP = "adattalib" And Me.rito.CmdIS.VarCmdS = 2 Then

            ' The flag marker is drawn only in step 2 of the vernorm or adattalib commands. VB's
            ' And binds tighter than Or, so each command name is paired with its own step test.
            Dim Bandiera As New System.Drawing.Bitmap(My.Resources.bandiera)

            ' Magenta pixels of the image are made transparent before drawing.
            Bandiera.MakeTransparent(Drawing.Color.Magenta)
            ' The relative coordinate arrays start at index 1, so slot 0 is not drawn. Each flag
            ' is placed 16 pixels left of and 32 pixels above its projected point.
            For I = 1 To Me.rito.CoordRelX.GetUpperBound(0)
                BufferGraphic.DrawImage(Bandiera, CInt(Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                            Me.rito.CoordRelX(I) - R2S3D.OrigineVista3D.x, Me.rito.CoordRelY(I) - R2S3D.OrigineVista3D.y, Me.rito.CoordRelZ(I) - R2S3D.OrigineVista3D.z)) - 16), _
                                        CInt(Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                            Me.rito.CoordRelX(I) - R2S3D.OrigineVista3D.x, Me.rito.CoordRelY(I) - R2S3D.OrigineVista3D.y, Me.rito.CoordRelZ(I) - R2S3D.OrigineVista3D.z)) - 32))
            Next I
            Bandiera.Dispose()

        End If

        'Draws station
        If Me.rito.CmdIS.VarCmdP = "mistps" And Me.rito.CmdIS.VarCmdS = 2 Then
            ' In step 2 of mistps, an arrow runs from the prism at P1Click to the station at
            ' P2Click.
            Dim Stazione As New System.Drawing.Bitmap(My.Resources.staz_cele)
            Dim Prisma As New System.Drawing.Bitmap(My.Resources.prisma)
            ' A 4 pixel dashed pen with an ArrowAnchor start cap puts the arrow head at the
            ' P1Click end, where the line starts.
            Linea.Width = 4
            Linea.DashStyle = Drawing2D.DashStyle.Dash
            Linea.StartCap = Drawing2D.LineCap.ArrowAnchor
            Linea.Color = Color.BlueViolet

            BufferGraphic.DrawLine(Linea, Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                        CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), _
                                    Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                        CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), _
                                    Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                        CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)), _
                                    Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                        CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)))
            ' Both images are offset 8 pixels left and 32 pixels up from their projected points.
            BufferGraphic.DrawImage(Prisma, CInt(Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                        CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)) - 8), _
                                    CInt(Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                        CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)) - 32))
            BufferGraphic.DrawImage(Stazione, CInt(Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                        CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)) - 8), _
                                    CInt(Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                        CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)) - 32))

            ' Width and start cap are put back so later drawing with Linea is not thickened or
            ' capped; the dash style is reset with the others further down.
            Linea.Width = 1
            Linea.StartCap = Drawing2D.LineCap.Flat
            Stazione.Dispose()
            Prisma.Dispose()
        End If

        'Disegna Mouse
        If cmdState.VarCmdP = "tpspicch" And (cmdState.VarCmdS = 4 Or cmdState.VarCmdS = 5) Then
            ' In steps 4 and 5 of tpspicch, VettCoord(1) is the station, VettCoord(2) the arrow
            ' image and VettCoord(3) the mouse image, linked by dashed lines.
            Dim Stazione As New System.Drawing.Bitmap(My.Resources.staz_cele)
            Dim Mouse As New System.Drawing.Bitmap(My.Resources.picch_1632)
            Dim Freccia As New System.Drawing.Bitmap(My.Resources.freccia_or)

            Linea.Width = 2
            Linea.DashStyle = Drawing2D.DashStyle.Dash
            ' The green line joins points 1 and 2; the blue-violet line drawn next joins points 1
            ' and 3.
            Linea.Color = Color.Green

            BufferGraphic.DrawLine(Linea, Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    Me.rito.VettCoord(1).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(1).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(1).z - R2S3D.OrigineVista3D.z)), _
                                Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    Me.rito.VettCoord(1).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(1).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(1).z - R2S3D.OrigineVista3D.z)), _
                                Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    Me.rito.VettCoord(2).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(2).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(2).z - R2S3D.OrigineVista3D.z)), _
                                Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    Me.rito.VettCoord(2).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(2).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(2).z - R2S3D.OrigineVista3D.z)))

            Linea.Color = Color.BlueViolet
            BufferGraphic.DrawLine(Linea, Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    Me.rito.VettCoord(1).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(1).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(1).z - R2S3D.OrigineVista3D.z)), _
                                Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    Me.rito.VettCoord(1).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(1).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(1).z - R2S3D.OrigineVista3D.z)), _
                                Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    Me.rito.VettCoord(3).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(3).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(3).z - R2S3D.OrigineVista3D.z)), _
                                Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    Me.rito.VettCoord(3).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(3).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(3).z - R2S3D.OrigineVista3D.z)))


            BufferGraphic.DrawImage(Stazione, CInt(Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    Me.rito.VettCoord(1).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(1).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(1).z - R2S3D.OrigineVista3D.z)) - 8), _
                                CInt(Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    Me.rito.VettCoord(1).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(1).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(1).z - R2S3D.OrigineVista3D.z)) - 32))
            BufferGraphic.DrawImage(Freccia, CInt(Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    Me.rito.VettCoord(2).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(2).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(2).z - R2S3D.OrigineVista3D.z)) - 8), _
                                CInt(Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    Me.rito.VettCoord(2).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(2).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(2).z - R2S3D.OrigineVista3D.z)) - 32))
            BufferGraphic.DrawImage(Mouse, CInt(Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    Me.rito.VettCoord(3).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(3).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(3).z - R2S3D.OrigineVista3D.z)) - 8), _
                                CInt(Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    Me.rito.VettCoord(3).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(3).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(3).z - R2S3D.OrigineVista3D.z)) - 32))

            ' Step 5 adds a red line and a prism image at VettCoord(4).
            If cmdState.VarCmdS = 5 Then
                Dim Prisma As New System.Drawing.Bitmap(My.Resources.prisma)
                Linea.Color = Color.Red
                BufferGraphic.DrawLine(Linea, Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                        Me.rito.VettCoord(1).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(1).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(1).z - R2S3D.OrigineVista3D.z)), _
                                    Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                        Me.rito.VettCoord(1).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(1).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(1).z - R2S3D.OrigineVista3D.z)), _
                                    Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                        Me.rito.VettCoord(4).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(4).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(4).z - R2S3D.OrigineVista3D.z)), _
                                    Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                        Me.rito.VettCoord(4).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(4).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(4).z - R2S3D.OrigineVista3D.z)))
                BufferGraphic.DrawImage(Prisma, CInt(Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                        Me.rito.VettCoord(4).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(4).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(4).z - R2S3D.OrigineVista3D.z)) - 8), _
                                    CInt(Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                        Me.rito.VettCoord(4).x - R2S3D.OrigineVista3D.x, Me.rito.VettCoord(4).y - R2S3D.OrigineVista3D.y, Me.rito.VettCoord(4).z - R2S3D.OrigineVista3D.z)) - 32))
                Prisma.Dispose()
            End If

            ' Width and end cap are put back; the dash and colour are reset before the point loop.
            Linea.Width = 1
            Linea.EndCap = Drawing2D.LineCap.Flat
            Stazione.Dispose()
            Mouse.Dispose()
            Freccia.Dispose()

        End If

        ' The pen is set back to a plain solid 1 pixel style before drawing topographic points.
        ' The width check undoes the width 0 left by the shading pass.
        NumPuntiTopo = PuntiTopo.GetCount
        Linea.DashStyle = Drawing2D.DashStyle.Solid
        Linea.EndCap = Drawing2D.LineCap.Flat
        Linea.StartCap = Drawing2D.LineCap.Flat
        If Linea.Width = 0 Then Linea.Width = 1
        ' The label font for survey-mode labels is rebuilt at size PtDimEtic. Scaled labels in
        ' normal mode replace it per point.
        FontEtic.Dispose()
        FontEtic = New Font("Arial", CSng(Me.rito.PtDimEtic), FontStyle.Regular)
        ' Default symbol colour for the points; it is replaced whenever a point's symbol colour
        ' differs from the cached one.
        Linea.Color = Drawing.Color.DarkBlue
        ReDim VetScr(0)
        ' The point loop reuses the entity-style caches for its text and symbol colours, so they
        ' are reset to -2 first.
        CurTipoLin = -2
        CurColLin = -2
        For I = 1 To NumPuntiTopo
            Dim PuntoTopo As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(I)
            Dim Point_Layer As CubeDoc.Types.Layer = Layers.LayerByIndex(PuntoTopo.Layer)
            ' Points on hidden layers and points with an empty name are skipped.
            If Point_Layer.Visibile = False Or PuntoTopo.Nome = "" Then Continue For
            ' OutOfLimit3D filters points on their world coordinates before any projection is
            ' done.
            If OutOfLimit3D(PuntoTopo.Pos.x, PuntoTopo.Pos.y, PuntoTopo.Pos.z) Then Continue For
            ' Normal mode draws a symbol and a scaled multi-line label; survey mode (the Else
            ' branch) draws a fixed-size marker and a boxed label.
            If Me.rito.PtModoRil = False Then
                'devo disegnare il simbolo e il nome

                If PuntoTopo.ColoreTxt = -1 Then
                    ColLin = Point_Layer.Colore
                Else
                    ColLin = PuntoTopo.ColoreTxt
                End If
                ' The text brush is given ColorTable(ColLin) whenever ColLin differs from
                ' CurColLin; ColLin is the point's text colour, or the layer colour when that is
                ' -1.
                If CurColLin <> ColLin Then
                    BrushLinea.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(ColLin)
                Else
                    CurColLin = ColLin
                End If
                ' TipoLin is reused here as the symbol colour index, taken from the point or, when
                ' that is -1, from the layer colour.
                If PuntoTopo.ColoreSimb = -1 Then
                    TipoLin = Point_Layer.Colore
                Else
                    TipoLin = PuntoTopo.ColoreSimb
                End If
                If CurTipoLin <> TipoLin Then
                    Linea.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(TipoLin)
                Else
                    CurTipoLin = TipoLin
                End If
                ' The symbol is drawn by GA unless the layer turns symbols off.
                If Point_Layer.SimbOFF = False Then GA.DisegnaSimboloPuntoTopo3D(I, PuntoTopo.Pos.x, PuntoTopo.Pos.y, PuntoTopo.Pos.z, Linea, BufferGraphic)

                'Disegna il nome
                If Point_Layer.NomiOFF = False Then
                    ' The label anchor is the point shifted by OffsetX and OffsetY in world units,
                    ' at the point's own height.
                    VetScr(0).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                        PuntoTopo.Pos.x + PuntoTopo.OffsetX - R2S3D.OrigineVista3D.x, PuntoTopo.Pos.y + PuntoTopo.OffsetY - R2S3D.OrigineVista3D.y, PuntoTopo.Pos.z - R2S3D.OrigineVista3D.z))
                    VetScr(0).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                        PuntoTopo.Pos.x + PuntoTopo.OffsetX - R2S3D.OrigineVista3D.x, PuntoTopo.Pos.y + PuntoTopo.OffsetY - R2S3D.OrigineVista3D.y, PuntoTopo.Pos.z - R2S3D.OrigineVista3D.z))
                    ' The label size follows the zoom. For example, HFont 2000, CharFact 1 and
                    ' FattScreen3D 5 give 2000 / 1000 * 1 * 5 / 2 = 5.
                    FontUnitScale = PuntoTopo.HFont / 1000 * CubeOfficeAppCore.var_global.CharFact * R2S3D.FattScreen3D / 2
                    ' Labels that would be 0.1 or smaller, or 3000 or larger, are not drawn, which
                    ' keeps unreadable or huge fonts from being created.
                    If FontUnitScale > 0.1 And FontUnitScale < 3000 Then
                        FontEtic.Dispose()
                        FontEtic = New Font(PuntoTopo.NomeFont, FontUnitScale, FontStyle.Regular)
                        ' Each placeholder in the label template is replaced with the point's
                        ' data; coordinates, height and standard deviations are formatted with the
                        ' screen decimals from var_global.
                        EtichettaTrasf = PuntoTopo.Etichetta.Replace("[nome]", PuntoTopo.Nome).Replace("[descrizione]", PuntoTopo.Descrizione).Replace("[codice]", PuntoTopo.Code).Replace("[coordx]", AppSharedCS.NumFormat.MyOutFormat(PuntoTopo.Pos.x, CubeOfficeAppCore.var_global.dec_coordScreen, 0)).Replace("[coordy]", AppSharedCS.NumFormat.MyOutFormat(PuntoTopo.Pos.y, CubeOfficeAppCore.var_global.dec_coordScreen, 0)).Replace("[quota]", AppSharedCS.NumFormat.MyOutFormat(PuntoTopo.Pos.z, CubeOfficeAppCore.var_global.dec_quotaScreen, 0)).Replace("[layer]", Point_Layer.Nome).Replace("[sqmx]", AppSharedCS.NumFormat.MyOutFormat(PuntoTopo.sqmE, CubeOfficeAppCore.var_global.dec_scarti, 0)).Replace("[sqmy]", AppSharedCS.NumFormat.MyOutFormat(PuntoTopo.sqmN, CubeOfficeAppCore.var_global.dec_scarti, 0)).Replace("[sqmz]", AppSharedCS.NumFormat.MyOutFormat(PuntoTopo.sqmZ, CubeOfficeAppCore.var_global.dec_scarti, 0))
                        ' estrai splits the label on line breaks into StringUtils.StrEstr (indexed
                        ' from 0) and returns the number of lines.
                        Dim Nlines As Integer = AppShared.StringUtils.estrai(vbNewLine, EtichettaTrasf)
                        For Liv = 1 To Nlines
                            If AppShared.StringUtils.StrEstr(Liv - 1).Trim <> "" Then
                                BufferGraphic.DrawString(AppShared.StringUtils.StrEstr(Liv - 1), FontEtic, BrushLinea, VetScr(0))
                                ' Each non-blank line moves the next one down by 1.3 times the
                                ' font size; blank lines are skipped and add no spacing.
                                VetScr(0).Y = CSng(VetScr(0).Y + (FontUnitScale * 1.3))
                            End If
                        Next
                    End If
                End If

                'Check if the point has been created by PREGEO
                If PuntoTopo.IsPregeoVertexPt() Then
                    ' Points flagged by IsPregeoVertexPt get a filled blue disc, and those flagged
                    ' by IsPregeoDirectionPt an outlined one. The diameter is DimSimb / 4 *
                    ' FattScreen3D, and subtracting half of it centres the disc on the point.
                    BrushLinea.Color = Drawing.Color.Blue
                    BufferGraphic.FillEllipse(BrushLinea, Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    PuntoTopo.Pos.x - R2S3D.OrigineVista3D.x, PuntoTopo.Pos.y - R2S3D.OrigineVista3D.y, PuntoTopo.Pos.z - R2S3D.OrigineVista3D.z)) - CSng(PuntoTopo.DimSimb / 8 * R2S3D.FattScreen3D), _
                                Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    PuntoTopo.Pos.x - R2S3D.OrigineVista3D.x, PuntoTopo.Pos.y - R2S3D.OrigineVista3D.y, PuntoTopo.Pos.z - R2S3D.OrigineVista3D.z)) - CSng(PuntoTopo.DimSimb / 8 * R2S3D.FattScreen3D), _
                                CSng(PuntoTopo.DimSimb / 4 * R2S3D.FattScreen3D), CSng(PuntoTopo.DimSimb / 4 * R2S3D.FattScreen3D))
                ElseIf PuntoTopo.IsPregeoDirectionPt() Then
                    ' This recolours Linea to blue, and the colour stays for later points until
                    ' the symbol colour cache sets it again.
                    Linea.Color = Drawing.Color.Blue
                    BufferGraphic.DrawEllipse(Linea, Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    PuntoTopo.Pos.x - R2S3D.OrigineVista3D.x, PuntoTopo.Pos.y - R2S3D.OrigineVista3D.y, PuntoTopo.Pos.z - R2S3D.OrigineVista3D.z)) - CSng(PuntoTopo.DimSimb / 8 * R2S3D.FattScreen3D), _
                                Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                                    PuntoTopo.Pos.x - R2S3D.OrigineVista3D.x, PuntoTopo.Pos.y - R2S3D.OrigineVista3D.y, PuntoTopo.Pos.z - R2S3D.OrigineVista3D.z)) - CSng(PuntoTopo.DimSimb / 8 * R2S3D.FattScreen3D), _
                                CSng(PuntoTopo.DimSimb / 4 * R2S3D.FattScreen3D), CSng(PuntoTopo.DimSimb / 4 * R2S3D.FattScreen3D))
                End If
            Else        'MODALITA RILEVAZIONE

                ' Survey mode builds the same label text but draws it at the fixed size of
                ' FontEtic, measured first to size the box.
                EtichettaTrasf = PuntoTopo.Etichetta.Replace("[nome]", PuntoTopo.Nome).Replace("[descrizione]", PuntoTopo.Descrizione).Replace("[codice]", PuntoTopo.Code).Replace("[coordx]", AppSharedCS.NumFormat.MyOutFormat(PuntoTopo.Pos.x, CubeOfficeAppCore.var_global.dec_coordScreen, 0)).Replace("[coordy]", AppSharedCS.NumFormat.MyOutFormat(PuntoTopo.Pos.y, CubeOfficeAppCore.var_global.dec_coordScreen, 0)).Replace("[quota]", AppSharedCS.NumFormat.MyOutFormat(PuntoTopo.Pos.z, CubeOfficeAppCore.var_global.dec_quotaScreen, 0)).Replace("[layer]", Point_Layer.Nome).Replace("[sqmx]", AppSharedCS.NumFormat.MyOutFormat(PuntoTopo.sqmE, CubeOfficeAppCore.var_global.dec_scarti, 0)).Replace("[sqmy]", AppSharedCS.NumFormat.MyOutFormat(PuntoTopo.sqmN, CubeOfficeAppCore.var_global.dec_scarti, 0)).Replace("[sqmz]", AppSharedCS.NumFormat.MyOutFormat(PuntoTopo.sqmZ, CubeOfficeAppCore.var_global.dec_scarti, 0))
                Dimens = BufferGraphic.MeasureString(EtichettaTrasf, FontEtic)

                VetScr(0).X = Me.R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                       PuntoTopo.Pos.x - R2S3D.OrigineVista3D.x, PuntoTopo.Pos.y - R2S3D.OrigineVista3D.y, PuntoTopo.Pos.z - R2S3D.OrigineVista3D.z))
                VetScr(0).Y = Me.R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, CosAngOriz, SinAngOriz, CosAngVert, SinAngVert, _
                       PuntoTopo.Pos.x - R2S3D.OrigineVista3D.x, PuntoTopo.Pos.y - R2S3D.OrigineVista3D.y, PuntoTopo.Pos.z - R2S3D.OrigineVista3D.z))
                ' Survey mode always uses the layer colour, ignoring the point's own text colour.
                ColLin = Point_Layer.Colore
                If CurColLin <> ColLin Then
                    ' The label box is the layer colour at alpha 160, so the drawing underneath
                    ' shows through.
                    BrushLinea.Color = Color.FromArgb(160, CInt(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(ColLin).R), _
                                        CInt(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(ColLin).G), _
                                        CInt(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(ColLin).B))
                Else
                    CurColLin = ColLin
                End If
                ' A 6 by 6 red square centred on the point marks it even when names are off.
                BufferGraphic.FillRectangle(Brushes.Red, VetScr(0).X - 3, VetScr(0).Y - 3, 6, 6)
                If Point_Layer.NomiOFF = False Then
                    ' The box starts 3 pixels right of and below the point and is exactly the
                    ' measured text size, with black text drawn on top.
                    BufferGraphic.FillRectangle(BrushLinea, VetScr(0).X + 3, VetScr(0).Y + 3, Dimens.Width, Dimens.Height)
                    BufferGraphic.DrawRectangle(Linea, VetScr(0).X + 3, VetScr(0).Y + 3, Dimens.Width, Dimens.Height)
                    BufferGraphic.DrawString(EtichettaTrasf, FontEtic, Brushes.Black, VetScr(0).X + 3, VetScr(0).Y + 3)
                End If
            End If

            ' Selected points are highlighted; their grips are added only when no command is
            ' running.
            If PuntoTopo.Sel Then
                EvidenziaPuntoTopo3D(I, BufferGraphic)
                If cmdState.VarCmdP = "" Then
                    PuntiNotevoliPuntoTopo3D(I, BufferGraphic)
                End If
            End If

        Next I

        ' Contours are drawn after the points, using the current pens and brushes.
        GA.DisegnaContorni(BufferGraphic, BrushLinea, FillBrush, Linea, LineaAss2)

        ' LineaAss2 is rebuilt as a plain grey 1 pixel pen, replacing the background-coloured
        ' dashed selection pen.
        LineaAss2.Dispose()
        LineaAss2 = New Pen(Drawing.Color.Gray)
        LineaAss2.Width = 1
        LineaAss2.DashStyle = Drawing2D.DashStyle.Solid

        ' For views steeper than 100, the grid is drawn here, over everything drawn so far except
        ' the axes icon.
        If Me.btnGrid3D.Checked And R2S3D.AngVert > 100 Then
            GA.DisegnaGriglia(R2S3D.MinX_V3D, R2S3D.MaxX_V3D, _
                                  R2S3D.MinY_V3D, R2S3D.MaxY_V3D, R2S3D.MinZ_V3D, R2S3D.MaxZ_V3D, BufferGraphic, 1)
        End If

        'Visualizza le coordinate
        If Me.rito.IconaAssi Then
            ' The axes icon and the orientation cube are the last things drawn into the buffer.
            GA.DisegnaIconaAssi3D(BufferGraphic)
            GA.DisegnaCubo3D(BufferGraphic)
        End If

        ' All pens, brushes, paths and the font created in this call are disposed here. The
        ' bitmaps were disposed in their own blocks.
        Linea.Dispose()
        LineaAss2.Dispose()
        LineaAss.Dispose()
        BrushLinea.Dispose()

        BufferPath1.Dispose()
        BufferPath2.Dispose()

        FontEtic.Dispose()
        FillBrush.Dispose()

        GA = Nothing

        ' Unless NoVideo is set, the finished GBuffers.BufferBitmap3D is copied to the picture box
        ' in one DrawImage call, through a Graphics that the Using block disposes.
        If NoVideo = False Then
            If Not IsNothing(GBuffers.BufferBitmap3D) Then
                Using GrVideo As Graphics = Me.PicCAD3D.CreateGraphics
                    GrVideo.DrawImage(GBuffers.BufferBitmap3D, 0, 0)
                End Using
            End If
        End If

        ' The panoramic window gets the current 3D view only while it is enabled and the 3D window
        ' is active.
        If CubeOfficeAppCore.var_global.VistaPanoramica And ActiveWindow = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
            ' Screen y grows downward, so the minimum real Y comes from the bottom row FinY3D and
            ' the maximum from row 0.
            CubeOfficeAppCore.var_global.frm_vistapanor.MinRiqX = R2S3D.ScreenToRealX3D(0)
            CubeOfficeAppCore.var_global.frm_vistapanor.MinRiqY = R2S3D.ScreenToRealY3D(Me.rito.FinY3D)
            CubeOfficeAppCore.var_global.frm_vistapanor.MaxRiqX = R2S3D.ScreenToRealX3D(Me.rito.FinX3D)
            CubeOfficeAppCore.var_global.frm_vistapanor.MaxRiqY = R2S3D.ScreenToRealY3D(0)
            CubeOfficeAppCore.var_global.frm_vistapanor.DistPtoVis = R2S3D.DistPtoVis
            CubeOfficeAppCore.var_global.frm_vistapanor.AngOriz = R2S3D.AngOriz
            CubeOfficeAppCore.var_global.frm_vistapanor.AngVert = R2S3D.AngVert
            CubeOfficeAppCore.var_global.frm_vistapanor.OrigineVista3DX = R2S3D.OrigineVista3D.x
            CubeOfficeAppCore.var_global.frm_vistapanor.OrigineVista3DY = R2S3D.OrigineVista3D.y
            CubeOfficeAppCore.var_global.frm_vistapanor.OrigineVista3DZ = R2S3D.OrigineVista3D.z
            ' Elevation is narrowed to Single for the panoramic form.
            CubeOfficeAppCore.var_global.frm_vistapanor.Elevazione = CSng(Me.rito.Elevazione)
            ' The panoramic view is redrawn with False right after its state is updated, so it
            ' matches this frame.
            CubeOfficeAppCore.var_global.frm_vistapanor.DisegnaVistaPanoramica(False)
        End If

    End Sub

End Class

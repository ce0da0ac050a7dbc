' Draws selection highlights in a 3D view and finds which outline lies under the cursor. Every 3D
' point goes through the same three steps: subtract the view origin R2S3D.OrigineVista3D, project
' it with From3Dto2DX/From3Dto2DY using the sines and cosines of the horizontal and vertical view
' angles, then map it to pixels with RealToScreenX3D/RealToScreenY3D. EvidenziaSelezione3D strokes
' every selected drawing entity into the off-screen buffer GBuffers.BufferGraphic3D and then
' copies the buffer bitmap onto PicCAD3D. SelezionaContorno3D returns, through its ByRef
' arguments, the outline index and segment index hit near a screen point, and EvidenziaContorno3D
' strokes one outline by index, so its Snap_i can take the value SelezionaContorno3D produced. All
' three read the current R2S3D view state on each call, so picking and highlighting agree only
' while that view is unchanged.
Imports System.Math
Imports CubeOfficeAppCore
Imports CubeDoc
Imports CubeDoc.CubeDocument
Imports CubeDoc.Types
Imports AppShared

Partial Public Class frm_CAD3D
    Inherits AppSharedCS.STX_ControlBehavior_Form

    '///Buffers grafici appplicativi

    '///Interfaccia di calcolo coordinate dello schermo a partire dalle coordinate reali

    Friend Sub EvidenziaSelezione3D(ByVal DimFontTB As Single, ByVal CmdIS As CmdInputState.CmdInputStateHolder)

        ' The highlight pen takes the 3D buffer's background colour from GBuffers.BkColor3D, not a
        ' fixed colour, so changing BkColor3D also changes how selected entities look.
        Dim curPenColor As System.Drawing.Color = GBuffers.BkColor3D

        ' '-----> 3D:inizio

        '///Riferimenti oggetto grafico 
        Dim g_circle As CubeOfficeAppCore.ExtendedGraphics = GBuffers.BufferGraphic3D

        ' The view distance and view origin are read once into locals and reused for every vertex
        ' of every entity below, so every entity in one call is projected with the same view.
        Dim DistPtoVis As Double = R2S3D.DistPtoVis
        ' co_punto_oss is subtracted from every vertex before projection, so
        ' From3Dto2DX/From3Dto2DY always receive coordinates relative to the view origin, not
        ' absolute model coordinates.
        Dim co_punto_oss As co3d = R2S3D.OrigineVista3D

        '///Riferimento documento
        Dim CadD As CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument
        Dim TabLayers As CubeLayers = CadD.GetLayers
        Dim TabPtTopo As CubePuntiTopo = CadD.GetPuntiTopo
        Dim TabStyleLT As CubeTabStyleLT = CadD.GetLineTable
        ' Only the entity table is walked below, by index from 1 to GetCount inclusive, so an
        ' empty table draws nothing but still reaches the buffer copy at the end.
        Dim TabEntDi As CubeEntDisPianta = CadD.GetEntDisPianta


        '///Calcolo Funzioni trigonomeriche di base
        Dim sin_A_z, cos_A_z As Double
        ' Angles are scaled by π/200, so 200 units are π radians and a full turn is 400. For
        ' example, AngOriz = 100 gives sin 1 and cos about 0. The trig is done once per call, not
        ' once per vertex.
        With R2S3D
            sin_A_z = Math.Sin(.AngOriz * Math.PI / 200)
            cos_A_z = Math.Cos(.AngOriz * Math.PI / 200)
        End With

        ' The vertical angle uses the same π/200 scaling. Both sine/cosine pairs are passed
        ' unchanged to every From3Dto2DX/From3Dto2DY call in this method, so the X and Y of one
        ' point are projected with identical angles.
        Dim sin_A_h, cos_A_h As Double
        With R2S3D
            sin_A_h = Math.Sin(.AngVert * Math.PI / 200)
            cos_A_h = Math.Cos(.AngVert * Math.PI / 200)
        End With

        '///Creo un oggetto Grafico3D che gestisce il calcolo delle traslazioni dello spazio del modello entro le dimensioni della del PictureBox
        '///Gli porto anche "OrigineVista3D" = co_punto_oss come il punto rispetto a cui farà la traslazione delle coinormate save -> mondo
        Dim Gra3D As New CubeOfficeAppCore.Graf3D( _
                    R2S3D.OrigineVista3D.x, _
                    R2S3D.OrigineVista3D.y, _
                    R2S3D.OrigineVista3D.z, _
                    R2S3D.AngOriz, R2S3D.AngVert, _
                    R2S3D.DistPtoVis, _
                    R2S3D.FattScreen3D, _
                    CType(R2S3D.FinX3D, Short), _
                    CType(R2S3D.FinY3D, Short), _
                    R2S3D.MinX3D, _
                    R2S3D.MinY3D)

        '///Oggetti GDI relativi all'evidenziamento
        Dim penSel As New System.Drawing.Pen(curPenColor)
        ' The selection pen is 5 px wide and dashed. It strokes every outline case except the
        ' filled closed regions, and it is disposed only after the loop.
        penSel.Width = 5
        penSel.DashStyle = Drawing2D.DashStyle.Dash
        Dim penEvSag As New System.Drawing.Pen(Color.Gray)
        penEvSag.Width = 1
        penEvSag.DashStyle = Drawing2D.DashStyle.Dot

        '///Disegno le entità di tipo blocco ed entity
        '///--------------------------------------->>>
        For j As Int32 = 1 To TabEntDi.GetCount

            ' Entities are fetched by the same 1-based index j that is later passed to
            ' PuntiNotevoliEnt3D, so both refer to the same entity.
            Dim ptrEnt As CubeDoc.Types.Disegno = TabEntDi.EntDisPiantaByIndex(j)

            ' Only entities whose Sel flag is True are drawn. Unselected entities skip the outline
            ' drawing and the key-point step entirely.
            If ptrEnt.Sel = True Then
                ' The Try covers one entity at a time. Any exception shows a message box and the
                ' loop moves to the next entity, so several failing entities give several boxes
                ' and the buffer copy at the end still happens.
                Try
                    '///-------------------------------->
                    Select Case ptrEnt.EntityType
                        ' For lines and 3D polylines only VertexCoords(1) and VertexCoords(2) are
                        ' used, giving a single segment; further vertices are not drawn here. Each
                        ' endpoint is translated, projected and mapped twice, once for screen X
                        ' and once for screen Y, and the results go straight to DrawLine without
                        ' integer conversion.
                        Case CubeDoc.Types.EntityTypeEnum.ENT_POL_LINE, CubeDoc.Types.EntityTypeEnum.ENT_POL_LINE3D
                            With ptrEnt
                                '///Linee/Polilinee
                                g_circle.DrawLine( _
                                    penSel, _
                                    R2S3D.RealToScreenX3D( _
                                        From3Dto2DX(DistPtoVis, _
                                                        sin_A_z, _
                                                        sin_A_h, _
                                                        cos_A_z, _
                                                        cos_A_h, _
                                                        .VertexCoords(1).x - co_punto_oss.x, _
                                                        .VertexCoords(1).y - co_punto_oss.y, _
                                                        .VertexCoords(1).z - co_punto_oss.z)), _
                                    R2S3D.RealToScreenY3D( _
                                        From3Dto2DY(DistPtoVis, _
                                                        sin_A_z, _
                                                        sin_A_h, _
                                                        cos_A_z, _
                                                        cos_A_h, _
                                                        .VertexCoords(1).x - co_punto_oss.x, _
                                                        .VertexCoords(1).y - co_punto_oss.y, _
                                                        .VertexCoords(1).z - co_punto_oss.z)), _
                                    R2S3D.RealToScreenX3D( _
                                        From3Dto2DX(DistPtoVis, _
                                                        sin_A_z, _
                                                        sin_A_h, _
                                                        cos_A_z, _
                                                        cos_A_h, _
                                                        .VertexCoords(2).x - co_punto_oss.x, _
                                                        .VertexCoords(2).y - co_punto_oss.y, _
                                                        .VertexCoords(2).z - co_punto_oss.z)), _
                                    R2S3D.RealToScreenY3D( _
                                        From3Dto2DY(DistPtoVis, _
                                                        sin_A_z, _
                                                        sin_A_h, _
                                                        cos_A_z, _
                                                        cos_A_h, _
                                                        .VertexCoords(2).x - co_punto_oss.x, _
                                                        .VertexCoords(2).y - co_punto_oss.y, _
                                                        .VertexCoords(2).z - co_punto_oss.z)))
                            End With

                            '///Disegnato
                            '///----------------------------------->
                        Case CubeDoc.Types.EntityTypeEnum.ENT_CIRC_FULL
                            ' For circles the centre is VertexCoords(1) and the radius is
                            ' VertexCoords(2).x. All points stay at the centre's Z, so the circle
                            ' lies in a horizontal plane. The offsets are r·sin(a) in X and
                            ' r·cos(a) in Y, so sample 0 (a = 0) sits at (cx, cy + r).
                            With ptrEnt
                                '///Cerchi

                                Dim cir_vert(400) As Point, angolo_pas_cc, angolo_cc As Double
                                Dim n_cc As Integer
                                ' 401 samples are taken, n_cc from 0 to 400, filling cir_vert(0)
                                ' through cir_vert(400). The angle grows by the same fixed step
                                ' each time, and DrawPolygon closes the outline back to the first
                                ' sample.
                                For n_cc = 0 To 400
                                    angolo_pas_cc = 0.015707963267948967
                                    angolo_cc = angolo_pas_cc * n_cc
                                    ' CType to Int32 rounds to the nearest integer (ties to even)
                                    ' and throws OverflowException if the projected pixel value is
                                    ' outside the Int32 range. Such an exception lands in the
                                    ' Catch below, and no part of this circle is drawn.
                                    cir_vert(n_cc).X = CType(R2S3D.RealToScreenX3D( _
                                                                 From3Dto2DX(DistPtoVis, _
                                                                                 sin_A_z, _
                                                                                 sin_A_h, _
                                                                                 cos_A_z, _
                                                                                 cos_A_h, _
                                                                                 .VertexCoords(1).x - co_punto_oss.x + (.VertexCoords(2).x * Math.Sin(angolo_cc)), _
                                                                                 .VertexCoords(1).y - co_punto_oss.y + (.VertexCoords(2).x * Math.Cos(angolo_cc)), _
                                                                                 .VertexCoords(1).z - co_punto_oss.z)), Int32)

                                    cir_vert(n_cc).Y = CType(R2S3D.RealToScreenY3D( _
                                                                 From3Dto2DY(DistPtoVis, _
                                                                                 sin_A_z, _
                                                                                 sin_A_h, _
                                                                                 cos_A_z, _
                                                                                 cos_A_h, _
                                                                                 .VertexCoords(1).x - co_punto_oss.x + (.VertexCoords(2).x * Math.Sin(angolo_cc)), _
                                                                                 .VertexCoords(1).y - co_punto_oss.y + (.VertexCoords(2).x * Math.Cos(angolo_cc)), _
                                                                                 .VertexCoords(1).z - co_punto_oss.z)), Int32)
                                Next


                                '////Ruoto e trasferisco il cerchio ora che ho finito le coordinate 
                                '////nel sistema di rifermento globale.
                                g_circle.DrawPolygon(penSel, cir_vert)

                            End With
                            '///Disegnato
                            '///----------------------------------->
                        Case CubeDoc.Types.EntityTypeEnum.ENT_ARC_ELLIPSE
                            ' For arcs the centre is VertexCoords(1) and the radius is
                            ' VertexCoords(2).x. The start angle VertexCoords(2).y and the sweep
                            ' VertexCoords(2).z go directly into Math.Sin/Math.Cos, so they are in
                            ' radians, unlike the view angles.
                            With ptrEnt

                                '///Ellissi
                                Dim cir_vert(400) As Point
                                Dim n_cc As Int16
                                Dim angolo_pas_cc As Double
                                Dim angolo_cc As Double
                                For n_cc = 0 To 400
                                    ' The step is sweep/400, so the 401 samples run from the start
                                    ' angle to start + sweep. For example, start 0 and sweep π put
                                    ' sample 200 at π/2 and sample 400 at π. A sweep of 0
                                    ' collapses every sample onto one point.
                                    angolo_pas_cc = .VertexCoords(2).z / 400
                                    angolo_cc = angolo_pas_cc * n_cc + .VertexCoords(2).y
                                    ' Adding π/2 turns sin into cos and cos into −sin, so the
                                    ' offsets become (r·cos a, −r·sin a). Thus a = 0 gives (cx +
                                    ' r, cy) and a = π/2 gives (cx, cy − r). Unlike the circle
                                    ' case, the points are joined with DrawLines, so the arc stays
                                    ' open.
                                    cir_vert(n_cc).X = CType(R2S3D.RealToScreenX3D( _
                                                                 From3Dto2DX(DistPtoVis, sin_A_z, sin_A_h, cos_A_z, cos_A_h, _
                                                                             .VertexCoords(1).x - co_punto_oss.x + (.VertexCoords(2).x * Math.Sin(angolo_cc + Math.PI / 2)), _
                                                                             .VertexCoords(1).y - co_punto_oss.y + (.VertexCoords(2).x * Math.Cos(angolo_cc + Math.PI / 2)), _
                                                                             .VertexCoords(1).z - co_punto_oss.z)), Int32)
                                    cir_vert(n_cc).Y = CType(R2S3D.RealToScreenY3D( _
                                                                 From3Dto2DY(DistPtoVis, sin_A_z, sin_A_h, cos_A_z, cos_A_h, _
                                                                             .VertexCoords(1).x - co_punto_oss.x + (.VertexCoords(2).x * Math.Sin(angolo_cc + Math.PI / 2)), _
                                                                             .VertexCoords(1).y - co_punto_oss.y + (.VertexCoords(2).x * Math.Cos(angolo_cc + Math.PI / 2)), _
                                                                             .VertexCoords(1).z - co_punto_oss.z)), Int32)
                                Next

                                '////Ruoto e trasferisco il cerchio ora che ho finito
                                '////le coordinate nel sistema di rifermento globale.
                                '////%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
                                g_circle.DrawLines(penSel, cir_vert)
                            End With

                            '///Disegnato
                            '///----------------------------------->
                        Case CubeDoc.Types.EntityTypeEnum.ENT_POL_REG
                            ' TipoLin selects the drawing. A value of 0, −1 or −2 gives a filled
                            ' closed region, a positive value gives an open polyline, and any
                            ' other negative value draws no outline, though key points are still
                            ' drawn below.
                            With ptrEnt
                                If .TipoLin = 0 Or .TipoLin = -1 Or .TipoLin = -2 Then
                                    '///Polilinee close
                                    Dim vert_screen(.Num - 1) As Point
                                    ' VertexCoords is read from 1 to Num while vert_screen is
                                    ' 0-based with Num slots, hence the n_vs − 1 index. Each
                                    ' vertex is translated, projected, mapped and rounded to Int32
                                    ' exactly like the other cases.
                                    For n_vs As Int32 = 1 To .Num
                                        vert_screen(n_vs - 1).X = _
                                         CType(R2S3D.RealToScreenX3D( _
                                          From3Dto2DX(DistPtoVis, _
                                                      sin_A_z, _
                                                      sin_A_h, _
                                                      cos_A_z, _
                                                      cos_A_h, _
                                                      .VertexCoords(n_vs).x - co_punto_oss.x, _
                                                      .VertexCoords(n_vs).y - co_punto_oss.y, _
                                                      .VertexCoords(n_vs).z - co_punto_oss.z)), Int32)

                                        vert_screen(n_vs - 1).Y = _
                                            CType(R2S3D.RealToScreenY3D( _
                                             From3Dto2DY(DistPtoVis, _
                                                         sin_A_z, _
                                                         sin_A_h, _
                                                         cos_A_z, _
                                                         cos_A_h, _
                                                         .VertexCoords(n_vs).x - co_punto_oss.x, _
                                                         .VertexCoords(n_vs).y - co_punto_oss.y, _
                                                         .VertexCoords(n_vs).z - co_punto_oss.z)), Int32)

                                    Next

                                    ' Closed regions are filled with a gray cross hatch over a
                                    ' background of alpha 1, so whatever lies beneath stays almost
                                    ' fully visible. penSel is not used for this case.
                                    Dim objBru As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Cross, Color.Gray, System.Drawing.Color.FromArgb(1, 255, 255, 255))
                                    g_circle.FillPolygon(objBru, vert_screen)
                                    ' The brush is created and disposed for each filled entity,
                                    ' right after its fill, so no GDI brush outlives the entity.
                                    objBru.Dispose()

                                ' Positive TipoLin builds the same 0-based screen array as the
                                ' closed case, but strokes it instead of filling it.
                                ElseIf .TipoLin > 0 Then
                                    '///Poliline open
                                    Dim vert_screen(.Num - 1) As Point
                                    For n_vs As Int32 = 1 To .Num
                                        vert_screen(n_vs - 1).X = _
                                         CType(R2S3D.RealToScreenX3D( _
                                          From3Dto2DX(DistPtoVis, _
                                                      sin_A_z, _
                                                      sin_A_h, _
                                                      cos_A_z, _
                                                      cos_A_h, _
                                                      .VertexCoords(n_vs).x - co_punto_oss.x, _
                                                      .VertexCoords(n_vs).y - co_punto_oss.y, _
                                                      .VertexCoords(n_vs).z - co_punto_oss.z)), Int32)

                                        vert_screen(n_vs - 1).Y = _
                                            CType(R2S3D.RealToScreenY3D( _
                                             From3Dto2DY(DistPtoVis, _
                                                         sin_A_z, _
                                                         sin_A_h, _
                                                         cos_A_z, _
                                                         cos_A_h, _
                                                         .VertexCoords(n_vs).x - co_punto_oss.x, _
                                                         .VertexCoords(n_vs).y - co_punto_oss.y, _
                                                         .VertexCoords(n_vs).z - co_punto_oss.z)), Int32)

                                    Next

                                    ' DrawLines joins the vertices in order and does not add a
                                    ' closing edge from the last vertex back to the first.
                                    g_circle.DrawLines(penSel, vert_screen)
                                End If
                            End With
                            '///Disegnato
                            '///----------------------------------->
                        Case CubeDoc.Types.EntityTypeEnum.ENT_TEXT_CHAR, _
                            CubeDoc.Types.EntityTypeEnum.ENT_TEXT_STR_NOP, _
                            CubeDoc.Types.EntityTypeEnum.ENT_TEXT_STR, _
                            CubeDoc.Types.EntityTypeEnum.ENT_POINT_XYZ, _
                            CubeDoc.Types.EntityTypeEnum.ENT_PUNTO_NOLAY, _
                            CubeDoc.Types.EntityTypeEnum.ENT_PUNTO

                            '////------------------>>
                            Dim vert(1) As Point
                            ' For texts and points each vertex n is joined to vertex n + 1, so Num
                            ' vertices give Num − 1 separate segments and a single vertex draws
                            ' nothing. vert is shared across iterations, and both endpoints are
                            ' overwritten before each draw.
                            With ptrEnt
                                For n_linea As Int32 = 1 To .Num

                                    '///Primo vertice
                                    vert(0).X = CType( _
                                                       R2S3D.RealToScreenX3D( _
                                                            From3Dto2DX(DistPtoVis, _
                                                                        sin_A_z, _
                                                                        sin_A_h, _
                                                                        cos_A_z, _
                                                                        cos_A_h, _
                                                                        .VertexCoords(n_linea).x - co_punto_oss.x, _
                                                                        .VertexCoords(n_linea).y - co_punto_oss.y, _
                                                                        .VertexCoords(n_linea).z - co_punto_oss.z) _
                                                        ), Int32 _
                                                    )

                                    vert(0).Y = CType(R2S3D.RealToScreenY3D( _
                                        From3Dto2DY(DistPtoVis, _
                                                    sin_A_z, _
                                                    sin_A_h, _
                                                    cos_A_z, _
                                                    cos_A_h, _
                                                    .VertexCoords(n_linea).x - co_punto_oss.x, _
                                                    .VertexCoords(n_linea).y - co_punto_oss.y, _
                                                    .VertexCoords(n_linea).z - co_punto_oss.z)), Int32)

                                    '///Secondo vertice
                                    If n_linea < .Num Then
                                        ' The second endpoint is computed only before the last
                                        ' vertex, because VertexCoords(n_linea + 1) is read only
                                        ' while n_linea < Num.
                                        vert(1).X = CType(R2S3D.RealToScreenX3D( _
                                            From3Dto2DX(DistPtoVis, _
                                                        sin_A_z, _
                                                        sin_A_h, _
                                                        cos_A_z, _
                                                        cos_A_h, _
                                                        .VertexCoords(n_linea + 1).x - co_punto_oss.x, _
                                                        .VertexCoords(n_linea + 1).y - co_punto_oss.y, _
                                                        .VertexCoords(n_linea + 1).z - co_punto_oss.z)), Int32)

                                        vert(1).Y = CType( _
                                                           R2S3D.RealToScreenY3D( _
                                                            From3Dto2DY(DistPtoVis, _
                                                                        sin_A_z, _
                                                                        sin_A_h, _
                                                                        cos_A_z, _
                                                                        cos_A_h, _
                                                                        .VertexCoords(n_linea + 1).x - co_punto_oss.x, _
                                                                        .VertexCoords(n_linea + 1).y - co_punto_oss.y, _
                                                                        .VertexCoords(n_linea + 1).z - co_punto_oss.z) _
                                                               ), Int32 _
                                                        )

                                        ' OutOfScreen3D is called with True here (False in
                                        ' SelezionaContorno3D). When it returns True the segment
                                        ' is skipped; otherwise it is drawn with the already
                                        ' rounded integer pixel coordinates.
                                        If (OutOfScreen3D(vert(0).X, vert(0).Y, vert(1).X, vert(1).Y, True)) Then
                                        Else
                                            g_circle.DrawLine(penSel, vert(0).X, vert(0).Y, vert(1).X, vert(1).Y)
                                        End If
                                    End If
                                Next
                            End With

                            '<<<<<------------------
                        Case CubeDoc.Types.EntityTypeEnum.ENT_MESH_RECT
                            ' For mesh rectangles VertexCoords(1) to (3) go into vert(0) to
                            ' vert(2). vert(3) repeats vert(0), so DrawLines returns to the start
                            ' and draws three edges forming a closed outline.
                            With ptrEnt
                                Dim vert(3) As Point
                                For n_II As Int32 = 1 To 3
                                    '///Primo vertice
                                    vert(n_II - 1).X = CType(R2S3D.RealToScreenX3D( _
                                        From3Dto2DX(DistPtoVis, _
                                                    sin_A_z, _
                                                    sin_A_h, _
                                                    cos_A_z, _
                                                    cos_A_h, _
                                                    .VertexCoords(n_II).x - co_punto_oss.x, _
                                                    .VertexCoords(n_II).y - co_punto_oss.y, _
                                                    .VertexCoords(n_II).z - co_punto_oss.z)), Int32)

                                    vert(n_II - 1).Y = CType(R2S3D.RealToScreenY3D( _
                                        From3Dto2DY(DistPtoVis, _
                                                    sin_A_z, _
                                                    sin_A_h, _
                                                    cos_A_z, _
                                                    cos_A_h, _
                                                    .VertexCoords(n_II).x - co_punto_oss.x, _
                                                    .VertexCoords(n_II).y - co_punto_oss.y, _
                                                    .VertexCoords(n_II).z - co_punto_oss.z)), Int32)
                                Next
                                vert(3) = vert(0)

                                '///Rettangolo Disegnato
                                g_circle.DrawLines(penSel, vert)
                            End With
                        ' For terrain meshes, n_II takes the values 1, 3 and 5, pairing vertices
                        ' (1,2), (3,4) and (5,6) into three separate segments, so VertexCoords
                        ' must hold at least six entries. The projected values go to DrawLine
                        ' without conversion to Int32.
                        Case CubeDoc.Types.EntityTypeEnum.ENT_MESH_TERR
                            With ptrEnt
                                For n_II As Int32 = 1 To 6 Step 2
                                    '///Segmento tra due vertici consecutivi
                                    g_circle.DrawLine( _
                                        penSel, _
                                        R2S3D.RealToScreenX3D( _
                                            From3Dto2DX(DistPtoVis, _
                                                        sin_A_z, _
                                                        sin_A_h, _
                                                        cos_A_z, _
                                                        cos_A_h, _
                                                        .VertexCoords(n_II).x - co_punto_oss.x, _
                                                        .VertexCoords(n_II).y - co_punto_oss.y, _
                                                        .VertexCoords(n_II).z - co_punto_oss.z)), _
                                        R2S3D.RealToScreenY3D( _
                                            From3Dto2DY(DistPtoVis, _
                                                        sin_A_z, _
                                                        sin_A_h, _
                                                        cos_A_z, _
                                                        cos_A_h, _
                                                        .VertexCoords(n_II).x - co_punto_oss.x, _
                                                        .VertexCoords(n_II).y - co_punto_oss.y, _
                                                        .VertexCoords(n_II).z - co_punto_oss.z)), _
                                        R2S3D.RealToScreenX3D( _
                                            From3Dto2DX(DistPtoVis, _
                                                        sin_A_z, _
                                                        sin_A_h, _
                                                        cos_A_z, _
                                                        cos_A_h, _
                                                        .VertexCoords(n_II + 1).x - co_punto_oss.x, _
                                                        .VertexCoords(n_II + 1).y - co_punto_oss.y, _
                                                        .VertexCoords(n_II + 1).z - co_punto_oss.z)), _
                                        R2S3D.RealToScreenY3D( _
                                            From3Dto2DY(DistPtoVis, _
                                                        sin_A_z, _
                                                        sin_A_h, _
                                                        cos_A_z, _
                                                        cos_A_h, _
                                                        .VertexCoords(n_II + 1).x - co_punto_oss.x, _
                                                        .VertexCoords(n_II + 1).y - co_punto_oss.y, _
                                                        .VertexCoords(n_II + 1).z - co_punto_oss.z)))
                                Next

                            End With

                        ' Other entity types draw no outline, but if selected they still reach the
                        ' key-point step below.
                        Case Else
                    End Select
                    '///---------------------------------->>
                    '////Disegnare i punti noti
                    '///-------------------------------------->>
                    If CmdIS.VarCmdP = "" Then
                        ' Gra3D is built from the same R2S3D view parameters as the projection
                        ' above and is used only here, to draw the key points of entity j onto the
                        ' same buffer. This happens only when CmdIS.VarCmdP is an empty string,
                        ' and inside the Try, so its exceptions are reported the same way.
                        Gra3D.PuntiNotevoliEnt3D(j, g_circle)
                    End If
                Catch ex As Exception
                    ' The message text is the exception message followed by catalogue message 475
                    ' on a new line, with catalogue message 458 as the title, both from MsgLoader.
                    MessageBox.Show(ex.Message & vbCrLf & MsgLoader.GetMsg(475), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        Next
        '///---------------------------------------<<

        '///RESET
        penSel.Dispose()
        penEvSag.Dispose()
        Gra3D = Nothing
        '///---------------------------------------------------------->>>>
        '///---------------------------------------------------------->>>>

        '///Visualizza Buffer Grafico
        If Not (IsNothing(GBuffers.BufferBitmap3D)) Then
            ' Everything above drew into the off-screen buffer, and only this copy puts it on
            ' PicCAD3D at (0,0). If BufferBitmap3D is Nothing the screen is not refreshed. Using
            ' disposes the Graphics obtained from CreateGraphics.
            Using gPic As System.Drawing.Graphics = PicCAD3D.CreateGraphics
                gPic.DrawImage(GBuffers.BufferBitmap3D, 0, 0)
            End Using
        End If


        '///---------------------------------------->>
        ' '-----> 3D:fine
    End Sub


    ''' <summary>
    ''' Strokes the outline at index Snap_i of the outline table into BufferGr with a 3 px dotted
    ''' pen in PicCAD3D's background colour. Nothing is copied to PicCAD3D here, so the stroke
    ''' appears only once the buffer is shown. There is no Try, so a CType overflow in the loop
    ''' reaches the caller.
    ''' </summary>
    Public Sub EvidenziaContorno3D(ByVal Snap_i As Int32, _
    ByVal BufferGr As CubeOfficeAppCore.ExtendedGraphics)

        '///Riferimenti oggetto grafico
        If (IsNothing(BufferGr)) Then
            ' A Nothing buffer falls back to the shared 3D buffer. BufferGr is ByVal, so this
            ' reassignment does not change the caller's variable.
            BufferGr = GBuffers.BufferGraphic3D
        End If
        Dim CadD As CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument
        Dim TabCnt As CubeContorni = CadD.GetContorni
        ' Snap_i is used as the index as given, so callers pass the value SelezionaContorno3D
        ' returned or another valid outline index.
        Dim ptrCnt As Contorno = TabCnt.ContornoByIndex(Snap_i)

        '///Calcolo Funzioni trigonomeriche di base
        Dim sin_A_z, cos_A_z As Double
        ' The same π/200 angle scaling as in EvidenziaSelezione3D is used. Here the view distance
        ' and origin are read from R2S3D on each vertex instead of being cached.
        sin_A_z = Math.Sin(R2S3D.AngOriz * Math.PI / 200)
        cos_A_z = Math.Cos(R2S3D.AngOriz * Math.PI / 200)

        Dim sin_A_h, cos_A_h As Double
        sin_A_h = Math.Sin(R2S3D.AngVert * Math.PI / 200)
        cos_A_h = Math.Cos(R2S3D.AngVert * Math.PI / 200)

        '///Icono Punto
        Dim penSel As New System.Drawing.Pen(PicCAD3D.BackColor)
        penSel.Width = 3
        penSel.DashStyle = Drawing2D.DashStyle.Dot

        ' Only outlines with Tipo greater than zero and an allocated vertex array are drawn. Other
        ' outlines leave the buffer untouched, and the pen is still disposed.
        If (ptrCnt.Tipo > 0 And Not IsNothing(ptrCnt.vertex)) Then

            '///Sotto entita'
            Dim vert_screen() As Point
            ' The array holds NumV points, indices 0 to NumV − 1, filled from vertex(1) to
            ' vertex(NumV). DrawLines connects them without a closing edge.
            ReDim vert_screen(ptrCnt.NumV - 1)
            For n_i As Int32 = 1 To ptrCnt.NumV
                vert_screen(n_i - 1).X = CType(R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, sin_A_z, sin_A_h, cos_A_z, cos_A_h, ptrCnt.vertex(n_i).x - R2S3D.OrigineVista3D.x, ptrCnt.vertex(n_i).y - R2S3D.OrigineVista3D.y, ptrCnt.vertex(n_i).z - R2S3D.OrigineVista3D.z)), Int32)
                vert_screen(n_i - 1).Y = CType(R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, sin_A_z, sin_A_h, cos_A_z, cos_A_h, ptrCnt.vertex(n_i).x - R2S3D.OrigineVista3D.x, ptrCnt.vertex(n_i).y - R2S3D.OrigineVista3D.y, ptrCnt.vertex(n_i).z - R2S3D.OrigineVista3D.z)), Int32)
            Next
            BufferGr.DrawLines(penSel, vert_screen)

        End If
        penSel.Dispose()

    End Sub

    ''' <summary>
    ''' Hit test at the screen point (cdsx, cdsy). A square of half-side ris_scr pixels is built
    ''' around it, its corners are converted to projected real coordinates, and each segment of each
    ''' visible, unlocked outline is tested against the square's two diagonals. Snap_i receives the
    ''' outline index and Snap_Sub_i the index of the segment's first vertex; both stay 0 when
    ''' nothing is hit.
    ''' </summary>
    Public Sub SelezionaContorno3D(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Int32, ByRef Snap_Sub_i As Int32)
        Dim CadD As CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument()
        Dim Layers As CubeLayers = CadD.GetLayers
        Dim Contorni As CubeContorni = CadD.GetContorni
        ' ris_scr is an Int16, so rito.dim_sa multiplied by 8 or 64 must stay within 32767 or the
        ' assignment throws OverflowException.
        Dim ris_scr As Int16
        Dim X As Single
        Dim Y As Single

        Dim X2 As Single
        Dim Y2 As Single
        Dim Ris_intx As Double
        Dim Ris_inty As Double
        ' Only the x and y of each corner are filled; z is never set or read.
        Dim pto(3) As CubeDoc.Types.co3d

        Dim sin_A_z As Double = Math.Sin(R2S3D.AngOriz * Math.PI / 200)
        Dim cos_A_z As Double = Math.Cos(R2S3D.AngOriz * Math.PI / 200)
        Dim sin_A_h As Double = Math.Sin(R2S3D.AngVert * Math.PI / 200)
        Dim cos_A_h As Double = Math.Cos(R2S3D.AngVert * Math.PI / 200)

        ' Both results default to 0, so an early exit or a scan without a hit always reports no
        ' selection.
        Snap_i = 0
        Snap_Sub_i = 0

        '///Controllo della risoluzione usata per il raster 3D
        '///
        ris_scr = rito.dim_sa
        ' The pick half-size starts at rito.dim_sa pixels and grows to eight times that when
        ' (2·ris_scr − 1)/FattScreen3D falls below 0.006. For example, dim_sa 4 and FattScreen3D
        ' 2000 give 7/2000 = 0.0035, so ris_scr becomes 32.
        If ((((ris_scr * 2) - 1) / R2S3D.FattScreen3D) < 0.006) Then ris_scr = (rito.dim_sa * 8)
        ' This second test uses the possibly enlarged ris_scr. Continuing the example, 63/2000 =
        ' 0.0315 keeps 32. With FattScreen3D 200000 instead, 7/200000 sets 32, then 63/200000 =
        ' 0.000315 is below 0.0006, so ris_scr becomes 256.
        If ((((ris_scr * 2) - 1) / R2S3D.FattScreen3D) < 0.0006) Then ris_scr = (rito.dim_sa * 64)

        ' If the ratio is still below 0.0005 after the enlargement, the method reports no hit. For
        ' example, dim_sa 4 and FattScreen3D 2000000 give ris_scr 256 and 511/2000000 ≈ 0.000256,
        ' so it exits here.
        If (((((ris_scr * 2) - 1) / R2S3D.FattScreen3D) < 0.0005)) Then
            Snap_i = 0
            Snap_Sub_i = 0
            Exit Sub
        End If


        '////////////***********************************************"""
        '///Controllo solo se il punto Y si trova entro la fascia immagine+ris_scr


        Dim Num_r_con As Int32 = Contorni.GetCount
        ' The corners are converted with ScreenToRealX3D/ScreenToRealY3D, so they share
        ' coordinates with the From3Dto2DX/From3Dto2DY output used in the intersection tests.
        ' pto(0) to pto(2) forms one diagonal of the square and pto(1) to pto(3) the other.
        pto(0).x = R2S3D.ScreenToRealX3D(cdsx - ris_scr)
        pto(0).y = R2S3D.ScreenToRealY3D(cdsy + ris_scr)

        pto(1).x = R2S3D.ScreenToRealX3D(cdsx + ris_scr)
        pto(1).y = R2S3D.ScreenToRealY3D(cdsy + ris_scr)

        pto(2).x = R2S3D.ScreenToRealX3D(cdsx + ris_scr)
        pto(2).y = R2S3D.ScreenToRealY3D(cdsy - ris_scr)

        pto(3).x = R2S3D.ScreenToRealX3D(cdsx - ris_scr)
        pto(3).y = R2S3D.ScreenToRealY3D(cdsy - ris_scr)

        '///Ciclo che visualizzal'editing
        For i As Int32 = Num_r_con To 1 Step -1
            ' Outlines are scanned from the highest index down, so where outlines overlap the one
            ' with the larger index is reported.
            With Contorni.ContornoByIndex(i)
                ' Outlines of undefined type are skipped without looking at their layer.
                If (.Tipo = CubeDoc.Types.ContornoTypeEnum.CNT_UNDEF) Then
                Else

                    ' The inner With shadows the outer one, so from here a leading dot means the
                    ' layer. The contour must be reached through Contorni.ContornoByIndex(i)
                    ' written in full, as the following lines do.
                    With Layers.LayerByIndex(.layer)
                        ' Outlines on hidden or locked layers, or with no vertex array, cannot be
                        ' picked.
                        If (.Visibile = True And .Bloccato = False And Not IsNothing(Contorni.ContornoByIndex(i).vertex)) Then

                            '///Sotto entita'
                            For n_p As Int32 = 1 To (Contorni.ContornoByIndex(i).NumV - 1)

                                ' Segment n_p joins vertex n_p to n_p + 1 for n_p from 1 to NumV −
                                ' 1, so fewer than two vertices give no segment and no closing
                                ' edge is tested. X, Y, X2 and Y2 are pixel coordinates used only
                                ' by the OutOfScreen3D filter, which skips a segment when it
                                ' returns True.
                                X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, sin_A_z, sin_A_h, cos_A_z, cos_A_h, _
                                Contorni.ContornoByIndex(i).vertex(n_p).x - R2S3D.OrigineVista3D.x, _
                                Contorni.ContornoByIndex(i).vertex(n_p).y - R2S3D.OrigineVista3D.y, _
                                Contorni.ContornoByIndex(i).vertex(n_p).z - R2S3D.OrigineVista3D.z))

                                Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, sin_A_z, sin_A_h, cos_A_z, cos_A_h, _
                                Contorni.ContornoByIndex(i).vertex(n_p).x - R2S3D.OrigineVista3D.x, _
                                Contorni.ContornoByIndex(i).vertex(n_p).y - R2S3D.OrigineVista3D.y, _
                                Contorni.ContornoByIndex(i).vertex(n_p).z - R2S3D.OrigineVista3D.z))


                                X2 = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, sin_A_z, sin_A_h, cos_A_z, cos_A_h, _
                                Contorni.ContornoByIndex(i).vertex(n_p + 1).x - R2S3D.OrigineVista3D.x, _
                                Contorni.ContornoByIndex(i).vertex(n_p + 1).y - R2S3D.OrigineVista3D.y, _
                                Contorni.ContornoByIndex(i).vertex(n_p + 1).z - R2S3D.OrigineVista3D.z))


                                Y2 = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, sin_A_z, sin_A_h, cos_A_z, cos_A_h, _
                                Contorni.ContornoByIndex(i).vertex(n_p + 1).x - R2S3D.OrigineVista3D.x, _
                                Contorni.ContornoByIndex(i).vertex(n_p + 1).y - R2S3D.OrigineVista3D.y, _
                                Contorni.ContornoByIndex(i).vertex(n_p + 1).z - R2S3D.OrigineVista3D.z))

                                '///Controllo che 2 punti siano interni alla fascia di controllo
                                If (OutOfScreen3D(X, Y, X2, Y2, False) = False) Then

                                    '///Controllo intersezione

                                    Dim Intersecato As Boolean = ThpCAD.real_intersection(From3Dto2DX(R2S3D.DistPtoVis, sin_A_z, sin_A_h, cos_A_z, cos_A_h, _
                                                 Contorni.ContornoByIndex(i).vertex(n_p).x - R2S3D.OrigineVista3D.x, _
                                                 Contorni.ContornoByIndex(i).vertex(n_p).y - R2S3D.OrigineVista3D.y, _
                                                 Contorni.ContornoByIndex(i).vertex(n_p).z - R2S3D.OrigineVista3D.z), _
                                                From3Dto2DY(R2S3D.DistPtoVis, sin_A_z, sin_A_h, cos_A_z, cos_A_h, _
                                                 Contorni.ContornoByIndex(i).vertex(n_p).x - R2S3D.OrigineVista3D.x, _
                                                 Contorni.ContornoByIndex(i).vertex(n_p).y - R2S3D.OrigineVista3D.y, _
                                                 Contorni.ContornoByIndex(i).vertex(n_p).z - R2S3D.OrigineVista3D.z), _
                                                 From3Dto2DX(R2S3D.DistPtoVis, sin_A_z, sin_A_h, cos_A_z, cos_A_h, _
                                                 Contorni.ContornoByIndex(i).vertex(n_p + 1).x - R2S3D.OrigineVista3D.x, _
                                                 Contorni.ContornoByIndex(i).vertex(n_p + 1).y - R2S3D.OrigineVista3D.y, _
                                                 Contorni.ContornoByIndex(i).vertex(n_p + 1).z - R2S3D.OrigineVista3D.z), _
                                                From3Dto2DY(R2S3D.DistPtoVis, sin_A_z, sin_A_h, cos_A_z, cos_A_h, _
                                                 Contorni.ContornoByIndex(i).vertex(n_p + 1).x - R2S3D.OrigineVista3D.x, _
                                                 Contorni.ContornoByIndex(i).vertex(n_p + 1).y - R2S3D.OrigineVista3D.y, _
                                                 Contorni.ContornoByIndex(i).vertex(n_p + 1).z - R2S3D.OrigineVista3D.z), _
                                                 pto(0).x, pto(0).y, pto(2).x, pto(2).y, Ris_intx, Ris_inty)

                                    ' The projected segment is first tested against the diagonal
                                    ' pto(0)–pto(2), and only on a miss against pto(1)–pto(3). A
                                    ' segment counts as hit only when it crosses one of the two
                                    ' diagonals. Both tests pass the From3Dto2DX/From3Dto2DY
                                    ' values without RealToScreen mapping, matching the
                                    ' coordinates of pto.
                                    If (Intersecato = False) Then
                                        '///Riprovo Controllo intersezione
                                        If (ThpCAD.real_intersection(From3Dto2DX(R2S3D.DistPtoVis, sin_A_z, sin_A_h, cos_A_z, cos_A_h, _
                                                     Contorni.ContornoByIndex(i).vertex(n_p).x - R2S3D.OrigineVista3D.x, _
                                                     Contorni.ContornoByIndex(i).vertex(n_p).y - R2S3D.OrigineVista3D.y, _
                                                     Contorni.ContornoByIndex(i).vertex(n_p).z - R2S3D.OrigineVista3D.z), _
                                                    From3Dto2DY(R2S3D.DistPtoVis, sin_A_z, sin_A_h, cos_A_z, cos_A_h, _
                                                     Contorni.ContornoByIndex(i).vertex(n_p).x - R2S3D.OrigineVista3D.x, _
                                                     Contorni.ContornoByIndex(i).vertex(n_p).y - R2S3D.OrigineVista3D.y, _
                                                     Contorni.ContornoByIndex(i).vertex(n_p).z - R2S3D.OrigineVista3D.z), _
                                                     From3Dto2DX(R2S3D.DistPtoVis, sin_A_z, sin_A_h, cos_A_z, cos_A_h, _
                                                     Contorni.ContornoByIndex(i).vertex(n_p + 1).x - R2S3D.OrigineVista3D.x, _
                                                     Contorni.ContornoByIndex(i).vertex(n_p + 1).y - R2S3D.OrigineVista3D.y, _
                                                     Contorni.ContornoByIndex(i).vertex(n_p + 1).z - R2S3D.OrigineVista3D.z), _
                                                    From3Dto2DY(R2S3D.DistPtoVis, sin_A_z, sin_A_h, cos_A_z, cos_A_h, _
                                                     Contorni.ContornoByIndex(i).vertex(n_p + 1).x - R2S3D.OrigineVista3D.x, _
                                                     Contorni.ContornoByIndex(i).vertex(n_p + 1).y - R2S3D.OrigineVista3D.y, _
                                                     Contorni.ContornoByIndex(i).vertex(n_p + 1).z - R2S3D.OrigineVista3D.z), _
                                                     pto(1).x, pto(1).y, pto(3).x, pto(3).y, Ris_intx, Ris_inty)) Then

                                            '///Punto d'inserimento trovato
                                            Snap_Sub_i = n_p
                                            ' The first hit ends the search. Later segments of
                                            ' this outline and all lower-index outlines are not
                                            ' tested. A hit between vertices 3 and 4 reports
                                            ' Snap_Sub_i = 3.
                                            Snap_i = i
                                            Exit Sub
                                        End If

                                    Else
                                        '///Punto d'inserimento trovato
                                        Snap_Sub_i = n_p
                                        ' A hit on the first diagonal is reported the same way and
                                        ' ends the search just as early.
                                        Snap_i = i
                                        Exit Sub
                                    End If

                                End If
                            Next
                        End If
                    End With
                End If
            End With
        Next
        '///--------------------------------------->>>

    End Sub

End Class

Imports CubeDoc
Imports CubeDoc.Types
Imports CubeOfficeAppCore
Imports LibrettoMisure
Imports CubeNativeUtils
Imports AppShared.GlobalColorTable



''' <summary>
''' Paints the plan view of the active document into an off-screen graphics buffer, from the bottom
''' layer up: rasters, point clouds, DEMs, coloured terrain maps, fieldbook link lines, and then
''' every CAD entity. DisegnaGrafica is the entry point. It reads all its settings from one
''' DisegnaGraficaParams value, hands fieldbook lines to DrawFieldbookSchemaLines2D, and walks the
''' entity table, turning drawing coordinates into pixels through R2S before drawing each entity
''' type with a small set of shared pens and brushes. The params value must be passed ByRef because
''' a full pass counts the visible entities into ElemVista, and a later fast pass reads that count
''' to decide how many entities to skip. DrawRotatedEllipse is a separate helper that draws a
''' segmented ellipse on whatever Graphics it is given.
''' </summary>
Public Module mdl_DisegnaGrafica


    ''' <summary>
    ''' Everything DisegnaGrafica needs for one paint: the clipper, the off-screen buffer, the
    ''' real-to-screen conversion, the CAD window and the fast-mode settings.
    ''' </summary>
    Public Structure DisegnaGraficaParams
        ''' <summary>
        ''' Used in two ways here: ClipLine trims a LINE's screen coordinates in place, and
        ''' IsLineVisible tests each chord of a POLY curve. The same clipper is also handed to
        ''' RealToScreenClippedLine for fieldbook lines.
        ''' </summary>
        Public clipper As Clipper2D
        ''' <summary>
        ''' Every draw call in DisegnaGrafica targets this buffer. The text, dimension and leader
        ''' cases translate and rotate it, and then reset it before moving on.
        ''' </summary>
        Public BufferGraphic As ExtendedGraphics
        ''' <summary>
        ''' Set to True, this draws only every disp-th entity and stops ElemVista from being
        ''' recounted. It is also passed on to raster, point-cloud and DEM drawing.
        ''' </summary>
        Public Fast As Boolean
        Public NoVideo As Boolean
        ''' <summary>
        ''' Only BackColor is read from the panel. It becomes the colour of the selection pen and of
        ''' the brush that blanks text and dimension boxes.
        ''' </summary>
        Public surface As CubeCustomComponents.CADPanel
        ''' <summary>
        ''' ZoomRasON and RasterBordo are only passed through to GrafPianta.DisegnaRaster. Nothing
        ''' else in this module reads them.
        ''' </summary>
        Public ZoomRasON As Boolean
        Public RasterBordo As Boolean
        ''' <summary>
        ''' Supplies the screen tests OutOfScreen and PointOutGDI, helper drawing routines, the
        ''' active command in CmdIS, and the display switches CurvePoli, TriangleFill and
        ''' NascondiFacce3D.
        ''' </summary>
        Public rito As rito
        ''' <summary>
        ''' RealToScreenX and RealToScreenY map drawing coordinates to pixels. FattScreen is the
        ''' pixels-per-unit factor that sizes radii, boxes and fonts.
        ''' </summary>
        Public R2S As CalcR2S2D
        ''' <summary>
        ''' In and out. A full pass rebuilds it as the count of entities judged visible. A fast pass
        ''' only reads it to choose the skip step.
        ''' </summary>
        Public ElemVista As Integer
        ''' <summary>
        ''' When False, every entity is stroked 1 px wide, whatever thickness the entity or its
        ''' layer sets.
        ''' </summary>
        Public SpessoriVideo As Boolean
        ''' <summary>
        ''' Only used as an argument to GrafPianta.LunghezzaLineeGeoref, for selected lines while
        ''' the georeferencing command is active.
        ''' </summary>
        Public fCAD As ThpCAD
    End Structure


    ''' <summary>
    ''' Draws fieldbook link lines with a 1 px solid pen. Each line is converted to screen and
    ''' clipped in place in vCP; lines that fall wholly off screen are skipped.
    ''' </summary>
    Private Sub DrawFieldbookSchemaLines2D(ByVal G As ExtendedGraphics, ByVal clipper As Clipper2D, ByVal list As List(Of LineaSchemaLib))

        ' One pen serves every line in the list. Only its colour changes per line, so its width
        ' stays at the default 1 px.
        Dim penna As New Pen(Color.Black)
        ' Holds x1, y1, x2, y2. The values go in as drawing coordinates and, after a successful
        ' call, come back as clipped screen coordinates.
        Dim vCP(3) As Double

        ' Set explicitly so each link line is solid.
        penna.DashStyle = Drawing2D.DashStyle.Solid

        For indice As Integer = 0 To list.Count - 1
            vCP(0) = list(indice).StartL.x
            vCP(1) = list(indice).StartL.y
            vCP(2) = list(indice).EndL.x
            vCP(3) = list(indice).EndL.y

            ' The conversion goes through rito.mCAD2DWindow, not through anything in params. When
            ' it returns False the line is skipped and vCP is simply overwritten on the next turn.
            If rito.mCAD2DWindow.RealToScreenClippedLine(clipper, vCP) Then
                ' Each line carries its own colour index into the global colour table, so links in
                ' one list can differ in colour.
                penna.Color = GlobalColorTable.ColorTable(list(indice).Colore)
                G.DrawLine(penna, CSng(vCP(0)), CSng(vCP(1)), CSng(vCP(2)), CSng(vCP(3)))
            End If
        Next

        ' The pen is released once, after the loop.
        penna.Dispose()

    End Sub


    ''' <summary>
    ''' Paints everything in back-to-front order: rasters, point clouds, DEMs, coloured maps,
    ''' fieldbook links, and then the entities, so each later layer covers the earlier ones. params
    ''' is ByRef only because ElemVista is written back.
    ''' </summary>
    Public Sub DisegnaGrafica(ByRef params As DisegnaGraficaParams)
        ' Font size in pixels for the current text-like entity. Each case that draws text
        ' recomputes it before use.
        Dim TextSize As Single

        ' Every collection below is read from the active document, so the paint always shows
        ' whichever document is current at call time.
        Dim doc As CubeDocument = getActiveDocument()
        Dim layers As CubeLayers = doc.GetLayers()
        Dim tabLin As CubeLineTable = doc.GetLineTable()
        Dim entDP As CubeEntDisPianta = doc.GetEntDisPianta()
        Dim dems As CubeDEMs = doc.GetDEMs()
        Dim pointClouds As CubePointClouds = doc.GetPointClouds()
        Dim mappe As CubeMappeTerreno = doc.GetMappeTerreno()


        ' Line-type count passed to every MakePenBrush call alongside the entity.
        Dim NumLin As Short = tabLin.GetCount()

        ' Rasters go first because every later layer paints over them. They are drawn before any
        ' of the pens and brushes below exist.
        GrafPianta.DisegnaRaster(params.BufferGraphic, params.Fast, params.ZoomRasON, params.RasterBordo)

        ' Scratch point array shared by all entity cases. Each case redimensions or replaces it
        ' before use, so no content carries from one entity to the next.
        Dim puntiEnt As PointF()

        ' RettangoloTesto fills slots 1 to 4 with the corners of a text box. Slot 0 is not read
        ' here.
        Dim Loop1(4) As co2d

        ' The three corners of a SOLIDO face in screen pixels.
        Dim penetPunti(2) As PointF
        Dim disp As Integer
        ' Nothing in this method assigns it directly. It is passed to MakePenBrush and then used
        ' to look up tabLin.LineTypeByIndex, which decides between plain and patterned drawing.
        Dim tipoLinIdx As Short
        ' An angle in radians. The text, quote and leader cases reuse and modify it, which is why
        ' they recompute it before drawing arrowheads.
        Dim angolo As Double

        ' Screen coordinates of the two ends of a segment, reused by several cases for on-screen
        ' tests and selection lines.
        Dim xT, yT As Single
        Dim rX, rY As Single
        Dim dimFont As SizeF
        Dim FontT As Font

        ' Painting a text or dimension box with the view's own background colour hides whatever
        ' lies beneath the text.
        Dim pennelloSolidBG As New SolidBrush(params.surface.BackColor)
        ' The starting colour is only a placeholder. Each user sets its own colour first: face
        ' fills, arrowheads and symbol fills.
        Dim pennelloSolid As New SolidBrush(Color.FromArgb(64, Color.White))
        ' One path object is reused for every hatch. It is reset before each hatch is built, so no
        ' segments carry over from the previous one.
        Dim path As New Drawing2D.GraphicsPath
        Dim pathSel As New Drawing2D.GraphicsPath
        ' Selected entities are redrawn with this wide dotted pen in the background colour, which
        ' punches gaps into the line drawn beneath and marks it as selected.
        Dim pennaSel As New Pen(params.surface.BackColor) With {.Width = 5, .DashStyle = Drawing2D.DashStyle.Dot}
        ' Gray dotted pen for secondary outlines: the control polygon of curves and the box around
        ' a selected text.
        Dim pennaCentro As New Pen(Color.Gray) With {.Width = 1, .DashStyle = Drawing2D.DashStyle.Dot}
        ' Main stroke pen. Its starting colour is replaced by MakePenBrush, which the -2 start of
        ' the cache values forces before the first entity is drawn.
        Dim penna As New Pen(GlobalColorTable.ColorTable(6)) With {.Width = 1}
        ' Shared fill brush. Point clouds, DEMs and maps use it before the entity loop, and map
        ' filling leaves its colour set to the last map's.
        Dim pennello As New SolidBrush(GlobalColorTable.ColorTable(6))
        Dim pennaTesto As New Pen(GlobalColorTable.ColorTable(6))


        'DISEGNO LE AREE
        If pointClouds.GetCount() > 0 Then GrafPianta.DisegnaPointClouds(params.BufferGraphic, pennello, params.Fast)

        'DISEGNO LE DEM
        If dems.GetCount() > 0 Then GrafPianta.DisegnaDEM(params.BufferGraphic, pennello, params.Fast)


        'DISEGNO LE MAPPE
        If mappe.GetCount() > 0 And layers.IsLayerVisible(mappe.GetLayer()) Then
            ' Upper bound of the map index. The surrounding check guarantees at least one map.
            Dim N As Integer = mappe.GetCount() - 1
            Dim mappaTerreno As CubeMappaTerreno
            Dim ptArray() As PointF
            Dim enter As Boolean
            Dim nv As Integer

            ' Maps are indexed from 0, unlike entities, which start at 1.
            For nm = 0 To N
                mappaTerreno = mappe.MappaByIndex(nm)
                ' With NumV 0 this makes an empty array, nv becomes -1, the inner loop does not
                ' run, and enter stays False, so nothing is filled.
                ReDim ptArray(mappaTerreno.NumV - 1)
                enter = False
                nv = mappaTerreno.NumV - 1
                For i = 0 To nv

                    ' Map vertices are read from index 0, and every vertex is converted before the
                    ' visibility result is used.
                    ptArray(i).X = params.R2S.RealToScreenX(mappaTerreno.Vertex(i).x)
                    ptArray(i).Y = params.R2S.RealToScreenY(mappaTerreno.Vertex(i).y)

                    If i > 0 Then
                        ' A map is filled if any edge touches the screen. Maps with fewer than two
                        ' vertices are never filled.
                        If Not params.rito.OutOfScreen(ptArray(i - 1).X, ptArray(i - 1).Y, ptArray(i).X, ptArray(i).Y, False) Then
                            enter = True
                        End If
                    End If
                Next

                ' The whole polygon is filled even when only one edge is on screen. GDI+ clips the
                ' rest to the buffer.
                If enter Then
                    ' The map's own colour is assigned straight to the shared brush. MakePenBrush
                    ' later sets it for entities.
                    pennello.Color = mappaTerreno.Colore
                    params.BufferGraphic.FillPolygon(pennello, ptArray)

                End If
            Next

        End If

        'DISEGNO MISURE LIBRETTO (VERSIONE RITO)
        Dim SchemaLibr As SchemaLibretto = Nothing

        ' Fieldbook links are drawn only when the option exists and is switched on.
        AppReferences.RitoIntf.GetRuntimeOption(RitoRuntimeOptionEnum.LibrettoVariable, SchemaLibr)

        ' AndAlso keeps schemaLibrettoOn from being read when no option value was returned.
        If Not IsNothing(SchemaLibr) AndAlso SchemaLibr.schemaLibrettoOn Then

            ' The link lines are rebuilt on every paint before being drawn.
            AppReferences.RitoIntf.CostruisceLineeLibretto()

            ' Both conditions are evaluated, since And does not short-circuit. The GPS lines are
            ' drawn only when there are some and their display flag is set.
            If SchemaLibr.LineeSchemaLibrettoGPS.Count > 0 And SchemaLibr.variabiliSchemaLibretto.visualizzaCollegamentiGPS Then
                DrawFieldbookSchemaLines2D(params.BufferGraphic, params.clipper, SchemaLibr.LineeSchemaLibrettoGPS)
            End If

            ' Polar (TPS) links go through the same drawing routine as GPS links, after them, so
            ' they cover them where they cross.
            If SchemaLibr.LineeSchemaLibrettoTPS.Count > 0 And SchemaLibr.variabiliSchemaLibretto.visualizzaCollegamentiPolare Then
                DrawFieldbookSchemaLines2D(params.BufferGraphic, params.clipper, SchemaLibr.LineeSchemaLibrettoTPS)
            End If

        End If

        ' Entity indexes run from 1 to this count. With 0 entities the loop below does nothing.
        Dim NumEnt As Integer = entDP.GetCount


        ' In fast mode only every disp-th entity is drawn, based on ElemVista, the visible count
        ' taken by the last full pass. For example, 150000 gives disp 4, so entities 1, 5, 9 and
        ' so on are drawn, about a quarter of them. Exactly 50000 still gives 1, and 50001 gives
        ' 2.
        If params.Fast Then
            ' Every value of ElemVista falls into exactly one band, negatives included, so disp is
            ' always at least 1. For example, 1000000 falls in the 20 band, leaving about 50000
            ' drawn, and 3000000 gives 60, again about 50000.
            If params.ElemVista <= 50000 Then
                disp = 1
            ElseIf params.ElemVista > 50000 And params.ElemVista <= 100000 Then
                disp = 2
            ElseIf params.ElemVista > 100000 And params.ElemVista <= 200000 Then
                disp = 4
            ElseIf params.ElemVista > 200000 And params.ElemVista <= 400000 Then
                disp = 8
            ElseIf params.ElemVista > 400000 And params.ElemVista <= 800000 Then
                disp = 12
            ElseIf params.ElemVista > 800000 And params.ElemVista <= 1200000 Then
                disp = 20
            ElseIf params.ElemVista > 1200000 And params.ElemVista <= 2400000 Then
                disp = 40
            ElseIf params.ElemVista > 2400000 Then
                disp = 60
            End If
        Else
            ' A full pass draws every entity.
            disp = 1
            ' A full pass recounts from zero. Every entity actually drawn adds one, and because
            ' params is passed ByRef the total goes back to the caller for the next fast pass.
            params.ElemVista = 0
        End If

        ' The "Prec" values cache the thickness, colour and line type the shared pen and brush
        ' were last built for. MakePenBrush runs only when one of them differs from the current
        ' entity's. They start at -2 so the first entity's comparison differs and the pen is built
        ' before anything is drawn, provided no resolved value is -2.
        Dim pwSpessorePrec As Short = -2, pwSpessore As Short, pwColorePrec As Short = -2, pwTipoLinPrec As Short = -2
        ' Values for the current entity, resolved from the entity or its layer. They are compared
        ' with the "Prec" cache before each draw.
        Dim pwColore As Short, pwTipoLin As Short
        ' Cache used only by flat and gradient hatch fills. It holds the VertexCoords(0).y of the
        ' last filled hatch, narrowed to Short.
        Dim pwColorePrecOld As Short = -2

        ' In fast mode the step skips entities outright. Skipped ones are neither tested nor
        ' drawn, and the pen cache then reflects only the entities actually visited.
        For i As Integer = 1 To NumEnt Step disp

            ' Entities are fetched by 1-based index. The same index i is later passed to
            ' GrafPianta for snap points and line lengths.
            Dim ent As Types.Disegno = entDP.EntDisPiantaByIndex(i)
            ' The entity's layer supplies visibility and the -1 fallbacks for thickness, colour
            ' and line type.
            Dim lay As Types.Layer = layers.LayerByIndex(ent.Layer)

            ' Entities are skipped on hidden layers and when Tipo is 0 or less. Indexes start at
            ' 1. In VertexCoords, geometry starts at 1 and index 0 holds extra values such as
            ' tension, text size or angles.
            If lay.Visibile And ent.Tipo > 0 Then

                ' A value of -1 on the entity means "take it from the layer". With screen
                ' thicknesses off, everything is 1 px.
                If params.SpessoriVideo Then
                    ' With screen thicknesses on, -1 takes the layer thickness. Any other value is
                    ' used as it is.
                    If ent.Spessore = -1 Then
                        pwSpessore = lay.Spessore
                    Else
                        pwSpessore = ent.Spessore
                    End If
                Else
                    ' Colour and line type still resolve normally in this case. Only the width is
                    ' pinned to 1.
                    pwSpessore = 1
                End If

                If ent.Colore = -1 Then
                    pwColore = lay.Colore
                Else
                    pwColore = ent.Colore
                End If

                If ent.TipoLin = -1 Then
                    pwTipoLin = lay.Tipo_linea
                Else
                    pwTipoLin = ent.TipoLin
                End If

                ' Each entity is drawn inside its own Try, so one failure loses only that entity
                ' and the loop carries on.
                Try

                    Select Case ent.Tipo

                        Case EntityTypeEnum.LINE

                            Dim xle1, yle1, xle2, yle2 As Single

                            ' A LINE uses vertices 1 and 2 only. Both ends are converted before
                            ' clipping, so the clip works in pixels.
                            xle1 = params.R2S.RealToScreenX(ent.VertexCoords(1).x)
                            yle1 = params.R2S.RealToScreenY(ent.VertexCoords(1).y)
                            xle2 = params.R2S.RealToScreenX(ent.VertexCoords(2).x)
                            yle2 = params.R2S.RealToScreenY(ent.VertexCoords(2).y)


                            ' After a successful clip, the coordinates drawn are those left by
                            ' ClipLine.
                            If params.clipper.ClipLine(xle1, yle1, xle2, yle2) Then

                                If Not params.Fast Then
                                    ' A line is counted only after it survives the clip, so lines
                                    ' that are fully off screen do not raise the fast-mode step.
                                    params.ElemVista = params.ElemVista + 1
                                End If

                                ' Or evaluates all three comparisons. Any single difference
                                ' triggers a rebuild.
                                If pwSpessorePrec <> pwSpessore Or pwColorePrec <> pwColore Or pwTipoLinPrec <> pwTipoLin Then
                                    ' The entity, the line-type count and the three cache values
                                    ' are all passed in. tipoLinIdx is read from tabLin right
                                    ' after this call.
                                    params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                                End If

                                ' Patterned line types are drawn by DisegnaLineeConMotivo from the
                                ' entity itself, not from the clipped screen coordinates.
                                If Not tabLin.LineTypeByIndex(tipoLinIdx).MultiCaps Then
                                    ' The clipped coordinates are drawn, so endpoints far off
                                    ' screen never reach GDI+.
                                    params.BufferGraphic.DrawLine(penna, xle1, yle1, xle2, yle2)
                                Else
                                    params.rito.DisegnaLineeConMotivo(params.BufferGraphic, ent, penna, tipoLinIdx)
                                End If

                                If ent.Sel Then
                                    ' Drawn over the clipped segment with the wide dotted
                                    ' background pen, after the line itself, so the gaps land on
                                    ' top of it.
                                    params.BufferGraphic.DrawLine(pennaSel, xle1, yle1, xle2, yle2)
                                    ' An empty command shows the entity's snap points. The
                                    ' georeferencing command shows line lengths instead.
                                    If params.rito.CmdIS.VarCmdP = "" Then
                                        ' Snap points are looked up by entity index, not from the
                                        ' local copy in ent.
                                        GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    ElseIf params.rito.CmdIS.VarCmdP = "rastergeoallin" Then
                                        ' DimFontTB and fCAD are passed through for the length
                                        ' labels.
                                        GrafPianta.LunghezzaLineeGeoref(i, params.fCAD, params.rito.DimFontTB, params.BufferGraphic)
                                    End If
                                End If

                            End If
                        Case EntityTypeEnum.CIRCLE
                            ' Circles whose radius is not above Teta are skipped entirely and are
                            ' not counted.
                            If ent.VertexCoords(2).x > Teta Then

                                ' Circles are counted here, before any on-screen or pixel-size
                                ' test, so a circle far off screen or under 1 px still adds to
                                ' ElemVista.
                                If Not params.Fast Then params.ElemVista += 1

                                If pwSpessorePrec <> pwSpessore Or pwColorePrec <> pwColore Or pwTipoLinPrec <> pwTipoLin Then
                                    params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                                End If

                                ' Patterned line types are not drawn with their pattern on
                                ' circles. The pen falls back to a solid dash.
                                If tabLin.LineTypeByIndex(tipoLinIdx).MultiCaps Then
                                    penna.DashStyle = Drawing2D.DashStyle.Solid
                                    ' Setting the cached line type to 0 records that the pen now
                                    ' has a solid dash. The next entity whose line type is not 0
                                    ' then fails the cache check and gets its own pen rebuilt.
                                    pwTipoLinPrec = 0
                                End If

                                ' Radius in pixels must be above 1 and below 100000. For example,
                                ' a radius of 0.5 at FattScreen 10 gives a 10 × 10 px box.
                                If ent.VertexCoords(2).x * params.R2S.FattScreen > 1 And ent.VertexCoords(2).x * params.R2S.FattScreen < 100000 Then
                                    If pwTipoLinPrec = 0 Then
                                        ' Screen Y runs opposite to drawing Y, so the box's
                                        ' top-left corner comes from (x - r, y + r). The same
                                        ' corner is used for every circle and arc here.
                                        params.BufferGraphic.DrawEllipse(penna, params.R2S.RealToScreenX(ent.VertexCoords(1).x - ent.VertexCoords(2).x), params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(2).x), ent.VertexCoords(2).x * 2 * params.R2S.FattScreen, ent.VertexCoords(2).x * 2 * params.R2S.FattScreen)
                                    Else
                                        params.BufferGraphic.DrawEllipse(penna, params.R2S.RealToScreenX(ent.VertexCoords(1).x - ent.VertexCoords(2).x), params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(2).x), ent.VertexCoords(2).x * 2 * params.R2S.FattScreen, ent.VertexCoords(2).x * 2 * params.R2S.FattScreen)
                                    End If

                                    If ent.Sel Then
                                        ' The selection ellipse uses exactly the same box as the
                                        ' circle, so the dotted gaps sit on the outline.
                                        params.BufferGraphic.DrawEllipse(pennaSel, params.R2S.RealToScreenX(ent.VertexCoords(1).x - ent.VertexCoords(2).x), params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(2).x), ent.VertexCoords(2).x * 2 * params.R2S.FattScreen, ent.VertexCoords(2).x * 2 * params.R2S.FattScreen)
                                        ' For circles only snap points are handled. There is no
                                        ' georeferencing branch as there is for lines.
                                        If params.rito.CmdIS.VarCmdP = "" Then GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    End If
                                End If
                            End If

                        Case EntityTypeEnum.ARC
                            If ent.VertexCoords(2).x > Teta Then
                                ' Arcs, like circles, are counted before any size or position
                                ' test.
                                If Not params.Fast Then params.ElemVista = params.ElemVista + 1

                                If pwSpessorePrec <> pwSpessore Or pwColorePrec <> pwColore Or pwTipoLinPrec <> pwTipoLin Then
                                    params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                                End If

                                If tabLin.LineTypeByIndex(tipoLinIdx).MultiCaps Then
                                    penna.DashStyle = Drawing2D.DashStyle.Solid
                                    pwTipoLinPrec = 0
                                End If

                                ' The two branches guard size differently. With a cached line type
                                ' of 0, the full box must be at least 1 px on each side. Otherwise
                                ' the radius in pixels must be above 1, with no upper limit.
                                If pwTipoLinPrec = 0 Then
                                    Dim Px, Py As Single
                                    Dim wid As Single
                                    Dim hgt As Single
                                    Dim sArc, eArc As Single
                                    ' Px and Py are the top-left corner of the circle's bounding
                                    ' box: the centre minus the radius in X, plus the radius in Y.
                                    Px = params.R2S.RealToScreenX(ent.VertexCoords(1).x - ent.VertexCoords(2).x)
                                    Py = params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(2).x)
                                    wid = ent.VertexCoords(2).x * 2 * params.R2S.FattScreen
                                    hgt = ent.VertexCoords(2).x * 2 * params.R2S.FattScreen
                                    ' Start and sweep angles are stored in radians. DrawArc takes
                                    ' degrees and treats the second angle as the sweep, not the
                                    ' end.
                                    sArc = ent.VertexCoords(2).y * 180 / Math.PI
                                    ' For example, a stored start of π/2 gives 90° and a stored
                                    ' sweep of π gives 180°, so the arc covers half the circle
                                    ' from 90°.
                                    eArc = ent.VertexCoords(2).z * 180 / Math.PI
                                    ' GDI+ rejects boxes narrower than 1 px, so arcs below that
                                    ' are skipped.
                                    If wid >= 1 And hgt >= 1 Then
                                        params.BufferGraphic.DrawArc(penna, Px, Py, wid, hgt, sArc, eArc)
                                    End If
                                ElseIf ent.VertexCoords(2).x * params.R2S.FattScreen > 1 Then
                                    params.BufferGraphic.DrawArc(penna, params.R2S.RealToScreenX(ent.VertexCoords(1).x - ent.VertexCoords(2).x), params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(2).x), ent.VertexCoords(2).x * 2 * params.R2S.FattScreen, ent.VertexCoords(2).x * 2 * params.R2S.FattScreen, ent.VertexCoords(2).y * 180 / Math.PI, ent.VertexCoords(2).z * 180 / Math.PI)
                                End If

                                If ent.Sel Then
                                    ' The selection arc is drawn only when the radius is over 3 px
                                    ' on screen.
                                    If ent.VertexCoords(2).x * params.R2S.FattScreen > 3 And ent.VertexCoords(2).x * params.R2S.FattScreen < 100000 Then
                                        params.BufferGraphic.DrawArc(pennaSel, params.R2S.RealToScreenX(ent.VertexCoords(1).x - ent.VertexCoords(2).x), params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(2).x), ent.VertexCoords(2).x * 2 * params.R2S.FattScreen, ent.VertexCoords(2).x * 2 * params.R2S.FattScreen, ent.VertexCoords(2).y * 180 / Math.PI, ent.VertexCoords(2).z * 180 / Math.PI)
                                    End If
                                    ' Snap points are still drawn for a selected arc even when its
                                    ' selection arc was skipped as too small.
                                    If params.rito.CmdIS.VarCmdP = "" Then GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                End If
                            End If

                        Case EntityTypeEnum.ELL
                            ' A point has one vertex. Its screen position is also the top-left of
                            ' the 2 × 2 px square drawn below.
                            xT = params.R2S.RealToScreenX(ent.VertexCoords(1).x)
                            yT = params.R2S.RealToScreenY(ent.VertexCoords(1).y)
                            ' A 1 px box, used only to ask whether the point lies on screen.
                            rX = params.R2S.RealToScreenX(ent.VertexCoords(1).x) + 1
                            rY = params.R2S.RealToScreenY(ent.VertexCoords(1).y) + 1
                            ' A point is counted and drawn only when this test says the tiny box
                            ' is on screen.
                            If params.rito.OutOfScreen(xT, yT, rX, rY, False) = False Then


                                'PUNTO x
                                If Not params.Fast Then params.ElemVista += 1

                                If pwSpessorePrec <> pwSpessore Or pwColorePrec <> pwColore Or pwTipoLinPrec <> pwTipoLin Then
                                    params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                                End If

                                ' Points are always solid. The cache is updated so the next
                                ' entity's pen is rebuilt.
                                penna.DashStyle = Drawing2D.DashStyle.Solid
                                ' Setting the cache to 0 records the forced solid dash, so a
                                ' following entity with a non-zero line type gets its pen rebuilt.
                                pwTipoLinPrec = 0

                                ' The square is filled with the brush, not stroked with the pen,
                                ' so thickness has no effect on points.
                                params.BufferGraphic.FillRectangle(pennello, xT, yT, 2, 2)
                                If ent.Sel Then
                                    ' The selection mark is a 1 px diagonal drawn with the 5 px
                                    ' dotted pen, which covers the point square.
                                    params.BufferGraphic.DrawLine(pennaSel, params.R2S.RealToScreenX(ent.VertexCoords(1).x), params.R2S.RealToScreenY(ent.VertexCoords(1).y), params.R2S.RealToScreenX(ent.VertexCoords(1).x) + 1, params.R2S.RealToScreenY(ent.VertexCoords(1).y) + 1)
                                    If params.rito.CmdIS.VarCmdP = "" Then GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                End If
                            End If

                        Case EntityTypeEnum.POLY
                            ' One screen point per vertex. Vertex u lands in slot u - 1, because
                            ' VertexCoords holds geometry from 1 and puntiEnt is 0-based.
                            ReDim puntiEnt(ent.Num - 1)
                            Dim lPartConSulloSchermo As Boolean = False

                            ' All vertices are converted even after a visible chord has been
                            ' found, because the whole array is needed for drawing.
                            For u As Integer = 1 To ent.Num
                                puntiEnt(u - 1).X = params.R2S.RealToScreenX(ent.VertexCoords(u).x)
                                puntiEnt(u - 1).Y = params.R2S.RealToScreenY(ent.VertexCoords(u).y)

                                If u > 1 Then
                                    ' The curve is drawn if any straight chord between consecutive
                                    ' vertices is visible. The spline bulge itself is not tested.
                                    If params.clipper.IsLineVisible(puntiEnt(u - 2).X, puntiEnt(u - 2).Y, puntiEnt(u - 1).X, puntiEnt(u - 1).Y) Then lPartConSulloSchermo = True
                                End If
                            Next

                            ' With a single vertex no chord is tested, so such a curve is never
                            ' drawn or counted.
                            If lPartConSulloSchermo Then

                                If Not params.Fast Then params.ElemVista = params.ElemVista + 1

                                If pwSpessorePrec <> pwSpessore Or pwColorePrec <> pwColore Or pwTipoLinPrec <> pwTipoLin Then
                                    params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                                End If

                                If tabLin.LineTypeByIndex(tipoLinIdx).MultiCaps Then
                                    penna.DashStyle = Drawing2D.DashStyle.Solid
                                    pwTipoLinPrec = 0
                                End If

                                ' The control polygon is drawn before the curve, so the curve lies
                                ' on top of it.
                                If params.rito.CurvePoli Then
                                    params.BufferGraphic.DrawLines(pennaCentro, puntiEnt)
                                End If

                                ' Flags 0 marks an open curve. Any other value draws a closed one.
                                If ent.Flags = 0 Then
                                    ' For open curves VertexCoords(0).x is the spline tension
                                    ' passed to GDI+.
                                    params.BufferGraphic.DrawCurve(penna, puntiEnt, CSng(ent.VertexCoords(0).x))
                                Else
                                    ' DrawClosedCurve joins the last point to the first by itself,
                                    ' so the final vertex is dropped first. The selection outline
                                    ' below uses this shortened array.
                                    ReDim Preserve puntiEnt(puntiEnt.GetUpperBound(0) - 1)
                                    params.BufferGraphic.DrawClosedCurve(penna, puntiEnt, CSng(ent.VertexCoords(0).x), Drawing2D.FillMode.Alternate)
                                End If

                                If ent.Sel Then
                                    ' This inner Try guards only the selection outline. Its
                                    ' Continue For skips the snap points for this entity.
                                    Try
                                        If ent.Flags = 0 Then
                                            params.BufferGraphic.DrawCurve(pennaSel, puntiEnt, CSng(ent.VertexCoords(0).x))
                                        Else
                                            params.BufferGraphic.DrawClosedCurve(pennaSel, puntiEnt, CSng(ent.VertexCoords(0).x), Drawing2D.FillMode.Alternate)
                                        End If
                                    Catch ex As Exception
                                        ' A failed selection outline skips the snap points for
                                        ' this entity only.
                                        Continue For
                                    End Try

                                    If params.rito.CmdIS.VarCmdP = "" Then GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                End If
                            End If

                        Case EntityTypeEnum.HATCH
                            ' The cast requires ent to be a HatchEntity. If it is not, the outer
                            ' handler catches the exception and shows the message.
                            Dim polyline As HatchEntity = CType(ent, Types.HatchEntity)
                            Dim vc As Integer
                            Dim vcAsInt As Integer


                            ' Hatches have no on-screen test. Each one is counted and drawn
                            ' whatever the view.
                            If Not params.Fast Then params.ElemVista = params.ElemVista + 1

                            ' The usual cache check runs for every hatch, before the fill mode is
                            ' chosen.
                            If pwSpessorePrec <> pwSpessore Or pwColorePrec <> pwColore Or pwTipoLinPrec <> pwTipoLin Then
                                params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                            End If

                            ' Here ent.TipoLin is read directly, not through the layer fallback,
                            ' and it selects the fill mode. Above 0 means hatch lines, 0 a flat
                            ' fill, -1 a radial gradient and -2 a linear gradient.
                            If ent.TipoLin > 0 Then
                                ' Hatch lines are always solid, whatever their line type.
                                penna.DashStyle = Drawing2D.DashStyle.Solid
                                pwTipoLinPrec = 0

                                ' Without this reset the previous hatch's segments would be drawn
                                ' again with this hatch.
                                path.Reset()

                                ' Hatch lines are generated only when none exist yet, so later
                                ' paints reuse them.
                                If polyline.hatchData.used = 0 AndAlso polyline.TipoLin > 0 Then
                                    ' GeneraCampitura is called through rito, not params.rito, and
                                    ' fills hatchData for this entity.
                                    rito.GeneraCampitura(polyline)
                                End If

                                ' Number of stored hatch lines. With 0, the loop is skipped and an
                                ' empty path is drawn.
                                vcAsInt = polyline.hatchData.used

                                For vc = 1 To vcAsInt
                                    ' getLine is 0-based, so line vc comes from slot vc - 1.
                                    Dim hlData As Types.HatchLine = polyline.hatchData.getLine(vc - 1)

                                    ' Both ends of each hatch line are converted to screen pixels
                                    ' as they are added.
                                    path.AddLine(params.R2S.RealToScreenX(hlData.x1), params.R2S.RealToScreenY(hlData.y1), params.R2S.RealToScreenX(hlData.x2), params.R2S.RealToScreenY(hlData.y2))
                                    ' Each hatch segment is closed as its own figure, so the path
                                    ' does not join the end of one segment to the start of the
                                    ' next.
                                    path.CloseFigure()

                                Next vc


                                ' All hatch lines go to GDI+ in a single DrawPath call, not one
                                ' DrawLine per segment.
                                params.BufferGraphic.DrawPath(penna, path)

                                If ent.Sel Then
                                    ' The whole path is redrawn with the selection pen to mark the
                                    ' hatch.
                                    params.BufferGraphic.DrawPath(pennaSel, path)
                                    If params.rito.CmdIS.VarCmdP = "" Then GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                End If

                            ElseIf ent.TipoLin = 0 Then

                                ' Flat and gradient fills rebuild the brush only when
                                ' VertexCoords(0).y differs from the last filled entity's value,
                                ' not through the normal cache.
                                If pwColorePrecOld <> ent.VertexCoords(0).y Then
                                    ' This can build the pen and brush a second time for the same
                                    ' entity, after the general cache check above.
                                    params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                                End If

                                ' Stored after the check so the next flat or gradient fill
                                ' compares against this hatch.
                                pwColorePrecOld = ent.VertexCoords(0).y

                                ' The boundary uses vertices 1 to Num. The fill mode depends on
                                ' ent.TipoLin, not on the resolved line type.
                                ReDim puntiEnt(ent.Num - 1)
                                For vc = 1 To ent.Num
                                    puntiEnt(vc - 1).X = params.R2S.RealToScreenX(ent.VertexCoords(vc).x)
                                    puntiEnt(vc - 1).Y = params.R2S.RealToScreenY(ent.VertexCoords(vc).y)
                                Next
                                'Coloro la faccia del solido
                                params.BufferGraphic.FillPolygon(pennello, puntiEnt)

                                'disegno il bordo del solido in selezione
                                If ent.Sel Then
                                    ' The background alpha is 1, so only the gray cross-hatch
                                    ' shows over the fill.
                                    Dim HB1 As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Cross, Color.Gray, Color.FromArgb(1, 255, 255, 255))
                                    ' Drawn after the fill, so the gray cross pattern sits over
                                    ' the face colour.
                                    params.BufferGraphic.FillPolygon(HB1, puntiEnt)

                                    If params.rito.CmdIS.VarCmdP = "" Then GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    ' The hatch brush is created and released per selected entity.
                                    HB1.Dispose()
                                End If

                            ElseIf ent.TipoLin = -1 Then
                                If pwColorePrecOld <> ent.VertexCoords(0).y Then
                                    params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                                End If

                                pwColorePrecOld = ent.VertexCoords(0).y

                                ReDim puntiEnt(ent.Num - 1)
                                For vc = 1 To ent.Num
                                    puntiEnt(vc - 1).X = params.R2S.RealToScreenX(ent.VertexCoords(vc).x)
                                    puntiEnt(vc - 1).Y = params.R2S.RealToScreenY(ent.VertexCoords(vc).y)
                                Next

                                ' The gradient is built on the same boundary points that are
                                ' filled below.
                                Dim PGB As New Drawing2D.PathGradientBrush(puntiEnt)

                                ' CShort rounds to the nearest integer. For example, 12.6 gives
                                ' 13, while 300 and -1 both fall outside the table's range.
                                vc = CShort(ent.VertexCoords(0).z)

                                ' A colour index outside the colour table's 0..255 range falls
                                ' back to index 7.
                                If vc < 0 Or vc > 255 Then
                                    vc = 7
                                End If

                                ' A single surround colour applies to every boundary point of the
                                ' path gradient.
                                Dim surr() As Color = {GlobalColorTable.ColorTable(vc)}
                                ' Radial gradient: the entity colour sits at the centre and the
                                ' VertexCoords(0).z colour at the outline.
                                PGB.CenterColor = pennello.Color
                                ' The centre colour comes from the shared brush, which
                                ' MakePenBrush has just set for this entity.
                                PGB.SurroundColors = surr
                                params.BufferGraphic.FillPolygon(PGB, puntiEnt)

                                ' Released right after filling, before the selection overlay is
                                ' drawn.
                                PGB.Dispose()

                                'disegno il bordo del solido in selezione
                                If ent.Sel Then
                                    Dim HB1 As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Cross, Color.Gray, Color.FromArgb(1, 255, 255, 255))
                                    params.BufferGraphic.FillPolygon(HB1, puntiEnt)

                                    If params.rito.CmdIS.VarCmdP = "" Then GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    HB1.Dispose()
                                End If
                            ElseIf ent.TipoLin = -2 Then
                                If pwColorePrecOld <> ent.VertexCoords(0).y Then
                                    params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                                End If

                                pwColorePrecOld = ent.VertexCoords(0).y


                                ReDim puntiEnt(ent.Num - 1)
                                For vc = 1 To ent.Num
                                    puntiEnt(vc - 1).X = params.R2S.RealToScreenX(ent.VertexCoords(vc).x)
                                    puntiEnt(vc - 1).Y = params.R2S.RealToScreenY(ent.VertexCoords(vc).y)
                                Next


                                ' The same rounding and range check as the radial case.
                                vc = CShort(ent.VertexCoords(0).z)

                                If vc < 0 Or vc > 255 Then
                                    vc = 7
                                End If

                                ' The second colour of the linear gradient. The brush runs from
                                ' the entity colour to this one across the rectangle from
                                ' RettangoloPoli, at VertexCoords(0).x degrees.
                                Dim colore2 As Color = GlobalColorTable.ColorTable(vc)

                                'Definisce poi un oggetto gradiente che ha un colore proporzionale alla 
                                '		larghezza dell'oggetto che deve essere colorato.

                                Dim LGB As New Drawing2D.LinearGradientBrush(params.rito.RettangoloPoli(puntiEnt), pennello.Color, colore2, CSng(ent.VertexCoords(0).x), False)

                                ' The polygon is filled with the gradient. Parts of the gradient
                                ' rectangle outside the polygon are not painted.
                                params.BufferGraphic.FillPolygon(LGB, puntiEnt)
                                LGB.Dispose()


                                'disegno il bordo del solido in selezione
                                If ent.Sel Then
                                    Dim HB1 As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Cross, Color.Gray, Color.FromArgb(1, 255, 255, 255))
                                    params.BufferGraphic.FillPolygon(HB1, puntiEnt)

                                    If params.rito.CmdIS.VarCmdP = "" Then GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    HB1.Dispose()
                                Else
                                End If

                            End If


                        Case Types.EntityTypeEnum.SOLDOPP
                            ' Same vertex layout as POLY: vertex u goes to slot u - 1.
                            ReDim puntiEnt(ent.Num - 1)
                            ' Set once any segment passes the on-screen test. It also decides
                            ' which end is overwritten in the range checks below.
                            Dim basso As Boolean = False

                            For vc = 1 To ent.Num
                                puntiEnt(vc - 1).X = params.R2S.RealToScreenX(ent.VertexCoords(vc).x)
                                puntiEnt(vc - 1).Y = params.R2S.RealToScreenY(ent.VertexCoords(vc).y)
                                If vc > 1 Then
                                    ' When a segment is off screen and either end is out of
                                    ' PointOutGDI's range, one end is copied onto the other so the
                                    ' value never reaches DrawLines. Before any visible segment
                                    ' the later point is kept. After one, the earlier point is
                                    ' kept.
                                    If Not params.rito.OutOfScreen(puntiEnt(vc - 2).X, puntiEnt(vc - 2).Y, puntiEnt(vc - 1).X, puntiEnt(vc - 1).Y, True) Then
                                        basso = True
                                    Else
                                        If Not basso Then
                                            ' For example, with P1 and P2 off screen and P2 out of
                                            ' range, P1 takes P2's value, because no visible
                                            ' segment has been seen yet.
                                            If params.rito.PointOutGDI(puntiEnt(vc - 2)) Or params.rito.PointOutGDI(puntiEnt(vc - 1)) Then puntiEnt(vc - 2) = puntiEnt(vc - 1)
                                        Else
                                            ' After a visible segment has been seen, the later
                                            ' point takes the earlier one's value instead, so the
                                            ' visible part keeps its shape.
                                            If params.rito.PointOutGDI(puntiEnt(vc - 2)) Or params.rito.PointOutGDI(puntiEnt(vc - 1)) Then puntiEnt(vc - 1) = puntiEnt(vc - 2)
                                        End If
                                    End If
                                End If
                            Next

                            ' Set only when at least one segment is on screen. An entity with a
                            ' single vertex is never drawn.
                            If basso Then

                                If Not params.Fast Then params.ElemVista += 1

                                If pwSpessorePrec <> pwSpessore Or pwColorePrec <> pwColore Or pwTipoLinPrec <> pwTipoLin Then
                                    params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                                End If

                                If Not tabLin.LineTypeByIndex(tipoLinIdx).MultiCaps Then
                                    ' The possibly adjusted points are drawn as one connected
                                    ' polyline.
                                    params.BufferGraphic.DrawLines(penna, puntiEnt)
                                Else
                                    ' Patterned drawing works from the entity's own coordinates,
                                    ' so the range adjustments above do not apply to it.
                                    params.rito.DisegnaLineeConMotivo(params.BufferGraphic, ent, penna, tipoLinIdx)
                                End If

                                If ent.Sel Then
                                    ' Vertex numbers use Arial at DimFontTB, independent of zoom,
                                    ' so labels keep the same size on screen.
                                    FontT = New Font("Arial", params.rito.DimFontTB, FontStyle.Regular)
                                    Dim ivc As Integer
                                    ' The loop covers segments 1 to Num - 1. For example, with Num
                                    ' 4, vertices 1, 2 and 3 are labelled and vertex 4 is not.
                                    For ivc = 1 To ent.Num - 1
                                        ' Only segments that pass the on-screen test get the
                                        ' selection pen.
                                        If Not params.rito.OutOfScreen(puntiEnt(ivc - 1).X, puntiEnt(ivc - 1).Y, puntiEnt(ivc).X, puntiEnt(ivc).Y, True) Then params.BufferGraphic.DrawLine(pennaSel, puntiEnt(ivc - 1).X, puntiEnt(ivc - 1).Y, puntiEnt(ivc).X, puntiEnt(ivc).Y)
                                        ' Vertex numbers are labelled only up to 500 vertices, to
                                        ' avoid flooding the view.
                                        If ent.Num <= 500 Then params.BufferGraphic.DrawString(ivc.ToString.Trim, FontT, Brushes.Gray, puntiEnt(ivc - 1).X + 5, puntiEnt(ivc - 1).Y + 2)
                                    Next ivc
                                    ' The label font is released once all labels are drawn.
                                    FontT.Dispose()
                                    If params.rito.CmdIS.VarCmdP = "" Then GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                Else
                                End If
                            End If

                        Case EntityTypeEnum.SOLIDO
                            ' With 3D faces hidden, faces are neither drawn nor counted.
                            If Not params.rito.NascondiFacce3D Then
                                Dim bassoGen As Boolean = False
                                For vc = 1 To 3
                                    ' Only the first three vertices form the face.
                                    penetPunti(vc - 1).X = params.R2S.RealToScreenX(ent.VertexCoords(vc).x)
                                    penetPunti(vc - 1).Y = params.R2S.RealToScreenY(ent.VertexCoords(vc).y)
                                Next

                                ' The face is drawn if any of its three edges is on screen.
                                If (Not params.rito.OutOfScreen(penetPunti(0).X, penetPunti(0).Y, penetPunti(1).X, penetPunti(1).Y, False)) Or (Not params.rito.OutOfScreen(penetPunti(1).X, penetPunti(1).Y, penetPunti(2).X, penetPunti(2).Y, False)) Or (Not params.rito.OutOfScreen(penetPunti(0).X, penetPunti(0).Y, penetPunti(2).X, penetPunti(2).Y, False)) Then
                                    bassoGen = True
                                End If

                                If bassoGen Then

                                    If Not params.Fast Then params.ElemVista = params.ElemVista + 1

                                    If pwSpessorePrec <> pwSpessore Or pwColorePrec <> pwColore Or pwTipoLinPrec <> pwTipoLin Then
                                        params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                                    End If

                                    If tabLin.LineTypeByIndex(tipoLinIdx).MultiCaps Then
                                        penna.DashStyle = Drawing2D.DashStyle.Solid
                                        pwTipoLinPrec = 0
                                    End If

                                    ' DrawPolygon closes the triangle by itself, so penetPunti
                                    ' needs no repeated first point.
                                    params.BufferGraphic.DrawPolygon(penna, penetPunti)
                                    If params.rito.TriangleFill Then
                                        ' The fill reuses the outline colour at alpha 64, so faces
                                        ' below stay visible.
                                        pennelloSolid.Color = Color.FromArgb(64, penna.Color)
                                        ' The fill is drawn after the outline, so the outline is
                                        ' seen through it at reduced strength.
                                        params.BufferGraphic.FillPolygon(pennelloSolid, penetPunti)
                                    End If

                                    If ent.Sel Then
                                        ' Edges 1-2 and 2-3. The closing edge is handled after the
                                        ' loop.
                                        For vc = 1 To 2
                                            xT = params.R2S.RealToScreenX(ent.VertexCoords(vc).x)
                                            yT = params.R2S.RealToScreenY(ent.VertexCoords(vc).y)
                                            rX = params.R2S.RealToScreenX(ent.VertexCoords(vc + 1).x)
                                            rY = params.R2S.RealToScreenY(ent.VertexCoords(vc + 1).y)
                                            If Not params.rito.OutOfScreen(xT, yT, rX, rY, True) Then params.BufferGraphic.DrawLine(pennaSel, xT, yT, rX, rY)
                                        Next
                                        xT = params.R2S.RealToScreenX(ent.VertexCoords(1).x)
                                        yT = params.R2S.RealToScreenY(ent.VertexCoords(1).y)
                                        ' rX and rY still hold vertex 3 from the loop, so this
                                        ' draws the closing edge from 1 to 3.
                                        If Not params.rito.OutOfScreen(xT, yT, rX, rY, True) Then params.BufferGraphic.DrawLine(pennaSel, xT, yT, rX, rY)
                                        If params.rito.CmdIS.VarCmdP = "" Then GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    Else

                                    End If
                                End If
                            End If


                        Case EntityTypeEnum.TXT

                            ' Text-specific members such as size, rotation, transparency, font
                            ' name and string are read through this cast.
                            Dim ent2 As TextEntity = CType(ent, Types.TextEntity)

                            If pwSpessorePrec <> pwSpessore Or pwColorePrec <> pwColore Or pwTipoLinPrec <> pwTipoLin Then
                                ' The cast entity is passed, so MakePenBrush sees it as a text.
                                params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent2, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                            End If


                            ' The pixel size comes from the entity, given CharFact and the current
                            ' FattScreen.
                            TextSize = ent2.getFontSizePossiblyScaled(CharFact, params.R2S.FattScreen)
                            ' Rotation in radians. It is later turned into degrees for
                            ' RotateTransform.
                            angolo = ent2.getRotation


                            xT = params.R2S.RealToScreenX(ent.VertexCoords(1).x)
                            yT = params.R2S.RealToScreenY(ent.VertexCoords(1).y)
                            ' The on-screen test uses the text width stored in VertexCoords(0) by
                            ' the previous paint, because the new width is only measured further
                            ' down, after this test.
                            rX = params.R2S.RealToScreenX(ent.VertexCoords(1).x + ent.VertexCoords(0).x * Math.Sin(angolo + (Math.PI / 2)))
                            rY = params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(0).x * Math.Cos(angolo + (Math.PI / 2)))

                            ' The empty Then branch means off-screen text does nothing at all, and
                            ' is not counted.
                            If params.rito.OutOfScreen(xT, yT, rX, rY, False) Then
                            Else
                                If Not params.Fast Then params.ElemVista += 1

                                ' Fonts are built only between 0.8 and 3000 px. Outside that range
                                ' the text is drawn as a plain line along its stored width.
                                If TextSize > 0.8 And TextSize < 3000 Then
                                    ' The font family is the entity's StriNomi, at the computed
                                    ' pixel size.
                                    FontT = New Font(ent2.StriNomi, TextSize)
                                    ' The font, entity and size go to ImpostaFont before the text
                                    ' is measured or drawn.
                                    params.rito.ImpostaFont(FontT, ent2, TextSize)

                                    ' Measured with the same font that draws it, so the stored
                                    ' size matches what appears on screen.
                                    dimFont = params.BufferGraphic.MeasureString(ent2.Stri, FontT)
                                    ' MeasureString gives pixels. Dividing by FattScreen stores
                                    ' the size back in drawing units on the entity itself, so
                                    ' painting changes the document. For example, 120 px at
                                    ' FattScreen 20 is stored as 6.
                                    ent.SetVertexX(0, dimFont.Width / params.R2S.FattScreen)
                                    ent.SetVertexY(0, dimFont.Height / params.R2S.FattScreen)
                                    ' Non-transparent text first blanks its rectangle with the
                                    ' view's background colour.
                                    If ent2.getIsTransparent() = False Then
                                        ' Called after the new size has been stored on the entity,
                                        ' so the box is based on this paint's measurement.
                                        rito.RettangoloTesto(ent2, Loop1)
                                        ' Five points, with the last repeating the first, so the
                                        ' outline closes when traced.
                                        puntiEnt = New PointF(4) {}
                                        For u As Integer = 1 To 4
                                            puntiEnt(u - 1).X = params.R2S.RealToScreenX(Loop1(u).x)
                                            puntiEnt(u - 1).Y = params.R2S.RealToScreenY(Loop1(u).y)
                                        Next
                                        puntiEnt(4) = puntiEnt(0)
                                        ' The blank box is painted before the string, so the text
                                        ' lands on the background colour.
                                        params.BufferGraphic.FillPolygon(pennelloSolidBG, puntiEnt)
                                    End If

                                    ' DrawString lays the text out below its origin, so the origin
                                    ' is moved 1.2 font heights, in drawing units, along (sin,
                                    ' cos) of the rotation. At rotation 0 that is straight up the
                                    ' Y axis.
                                    params.BufferGraphic.TranslateTransform(params.R2S.RealToScreenX(CType(ent, Types.TextEntity).VertexCoords(1).x + (((TextSize / params.R2S.FattScreen) * 1.2) * Math.Sin(angolo))), params.R2S.RealToScreenY(CType(ent, Types.TextEntity).VertexCoords(1).y + (((TextSize / params.R2S.FattScreen) * 1.2) * Math.Cos(angolo))))
                                    ' Rotation is applied after the translation, so the text turns
                                    ' about its moved origin. In GDI+ positive degrees turn
                                    ' clockwise on screen.
                                    params.BufferGraphic.RotateTransform(CSng(angolo * 180 / Math.PI))
                                    ' Drawn at (0, 0) in the transformed space, which is the
                                    ' anchor computed above.
                                    params.BufferGraphic.DrawString(CType(ent, Types.TextEntity).Stri, FontT, pennello, 0, 0)
                                    ' The transform must be reset after every string. Otherwise
                                    ' the translation and rotation would add up and shift every
                                    ' later entity.
                                    params.BufferGraphic.ResetTransform()
                                    ' A new font is made per text, so it is released here after
                                    ' use.
                                    FontT.Dispose()

                                    If CType(ent, Types.TextEntity).Sel Then
                                        ' The box is recomputed for selection and traced with the
                                        ' gray dotted pen, not the selection pen.
                                        rito.RettangoloTesto(ent2, Loop1)
                                        puntiEnt = New PointF(4) {}
                                        For u = 1 To 4
                                            puntiEnt(u - 1).X = params.R2S.RealToScreenX(Loop1(u).x)
                                            puntiEnt(u - 1).Y = params.R2S.RealToScreenY(Loop1(u).y)
                                        Next
                                        puntiEnt(4) = puntiEnt(0)
                                        params.BufferGraphic.DrawLines(pennaCentro, puntiEnt)
                                        If params.rito.CmdIS.VarCmdP = "" Then GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    End If

                                Else

                                    ' At rotation 0, sin(π/2) is 1 and cos(π/2) is 0, so the line
                                    ' runs along +X for the stored width.
                                    params.BufferGraphic.DrawLine(penna, params.R2S.RealToScreenX(CType(ent, Types.TextEntity).VertexCoords(1).x), params.R2S.RealToScreenY(CType(ent, Types.TextEntity).VertexCoords(1).y), params.R2S.RealToScreenX(CType(ent, Types.TextEntity).VertexCoords(1).x + CType(ent, Types.TextEntity).VertexCoords(0).x * Math.Sin(angolo + (Math.PI / 2))), params.R2S.RealToScreenY(CType(ent, Types.TextEntity).VertexCoords(1).y + CType(ent, Types.TextEntity).VertexCoords(0).x * Math.Cos(angolo + (Math.PI / 2))))
                                End If

                            End If


                        Case EntityTypeEnum.QUOTE
                            ' A quote's measured segment runs from vertex 1 to vertex 2. These
                            ' four values also drive the selection line at the end.
                            xT = params.R2S.RealToScreenX(ent.VertexCoords(1).x)
                            yT = params.R2S.RealToScreenY(ent.VertexCoords(1).y)
                            rX = params.R2S.RealToScreenX(ent.VertexCoords(2).x)
                            rY = params.R2S.RealToScreenY(ent.VertexCoords(2).y)


                            ' A quote counts and draws only when its segment is on screen.
                            If params.rito.OutOfScreen(xT, yT, rX, rY, True) = False Then
                                If Not params.Fast Then params.ElemVista += 1

                                If pwSpessorePrec <> pwSpessore Or pwColorePrec <> pwColore Or pwTipoLinPrec <> pwTipoLin Then
                                    params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                                End If

                                If Not tabLin.LineTypeByIndex(tipoLinIdx).MultiCaps Then
                                    params.BufferGraphic.DrawLine(penna, xT, yT, rX, rY)
                                Else
                                    params.rito.DisegnaLineeConMotivo(params.BufferGraphic, ent, penna, tipoLinIdx)
                                End If

                                ' The quote text height is stored in VertexCoords(0).z.
                                TextSize = ent.VertexCoords(0).z * CharFact * params.R2S.FattScreen

                                If TextSize > 0.8 And TextSize < 3000 Then
                                    FontT = New Font(ent.StriNomi, TextSize, FontStyle.Regular)

                                    Dim equivx2, equivy2 As Double
                                    equivx2 = ent.VertexCoords(2).x - ent.VertexCoords(1).x
                                    equivy2 = ent.VertexCoords(2).y - ent.VertexCoords(1).y
                                    ' The difference vector from vertex 1 to vertex 2 gives the
                                    ' quote's azimuth.
                                    ThpCAD.Azimut(equivx2, equivy2, angolo)
                                    ' The text is kept readable. For azimuths in [0, π) it is
                                    ' anchored past the second point, shifted by VertexCoords(0).
                                    ' For the other half the angle is turned by π and the anchor
                                    ' moves to the first point, shifted the other way.
                                    If angolo >= 0 And angolo < Math.PI Then
                                        params.BufferGraphic.TranslateTransform(params.R2S.RealToScreenX(ent.VertexCoords(2).x + ent.VertexCoords(0).x), params.R2S.RealToScreenY(ent.VertexCoords(2).y + ent.VertexCoords(0).y))
                                    Else
                                        angolo -= Math.PI
                                        params.BufferGraphic.TranslateTransform(params.R2S.RealToScreenX(ent.VertexCoords(1).x - ent.VertexCoords(0).x), params.R2S.RealToScreenY(ent.VertexCoords(1).y - ent.VertexCoords(0).y))
                                    End If
                                    ' Azimut returns angles in the (sin, cos) convention used
                                    ' throughout this file. It is converted by AzimutToDirez
                                    ' before being turned into degrees for RotateTransform.
                                    ThpCAD.AzimutToDirez(angolo)
                                    params.BufferGraphic.RotateTransform(CSng(angolo * 180 / Math.PI))
                                    ' The string is drawn at the transformed origin, using the
                                    ' same brush as the arrowheads' colour source.
                                    params.BufferGraphic.DrawString(ent.Stri, FontT, pennello, 0, 0)
                                    params.BufferGraphic.ResetTransform()
                                    FontT.Dispose()

                                End If


                                ' Recomputed because the text block may have turned angolo by π
                                ' and converted it, while the arrows need the raw azimuth.
                                Dim equivx, equivy As Double
                                equivx = ent.VertexCoords(2).x - ent.VertexCoords(1).x
                                equivy = ent.VertexCoords(2).y - ent.VertexCoords(1).y
                                ThpCAD.Azimut(equivx, equivy, angolo)


                                ' Arrowheads take the pen's colour so they match the quote line.
                                pennelloSolid.Color = penna.Color

                                ' Four points, the last repeating the first, so each arrowhead is
                                ' a closed triangle.
                                ReDim puntiEnt(3)

                                ' Each end gets a filled equilateral triangle with side 1.5 × text
                                ' height × CharFact. One vertex lies that distance from the end
                                ' point along the line, and the other two are turned by 60° and
                                ' 120° from it.
                                puntiEnt(0).X = params.R2S.RealToScreenX(ent.VertexCoords(1).x + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo))
                                puntiEnt(0).Y = params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo))

                                ' For example, at angolo 0 with side s, the three corners are (x,
                                ' y + s), (x + 0.866s, y + 1.5s) and (x + 0.866s, y + 0.5s), each
                                ' pair s apart.
                                puntiEnt(1).X = params.R2S.RealToScreenX(ent.VertexCoords(1).x + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo) + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo + Math.PI / 3))
                                puntiEnt(1).Y = params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo) + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo + Math.PI / 3))

                                puntiEnt(2).X = params.R2S.RealToScreenX(ent.VertexCoords(1).x + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo) + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo + Math.PI * 2 / 3))
                                puntiEnt(2).Y = params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo) + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo + Math.PI * 2 / 3))

                                puntiEnt(3) = puntiEnt(0)
                                params.BufferGraphic.FillPolygon(pennelloSolid, puntiEnt)

                                ' The far end uses the reversed direction, wrapped back into
                                ' 0..2π, with the 60° and 120° turns mirrored.
                                angolo += Math.PI
                                ' For example, an azimuth of 3π/2 becomes 5π/2 and wraps back to
                                ' π/2.
                                If angolo > Math.PI * 2 Then angolo -= Math.PI * 2

                                puntiEnt(0).X = params.R2S.RealToScreenX(ent.VertexCoords(2).x + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo))
                                puntiEnt(0).Y = params.R2S.RealToScreenY(ent.VertexCoords(2).y + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo))

                                ' The turns are -120° and -60° here, so the second triangle
                                ' mirrors the first.
                                puntiEnt(1).X = params.R2S.RealToScreenX(ent.VertexCoords(2).x + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo) + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo - Math.PI * 2 / 3))
                                puntiEnt(1).Y = params.R2S.RealToScreenY(ent.VertexCoords(2).y + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo) + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo - Math.PI * 2 / 3))

                                puntiEnt(2).X = params.R2S.RealToScreenX(ent.VertexCoords(2).x + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo) + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo - Math.PI / 3))
                                puntiEnt(2).Y = params.R2S.RealToScreenY(ent.VertexCoords(2).y + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo) + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo - Math.PI / 3))

                                puntiEnt(3) = puntiEnt(0)
                                params.BufferGraphic.FillPolygon(pennelloSolid, puntiEnt)

                                If ent.Sel Then
                                    ' Uses the unclipped screen ends kept from the on-screen test.
                                    If Not params.rito.OutOfScreen(xT, yT, rX, rY, True) Then params.BufferGraphic.DrawLine(pennaSel, xT, yT, rX, rY)
                                    If params.rito.CmdIS.VarCmdP = "" Then GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                Else

                                End If
                            End If

                        Case EntityTypeEnum.DIM
                            ' A dimension is counted before any visibility test, so every
                            ' dimension visited adds to ElemVista.
                            If Not params.Fast Then params.ElemVista = params.ElemVista + 1
                            ' Line type is not part of this check, so the pen keeps whatever dash
                            ' pattern the previous entity left on it.
                            If pwSpessorePrec <> pwSpessore Or pwColorePrec <> pwColore Then
                                params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                            End If
                            Dim visibile As Boolean = False

                            ' Dimension lines are the vertex pairs 1-2, 3-4 and 5-6. Arrows and
                            ' text follow only if one of them is on screen.
                            For vc = 1 To 6 Step 2
                                ' Each pass converts one vertex pair. A pair is drawn only if it
                                ' passes the on-screen test.
                                xT = params.R2S.RealToScreenX(ent.VertexCoords(vc).x)
                                yT = params.R2S.RealToScreenY(ent.VertexCoords(vc).y)
                                rX = params.R2S.RealToScreenX(ent.VertexCoords(vc + 1).x)
                                rY = params.R2S.RealToScreenY(ent.VertexCoords(vc + 1).y)
                                If Not params.rito.OutOfScreen(xT, yT, rX, rY, False) Then
                                    params.BufferGraphic.DrawLine(penna, xT, yT, rX, rY)
                                    visibile = True
                                End If
                            Next vc

                            If visibile Then
                                ' Terminations are drawn once any of the three lines is visible,
                                ' using the current brush and pen.
                                params.rito.DisegnaTerminazioniQuotatura(ent, pennello, penna, params.BufferGraphic)

                                ' Text height is in VertexCoords(10).x and its anchor in 9. The
                                ' angle is in 11.x, and 11.y = 1 asks for a background box. The
                                ' measured size is stored back in 12.
                                TextSize = ent.VertexCoords(10).x * CharFact * params.R2S.FattScreen
                                If TextSize > 0.8 And TextSize < 3000 Then
                                    FontT = New Font(ent.StriNomi, TextSize, FontStyle.Regular)
                                    ' StringaQuotatura builds the dimension text. It is called
                                    ' again to draw, so both calls must return the same string.
                                    dimFont = params.BufferGraphic.MeasureString(params.rito.StringaQuotatura(ent), FontT)
                                    ent.SetVertexX(12, dimFont.Width / params.R2S.FattScreen)
                                    ent.SetVertexY(12, dimFont.Height / params.R2S.FattScreen)
                                    ' 11.y equal to 1 asks for the background box.
                                    If CType(ent, Types.DimEntity).VertexCoords(11).y = 1 Then
                                        rito.RettangoloTesto(ent, Loop1)
                                        puntiEnt = New PointF(4) {}
                                        For u = 1 To 4
                                            puntiEnt(u - 1).X = params.R2S.RealToScreenX(Loop1(u).x)
                                            puntiEnt(u - 1).Y = params.R2S.RealToScreenY(Loop1(u).y)
                                        Next
                                        puntiEnt(4) = puntiEnt(0)
                                        params.BufferGraphic.FillPolygon(pennelloSolidBG, puntiEnt)
                                    End If

                                    ' The text anchor is vertex 9 and the rotation is 11.x in
                                    ' radians. No readability flip is applied, unlike quotes.
                                    params.BufferGraphic.TranslateTransform(params.R2S.RealToScreenX(CType(ent, Types.DimEntity).VertexCoords(9).x), params.R2S.RealToScreenY(CType(ent, Types.DimEntity).VertexCoords(9).y))
                                    params.BufferGraphic.RotateTransform(CSng(CType(ent, Types.DimEntity).VertexCoords(11).x * 180 / Math.PI))
                                    params.BufferGraphic.DrawString(params.rito.StringaQuotatura(ent), FontT, pennello, 0, 0)
                                    params.BufferGraphic.ResetTransform()
                                    FontT.Dispose()
                                Else
                                    ' For a font outside the size range, a line runs from vertex 9
                                    ' along the stored width in 12.x, turned by π/2 from 11.x.
                                    params.BufferGraphic.DrawLine(penna, params.R2S.RealToScreenX(CType(ent, Types.DimEntity).VertexCoords(9).x), params.R2S.RealToScreenY(CType(ent, Types.DimEntity).VertexCoords(9).y), params.R2S.RealToScreenX(CType(ent, Types.DimEntity).VertexCoords(9).x + (CType(ent, Types.DimEntity).VertexCoords(12).x * Math.Sin(CType(ent, Types.DimEntity).VertexCoords(11).x + (Math.PI / 2)))), params.R2S.RealToScreenY(CType(ent, Types.DimEntity).VertexCoords(9).y + (CType(ent, Types.DimEntity).VertexCoords(12).x * Math.Cos(CType(ent, Types.DimEntity).VertexCoords(11).x + (Math.PI / 2)))))
                                End If


                                If ent.Sel Then
                                    For vc = 1 To 6 Step 2
                                        ' All three pairs are redrawn with the selection pen
                                        ' without an on-screen test, unlike the normal draw.
                                        params.BufferGraphic.DrawLine(pennaSel, params.R2S.RealToScreenX(ent.VertexCoords(vc).x), params.R2S.RealToScreenY(ent.VertexCoords(vc).y), params.R2S.RealToScreenX(ent.VertexCoords(vc + 1).x), params.R2S.RealToScreenY(ent.VertexCoords(vc + 1).y))
                                    Next
                                    If params.rito.CmdIS.VarCmdP = "" Then GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                Else
                                End If

                            End If

                        Case EntityTypeEnum.QUOTEPOLY
                            ' Same vertex handling and range adjustment as SOLDOPP, then text and
                            ' two arrowheads.
                            ReDim puntiEnt(ent.Num - 1)
                            Dim basso As Boolean = False

                            For vc = 1 To ent.Num
                                puntiEnt(vc - 1).X = params.R2S.RealToScreenX(ent.VertexCoords(vc).x)
                                puntiEnt(vc - 1).Y = params.R2S.RealToScreenY(ent.VertexCoords(vc).y)
                                If vc > 1 Then
                                    If Not params.rito.OutOfScreen(puntiEnt(vc - 2).X, puntiEnt(vc - 2).Y, puntiEnt(vc - 1).X, puntiEnt(vc - 1).Y, True) Then
                                        basso = True
                                    Else
                                        If Not basso Then
                                            If params.rito.PointOutGDI(puntiEnt(vc - 2)) Or params.rito.PointOutGDI(puntiEnt(vc - 1)) Then puntiEnt(vc - 2) = puntiEnt(vc - 1)
                                        Else
                                            If params.rito.PointOutGDI(puntiEnt(vc - 2)) Or params.rito.PointOutGDI(puntiEnt(vc - 1)) Then puntiEnt(vc - 1) = puntiEnt(vc - 2)
                                        End If
                                    End If
                                End If
                            Next

                            If basso Then

                                If Not params.Fast Then params.ElemVista += 1

                                If pwSpessorePrec <> pwSpessore Or pwColorePrec <> pwColore Or pwTipoLinPrec <> pwTipoLin Then
                                    params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                                End If

                                If Not tabLin.LineTypeByIndex(tipoLinIdx).MultiCaps Then
                                    params.BufferGraphic.DrawLines(penna, puntiEnt)
                                Else
                                    params.rito.DisegnaLineeConMotivo(params.BufferGraphic, ent, penna, tipoLinIdx)
                                End If

                                TextSize = ent.VertexCoords(0).z * CharFact * params.R2S.FattScreen

                                If TextSize > 0.8 And TextSize < 3000 Then
                                    FontT = New Font(ent.StriNomi, TextSize, FontStyle.Regular)

                                    Dim equivx2, equivy2 As Double
                                    ' The last segment runs from vertex Num - 1 to Num. With Num 1
                                    ' this would read vertex 0, the extras slot.
                                    equivx2 = ent.VertexCoords(ent.Num).x - ent.VertexCoords(ent.Num - 1).x
                                    equivy2 = ent.VertexCoords(ent.Num).y - ent.VertexCoords(ent.Num - 1).y
                                    ThpCAD.Azimut(equivx2, equivy2, angolo)
                                    ' The text follows the last segment when its azimuth is in [0,
                                    ' π). Otherwise it follows the first segment, turned by π and
                                    ' anchored at the first vertex. Num must be at least 2 for
                                    ' either case.
                                    If angolo >= 0 And angolo < Math.PI Then
                                        params.BufferGraphic.TranslateTransform(params.R2S.RealToScreenX(ent.VertexCoords(ent.Num).x + ent.VertexCoords(0).x), params.R2S.RealToScreenY(ent.VertexCoords(ent.Num).y + ent.VertexCoords(0).y))
                                    Else
                                        ' The first segment's azimuth replaces the last segment's
                                        ' one for the flipped case.
                                        equivx2 = ent.VertexCoords(2).x - ent.VertexCoords(1).x
                                        equivy2 = ent.VertexCoords(2).y - ent.VertexCoords(1).y
                                        ThpCAD.Azimut(equivx2, equivy2, angolo)
                                        angolo -= Math.PI
                                        params.BufferGraphic.TranslateTransform(params.R2S.RealToScreenX(ent.VertexCoords(1).x - ent.VertexCoords(0).x), params.R2S.RealToScreenY(ent.VertexCoords(1).y - ent.VertexCoords(0).y))
                                    End If
                                    ThpCAD.AzimutToDirez(angolo)
                                    params.BufferGraphic.RotateTransform(CSng(angolo * 180 / Math.PI))
                                    params.BufferGraphic.DrawString(ent.Stri, FontT, pennello, 0, 0)
                                    params.BufferGraphic.ResetTransform()
                                    FontT.Dispose()

                                End If

                                If ent.Sel Then
                                    Dim ivc As Integer
                                    ' The last turn only passes the guard, so segments 1 to Num -
                                    ' 1 are handled.
                                    For ivc = 1 To ent.Num
                                        If ivc < ent.Num Then
                                            xT = params.R2S.RealToScreenX(ent.VertexCoords(ivc).x)
                                            yT = params.R2S.RealToScreenY(ent.VertexCoords(ivc).y)
                                            rX = params.R2S.RealToScreenX(ent.VertexCoords(ivc + 1).x)
                                            rY = params.R2S.RealToScreenY(ent.VertexCoords(ivc + 1).y)
                                            If Not params.rito.OutOfScreen(xT, yT, rX, rY, True) Then
                                                params.BufferGraphic.DrawLine(pennaSel, xT, yT, rX, rY)
                                            End If
                                        End If
                                    Next ivc
                                    If params.rito.CmdIS.VarCmdP = "" Then GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                End If


                                ' The first arrowhead's direction comes from the first segment. It
                                ' is recomputed because the text block changed angolo.
                                Dim equivx, equivy As Double
                                equivx = ent.VertexCoords(2).x - ent.VertexCoords(1).x
                                equivy = ent.VertexCoords(2).y - ent.VertexCoords(1).y
                                ThpCAD.Azimut(equivx, equivy, angolo)

                                pennelloSolid.Color = penna.Color

                                ReDim puntiEnt(3)

                                puntiEnt(0).X = params.R2S.RealToScreenX(ent.VertexCoords(1).x + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo))
                                puntiEnt(0).Y = params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo))

                                puntiEnt(1).X = params.R2S.RealToScreenX(ent.VertexCoords(1).x + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo) + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo + Math.PI / 3))
                                puntiEnt(1).Y = params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo) + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo + Math.PI / 3))

                                puntiEnt(2).X = params.R2S.RealToScreenX(ent.VertexCoords(1).x + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo) + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo + Math.PI * 2 / 3))
                                puntiEnt(2).Y = params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo) + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo + Math.PI * 2 / 3))

                                puntiEnt(3) = puntiEnt(0)
                                params.BufferGraphic.FillPolygon(pennelloSolid, puntiEnt)

                                ' The second arrow sits on the last vertex, pointing back along
                                ' the last segment. The first arrow uses the first segment.
                                equivx = ent.VertexCoords(ent.Num).x - ent.VertexCoords(ent.Num - 1).x
                                ' The second arrowhead's direction comes from the last segment,
                                ' then is reversed below.
                                equivy = ent.VertexCoords(ent.Num).y - ent.VertexCoords(ent.Num - 1).y
                                ThpCAD.Azimut(equivx, equivy, angolo)

                                angolo += Math.PI
                                If angolo > Math.PI * 2 Then angolo -= Math.PI * 2

                                puntiEnt(0).X = params.R2S.RealToScreenX(ent.VertexCoords(ent.Num).x + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo))
                                puntiEnt(0).Y = params.R2S.RealToScreenY(ent.VertexCoords(ent.Num).y + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo))

                                puntiEnt(1).X = params.R2S.RealToScreenX(ent.VertexCoords(ent.Num).x + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo) + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo - Math.PI * 2 / 3))
                                puntiEnt(1).Y = params.R2S.RealToScreenY(ent.VertexCoords(ent.Num).y + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo) + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo - Math.PI * 2 / 3))

                                puntiEnt(2).X = params.R2S.RealToScreenX(ent.VertexCoords(ent.Num).x + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo) + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo - Math.PI / 3))
                                puntiEnt(2).Y = params.R2S.RealToScreenY(ent.VertexCoords(ent.Num).y + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo) + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo - Math.PI / 3))

                                puntiEnt(3) = puntiEnt(0)
                                ' The second arrowhead is filled with the same brush and colour as
                                ' the first.
                                params.BufferGraphic.FillPolygon(pennelloSolid, puntiEnt)
                            Else
                            End If

                        Case EntityTypeEnum.SYMBOL
                            ' Symbols are counted before any visibility test, like dimensions.
                            If Not params.Fast Then params.ElemVista += 1
                            ' As with dimensions, only thickness and colour are compared. The dash
                            ' is forced to solid just below, whatever the cached line type says.
                            If pwSpessorePrec <> pwSpessore Or pwColorePrec <> pwColore Then
                                params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                            End If
                            Dim visibile As Boolean = False
                            penna.DashStyle = Drawing2D.DashStyle.Solid

                            ' The outline through vertices 1 to 6 is drawn only for symbol types
                            ' above 0. For other types visibile stays False and nothing else is
                            ' drawn.
                            If ent.TipoLin > 0 Then
                                ' Segments 1-2 through 5-6. Each one that is on screen is drawn
                                ' and sets visibile.
                                For vc = 1 To 5
                                    xT = params.R2S.RealToScreenX(ent.VertexCoords(vc).x)
                                    yT = params.R2S.RealToScreenY(ent.VertexCoords(vc).y)
                                    rX = params.R2S.RealToScreenX(ent.VertexCoords(vc + 1).x)
                                    rY = params.R2S.RealToScreenY(ent.VertexCoords(vc + 1).y)
                                    If Not params.rito.OutOfScreen(xT, yT, rX, rY, False) Then
                                        params.BufferGraphic.DrawLine(penna, xT, yT, rX, rY)
                                        visibile = True
                                    End If
                                Next vc
                            End If

                            If visibile Then
                                ' Types 1 to 4 add a different decoration. Other positive types
                                ' get only the outline and text.
                                If ent.TipoLin = 1 Then
                                    ' Type 1 adds the line from vertex 2 to vertex 4.
                                    params.BufferGraphic.DrawLine(penna, params.R2S.RealToScreenX(ent.VertexCoords(2).x), params.R2S.RealToScreenY(ent.VertexCoords(2).y), params.R2S.RealToScreenX(ent.VertexCoords(4).x), params.R2S.RealToScreenY(ent.VertexCoords(4).y))
                                ElseIf ent.TipoLin = 2 Then
                                    ' Type 2 fills the triangle formed by vertices 2, 3 and 4.
                                    pennelloSolid.Color = penna.Color
                                    ' Three points. FillPolygon closes the triangle by itself.
                                    ReDim puntiEnt(2)
                                    puntiEnt(0).X = params.R2S.RealToScreenX(ent.VertexCoords(2).x)
                                    puntiEnt(0).Y = params.R2S.RealToScreenY(ent.VertexCoords(2).y)
                                    puntiEnt(1).X = params.R2S.RealToScreenX(ent.VertexCoords(3).x)
                                    puntiEnt(1).Y = params.R2S.RealToScreenY(ent.VertexCoords(3).y)
                                    puntiEnt(2).X = params.R2S.RealToScreenX(ent.VertexCoords(4).x)
                                    puntiEnt(2).Y = params.R2S.RealToScreenY(ent.VertexCoords(4).y)
                                    params.BufferGraphic.FillPolygon(pennelloSolid, puntiEnt)
                                ElseIf ent.TipoLin = 3 Then
                                    ' Circle diameter is 1.5 × VertexCoords(0).y, drawn only when
                                    ' that value is over 3 px on screen.
                                    If ent.VertexCoords(0).y * params.R2S.FattScreen > 3 And ent.VertexCoords(0).y * params.R2S.FattScreen < 100000 Then
                                        ' The circle is centred on vertex 2. For example,
                                        ' VertexCoords(0).y 2 at FattScreen 10 gives a 30 px box,
                                        ' since 20 px is over 3.
                                        params.BufferGraphic.DrawEllipse(penna, params.R2S.RealToScreenX(ent.VertexCoords(2).x - ent.VertexCoords(0).y * 0.75), params.R2S.RealToScreenY(ent.VertexCoords(2).y + ent.VertexCoords(0).y * 0.75), ent.VertexCoords(0).y * 1.5 * params.R2S.FattScreen, ent.VertexCoords(0).y * 1.5 * params.R2S.FattScreen)
                                    End If
                                ElseIf ent.TipoLin = 4 Then
                                    If ent.VertexCoords(0).y * params.R2S.FattScreen > 3 And ent.VertexCoords(0).y * params.R2S.FattScreen < 100000 Then
                                        params.BufferGraphic.DrawEllipse(penna, params.R2S.RealToScreenX(ent.VertexCoords(2).x - ent.VertexCoords(0).y * 0.75), params.R2S.RealToScreenY(ent.VertexCoords(2).y + ent.VertexCoords(0).y * 0.75), ent.VertexCoords(0).y * 1.5 * params.R2S.FattScreen, ent.VertexCoords(0).y * 1.5 * params.R2S.FattScreen)
                                        pennelloSolid.Color = penna.Color
                                        ' Filling the 0–90° and 180–270° sectors shades two
                                        ' opposite quarters of the circle.
                                        params.BufferGraphic.FillPie(pennelloSolid, params.R2S.RealToScreenX(ent.VertexCoords(2).x - ent.VertexCoords(0).y * 0.75), params.R2S.RealToScreenY(ent.VertexCoords(2).y + ent.VertexCoords(0).y * 0.75), CSng(ent.VertexCoords(0).y * 1.5 * params.R2S.FattScreen), CSng(ent.VertexCoords(0).y * 1.5 * params.R2S.FattScreen), 0.0F, 90.0F)
                                        ' The second pie starts at 180°, opposite the first, with
                                        ' the same 90° sweep.
                                        params.BufferGraphic.FillPie(pennelloSolid, params.R2S.RealToScreenX(ent.VertexCoords(2).x - ent.VertexCoords(0).y * 0.75), params.R2S.RealToScreenY(ent.VertexCoords(2).y + ent.VertexCoords(0).y * 0.75), CSng(ent.VertexCoords(0).y * 1.5 * params.R2S.FattScreen), CSng(ent.VertexCoords(0).y * 1.5 * params.R2S.FattScreen), 180.0F, 90.0F)
                                    End If
                                End If

                                ' The symbol's text height comes from VertexCoords(0).x, not .z as
                                ' for quotes and leaders.
                                TextSize = ent.VertexCoords(0).x * CharFact * params.R2S.FattScreen
                                If TextSize > 0.8 And TextSize < 3000 Then
                                    ' The font is built from the entity's StriNomi at this size.
                                    FontT = New Font(ent.StriNomi, TextSize, FontStyle.Regular)
                                    ' Symbol text is drawn at vertex 7 without rotation.
                                    params.BufferGraphic.DrawString(ent.Stri, FontT, pennello, params.R2S.RealToScreenX(ent.VertexCoords(7).x), params.R2S.RealToScreenY(ent.VertexCoords(7).y))
                                    FontT.Dispose()
                                End If

                                If ent.Sel Then
                                    For vc = 1 To 5
                                        ' Selection redraws the five outline segments without an
                                        ' on-screen test.
                                        params.BufferGraphic.DrawLine(pennaSel, params.R2S.RealToScreenX(ent.VertexCoords(vc).x), params.R2S.RealToScreenY(ent.VertexCoords(vc).y), params.R2S.RealToScreenX(ent.VertexCoords(vc + 1).x), params.R2S.RealToScreenY(ent.VertexCoords(vc + 1).y))
                                    Next
                                    If params.rito.CmdIS.VarCmdP = "" Then GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                Else
                                End If
                            End If

                        Case EntityTypeEnum.LEAD 'Leader
                            ' Same vertex handling and range adjustment as SOLDOPP. Leaders then
                            ' add a text and one arrowhead.
                            ReDim puntiEnt(ent.Num - 1)
                            Dim basso As Boolean = False

                            For vc = 1 To ent.Num
                                puntiEnt(vc - 1).X = params.R2S.RealToScreenX(ent.VertexCoords(vc).x)
                                puntiEnt(vc - 1).Y = params.R2S.RealToScreenY(ent.VertexCoords(vc).y)
                                If vc > 1 Then
                                    If Not params.rito.OutOfScreen(puntiEnt(vc - 2).X, puntiEnt(vc - 2).Y, puntiEnt(vc - 1).X, puntiEnt(vc - 1).Y, True) Then
                                        basso = True
                                    Else
                                        If Not basso Then
                                            If params.rito.PointOutGDI(puntiEnt(vc - 2)) Or params.rito.PointOutGDI(puntiEnt(vc - 1)) Then puntiEnt(vc - 2) = puntiEnt(vc - 1)
                                        Else
                                            If params.rito.PointOutGDI(puntiEnt(vc - 2)) Or params.rito.PointOutGDI(puntiEnt(vc - 1)) Then puntiEnt(vc - 1) = puntiEnt(vc - 2)
                                        End If
                                    End If
                                End If
                            Next

                            If basso Then

                                If Not params.Fast Then params.ElemVista += 1

                                If pwSpessorePrec <> pwSpessore Or pwColorePrec <> pwColore Or pwTipoLinPrec <> pwTipoLin Then
                                    params.rito.mCAD2DWindow.MakePenBrush(penna, pennello, ent, NumLin, tipoLinIdx, pwSpessorePrec, pwColorePrec, pwTipoLinPrec)
                                End If

                                If Not tabLin.LineTypeByIndex(tipoLinIdx).MultiCaps Then
                                    params.BufferGraphic.DrawLines(penna, puntiEnt)
                                Else
                                    params.rito.DisegnaLineeConMotivo(params.BufferGraphic, ent, penna, tipoLinIdx)
                                End If

                                TextSize = ent.VertexCoords(0).z * CharFact * params.R2S.FattScreen

                                If TextSize > 0.8 And TextSize < 3000 Then
                                    FontT = New Font(ent.StriNomi, TextSize, FontStyle.Regular)

                                    'imposta la rotazione della stringa
                                    Dim equivx, equivy As Double
                                    equivx = ent.VertexCoords(2).x - ent.VertexCoords(1).x
                                    equivy = ent.VertexCoords(2).y - ent.VertexCoords(1).y
                                    ThpCAD.Azimut(equivx, equivy, angolo)


                                    ' The text anchor is vertex 1 offset by VertexCoords(0).x and
                                    ' .y. Unlike quotes, there is no flip for readability.
                                    params.BufferGraphic.TranslateTransform(params.R2S.RealToScreenX(ent.VertexCoords(1).x + ent.VertexCoords(0).x), params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(0).y))
                                    ThpCAD.AzimutToDirez(angolo)
                                    params.BufferGraphic.RotateTransform(CSng(angolo * 180 / Math.PI))
                                    params.BufferGraphic.DrawString(ent.Stri, FontT, pennello, 0, 0)

                                    params.BufferGraphic.ResetTransform()

                                    FontT.Dispose()

                                End If


                                If ent.Sel Then
                                    ' Vertex labels use Arial at DimFontTB, as polyline labels do.
                                    FontT = New Font("Arial", params.rito.DimFontTB, FontStyle.Regular)
                                    Dim ivc As Integer


                                    For ivc = 1 To ent.Num
                                        If ivc < ent.Num Then
                                            xT = params.R2S.RealToScreenX(ent.VertexCoords(ivc).x)
                                            yT = params.R2S.RealToScreenY(ent.VertexCoords(ivc).y)
                                            rX = params.R2S.RealToScreenX(ent.VertexCoords(ivc + 1).x)
                                            rY = params.R2S.RealToScreenY(ent.VertexCoords(ivc + 1).y)
                                            If Not params.rito.OutOfScreen(xT, yT, rX, rY, True) Then
                                                params.BufferGraphic.DrawLine(pennaSel, xT, yT, rX, rY)
                                            End If
                                        End If
                                        ' Leaders label every vertex number, with no cap on vertex
                                        ' count.
                                        params.BufferGraphic.DrawString(ivc.ToString.Trim, FontT, Brushes.Gray, puntiEnt(ivc - 1).X + 5, puntiEnt(ivc - 1).Y + 2)
                                    Next ivc
                                    FontT.Dispose()
                                    If params.rito.CmdIS.VarCmdP = "" Then GrafPianta.PuntiNotevoliEnt(i, params.BufferGraphic)
                                Else
                                End If


                                Dim equivx2, equivy2 As Double
                                ' Recomputed because AzimutToDirez changed angolo while the text
                                ' was drawn.
                                equivx2 = ent.VertexCoords(2).x - ent.VertexCoords(1).x
                                equivy2 = ent.VertexCoords(2).y - ent.VertexCoords(1).y
                                ThpCAD.Azimut(equivx2, equivy2, angolo)

                                pennelloSolid.Color = penna.Color

                                ReDim puntiEnt(3)

                                ' Arrowhead at the first vertex: a triangle 0.75 × height ×
                                ' CharFact to each side and 1.5 × height × CharFact along the
                                ' first segment.
                                puntiEnt(0).X = params.R2S.RealToScreenX(ent.VertexCoords(1).x + ent.VertexCoords(0).z * CharFact * 0.75 * Math.Sin(angolo - (Math.PI / 2)))
                                ' For example, at angolo 0 with u the height times CharFact, the
                                ' corners are (x - 0.75u, y), (x, y + 1.5u) and (x + 0.75u, y): a
                                ' base across vertex 1 and a tip along the segment.
                                puntiEnt(0).Y = params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(0).z * CharFact * 0.75 * Math.Cos(angolo - (Math.PI / 2)))

                                puntiEnt(1).X = params.R2S.RealToScreenX(ent.VertexCoords(1).x + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Sin(angolo))
                                puntiEnt(1).Y = params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(0).z * CharFact * 1.5 * Math.Cos(angolo))

                                puntiEnt(2).X = params.R2S.RealToScreenX(ent.VertexCoords(1).x + ent.VertexCoords(0).z * CharFact * 0.75 * Math.Sin(angolo + (Math.PI / 2)))
                                puntiEnt(2).Y = params.R2S.RealToScreenY(ent.VertexCoords(1).y + ent.VertexCoords(0).z * CharFact * 0.75 * Math.Cos(angolo + (Math.PI / 2)))

                                puntiEnt(3) = puntiEnt(0)
                                ' The arrowhead is filled with the pen's colour, set just above.
                                params.BufferGraphic.FillPolygon(pennelloSolid, puntiEnt)

                            End If
                    End Select

                Catch exm As OutOfMemoryException
                    ' GDI+ often reports bad geometry as OutOfMemoryException. The handler
                    ' restores the shared state without a message so the next entity starts clean.
                    params.BufferGraphic.ResetTransform()
                    If FontT IsNot Nothing Then FontT.Dispose()
                    penna.DashStyle = Drawing2D.DashStyle.Solid
                    path.Reset()
                    pathSel.Reset()
                    ' Leaves a one-element array. Every case redimensions or replaces it before
                    ' use anyway.
                    ReDim puntiEnt(0)

                Catch ex As Exception
                    ' Any other failure is shown to the user and TrovaMaxMin is called on the
                    ' active window. The loop then carries on with the next entity.
                    params.BufferGraphic.ResetTransform()
                    If FontT IsNot Nothing Then FontT.Dispose()
                    ' The message combines the exception text with two messages loaded by number.
                    MessageBox.Show(ex.Message & vbCrLf & MsgLoaderImp.GetMsg(471), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    params.rito.TrovaMaxMin(rito.getActiveWindow())
                End Try
            End If
            '*****FINE CICLO SULLE ENTITA'*****
        Next

        ' All pens, brushes and paths created for this paint are released here, after the entity
        ' loop.
        pennelloSolidBG.Dispose()
        pennelloSolid.Dispose()
        path.Dispose()
        pathSel.Dispose()
        pennaSel.Dispose()
        pennaCentro.Dispose()
        penna.Dispose()
        pennello.Dispose()
        pennaTesto.Dispose()
    End Sub

    ''' <summary>
    ''' Draws an ellipse as a chain of straight segments. wid and hgt are the semi-axes in drawing
    ''' units, and angle is in degrees. At angle 0, θ = 0 gives (cx + wid, cy).
    ''' </summary>
    Friend Sub DrawRotatedEllipse(ByVal R2S2D As CalcR2S2D, ByVal cx As Double, ByVal cy As Double, ByVal wid As Double, ByVal hgt As Double, ByVal angle As Double, ByVal BufferGr As Graphics, ByVal color As Color)
        'Make the transformation matrix.
        angle = angle * Math.PI / 180.0
        ' dx and dy rotate the axes. At 90°, dx is 1 and dy is 0, so θ = 0 gives (cx, cy - wid).
        Dim dx As Double = Math.Sin(angle)
        Dim dy As Double = Math.Cos(angle)

        ' Generate points.
        Dim theta As Double = 0
        ' Steps of π/25 make about 50 segments. The last step ends at or just past 2π, which
        ' brings the outline back to its start.
        Dim dtheta As Double = Math.PI / 25.0
        ' cos_theta and sin_theta are already scaled by the semi-axes, so they are offsets in
        ' drawing units, not plain trigonometric values.
        Dim cos_theta As Double = wid * Math.Cos(theta)
        Dim sin_theta As Double = hgt * Math.Sin(theta)
        ' The axes are turned using the same (sin, cos) direction convention as the rest of this
        ' file.
        Dim X As Double = cx + cos_theta * dy + sin_theta * dx
        Dim Y As Double = cy - cos_theta * dx + sin_theta * dy

        ' The starting point is kept in screen pixels. Each segment then runs from the previous
        ' screen point to the next.
        Dim xstart As Double = R2S2D.RealToScreenX(X)
        Dim ystart As Double = R2S2D.RealToScreenY(Y)

        ' A new 1 px solid pen in the given colour is made per call.
        Dim pa As New Pen(color)

        pa.Width = 1

        pa.DashStyle = Drawing2D.DashStyle.Solid

        While theta < 2.0 * Math.PI
            theta = theta + dtheta
            cos_theta = wid * Math.Cos(theta)
            sin_theta = hgt * Math.Sin(theta)
            X = cx + cos_theta * dy + sin_theta * dx
            Y = cy - cos_theta * dx + sin_theta * dy

            Dim xend As Double = R2S2D.RealToScreenX(X)
            Dim yend As Double = R2S2D.RealToScreenY(Y)

            ' Screen coordinates are narrowed to Single for GDI+.
            BufferGr.DrawLine(pa, CSng(xstart), CSng(ystart), CSng(xend), CSng(yend))

            ' The end of this segment becomes the start of the next, so the segments form one
            ' continuous outline.
            xstart = xend
            ystart = yend
        End While

        ' The pen is released once the outline is complete.
        pa.Dispose()
    End Sub

End Module

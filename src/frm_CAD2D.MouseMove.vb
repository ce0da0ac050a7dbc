Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.runtime.interopservices
Imports CubeDoc.Types
Imports CubeDoc
Imports System.Linq
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.var_global
Imports CubePCLCoreInterop
Imports AppShared
Imports CubeCustomComponents
Imports CubeNativeUtilsInterop
Imports ArchPunti
Imports ThEditor
Imports Pregeo1060
Imports ConversioneCoordinate
Imports LibrettoMisure
Imports PostProcessing
Imports CaratteristichePuntiGPS
Imports CubeOffice.Utils
Imports RefSystemDatum
Imports System.Resources.ResXResourceReader
Imports CubeOffice.MapTools
Imports AppSharedCS

Partial Public Class frm_CAD2D
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each mouse move runs in this order: pan exit, coordinate text, instruction tip, window
    ''' selection exit, crosshair, snap search, 3D cursor, pen set-up from the active layer, then
    ''' the preview for the running command or grip. Everything is drawn into the temp buffer and
    ''' copied once at the end.
    ''' </summary>
    Private Sub PicCADPianta_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCADPianta.MouseMove
        '------------------------------------------------------------------------------------------------------
        Dim PianoNormX, PianoNormY, PianoCost, DistOmoPt, DistPt2D, ptx, pty As Double
        ' Ang1 and Ang2 hold angles in radians, Raggio a radius in real units and R the matching
        ' diameter in pixels (Raggio · FattScreen · 2). Dist is half a side length. x2D and y2D
        ' change role by branch: a computed centre, the foot of a perpendicular, an offset vector,
        ' or the label position returned by AreaPoligono. PianoNormX, PianoNormY and PianoCost are
        ' the TIN plane coefficients, but the polyline side grip reuses PianoCost as an azimuth.
        Dim Ang1, Ang2, Raggio, R, Dist, x2D, y2D As Double
        ' ContEnt holds the index of whatever the search found, and 0 means nothing. It is reused
        ' in turn for a topo point, a drawing entity, a contour and a raster image, so its meaning
        ' depends on which search last wrote it. ContEnt1 is a second value filled by SelezioneCAD
        ' and SelezionaContorno, and it is handed on unchanged to CoordByOsnap.
        Dim ContEnt, ContEnt1 As Integer
        ' TipoOsnap starts at 0, which means no snap. A found topo point sets it to 2, and
        ' CoordByOsnap may set another code. The final value decides whether a snap symbol is
        ' drawn and is also passed to the 3D cursor.
        Dim TipoOsnap As Short
        '-----------------------------------------------------------------------------------------------------------
        If MouseStop Then
            ' MouseStop is cleared only when the cursor moves more than 20 px on either axis from
            ' the screen image of WZCenterX/WZCenterY. For example, with the centre at (400, 300)
            ' and the cursor at (415, 322), only Y differs by more than 20, and that is enough.
            If (Math.Abs(R2S2D.RealToScreenX(WZCenterX) - e.X) > 20.0F) Or (Math.Abs(R2S2D.RealToScreenY(WZCenterY) - e.Y) > 20.0F) Then
                ' Clearing the flag together with the redraw means the next move no longer enters
                ' this test. The handler does not exit here, so this same move still draws the
                ' crosshair, runs the snap search and draws the preview.
                MouseStop = False
                ' The plan buffer is redrawn with both flags False. The pan path further down
                ' calls the same routine with True as its second argument.
                DisegnaGrafica(GBuffers.BufferGraphicPianta, False, False)
            End If
        End If
        'Ricerca punti e entita
        rito.ShiftPress = False
        ' Both modifier flags are set to False on every move, before any search or preview reads
        ' them. A Shift or Ctrl state stored by another handler therefore lasts only until the
        ' next mouse move.
        rito.CtrlPress = False
        '------------------------------------------------------------------------------------------------------
        rito.ContIntelliList = 0   'Azzera contatore linea intellisense
        '------------------------------------------------------------------------------------------------------
        Dim ActiveDoc As CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument()
        ' The active document is fetched again on every event, so no stale reference survives a
        ' document switch between two moves. All six collections below come from it.
        Dim LayerManager As CubeLayers = ActiveDoc.GetLayers
        ' PuntiTopoManager serves both the topo-point search result and the topo-point grips. It
        ' is also told when a window selection is running.
        Dim PuntiTopoManager As CubePuntiTopo = ActiveDoc.GetPuntiTopo
        ' Contorni is used only to read the contour found by SelezionaContorno, so its Sel flag
        ' can decide whether the contour is highlighted.
        Dim Contorni As CubeContorni = ActiveDoc.GetContorni
        ' Raster is read only by the add-bitmap and rotate-bitmap previews, through
        ' LocalVarInteger(0). The image search under the cursor goes through IndiceImmagine
        ' instead.
        Dim Raster As CubeEntRaster = ActiveDoc.GetEntRaster
        ' LineTable supplies the dash pattern for Pn once the snap search is done. Table index 0
        ' is treated as a solid line.
        Dim LineTable As CubeLineTable = ActiveDoc.GetLineTable
        ' EntDisegnoPianta resolves two kinds of index: the entity found under the cursor by
        ' SelezioneCAD, and the grip's item in rito.MemIdSel.
        Dim EntDisegnoPianta As CubeEntDisPianta = ActiveDoc.GetEntDisPianta

        ' G belongs to the temp buffer and is neither created nor disposed here. Everything below
        ' draws into the bitmap behind it, and nothing reaches the control until BufferBitmapTemp
        ' is copied, either at the end or on the window-selection path.
        Dim G As ExtendedGraphics = GBuffers.BufferGraphicTemp
        ' Without the temp buffer's graphics nothing can be drawn. This exit comes before any pen
        ' or font is created.
        If IsNothing(G) Then Exit Sub
        '------------------------------------------------------------------------------------------
        If (rito.PanDin And e.Button = MouseButtons.Middle) Or (rito.PanDin And rito.CmdIS.VarCmdP = msgLoader.GetMsg(1095)) Then   'Pan dinamico
            ' Pan is recomputed from the extents stored when the drag began (minX_din and the
            ' others), not from the current viewport, so repeated moves don't add up. (e.X −
            ' PZoom.x) is a pixel offset, and dividing by FattScreen (pixels per real unit) turns
            ' it into real units. For example, 40 px right at 2 px per unit moves both X limits
            ' down by 20. Y uses + because screen Y grows downward and real Y grows upward.
            R2S2D.vwpMinX = rito.minX_din - (e.X - rito.PZoom.x) / R2S2D.FattScreen
            ' Both X limits shift by the same amount, so the viewport width, and with it the zoom,
            ' is unchanged. For example, limits 0 and 100 with a 40 px drag at 2 px per unit
            ' become −20 and 80, still 100 wide. This branch runs while PanDin is set and either
            ' the middle button is held or the running command is the one named by message 1095.
            R2S2D.vwpMaxX = rito.maxX_din - (e.X - rito.PZoom.x) / R2S2D.FattScreen
            R2S2D.vwpMinY = rito.minY_din + (e.Y - rito.PZoom.y) / R2S2D.FattScreen
            ' For example, a 30 px drag downward at 2 px per unit raises both Y limits by 15. The
            ' visible area moves up in real units, so the drawing appears to follow the cursor
            ' down.
            R2S2D.vwpMaxY = rito.maxY_din + (e.Y - rito.PZoom.y) / R2S2D.FattScreen
            ' The redraw for a pan happens here. The crosshair, snap search and coordinate label
            ' are all skipped on these moves.
            DisegnaGrafica(GBuffers.BufferGraphicPianta, True, False)
            ' This exit comes before the font, pens and brush are created, so there is nothing to
            ' dispose. The coordinate label and the 3D window are not touched on pan moves.
            Exit Sub
        End If
        '------------------------------------------------------------------------------------------
        Dim ft As New Font("Arial", rito.DimFontTB, FontStyle.Regular)
        ' Pn follows the active layer's colour and line type, Pn1 is used for construction lines,
        ' and Pn2 takes the colour of the item being edited by a grip. Every exit path below
        ' disposes all three.
        Dim Pn As New Pen(Color.Gray)
        ' Pn1 starts Gray at the default 1 px width. The instruction tip and the window selection
        ' change its colour, and most previews set its dash style before drawing with it. Where a
        ' preview doesn't, Pn1 is still solid, because nothing earlier in the event changes its
        ' dash style.
        Dim Pn1 As New Pen(Color.Gray)
        ' Pn2 is set up only in the grip part of the empty-command Case. Every other command
        ' leaves it Gray and unused.
        Dim Pn2 As New Pen(Color.Gray)
        ' mipuntx is a new local on each event, so it starts at 0 and every "If mipuntx = 0" test
        ' below holds.
        Dim NumTipoLinea, ContTipo, mipuntx, mipunty As Short
        ' ArrayDash is rebuilt wherever a custom dash is needed: from the line table's pattern
        ' scaled to pixels, or as fixed 8/8 and 2/8 px patterns for contour segments and
        ' georeferencing pairs. Apertura holds a font size in points for the text grips.
        Dim ArrayDash() As Single, Apertura As Single
        ' Dim4Vertici is a screen-point array that each branch ReDims to its own size. It holds
        ' the committed vertices of a polyline, a spline's points, a rotated marker, a raster
        ' footprint, an area polygon or a georeferencing triangle.
        Dim Dim4Vertici() As Point
        ' BrushRect is recoloured by each branch that fills with it. Its initial opaque red is
        ' used only if no branch changes it.
        Dim BrushRect As New SolidBrush(Color.FromArgb(255, 250, 0, 0))
        ' stringa and elev are the two halves of the coordinate label, kept apart because they are
        ' converted with different separators. RC, RS, sqx and sqy are the crosshair's direction
        ' components. The text-box grips reuse sqx and sqy for a perpendicular helper point.
        Dim stringa, elev As String, RC, RS, sqx, sqy As Single
        ' xf and yf are the cursor position as Single. They are used for the crosshair ends and
        ' for the first real-coordinate values of CoordMouse.
        Dim xf, yf As Single
        ' Arm length of the crosshair in pixels: 70 % of the larger control side, scaled by the
        ' DimCursore percentage. For example, a 1000 × 600 control with DimCursore 20 gives 1000 ×
        ' 0.7 × 0.2 = 140 px.
        Dim Dim1 As Integer = Math.Max(PicCADPianta.Width, PicCADPianta.Height) * 0.7 * rito.DimCursore / 100
        '------------------------------------------------------------------------------------------
        If CubeOfficeAppCore.var_global.SistCat Then
            ' Both branches format the raw cursor position to dec_coord decimals. Only the message
            ' labels depend on SistCat.
            stringa = msgLoader.GetMsg(1881) & " " & NumFormat.MyOutFormat(R2S2D.ScreenToRealX(CSng(e.X)), dec_coord) & " ; " & msgLoader.GetMsg(1882) & NumFormat.MyOutFormat(R2S2D.ScreenToRealY(CSng(e.Y)), dec_coord)
            ' The elevation text starts from the working elevation rito.Elevazione, never from a
            ' snapped point's Z. Only a TIN polyline under the cursor replaces this text further
            ' down.
            elev = " ; " & msgLoader.GetMsg(1883) & " " & NumFormat.MyOutFormat(rito.Elevazione, dec_coord)
        Else
            ' The Else labels come from messages 1884 to 1886 instead of 1881 to 1883. The numbers
            ' themselves are computed and formatted the same way.
            stringa = msgLoader.GetMsg(1884) & " " & NumFormat.MyOutFormat(R2S2D.ScreenToRealX(CSng(e.X)), dec_coord) & " ; " & msgLoader.GetMsg(1885) & " " & NumFormat.MyOutFormat(R2S2D.ScreenToRealY(CSng(e.Y)), dec_coord)
            elev = " ; " & msgLoader.GetMsg(1886) & " " & NumFormat.MyOutFormat(rito.Elevazione, dec_coord)
        End If

        '------------------------------------------------------------------------------------------
        If Not RefreshScreen() Then
            ' When RefreshScreen returns False, only the label is refreshed. No crosshair, tip,
            ' snap search or preview is drawn, and the buffer is not copied, so the control keeps
            ' its last image. The pens, brush and font are disposed first because this path leaves
            ' before the common cleanup.
            ft.Dispose()
            BrushRect.Dispose()
            Pn.Dispose()
            Pn2.Dispose()
            Pn1.Dispose()
            ' Each part is converted separately; only the coordinate part uses ";" as its
            ' separator.
            rito.LblCoord.Text = StringFromMeterToLocalUnit(stringa, dec_coord, ";") + StringFromMeterToLocalUnit(elev, dec_coord, "")
            ' Update makes the tool strip that holds the label repaint its invalid area at once.
            ' The coordinates therefore keep pace with the cursor even while the handler is still
            ' busy.
            rito.LblCoord.GetCurrentParent.Update()
            ' No 3D cursor update and no focus change happen on this path. The 3D window is left
            ' exactly as it was.
            Exit Sub
        End If
        '==========================================================================================
        '----------------------------------------------------------------------------------------
        If ((rito.InfoCursore = 3) Or (rito.InfoCursore = 4) Or (rito.InfoCursore = 6) Or (rito.InfoCursore = 7)) AndAlso rito.LblIstruz.Text <> MsgLoader.GetMsg(124) Then
            '----------------------------------------------------------------------------------------
            Dim BrushNew As New SolidBrush(Color.FromArgb(200, 128, 128, 128))
            ' Pn1 stays LightGray for every preview drawn later in this event; without the tip it
            ' keeps its initial Gray.
            Pn1.Color = Color.LightGray
            ' The tip shows for InfoCursore 3, 4, 6 or 7, and the segment labels further down for
            ' 1, 4, 5 or 6, so values 4 and 6 show both. The tip is also suppressed while the
            ' instruction text equals message 124. BrushNew is a mostly opaque grey (alpha 200)
            ' behind white text.
            Pn1.Width = 1
            ' The text is measured with the same font that DrawString uses, so the box fits the
            ' rendered text. Only the width gets the 3 px margin; the height is used as measured.
            Dim size As SizeF = G.MeasureString(rito.LblIstruz.Text, ft)
            ' The 3 px of extra width leave a margin, because the text starts 3 px inside the box.
            size.Width += 3
            If Not TabletMode Then
                ' The tip flips to the left of the cursor when it would pass the viewport's right
                ' edge. For example, at e.X 900 with a 150 px tip and vwpFinX 1000, 900 + 10 + 150
                ' = 1060 > 1000, so the box starts at 740.
                If (e.X + 10 + size.Width > R2S2D.vwpFinX) Then
                    ' In the flipped box, the left edge is size.Width + 10 px left of the cursor,
                    ' so its right edge stops 10 px before the cursor. The box still starts 10 px
                    ' below the cursor.
                    G.FillRectangle(BrushNew, e.X - size.Width - 10, e.Y + 10, size.Width, size.Height)
                    G.DrawRectangle(Pn1, e.X - size.Width - 10, e.Y + 10, size.Width, size.Height)
                    ' The text starts 3 px inside the box (−size.Width − 7 against the box's
                    ' −size.Width − 10) and 1 px below its top edge.
                    G.DrawString(rito.LblIstruz.Text, ft, Brushes.White, e.X - size.Width - 7, e.Y + 11)
                Else
                    ' By default the box's top-left corner is 10 px right of and 10 px below the
                    ' cursor, which keeps the crosshair centre clear.
                    G.FillRectangle(BrushNew, e.X + 10, e.Y + 10, size.Width, size.Height)
                    G.DrawRectangle(Pn1, e.X + 10, e.Y + 10, size.Width, size.Height)
                    ' The text is 3 px right of and 1 px below the box corner, the same inset as
                    ' in the flipped case.
                    G.DrawString(rito.LblIstruz.Text, ft, Brushes.White, e.X + 13, e.Y + 11)
                End If
            Else
                ' In tablet mode the tip is fixed at the left margin, one 26 px row per step of
                ' FD_IntGPS.
                G.FillRectangle(BrushNew, 10, 26 * (rito.FD_IntGPS), size.Width, size.Height)
                G.DrawRectangle(Pn1, 10, 26 * (rito.FD_IntGPS), size.Width, size.Height)
                G.DrawString(rito.LblIstruz.Text, ft, Brushes.White, 10, 26 * (rito.FD_IntGPS) + 3)
            End If
            ' BrushNew is used only by the tip, so it is disposed as soon as the tip is drawn,
            ' inside the same If.
            BrushNew.Dispose()
            '----------------------------------------------------------------------------------------
        End If
        '================================================================================
        If ((rito.SelFin)) Then
            ' NotifyBeginSelection is called on every move while the selection window is being
            ' dragged, before anything is drawn for it.
            PuntiTopoManager.NotifyBeginSelection()
            'SELEZIONE FINESTRA 
            Pn1.Color = Color.Gray
            ' A drag toward the left of the first click draws a dashed green window; a drag to the
            ' right draws a solid blue one.
            If e.X < R2S2D.RealToScreenX(CmdExternalData.P1Click.x) Then
                ' Green at alpha 128 is about half transparent, so the drawing stays visible under
                ' the window.
                BrushRect.Color = Color.FromArgb(128, 0, 128, 0)
                ' Only the dash style tells the two directions apart in the outline. Pn1 keeps the
                ' Gray colour set just above in both cases.
                Pn1.DashStyle = DashStyle.Dash
                ' Min and Abs keep the top-left corner and a non-negative size whichever way the
                ' drag goes.
                G.FillRectangle(BrushRect, CSng(Math.Min(R2S2D.RealToScreenX(CmdExternalData.P1Click.x), e.X)), CSng(Math.Min(R2S2D.RealToScreenY(CmdExternalData.P1Click.y), e.Y)), Math.Abs(e.X - R2S2D.RealToScreenX(CmdExternalData.P1Click.x)), CSng(Math.Abs(e.Y - R2S2D.RealToScreenY(CmdExternalData.P1Click.y))))
                ' The outline uses exactly the same rectangle as the fill. For example, a first
                ' click at screen (300, 200) and the cursor at (250, 260) give the corner (250,
                ' 200) and the size 50 × 60.
                G.DrawRectangle(Pn1, CSng(Math.Min(R2S2D.RealToScreenX(CmdExternalData.P1Click.x), e.X)), CSng(Math.Min(R2S2D.RealToScreenY(CmdExternalData.P1Click.y), e.Y)), Math.Abs(e.X - R2S2D.RealToScreenX(CmdExternalData.P1Click.x)), CSng(Math.Abs(e.Y - R2S2D.RealToScreenY(CmdExternalData.P1Click.y))))
            Else
                ' Blue at alpha 128 with a solid outline is used when the cursor's X is at or to
                ' the right of the first click.
                BrushRect.Color = Color.FromArgb(128, 0, 0, 128)
                Pn1.DashStyle = DashStyle.Solid
                G.FillRectangle(BrushRect, CSng(Math.Min(R2S2D.RealToScreenX(CmdExternalData.P1Click.x), e.X)), CSng(Math.Min(R2S2D.RealToScreenY(CmdExternalData.P1Click.y), e.Y)), Math.Abs(e.X - R2S2D.RealToScreenX(CmdExternalData.P1Click.x)), CSng(Math.Abs(e.Y - R2S2D.RealToScreenY(CmdExternalData.P1Click.y))))
                G.DrawRectangle(Pn1, CSng(Math.Min(R2S2D.RealToScreenX(CmdExternalData.P1Click.x), e.X)), CSng(Math.Min(R2S2D.RealToScreenY(CmdExternalData.P1Click.y), e.Y)), Math.Abs(e.X - R2S2D.RealToScreenX(CmdExternalData.P1Click.x)), CSng(Math.Abs(e.Y - R2S2D.RealToScreenY(CmdExternalData.P1Click.y))))
            End If
            ' This path copies the buffer and disposes its objects itself, because it exits before
            ' the common cleanup.
            If Not (IsNothing(GBuffers.BufferBitmapTemp)) Then
                ' The whole temp bitmap is copied at (0, 0) through a Graphics created on the
                ' control. Using disposes that Graphics as soon as the copy is done.
                Using gPic As Graphics = PicCADPianta.CreateGraphics
                    gPic.DrawImage(GBuffers.BufferBitmapTemp, 0, 0)
                End Using
            End If
            ' The window-selection path skips the crosshair, snap search, 3D cursor and every
            ' preview. After this cleanup only the coordinate label is refreshed.
            ft.Dispose()
            BrushRect.Dispose()
            Pn1.Dispose()
            Pn2.Dispose()
            Pn.Dispose()
            ' The label shows the raw cursor position, since no snap has been searched on this
            ' path.
            rito.LblCoord.Text = StringFromMeterToLocalUnit(stringa, dec_coord, ";") + StringFromMeterToLocalUnit(elev, dec_coord, "")
            rito.LblCoord.GetCurrentParent.Update()
            ' Leaving here also skips the focus check and the 3D redraw at the end of the handler.
            Exit Sub
        End If
        '==========================================================================================
        'disegno crocette sul cursore
        RC = Math.Sin(rito.RotazAssi)
        RS = Math.Cos(rito.RotazAssi)
        sqx = Math.Sin(rito.RotazAssi + Math.PI / 2)
        sqy = Math.Cos(rito.RotazAssi + Math.PI / 2)
        ' The cursor is copied to Single, so the crosshair arithmetic and the first conversion of
        ' CoordMouse start from identical values.
        xf = e.X
        yf = e.Y
        ' Each colour is drawn as two arms leaving the centre in opposite directions, so each full
        ' line is 2·Dim1 long; for example, 280 px when Dim1 is 140. Pens.Red and Pens.Green are
        ' shared pens owned by System.Drawing, which is why they are not among the objects
        ' disposed at the end.
        G.DrawLine(Pens.Red, xf, yf, CSng(xf + Dim1 * RC), CSng(yf + Dim1 * RS))
        G.DrawLine(Pens.Red, xf, yf, CSng(xf - Dim1 * RC), CSng(yf - Dim1 * RS))
        ' The green pair is perpendicular to the red pair whatever RotazAssi is, because its angle
        ' is always θ + π/2.
        G.DrawLine(Pens.Green, xf, yf, CSng(xf + Dim1 * sqx), CSng(yf + Dim1 * sqy))
        G.DrawLine(Pens.Green, xf, yf, CSng(xf - Dim1 * sqx), CSng(yf - Dim1 * sqy))
        '==========================================================================================
        'Ricerca punti e entita
        Dim CoordMouse As co3d
        ' CoordMouse starts as the raw cursor in real units at the working elevation. The snap
        ' steps below may replace it. Every later preview, and the 3D cursor, read it from this
        ' point on instead of e.X and e.Y.
        CoordMouse.x = R2S2D.ScreenToRealX(xf)
        CoordMouse.y = R2S2D.ScreenToRealY(yf)
        ' Z is set here only so that a cursor with no snap still carries an elevation. A
        ' topo-point snap overwrites it with the point's own Z.
        CoordMouse.z = rito.Elevazione
        ' Search order: topo points first, then drawing entities, contours, raster images and
        ' finally the print-page centre snap. The first hit wins and the later searches are
        ' skipped, so a point lying on an entity always takes precedence over it.
        RicercaPuntiTopo2D(e.X, e.Y, ContEnt)
        '------------------------------------------------------------------------------------------
        If ContEnt > 0 Then  ' punto trovato
            ' ContEnt is the point index returned by RicercaPuntiTopo2D; any value above 0 means a
            ' point lies under the cursor.
            Dim mioPunto As CubePuntoTopo = PuntiTopoManager.PointByIndex(ContEnt)
            ' An unselected point is highlighted. A selected one shows its notable points only
            ' when no command is running and no grip is active.
            If Not mioPunto.Sel Then
                ' The highlight is drawn into G like everything else, so it reaches the screen
                ' only with the final buffer copy.
                EvidenziaPuntoTopo2D(ContEnt, G)
            ElseIf rito.CmdIS.VarCmdP = "" And rito.TipoGrips = 0 Then
                ' The notable points are drawn using the raw cursor e.X and e.Y, together with
                ' PtModoRil.
                GrafPianta.EvidenziaPuntiNotevoliTopo(ContEnt, e.X, e.Y, G, rito.PtModoRil)
            End If
            ' Point snap needs both the global object-snap switch and Osnap(2). CoordMouse then
            ' takes the point's stored x, y and z, so the 3D cursor and the previews use the
            ' point's elevation instead of rito.Elevazione.
            If rito.SnapOggetto And rito.Osnap(2) Then
                ' All three coordinates are taken from the point. The snap therefore moves the
                ' preview end exactly onto the stored point, including its height.
                CoordMouse.x = mioPunto.Pos.x
                CoordMouse.y = mioPunto.Pos.y
                CoordMouse.z = mioPunto.Pos.z
                TipoOsnap = 2
                If TipoOsnap > 0 Then
                    If rito.SiSimboloOsnap Then  ' visualizza simbolo di snap
                        ' The symbol is drawn at the snapped real position, which is the point's
                        ' own x and y, not the raw cursor.
                        DisegnaSimboloSnap(TipoOsnap, CoordMouse.x, CoordMouse.y, G)
                    End If
                End If
            Else
                ' Without point snap, CoordMouse keeps the raw cursor and the working elevation,
                ' and DisegnaCursore3D receives TipoOsnap 0.
                TipoOsnap = 0
            End If
            '===========================================================================================
        Else
            ' ContEnt receives the entity index and ContEnt1 a second value. Both are passed on to
            ' CoordByOsnap below.
            SelezioneCAD(e.X, e.Y, ContEnt, ContEnt1, 0)    'ricerca entita
            If ContEnt > 0 Then  ' entita trovata
                ' The entity is fetched once and serves both the TIN test and the highlight below.
                Dim mioDisegno As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(ContEnt)
                ' Only a TIN polyline changes the elevation text. Every other entity type leaves
                ' elev as it was built above.
                If mioDisegno.Tipo = EntityTypeEnum.TINPoly Then 'Se indicata polilina del DTM calcola quota punto su piano
                    ' The elevation under the cursor comes from the plane through the triangle's
                    ' vertices 1–3: z = x·PianoNormX + y·PianoNormY + PianoCost. For example,
                    ' coefficients 0.1, 0.2 and 100 at (50, 30) give 5 + 6 + 100 = 111. Only the
                    ' label text changes; rito.Elevazione and CoordMouse.z do not.
                    rito.Piano3Pti(mioDisegno.VertexCoords(1), mioDisegno.VertexCoords(2), mioDisegno.VertexCoords(3), PianoNormX, PianoNormY, PianoCost)
                    ' Both branches use the same plane value and differ only in the message that
                    ' labels it, matching the SistCat choice made for the first label.
                    If CubeOfficeAppCore.var_global.SistCat Then
                        ' The plane is evaluated at the raw cursor position, not at any snapped
                        ' point.
                        elev = " ; " & msgLoader.GetMsg(1883) & " " & NumFormat.MyOutFormat(R2S2D.ScreenToRealX(CSng(e.X)) * PianoNormX + R2S2D.ScreenToRealY(CSng(e.Y)) * PianoNormY + PianoCost, dec_coord)
                    Else
                        elev = " ; " & msgLoader.GetMsg(1886) & " " & NumFormat.MyOutFormat(R2S2D.ScreenToRealX(CSng(e.X)) * PianoNormX + R2S2D.ScreenToRealY(CSng(e.Y)) * PianoNormY + PianoCost, dec_coord)
                    End If
                End If
                ' An unselected entity gets the dynamic highlight, which is called with the index
                ' alone and not with G. A selected one shows its notable points only while no
                ' command runs and no grip is active, the same rule used for topo points.
                If Not mioDisegno.Sel Then
                    EvidenziaDin(ContEnt)
                ElseIf rito.CmdIS.VarCmdP = "" And rito.TipoGrips = 0 Then
                    GrafPianta.EvidenziaPuntoNotevoliEnt(ContEnt, e.X, e.Y, G)
                End If
                ' Unlike topo points, entity snap needs only the global object-snap switch here.
                ' Which modes apply is left to CoordByOsnap.
                If rito.SnapOggetto Then
                    ' On a hit, CoordMouse is replaced by the snap position. TipoOsnap is set to
                    ' the matched mode and picks the symbol drawn; 0 means no snap.
                    CoordByOsnap(ContEnt, ContEnt1, CoordMouse, TipoOsnap, False, e.Location)
                    If TipoOsnap > 0 Then  'punto snap trovato
                        If rito.SiSimboloOsnap Then  ' visualizza simbolo di snap
                            DisegnaSimboloSnap(TipoOsnap, CoordMouse.x, CoordMouse.y, G)
                        End If
                    End If
                Else
                    ' With object snap off, TipoOsnap is forced to 0 even though an entity lies
                    ' under the cursor.
                    TipoOsnap = 0
                End If
            Else
                ' A contour under the cursor is only highlighted. No snap is tried, so TipoOsnap
                ' keeps its initial 0 and CoordMouse stays at the raw cursor.
                SelezionaContorno(e.X, e.Y, ContEnt, ContEnt1)    'ricerca contorno
                ' Contours are searched only when neither a topo point nor an entity was found, so
                ' an entity sharing its place with a contour wins.
                If ContEnt > 0 Then   ' contorno trovato
                    ' A selected contour gets neither a highlight nor notable points, unlike
                    ' points and entities.
                    Dim mioContorno As Contorno = Contorni.ContornoByIndex(ContEnt)
                    If Not mioContorno.Sel Then
                        EvidenziaContorno2D(ContEnt, G)
                    End If
                Else
                    ' IndiceImmagine returns the image index under the cursor, and ContEnt is
                    ' reused to hold it. Any value above 0 means a hit.
                    ContEnt = IndiceImmagine(e.X, e.Y)
                    If ContEnt > 0 Then
                        ' The raster highlight is drawn even when object snap is off.
                        EvidenziaRaster(ContEnt, G)
                        ' With snap on, the image itself is not passed on, since ContEnt is
                        ' cleared first, so CoordByOsnap works from the cursor alone.
                        If rito.SnapOggetto Then
                            ' ContEnt holds an image index at this point. It is zeroed so
                            ' CoordByOsnap isn't handed that index as if it were a drawing-entity
                            ' index.
                            ContEnt = 0
                            CoordByOsnap(ContEnt, ContEnt1, CoordMouse, TipoOsnap, False, e.Location)
                            If TipoOsnap > 0 Then  'punto snap trovato
                                If rito.SiSimboloOsnap Then  ' visualizza simbolo di snap
                                    DisegnaSimboloSnap(TipoOsnap, CoordMouse.x, CoordMouse.y, G)
                                End If
                            End If
                        Else
                            TipoOsnap = 0
                        End If
                        'Ricerca punto notevole
                        '-------------------------------------------------------------------------------------
                    ElseIf rito.SnapOggetto And ParamOnOff And rito.Osnap(13) Then  'Ricerca del Centro della Pagina di Stampa
                        ' ContEnt is zeroed here too, so CoordByOsnap searches without a given
                        ' entity.
                        ContEnt = 0
                        ' This is the last search. It runs only when no point, entity, contour or
                        ' image lies under the cursor, object snap is on, ParamOnOff is set and
                        ' Osnap(13) is enabled.
                        CoordByOsnap(ContEnt, ContEnt1, CoordMouse, TipoOsnap, False, e.Location)
                        If TipoOsnap > 0 Then  'punto snap trovato
                            If rito.SiSimboloOsnap Then  ' visualizza simbolo di snap
                                DisegnaSimboloSnap(TipoOsnap, CoordMouse.x, CoordMouse.y, G)
                            End If
                        End If
                    Else
                        ' Reaching here means nothing was found and the page-centre snap doesn't
                        ' apply, so CoordMouse stays at the raw cursor.
                        TipoOsnap = 0
                    End If
                End If
            End If
        End If
        ' The coordinate part of the label was built from e.X/e.Y before the search, so it always
        ' shows the raw cursor position, even after a snap. Only the elevation part may have been
        ' replaced by the TIN plane value.
        rito.LblCoord.Text = StringFromMeterToLocalUnit(stringa, dec_coord, ";") + StringFromMeterToLocalUnit(elev, dec_coord, "")
        ' This is the same label update as on the early exits, now made after the TIN branch may
        ' have replaced elev.
        rito.LblCoord.GetCurrentParent.Update()
        '==========================================================================================
        'Visualizza le coordinate GIS anche nella 3D
        If Not IsNothing(rito.mCAD3DWindow) Then rito.mCAD3DWindow.DisegnaCursore3D(R2S2D.ScreenToRealX(e.X), R2S2D.ScreenToRealY(e.Y), CoordMouse, TipoOsnap)
        '==========================================================================================
        Dim mioLayer As Layer
        '----------------------------------------------------------------------------------------
        mioLayer = LayerManager.GetActiveLayer
        ' ImpostDis(1) = −1 means colour by layer, so the active layer's colour index is used. Any
        ' other value is used directly as a colour index.
        If CubeOfficeAppCore.var_global.ImpostDis(1) = -1 Then
            ' ColorTable is indexed by colour number. For example, with ImpostDis(1) = −1 and the
            ' active layer's Colore 3, Pn takes table entry 3.
            Pn.Color = GlobalColorTable.GlobalColorTable.ColorTable(mioLayer.Colore)
        Else
            ' For example, ImpostDis(1) = 5 takes table entry 5 whatever the active layer's colour
            ' is.
            Pn.Color = GlobalColorTable.GlobalColorTable.ColorTable(CubeOfficeAppCore.var_global.ImpostDis(1))
        End If
        '----------------------------------------------------------------------------------------
        NumTipoLinea = 0
        ' ImpostDis(2) = −1 takes the active layer's line type; any other value names a type
        ' directly. Each loop keeps the first table index whose Tipo matches.
        If CubeOfficeAppCore.var_global.ImpostDis(2) = -1 Then
            ' The loop walks table indexes 0 to GetCount − 1. With an empty table it doesn't run
            ' and NumTipoLinea stays 0, which gives a solid pen. mipunty is only a loop counter
            ' here and is reused the same way in later loops.
            For mipunty = 0 To (LineTable.GetCount - 1)
                If LineTable.LineTypeByIndex(mipunty).Tipo = mioLayer.Tipo_linea Then
                    NumTipoLinea = mipunty
                    Exit For
                End If
            Next
        Else
            For mipunty = 0 To (LineTable.GetCount - 1)
                ' This is the same search, but the type code comes from ImpostDis(2) instead of
                ' the layer. For example, ImpostDis(2) = 4 picks the first table entry whose Tipo
                ' is 4.
                If LineTable.LineTypeByIndex(mipunty).Tipo = CubeOfficeAppCore.var_global.ImpostDis(2) Then
                    NumTipoLinea = mipunty
                    Exit For
                End If
            Next
        End If
        ' Index 0 gives a solid pen. That covers both a match on the first table entry and no
        ' match at all, since NumTipoLinea starts at 0.
        If NumTipoLinea = 0 Then
            ' Flat caps end each preview line exactly at its computed points, with nothing added
            ' past them.
            Pn.DashStyle = DashStyle.Solid
            Pn.EndCap = LineCap.Flat
            Pn.StartCap = LineCap.Flat
        Else
            ' Only an index above 0 reaches this point, so the entry read here is the one matched
            ' in the loop above.
            Dim myTypeLine As TipoLinea = LineTable.LineTypeByIndex(NumTipoLinea)
            If Not myTypeLine.MultiCaps Then  'Linea in coordinate non definita CON Pi Estenze
                ' ArrayDash gets one slot per pattern entry. ReDim without Preserve discards
                ' anything left from earlier.
                ReDim ArrayDash(myTypeLine.Pattern.GetUpperBound(0))
                ' The scale always comes from the active layer's LineTypeScale, even when
                ' ImpostDis(2) names the line type directly.
                For ContTipo = 0 To myTypeLine.Pattern.GetUpperBound(0)
                    ' Pattern lengths are in real units. Multiplying by FattScreen (pixels per
                    ' unit) and the layer's LineTypeScale gives pixels. For example, pattern {2,
                    ' 1} at 5 px per unit and scale 1 becomes {10, 5} px.
                    ArrayDash(ContTipo) = myTypeLine.Pattern(ContTipo) * R2S2D.FattScreen * mioLayer.LineTypeScale
                Next
                ' If the pen rejects any of these settings, such as a pattern it won't accept, the
                ' preview falls back to a solid pen instead of failing the whole move.
                Try
                    ' Custom makes the pen follow DashPattern, and DashCap.Flat gives every dash
                    ' square ends, so the dash lengths match the scaled pattern.
                    Pn.DashStyle = DashStyle.Custom
                    Pn.DashCap = DashCap.Flat
                    Pn.DashPattern = ArrayDash
                    Pn.EndCap = LineCap.Flat
                    Pn.StartCap = LineCap.Flat
                Catch ex As Exception
                    ' The fallback keeps the same flat caps as the normal solid pen, so only the
                    ' dash pattern is lost.
                    Pn.DashStyle = DashStyle.Solid
                    Pn.EndCap = LineCap.Flat
                    Pn.StartCap = LineCap.Flat
                End Try
            Else            'Linea in coordinate absolute CON Pi Estenze
                ' Multi-cap line types are not rebuilt for the preview; they always show as
                ' DashDotDot.
                Pn.DashStyle = DashStyle.DashDotDot
            End If
        End If
        ' Pn is always 1 px wide for the previews; only the georeferencing triangles widen it.
        Pn.Width = 1
        ' Every preview below runs inside this Try. An exception from any Case, including a font
        ' built with an unusable size, ends in one of the two Catch blocks after End Select.
        Try
            ' The preview depends on the running command's name. Only the first Case matching that
            ' name runs. An empty name means no command, and grip drags are previewed there.
            Select Case rito.CmdIS.VarCmdP
                '-----------------------------------------------------------------------------------------------------
                Case ""
                    '----------------------------------------------------------------------------------------------
                    Pn2.Width = 1
                    ' Pn2 is reset to a 1 px solid pen with flat caps for every grip. Only its
                    ' colour depends on the grip's item.
                    Pn2.DashStyle = DashStyle.Solid
                    Pn2.EndCap = LineCap.Flat
                    Pn2.StartCap = LineCap.Flat
                    'Evidenzia Selezione
                    If Not (rito.TipoGrips = 0) And rito.TipoGrips <= 100 Then
                        '  evidenzia disegni
                        Dim mioDisegno As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(rito.MemIdSel)
                        ' Colour −1 means by layer. The colour then comes from the entity's own
                        ' layer, not from the active layer.
                        If mioDisegno.Colore = -1 Then
                            ' LayerByIndex receives the entity's own Layer number. For example, an
                            ' entity on layer 4 with Colore −1 takes layer 4's colour even while
                            ' another layer is active.
                            Pn2.Color = GlobalColorTable.GlobalColorTable.ColorTable(LayerManager.LayerByIndex(mioDisegno.Layer).Colore)
                        Else
                            ' Any other Colore value is a direct index into the global colour
                            ' table.
                            Pn2.Color = GlobalColorTable.GlobalColorTable.ColorTable(mioDisegno.Colore)
                        End If
                    ElseIf rito.TipoGrips > 100 And rito.TipoGrips <= 200 Then
                        ' evidenzia punto topografico
                        Dim mioPunto As CubePuntoTopo = PuntiTopoManager.PointByIndex(rito.MemIdSel)
                        ' The point's own layer is fetched here whether or not its symbol colour
                        ' ends up coming from it.
                        Dim mioLayerPT As Layer = LayerManager.LayerByIndex(mioPunto.Layer)
                        ' ColoreSimb −1 means the point's symbol takes its own layer's colour.
                        If mioPunto.ColoreSimb = -1 Then
                            ' For example, a point on layer 2 with ColoreSimb −1 gets layer 2's
                            ' colour in the grip preview.
                            Pn2.Color = GlobalColorTable.GlobalColorTable.ColorTable(mioLayerPT.Colore)
                        Else
                            ' Any other ColoreSimb value is used directly as a colour table index.
                            Pn2.Color = GlobalColorTable.GlobalColorTable.ColorTable(mioPunto.ColoreSimb)
                        End If
                    End If
                    ' While TipoGrips is 0, the pickbox is the only thing drawn in this Case. Any
                    ' grip value skips it and draws its own preview instead.
                    If rito.TipoGrips = 0 Then
                        ' The idle pickbox is a square of side 2·dim_sa − 2 centred on the cursor.
                        ' For example, dim_sa 5 gives an 8 px square starting 4 px left of and
                        ' above the cursor.
                        G.DrawRectangle(System.Drawing.Pens.Gray, e.X - rito.dim_sa + 1, e.Y - rito.dim_sa + 1, CInt(rito.dim_sa * 2 - 2), CInt(rito.dim_sa * 2 - 2))
                    End If
                    ' The move grips need a selected item (MemIdSel > 0). The line joins the grab
                    ' point P1Click to the cursor.
                    If (rito.TipoGrips = 1 Or rito.TipoGrips = 2 Or rito.TipoGrips = 34 Or rito.TipoGrips = 35) And rito.MemIdSel > 0 Then ' sposta elementi o spostaCAD
                        ' This call runs before CoordMouse is used for drawing. CoordMouse's
                        ' fields are passed as arguments, so any change the call makes to them
                        ' shows in the preview. Most grips pass P1Click.z here; this one passes
                        ' rito.Elevazione.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, rito.Elevazione, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The move grips draw one solid line in the item's colour (Pn2), not the
                        ' dashed Pn1 used by most other grips.
                        G.DrawLine(Pn2, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    ElseIf rito.TipoGrips = 10 Or rito.TipoGrips = 11 Or rito.TipoGrips = 12 Then   'Ricalcola Arco
                        ' Each grip replaces a different one of the three points that define the
                        ' arc: 10 swaps the cursor for P1Click, 11 for the third point, and 12 for
                        ' the middle point. P2Click keeps its role in all three.
                        If rito.TipoGrips = 10 Then fCAD.CerchioPer3Pti(CoordMouse.x, CoordMouse.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, x2D, y2D, Raggio)
                        ' Grip 11 keeps P1Click and P2Click as the first two points and puts the
                        ' cursor last.
                        If rito.TipoGrips = 11 Then fCAD.CerchioPer3Pti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CoordMouse.x, CoordMouse.y, x2D, y2D, Raggio)
                        ' For example, P1Click (0,0), P2Click (10,0) and the cursor at (5,5) lie
                        ' on the circle centred at (5,0) with radius 5.
                        If rito.TipoGrips = 12 Then fCAD.CerchioPer3Pti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CoordMouse.x, CoordMouse.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, x2D, y2D, Raggio)
                        ' Raggio is 0 at the start of every event, so nothing is drawn unless
                        ' CerchioPer3Pti returns a positive radius.
                        If Raggio > 0 Then
                            ptx = CoordMouse.x - x2D
                            pty = CoordMouse.y - y2D
                            ' Ang1 is the direction of the cursor and Ang2 that of P1Click, both
                            ' seen from the new centre. The arc therefore runs from the cursor to
                            ' P1Click.
                            ThpCAD.Azimut(ptx, pty, Ang1)
                            ' Ang1 is converted with AzimutToDirez before it is used as a GDI+
                            ' start angle. The same conversion is applied to Ang2 before the
                            ' subtraction, so both are in the same convention.
                            ThpCAD.AzimutToDirez(Ang1)
                            ptx = CmdExternalData.P1Click.x - x2D
                            pty = CmdExternalData.P1Click.y - y2D
                            ThpCAD.Azimut(ptx, pty, Ang2)
                            ThpCAD.AzimutToDirez(Ang2)
                            ' Before this subtraction Ang2 is the end direction; after it, Ang2 is
                            ' the sweep measured from Ang1.
                            Ang2 -= Ang1
                            ' Ang2 becomes the sweep from Ang1, wrapped into [0, 2π). For example,
                            ' 10° − 350° = −340°, which becomes 20°.
                            If Ang2 < 0 Then Ang2 = 2 * Math.PI + Ang2
                        End If
                        If Raggio > 0 Then
                            ' Pn1 is dashed only for the radius line. The arc itself uses the
                            ' solid Pn2 in the item's colour.
                            Pn1.DashStyle = DashStyle.Dash
                            ' DrawArc takes the bounding square of the circle. Its top-left is
                            ' (centre.x − R, centre.y + R) in real units, because real Y grows
                            ' upward, and its side is 2R·FattScreen pixels. For example, R 10 at 3
                            ' px per unit gives a 60 px square.
                            G.DrawArc(Pn2, R2S2D.RealToScreenX(x2D - Raggio), R2S2D.RealToScreenY(y2D + Raggio), CSng(Raggio * 2 * R2S2D.FattScreen), CSng(Raggio * 2 * R2S2D.FattScreen), CSng((Ang1 * 180.0 / Math.PI)), CSng(Ang2 * 180.0 / Math.PI))
                            ' The dashed radius runs from the new centre x2D, y2D to the cursor.
                            G.DrawLine(Pn1, R2S2D.RealToScreenX(x2D), R2S2D.RealToScreenY(y2D), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                            ' The radius label is drawn only for InfoCursore 1, 4, 5 or 6.
                            If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                                ptx = CoordMouse.x - x2D
                                pty = CoordMouse.y - y2D
                                ' ptx and pty are recomputed from the centre to the cursor, so
                                ' Ang1 here is the label direction. The sweep in Ang2 is no longer
                                ' needed.
                                ThpCAD.Azimut(ptx, pty, Ang1)
                                ThpCAD.AzimutToDirez(Ang1)
                                ' The label is anchored at the midpoint between the centre and the
                                ' cursor. TranslateTransform and RotateTransform change G for
                                ' everything drawn afterwards, so ResetTransform must follow the
                                ' DrawString.
                                G.TranslateTransform(R2S2D.RealToScreenX(x2D + ptx / 2.0), R2S2D.RealToScreenY(y2D + pty / 2.0))
                                ' Directions from 90° to 270° would turn the text upside down, so
                                ' it is rotated 180° less. For example, 200° is drawn at 20°.
                                If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                    ' For example, a direction of 180° gives a rotation of 0°, so
                                    ' a leftward radius is labelled in horizontal, upright text.
                                    G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                                Else
                                    G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                                End If
                                ' The label shows the centre-to-cursor length with dec_mis
                                ' decimals. It is drawn at (0, 0) of the moved and rotated frame,
                                ' which is the midpoint of the radius.
                                G.DrawString(msgLoader.GetMsg(1887) & " " & NumFormat.MyOutFormat(Math.Sqrt(ptx * ptx + pty * pty), dec_mis), ft, Brushes.Gray, 0, 0)
                                ' Without this reset, every later drawing on the shared G in this
                                ' event would be shifted and rotated.
                                G.ResetTransform()
                            End If
                        End If
                    ElseIf rito.TipoGrips = 7 Then   'grip centro cerchio
                        ' The circle keeps its centre P1Click and takes its size from the cursor.
                        ' As in the move grips, ControlloDirezione is given the working elevation
                        ' here.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, rito.Elevazione, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The radius is the plane distance from the fixed centre P1Click to the
                        ' cursor; Z is ignored.
                        Raggio = Math.Sqrt((CmdExternalData.P1Click.x - CoordMouse.x) ^ 2 + (CmdExternalData.P1Click.y - CoordMouse.y) ^ 2)
                        ' Pn1 is dashed for the radius line, while the circle uses the solid Pn2.
                        Pn1.DashStyle = DashStyle.Dash
                        ' For example, centre (10, 10), radius 4 and 3 px per unit give a 24 px
                        ' square whose top-left corner is the screen image of (6, 14).
                        G.DrawEllipse(Pn2, R2S2D.RealToScreenX(CmdExternalData.P1Click.x - Raggio), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio), CSng(Raggio * 2 * R2S2D.FattScreen), CSng(Raggio * 2 * R2S2D.FattScreen))
                        ' The dashed line is the radius from the fixed centre to the cursor.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1)
                            ThpCAD.AzimutToDirez(Ang1)
                            G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                            If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                            Else
                                G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                            End If
                            ' As in the arc grip, the label shows the centre-to-cursor length at
                            ' the midpoint of the radius.
                            G.DrawString(msgLoader.GetMsg(1887) & " " & NumFormat.MyOutFormat(Math.Sqrt(ptx * ptx + pty * pty), dec_mis), ft, Brushes.Gray, 0, 0)
                            G.ResetTransform()
                        End If
                    ElseIf rito.TipoGrips = 13 Or rito.TipoGrips = 18 Or rito.TipoGrips = 39 Or rito.TipoGrips = 45 Then  '  sposta vertice polilinea
                        '----------------------------------------------------------------------------------------------------
                        Dim mioPolyDisegno  As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(rito.MemIdSel)
                        ' The line from the grab point is dashed, while the two sides that meet at
                        ' the moved vertex are solid Pn2 lines.
                        Pn1.DashStyle = DashStyle.Dash
                        ' The reference given to ControlloDirezione is the grab point P1Click at
                        ' the working elevation.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, rito.Elevazione, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' MemIdSub_i is the 1-based dragged vertex. The vertex before it exists
                        ' only from vertex 2 on, and the one after only up to Num − 1.
                        If rito.MemIdSub_i > 1 Then G.DrawLine(Pn2, R2S2D.RealToScreenX(mioPolyDisegno.VertexCoords(rito.MemIdSub_i - 1).x), R2S2D.RealToScreenY(mioPolyDisegno.VertexCoords(rito.MemIdSub_i - 1).y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' For example, in a 5-vertex polyline, dragging vertex 5 draws only the
                        ' side from vertex 4, and dragging vertex 1 draws only the side to vertex
                        ' 2.
                        If rito.MemIdSub_i < mioPolyDisegno.Num Then G.DrawLine(Pn2, R2S2D.RealToScreenX(mioPolyDisegno.VertexCoords(rito.MemIdSub_i + 1).x), R2S2D.RealToScreenY(mioPolyDisegno.VertexCoords(rito.MemIdSub_i + 1).y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        '----------------------------------------------------------------------------------------------------
                    ElseIf rito.TipoGrips = 57 Or rito.TipoGrips = 58 Then   'sposta punto centrale lato
                        '----------------------------------------------------------------------------------------------------
                        Dim mioPolyDisegno As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(rito.MemIdSel)
                        ' The side itself is drawn dashed and its neighbours solid in Pn2, the
                        ' reverse of the single-vertex grip.
                        Pn1.DashStyle = DashStyle.Dash
                        ' MemIdSub_i here is the first vertex of the dragged side, so vertex
                        ' MemIdSub_i + 1 must exist.
                        ptx = mioPolyDisegno.VertexCoords(rito.MemIdSub_i + 1).x - mioPolyDisegno.VertexCoords(rito.MemIdSub_i).x
                        pty = mioPolyDisegno.VertexCoords(rito.MemIdSub_i + 1).y - mioPolyDisegno.VertexCoords(rito.MemIdSub_i).y
                        Dist = Math.Sqrt(ptx * ptx + pty * pty) / 2
                        ' Ang1 is the side's azimuth exactly as Azimut returns it, with no
                        ' AzimutToDirez, because it only feeds the same x + d·Sin, y + d·Cos form
                        ' used to place the ends.
                        ThpCAD.Azimut(ptx, pty, Ang1)
                        ' Unlike the vertex and move grips, this reference passes P1Click's own Z.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The moved side keeps its length and azimuth and is recentred on the
                        ' cursor, with ends at cursor ± half-length along the side. For example,
                        ' side (0,0)–(6,8) has length 10 and half-length 5. With the cursor at
                        ' (20,20), the new ends are (17,16) and (23,24).
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CoordMouse.x - Dist * Math.Sin(Ang1)), R2S2D.RealToScreenY(CoordMouse.y - Dist * Math.Cos(Ang1)), R2S2D.RealToScreenX(CoordMouse.x + Dist * Math.Sin(Ang1)), R2S2D.RealToScreenY(CoordMouse.y + Dist * Math.Cos(Ang1)))
                        ' The neighbours of the moved side are vertex i − 1 (before it) and vertex
                        ' i + 2 (after it). That is why the second test stops at Num − 1, not at
                        ' Num.
                        If rito.MemIdSub_i > 1 Then G.DrawLine(Pn2, R2S2D.RealToScreenX(mioPolyDisegno.VertexCoords(rito.MemIdSub_i - 1).x), R2S2D.RealToScreenY(mioPolyDisegno.VertexCoords(rito.MemIdSub_i - 1).y), R2S2D.RealToScreenX(CoordMouse.x - Dist * Math.Sin(Ang1)), R2S2D.RealToScreenY(CoordMouse.y - Dist * Math.Cos(Ang1)))
                        ' For example, in a 6-vertex polyline, dragging side 5–6 fails 5 < 5, so
                        ' nothing is drawn after it. Dragging side 4–5 draws the link to vertex 6.
                        If rito.MemIdSub_i < mioPolyDisegno.Num - 1 Then G.DrawLine(Pn2, R2S2D.RealToScreenX(mioPolyDisegno.VertexCoords(rito.MemIdSub_i + 2).x), R2S2D.RealToScreenY(mioPolyDisegno.VertexCoords(rito.MemIdSub_i + 2).y), R2S2D.RealToScreenX(CoordMouse.x + Dist * Math.Sin(Ang1)), R2S2D.RealToScreenY(CoordMouse.y + Dist * Math.Cos(Ang1)))
                        '----------------------------------------------------------------------------------------------------
                    ElseIf rito.TipoGrips = 28 Then  ' sposta vertice quotatura lineare
                        '-------------------------------------------------------------------------------------------
                        Dim mioDisegno As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(rito.MemIdSel)
                        ' The linear dimension grip passes P1Click's own Z to ControlloDirezione,
                        ' like most grips below.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' A linear dimension has three defining vertices. The two not being
                        ' dragged are both joined to the cursor.
                        Select Case rito.MemIdSub_i
                            ' Any MemIdSub_i other than 1, 2 or 3 draws nothing in this grip.
                            Case 1
                                G.DrawLine(Pn2, R2S2D.RealToScreenX(mioDisegno.VertexCoords(2).x), R2S2D.RealToScreenY(mioDisegno.VertexCoords(2).y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                                G.DrawLine(Pn2, R2S2D.RealToScreenX(mioDisegno.VertexCoords(3).x), R2S2D.RealToScreenY(mioDisegno.VertexCoords(3).y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                            Case 2
                                G.DrawLine(Pn2, R2S2D.RealToScreenX(mioDisegno.VertexCoords(1).x), R2S2D.RealToScreenY(mioDisegno.VertexCoords(1).y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                                G.DrawLine(Pn2, R2S2D.RealToScreenX(mioDisegno.VertexCoords(3).x), R2S2D.RealToScreenY(mioDisegno.VertexCoords(3).y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                            Case 3
                                G.DrawLine(Pn2, R2S2D.RealToScreenX(mioDisegno.VertexCoords(1).x), R2S2D.RealToScreenY(mioDisegno.VertexCoords(1).y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                                G.DrawLine(Pn2, R2S2D.RealToScreenX(mioDisegno.VertexCoords(2).x), R2S2D.RealToScreenY(mioDisegno.VertexCoords(2).y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        End Select
                    ElseIf rito.TipoGrips = 31 Then 'sposta ombra testo
                        Dim mioDisegno  As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(rito.MemIdSel)
                        ' The shadow grip draws no dashed drag line, only the edited object.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The preview is drawn from the object CreaCopiaEntCAD returns. Its
                        ' strings are blanked before drawing.
                        Dim copia  As Disegno = rito.CreaCopiaEntCAD(mioDisegno, mioDisegno.EntityType, False)
                        copia.Stri = "" : copia.StriNomi = ""
                        ' ptx and pty run from the object's vertex 1 to the cursor, so the
                        ' direction follows the cursor as it moves around that vertex.
                        ptx = CoordMouse.x - copia.VertexCoords(1).x
                        pty = CoordMouse.y - copia.VertexCoords(1).y
                        ThpCAD.Azimut(ptx, pty, Ang1)
                        ThpCAD.AzimutToDirez(Ang1)
                        ' Vertex 2's Y carries the direction from vertex 1 to the cursor.
                        ' DisegnoDinamicoSingolaEnt then draws the copy relative to P1Click.
                        copia.SetVertexY(2, Ang1)
                        DisegnoDinamicoSingolaEnt(copia, G, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y)
                        ' The reference is dropped once the object is drawn; nothing else in the
                        ' handler holds it.
                        copia = Nothing
                    ElseIf rito.TipoGrips = 3 Or rito.TipoGrips = 4 Or rito.TipoGrips = 5 Or rito.TipoGrips = 6 Or _
                           rito.TipoGrips = 8 Or rito.TipoGrips = 9 Or rito.TipoGrips = 14 Or rito.TipoGrips = 15 Or _
                           rito.TipoGrips = 16 Or rito.TipoGrips = 17 Or rito.TipoGrips = 19 Or rito.TipoGrips = 20 Or _
                           rito.TipoGrips = 21 Or rito.TipoGrips = 22 Or rito.TipoGrips = 29 Or rito.TipoGrips = 30 Or _
                           rito.TipoGrips = 33 Or rito.TipoGrips = 36 Or rito.TipoGrips = 37 Or rito.TipoGrips = 40 Or _
                           rito.TipoGrips = 41 Or rito.TipoGrips = 43 Or rito.TipoGrips = 46 Or rito.TipoGrips = 47 Then
                        '-------------------------------------------------------------------------------------------
                        Dim mioDisegno  As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(rito.MemIdSel)
                        ' This Pn1 dash style is used only for the drag line, since
                        ' DisegnoDinamicoSingolaEnt receives G but not Pn1.
                        Pn1.DashStyle = DashStyle.Dash
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' All the grip codes listed above share one preview: the dashed drag line
                        ' plus the whole entity redrawn at the cursor. For example, grip 14
                        ' behaves exactly like grip 3.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' These grips preview the whole entity at the cursor, plus a dashed line
                        ' from the grab point.
                        DisegnoDinamicoSingolaEnt(mioDisegno, G, CoordMouse.x, CoordMouse.y)
                    ElseIf rito.TipoGrips = 32 Then
                        '-----------------------------------------------------------------------------------------------
                        Dim mioPolyDisegno As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(rito.MemIdSel) 'sposta vertice polilinea spline
                        ' The spline grip draws the drag line and the two legs to the neighbouring
                        ' vertices dashed with Pn1. The curve itself is drawn with Pn2.
                        Pn1.DashStyle = DashStyle.Dash
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' Unlike the plain polyline vertex grip, these legs use the dashed Pn1,
                        ' because the solid Pn2 is kept for the curve.
                        If rito.MemIdSub_i > 1 Then G.DrawLine(Pn1, R2S2D.RealToScreenX(mioPolyDisegno.VertexCoords(rito.MemIdSub_i - 1).x), R2S2D.RealToScreenY(mioPolyDisegno.VertexCoords(rito.MemIdSub_i - 1).y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.MemIdSub_i < mioPolyDisegno.Num Then G.DrawLine(Pn1, R2S2D.RealToScreenX(mioPolyDisegno.VertexCoords(rito.MemIdSub_i + 1).x), R2S2D.RealToScreenY(mioPolyDisegno.VertexCoords(rito.MemIdSub_i + 1).y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' Pn1 goes back to solid here, and nothing else in this branch draws with
                        ' it.
                        Pn1.DashStyle = DashStyle.Solid
                        ' Screen points are 0-based while vertices are 1-based, so vertex k goes
                        ' to slot k − 1. The dragged vertex is replaced by the cursor position.
                        ReDim Dim4Vertici(mioPolyDisegno.Num - 1)
                        For ContPt = 1 To mioPolyDisegno.Num
                            If ContPt <> rito.MemIdSub_i Then
                                Dim4Vertici(ContPt - 1).X = R2S2D.RealToScreenX(mioPolyDisegno.VertexCoords(ContPt).x)
                                Dim4Vertici(ContPt - 1).Y = R2S2D.RealToScreenY(mioPolyDisegno.VertexCoords(ContPt).y)
                            Else
                                Dim4Vertici(ContPt - 1).X = R2S2D.RealToScreenX(CoordMouse.x)
                                Dim4Vertici(ContPt - 1).Y = R2S2D.RealToScreenY(CoordMouse.y)
                            End If
                        Next
                        ' Flags 0 draws an open curve through every point, including the moved
                        ' one.
                        If mioPolyDisegno.Flags = 0 Then
                            ' VertexCoords(0).x is passed as the curve tension for both the open
                            ' and the closed curve.
                            G.DrawCurve(Pn2, Dim4Vertici, mioPolyDisegno.VertexCoords(0).x)
                        Else
                            ' For a closed spline (Flags not 0), the last two stored vertices are
                            ' left out. For example, Num 7 leaves five points for DrawClosedCurve.
                            ReDim Preserve Dim4Vertici(Dim4Vertici.GetUpperBound(0) - 2)
                            G.DrawClosedCurve(Pn2, Dim4Vertici, mioPolyDisegno.VertexCoords(0).x, FillMode.Alternate)
                        End If
                        '-----------------------------------------------------------------------------------------------
                    ElseIf rito.TipoGrips = 23 Or rito.TipoGrips = 24 Then  'Sposta Polilineq
                        '-----------------------------------------------------------------------------------------
                        Dim mioDisegno As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(rito.MemIdSel)
                        ' P1Click's own Z is the reference height for this grip.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        'calcolo proiezione punto su retta
                        fCAD.ProiectionPointOnLine(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CoordMouse.x, CoordMouse.y, ptx, pty)
                        ' ptx, pty is the foot of the perpendicular from the cursor to line
                        ' P1Click–P2Click. x2D, y2D is the vector from that foot to the cursor,
                        ' which is the side's offset.
                        x2D = CoordMouse.x - ptx : y2D = CoordMouse.y - pty
                        ' PianoCost and DistOmoPt are reused here for the offset's azimuth and
                        ' length. They have nothing to do with the TIN plane values of the same
                        ' names.
                        ThpCAD.Azimut(x2D, y2D, PianoCost) : DistOmoPt = Math.Sqrt(x2D * x2D + y2D * y2D)
                        ' Pn1 is dashed for every line of the side preview, whatever Flags holds.
                        Pn1.DashStyle = DashStyle.Dash
                        ' Flags 1 previews the side moved to the cursor's Y, and Flags 2 previews
                        ' it moved to the cursor's X. Any other value shifts the whole side by the
                        ' perpendicular offset. For example, side (0,0)–(10,0) with the cursor at
                        ' (4,3) gives the offset side (0,3)–(10,3).
                        If mioDisegno.Flags = 1 Then
                            ' Flags 1 redraws the original side P1Click–P2Click and adds a
                            ' horizontal line at the cursor's Y, from P1Click's X to the cursor.
                            G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CmdExternalData.P2Click.x), R2S2D.RealToScreenY(CmdExternalData.P2Click.y))
                            G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CoordMouse.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ElseIf mioDisegno.Flags = 2 Then
                            ' Flags 2 redraws the original side and adds a vertical line at the
                            ' cursor's X, between the Y values of P1Click and P2Click.
                            G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CmdExternalData.P2Click.x), R2S2D.RealToScreenY(CmdExternalData.P2Click.y))
                            G.DrawLine(Pn1, R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CmdExternalData.P2Click.y))
                        Else
                            ' Each end is pushed DistOmoPt along azimuth PianoCost. In the worked
                            ' example above the offset is 3 due north, so the ends become (0,3)
                            ' and (10,3). The first two lines join the old ends to the new ones.
                            G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CmdExternalData.P1Click.x + DistOmoPt * Math.Sin(PianoCost)), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + DistOmoPt * Math.Cos(PianoCost)))
                            G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P2Click.x), R2S2D.RealToScreenY(CmdExternalData.P2Click.y), R2S2D.RealToScreenX(CmdExternalData.P2Click.x + DistOmoPt * Math.Sin(PianoCost)), R2S2D.RealToScreenY(CmdExternalData.P2Click.y + DistOmoPt * Math.Cos(PianoCost)))
                            ' This third line is the moved side itself, parallel to
                            ' P1Click–P2Click at the cursor's offset.
                            G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x + DistOmoPt * Math.Sin(PianoCost)), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + DistOmoPt * Math.Cos(PianoCost)), R2S2D.RealToScreenX(CmdExternalData.P2Click.x + DistOmoPt * Math.Sin(PianoCost)), R2S2D.RealToScreenY(CmdExternalData.P2Click.y + DistOmoPt * Math.Cos(PianoCost)))
                        End If
                    ElseIf rito.TipoGrips = 25 Or rito.TipoGrips = 26 Then  'sposta Cerchio Ellisse
                        '-------------------------------------------------------------------------------------------------------------
                        Pn1.DashStyle = DashStyle.Dash
                        ' Circle and ellipse moves show only the dashed drag line; the shape
                        ' itself is not previewed.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    ElseIf rito.TipoGrips = 27 And rito.MemIdSel > 0 Then 'Sposta quotatura allineata
                        '------------------------------------------------------------------------------------------------
                        Dim mioDisegno As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(rito.MemIdSel)
                        ' The dimension text follows the cursor directly. The dashed drag line
                        ' shows where it started.
                        Pn1.DashStyle = DashStyle.Dash
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' The font size in points is the stored text height × CharFact ×
                        ' FattScreen. For example, a height of 2.5 with CharFact 1 at 4 px per
                        ' unit gives 10. The dimension text keeps its height in
                        ' VertexCoords(10).x.
                        Apertura = mioDisegno.VertexCoords(10).x * CubeOfficeAppCore.var_global.CharFact * R2S2D.FattScreen
                        ' The new Font throws for a size that isn't positive and finite, for
                        ' example at extreme zoom-out. That exception reaches the general Catch
                        ' below and shows the error box.
                        Dim ft1 As New Font(mioDisegno.StriNomi, Apertura, FontStyle.Regular)
                        ' The origin is moved to the cursor, so the dimension string is drawn at
                        ' (0, 0) in the moved and rotated frame.
                        G.TranslateTransform(R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' VertexCoords(11).x holds the dimension text angle in radians; it is
                        ' converted to degrees for RotateTransform.
                        G.RotateTransform(CSng(mioDisegno.VertexCoords(11).x * 180 / Math.PI))
                        ' StringaQuotatura builds the shown text from the dimension entity. The
                        ' font family of ft1 is taken from StriNomi.
                        G.DrawString(rito.StringaQuotatura(mioDisegno), ft1, Brushes.Gray, 0, 0)
                        ' Reset right after the single DrawString, so the next drawing on G in
                        ' this event is not rotated.
                        G.ResetTransform()
                        ' A new font is built on each move for the current zoom, so it is disposed
                        ' straight after use.
                        ft1.Dispose()
                        '---------------------------------------------------------------------------------------------------
                    ElseIf rito.TipoGrips = 38 And rito.MemIdSel > 0 Then 'sposta testo
                        Dim mioDisegno As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(rito.MemIdSel)
                        ' Only the drag line uses Pn1; the text is drawn with the gray brush.
                        Pn1.DashStyle = DashStyle.Dash
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' Plain text keeps its height in VertexCoords(0).z. The leader below reads
                        ' VertexCoords(0).x instead.
                        Apertura = mioDisegno.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * R2S2D.FattScreen
                        ' The first Font argument is the family name, taken from StriNomi. For
                        ' example, a height of 1.5 with CharFact 2 at 5 px per unit gives 15
                        ' points.
                        Dim ft1 As New Font(mioDisegno.StriNomi, Apertura, FontStyle.Regular)
                        G.TranslateTransform(R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' The baseline direction runs from vertex 1 to vertex 2 of the text
                        ' entity.
                        ptx = mioDisegno.VertexCoords(2).x - mioDisegno.VertexCoords(1).x
                        pty = mioDisegno.VertexCoords(2).y - mioDisegno.VertexCoords(1).y
                        ThpCAD.Azimut(ptx, pty, Ang1)
                        ' An azimuth from π up to 2π would draw the text upside down, so it is
                        ' turned half a turn first. For example, 250° becomes 70° before
                        ' AzimutToDirez.
                        If Ang1 >= Math.PI And Ang1 < Math.PI * 2 Then Ang1 -= Math.PI
                        ' AzimutToDirez runs after the flip, so the rotation passed to GDI+
                        ' already keeps the text readable.
                        ThpCAD.AzimutToDirez(Ang1)
                        G.RotateTransform(CSng(Ang1 * 180 / Math.PI))
                        ' The text is drawn at (0, 0) of the frame that was moved to the cursor.
                        G.DrawString(mioDisegno.Stri, ft1, Brushes.Gray, 0, 0)
                        G.ResetTransform()
                        ' The font is disposed straight after its single use in this move.
                        ft1.Dispose()
                        '-----------------------------------------------------------------------------------------------------
                    ElseIf rito.TipoGrips = 42 And rito.MemIdSel > 0 Then 'sposta multitesto
                        Dim mioDisegno As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(rito.MemIdSel)
                        Pn1.DashStyle = DashStyle.Dash
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' Multi-text reads its height from VertexCoords(0).z, like plain text.
                        Apertura = mioDisegno.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * R2S2D.FattScreen
                        Dim ft1 As New Font(mioDisegno.StriNomi, Apertura, FontStyle.Regular)
                        G.TranslateTransform(R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' Multi-text takes its direction from the last two vertices.
                        ptx = mioDisegno.VertexCoords(mioDisegno.Num).x - mioDisegno.VertexCoords((mioDisegno.Num - 1)).x
                        ' The last segment needs Num of at least 2, since vertex Num − 1 is read.
                        pty = mioDisegno.VertexCoords(mioDisegno.Num).y - mioDisegno.VertexCoords((mioDisegno.Num - 1)).y
                        ThpCAD.Azimut(ptx, pty, Ang1)
                        ' When the last segment points into [π, 2π), the first segment's azimuth
                        ' minus π is used instead.
                        If Ang1 >= Math.PI And Ang1 < Math.PI * 2 Then
                            ptx = mioDisegno.VertexCoords(2).x - mioDisegno.VertexCoords(1).x
                            pty = mioDisegno.VertexCoords(2).y - mioDisegno.VertexCoords(1).y
                            ThpCAD.Azimut(ptx, pty, Ang1)
                            ' For example, a first segment at azimuth 90° gives 90° − 180° = −90°
                            ' before AzimutToDirez.
                            Ang1 -= Math.PI
                        End If
                        ThpCAD.AzimutToDirez(Ang1)
                        G.RotateTransform(CSng(Ang1 * 180 / Math.PI))
                        ' The string is drawn at the cursor in the rotated frame, like plain text.
                        G.DrawString(mioDisegno.Stri, ft1, Brushes.Gray, 0, 0)
                        G.ResetTransform()
                        ft1.Dispose()
                        '-----------------------------------------------------------------------------------------------------
                    ElseIf rito.TipoGrips = 44 And rito.MemIdSel > 0 Then  'sposta leader
                        Dim mioDisegno As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(rito.MemIdSel)
                        Pn1.DashStyle = DashStyle.Dash
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' Leader text height comes from VertexCoords(0).x, not from .z as in the
                        ' other text grips.
                        Apertura = mioDisegno.VertexCoords(0).x * CubeOfficeAppCore.var_global.CharFact * R2S2D.FattScreen
                        ' The family name again comes from StriNomi, and the size from the
                        ' zoom-scaled Apertura.
                        Dim ft1 As New Font(mioDisegno.StriNomi, Apertura, FontStyle.Regular)
                        ' The leader text is placed at the cursor without rotation. The
                        ' ResetTransform that follows has no transform to undo here.
                        G.DrawString(mioDisegno.Stri, ft1, Brushes.Gray, CSng(R2S2D.RealToScreenX(CoordMouse.x)), CSng(R2S2D.RealToScreenY(CoordMouse.y)))
                        G.ResetTransform()
                        ' The font is disposed on every move, even though the text is not rotated.
                        ft1.Dispose()
                        '----------------------------------------------------------------------------------------------------
                    ElseIf rito.TipoGrips = 48 And rito.MemIdSel > 0 Then  'sposta nota-leader
                        '----------------------------------------------------------------------------------------------------
                        Dim mioDisegno As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(rito.MemIdSel)
                        Pn1.DashStyle = DashStyle.Dash
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' The height comes from VertexCoords(0).z, as for plain text and
                        ' multi-text.
                        Apertura = mioDisegno.VertexCoords(0).z * CubeOfficeAppCore.var_global.CharFact * R2S2D.FattScreen
                        Dim ft1 As New Font(mioDisegno.StriNomi, Apertura, FontStyle.Regular)
                        G.TranslateTransform(R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ptx = mioDisegno.VertexCoords(2).x - mioDisegno.VertexCoords(1).x
                        pty = mioDisegno.VertexCoords(2).y - mioDisegno.VertexCoords(1).y
                        ' The direction from vertex 1 to vertex 2 is used as it is, so the text
                        ' can appear upside down when that side points left.
                        ThpCAD.Azimut(ptx, pty, Ang1) : ThpCAD.AzimutToDirez(Ang1)
                        G.RotateTransform(CSng(Ang1 * 180 / Math.PI))
                        G.DrawString(mioDisegno.Stri, ft1, Brushes.Gray, 0, 0)
                        G.ResetTransform()
                        ft1.Dispose()
                        '-----------------------------------------------------------------------------------------------------
                    ElseIf (rito.TipoGrips = 49 Or rito.TipoGrips = 51 Or rito.TipoGrips = 53) And rito.MemIdSel > 0 Then
                        '-----------------------------------------------------------------------------------------------------
                        Dim mioDisegno As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(rito.MemIdSel)  'sposta vertice segmento TEXTBOX
                        ' The single text box takes its reference segment from vertices 1 and 2.
                        ptx = mioDisegno.VertexCoords(2).x - mioDisegno.VertexCoords(1).x
                        pty = mioDisegno.VertexCoords(2).y - mioDisegno.VertexCoords(1).y
                        ' Ang1 is the raw azimuth, not passed through AzimutToDirez, because it
                        ' only feeds the Sin/Cos offset for the helper point.
                        ThpCAD.Azimut(ptx, pty, Ang1)
                        ' This builds a second point 100 units from the cursor, perpendicular to
                        ' the segment. The 100 only fixes the direction; any non-zero length gives
                        ' the same line.
                        sqx = CoordMouse.x + 100 * Math.Sin(Ang1 - Math.PI / 2)
                        ' Ang1 − π/2 turns the helper point a quarter turn from the segment's
                        ' direction.
                        sqy = CoordMouse.y + 100 * Math.Cos(Ang1 - Math.PI / 2)
                        ' The foot of the perpendicular from the cursor onto the segment's line is
                        ' returned in x2D, y2D. The dashed lines then run from the grab point to
                        ' the foot, and from the foot to the cursor.
                        ThpCAD.intersection(mioDisegno.VertexCoords(1).x, mioDisegno.VertexCoords(1).y, mioDisegno.VertexCoords(2).x, mioDisegno.VertexCoords(2).y, CoordMouse.x, CoordMouse.y, sqx, sqy, x2D, y2D)
                        ' Pn1 is set dashed just before its two uses below.
                        Pn1.DashStyle = DashStyle.Dash
                        ' The first dashed line joins the grab point to the foot on the segment's
                        ' line.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(x2D), R2S2D.RealToScreenY(y2D))
                        ' The second dashed line is the perpendicular from the cursor down to that
                        ' foot.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y), R2S2D.RealToScreenX(x2D), R2S2D.RealToScreenY(y2D))
                        '-----------------------------------------------------------------------------------------------------
                    ElseIf (rito.TipoGrips = 50 Or rito.TipoGrips = 52 Or rito.TipoGrips = 54) And rito.MemIdSel > 0 Then
                        '-----------------------------------------------------------------------------------------------------
                        Dim mioDisegno  As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(rito.MemIdSel) 'sposta vertice segmento MULTITEXTBOX
                        ' The multi-text box uses its last segment, from vertex Num − 1 to vertex
                        ' Num, where the single text box and the table use vertices 1–2.
                        ptx = mioDisegno.VertexCoords(mioDisegno.Num).x - mioDisegno.VertexCoords((mioDisegno.Num - 1)).x
                        ' The multi-text box needs Num of at least 2, since vertex Num − 1 is
                        ' read.
                        pty = mioDisegno.VertexCoords(mioDisegno.Num).y - mioDisegno.VertexCoords((mioDisegno.Num - 1)).y
                        ThpCAD.Azimut(ptx, pty, Ang1)
                        sqx = CoordMouse.x + 100 * Math.Sin(Ang1 - Math.PI / 2)
                        sqy = CoordMouse.y + 100 * Math.Cos(Ang1 - Math.PI / 2)
                        ' The cursor's perpendicular is intersected with the last segment's line,
                        ' not with vertices 1–2.
                        ThpCAD.intersection(mioDisegno.VertexCoords(mioDisegno.Num - 1).x, mioDisegno.VertexCoords(mioDisegno.Num - 1).y, mioDisegno.VertexCoords(mioDisegno.Num).x, mioDisegno.VertexCoords(mioDisegno.Num).y, CoordMouse.x, CoordMouse.y, sqx, sqy, x2D, y2D)
                        Pn1.DashStyle = DashStyle.Dash
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(x2D), R2S2D.RealToScreenY(y2D))
                        ' The two dashed lines are drawn as in the single text box: grab point to
                        ' foot, then cursor to foot.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y), R2S2D.RealToScreenX(x2D), R2S2D.RealToScreenY(y2D))
                        '-----------------------------------------------------------------------------------------------------
                    ElseIf (rito.TipoGrips = 55 Or rito.TipoGrips = 56) And rito.MemIdSel > 0 Then
                        '-----------------------------------------------------------------------------------------------------
                        Dim mioDisegno  As Disegno = EntDisegnoPianta.EntDisPiantaByIndex(rito.MemIdSel)  'sposta vertice segmento Tabella
                        ' The table uses vertices 1–2, the same as the single text box.
                        ptx = mioDisegno.VertexCoords(2).x - mioDisegno.VertexCoords(1).x
                        pty = mioDisegno.VertexCoords(2).y - mioDisegno.VertexCoords(1).y
                        ThpCAD.Azimut(ptx, pty, Ang1)
                        sqx = CoordMouse.x + 100 * Math.Sin(Ang1 - Math.PI / 2)
                        sqy = CoordMouse.y + 100 * Math.Cos(Ang1 - Math.PI / 2)
                        ' The foot of the perpendicular from the cursor onto the table side comes
                        ' back in x2D, y2D.
                        ThpCAD.intersection(mioDisegno.VertexCoords(1).x, mioDisegno.VertexCoords(1).y, mioDisegno.VertexCoords(2).x, mioDisegno.VertexCoords(2).y, CoordMouse.x, CoordMouse.y, sqx, sqy, x2D, y2D)
                        Pn1.DashStyle = DashStyle.Dash
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(x2D), R2S2D.RealToScreenY(y2D))
                        ' The dashed perpendicular from the cursor to that foot completes the
                        ' preview.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y), R2S2D.RealToScreenX(x2D), R2S2D.RealToScreenY(y2D))
                    ElseIf rito.TipoGrips = 101 Then  'Sposta Punto topografico
                        ' The dragged point is rito.MemIdSel, and the reference uses P1Click's own
                        ' Z.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        Pn1.DashStyle = DashStyle.Dash
                        ' The dashed line runs from the grab point to the snapped or raw cursor.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' The dX/dY label shows for InfoCursore 1, 4, 5 or 6.
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1) : Ang2 = Ang1
                            ThpCAD.AzimutToDirez(Ang1)
                            G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                            If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                            Else
                                G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                            End If
                            ' Shows the drag as separate X and Y components, not as a distance.
                            G.DrawString(msgLoader.GetMsg(1876) & " " & NumFormat.MyOutFormat(ptx, dec_mis) & "; " & msgLoader.GetMsg(1877) & " " & NumFormat.MyOutFormat(pty, dec_mis), ft, Brushes.Gray, 0, 0)
                            ' The transform is reset before the point preview below draws into the
                            ' same G.
                            G.ResetTransform()
                        End If
                        ' False previews the point itself; the label grip below passes True.
                        GrafPianta.DisegnoDinamicoPuntiTopo(rito.MemIdSel, CoordMouse.x, CoordMouse.y, G, False)
                    ElseIf rito.TipoGrips = 102 Then  'Sposta Etichetta Punto topografico
                        ' The label grip uses the same drag line and reference as the point grip.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        Pn1.DashStyle = DashStyle.Dash
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1) : Ang2 = Ang1
                            ThpCAD.AzimutToDirez(Ang1)
                            G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                            If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                            Else
                                G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                            End If
                            ' The label grip uses messages 1888 and 1889 for its X and Y parts
                            ' instead of 1876 and 1877.
                            G.DrawString(msgLoader.GetMsg(1888) & " " & NumFormat.MyOutFormat(ptx, dec_mis) & "; " & msgLoader.GetMsg(1889) & " " & NumFormat.MyOutFormat(pty, dec_mis), ft, Brushes.Gray, 0, 0)
                            G.ResetTransform()
                        End If
                        GrafPianta.DisegnoDinamicoPuntiTopo(rito.MemIdSel, CoordMouse.x, CoordMouse.y, G, True)
                    ElseIf rito.TipoGrips = 103 Then 'Sposta marker Puntiatura
                        ' The marker grip passes P1Click's own Z as its reference height.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        Pn1.DashStyle = DashStyle.Dash
                        ' The dashed line shows the drag whose direction turns the marker.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' Five slots: four corners, plus the first one repeated to close the
                        ' outline.
                        ReDim Dim4Vertici(4)
                        ptx = CoordMouse.x - CmdExternalData.P1Click.x
                        pty = CoordMouse.y - CmdExternalData.P1Click.y
                        ' Ang1 is the raw drag azimuth. It turns the marker directly, with no
                        ' AzimutToDirez.
                        ThpCAD.Azimut(ptx, pty, Ang1)
                        ' The marker stays centred on the point's stored position. Only its
                        ' rotation follows the cursor.
                        Dim Pnt_MutaSimb As CubePuntoTopo = PuntiTopoManager.PointByIndex(rito.MemIdSel)
                        ' The marker is drawn as a square turned by Ang1, the drag direction. Its
                        ' corners lie at half-diagonal DimSimb·0.707107 (1/√2) and at angles π/4,
                        ' 3π/4, 5π/4 and 7π/4. For example, DimSimb 2 puts corners 1.414 from the
                        ' centre, which gives a square of side 2.
                        Dim4Vertici(0).X = R2S2D.RealToScreenX(Pnt_MutaSimb.Pos.x - Pnt_MutaSimb.DimSimb * 0.707107 * Math.Sin(0.785398 + Ang1))
                        ' Corners are computed in real units around Pos and converted afterwards,
                        ' so the square scales with the zoom. With Ang1 = 0 this first corner is
                        ' half a side left of and below the centre, because 0.707107 · sin 45° =
                        ' 0.5.
                        Dim4Vertici(0).Y = R2S2D.RealToScreenY(Pnt_MutaSimb.Pos.y - Pnt_MutaSimb.DimSimb * 0.707107 * Math.Cos(0.785398 + Ang1))
                        Dim4Vertici(1).X = R2S2D.RealToScreenX(Pnt_MutaSimb.Pos.x - Pnt_MutaSimb.DimSimb * 0.707107 * Math.Sin(2.35619 + Ang1))
                        Dim4Vertici(1).Y = R2S2D.RealToScreenY(Pnt_MutaSimb.Pos.y - Pnt_MutaSimb.DimSimb * 0.707107 * Math.Cos(2.35619 + Ang1))
                        Dim4Vertici(2).X = R2S2D.RealToScreenX(Pnt_MutaSimb.Pos.x - Pnt_MutaSimb.DimSimb * 0.707107 * Math.Sin(3.926991 + Ang1))
                        Dim4Vertici(2).Y = R2S2D.RealToScreenY(Pnt_MutaSimb.Pos.y - Pnt_MutaSimb.DimSimb * 0.707107 * Math.Cos(3.926991 + Ang1))
                        Dim4Vertici(3).X = R2S2D.RealToScreenX(Pnt_MutaSimb.Pos.x - Pnt_MutaSimb.DimSimb * 0.707107 * Math.Sin(5.497787 + Ang1))
                        Dim4Vertici(3).Y = R2S2D.RealToScreenY(Pnt_MutaSimb.Pos.y - Pnt_MutaSimb.DimSimb * 0.707107 * Math.Cos(5.497787 + Ang1))
                        ' The fifth point repeats the first so DrawLines closes the outline.
                        Dim4Vertici(4) = Dim4Vertici(0)
                        ' The outline is drawn with the dashed Pn1. The marker is not filled.
                        G.DrawLines(Pn1, Dim4Vertici)
                    End If
                    '-------------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1104)   'evidenzia gruppo
                    ' The group pickbox is the full 2·dim_sa wide, 2 px larger than the idle
                    ' pickbox.
                    G.DrawRectangle(System.Drawing.Pens.Gray, e.X - rito.dim_sa, e.Y - rito.dim_sa, CInt(rito.dim_sa * 2), CInt(rito.dim_sa * 2))
                    '--------------------------------------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1089)   'effettua zoom
                    '-------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' Cyan at alpha 64, a light tint, marks the zoom window.
                        BrushRect.Color = Color.FromArgb(64, 0, 255, 255)
                        ' The outline is solid Gray, since Pn1 still has its initial colour.
                        Pn1.DashStyle = DashStyle.Solid
                        ' In step 2 the zoom window runs from PZoom, converted from real units, to
                        ' the cursor.
                        G.FillRectangle(BrushRect, CSng(System.Math.Min(R2S2D.RealToScreenX(rito.PZoom.x), e.X)), CSng(System.Math.Min(R2S2D.RealToScreenY(rito.PZoom.y), e.Y)), CSng(Math.Abs(e.X - R2S2D.RealToScreenX(rito.PZoom.x))), CSng(Math.Abs(e.Y - R2S2D.RealToScreenY(rito.PZoom.y))))
                        ' The outline uses the same corner and size as the fill.
                        G.DrawRectangle(Pn1, CSng(System.Math.Min(R2S2D.RealToScreenX(rito.PZoom.x), e.X)), CSng(System.Math.Min(R2S2D.RealToScreenY(rito.PZoom.y), e.Y)), CSng(Math.Abs(e.X - R2S2D.RealToScreenX(rito.PZoom.x))), CSng(System.Math.Abs(e.Y - R2S2D.RealToScreenY(rito.PZoom.y))))
                    End If
                    '-------------------------------------------------------------------------------
                    '-------------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(491), "dtmpp", CubeOfficeAppCore.ClsCmd.GetCmdName(1288), "dtmpiatto", CubeOfficeAppCore.ClsCmd.GetCmdName(2763)  'seleziona oggetti
                    '---------------------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' Magenta at alpha 64 marks the selection window of these commands, in
                        ' step 2 only.
                        BrushRect.Color = Color.FromArgb(64, 255, 0, 255)
                        ' The outline is drawn in solid Gray.
                        Pn1.DashStyle = DashStyle.Solid
                        G.FillRectangle(BrushRect, CSng(System.Math.Min(R2S2D.RealToScreenX(CmdExternalData.P1Click.x), e.X)), CSng(System.Math.Min(R2S2D.RealToScreenY(CmdExternalData.P1Click.y), e.Y)), CSng(Math.Abs(e.X - R2S2D.RealToScreenX(CmdExternalData.P1Click.x))), CSng(Math.Abs(e.Y - R2S2D.RealToScreenY(CmdExternalData.P1Click.y))))
                        ' Min gives the top-left corner and Abs the size, so the window is correct
                        ' in any drag direction.
                        G.DrawRectangle(Pn1, CSng(System.Math.Min(R2S2D.RealToScreenX(CmdExternalData.P1Click.x), e.X)), CSng(System.Math.Min(R2S2D.RealToScreenY(CmdExternalData.P1Click.y), e.Y)), CSng(Math.Abs(e.X - R2S2D.RealToScreenX(CmdExternalData.P1Click.x))), CSng(System.Math.Abs(e.Y - R2S2D.RealToScreenY(CmdExternalData.P1Click.y))))
                        ' The flat DTM command also draws the window's two diagonals.
                        If rito.CmdIS.VarCmdP = "dtmpiatto" Then
                            ' The first diagonal joins the first click to the cursor.
                            G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), e.X, e.Y)
                            ' The second diagonal joins (first-click X, cursor Y) to (cursor X,
                            ' first-click Y).
                            G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), e.Y, e.X, R2S2D.RealToScreenY(CmdExternalData.P1Click.y))
                        End If
                    End If
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(24)   'misura distanza
                    '-------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' In step 2 the reference is P1Click with its own Z.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The measured segment is drawn with Pn, the pen set up from the active
                        ' layer's colour and line type.
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ' Ang2 takes the azimuth exactly as Azimut returned it, before
                            ' AzimutToDirez is applied to Ang1. The arc below sweeps by this raw
                            ' azimuth, while the label rotation uses the value after
                            ' AzimutToDirez. Swapping these two steps would change the arc's
                            ' sweep.
                            ThpCAD.Azimut(ptx, pty, Ang1) : Ang2 = Ang1
                            ThpCAD.AzimutToDirez(Ang1)
                            G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                            If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                            Else
                                G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                            End If
                            ' The distance label sits 3 px below the midpoint in the rotated
                            ' frame, so it clears the line.
                            G.DrawString(msgLoader.GetMsg(1873) & " " & NumFormat.MyOutFormat(Math.Sqrt(ptx * ptx + pty * pty), dec_mis), ft, Brushes.Gray, 0, 3)
                            G.ResetTransform()
                            ' Everything drawn after the label in this branch uses the dashed Pn1.
                            Pn1.DashStyle = DashStyle.Dash
                            ' Raggio starts as the full measured length; the next two tests may
                            ' shorten it.
                            Raggio = Math.Sqrt(ptx * ptx + pty * pty)
                            ' The reference radius is clamped so the arc's top stays inside the
                            ' view. For example, with P1Click.y 100, the top edge at real Y 105
                            ' and a distance of 8, the radius drops to 5. If the bottom edge is at
                            ' real Y 96, the next test lowers it again, to 4.
                            If R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio) < 0 Then Raggio = R2S2D.ScreenToRealY(0) - CmdExternalData.P1Click.y
                            ' This second clamp is applied after the first, so the tighter of the
                            ' two limits is the one kept.
                            If CmdExternalData.P1Click.y - R2S2D.ScreenToRealY(CSng(R2S2D.vwpFinY)) < Raggio Then Raggio = CmdExternalData.P1Click.y - R2S2D.ScreenToRealY(CSng(R2S2D.vwpFinY))
                            ' R is the side of the arc's bounding square in pixels, twice the
                            ' radius times FattScreen.
                            R = Raggio * (R2S2D.FattScreen * 2)
                            ' Below the Teta threshold, no reference line, arc or angle label is
                            ' drawn. Only the distance label above remains.
                            If Raggio > CubeOfficeAppCore.var_global.Teta Then
                                ' The dashed reference runs straight up from P1Click to real Y +
                                ' Raggio, where the arc starts.
                                G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio))
                                ' GDI+ measures arc angles clockwise from screen +X, so 270 points
                                ' straight up, which is real +Y. Positions here are rebuilt as x +
                                ' d·Sin and y + d·Cos of an azimuth, so the sweep Ang2 turns from
                                ' +Y toward +X. For example, an azimuth of 90° draws a quarter arc
                                ' from up to right, ending on the measured line.
                                G.DrawArc(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x - Raggio), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio), CSng(R), CSng(R), 270, CSng((Ang2 * 180.0 / Math.PI)))
                                ' The angle label sits at the arc's midpoint, at half the sweep.
                                ' If that point falls within 18 px of the viewport's bottom edge
                                ' vwpFinY, the label is pinned 18 px above the edge so it stays
                                ' visible.
                                If R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio * Math.Cos(Ang2 / 2)) > R2S2D.vwpFinY - 18 Then
                                    ' For example, with vwpFinY 600 and the arc midpoint at screen
                                    ' Y 590, 590 > 582, so the label is drawn at Y 582 while
                                    ' keeping its X.
                                    G.DrawString(msgLoader.GetMsg(1890) & " " & NumFormat.MyOutFormat(RadToUAng(Ang2), dec_ang), ft, Brushes.Gray, R2S2D.RealToScreenX(CmdExternalData.P1Click.x + Raggio * Math.Sin(Ang2 / 2)), CSng(R2S2D.vwpFinY - 18))
                                Else
                                    ' The angle goes through RadToUAng and is shown with dec_ang
                                    ' decimals.
                                    G.DrawString(msgLoader.GetMsg(1890) & " " & NumFormat.MyOutFormat(RadToUAng(Ang2), dec_ang), ft, Brushes.Gray, R2S2D.RealToScreenX(CmdExternalData.P1Click.x + Raggio * Math.Sin(Ang2 / 2)), CSng(R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio * Math.Cos(Ang2 / 2))))
                                End If
                            End If
                        End If
                    End If
                    '---------------------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(27)   'rettangolo
                    '-------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' The rectangle preview applies only in step 2 and uses P1Click as the
                        ' fixed corner.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' Pn1 is dashed for the diagonal drawn below.
                        Pn1.DashStyle = DashStyle.Dash
                        ' The outline is drawn inside this test along with its label, so it
                        ' appears only for InfoCursore 1, 4, 5 or 6.
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1) : Ang2 = Ang1
                            ThpCAD.AzimutToDirez(Ang1)
                            ' The rectangle's size is the real delta times FattScreen, so it
                            ' matches the screen distance between its corners.
                            G.DrawRectangle(Pn, CSng(Math.Min(R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenX(CoordMouse.x))), CSng(Math.Min(R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenY(CoordMouse.y))), Math.Abs(ptx * R2S2D.FattScreen), Math.Abs(pty * R2S2D.FattScreen))
                            ' The dashed diagonal runs corner to corner, from P1Click to the
                            ' cursor.
                            G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                            G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                            If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                            Else
                                G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                            End If
                            ' The label shows the width and height as signed dX and dY. For
                            ' example, a drag from (0,0) to (−4,3) reads −4 and 3.
                            G.DrawString(msgLoader.GetMsg(1876) & " " & NumFormat.MyOutFormat(ptx, dec_mis) & "; " & msgLoader.GetMsg(1877) & " " & NumFormat.MyOutFormat(pty, dec_mis), ft, Brushes.Gray, 0, 0)
                            G.ResetTransform()
                        End If
                    End If
                    '-------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1101), CubeOfficeAppCore.ClsCmd.GetCmdName(492)   'area
                    '-------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' The area command previews each new edge in step 2, from the last fixed
                        ' point P1Click.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        Pn1.DashStyle = DashStyle.Dash
                        ' The edge is dashed. Below it come the reference line and arc, built as
                        ' in the distance measure.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1) : Ang2 = Ang1
                            ThpCAD.AzimutToDirez(Ang1)
                            ' No distance label is drawn here; only the edge, the reference line
                            ' and the angle are shown.
                            Raggio = Math.Sqrt(ptx * ptx + pty * pty)
                            If R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio) < 0 Then Raggio = R2S2D.ScreenToRealY(0) - CmdExternalData.P1Click.y
                            If CmdExternalData.P1Click.y - R2S2D.ScreenToRealY(CSng(R2S2D.vwpFinY)) < Raggio Then Raggio = CmdExternalData.P1Click.y - R2S2D.ScreenToRealY(CSng(R2S2D.vwpFinY))
                            R = Raggio * (R2S2D.FattScreen * 2)
                            If Raggio > CubeOfficeAppCore.var_global.Teta Then
                                G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio))
                                G.DrawArc(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x - Raggio), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio), CSng(R), CSng(R), 270, CSng((Ang2 * 180.0 / Math.PI)))
                                If R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio * Math.Cos(Ang2 / 2)) > R2S2D.vwpFinY - 18 Then
                                    G.DrawString(msgLoader.GetMsg(1890) & " " & NumFormat.MyOutFormat(RadToUAng(Ang2), dec_ang), ft, Brushes.Gray, R2S2D.RealToScreenX(CmdExternalData.P1Click.x + Raggio * Math.Sin(Ang2 / 2)), CSng(R2S2D.vwpFinY - 18))
                                Else
                                    G.DrawString(msgLoader.GetMsg(1890) & " " & NumFormat.MyOutFormat(RadToUAng(Ang2), dec_ang), ft, Brushes.Gray, R2S2D.RealToScreenX(CmdExternalData.P1Click.x + Raggio * Math.Sin(Ang2 / 2)), CSng(R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio * Math.Cos(Ang2 / 2))))
                                End If
                            End If
                        End If
                    End If
                    '-------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(28)   'ellisse
                    '-------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Or rito.CmdIS.VarCmdS = 3 Then
                        ' Both ellipse steps use P1Click as the centre and its own Z as the
                        ' reference.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        Pn1.DashStyle = DashStyle.Dash
                        If rito.CmdIS.VarCmdS = 2 Then
                            ' In step 2, only the cursor's X distance sets the radius, and the
                            ' preview is a circle.
                            Raggio = Math.Abs(CmdExternalData.P1Click.x - CoordMouse.x)
                            ' For example, P1Click at X 10 and the cursor at X 16 give a circle of
                            ' radius 6, drawn with the layer pen.
                            G.DrawEllipse(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x - Raggio), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio), CSng(Raggio * 2 * R2S2D.FattScreen), CSng(Raggio * 2 * R2S2D.FattScreen))
                        End If
                        If rito.CmdIS.VarCmdS = 3 Then
                            ' Step 3 uses only the Y distance. A cursor 4 units above or below
                            ' P1Click gives a vertical semi-axis of 4.
                            Raggio = Math.Abs(CmdExternalData.P1Click.y - CoordMouse.y)
                            ' In step 3, LocalVarDouble(0) gives the horizontal semi-axis and only
                            ' the vertical one follows the cursor.
                            G.DrawEllipse(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x - CmdExternalData.LocalVarDouble(0)), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio), CSng(CmdExternalData.LocalVarDouble(0) * 2 * R2S2D.FattScreen), CSng(Raggio * 2 * R2S2D.FattScreen))
                        End If
                        ' The dashed line from the centre to the cursor is drawn in both steps.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1)
                            ThpCAD.AzimutToDirez(Ang1)
                            G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                            If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                            Else
                                G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                            End If
                            ' The label text is chosen by step, and the rotation above is the same
                            ' for both.
                            If rito.CmdIS.VarCmdS = 2 Then
                                ' The label shows the semi-axis that the cursor is setting in the
                                ' current step: |dx| in step 2 and |dy| in step 3.
                                G.DrawString(msgLoader.GetMsg(1891) & " " & NumFormat.MyOutFormat(Math.Abs(ptx), dec_mis), ft, Brushes.Gray, 0, 0)
                            Else
                                ' Step 3 uses message 1892 with |dy|.
                                G.DrawString(msgLoader.GetMsg(1892) & " " & NumFormat.MyOutFormat(Math.Abs(pty), dec_mis), ft, Brushes.Gray, 0, 0)
                            End If
                            G.ResetTransform()
                        End If
                    End If
                    '--------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(23), CubeOfficeAppCore.ClsCmd.GetCmdName(1099)   'circonf
                    '-------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' The circle command previews only in step 2, once the centre P1Click is
                        ' fixed.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The radius is the plane distance; for P1Click (0,0) and the cursor at
                        ' (3,4) it is 5.
                        Raggio = Math.Sqrt((CmdExternalData.P1Click.x - CoordMouse.x) ^ 2 + (CmdExternalData.P1Click.y - CoordMouse.y) ^ 2)
                        Pn1.DashStyle = DashStyle.Dash
                        ' The circle is drawn with the layer pen, and the radius below with the
                        ' dashed Pn1.
                        G.DrawEllipse(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x - Raggio), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio), CSng(Raggio * 2 * R2S2D.FattScreen), CSng(Raggio * 2 * R2S2D.FattScreen))
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1)
                            ThpCAD.AzimutToDirez(Ang1)
                            G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                            If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                            Else
                                G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                            End If
                            ' The label shows the same radius value, measured from the centre to
                            ' the cursor.
                            G.DrawString(msgLoader.GetMsg(1887) & " " & NumFormat.MyOutFormat(Math.Sqrt(ptx * ptx + pty * pty), dec_mis), ft, Brushes.Gray, 0, 0)
                            G.ResetTransform()
                        End If
                    End If
                    '------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1232)  'circonferenza per 2 pti
                    '--------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' The two-point circle uses P1Click with its own Z as the reference.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The centre is the midpoint and the radius is half the distance between
                        ' the two points. For example, P1Click (0,0) and cursor (6,8) give centre
                        ' (3,4) and radius 5.
                        x2D = (CoordMouse.x + CmdExternalData.P1Click.x) / 2 : y2D = (CoordMouse.y + CmdExternalData.P1Click.y) / 2
                        Raggio = Math.Sqrt((x2D - CmdExternalData.P1Click.x) ^ 2 + (y2D - CmdExternalData.P1Click.y) ^ 2)
                        ' When the cursor sits on P1Click, the radius is 0 and nothing is drawn.
                        If Raggio > 0 Then
                            Pn1.DashStyle = DashStyle.Dash
                            ' The circle is drawn with the layer pen. The dashed line runs from
                            ' the midpoint centre to the cursor.
                            G.DrawEllipse(Pn, R2S2D.RealToScreenX(x2D - Raggio), R2S2D.RealToScreenY(y2D + Raggio), CSng(Raggio * 2 * R2S2D.FattScreen), CSng(Raggio * 2 * R2S2D.FattScreen))
                            G.DrawLine(Pn1, R2S2D.RealToScreenX(x2D), R2S2D.RealToScreenY(y2D), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                            If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                                ptx = CoordMouse.x - x2D
                                pty = CoordMouse.y - y2D
                                ThpCAD.Azimut(ptx, pty, Ang1)
                                ThpCAD.AzimutToDirez(Ang1)
                                G.TranslateTransform(R2S2D.RealToScreenX(x2D + ptx / 2.0), R2S2D.RealToScreenY(y2D + pty / 2.0))
                                If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                    G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                                Else
                                    G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                                End If
                                ' The label shows the half distance, which is the radius.
                                G.DrawString(msgLoader.GetMsg(1887) & " " & NumFormat.MyOutFormat(Math.Sqrt(ptx * ptx + pty * pty), dec_mis), ft, Brushes.Gray, 0, 0)
                                G.ResetTransform()
                            End If
                        End If
                    End If
                    '----------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1098)  'circonferenza per 3 pti
                    '--------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' Step 2 has only one fixed point, so just the chord to the cursor is
                        ' shown.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' Pn1 is still solid here, since nothing earlier in this event changed its
                        ' dash style.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    If rito.CmdIS.VarCmdS = 3 Then
                        ' The step-3 reference for ControlloDirezione is P2Click, the last fixed
                        ' point, not P1Click.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' In step 3 the circle passes through P1Click, P2Click and the cursor; in
                        ' step 2 only the chord from P1Click is drawn.
                        fCAD.CerchioPer3Pti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CoordMouse.x, CoordMouse.y, x2D, y2D, Raggio)
                        If Raggio > 0 Then
                            Pn1.DashStyle = DashStyle.Dash
                            ' Unlike the circle commands above, this preview draws the circle
                            ' dashed with Pn1.
                            G.DrawEllipse(Pn1, R2S2D.RealToScreenX(x2D - Raggio), R2S2D.RealToScreenY(y2D + Raggio), CSng(Raggio * 2 * R2S2D.FattScreen), CSng(Raggio * 2 * R2S2D.FattScreen))
                            G.DrawLine(Pn1, R2S2D.RealToScreenX(x2D), R2S2D.RealToScreenY(y2D), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                            If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                                ptx = CoordMouse.x - x2D
                                pty = CoordMouse.y - y2D
                                ThpCAD.Azimut(ptx, pty, Ang1)
                                ThpCAD.AzimutToDirez(Ang1)
                                G.TranslateTransform(R2S2D.RealToScreenX(x2D + ptx / 2.0), R2S2D.RealToScreenY(y2D + pty / 2.0))
                                If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                    G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                                Else
                                    G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                                End If
                                ' The radius label measures from the computed centre to the
                                ' cursor.
                                G.DrawString(msgLoader.GetMsg(1887) & " " & NumFormat.MyOutFormat(Math.Sqrt(ptx * ptx + pty * pty), dec_mis), ft, Brushes.Gray, 0, 0)
                                G.ResetTransform()
                            End If
                        End If
                    End If
                ' In this command only step 4 draws anything.
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1233)  'arco per 3 pti
                    '--------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 4 Then
                        ' Step 4 draws the dashed line from P1Click, but ControlloDirezione takes
                        ' P2Click as its reference.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        Pn1.DashStyle = DashStyle.Dash
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    '---------------------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(26)   'settore circ 3 pti
                    '-------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' Step 2 of the sector shows the chord from P1Click to the cursor.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    If rito.CmdIS.VarCmdS = 3 Then
                        ' In step 3 the reference for ControlloDirezione moves to P2Click.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The circle through P1Click, P2Click and the cursor gives the sector's
                        ' centre and radius.
                        fCAD.CerchioPer3Pti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CoordMouse.x, CoordMouse.y, x2D, y2D, Raggio)
                        If Raggio > 0 Then
                            ' The sector arc runs from the direction of P1Click to the direction
                            ' of the cursor, both seen from the computed centre.
                            ptx = CmdExternalData.P1Click.x - x2D
                            pty = CmdExternalData.P1Click.y - y2D
                            ThpCAD.Azimut(ptx, pty, Ang1)
                            ThpCAD.AzimutToDirez(Ang1)
                            ptx = CoordMouse.x - x2D
                            pty = CoordMouse.y - y2D
                            ThpCAD.Azimut(ptx, pty, Ang2)
                            ThpCAD.AzimutToDirez(Ang2)
                            ' Ang2 becomes the sweep from P1Click's direction to the cursor's.
                            Ang2 -= Ang1
                            If Ang2 < 0 Then Ang2 = 2 * Math.PI + Ang2
                            Pn1.DashStyle = DashStyle.Dash
                            ' The arc is drawn with the layer pen Pn, and the radius to the cursor
                            ' dashed.
                            G.DrawArc(Pn, R2S2D.RealToScreenX(x2D - Raggio), R2S2D.RealToScreenY(y2D + Raggio), CSng(Raggio * 2 * R2S2D.FattScreen), CSng(Raggio * 2 * R2S2D.FattScreen), CSng(Ang1 * 180.0 / Math.PI), CSng(Ang2 * 180.0 / Math.PI))
                            G.DrawLine(Pn1, R2S2D.RealToScreenX(x2D), R2S2D.RealToScreenY(y2D), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                            If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                                ptx = CoordMouse.x - x2D
                                pty = CoordMouse.y - y2D
                                ThpCAD.Azimut(ptx, pty, Ang1)
                                ThpCAD.AzimutToDirez(Ang1)
                                G.TranslateTransform(R2S2D.RealToScreenX(x2D + ptx / 2.0), R2S2D.RealToScreenY(y2D + pty / 2.0))
                                If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                    G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                                Else
                                    G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                                End If
                                ' The label shows the radius from the computed centre to the
                                ' cursor.
                                G.DrawString(msgLoader.GetMsg(1887) & " " & NumFormat.MyOutFormat(Math.Sqrt(ptx * ptx + pty * pty), dec_mis), ft, Brushes.Gray, 0, 0)
                                G.ResetTransform()
                            End If
                        End If
                    End If
                    '-------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1237)   'qdist
                    '-------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Or rito.CmdIS.VarCmdS = 3 Then
                        ' Steps 2 and 3 share the dashed line to the cursor; only step 2 adds the
                        ' length label.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ptx = CoordMouse.x - CmdExternalData.P1Click.x
                        pty = CoordMouse.y - CmdExternalData.P1Click.y
                        ThpCAD.Azimut(ptx, pty, Ang1) : Ang2 = Ang1
                        ThpCAD.AzimutToDirez(Ang1)
                        Pn1.DashStyle = DashStyle.Dash
                        ' This dashed line is drawn in both steps.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.CmdIS.VarCmdS = 2 Then
                            If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                                G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                                If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                    G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                                Else
                                    G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                                End If
                                ' The label uses message 1874 rather than 1873.
                                G.DrawString(msgLoader.GetMsg(1874) & " " & NumFormat.MyOutFormat(Math.Sqrt(ptx * ptx + pty * pty), dec_mis), ft, Brushes.Gray, 0, 0)
                                G.ResetTransform()
                            End If
                        End If
                    End If
                    If rito.CmdIS.VarCmdS = 4 Then
                        ' In step 4 the reference is P1Click with its own Z.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' Step 4 measures the angle from direction P1Click→P2Click to direction
                        ' P1Click→cursor.
                        ptx = CmdExternalData.P2Click.x - CmdExternalData.P1Click.x
                        pty = CmdExternalData.P2Click.y - CmdExternalData.P1Click.y
                        ' Ang1 is the reference direction from P1Click to P2Click, after
                        ' AzimutToDirez.
                        ThpCAD.Azimut(ptx, pty, Ang1)
                        ThpCAD.AzimutToDirez(Ang1)
                        ' The arc's radius is LocalVarDouble(0) around P1Click, and nothing is
                        ' drawn until that radius is positive.
                        If CmdExternalData.LocalVarDouble(0) > 0 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang2)
                            ThpCAD.AzimutToDirez(Ang2)
                            Ang2 -= Ang1
                            ' For example, a reference of 30° and a cursor direction of 10° give
                            ' −20°, which wraps to 340°.
                            If Ang2 < 0 Then Ang2 = 2 * Math.PI + Ang2
                            Pn1.DashStyle = DashStyle.Dash
                            ' The arc's bounding square is 2·LocalVarDouble(0)·FattScreen pixels
                            ' wide, and the arc starts at Ang1.
                            G.DrawArc(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x - CmdExternalData.LocalVarDouble(0)), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + CmdExternalData.LocalVarDouble(0)), CSng(CmdExternalData.LocalVarDouble(0) * 2 * R2S2D.FattScreen), CSng(CmdExternalData.LocalVarDouble(0) * 2 * R2S2D.FattScreen), CSng(Ang1 * 180.0 / Math.PI), CSng(Ang2 * 180.0 / Math.PI))
                            G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                            If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                                ptx = CoordMouse.x - CmdExternalData.P1Click.x
                                pty = CoordMouse.y - CmdExternalData.P1Click.y
                                ThpCAD.Azimut(ptx, pty, Ang1)
                                ThpCAD.AzimutToDirez(Ang1)
                                G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                                If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                    G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                                Else
                                    G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                                End If
                                ' The label shows the sweep Ang2 through RadToUAng, using message
                                ' 1893.
                                G.DrawString(msgLoader.GetMsg(1893) & " " & NumFormat.MyOutFormat(RadToUAng(Ang2), dec_ang), ft, Brushes.Gray, 0, 0)
                                G.ResetTransform()
                            End If
                        End If
                    End If
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1239)  ' ellisse per centro
                    '--------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' Step 2 shows only the dashed line from P1Click to the cursor.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        Pn1.DashStyle = DashStyle.Dash
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    If rito.CmdIS.VarCmdS = 3 Then
                        ' The arc passes through the cursor and runs from P1Click to P2Click.
                        fCAD.CerchioPer3Pti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CoordMouse.x, CoordMouse.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, x2D, y2D, Raggio)
                        ' Nothing is drawn until the three points give a positive radius.
                        If Raggio > 0 Then
                            ptx = CmdExternalData.P1Click.x - x2D
                            pty = CmdExternalData.P1Click.y - y2D
                            ThpCAD.Azimut(ptx, pty, Ang1)
                            ThpCAD.AzimutToDirez(Ang1)
                            ptx = CmdExternalData.P2Click.x - x2D
                            pty = CmdExternalData.P2Click.y - y2D
                            ThpCAD.Azimut(ptx, pty, Ang2)
                            ThpCAD.AzimutToDirez(Ang2)
                            ' Ang2 becomes the sweep from P1Click's direction to P2Click's, both
                            ' seen from the new centre.
                            Ang2 -= Ang1
                            If Ang2 < 0 Then Ang2 = 2 * Math.PI + Ang2
                            Pn1.DashStyle = DashStyle.Dash
                            ' The arc uses the layer pen, and the dashed line below runs from the
                            ' centre to the cursor.
                            G.DrawArc(Pn, R2S2D.RealToScreenX(x2D - Raggio), R2S2D.RealToScreenY(y2D + Raggio), CSng(Raggio * 2 * R2S2D.FattScreen), CSng(Raggio * 2 * R2S2D.FattScreen), CSng(Ang1 * 180.0 / Math.PI), CSng(Ang2 * 180.0 / Math.PI))
                            G.DrawLine(Pn1, R2S2D.RealToScreenX(x2D), R2S2D.RealToScreenY(y2D), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                            If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                                ptx = CoordMouse.x - x2D
                                pty = CoordMouse.y - y2D
                                ThpCAD.Azimut(ptx, pty, Ang1)
                                ThpCAD.AzimutToDirez(Ang1)
                                G.TranslateTransform(R2S2D.RealToScreenX(x2D + ptx / 2.0), R2S2D.RealToScreenY(y2D + pty / 2.0))
                                If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                    G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                                Else
                                    G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                                End If
                                ' The label measures from the centre to the cursor.
                                G.DrawString(msgLoader.GetMsg(1887) & " " & NumFormat.MyOutFormat(Math.Sqrt(ptx * ptx + pty * pty), dec_mis), ft, Brushes.Gray, 0, 0)
                                G.ResetTransform()
                            End If
                        End If
                    End If
                    '----------------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(25)   'linea
                    '-------------------------------------------------------------------------------------------
                    If rito.NumVC >= 2 Then
                        ' The committed vertices VettCoord(1..NumVC) go into slots 0..NumVC − 1.
                        ' DrawLines needs at least two points, which the test above ensures.
                        ReDim Dim4Vertici(rito.NumVC - 1)
                        ' Vertex k of VettCoord goes to slot k − 1, the same mapping used by the
                        ' other polyline previews.
                        For mipunty = 1 To rito.NumVC
                            Dim4Vertici(mipunty - 1).X = R2S2D.RealToScreenX(rito.VettCoord(mipunty).x)
                            Dim4Vertici(mipunty - 1).Y = R2S2D.RealToScreenY(rito.VettCoord(mipunty).y)
                        Next
                        ' The committed part is drawn with the layer pen Pn, so it shows the dash
                        ' style chosen from the line table.
                        G.DrawLines(Pn, Dim4Vertici)
                    End If
                    ' The live segment is drawn only in step 2.
                    If rito.CmdIS.VarCmdS = 2 Then
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The live segment runs from the last fixed point P1Click to the cursor,
                        ' in the layer pen.
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1) : Ang2 = Ang1
                            ThpCAD.AzimutToDirez(Ang1)
                            G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                            If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                            Else
                                G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                            End If
                            ' The length label uses message 1873, like the distance measure.
                            G.DrawString(msgLoader.GetMsg(1873) & " " & NumFormat.MyOutFormat(Math.Sqrt(ptx * ptx + pty * pty), dec_mis), ft, Brushes.Gray, 0, 0)
                            G.ResetTransform()
                            Pn1.DashStyle = DashStyle.Dash
                            ' From here the line preview repeats the distance measure's reference
                            ' line and angle arc.
                            Raggio = Math.Sqrt(ptx * ptx + pty * pty)
                            If R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio) < 0 Then Raggio = R2S2D.ScreenToRealY(0) - CmdExternalData.P1Click.y
                            If CmdExternalData.P1Click.y - R2S2D.ScreenToRealY(CSng(R2S2D.vwpFinY)) < Raggio Then Raggio = CmdExternalData.P1Click.y - R2S2D.ScreenToRealY(CSng(R2S2D.vwpFinY))
                            R = Raggio * (R2S2D.FattScreen * 2)
                            If Raggio > CubeOfficeAppCore.var_global.Teta Then
                                G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio))
                                G.DrawArc(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x - Raggio), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio), CSng(R), CSng(R), 270, CSng((Ang2 * 180.0 / Math.PI)))
                                If R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio * Math.Cos(Ang2 / 2)) > R2S2D.vwpFinY - 18 Then
                                    G.DrawString(msgLoader.GetMsg(1890) & " " & NumFormat.MyOutFormat(RadToUAng(Ang2), dec_ang), ft, Brushes.Gray, R2S2D.RealToScreenX(CmdExternalData.P1Click.x + Raggio * Math.Sin(Ang2 / 2)), CSng(R2S2D.vwpFinY - 18))
                                Else
                                    G.DrawString(msgLoader.GetMsg(1890) & " " & NumFormat.MyOutFormat(RadToUAng(Ang2), dec_ang), ft, Brushes.Gray, R2S2D.RealToScreenX(CmdExternalData.P1Click.x + Raggio * Math.Sin(Ang2 / 2)), CSng(R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio * Math.Cos(Ang2 / 2))))
                                End If
                            End If
                        End If
                    End If
                    '-------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(2364)   ' polilinea mult
                    '-------------------------------------------------------------------------------------------
                    Pn1.DashStyle = DashStyle.Dash
                    ' In multiple-polyline mode both the committed part and the live segment are
                    ' drawn dashed.
                    If rito.NumVC >= 2 Then
                        ' Slots 0 to NumVC − 1 hold the committed vertices.
                        ReDim Dim4Vertici(rito.NumVC - 1)
                        For mipunty = 1 To rito.NumVC
                            Dim4Vertici(mipunty - 1).X = R2S2D.RealToScreenX(rito.VettCoord(mipunty).x)
                            Dim4Vertici(mipunty - 1).Y = R2S2D.RealToScreenY(rito.VettCoord(mipunty).y)
                        Next
                        ' The committed part is drawn dashed with Pn1, not with the layer pen.
                        G.DrawLines(Pn1, Dim4Vertici)
                    End If
                    If rito.CmdIS.VarCmdS = 2 Then
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' Pn1 is already dashed; it is set again before the live segment.
                        Pn1.DashStyle = DashStyle.Dash
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    '---------------------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1127)  'rettangolo 2 pp
                    '-------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' Step 2 shows the base line from P1Click to the cursor with the layer
                        ' pen.
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    If rito.CmdIS.VarCmdS = 3 Then
                        ' In step 3 the reference is P1Click with its own Z.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The sides through P1Click and P2Click are extended to the cursor's Y,
                        ' then joined across. For example, base (0,0)–(10,0) with the cursor at Y
                        ' 4 gives a 10 × 4 outline.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' The second vertical side rises from P2Click to the cursor's Y.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P2Click.x), R2S2D.RealToScreenY(CmdExternalData.P2Click.y), R2S2D.RealToScreenX(CmdExternalData.P2Click.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' The closing side runs at the cursor's Y between the two X values.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CoordMouse.y), R2S2D.RealToScreenX(CmdExternalData.P2Click.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    '-------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1128)  'rettangolo Raccordato 2 pp
                    '---------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' Step 2 again shows the base line with the layer pen.
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    If rito.CmdIS.VarCmdS = 3 Then
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' Same as above, but the sides are extended to the cursor's X.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y))
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P2Click.x), R2S2D.RealToScreenY(CmdExternalData.P2Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CmdExternalData.P2Click.y))
                        ' For example, base (0,0)–(0,10) with the cursor at X 4 gives sides
                        ' (0,0)–(4,0) and (0,10)–(4,10), closed at X 4.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CmdExternalData.P2Click.y))
                    End If
                    '-------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1129)   ' rettangolo xy
                    '---------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' Step 2 shows the base line P1Click–cursor with the layer pen.
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    If rito.CmdIS.VarCmdS = 3 Then
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The offset from the base line P1Click–P2Click to the cursor is applied
                        ' to both ends, as in the polyline side grip.
                        fCAD.ProiectionPointOnLine(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CoordMouse.x, CoordMouse.y, ptx, pty)
                        ' x2D, y2D is the perpendicular offset from the base line to the cursor.
                        ' Its azimuth Ang1 and length DistPt2D push both ends.
                        x2D = CoordMouse.x - ptx : y2D = CoordMouse.y - pty
                        ThpCAD.Azimut(x2D, y2D, Ang1) : DistPt2D = Math.Sqrt(x2D * x2D + y2D * y2D)
                        ' For example, base (0,0)–(10,0) with the cursor at (6,5): the foot is
                        ' (6,0) and the offset is 5 due north, so the far side is (0,5)–(10,5).
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CmdExternalData.P1Click.x + DistPt2D * Math.Sin(Ang1)), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + DistPt2D * Math.Cos(Ang1)))
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P2Click.x), R2S2D.RealToScreenY(CmdExternalData.P2Click.y), R2S2D.RealToScreenX(CmdExternalData.P2Click.x + DistPt2D * Math.Sin(Ang1)), R2S2D.RealToScreenY(CmdExternalData.P2Click.y + DistPt2D * Math.Cos(Ang1)))
                        ' This is the far side, parallel to the base; all three lines use the
                        ' layer pen.
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x + DistPt2D * Math.Sin(Ang1)), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + DistPt2D * Math.Cos(Ang1)), R2S2D.RealToScreenX(CmdExternalData.P2Click.x + DistPt2D * Math.Sin(Ang1)), R2S2D.RealToScreenY(CmdExternalData.P2Click.y + DistPt2D * Math.Cos(Ang1)))
                    End If
                    '--------------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(29)  'rettangolo raccordato 3 pp
                    '-------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' Step 2 shows the first side from P1Click to the cursor.
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    If rito.CmdIS.VarCmdS = 3 Then
                        ' Step 3 closes the triangle P1Click, P2Click and cursor.
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CmdExternalData.P2Click.x), R2S2D.RealToScreenY(CmdExternalData.P2Click.y))
                        ' The reference for the new side is P2Click, the last fixed point.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P2Click.x), R2S2D.RealToScreenY(CmdExternalData.P2Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' The third side closes the triangle back to P1Click.
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                ' The contour and wall commands draw each stored segment with its own style code
                ' from VettColTl, then the live segment with the code in LocalVarInteger(0).
                Case "contornonc", "contornorc", "contornovc", "contornont", "contornort", "contornovt", "contornonp", "contornorp", "contornovp", _
                     CubeOfficeAppCore.ClsCmd.GetCmdName(1028), CubeOfficeAppCore.ClsCmd.GetCmdName(1031), CubeOfficeAppCore.ClsCmd.GetCmdName(1035), _
                     CubeOfficeAppCore.ClsCmd.GetCmdName(1040), CubeOfficeAppCore.ClsCmd.GetCmdName(1037), CubeOfficeAppCore.ClsCmd.GetCmdName(2479), CubeOfficeAppCore.ClsCmd.GetCmdName(2502)  ' disegna muretto
                    '-------------------------------------------------------------------------------------------
                    If rito.NumVC >= 2 Then
                        ' VettColTl(1) to VettColTl(NumVC − 1) are read, one code per segment.
                        For mipunty = 1 To rito.NumVC - 1
                            ' Style codes per segment: 1–3 are solid in table colour 7, red and
                            ' lime; 4–6 use the same colours with 8/8 px dashes; 7–9 use 2/8 px
                            ' dots; 10 is blue and 11 magenta. Any other code keeps whatever Pn
                            ' had last, including the previous segment's style.
                            Select Case rito.VettColTl(mipunty)
                                ' Codes 1, 4 and 7 all use colour 7 of the global table.
                                Case 1
                                    Pn.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                                    Pn.DashStyle = DashStyle.Solid
                                Case 2
                                    Pn.Color = Color.Red
                                    Pn.DashStyle = DashStyle.Solid
                                Case 3
                                    Pn.Color = Color.Lime
                                    Pn.DashStyle = DashStyle.Solid
                                Case 4
                                    Pn.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                                    Pn.DashStyle = DashStyle.Custom
                                    ' The 8/8 pattern gives an 8 px dash and an 8 px gap. These
                                    ' fixed pixel values don't follow the zoom, unlike the scaled
                                    ' line-table pattern.
                                    ReDim ArrayDash(1)
                                    ArrayDash(0) = 8.0F
                                    ArrayDash(1) = 8.0F
                                    Pn.DashPattern = ArrayDash
                                Case 5
                                    Pn.Color = Color.Red
                                    Pn.DashStyle = DashStyle.Custom
                                    ReDim ArrayDash(1)
                                    ArrayDash(0) = 8.0F
                                    ArrayDash(1) = 8.0F
                                    Pn.DashPattern = ArrayDash
                                Case 6
                                    Pn.Color = Color.Lime
                                    Pn.DashStyle = DashStyle.Custom
                                    ReDim ArrayDash(1)
                                    ArrayDash(0) = 8.0F
                                    ArrayDash(1) = 8.0F
                                    Pn.DashPattern = ArrayDash
                                Case 7
                                    Pn.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                                    Pn.DashStyle = DashStyle.Custom
                                    ReDim ArrayDash(1)
                                    ' A 2 px dash with an 8 px gap makes the line read as dots.
                                    ArrayDash(0) = 2.0F
                                    ArrayDash(1) = 8.0F
                                    Pn.DashPattern = ArrayDash
                                Case 8
                                    Pn.Color = Color.Red
                                    Pn.DashStyle = DashStyle.Custom
                                    ReDim ArrayDash(1)
                                    ArrayDash(0) = 2.0F
                                    ArrayDash(1) = 8.0F
                                    Pn.DashPattern = ArrayDash
                                Case 9
                                    Pn.Color = Color.Lime
                                    Pn.DashStyle = DashStyle.Custom
                                    ReDim ArrayDash(1)
                                    ArrayDash(0) = 2.0F
                                    ArrayDash(1) = 8.0F
                                    Pn.DashPattern = ArrayDash
                                Case 10
                                    ' Codes 10 and 11 are solid only, with no dashed variants.
                                    Pn.Color = Color.Blue
                                    Pn.DashStyle = DashStyle.Solid
                                Case 11
                                    Pn.Color = Color.Magenta
                                    Pn.DashStyle = DashStyle.Solid
                            End Select
                            ' Segment i runs from stored vertex i to vertex i + 1, so the loop
                            ' stops at NumVC − 1.
                            G.DrawLine(Pn, R2S2D.RealToScreenX(rito.VettCoord(mipunty).x), R2S2D.RealToScreenY(rito.VettCoord(mipunty).y), R2S2D.RealToScreenX(rito.VettCoord(mipunty + 1).x), R2S2D.RealToScreenY(rito.VettCoord(mipunty + 1).y))
                        Next
                    End If
                    ' The live segment appears only in step 3. If LocalVarInteger(0) matches no
                    ' code, Pn keeps the last stored segment's style.
                    If rito.CmdIS.VarCmdS = 3 Then
                        ' The live segment to the cursor takes its style code from
                        ' LocalVarInteger(0), with the same table as the stored segments.
                        Select Case CmdExternalData.LocalVarInteger(0)
                            Case 1
                                Pn.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                                Pn.DashStyle = DashStyle.Solid
                            Case 2
                                Pn.Color = Color.Red
                                Pn.DashStyle = DashStyle.Solid
                            Case 3
                                Pn.Color = Color.Lime
                                Pn.DashStyle = DashStyle.Solid
                            Case 4
                                Pn.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                                Pn.DashStyle = DashStyle.Custom
                                ReDim ArrayDash(1)
                                ArrayDash(0) = 8.0F
                                ArrayDash(1) = 8.0F
                                Pn.DashPattern = ArrayDash
                            Case 5
                                Pn.Color = Color.Red
                                Pn.DashStyle = DashStyle.Custom
                                ReDim ArrayDash(1)
                                ArrayDash(0) = 8.0F
                                ArrayDash(1) = 8.0F
                                Pn.DashPattern = ArrayDash
                            Case 6
                                Pn.Color = Color.Lime
                                Pn.DashStyle = DashStyle.Custom
                                ReDim ArrayDash(1)
                                ArrayDash(0) = 8.0F
                                ArrayDash(1) = 8.0F
                                Pn.DashPattern = ArrayDash
                            Case 7
                                Pn.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                                Pn.DashStyle = DashStyle.Custom
                                ReDim ArrayDash(1)
                                ArrayDash(0) = 2.0F
                                ArrayDash(1) = 8.0F
                                Pn.DashPattern = ArrayDash
                            Case 8
                                Pn.Color = Color.Red
                                Pn.DashStyle = DashStyle.Custom
                                ReDim ArrayDash(1)
                                ArrayDash(0) = 2.0F
                                ArrayDash(1) = 8.0F
                                Pn.DashPattern = ArrayDash
                            Case 9
                                Pn.Color = Color.Lime
                                Pn.DashStyle = DashStyle.Custom
                                ReDim ArrayDash(1)
                                ArrayDash(0) = 2.0F
                                ArrayDash(1) = 8.0F
                                Pn.DashPattern = ArrayDash
                            Case 10
                                Pn.Color = Color.Blue
                                Pn.DashStyle = DashStyle.Solid
                            Case 11
                                Pn.Color = Color.Magenta
                                Pn.DashStyle = DashStyle.Solid
                        End Select
                        ' The live segment runs from P1Click to the cursor in the chosen style.
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    '-------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1055)  'modifica vertice contorno
                    '-------------------------------------------------------------------------------------------
                    If rito.NumVC >= 2 Then
                        ' Editing a contour vertex draws every stored segment solid in colour 7,
                        ' with no per-segment codes.
                        For mipunty = 1 To rito.NumVC - 1
                            Pn.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                            Pn.DashStyle = DashStyle.Solid
                            G.DrawLine(Pn, R2S2D.RealToScreenX(rito.VettCoord(mipunty).x), R2S2D.RealToScreenY(rito.VettCoord(mipunty).y), R2S2D.RealToScreenX(rito.VettCoord(mipunty + 1).x), R2S2D.RealToScreenY(rito.VettCoord(mipunty + 1).y))
                        Next
                    End If
                    ' In step 1, the closing segment runs from P1Click to the cursor once at least
                    ' one vertex exists.
                    If rito.CmdIS.VarCmdS = 1 And rito.NumVC >= 1 Then
                        Pn.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                        Pn.DashStyle = DashStyle.Solid
                        ' This closing segment uses the same colour 7 solid pen.
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    '-------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(803) 'POLYLINE PARALLELA
                    '---------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' Step 2 shows the dashed line from P1Click to the cursor.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        Pn1.DashStyle = DashStyle.Dash
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    '-------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1105), CubeOfficeAppCore.ClsCmd.GetCmdName(1106)  'sposta
                    '-------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 1 Then G.DrawRectangle(System.Drawing.Pens.Gray, e.X - rito.dim_sa, e.Y - rito.dim_sa, CInt(rito.dim_sa * 2), CInt(rito.dim_sa * 2))
                    ' Step 4 previews the displacement of the selected items.
                    If rito.CmdIS.VarCmdS = 4 Then  ' raggio
                        Pn1.DashStyle = DashStyle.Dash
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The moved items are previewed by GrafPianta from the base point P1Click
                        ' to the cursor; the line and the dX/dY label come on top.
                        GrafPianta.DisegnoDinamicoSpostaCAD(G, CoordMouse.x, CoordMouse.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y)
                        ' The dashed line from the base point to the cursor is drawn on top of the
                        ' moved items.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1)
                            ThpCAD.AzimutToDirez(Ang1)
                            G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                            If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                            Else
                                G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                            End If
                            ' The label shows the displacement as separate dX and dY parts.
                            G.DrawString(msgLoader.GetMsg(1876) & NumFormat.MyOutFormat(ptx, dec_mis) & " ; " & msgLoader.GetMsg(1877) & NumFormat.MyOutFormat(pty, dec_mis), ft, Brushes.Gray, 0, 0)
                            G.ResetTransform()
                        End If
                    End If
                    '-------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(8)  'copia
                    '-------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 3 Then  ' secondo punto
                        ' The copy command previews in step 3, one step earlier than the move
                        ' command's step 4.
                        Pn1.DashStyle = DashStyle.Dash
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The copy uses the same preview routine as the move, from the base point
                        ' P1Click to the cursor.
                        GrafPianta.DisegnoDinamicoSpostaCAD(G, CoordMouse.x, CoordMouse.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y)
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1)
                            ThpCAD.AzimutToDirez(Ang1)
                            G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                            If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                            Else
                                G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                            End If
                            ' The label shows dX and dY, as in the move command.
                            G.DrawString(msgLoader.GetMsg(1876) & " " & NumFormat.MyOutFormat(ptx, dec_mis) & "; " & msgLoader.GetMsg(1877) & " " & NumFormat.MyOutFormat(pty, dec_mis), ft, Brushes.Gray, 0, 0)
                            G.ResetTransform()
                        End If
                    End If
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1107) 'ruota
                    '-------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 1 Then  ' punto di base 
                        ' In step 1 the full 2·dim_sa pickbox is drawn.
                        G.DrawRectangle(System.Drawing.Pens.Gray, e.X - rito.dim_sa, e.Y - rito.dim_sa, CInt(rito.dim_sa * 2), CInt(rito.dim_sa * 2))
                    End If
                    ' Step 5 previews the rotation through DisegnoDinamicoRuotaCAD, which receives
                    ' both fixed points and the offset LocalVarSingle(0).
                    If rito.CmdIS.VarCmdS = 5 Then  ' angolo di rotazione
                        Pn1.DashStyle = DashStyle.Dash
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        GrafPianta.DisegnoDinamicoRuotaCAD(G, CoordMouse.x, CoordMouse.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.LocalVarSingle(0))
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1)
                            ' The rotation shown is the cursor's azimuth plus the offset in
                            ' LocalVarSingle(0).
                            Ang1 = Ang1 + CmdExternalData.LocalVarSingle(0)
                            ' Radius clamping and the Teta threshold work as in the distance
                            ' measure.
                            Raggio = Math.Sqrt(ptx * ptx + pty * pty)
                            ' The radius is clamped to the view around P1Click, as in the distance
                            ' measure.
                            If R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio) < 0 Then Raggio = R2S2D.ScreenToRealY(0) - CmdExternalData.P1Click.y
                            If CmdExternalData.P1Click.y - R2S2D.ScreenToRealY(CSng(R2S2D.vwpFinY)) < Raggio Then Raggio = CmdExternalData.P1Click.y - R2S2D.ScreenToRealY(CSng(R2S2D.vwpFinY))
                            R = Raggio * (R2S2D.FattScreen * 2)
                            If Raggio > CubeOfficeAppCore.var_global.Teta Then
                                G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio))
                                ' The arc sweeps Ang1, the cursor azimuth plus the offset. For
                                ' example, an azimuth of π/3 with an offset of π/6 sweeps π/2, a
                                ' quarter turn.
                                G.DrawArc(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x - Raggio), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio), CSng(R), CSng(R), 270, CSng((Ang1 * 180.0 / Math.PI)))
                                ' This label is placed at the arc's midpoint with no upside-down
                                ' check.
                                G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + Raggio * Math.Sin(Ang1 / 2)), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio * Math.Cos(Ang1 / 2)))
                                ' The angle label is drawn at the mid-angle point of the arc,
                                ' unrotated.
                                G.DrawString(msgLoader.GetMsg(1890) & " " & NumFormat.MyOutFormat(RadToUAng(Ang1), dec_ang), ft, Brushes.Gray, 0, 0)
                                G.ResetTransform()
                            End If
                        End If
                    End If
                    '-------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1108) 'specchio
                    '------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 1 Then G.DrawRectangle(System.Drawing.Pens.Gray, e.X - rito.dim_sa, e.Y - rito.dim_sa, CInt(rito.dim_sa * 2), CInt(rito.dim_sa * 2))
                    ' In the mirror command only step 4 draws the preview.
                    If rito.CmdIS.VarCmdS = 4 Then  ' angolo di rotazione
                        Pn1.DashStyle = DashStyle.Dash
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The mirrored items are previewed from P1Click and the cursor.
                        GrafPianta.DisegnoDinamicoSpecchioCAD(G, CoordMouse.x, CoordMouse.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y)
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    '------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1109)  'scala
                    '------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 1 Then G.DrawRectangle(System.Drawing.Pens.Gray, e.X - rito.dim_sa, e.Y - rito.dim_sa, CInt(rito.dim_sa * 2), CInt(rito.dim_sa * 2))
                    ' The scale command's preview comes in step 4.
                    If rito.CmdIS.VarCmdS = 4 Then  ' angolo di rotazione
                        Pn1.DashStyle = DashStyle.Dash
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The scaled items are previewed from the base point P1Click and the
                        ' cursor.
                        GrafPianta.DisegnoDinamicoScalaCAD(G, CoordMouse.x, CoordMouse.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y)
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    '-------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1110) 'stiramento
                    '--------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 1 Then G.DrawRectangle(System.Drawing.Pens.Gray, e.X - rito.dim_sa, e.Y - rito.dim_sa, CInt(rito.dim_sa * 2), CInt(rito.dim_sa * 2))
                    ' Pn1 is dashed at the top of this Case, before any step test.
                    Pn1.DashStyle = DashStyle.Dash
                    ' Steps 4 and 6 show the drag line; steps 5 and 6 show the line between
                    ' VettCoord(1) and VettCoord(2).
                    If rito.CmdIS.VarCmdS = 4 Or rito.CmdIS.VarCmdS = 6 Then G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    ' This line links the two stored points VettCoord(1) and VettCoord(2).
                    If rito.CmdIS.VarCmdS = 5 Or rito.CmdIS.VarCmdS = 6 Then G.DrawLine(Pn1, R2S2D.RealToScreenX(rito.VettCoord(1).x), R2S2D.RealToScreenY(rito.VettCoord(1).y), R2S2D.RealToScreenX(rito.VettCoord(2).x), R2S2D.RealToScreenY(rito.VettCoord(2).y))
                    '-------------------------------------------------------------------------------------------
                Case "orientalib", "gpsptinq"
                    ' Pn1 is dashed before either step test, the same layout as the stretch
                    ' command.
                    Pn1.DashStyle = DashStyle.Dash
                    ' Steps 2 and 4 show the drag line; steps 3 and 4 show the line between
                    ' VettCoord(1) and VettCoord(2).
                    If rito.CmdIS.VarCmdS = 2 Or rito.CmdIS.VarCmdS = 4 Then G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    If rito.CmdIS.VarCmdS = 3 Or rito.CmdIS.VarCmdS = 4 Then G.DrawLine(Pn1, R2S2D.RealToScreenX(rito.VettCoord(1).x), R2S2D.RealToScreenY(rito.VettCoord(1).y), R2S2D.RealToScreenX(rito.VettCoord(2).x), R2S2D.RealToScreenY(rito.VettCoord(2).y))
                ' Only step 3 draws a preview here: a dashed line from P1Click to the cursor.
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(2037)  'specchiamento rispetto a operazione
                    If rito.CmdIS.VarCmdS = 3 Then
                        Pn1.DashStyle = DashStyle.Dash
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    '-------------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(890)   'aggiungi bitmap
                    '-------------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 3 Then
                        ' The add-bitmap preview runs in step 3, with P1Click as the grab point.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' Grey at alpha 64 fills the bitmap's footprint.
                        BrushRect.Color = Color.FromArgb(64, 160, 160, 160)
                        Pn1.DashStyle = DashStyle.Solid
                        ' The bitmap index comes from LocalVarInteger(0).
                        Dim mioraster As RasterImage = Raster.EntRasterByIndex(CmdExternalData.LocalVarInteger(0))
                        ' The raster's origin is its lower-left corner in real units, so the top
                        ' edge is origin.y + pixel height × FattScalaY. For example, origin (100,
                        ' 200) with a 400 × 300 px bitmap at scale 0.5 gives a 200 × 150
                        ' footprint, topped at Y 350 before the drag offset.
                        G.FillRectangle(BrushRect, CSng(R2S2D.RealToScreenX(mioraster.Origine.x + CoordMouse.x - CmdExternalData.P1Click.x)), CSng(R2S2D.RealToScreenY(mioraster.Origine.y + CoordMouse.y - CmdExternalData.P1Click.y + mioraster.Bmp.Height * mioraster.FattScalaY)), CSng(mioraster.Bmp.Width * mioraster.FattScalaX * R2S2D.FattScreen), CSng(mioraster.Bmp.Height * mioraster.FattScalaY * R2S2D.FattScreen))
                        ' X and Y both shift by the drag vector cursor − P1Click, so the footprint
                        ' follows the cursor rigidly.
                        G.DrawRectangle(Pn1, CSng(R2S2D.RealToScreenX(mioraster.Origine.x + CoordMouse.x - CmdExternalData.P1Click.x)), CSng(R2S2D.RealToScreenY(mioraster.Origine.y + CoordMouse.y - CmdExternalData.P1Click.y + mioraster.Bmp.Height * mioraster.FattScalaY)), CSng(mioraster.Bmp.Width * mioraster.FattScalaX * R2S2D.FattScreen), CSng(mioraster.Bmp.Height * mioraster.FattScalaY * R2S2D.FattScreen))
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1)
                            ThpCAD.AzimutToDirez(Ang1)
                            G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                            If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                            Else
                                G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                            End If
                            ' The label shows the drag as dX and dY.
                            G.DrawString(msgLoader.GetMsg(1876) & " " & NumFormat.MyOutFormat(ptx, dec_mis) & "; " & msgLoader.GetMsg(1877) & " " & NumFormat.MyOutFormat(pty, dec_mis), ft, Brushes.Gray, 0, 0)
                            G.ResetTransform()
                        End If
                    End If
                    '----------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(893)   'ruota bitmap
                    '-------------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 3 Then
                        ' The rotate-bitmap preview also runs in step 3, about the fixed point
                        ' P1Click.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        BrushRect.Color = Color.FromArgb(64, 160, 160, 160)
                        Pn1.DashStyle = DashStyle.Solid
                        ptx = CoordMouse.x - CmdExternalData.P1Click.x
                        pty = CoordMouse.y - CmdExternalData.P1Click.y
                        ' Ang1 is the raw azimuth from P1Click to the cursor, used with no
                        ' AzimutToDirez because the corners are rebuilt with the same Sin/Cos
                        ' form.
                        ThpCAD.Azimut(ptx, pty, Ang1)
                        Dim mioRasterRuota As RasterImage = Raster.EntRasterByIndex(CmdExternalData.LocalVarInteger(0))
                        ReDim Dim4Vertici(3)
                        ' Each corner is taken as a distance and azimuth from P1Click, then placed
                        ' at the same distance with its azimuth increased by Ang1, the cursor's
                        ' azimuth. With the cursor due north of P1Click the footprint is
                        ' unrotated; due east turns it a quarter turn toward +X.
                        ptx = mioRasterRuota.Origine.x - CmdExternalData.P1Click.x
                        pty = mioRasterRuota.Origine.y - CmdExternalData.P1Click.y
                        ThpCAD.Azimut(ptx, pty, Ang2)
                        ' Raggio is this corner's distance from P1Click. The rotation keeps it
                        ' unchanged and only turns its azimuth.
                        Raggio = Math.Sqrt(ptx * ptx + pty * pty)
                        ' The corners go in the order lower-left, upper-left, upper-right,
                        ' lower-right, so the polygon doesn't cross itself.
                        Dim4Vertici(0).X = R2S2D.RealToScreenX(CmdExternalData.P1Click.x + Raggio * Math.Sin(Ang1 + Ang2))
                        Dim4Vertici(0).Y = R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio * Math.Cos(Ang1 + Ang2))
                        ptx = mioRasterRuota.Origine.x - CmdExternalData.P1Click.x
                        ' For the upper-left corner, the origin's Y is raised by the pixel height
                        ' times FattScalaY.
                        pty = mioRasterRuota.Origine.y + mioRasterRuota.Bmp.Height * mioRasterRuota.FattScalaY - CmdExternalData.P1Click.y
                        ThpCAD.Azimut(ptx, pty, Ang2)
                        Raggio = Math.Sqrt(ptx * ptx + pty * pty)
                        Dim4Vertici(1).X = R2S2D.RealToScreenX(CmdExternalData.P1Click.x + Raggio * Math.Sin(Ang1 + Ang2))
                        Dim4Vertici(1).Y = R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio * Math.Cos(Ang1 + Ang2))
                        ' For the upper-right corner, both the width and the height are added to
                        ' the origin.
                        ptx = mioRasterRuota.Origine.x + mioRasterRuota.Bmp.Width * mioRasterRuota.FattScalaX - CmdExternalData.P1Click.x
                        pty = mioRasterRuota.Origine.y + mioRasterRuota.Bmp.Height * mioRasterRuota.FattScalaY - CmdExternalData.P1Click.y
                        ThpCAD.Azimut(ptx, pty, Ang2)
                        Raggio = Math.Sqrt(ptx * ptx + pty * pty)
                        Dim4Vertici(2).X = R2S2D.RealToScreenX(CmdExternalData.P1Click.x + Raggio * Math.Sin(Ang1 + Ang2))
                        Dim4Vertici(2).Y = R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio * Math.Cos(Ang1 + Ang2))
                        ptx = mioRasterRuota.Origine.x + mioRasterRuota.Bmp.Width * mioRasterRuota.FattScalaX - CmdExternalData.P1Click.x
                        ' The lower-right corner adds only the width.
                        pty = mioRasterRuota.Origine.y - CmdExternalData.P1Click.y
                        ThpCAD.Azimut(ptx, pty, Ang2)
                        Raggio = Math.Sqrt(ptx * ptx + pty * pty)
                        Dim4Vertici(3).X = R2S2D.RealToScreenX(CmdExternalData.P1Click.x + Raggio * Math.Sin(Ang1 + Ang2))
                        Dim4Vertici(3).Y = R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio * Math.Cos(Ang1 + Ang2))
                        ' The footprint is filled with the grey tint, then outlined in solid Pn1.
                        G.FillPolygon(BrushRect, Dim4Vertici)
                        G.DrawPolygon(Pn1, Dim4Vertici)
                        ' Ang1 was consumed by the corners above, so the cursor azimuth is
                        ' recomputed here for the arc and label.
                        ptx = CoordMouse.x - CmdExternalData.P1Click.x
                        pty = CoordMouse.y - CmdExternalData.P1Click.y
                        ' Ang2 holds the cursor azimuth for the arc's sweep, so the arc shows how
                        ' far the footprint has turned.
                        ThpCAD.Azimut(ptx, pty, Ang1) : Ang2 = Ang1
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            Raggio = Math.Sqrt(ptx * ptx + pty * pty)
                            If R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio) < 0 Then Raggio = R2S2D.ScreenToRealY(0) - CmdExternalData.P1Click.y
                            If CmdExternalData.P1Click.y - R2S2D.ScreenToRealY(CSng(R2S2D.vwpFinY)) < Raggio Then Raggio = CmdExternalData.P1Click.y - R2S2D.ScreenToRealY(CSng(R2S2D.vwpFinY))
                            R = Raggio * (R2S2D.FattScreen * 2)
                            If Raggio > CubeOfficeAppCore.var_global.Teta Then
                                G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio))
                                G.DrawArc(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x - Raggio), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio), CSng(R), CSng(R), 270, CSng((Ang2 * 180.0 / Math.PI)))
                                ' The angle label sits at the arc's mid-angle, with no bottom-edge
                                ' pin.
                                G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + Raggio * Math.Sin(Ang2 / 2)), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio * Math.Cos(Ang2 / 2)))
                                G.DrawString(msgLoader.GetMsg(1890) & NumFormat.MyOutFormat(RadToUAng(Ang2), dec_ang), ft, Brushes.Gray, 0, 0)
                                G.ResetTransform()
                            End If
                        End If
                    End If
                    '----------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(900) 'ritaglia
                    '---------------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 3 Then
                        ' The crop window is tinted grey at alpha 64 in step 3.
                        BrushRect.Color = Color.FromArgb(64, 160, 160, 160)
                        Pn1.DashStyle = DashStyle.Solid
                        ' The size is taken from converted screen values on both sides, with Min
                        ' for the corner and Abs for the size.
                        G.FillRectangle(BrushRect, CSng(System.Math.Min(R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenX(CoordMouse.x))), CSng(System.Math.Min(R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenY(CoordMouse.y))), CSng(Math.Abs(R2S2D.RealToScreenX(CoordMouse.x) - R2S2D.RealToScreenX(CmdExternalData.P1Click.x))), CSng(Math.Abs(R2S2D.RealToScreenY(CoordMouse.y) - R2S2D.RealToScreenY(CmdExternalData.P1Click.y))))
                        G.DrawRectangle(Pn1, CSng(System.Math.Min(R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenX(CoordMouse.x))), CSng(System.Math.Min(R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenY(CoordMouse.y))), CSng(Math.Abs(R2S2D.RealToScreenX(CoordMouse.x) - R2S2D.RealToScreenX(CmdExternalData.P1Click.x))), CSng(Math.Abs(R2S2D.RealToScreenY(CoordMouse.y) - R2S2D.RealToScreenY(CmdExternalData.P1Click.y))))
                    End If
                    '----------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(2369)  'Invia punto topo per Distanza
                    '-------------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 3 Then
                        ' In step 3 a dashed line joins P1Click to the cursor, with no
                        ' ControlloDirezione call.
                        Pn1.DashStyle = DashStyle.Dash
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1) : Ang2 = Ang1
                            ThpCAD.AzimutToDirez(Ang1)
                            G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                            If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                            Else
                                G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                            End If
                            ' The distance label uses message 1873.
                            G.DrawString(msgLoader.GetMsg(1873) & " " & NumFormat.MyOutFormat(Math.Sqrt(ptx * ptx + pty * pty), dec_mis), ft, Brushes.Gray, 0, 0)
                            G.ResetTransform()
                        End If
                    End If
                    '------------------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1122), "distpfmis", "distpftaf", "misconf"
                    '------------------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' Step 2 shows the dashed line and, for InfoCursore 1, 4, 5 or 6, its
                        ' length.
                        Pn1.DashStyle = DashStyle.Dash
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1) : Ang2 = Ang1
                            ThpCAD.AzimutToDirez(Ang1)
                            G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                            If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                            Else
                                G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                            End If
                            ' The length is formatted with dec_mis decimals.
                            G.DrawString(msgLoader.GetMsg(1873) & NumFormat.MyOutFormat(Math.Sqrt(ptx * ptx + pty * pty), dec_mis), ft, Brushes.Gray, 0, 0)
                            G.ResetTransform()
                        End If
                    End If
                    '------------------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1123)    ' misura distanza TOP
                    '------------------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' Step 2 shows the dashed first leg from P1Click.
                        Pn1.DashStyle = DashStyle.Dash
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    If rito.CmdIS.VarCmdS = 3 Then
                        Pn1.DashStyle = DashStyle.Dash
                        ' Step 3 redraws the first leg P1Click–P2Click and adds the leg from
                        ' P2Click to the cursor.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CmdExternalData.P2Click.x), R2S2D.RealToScreenY(CmdExternalData.P2Click.y))
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P2Click.x), R2S2D.RealToScreenY(CmdExternalData.P2Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ' The angle is measured at P2Click, from direction P2Click→P1Click to
                            ' direction P2Click→cursor, and wrapped into [0, 2π).
                            ptx = CmdExternalData.P1Click.x - CmdExternalData.P2Click.x
                            pty = CmdExternalData.P1Click.y - CmdExternalData.P2Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1)
                            ptx = CoordMouse.x - CmdExternalData.P2Click.x
                            pty = CoordMouse.y - CmdExternalData.P2Click.y
                            ThpCAD.Azimut(ptx, pty, Ang2)
                            Ang2 = Ang2 - Ang1
                            If Ang2 < 0 Then Ang2 = 2 * Math.PI + Ang2
                            ' AzimutToDirez is applied to Ang1 only after Ang2 has been taken as
                            ' the difference of the raw azimuths.
                            ThpCAD.AzimutToDirez(Ang1)
                            ' ptx and pty now hold the vector from P2Click to the cursor, so
                            ' Raggio is that distance.
                            Raggio = Math.Sqrt(ptx * ptx + pty * pty)
                            ' The clamps work around P2Click here, since the arc is centred on the
                            ' second point.
                            If R2S2D.RealToScreenY(CmdExternalData.P2Click.y + Raggio) < 0 Then Raggio = R2S2D.ScreenToRealY(0) - CmdExternalData.P2Click.y
                            If CmdExternalData.P2Click.y - R2S2D.ScreenToRealY(CSng(R2S2D.vwpFinY)) < Raggio Then Raggio = CmdExternalData.P2Click.y - R2S2D.ScreenToRealY(CSng(R2S2D.vwpFinY))
                            R = Raggio * (R2S2D.FattScreen * 2)
                            If Raggio > CubeOfficeAppCore.var_global.Teta Then
                                ' The arc starts at Ang1, after AzimutToDirez, and sweeps the raw
                                ' difference Ang2.
                                G.DrawArc(Pn1, R2S2D.RealToScreenX(CmdExternalData.P2Click.x - Raggio), R2S2D.RealToScreenY(CmdExternalData.P2Click.y + Raggio), CSng(R), CSng(R), CSng(Ang1 * 180.0 / Math.PI), CSng(Ang2 * 180.0 / Math.PI))
                                ' As in the distance measure, the label is pinned 18 px above
                                ' vwpFinY when it would fall lower.
                                If R2S2D.RealToScreenY(CmdExternalData.P2Click.y + Raggio * Math.Cos(Ang2 / 2)) > R2S2D.vwpFinY - 18 Then
                                    G.DrawString(msgLoader.GetMsg(1890) & " " & NumFormat.MyOutFormat(RadToUAng(Ang2), dec_ang), ft, Brushes.Gray, R2S2D.RealToScreenX(CmdExternalData.P2Click.x + Raggio * Math.Sin(Ang2 / 2)), CSng(R2S2D.vwpFinY - 18))
                                Else
                                    G.DrawString(msgLoader.GetMsg(1890) & " " & NumFormat.MyOutFormat(RadToUAng(Ang2), dec_ang), ft, Brushes.Gray, R2S2D.RealToScreenX(CmdExternalData.P2Click.x + Raggio * Math.Sin(Ang2 / 2)), CSng(R2S2D.RealToScreenY(CmdExternalData.P2Click.y + Raggio * Math.Cos(Ang2 / 2))))
                                End If
                            End If
                        End If
                    End If
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1124)  'Calcola Area TOP
                    '--------------------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 2 Then
                        ' The TOP area preview runs in step 2.
                        Pn1.DashStyle = DashStyle.Dash
                        ' Grey at alpha 64 fills the growing polygon.
                        BrushRect.Color = Color.FromArgb(64, 160, 160, 160)
                        If rito.NumVC >= 2 Then
                            ' This array holds NumVC + 1 points: the committed vertices plus the
                            ' cursor as the last one, so the fill already closes on the live
                            ' position.
                            ReDim Dim4Vertici(rito.NumVC)
                            For mipunty = 1 To rito.NumVC
                                Dim4Vertici(mipunty - 1).X = R2S2D.RealToScreenX(rito.VettCoord(mipunty).x)
                                Dim4Vertici(mipunty - 1).Y = R2S2D.RealToScreenY(rito.VettCoord(mipunty).y)
                            Next
                            ' The cursor goes into the last slot, index NumVC.
                            Dim4Vertici(rito.NumVC).X = R2S2D.RealToScreenX(CoordMouse.x)
                            Dim4Vertici(rito.NumVC).Y = R2S2D.RealToScreenY(CoordMouse.y)
                            ' For example, three stored vertices give a four-point polygon: the
                            ' three vertices plus the cursor.
                            G.FillPolygon(BrushRect, Dim4Vertici)
                            ' DrawLines leaves the outline open between the cursor and the first
                            ' vertex; only the fill closes it.
                            G.DrawLines(Pn1, Dim4Vertici)
                        End If
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' A solid segment in the layer pen also joins P1Click to the cursor.
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If (rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6) AndAlso rito.NumVC >= 2 Then
                            ' Raggio receives the area from AreaPoligono, and x2D, y2D receive the
                            ' label position. The absolute value is shown, so the winding
                            ' direction doesn't affect the label.
                            Raggio = rito.AreaPoligono(rito.NumVC, rito.VettCoord, Ang2, CoordMouse.x, CoordMouse.y, x2D, y2D)
                            ' The label uses message 342 and is drawn at the position AreaPoligono
                            ' returned.
                            G.DrawString(msgLoader.GetMsg(342) & "= " & NumFormat.MyOutFormat(Math.Abs(Raggio), dec_mis), ft, Brushes.Gray, R2S2D.RealToScreenX(x2D), R2S2D.RealToScreenY(y2D))
                        End If
                    End If
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1249) 'Offset Toponimi
                    ' The toponym offset is previewed in step 4.
                    If rito.CmdIS.VarCmdS = 4 Then
                        Pn1.DashStyle = DashStyle.Dash
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        ' DisegnoDinamicoOffSetToponimi receives only the cursor. The dashed line
                        ' drawn before it shows the offset from P1Click.
                        DisegnoDinamicoOffSetToponimi(G, CoordMouse.x, CoordMouse.y)
                    End If
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1049), CubeOfficeAppCore.ClsCmd.GetCmdName(1189), "nuovoallin", "misdistsq", "misinterall", _
                     "nuovalivell", "ptosucont", CubeOfficeAppCore.ClsCmd.GetCmdName(1130)   'mpa, proiett,nuova allineata su retta, dislivello fra 2 o piu contorni, segna piede su contorno, elevazione punto TOPO
                    '-------------------------------------------------------------------------------------------
                    If (rito.CmdIS.VarCmdS = 2) Or ((rito.CmdIS.VarCmdP = "misdistsq") And (rito.CmdIS.VarCmdS = 3)) Or ((rito.CmdIS.VarCmdP = "misinterall") And (rito.CmdIS.VarCmdS = 3)) Or ((rito.CmdIS.VarCmdP = "nuovalivell") And (rito.CmdIS.VarCmdS = 3)) Then
                        ' Most of these commands show the line in step 2 only; misdistsq,
                        ' misinterall and nuovalivell also show it in step 3.
                        Pn1.DashStyle = DashStyle.Dash
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(2037), "nuvsposta", "nuvscala", "dislincostr", "nuvsezpoli"
                    'puntamento     
                    If rito.CmdIS.VarCmdS = 3 Then
                        ' Step 3 of these commands shows the dashed aiming line.
                        Pn1.DashStyle = DashStyle.Dash
                        ' Of these commands, only the polyline section one passes through
                        ' ControlloDirezione.
                        If (mipuntx = 0) And (rito.CmdIS.VarCmdP = "nuvsezpoli") Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                Case "droneruota" 'puntamento     
                    If rito.CmdIS.VarCmdS = 4 Then
                        ' The drone rotation shows its aiming line only in step 4.
                        Pn1.DashStyle = DashStyle.Dash
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                ' The georeferencing and orientation commands draw the pairs collected so far,
                ' then any triangles, then the live line in step 4.
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(2010), CubeOfficeAppCore.ClsCmd.GetCmdName(1262), "rasterradd", "inqlib"
                    'Definizione Punti Georefenziazione o Orientamento                   
                    If rito.NumVC > 0 Then
                        ' Pn becomes a red 8/8 px dashed pen for the pairs, replacing the style
                        ' set up from the layer.
                        Pn.Color = System.Drawing.Color.Red
                        Pn.DashStyle = DashStyle.Custom
                        ReDim ArrayDash(1)
                        ArrayDash(0) = 8.0F
                        ArrayDash(1) = 8.0F
                        Pn.DashPattern = ArrayDash
                        ' cx, cy is the screen image of the relative point of each pair, and cx1,
                        ' cy1 that of the absolute point.
                        Dim cx As Single, cy As Single, cx1 As Single, cy1 As Single
                        If rito.CmdIS.VarCmdS = 4 Then
                            ' In step 4, pairs 1 to NumVC − 1 are drawn; steps 3, 5 and 6 draw all
                            ' NumVC pairs. Each pair links the relative point to the absolute one.
                            ' The number is drawn beside the relative end and an orange dot marks
                            ' the absolute end.
                            For mipunty = 1 To rito.NumVC - 1
                                ' Pair k reads CoordRelX(k), CoordRelY(k), CoordAssX(k) and
                                ' CoordAssY(k).
                                cx = R2S2D.RealToScreenX(rito.CoordRelX(mipunty))
                                cy = R2S2D.RealToScreenY(rito.CoordRelY(mipunty))
                                cx1 = R2S2D.RealToScreenX(rito.CoordAssX(mipunty))
                                cy1 = R2S2D.RealToScreenY(rito.CoordAssY(mipunty))
                                ' A pair for which DrawClipLine returns False is skipped entirely,
                                ' including its number and its dot.
                                If (fCAD.DrawClipLine(cx, cy, cx1, cy1)) Then
                                    G.DrawLine(Pn, cx, cy, cx1, cy1)  'raggio
                                    ' The pair number is drawn 5 px right of and 2 px below the
                                    ' relative end.
                                    G.DrawString(mipunty.ToString.Trim, ft, Brushes.Red, cx + 5, cy + 2)
                                    ' The 6 px dot is centred on the absolute end by the −3
                                    ' offsets.
                                    G.FillEllipse(Brushes.Orange, cx1 - 3, cy1 - 3, 6, 6)
                                End If
                            Next
                        ElseIf (rito.CmdIS.VarCmdS = 3) Or (rito.CmdIS.VarCmdS = 5) Or (rito.CmdIS.VarCmdS = 6) Then
                            ' Steps 3, 5 and 6 include the last pair, NumVC.
                            For mipunty = 1 To rito.NumVC
                                cx = R2S2D.RealToScreenX(rito.CoordRelX(mipunty))
                                cy = R2S2D.RealToScreenY(rito.CoordRelY(mipunty))
                                cx1 = R2S2D.RealToScreenX(rito.CoordAssX(mipunty))
                                cy1 = R2S2D.RealToScreenY(rito.CoordAssY(mipunty))
                                If (fCAD.DrawClipLine(cx, cy, cx1, cy1)) Then
                                    G.DrawLine(Pn, cx, cy, cx1, cy1)
                                    G.DrawString(mipunty.ToString.Trim, ft, Brushes.Red, cx + 5, cy + 2)
                                    G.FillEllipse(Brushes.Orange, cx1 - 3, cy1 - 3, 6, 6)
                                End If
                            Next
                        End If
                        ' Triangles are drawn whenever NZTri is above 0, whatever the step.
                        If rito.NZTri > 0 Then
                            ' Three slots, one per triangle corner, reused for every triangle.
                            ReDim Dim4Vertici(2)
                            Pn.Color = System.Drawing.Color.Blue
                            Pn.DashStyle = DashStyle.Solid
                            ' Pn is widened to 2 px for the triangles only; it isn't used again
                            ' before it is disposed.
                            Pn.Width = 2
                            For mipunty = 1 To rito.NZTri
                                ' Triangle k uses VettCoord(3k − 2), VettCoord(3k − 1) and
                                ' VettCoord(3k), so VettCoord must hold 3·NZTri points. For
                                ' example, triangle 2 uses points 4, 5 and 6.
                                Dim4Vertici(0).X = R2S2D.RealToScreenX(rito.VettCoord(mipunty * 3 - 2).x)
                                Dim4Vertici(0).Y = R2S2D.RealToScreenY(rito.VettCoord(mipunty * 3 - 2).y)
                                Dim4Vertici(1).X = R2S2D.RealToScreenX(rito.VettCoord(mipunty * 3 - 1).x)
                                Dim4Vertici(1).Y = R2S2D.RealToScreenY(rito.VettCoord(mipunty * 3 - 1).y)
                                Dim4Vertici(2).X = R2S2D.RealToScreenX(rito.VettCoord(mipunty * 3).x)
                                Dim4Vertici(2).Y = R2S2D.RealToScreenY(rito.VettCoord(mipunty * 3).y)
                                ' Each triangle is outlined in blue at the 2 px width set above.
                                G.DrawPolygon(Pn, Dim4Vertici)
                                ' The triangle's number is placed at the average of its three
                                ' screen corners.
                                G.DrawString("(" & mipunty.ToString.Trim & ")", ft, Brushes.Blue, CSng((Dim4Vertici(0).X + Dim4Vertici(1).X + Dim4Vertici(2).X) / 3), CSng((Dim4Vertici(0).Y + Dim4Vertici(1).Y + Dim4Vertici(2).Y) / 3))
                            Next
                        End If
                    End If
                    ' Step 4 adds the dashed line from P1Click to the cursor.
                    If rito.CmdIS.VarCmdS = 4 Then  ' raggio
                        Pn1.DashStyle = DashStyle.Dash
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                ' Georeferencing a point cloud marks every relative point with a target image as
                ' well.
                Case "nuvgeoref" 'Definizione Punti Georefenziazione 
                    If rito.NumVC > 0 Then
                        Pn.Color = System.Drawing.Color.Red
                        Pn.DashStyle = DashStyle.Custom
                        ReDim ArrayDash(1)
                        ArrayDash(0) = 8.0F
                        ArrayDash(1) = 8.0F
                        Pn.DashPattern = ArrayDash
                        Dim cx As Single, cy As Single, cx1 As Single, cy1 As Single
                        ' Here step 3 draws pairs 1 to NumVC − 1 and step 2 draws all of them,
                        ' unlike the Case above.
                        If rito.CmdIS.VarCmdS = 3 Then
                            For mipunty = 1 To rito.NumVC - 1
                                cx = R2S2D.RealToScreenX(rito.CoordRelX(mipunty))
                                cy = R2S2D.RealToScreenY(rito.CoordRelY(mipunty))
                                cx1 = R2S2D.RealToScreenX(rito.CoordAssX(mipunty))
                                cy1 = R2S2D.RealToScreenY(rito.CoordAssY(mipunty))
                                If (fCAD.DrawClipLine(cx, cy, cx1, cy1)) Then
                                    G.DrawLine(Pn, cx, cy, cx1, cy1)
                                    G.DrawString(mipunty.ToString.Trim, ft, Brushes.Red, cx + 5, cy + 2)
                                    G.FillEllipse(Brushes.Orange, cx1 - 3, cy1 - 3, 6, 6)
                                End If
                                ' The target image is drawn for every pair, even when the clipping
                                ' test above skips the line.
                                G.DrawImage(My.Resources.targhet, cx - 8, cy - 8)
                            Next
                        ElseIf (rito.CmdIS.VarCmdS = 2) Then
                            For mipunty = 1 To rito.NumVC
                                cx = R2S2D.RealToScreenX(rito.CoordRelX(mipunty))
                                cy = R2S2D.RealToScreenY(rito.CoordRelY(mipunty))
                                cx1 = R2S2D.RealToScreenX(rito.CoordAssX(mipunty))
                                cy1 = R2S2D.RealToScreenY(rito.CoordAssY(mipunty))
                                If (fCAD.DrawClipLine(cx, cy, cx1, cy1)) Then
                                    G.DrawLine(Pn, cx, cy, cx1, cy1)
                                    G.DrawString(mipunty.ToString.Trim, ft, Brushes.Red, cx + 5, cy + 2)
                                    G.FillEllipse(Brushes.Orange, cx1 - 3, cy1 - 3, 6, 6)
                                End If
                                ' The image's top-left corner is placed 8 px left of and above the
                                ' relative point.
                                G.DrawImage(My.Resources.targhet, cx - 8, cy - 8)
                            Next
                        End If
                    End If
                    ' Step 3 adds the dashed line from P1Click to the cursor.
                    If rito.CmdIS.VarCmdS = 3 Then  ' raggio
                        Pn1.DashStyle = DashStyle.Dash
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    '-------------------------------------------------------------------------------------------
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(2013)  'cambio di sistema solidale
                    ' Both the stored vertices and the live segment are dashed in this command.
                    Pn1.DashStyle = DashStyle.Dash
                    If rito.NumVC >= 2 Then
                        ReDim Dim4Vertici(rito.NumVC - 1)
                        For mipunty = 1 To rito.NumVC
                            Dim4Vertici(mipunty - 1).X = R2S2D.RealToScreenX(rito.VettCoord(mipunty).x)
                            Dim4Vertici(mipunty - 1).Y = R2S2D.RealToScreenY(rito.VettCoord(mipunty).y)
                        Next
                        ' The stored vertices are joined in order without closing.
                        G.DrawLines(Pn1, Dim4Vertici)
                    End If
                    If rito.CmdIS.VarCmdS = 3 Then
                        ' The live segment runs from P1Click to the cursor in step 3.
                        G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                    End If
                    '-------------------------------------------------------------------------------------
                Case "dissez"   'Sezione in un punto
                    '---------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS = 5 Then
                        ' The section in a point previews in step 5, with P1Click as the
                        ' reference.
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The section line is drawn with the layer pen.
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1) : Ang2 = Ang1
                            ThpCAD.AzimutToDirez(Ang1)
                            G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                            If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                            Else
                                G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                            End If
                            ' The length label sits 3 px below the line's midpoint, as in the
                            ' distance measure.
                            G.DrawString(msgLoader.GetMsg(1873) & " " & NumFormat.MyOutFormat(Math.Sqrt(ptx * ptx + pty * pty), dec_mis), ft, Brushes.Gray, 0, 3)
                            G.ResetTransform()
                            Pn1.DashStyle = DashStyle.Dash
                            ' From here the reference line, arc and angle label are built as in
                            ' the distance measure.
                            Raggio = Math.Sqrt(ptx * ptx + pty * pty)
                            If R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio) < 0 Then Raggio = R2S2D.ScreenToRealY(0) - CmdExternalData.P1Click.y
                            If CmdExternalData.P1Click.y - R2S2D.ScreenToRealY(CSng(R2S2D.vwpFinY)) < Raggio Then Raggio = CmdExternalData.P1Click.y - R2S2D.ScreenToRealY(CSng(R2S2D.vwpFinY))
                            R = Raggio * (R2S2D.FattScreen * 2)
                            If Raggio > CubeOfficeAppCore.var_global.Teta Then
                                G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio))
                                G.DrawArc(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x - Raggio), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio), CSng(R), CSng(R), 270, CSng((Ang2 * 180.0 / Math.PI)))
                                If R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio * Math.Cos(Ang2 / 2)) > R2S2D.vwpFinY - 18 Then
                                    G.DrawString(msgLoader.GetMsg(1890) & " " & NumFormat.MyOutFormat(RadToUAng(Ang2), dec_ang), ft, Brushes.Gray, R2S2D.RealToScreenX(CmdExternalData.P1Click.x + Raggio * Math.Sin(Ang2 / 2)), CSng(R2S2D.vwpFinY - 18))
                                Else
                                    G.DrawString(msgLoader.GetMsg(1890) & " " & NumFormat.MyOutFormat(RadToUAng(Ang2), dec_ang), ft, Brushes.Gray, R2S2D.RealToScreenX(CmdExternalData.P1Click.x + Raggio * Math.Sin(Ang2 / 2)), CSng(R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio * Math.Cos(Ang2 / 2))))
                                End If
                            End If
                        End If
                    End If
                Case "dissezmul", "disprof"   'Sezione in tutto il profilo
                    '--------------------------------------------------------------------------------------------------------
                    If rito.NumVC >= 2 Then
                        ' The committed profile vertices fill slots 0 to NumVC − 1.
                        ReDim Dim4Vertici(rito.NumVC - 1)
                        For mipunty = 1 To rito.NumVC
                            Dim4Vertici(mipunty - 1).X = R2S2D.RealToScreenX(rito.VettCoord(mipunty).x)
                            Dim4Vertici(mipunty - 1).Y = R2S2D.RealToScreenY(rito.VettCoord(mipunty).y)
                        Next
                        ' The profile so far is drawn with the layer pen.
                        G.DrawLines(Pn, Dim4Vertici)
                    End If
                    If rito.CmdIS.VarCmdS = 5 Then
                        If mipuntx = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, mipuntx)
                        ' The live segment from P1Click to the cursor is drawn in step 5.
                        G.DrawLine(Pn, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CoordMouse.x), R2S2D.RealToScreenY(CoordMouse.y))
                        If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                            ptx = CoordMouse.x - CmdExternalData.P1Click.x
                            pty = CoordMouse.y - CmdExternalData.P1Click.y
                            ThpCAD.Azimut(ptx, pty, Ang1) : Ang2 = Ang1
                            ThpCAD.AzimutToDirez(Ang1)
                            G.TranslateTransform(R2S2D.RealToScreenX(CmdExternalData.P1Click.x + ptx / 2.0), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + pty / 2.0))
                            If Ang1 >= (Math.PI / 2.0) And Ang1 <= (Math.PI * 3.0 / 2.0) Then
                                G.RotateTransform(CSng((Ang1 - (Math.PI)) * 180.0 / Math.PI))
                            Else
                                G.RotateTransform(CSng((Ang1) * 180.0 / Math.PI))
                            End If
                            ' This label has no 3 px offset, unlike the single-point section.
                            G.DrawString(msgLoader.GetMsg(1873) & " " & NumFormat.MyOutFormat(Math.Sqrt(ptx * ptx + pty * pty), dec_mis), ft, Brushes.Gray, 0, 0)
                            G.ResetTransform()
                            Pn1.DashStyle = DashStyle.Dash
                            Raggio = Math.Sqrt(ptx * ptx + pty * pty)
                            If R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio) < 0 Then Raggio = R2S2D.ScreenToRealY(0) - CmdExternalData.P1Click.y
                            If CmdExternalData.P1Click.y - R2S2D.ScreenToRealY(CSng(R2S2D.vwpFinY)) < Raggio Then Raggio = CmdExternalData.P1Click.y - R2S2D.ScreenToRealY(CSng(R2S2D.vwpFinY))
                            R = Raggio * (R2S2D.FattScreen * 2)
                            If Raggio > CubeOfficeAppCore.var_global.Teta Then
                                G.DrawLine(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio))
                                G.DrawArc(Pn1, R2S2D.RealToScreenX(CmdExternalData.P1Click.x - Raggio), R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio), CSng(R), CSng(R), 270, CSng((Ang2 * 180.0 / Math.PI)))
                                If R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio * Math.Cos(Ang2 / 2)) > R2S2D.vwpFinY - 18 Then
                                    G.DrawString(msgLoader.GetMsg(1890) & " " & NumFormat.MyOutFormat(RadToUAng(Ang2), dec_ang), ft, Brushes.Gray, R2S2D.RealToScreenX(CmdExternalData.P1Click.x + Raggio * Math.Sin(Ang2 / 2)), CSng(R2S2D.vwpFinY - 18))
                                Else
                                    G.DrawString(msgLoader.GetMsg(1890) & " " & NumFormat.MyOutFormat(RadToUAng(Ang2), dec_ang), ft, Brushes.Gray, R2S2D.RealToScreenX(CmdExternalData.P1Click.x + Raggio * Math.Sin(Ang2 / 2)), CSng(R2S2D.RealToScreenY(CmdExternalData.P1Click.y + Raggio * Math.Cos(Ang2 / 2))))
                                End If
                            End If
                        End If
                    End If
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1306), CubeOfficeAppCore.ClsCmd.GetCmdName(1307), CubeOfficeAppCore.ClsCmd.GetCmdName(1308), CubeOfficeAppCore.ClsCmd.GetCmdName(1309), _
                         CubeOfficeAppCore.ClsCmd.GetCmdName(1310), CubeOfficeAppCore.ClsCmd.GetCmdName(1345), CubeOfficeAppCore.ClsCmd.GetCmdName(1346), CubeOfficeAppCore.ClsCmd.GetCmdName(1347), CubeOfficeAppCore.ClsCmd.GetCmdName(1348), CubeOfficeAppCore.ClsCmd.GetCmdName(1349)  'Elementi da disegnare GPS e TOP
                    '----------------------------------------------------------------------------------------------------------
                    If rito.CmdIS.VarCmdS > 1 Then
                        ' Blue dots mark VettCoord(1) to VettCoord(NumVC) in every step after the
                        ' first.
                        For mipunty = 1 To rito.NumVC
                            ' In every step after the first, each stored vertex gets a 10 px blue
                            ' dot.
                            G.FillEllipse(Brushes.Blue, R2S2D.RealToScreenX(rito.VettCoord(mipunty).x) - 5, R2S2D.RealToScreenY(rito.VettCoord(mipunty).y) - 5, 10, 10)
                        Next
                    End If
                    ' Steps 10, 11 and 12 also mark P1Click.
                    If rito.CmdIS.VarCmdS = 10 Or rito.CmdIS.VarCmdS = 11 Or rito.CmdIS.VarCmdS = 12 Then  'Nuovo Punto con tracciante
                        ' Steps 10–12 mark P1Click with a 12 px coral dot.
                        G.FillEllipse(Brushes.Coral, R2S2D.RealToScreenX(CmdExternalData.P1Click.x) - 6, R2S2D.RealToScreenY(CmdExternalData.P1Click.y) - 6, 12, 12)
                    End If
                Case CubeOfficeAppCore.ClsCmd.GetCmdName(1103) 'Muovi Punta
                    If rito.CmdIS.VarCmdS = 1 Then
                        ' In step 1 the full-size pickbox is drawn.
                        G.DrawRectangle(System.Drawing.Pens.Gray, e.X - rito.dim_sa, e.Y - rito.dim_sa, CInt(rito.dim_sa * 2), CInt(rito.dim_sa * 2))
                    End If
            End Select
        Catch ex As OverflowException
            ' An overflow, such as converting a huge coordinate to screen units, ends the handler
            ' at once. The temp buffer is not copied to the control for this move.
            Exit Sub
        Catch ex As Exception
            ' Any other exception shows the error box and then carries on, so the buffer copy and
            ' the 3D redraw below still happen.
            MessageBox.Show(msgLoader.GetMsg(1894) & vbCrLf & ex.Message, msgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
        ' Everything above was drawn into the temp buffer; this single copy is what puts it on the
        ' control.
        If Not (GBuffers.BufferBitmapTemp Is Nothing) Then
            ' This copy puts the crosshair, highlights, snap symbol and preview on the control in
            ' one step, rather than drawing each piece there.
            Using gPic As Graphics = PicCADPianta.CreateGraphics
                gPic.DrawImage(GBuffers.BufferBitmapTemp, 0, 0)
            End Using
        End If
        'disegna Finestra di Zoom
        If CubeOfficeAppCore.var_global.FinestraZoom Then FinestraDiZoom(e.X, e.Y)
        ' These are disposed on the normal path; the early exits above dispose the same objects
        ' themselves.
        Pn.Dispose()
        ' The shared system pens and brushes used above are not disposed; only the five objects
        ' created in this handler are.
        Pn1.Dispose()
        Pn2.Dispose()
        ft.Dispose()
        BrushRect.Dispose()
        ' Focus goes back to the drawing surface unless the command line has it, so the keys the
        ' user types there are not taken away.
        If Not rito.RigaComando.Focused Then
            ' Focus is handed back on every move, so keyboard input goes to the drawing surface
            ' unless the command line is being typed in.
            PicCADPianta.Focus()
        End If
        ' The 3D window is redrawn after every move so its cursor, set above, stays in step with
        ' the 2D view.
        If Not IsNothing(rito.mCAD3DWindow) Then rito.mCAD3DWindow.ExternalForcedRedraw()
    End Sub

End Class

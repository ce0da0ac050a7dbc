' Handles every mouse move over the 3D drawing surface PicCAD3D. Orbit and dynamic pan are handled
' first: each updates the view angles or the visible window from the drag, redraws, and ends the
' handler. Otherwise the cursor pixel is turned into a 3D position PosFine at the working
' elevation. PosFine may be snapped to the nearest topographic point or entity. It then drives a
' crosshair, hover highlights and the live preview of the active command, all painted into the
' off-screen buffer GBuffers.BufferGraphicTemp. The preview is chosen by the command name
' rito.CmdIS.VarCmdP and its step rito.CmdIS.VarCmdS, and reads the clicked points in
' CmdExternalData and the point lists held in rito. The buffer is then copied onto the picture
' box, and the coordinate label in rito.LblCoord is refreshed from the same position.
Imports CubeDoc
Imports CubeOfficeAppCore
Imports AppShared
Imports AppSharedCS

Partial Public Class frm_CAD3D
    Inherits AppSharedCS.STX_ControlBehavior_Form

    ' Cursors and image loaded once from the resources and reused on every move.
    Private mCursoreOrbita3D As Cursor
    ''' <summary>
    ''' Created from the resource bytes the first time the cursor is outside the axis-icon corner,
    ''' then reused. mCursoreOrbita3D is filled the same way, but only for moves inside that corner.
    ''' </summary>
    Private mCursoreSelNorm3D As Cursor
    ''' <summary>
    ''' Stays Nothing until the "nuvgeoref" preview first draws its target markers. It is loaded
    ''' from resources at that point and reused for every later marker and move.
    ''' </summary>
    Private mImmagineTarghet3D As Bitmap

    ''' <summary>
    ''' Steps run in a fixed order. The cursor shape, the stopped-mouse redraw and the key-flag
    ''' reset happen on every move. Orbit or pan then ends the handler early. The refresh check,
    ''' snapping, highlights and previews follow, but only while btnSelezione3D is checked. The
    ''' final blit, zoom window and focus run whenever the refresh check passed.
    ''' </summary>
    Private Sub PicCAD3D_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCAD3D.MouseMove

        ' Index returned by the three hover searches in turn: topographic point, entity, contour.
        ' A value above 0 means something was found. Each later search runs only when the earlier
        ' one did not return a positive index.
        Dim Vert As Integer
        ' Sub-index filled by the entity and contour searches. The entity one is passed on to
        ' CoordByOsnap3D to pick the snap location on that entity.
        Dim Fac As Integer
        ' Cursor position in real 3D coordinates. It is first computed from the mouse at the
        ' working elevation, may be replaced by a snapped point, and is the moving end of every
        ' preview drawn below.
        Dim PosFine As CubeDoc.Types.co3d
        ' Snap code, 0 by default. It is 2 for a snapped topographic point, or whatever
        ' CoordByOsnap3D returns for an entity. Any value above 0 draws the snap symbol and skips
        ' every ControlloDirezione call further down.
        Dim Cod As Short
        ' Scratch values. First they hold the plane coefficients for the Z readout; later they
        ' hold the projected screen deltas of a measured segment, which are fed to ThpCAD.Azimut.
        Dim a As Double, b As Double
        ' Receives the plane's constant term. In the measurement labels it then receives the angle
        ' from ThpCAD.Azimut, converted in place by ThpCAD.AzimutToDirez.
        Dim c As Double

        ' Ottiene la lista dei Punti Topografici.
        Dim CD As CubeDoc.CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument
        ' The four collections are taken from the active document on every move, so highlighting,
        ' snapping and grip colours below always use the current drawing.
        Dim ElencoLayer As CubeDoc.CubeLayers = CD.GetLayers
        Dim ElencoPuntiTopo As CubeDoc.CubePuntiTopo = CD.GetPuntiTopo
        Dim ElencoContorni As CubeDoc.CubeContorni = CD.GetContorni
        Dim ElencoEntDisPianta As CubeDoc.CubeEntDisPianta = CD.GetEntDisPianta

        '***
        If Not rito.Orbita3D And Not rito.PanDin Then
            ' The orbit cursor shows only when the axis icon is on and the mouse is in the
            ' top-right 100 by 100 pixel corner. With FinX3D = 800, the point (750, 40) gets the
            ' orbit cursor and (650, 40) the selection cursor. Neither is changed while orbit or
            ' pan is running.
            If rito.IconaAssi = True And e.X > rito.FinX3D - 100 And e.Y < 100 Then
                ' The Cursor is built through a MemoryStream over the resource bytes only when the
                ' cached field is still Nothing, so later moves do no resource work.
                If mCursoreOrbita3D Is Nothing Then mCursoreOrbita3D = New Cursor(New System.IO.MemoryStream(My.Resources.Resources.orbita))
                PicCAD3D.Cursor = mCursoreOrbita3D
            Else
                If mCursoreSelNorm3D Is Nothing Then mCursoreSelNorm3D = New Cursor(New System.IO.MemoryStream(My.Resources.Resources.sel_norm))
                PicCAD3D.Cursor = mCursoreSelNorm3D
            End If
        End If
        '***

        '-------------------------------------------------------------------------------
        ' Modifica per la rigenerazione immediate del disegno delle entites 6/5/2013
        If MouseStop = True And (Math.Abs(R2S3D.RealToScreenX3D(WZCenterX) - e.X) > 20.0F Or Math.Abs(R2S3D.RealToScreenY3D(WZCenterY) - e.Y) > 20.0F) Then
            ' The check above redraws once the cursor leaves a 20 pixel band around the projected
            ' WZCenterX/WZCenterY on either axis. With the centre at screen (400, 300), a move to
            ' (425, 305) gives 25 > 20 on X and triggers it. Clearing MouseStop first makes this
            ' happen once per departure rather than on every later move.
            MouseStop = False
            DisegnaGrafica3D(Nothing, False, False)
        End If
        '-------------------------------------------------------------------------------

        rito.ShiftPress = False
        ' Both key flags are cleared on every move, so a True value seen afterwards must have been
        ' set after this move.
        rito.CtrlPress = False

        ' AZZERAMENTO INTELLISENSE LIST
        rito.ContIntelliList = 0

        '***gestione passaggio tra modalità normale a rotazione [view-cube]
        If rito.Orbita3D Then
            ' While orbiting, the cursor wraps around the picture edges so the rotation keeps
            ' going instead of stopping at the border. On reaching an edge, PZoom shifts by the
            ' full width or height and the cursor jumps to the opposite side. With FinX3D = 800
            ' and PZoom.x = 300, reaching x = 800 sets PZoom.x to -500 and moves the cursor to x =
            ' 1. The offset e.X - PZoom.x then goes from 500 to 501, almost seamless.
            If e.X >= rito.FinX3D Then
                rito.PZoom.x = rito.PZoom.x - rito.FinX3D
                System.Windows.Forms.Cursor.Position = PicCAD3D.PointToScreen(New Point(1, e.Y))
                ' Nothing is redrawn on a wrap step; the rotation is left to the next move event,
                ' which arrives with the new cursor position.
                Exit Sub
            ElseIf e.X <= 0 Then
                rito.PZoom.x = rito.FinX3D + rito.PZoom.x
                System.Windows.Forms.Cursor.Position = PicCAD3D.PointToScreen(New Point(rito.FinX3D - 1, e.Y))
                Exit Sub
            ElseIf e.Y >= rito.FinY3D Then
                ' The bottom and top edges wrap the same way on the vertical axis, using FinY3D.
                rito.PZoom.y = rito.PZoom.y - rito.FinY3D
                System.Windows.Forms.Cursor.Position = PicCAD3D.PointToScreen(New Point(e.X, 1))
                Exit Sub
            ElseIf e.Y <= 0 Then
                rito.PZoom.y = rito.FinY3D + rito.PZoom.y
                System.Windows.Forms.Cursor.Position = PicCAD3D.PointToScreen(New Point(e.X, rito.FinY3D - 1))
                Exit Sub
            Else

                ' The angle is rebuilt from AngOrizMem, saved at drag start, plus the total drag
                ' since PZoom at 0.8 units per pixel. Because it is not accumulated move by move,
                ' rounding does not build up. With AngOrizMem = 100, PZoom.x = 300 and e.X = 350:
                ' (300 - 350) * 0.8 = -40, giving 140. Convert.ToInt16 rounds to the nearest whole
                ' value.
                R2S3D.AngOriz = R2S3D.AngOrizMem - Convert.ToInt16((rito.PZoom.x - e.X) * 0.8)
                ' Moving the mouse below PZoom.y makes the bracket negative and so raises the
                ' vertical angle; moving above lowers it.
                R2S3D.AngVert = R2S3D.AngVertMem - Convert.ToInt16((rito.PZoom.y - e.Y) * 0.8)

                ' Angles are in gradians, since the sine and cosine below use 200 units per pi.
                ' The vertical angle is kept between 0 and 200, a half turn. The horizontal angle
                ' is kept between -400 and 400, one full turn either way.
                If R2S3D.AngVert <= 0 Then R2S3D.AngVert = 0
                If R2S3D.AngVert >= 200 Then R2S3D.AngVert = 200

                If R2S3D.AngOriz <= -400 Then R2S3D.AngOriz = -400
                If R2S3D.AngOriz >= 400 Then R2S3D.AngOriz = 400

                ' Redraw with the new angles. The Exit Sub that follows skips snapping, highlights
                ' and previews for the whole orbit drag.
                DisegnaGrafica3D(Nothing, True, False)

            End If

            Exit Sub
        End If
        '***

        '***pan dinamico
        If rito.PanDin Then

            ' The window saved at drag start (minX_din to maxY_din) is shifted by the drag
            ' distance, converted from pixels to real units through FattScreen3D. Moving 50 px
            ' right with FattScreen3D = 2 lowers MinX3D and MaxX3D by 25. The Y bounds use the
            ' opposite sign because screen Y grows downward: moving 50 px down raises both by 25.
            R2S3D.MinX3D = rito.minX_din - (e.X - rito.PZoom.x) / R2S3D.FattScreen3D
            R2S3D.MaxX3D = rito.maxX_din - (e.X - rito.PZoom.x) / R2S3D.FattScreen3D
            R2S3D.MinY3D = rito.minY_din + (e.Y - rito.PZoom.y) / R2S3D.FattScreen3D
            R2S3D.MaxY3D = rito.maxY_din + (e.Y - rito.PZoom.y) / R2S3D.FattScreen3D

            DisegnaGrafica3D(Nothing, True, False)

            ' Pan, like orbit, ends the move after the redraw, without snapping or previews.
            Exit Sub
        End If
        '***

        Dim f As New Font("Arial", rito.DimFontTB, FontStyle.Regular)
        ' All three pens start gray. gr is recoloured and restyled many times below (tooltip,
        ' crosshair, contour styles), which is why it is reset before the command previews.
        Dim gr As Pen = New Pen(Color.Gray)
        ' Takes the grabbed object's or its layer's colour in the no-command branch before the
        ' grip lines are drawn.
        Dim blu As Pen = New Pen(Color.Gray)
        ' Used for the dashed edit lines; only its dash style is ever changed, its colour stays
        ' gray.
        Dim viola As Pen = New Pen(Color.Gray)
        Dim vett() As Point
        ' Starts as opaque red. Its colour is replaced before each fill it is used for: selection
        ' box, zoom box, distance polygon.
        Dim br As SolidBrush = New SolidBrush(System.Drawing.Color.FromArgb(255, 250, 0, 0))
        ' The two label parts are joined at the end: X and Y first, then Z prefixed by " ; ", each
        ' passed through ModUniMeasure.StringFromMeterToLocalUnit.
        Dim strUNITA_CS_print As String
        Dim strUNITA_SC_print As String
        Dim dimCrocino As Integer
        ' Crosshair half-size in pixels, derived from the larger side of the picture and the user
        ' percentage rito.DimCursore. A 1000 by 600 picture with DimCursore = 5 gives 1000 * 0.7 *
        ' 5 / 100 = 35.
        dimCrocino = CInt(Math.Max(PicCAD3D.Width, PicCAD3D.Height) * 0.7 * rito.DimCursore / 100)

        gr.Width = 1.0!

        Dim x1 As Double
        Dim cx1 As Double
        Dim y1 As Double
        Dim cy1 As Double
        ' Sine and cosine of the two view angles in gradians. AngOriz = 100 gives pi/2, so x1 = 1
        ' and cx1 = 0. These four values are passed unchanged to every From2Dto3D and
        ' From3Dto2DX/Y call below.
        x1 = Math.Sin(R2S3D.AngOriz * Math.PI / 200.0#)
        cx1 = Math.Cos(R2S3D.AngOriz * Math.PI / 200.0#)
        y1 = Math.Sin(R2S3D.AngVert * Math.PI / 200.0#)
        cy1 = Math.Cos(R2S3D.AngVert * Math.PI / 200.0#)

        '/////////////////////////////////////////////////////////////////////////////////////////////////////
        'rigenero la grafica se richiesto dall'utente se l'opzione è abilitata da proprietá Real-Time Display
        If RefreshScreen() = False Then
            ' When RefreshScreen returns False the move ends here. The five GDI objects created
            ' above are disposed on this path too, as on every other exit.
            f.Dispose()
            br.Dispose()
            gr.Dispose()
            blu.Dispose()
            viola.Dispose()
            Exit Sub
        End If
        '/////////////////////////////////////////////////////////////////////////////////////////////////////

        '***snap cursore
        From2Dto3D(R2S3D.DistPtoVis, x1, y1, cx1, cy1, R2S3D.ScreenToRealX3D(e.X), R2S3D.ScreenToRealY3D(e.Y), rito.Elevazione, PosFine.x, PosFine.y, PosFine.z)

        ' PosFine now holds the mouse position mapped by From2Dto3D onto the working elevation
        ' rito.Elevazione. Everything from here to the final blit runs only with the selection
        ' button checked; otherwise the buffer is copied to the screen as it is.
        If btnSelezione3D.Checked Then

            '***status bar info pos. cursore
            If CubeOfficeAppCore.var_global.SistCat = True Then 'centimetrico
                ' The coordinate strings use PosFine before any snapping, so the label shows the
                ' raw cursor position; only the plane Z readout further down replaces the Z part.
                ' The two branches differ only in the message ids used as prefixes. Values are
                ' formatted with var_global.dec_coord decimals.
                strUNITA_CS_print = MsgLoader.GetMsg(1881) + " " + NumFormat.MyOutFormat(PosFine.x, CubeOfficeAppCore.var_global.dec_coord, 0) + " ; " + MsgLoader.GetMsg(1882) + " " + NumFormat.MyOutFormat(PosFine.y, CubeOfficeAppCore.var_global.dec_coord, 0) 'Cm.2d si chiama x=,Cm.2d si chiama y=
                strUNITA_SC_print = " ; " + MsgLoader.GetMsg(1883) + " " + NumFormat.MyOutFormat(PosFine.z, CubeOfficeAppCore.var_global.dec_coord, 0)
            Else
                strUNITA_CS_print = MsgLoader.GetMsg(1884) + " " + NumFormat.MyOutFormat(PosFine.x, CubeOfficeAppCore.var_global.dec_coord, 0) + " ; " + MsgLoader.GetMsg(1885) + " " + NumFormat.MyOutFormat(PosFine.y, CubeOfficeAppCore.var_global.dec_coord, 0) 'IntExt x=,IntExt y=
                strUNITA_SC_print = " ; " + MsgLoader.GetMsg(1886) + " " + NumFormat.MyOutFormat(PosFine.z, CubeOfficeAppCore.var_global.dec_coord, 0) ',IntExt quota z=
            End If

            Dim Vis3D As CubeOfficeAppCore.Graf3D

            'visualizza testo cursore:
            If rito.InfoCursore = 3 Or rito.InfoCursore = 4 Or rito.InfoCursore = 6 Or rito.InfoCursore = 7 Then
                ' The instruction tooltip is drawn for InfoCursore values 3, 4, 6 or 7. No box is
                ' drawn when the instruction text equals message 124.
                If rito.LblIstruz.Text <> MsgLoader.GetMsg(124) Then 'Quadratura
                    Dim brush As New SolidBrush(Color.FromArgb(200, 128, 128, 128))
                    gr.Color = Color.LightGray
                    gr.Width = 1.0!

                    ' The 3 extra pixels cover the text's left inset: the box starts 10 px from
                    ' the cursor and the text 13 px, 1 px lower.
                    Dim dimensione As SizeF = GBuffers.BufferGraphicTemp.MeasureString(rito.LblIstruz.Text, f)
                    dimensione.Width += 3

                    If CubeOfficeAppCore.var_global.TabletMode = False Then
                        ' The tooltip flips to the left of the cursor when it would cross the
                        ' right edge. With FinX3D = 800, e.X = 750 and a 100 px wide box, 750 + 10
                        ' + 100 = 860 > 800. The box is then drawn from x = 640 and the text from
                        ' 643.
                        If e.X + 10 + dimensione.Width > rito.FinX3D Then
                            GBuffers.BufferGraphicTemp.FillRectangle(brush, e.X - dimensione.Width - 10, e.Y + 10, dimensione.Width, dimensione.Height)
                            GBuffers.BufferGraphicTemp.DrawRectangle(gr, e.X - dimensione.Width - 10, e.Y + 10, dimensione.Width, dimensione.Height)
                            GBuffers.BufferGraphicTemp.DrawString(rito.LblIstruz.Text, f, Brushes.White, e.X - dimensione.Width - 7, e.Y + 11)
                        Else
                            GBuffers.BufferGraphicTemp.FillRectangle(brush, e.X + 10, e.Y + 10, dimensione.Width, dimensione.Height)
                            GBuffers.BufferGraphicTemp.DrawRectangle(gr, e.X + 10, e.Y + 10, dimensione.Width, dimensione.Height)
                            GBuffers.BufferGraphicTemp.DrawString(rito.LblIstruz.Text, f, Brushes.White, e.X + 13, e.Y + 11)
                        End If
                    Else 'tablet mode
                        ' In tablet mode the tooltip does not follow the cursor. It sits 10 px
                        ' from the left edge and 26 * rito.FD_IntGPS from the top.
                        GBuffers.BufferGraphicTemp.FillRectangle(brush, 10, 26 * rito.FD_IntGPS, dimensione.Width, dimensione.Height)
                        GBuffers.BufferGraphicTemp.DrawRectangle(gr, 10, 26 * rito.FD_IntGPS, dimensione.Width, dimensione.Height)
                        GBuffers.BufferGraphicTemp.DrawString(rito.LblIstruz.Text, f, Brushes.White, 13, 26 * rito.FD_IntGPS)
                    End If
                    ' The translucent brush is local to the tooltip block and is released here.
                    brush.Dispose()
                End If
            End If

            ' During a window selection only the selection box is drawn. The buffer is blitted,
            ' the resources disposed and the coordinate label set right here, so no crosshair,
            ' snapping, hover highlight or command preview happens on these moves.
            If rito.SelFin = True Then
                '***barra blu selezione
                gr.Color = Color.Gray
                ' The colour and outline reflect the drag direction from the first corner P1Click.
                ' Left of it gives a translucent green fill with a dashed outline; right of it, a
                ' translucent blue fill with a solid outline. Math.Min and Math.Abs keep the
                ' rectangle valid in every direction: with the corner at x = 300 and the cursor at
                ' 200, the box starts at 200 and is 100 wide.
                If e.X < R2S3D.RealToScreenX3D(CmdExternalData.P1Click.x) Then
                    br.Color = Color.FromArgb(128, 0, 128, 0)
                    gr.DashStyle = Drawing2D.DashStyle.Dash
                    GBuffers.BufferGraphicTemp.FillRectangle(br, Math.Min(R2S3D.RealToScreenX3D(CmdExternalData.P1Click.x), e.X), Math.Min(R2S3D.RealToScreenY3D(CmdExternalData.P1Click.y), e.Y), Math.Abs(e.X - R2S3D.RealToScreenX3D(CmdExternalData.P1Click.x)), Math.Abs(e.Y - R2S3D.RealToScreenY3D(CmdExternalData.P1Click.y)))
                    GBuffers.BufferGraphicTemp.DrawRectangle(gr, Math.Min(R2S3D.RealToScreenX3D(CmdExternalData.P1Click.x), e.X), Math.Min(R2S3D.RealToScreenY3D(CmdExternalData.P1Click.y), e.Y), Math.Abs(e.X - R2S3D.RealToScreenX3D(CmdExternalData.P1Click.x)), Math.Abs(e.Y - R2S3D.RealToScreenY3D(CmdExternalData.P1Click.y)))
                Else
                    br.Color = Color.FromArgb(128, 0, 0, 128)
                    gr.DashStyle = Drawing2D.DashStyle.Solid
                    GBuffers.BufferGraphicTemp.FillRectangle(br, Math.Min(R2S3D.RealToScreenX3D(CmdExternalData.P1Click.x), e.X), Math.Min(R2S3D.RealToScreenY3D(CmdExternalData.P1Click.y), e.Y), Math.Abs(e.X - R2S3D.RealToScreenX3D(CmdExternalData.P1Click.x)), Math.Abs(e.Y - R2S3D.RealToScreenY3D(CmdExternalData.P1Click.y)))
                    GBuffers.BufferGraphicTemp.DrawRectangle(gr, Math.Min(R2S3D.RealToScreenX3D(CmdExternalData.P1Click.x), e.X), Math.Min(R2S3D.RealToScreenY3D(CmdExternalData.P1Click.y), e.Y), Math.Abs(e.X - R2S3D.RealToScreenX3D(CmdExternalData.P1Click.x)), Math.Abs(e.Y - R2S3D.RealToScreenY3D(CmdExternalData.P1Click.y)))
                End If
                '***
                If GBuffers.BufferBitmapTemp IsNot Nothing Then
                    ' The buffer is copied to the screen here because this branch exits before the
                    ' common blit at the end of the handler.
                    Using gSchermo As Graphics = PicCAD3D.CreateGraphics
                        gSchermo.DrawImage(GBuffers.BufferBitmapTemp, 0, 0)
                    End Using
                End If
                ' The same five GDI objects as at the normal end are disposed, because this path
                ' returns early.
                f.Dispose()
                br.Dispose()
                gr.Dispose()
                blu.Dispose()
                viola.Dispose()
                rito.LblCoord.Text = ModUniMeasure.StringFromMeterToLocalUnit(strUNITA_CS_print, CubeOfficeAppCore.var_global.dec_coord, ";") + ModUniMeasure.StringFromMeterToLocalUnit(strUNITA_SC_print, CubeOfficeAppCore.var_global.dec_coord, "")
                Exit Sub
            End If

            '***crocino verde - rosso spostato a SX per visualizzarne meglio la punta
            gr.Color = System.Drawing.Color.Green
            ' Each crosshair arm is a segment of plus and minus dimCrocino / FattScreen3D real
            ' units along one world axis through PosFine. It is taken relative to OrigineVista3D
            ' before projection, so the arms show the axis directions in the current view. Green
            ' runs along X.
            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x - dimCrocino / R2S3D.FattScreen3D, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x - dimCrocino / R2S3D.FattScreen3D, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x + dimCrocino / R2S3D.FattScreen3D, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x + dimCrocino / R2S3D.FattScreen3D, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
            '***
            gr.Color = System.Drawing.Color.Red
            ' Red arm: the same construction along the world Y axis.
            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y - dimCrocino / R2S3D.FattScreen3D, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y - dimCrocino / R2S3D.FattScreen3D, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y + dimCrocino / R2S3D.FattScreen3D, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y + dimCrocino / R2S3D.FattScreen3D, PosFine.z - R2S3D.OrigineVista3D.z)))
            '***
            gr.Color = System.Drawing.Color.Cyan
            ' Cyan arm: the same construction along the world Z axis.
            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z - dimCrocino / R2S3D.FattScreen3D)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z - dimCrocino / R2S3D.FattScreen3D)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z + dimCrocino / R2S3D.FattScreen3D)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z + dimCrocino / R2S3D.FattScreen3D)))
            '***

            Vis3D = New CubeOfficeAppCore.Graf3D(R2S3D.OrigineVista3D.x, R2S3D.OrigineVista3D.y, R2S3D.OrigineVista3D.z, R2S3D.AngOriz, R2S3D.AngVert, R2S3D.DistPtoVis, R2S3D.FattScreen3D, CShort(rito.FinX3D), CShort(rito.FinY3D), R2S3D.MinX3D, R2S3D.MinY3D)

            '***status bar info punto/entità più vicini
            Call RicercaPuntiTopo3D(e.X, e.Y, Vert)
            ' Hover priority is topographic points first, then drawing entities, then contours;
            ' RicercaPuntiTopo3D has just filled Vert from the cursor pixel. Vis3D was built just
            ' above from the current view origin, angles, distance, scale, size and window
            ' minimum. It serves the highlight and preview helpers until it is released after the
            ' Try block.
            If Vert > 0 Then 'punto topo più vicino
                'Visualizzazione
                Dim pttop As CubeDoc.CubePuntoTopo

                pttop = ElencoPuntiTopo.PointByIndex(Vert)

                ' An unselected point gets the hover highlight. A selected point shows its notable
                ' points only when no command runs (empty VarCmdP) and no grip drag is active
                ' (TipoGrips = 0).
                If pttop.Sel = False Then
                    EvidenziaPuntoTopo3D(Vert, GBuffers.BufferGraphicTemp)
                ElseIf rito.CmdIS.VarCmdP = "" And rito.TipoGrips = 0 Then
                    Vis3D.EvidenziaPuntiNotevoliTopo3D(Vert, e.X, e.Y, GBuffers.BufferGraphicTemp)
                End If

                ' Snapping to a point needs both the global object-snap switch and the Osnap flag
                ' at index 2. The cursor then lands exactly on the point's stored position, with
                ' code 2.
                If rito.SnapOggetto = True And rito.Osnap(2) = True Then
                    PosFine.x = pttop.Pos.x
                    PosFine.y = pttop.Pos.y
                    PosFine.z = pttop.Pos.z
                    Cod = 2

                    If Cod > 0 Then
                        ' The snap symbol for code Cod is drawn at PosFine only when
                        ' rito.SiSimboloOsnap is on.
                        If rito.SiSimboloOsnap = True Then DisegnaSimboloSnap3D(Cod, PosFine, GBuffers.BufferGraphicTemp)
                    Else
                        From2Dto3D(R2S3D.DistPtoVis, x1, y1, cx1, cy1, R2S3D.ScreenToRealX3D(e.X), R2S3D.ScreenToRealY3D(e.Y), rito.Elevazione, PosFine.x, PosFine.y, PosFine.z)
                    End If

                Else
                    ' Without point snap, Cod is 0 and the position is recomputed from the cursor,
                    ' giving the same value as before the search.
                    Cod = 0
                    From2Dto3D(R2S3D.DistPtoVis, x1, y1, cx1, cy1, R2S3D.ScreenToRealX3D(e.X), R2S3D.ScreenToRealY3D(e.Y), rito.Elevazione, PosFine.x, PosFine.y, PosFine.z)
                End If

            Else 'entità più vicine
                ' Entity search. It fills Vert with the entity index and Fac with the sub-index
                ' used by the snap below; the last argument is 0.
                SelezioneCAD3D(e.X, e.Y, Vert, Fac, 0)

                If Vert > 0 Then
                    Dim ent As CubeDoc.Types.Disegno
                    ent = ElencoEntDisPianta.EntDisPiantaByIndex(Vert)

                    ' On a plane entity with ModoQuota = 1, the Z shown is the plane height under
                    ' the cursor: z = a*X + b*Y + c, with a, b and c taken from the entity's first
                    ' three vertices. With a = 0.1, b = 0, c = 100 and X = 50, the label shows
                    ' 105. X and Y are the cursor's position at the working elevation, held in
                    ' PosFine at this point.
                    If ent.Tipo = CubeDoc.Types.EntityTypeEnum.ENTIT_PIANO32_GRAFICO3D And rito.ModoQuota = 1 Then
                        ' a, b and c are written here and reused later as scratch by the
                        ' measurement labels, so their values do not survive past this block.
                        rito.Piano3Pti(ent.get_VertexCoords(1), ent.get_VertexCoords(2), ent.get_VertexCoords(3), a, b, c)
                        If CubeOfficeAppCore.var_global.SistCat = True Then
                            strUNITA_SC_print = " ; " + MsgLoader.GetMsg(1883) + " " + NumFormat.MyOutFormat((PosFine.x * a + PosFine.y * b + c), CubeOfficeAppCore.var_global.dec_coord, 0)
                        Else
                            strUNITA_SC_print = " ; " + MsgLoader.GetMsg(1886) + " " + NumFormat.MyOutFormat((PosFine.x * a + PosFine.y * b + c), CubeOfficeAppCore.var_global.dec_coord, 0)
                        End If
                    End If

                    ' The same highlight rule as for points: unselected entities get
                    ' EvidenziaDin3D, and selected ones show notable points only with no command
                    ' and no grip drag.
                    If ent.Sel = False Then
                        EvidenziaDin3D(Vert)
                    ElseIf rito.CmdIS.VarCmdP = "" And rito.TipoGrips = 0 Then
                        Vis3D.EvidenziaPuntoNotevoliEnt(Vert, e.X, e.Y, GBuffers.BufferGraphicTemp)
                    End If

                    If rito.SnapOggetto = True Then
                        ' CoordByOsnap3D receives the entity index, Fac, PosFine, Cod and the
                        ' cursor location. It may set Cod and move PosFine. When it leaves Cod at
                        ' 0, PosFine is recomputed from the cursor, so no partial snap result
                        ' remains.
                        CoordByOsnap3D(Vert, Fac, PosFine, Cod, False, e.Location)
                        If Cod > 0 Then
                            If rito.SiSimboloOsnap = True Then DisegnaSimboloSnap3D(Cod, PosFine, GBuffers.BufferGraphicTemp)
                        Else
                            From2Dto3D(R2S3D.DistPtoVis, x1, y1, cx1, cy1, R2S3D.ScreenToRealX3D(e.X), R2S3D.ScreenToRealY3D(e.Y), rito.Elevazione, PosFine.x, PosFine.y, PosFine.z)
                        End If
                    Else
                        Cod = 0
                        From2Dto3D(R2S3D.DistPtoVis, x1, y1, cx1, cy1, R2S3D.ScreenToRealX3D(e.X), R2S3D.ScreenToRealY3D(e.Y), rito.Elevazione, PosFine.x, PosFine.y, PosFine.z)
                    End If
                Else
                    ' Contour search, reached only when neither a point nor an entity is under the
                    ' cursor; it fills Vert and Fac in the same way.
                    SelezionaContorno3D(e.X, e.Y, Vert, Fac)

                    If Vert > 0 Then
                        '***evidenzio contorno selezionato
                        If ElencoContorni.ContornoByIndex(Vert).Sel = False Then
                            ' Only unselected contours get the hover highlight; selected ones show
                            ' nothing extra.
                            EvidenziaContorno3D(Vert, GBuffers.BufferGraphicTemp)
                        End If
                        '***
                        Cod = 0
                        ' Contours never snap: Cod is set to 0 and PosFine stays the plain cursor
                        ' position.
                        From2Dto3D(R2S3D.DistPtoVis, x1, y1, cx1, cy1, R2S3D.ScreenToRealX3D(e.X), R2S3D.ScreenToRealY3D(e.Y), rito.Elevazione, PosFine.x, PosFine.y, PosFine.z)
                    Else
                        ' Nothing found under the cursor: the plain cursor position is used, and
                        ' Cod keeps the 0 it was declared with.
                        From2Dto3D(R2S3D.DistPtoVis, x1, y1, cx1, cy1, R2S3D.ScreenToRealX3D(e.X), R2S3D.ScreenToRealY3D(e.Y), rito.Elevazione, PosFine.x, PosFine.y, PosFine.z)
                    End If
                End If
            End If

            '***simbolo cursore e dinamico
            If Not IsNothing(rito.mCAD2DWindow) Then
                ' rito.mCAD2DWindow receives the view sines and cosines, the cursor pixel, the
                ' final (possibly snapped) PosFine and the snap code. The call is skipped when
                ' that window is Nothing.
                rito.mCAD2DWindow.DisegnaCursore2D(x1, y1, cx1, cy1, e.X, e.Y, PosFine, Cod)
            End If
            ' gr was changed by the tooltip (light gray) and the crosshair (cyan). It is reset to
            ' 1 px gray so the command previews below start from a known pen.
            gr.Width = 1.0!
            gr.Color = Color.Gray

            'barra visualizzazione coordinate
            rito.LblCoord.Text = ModUniMeasure.StringFromMeterToLocalUnit(strUNITA_CS_print, CubeOfficeAppCore.var_global.dec_coord, ";") + ModUniMeasure.StringFromMeterToLocalUnit(strUNITA_SC_print, CubeOfficeAppCore.var_global.dec_coord, "")

            'oggetti dinamici
            Try
                ' Case labels mix literal command names with names fetched from MsgLoader at run
                ' time. They are compared as text with VarCmdP in order, and the first match wins.
                ' An empty VarCmdP means no command, where only grip drags are previewed. Most
                ' branches draw only at a given step VarCmdS.
                Select Case rito.CmdIS.VarCmdP
                    Case ""
                        ' blu is reset to a plain, flat-capped 1 px line before it takes the
                        ' grabbed object's colour.
                        blu.Width = 1.0!
                        blu.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                        blu.EndCap = System.Drawing.Drawing2D.LineCap.Flat
                        blu.StartCap = System.Drawing.Drawing2D.LineCap.Flat

                        ' TipoGrips 1 to 100 refer to a drawing entity, and 101 to 200 to a
                        ' topographic point, both found through rito.MemIdSel. A stored colour of
                        ' -1 is replaced by the colour of the object's layer, looked up in
                        ' ElencoLayer. Other TipoGrips values leave blu gray.
                        If rito.TipoGrips > 0 And rito.TipoGrips <= 100 Then
                            Dim ent As CubeDoc.Types.Disegno = ElencoEntDisPianta.EntDisPiantaByIndex(rito.MemIdSel)
                            If ent.Colore = -1 Then ' layer
                                Dim CurrentLayer As CubeDoc.Types.Layer = ElencoLayer.LayerByIndex(ent.Layer)
                                blu.Color = GlobalColorTable.GlobalColorTable.ColorTable(CurrentLayer.Colore)
                            Else
                                blu.Color = GlobalColorTable.GlobalColorTable.ColorTable(ent.Colore)
                            End If
                        ElseIf rito.TipoGrips > 100 And rito.TipoGrips <= 200 Then
                            Dim pt As CubeDoc.CubePuntoTopo = ElencoPuntiTopo.PointByIndex(rito.MemIdSel)
                            If pt.ColoreSimb = -1 Then ' layer
                                Dim CurrentLayer As CubeDoc.Types.Layer = ElencoLayer.LayerByIndex(pt.Layer)
                                blu.Color = GlobalColorTable.GlobalColorTable.ColorTable(CurrentLayer.Colore)
                            Else
                                blu.Color = GlobalColorTable.GlobalColorTable.ColorTable(pt.ColoreSimb)
                            End If
                        End If

                        'linea verso cursore durante comando grips (2 estremi segmento)
                        If (rito.TipoGrips = 1 Or rito.TipoGrips = 2 Or rito.TipoGrips = 34 Or rito.TipoGrips = 35) And rito.MemIdSel > 0 Then

                            ' Grip types 1, 2, 34 and 35 draw one line from the fixed point
                            ' P1Click to the cursor. ControlloDirezione gets PosFine only when Cod
                            ' is 0, that is when no snap fixed the position; the same guard
                            ' appears before most previews below.
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            GBuffers.BufferGraphicTemp.DrawLine(blu, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))

                        ElseIf (rito.TipoGrips = 13 Or rito.TipoGrips = 18 Or rito.TipoGrips = 32 Or rito.TipoGrips = 39 Or rito.TipoGrips = 45) And rito.MemIdSel > 0 Then 'polilinee
                            Dim ent As CubeDoc.Types.Disegno = ElencoEntDisPianta.EntDisPiantaByIndex(rito.MemIdSel)
                            viola.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            GBuffers.BufferGraphicTemp.DrawLine(viola, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                            ' Besides the dashed line from P1Click, the polyline edges touching
                            ' the dragged vertex MemIdSub_i are drawn to the cursor, each only if
                            ' that neighbour exists. On a 4-vertex polyline (ent.Num = 4),
                            ' dragging vertex 1 draws only the edge from vertex 2, and dragging
                            ' vertex 4 only the edge from vertex 3.
                            If rito.MemIdSub_i > 1 Then GBuffers.BufferGraphicTemp.DrawLine(blu, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, ent.get_VertexCoords(rito.MemIdSub_i - 1).x - R2S3D.OrigineVista3D.x, ent.get_VertexCoords(rito.MemIdSub_i - 1).y - R2S3D.OrigineVista3D.y, ent.get_VertexCoords(rito.MemIdSub_i - 1).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, ent.get_VertexCoords(rito.MemIdSub_i - 1).x - R2S3D.OrigineVista3D.x, ent.get_VertexCoords(rito.MemIdSub_i - 1).y - R2S3D.OrigineVista3D.y, ent.get_VertexCoords(rito.MemIdSub_i - 1).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                            If rito.MemIdSub_i < ent.Num Then GBuffers.BufferGraphicTemp.DrawLine(blu, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, ent.get_VertexCoords(rito.MemIdSub_i + 1).x - R2S3D.OrigineVista3D.x, ent.get_VertexCoords(rito.MemIdSub_i + 1).y - R2S3D.OrigineVista3D.y, ent.get_VertexCoords(rito.MemIdSub_i + 1).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, ent.get_VertexCoords(rito.MemIdSub_i + 1).x - R2S3D.OrigineVista3D.x, ent.get_VertexCoords(rito.MemIdSub_i + 1).y - R2S3D.OrigineVista3D.y, ent.get_VertexCoords(rito.MemIdSub_i + 1).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                        ElseIf rito.TipoGrips = 28 Then 'linea vettoriale
                            Dim entVett As CubeDoc.Types.Disegno = ElencoEntDisPianta.EntDisPiantaByIndex(rito.MemIdSel)
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            ' For TipoGrips 28, MemIdSub_i is the dragged one of vertices 1 to 3,
                            ' and the other two are each joined to the cursor. Dragging vertex 2
                            ' draws lines from vertices 1 and 3.
                            Select Case rito.MemIdSub_i
                                Case 1
                                    GBuffers.BufferGraphicTemp.DrawLine(blu, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, entVett.get_VertexCoords(2).x - R2S3D.OrigineVista3D.x, entVett.get_VertexCoords(2).y - R2S3D.OrigineVista3D.y, entVett.get_VertexCoords(2).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, entVett.get_VertexCoords(2).x - R2S3D.OrigineVista3D.x, entVett.get_VertexCoords(2).y - R2S3D.OrigineVista3D.y, entVett.get_VertexCoords(2).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                                    GBuffers.BufferGraphicTemp.DrawLine(blu, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, entVett.get_VertexCoords(3).x - R2S3D.OrigineVista3D.x, entVett.get_VertexCoords(3).y - R2S3D.OrigineVista3D.y, entVett.get_VertexCoords(3).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, entVett.get_VertexCoords(3).x - R2S3D.OrigineVista3D.x, entVett.get_VertexCoords(3).y - R2S3D.OrigineVista3D.y, entVett.get_VertexCoords(3).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                                Case 2
                                    GBuffers.BufferGraphicTemp.DrawLine(blu, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, entVett.get_VertexCoords(1).x - R2S3D.OrigineVista3D.x, entVett.get_VertexCoords(1).y - R2S3D.OrigineVista3D.y, entVett.get_VertexCoords(1).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, entVett.get_VertexCoords(1).x - R2S3D.OrigineVista3D.x, entVett.get_VertexCoords(1).y - R2S3D.OrigineVista3D.y, entVett.get_VertexCoords(1).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                                    GBuffers.BufferGraphicTemp.DrawLine(blu, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, entVett.get_VertexCoords(3).x - R2S3D.OrigineVista3D.x, entVett.get_VertexCoords(3).y - R2S3D.OrigineVista3D.y, entVett.get_VertexCoords(3).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, entVett.get_VertexCoords(3).x - R2S3D.OrigineVista3D.x, entVett.get_VertexCoords(3).y - R2S3D.OrigineVista3D.y, entVett.get_VertexCoords(3).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                                Case 3
                                    GBuffers.BufferGraphicTemp.DrawLine(blu, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, entVett.get_VertexCoords(1).x - R2S3D.OrigineVista3D.x, entVett.get_VertexCoords(1).y - R2S3D.OrigineVista3D.y, entVett.get_VertexCoords(1).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, entVett.get_VertexCoords(1).x - R2S3D.OrigineVista3D.x, entVett.get_VertexCoords(1).y - R2S3D.OrigineVista3D.y, entVett.get_VertexCoords(1).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                                    GBuffers.BufferGraphicTemp.DrawLine(blu, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, entVett.get_VertexCoords(2).x - R2S3D.OrigineVista3D.x, entVett.get_VertexCoords(2).y - R2S3D.OrigineVista3D.y, entVett.get_VertexCoords(2).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, entVett.get_VertexCoords(2).x - R2S3D.OrigineVista3D.x, entVett.get_VertexCoords(2).y - R2S3D.OrigineVista3D.y, entVett.get_VertexCoords(2).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                            End Select

                        ElseIf (rito.TipoGrips = 3 Or rito.TipoGrips = 4 Or rito.TipoGrips = 5 Or rito.TipoGrips = 6 Or rito.TipoGrips = 8 _
                        Or rito.TipoGrips = 9 Or rito.TipoGrips = 14 Or rito.TipoGrips = 15 Or rito.TipoGrips = 16 Or rito.TipoGrips = 17 _
                        Or rito.TipoGrips = 19 Or rito.TipoGrips = 20 Or rito.TipoGrips = 21 Or rito.TipoGrips = 22 Or rito.TipoGrips = 29 _
                        Or rito.TipoGrips = 30 Or rito.TipoGrips = 33 Or rito.TipoGrips = 36 Or rito.TipoGrips = 37 Or rito.TipoGrips = 40 _
                        Or rito.TipoGrips = 41 Or rito.TipoGrips = 43 Or rito.TipoGrips = 46 Or rito.TipoGrips = 47) And rito.MemIdSel > 0 Then 'filo
                            ' For this group of grip types, the dashed line from P1Click is drawn,
                            ' then DisegnoDinamicoSingolaEnt3D is given the entity and PosFine to
                            ' draw its dynamic preview.
                            Dim ent As CubeDoc.Types.Disegno = ElencoEntDisPianta.EntDisPiantaByIndex(rito.MemIdSel)
                            viola.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                            '***correzione direzione
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            GBuffers.BufferGraphicTemp.DrawLine(viola, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                            DisegnoDinamicoSingolaEnt3D(ent, GBuffers.BufferGraphicTemp, PosFine.x, PosFine.y, PosFine.z)

                        ElseIf rito.TipoGrips = 101 Then
                            '***correzione direzione
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            viola.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                            GBuffers.BufferGraphicTemp.DrawLine(viola, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                            ' TipoGrips 101 is a topographic point drag: a dashed line from
                            ' P1Click, then Vis3D previews point MemIdSel at PosFine.
                            Vis3D.DisegnoDinamicoPuntoTopo3D(rito.MemIdSel, PosFine.x, PosFine.y, PosFine.z, GBuffers.BufferGraphicTemp, False)
                        End If

                    Case MsgLoader.GetMsg(1089) 'ZoomRAP
                        If rito.CmdIS.VarCmdS = 2 Then
                            '****trasformazione
                            Dim p1X As Double = rito.PZoom.x - R2S3D.OrigineVista3D.x
                            Dim p2X As Double = rito.PZoom.y - R2S3D.OrigineVista3D.y
                            '***

                            '***barra blu selezione
                            br.Color = Color.FromArgb(64, 0, 255, 255)
                            GBuffers.BufferGraphicTemp.FillRectangle(br, Math.Min(R2S3D.RealToScreenX3D(p1X), e.X), Math.Min(R2S3D.RealToScreenY3D(p2X), e.Y), Math.Abs(e.X - R2S3D.RealToScreenX3D(p1X)), Math.Abs(e.Y - R2S3D.RealToScreenY3D(p2X)))
                            GBuffers.BufferGraphicTemp.DrawRectangle(gr, Math.Min(R2S3D.RealToScreenX3D(p1X), e.X), Math.Min(R2S3D.RealToScreenY3D(p2X), e.Y), Math.Abs(e.X - R2S3D.RealToScreenX3D(p1X)), Math.Abs(e.Y - R2S3D.RealToScreenY3D(p2X)))
                            '***
                        End If

                    Case MsgLoader.GetMsg(24), MsgLoader.GetMsg(27) 'RET - Linea, ALLI - Linea (tre punti 3D)
                        If rito.CmdIS.VarCmdS = 2 Then
                            '***correzione direzione
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            ' At step 2 of these two commands, a plain gray line joins the first
                            ' clicked point to the cursor.
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))

                            'scritta quota asse
                            If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                                ' The length label is drawn in a moved and rotated frame. The
                                ' origin goes to the projected midpoint of the segment. a and b
                                ' take the projected X and Y deltas from P1Click to PosFine, and
                                ' ThpCAD.Azimut and AzimutToDirez turn them into the angle c in
                                ' radians. ResetTransform afterwards keeps later drawing
                                ' unrotated.
                                GBuffers.BufferGraphicTemp.TranslateTransform(R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x + (PosFine.x - CmdExternalData.P1Click.x) / 2.0#, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y + (PosFine.y - CmdExternalData.P1Click.y) / 2.0#, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z + (PosFine.z - CmdExternalData.P1Click.z) / 2.0#)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x + (PosFine.x - CmdExternalData.P1Click.x) / 2.0#, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y + (PosFine.y - CmdExternalData.P1Click.y) / 2.0#, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z + (PosFine.z - CmdExternalData.P1Click.z) / 2.0#)))
                                a = From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z) - From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)
                                b = From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z) - From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)
                                ThpCAD.Azimut(a, b, c)
                                ThpCAD.AzimutToDirez(c)
                                ' Angles between pi/2 and 3pi/2 are turned by c - pi, so the text
                                ' is never upside down. For c = 200 degrees the rotation is 20
                                ' degrees; otherwise c itself is used, converted to degrees for
                                ' RotateTransform.
                                If c >= Math.PI / 2.0# And c <= 3 * Math.PI / 2.0# Then
                                    GBuffers.BufferGraphicTemp.RotateTransform(Convert.ToSingle((c - Math.PI) * 180.0# / Math.PI))
                                Else
                                    GBuffers.BufferGraphicTemp.RotateTransform(Convert.ToSingle(c * 180.0# / Math.PI))
                                End If
                                ' The label shows the full 3D length with dec_mis decimals.
                                ' P1Click = (0,0,0) and PosFine = (3,4,12) give 13.
                                GBuffers.BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1873) + NumFormat.MyOutFormat(Math.Sqrt(Math.Pow(PosFine.x - CmdExternalData.P1Click.x, 2.0#) + Math.Pow(PosFine.y - CmdExternalData.P1Click.y, 2.0#) + Math.Pow(PosFine.z - CmdExternalData.P1Click.z, 2.0#)), CubeOfficeAppCore.var_global.dec_mis, 0), f, Brushes.Gray, 0, 0)
                                GBuffers.BufferGraphicTemp.ResetTransform()
                            End If
                        End If

                    Case "dtmpiatto", "dtmpp" 'dis tra mp in piano
                        If rito.CmdIS.VarCmdS = 2 Then
                            '***rettangolo dis oriz e vert
                            Dim pt(4) As Point
                            ' The polygon joins P1Click, the mixed point (P1Click.x, PosFine.y,
                            ' PosFine.z), PosFine, and the mixed point (PosFine.x, P1Click.y,
                            ' P1Click.z). Each is projected and rounded to whole pixels.
                            pt(0).X = CInt((R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z))))
                            pt(0).Y = CInt((R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z))))
                            pt(1).X = CInt((R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z))))
                            pt(1).Y = CInt((R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z))))
                            pt(2).X = CInt((R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z))))
                            pt(2).Y = CInt((R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z))))
                            pt(3).X = CInt((R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z))))
                            pt(3).Y = CInt((R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z))))
                            ' pt is declared with upper bound 4, so it has five elements. The last
                            ' repeats the first to close the outline.
                            pt(4) = pt(0)
                            br.Color = System.Drawing.Color.FromArgb(64, 255, 0, 255)
                            viola.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                            GBuffers.BufferGraphicTemp.FillPolygon(br, pt)
                            GBuffers.BufferGraphicTemp.DrawPolygon(viola, pt)
                            ' For "dtmpiatto" both diagonals are added as well; "dtmpp" shows only
                            ' the filled outline.
                            If rito.CmdIS.VarCmdP = "dtmpiatto" Then 'verticale
                                GBuffers.BufferGraphicTemp.DrawLine(viola, pt(0), pt(2))
                                GBuffers.BufferGraphicTemp.DrawLine(viola, pt(1), pt(3))
                            End If
                        End If

                    Case MsgLoader.GetMsg(23), MsgLoader.GetMsg(1099), MsgLoader.GetMsg(1237) 'Cerc3Raggio o Cerc3Diametro
                        If rito.CmdIS.VarCmdS = 2 Then
                            '***CORREZIONE DIREZIONE ANGOLARE
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))

                            ' DisegnaCerchio3D is given the cursor, P1Click and P2Click plus a
                            ' mode value. The circle cases here pass 0, 1 or 2.
                            Vis3D.DisegnaCerchio3D(GBuffers.BufferGraphicTemp, PosFine.x, PosFine.y, PosFine.z, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.z, 0S)

                            'scritta quota asse
                            If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                                GBuffers.BufferGraphicTemp.TranslateTransform(R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x + (PosFine.x - CmdExternalData.P1Click.x) / 2.0#, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y + (PosFine.y - CmdExternalData.P1Click.y) / 2.0#, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z + (PosFine.z - CmdExternalData.P1Click.z) / 2.0#)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x + (PosFine.x - CmdExternalData.P1Click.x) / 2.0#, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y + (PosFine.y - CmdExternalData.P1Click.y) / 2.0#, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z + (PosFine.z - CmdExternalData.P1Click.z) / 2.0#)))
                                a = From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z) - From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)
                                b = From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z) - From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)
                                ThpCAD.Azimut(a, b, c)
                                ThpCAD.AzimutToDirez(c)
                                If c >= Math.PI / 2.0# And c <= 3 * Math.PI / 2.0# Then
                                    GBuffers.BufferGraphicTemp.RotateTransform(Convert.ToSingle((c - Math.PI) * 180.0# / Math.PI))
                                Else
                                    GBuffers.BufferGraphicTemp.RotateTransform(Convert.ToSingle(c * 180.0# / Math.PI))
                                End If
                                ' Unlike the line label, this value is the horizontal distance
                                ' only, ignoring Z. P1Click = (0,0,0) and PosFine = (3,4,12) give
                                ' 5.
                                GBuffers.BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1874) + NumFormat.MyOutFormat(Math.Sqrt(Math.Pow(PosFine.x - CmdExternalData.P1Click.x, 2.0#) + Math.Pow(PosFine.y - CmdExternalData.P1Click.y, 2.0#)), CubeOfficeAppCore.var_global.dec_mis, 0), f, Brushes.Gray, 0, 0)
                                GBuffers.BufferGraphicTemp.ResetTransform()
                            End If

                        End If
                        ' At steps 3 and 4 only the gray line from P1Click to the cursor remains,
                        ' with no correction or label.
                        If rito.CmdIS.VarCmdS = 3 Or rito.CmdIS.VarCmdS = 4 Then
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                        End If

                    Case MsgLoader.GetMsg(1232)
                        If rito.CmdIS.VarCmdS = 2 Then
                            '***CORREZIONE DIREZIONE ANGOLARE
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                            ' The same drawing as the circle case above, but in mode 1 and with
                            ' message 1875 before the horizontal distance.
                            Vis3D.DisegnaCerchio3D(GBuffers.BufferGraphicTemp, PosFine.x, PosFine.y, PosFine.z, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.z, 1S)

                            'scritta quota asse
                            If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                                GBuffers.BufferGraphicTemp.TranslateTransform(R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x + (PosFine.x - CmdExternalData.P1Click.x) / 2.0#, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y + (PosFine.y - CmdExternalData.P1Click.y) / 2.0#, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z + (PosFine.z - CmdExternalData.P1Click.z) / 2.0#)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x + (PosFine.x - CmdExternalData.P1Click.x) / 2.0#, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y + (PosFine.y - CmdExternalData.P1Click.y) / 2.0#, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z + (PosFine.z - CmdExternalData.P1Click.z) / 2.0#)))
                                a = From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z) - From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)
                                b = From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z) - From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)
                                ThpCAD.Azimut(a, b, c)
                                ThpCAD.AzimutToDirez(c)
                                If c >= Math.PI / 2.0# And c <= 3 * Math.PI / 2.0# Then
                                    GBuffers.BufferGraphicTemp.RotateTransform(Convert.ToSingle((c - Math.PI) * 180.0# / Math.PI))
                                Else
                                    GBuffers.BufferGraphicTemp.RotateTransform(Convert.ToSingle(c * 180.0# / Math.PI))
                                End If
                                GBuffers.BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1875) + NumFormat.MyOutFormat(Math.Sqrt(Math.Pow(PosFine.x - CmdExternalData.P1Click.x, 2.0#) + Math.Pow(PosFine.y - CmdExternalData.P1Click.y, 2.0#)), CubeOfficeAppCore.var_global.dec_mis, 0), f, Brushes.Gray, 0, 0)
                                GBuffers.BufferGraphicTemp.ResetTransform()
                            End If

                        End If

                    Case MsgLoader.GetMsg(26)
                        If rito.CmdIS.VarCmdS = 2 Then
                            '***CORREZIONE DIREZIONE ANGOLARE
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                        ElseIf rito.CmdIS.VarCmdS = 3 Then
                            '***CORREZIONE DIREZIONE ANGOLARE
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            ' At step 3 the direction correction starts from P2Click instead of
                            ' P1Click. The lines P1Click to P2Click and P2Click to the cursor are
                            ' drawn, and DisegnaArco3D gets the cursor and both clicked points in
                            ' mode 0.
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)))
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                            Vis3D.DisegnaArco3D(GBuffers.BufferGraphicTemp, PosFine.x, PosFine.y, PosFine.z, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.z, 0S)
                        End If

                    Case MsgLoader.GetMsg(1098)
                        If rito.CmdIS.VarCmdS = 2 Or rito.CmdIS.VarCmdS = 3 Then
                            '***CORREZIONE DIREZIONE ANGOLARE
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                            ' Step 2 draws only the line from P1Click. Step 3 adds the line from
                            ' P2Click and the circle preview in mode 2.
                            If rito.CmdIS.VarCmdS = 3 Then
                                GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                                Vis3D.DisegnaCerchio3D(GBuffers.BufferGraphicTemp, PosFine.x, PosFine.y, PosFine.z, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.z, 2S)
                            End If
                        End If

                    Case MsgLoader.GetMsg(1239)
                        If rito.CmdIS.VarCmdS = 2 Or rito.CmdIS.VarCmdS = 3 Then
                            '***CORREZIONE DIREZIONE ANGOLARE
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                            ' The same step pattern as the previous case, with an arc preview in
                            ' mode 1 instead of a circle.
                            If rito.CmdIS.VarCmdS = 3 Then
                                GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                                Vis3D.DisegnaArco3D(GBuffers.BufferGraphicTemp, PosFine.x, PosFine.y, PosFine.z, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.z, 1S)
                            End If
                        End If

                    Case MsgLoader.GetMsg(25) 'Polil
                        '***poligonale
                        If rito.NumVC >= 2 Then
                            ' The fixed vertices VettCoord(1 to NumVC) are 1-based while vett is
                            ' 0-based, hence index k - 1: with NumVC = 3, vett gets elements 0 to
                            ' 2. The NumVC >= 2 test ensures DrawLines always gets at least two
                            ' points.
                            ReDim vett(0 To rito.NumVC - 1)
                            Dim k As Integer
                            For k = 1 To rito.NumVC
                                vett(k - 1).X = CInt((R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.VettCoord(k).x - R2S3D.OrigineVista3D.x, rito.VettCoord(k).y - R2S3D.OrigineVista3D.y, rito.VettCoord(k).z - R2S3D.OrigineVista3D.z))))
                                vett(k - 1).Y = CInt((R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.VettCoord(k).x - R2S3D.OrigineVista3D.x, rito.VettCoord(k).y - R2S3D.OrigineVista3D.y, rito.VettCoord(k).z - R2S3D.OrigineVista3D.z))))
                            Next
                            GBuffers.BufferGraphicTemp.DrawLines(gr, vett)
                        End If
                        '*** tratto dinamico
                        If rito.CmdIS.VarCmdS = 2 Then

                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            ' The live segment from P1Click to the cursor, followed by its 3D
                            ' length label.
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))

                            'scritta quota asse
                            If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                                GBuffers.BufferGraphicTemp.TranslateTransform(R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x + (PosFine.x - CmdExternalData.P1Click.x) / 2.0#, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y + (PosFine.y - CmdExternalData.P1Click.y) / 2.0#, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z + (PosFine.z - CmdExternalData.P1Click.z) / 2.0#)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x + (PosFine.x - CmdExternalData.P1Click.x) / 2.0#, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y + (PosFine.y - CmdExternalData.P1Click.y) / 2.0#, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z + (PosFine.z - CmdExternalData.P1Click.z) / 2.0#)))
                                a = From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z) - From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)
                                b = From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z) - From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)
                                ThpCAD.Azimut(a, b, c)
                                ThpCAD.AzimutToDirez(c)
                                If c >= Math.PI / 2.0# And c <= 3 * Math.PI / 2.0# Then
                                    GBuffers.BufferGraphicTemp.RotateTransform(Convert.ToSingle((c - Math.PI) * 180.0# / Math.PI))
                                Else
                                    GBuffers.BufferGraphicTemp.RotateTransform(Convert.ToSingle(c * 180.0# / Math.PI))
                                End If
                                GBuffers.BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1873) + NumFormat.MyOutFormat(Math.Sqrt(Math.Pow(PosFine.x - CmdExternalData.P1Click.x, 2.0#) + Math.Pow(PosFine.y - CmdExternalData.P1Click.y, 2.0#) + Math.Pow(PosFine.z - CmdExternalData.P1Click.z, 2.0#)), CubeOfficeAppCore.var_global.dec_mis, 0), f, Brushes.Gray, 0, 0)
                                GBuffers.BufferGraphicTemp.ResetTransform()
                            End If
                        End If

                    Case "dissezmul", "disprof" 'multilinea: distagente o polilinea
                        '***poligonale
                        If rito.NumVC >= 2 Then
                            ReDim vett(0 To rito.NumVC - 1)
                            Dim k As Integer
                            For k = 1 To rito.NumVC
                                vett(k - 1).X = CInt((R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.VettCoord(k).x - R2S3D.OrigineVista3D.x, rito.VettCoord(k).y - R2S3D.OrigineVista3D.y, rito.VettCoord(k).z - R2S3D.OrigineVista3D.z))))
                                vett(k - 1).Y = CInt((R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.VettCoord(k).x - R2S3D.OrigineVista3D.x, rito.VettCoord(k).y - R2S3D.OrigineVista3D.y, rito.VettCoord(k).z - R2S3D.OrigineVista3D.z))))
                            Next
                            GBuffers.BufferGraphicTemp.DrawLines(gr, vett)
                        End If
                        '*** tratto dinamico
                        If rito.CmdIS.VarCmdS = 5 Then

                            ' The same fixed polyline and live segment as the polyline case, but
                            ' the live part appears at step 5.
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))

                            'scritta quota asse
                            If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                                GBuffers.BufferGraphicTemp.TranslateTransform(R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x + (PosFine.x - CmdExternalData.P1Click.x) / 2.0#, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y + (PosFine.y - CmdExternalData.P1Click.y) / 2.0#, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z + (PosFine.z - CmdExternalData.P1Click.z) / 2.0#)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x + (PosFine.x - CmdExternalData.P1Click.x) / 2.0#, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y + (PosFine.y - CmdExternalData.P1Click.y) / 2.0#, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z + (PosFine.z - CmdExternalData.P1Click.z) / 2.0#)))
                                a = From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z) - From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)
                                b = From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z) - From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)
                                ThpCAD.Azimut(a, b, c)
                                ThpCAD.AzimutToDirez(c)
                                If c >= Math.PI / 2.0# And c <= 3 * Math.PI / 2.0# Then
                                    GBuffers.BufferGraphicTemp.RotateTransform(Convert.ToSingle((c - Math.PI) * 180.0# / Math.PI))
                                Else
                                    GBuffers.BufferGraphicTemp.RotateTransform(Convert.ToSingle(c * 180.0# / Math.PI))
                                End If
                                GBuffers.BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1873) + NumFormat.MyOutFormat(Math.Sqrt(Math.Pow(PosFine.x - CmdExternalData.P1Click.x, 2.0#) + Math.Pow(PosFine.y - CmdExternalData.P1Click.y, 2.0#) + Math.Pow(PosFine.z - CmdExternalData.P1Click.z, 2.0#)), CubeOfficeAppCore.var_global.dec_mis, 0), f, Brushes.Gray, 0, 0)
                                GBuffers.BufferGraphicTemp.ResetTransform()
                            End If
                        End If
                    Case MsgLoader.GetMsg(29) 'retta x3 punti volanti
                        If rito.CmdIS.VarCmdS = 2 Then
                            '***CORREZIONE DIREZIONE ANGOLARE
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            ' Step 2: a single line from P1Click to the cursor, after the
                            ' direction correction.
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                        End If
                        If rito.CmdIS.VarCmdS = 3 Then
                            ' Step 3 draws the three sides of the triangle P1Click, P2Click,
                            ' cursor, with no direction correction.
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)))
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                        End If

                    Case MsgLoader.GetMsg(28) 'retta x2 punti volanti
                        If rito.CmdIS.VarCmdS = 2 Then
                            '***CORREZIONE DIREZIONE ANGOLARE
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                        ElseIf rito.CmdIS.VarCmdS = 3 Then
                            '***CORREZIONE DIREZIONE ANGOLARE
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            ' Step 3 draws P1Click to P2Click and P1Click to the cursor. In both
                            ' steps the correction is measured from P1Click.
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)))
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                        End If

                    Case MsgLoader.GetMsg(1105), MsgLoader.GetMsg(1106)

                        If rito.CmdIS.VarCmdS = 4 Then
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            ' At step 4, Vis3D draws its dynamic preview from PosFine and P1Click,
                            ' then the gray line joins the two. The label lists the offsets per
                            ' axis: P1Click = (1,2,3) and PosFine = (4,6,3) show 3 ; 4 ; 0, with
                            ' dec_mis decimals.
                            Vis3D.DisegnoDinamicoSpostaCAD3D(GBuffers.BufferGraphicTemp, PosFine.x, PosFine.y, PosFine.z, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z)
                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                            'scritta quota asse
                            If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                                GBuffers.BufferGraphicTemp.TranslateTransform(R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x + (PosFine.x - CmdExternalData.P1Click.x) / 2.0#, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y + (PosFine.y - CmdExternalData.P1Click.y) / 2.0#, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z + (PosFine.z - CmdExternalData.P1Click.z) / 2.0#)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x + (PosFine.x - CmdExternalData.P1Click.x) / 2.0#, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y + (PosFine.y - CmdExternalData.P1Click.y) / 2.0#, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z + (PosFine.z - CmdExternalData.P1Click.z) / 2.0#)))
                                a = From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z) - From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)
                                b = From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z) - From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)
                                ThpCAD.Azimut(a, b, c)
                                ThpCAD.AzimutToDirez(c)
                                If c >= Math.PI / 2.0# And c <= 3 * Math.PI / 2.0# Then
                                    GBuffers.BufferGraphicTemp.RotateTransform(Convert.ToSingle((c - Math.PI) * 180.0# / Math.PI))
                                Else
                                    GBuffers.BufferGraphicTemp.RotateTransform(Convert.ToSingle(c * 180.0# / Math.PI))
                                End If
                                GBuffers.BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1876) + NumFormat.MyOutFormat(PosFine.x - CmdExternalData.P1Click.x, CubeOfficeAppCore.var_global.dec_mis, 0) + " ; " + MsgLoader.GetMsg(1877) + NumFormat.MyOutFormat(PosFine.y - CmdExternalData.P1Click.y, CubeOfficeAppCore.var_global.dec_mis, 0) + " ; " + MsgLoader.GetMsg(1878) + NumFormat.MyOutFormat(PosFine.z - CmdExternalData.P1Click.z, CubeOfficeAppCore.var_global.dec_mis, 0), f, Brushes.Gray, 0, 0)
                                GBuffers.BufferGraphicTemp.ResetTransform()
                            End If
                        End If

                    Case "contornonc", "contornorc", "contornovc", "contornont", "contornort", "contornovt", "contornonp", "contornorp", "contornovp", MsgLoader.GetMsg(1028), MsgLoader.GetMsg(1031), MsgLoader.GetMsg(1035), MsgLoader.GetMsg(1040), MsgLoader.GetMsg(1037), MsgLoader.GetMsg(2479), MsgLoader.GetMsg(2502) 'contorno disegna linea
                        'tratto statico
                        If rito.NumVC >= 2 Then
                            Dim k As Integer
                            For k = 1 To rito.NumVC - 1
                                ' Style code per segment. Codes 1 to 3 are solid, 4 to 6 dashed (8
                                ' on, 8 off), and 7 to 9 dotted (2 on, 8 off). Within each group
                                ' the colour goes colour-table entry 7, red, lime. Code 10 is
                                ' solid blue and 11 solid magenta. Any other code keeps the pen's
                                ' previous colour and style.
                                Select Case rito.VettColTl(k)
                                    Case 1
                                        gr.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                                        gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                                    Case 2
                                        gr.Color = System.Drawing.Color.Red
                                        gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                                    Case 3
                                        gr.Color = System.Drawing.Color.Lime
                                        gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                                        'tratteggiato
                                    Case 4
                                        gr.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                                        gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                                        gr.DashPattern = New Single() {8.0!, 8.0!}
                                    Case 5
                                        gr.Color = System.Drawing.Color.Red
                                        gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                                        gr.DashPattern = New Single() {8.0!, 8.0!}
                                    Case 6
                                        gr.Color = System.Drawing.Color.Lime
                                        gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                                        gr.DashPattern = New Single() {8.0!, 8.0!}
                                        'puntinata
                                    Case 7
                                        gr.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                                        gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                                        gr.DashPattern = New Single() {2.0!, 8.0!}
                                    Case 8
                                        gr.Color = System.Drawing.Color.Red
                                        gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                                        gr.DashPattern = New Single() {2.0!, 8.0!}
                                    Case 9
                                        gr.Color = System.Drawing.Color.Lime
                                        gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                                        gr.DashPattern = New Single() {2.0!, 8.0!}
                                    Case 10
                                        gr.Color = System.Drawing.Color.Blue
                                        gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                                    Case 11
                                        gr.Color = System.Drawing.Color.Magenta
                                        gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                                End Select
                                ' Segment k joins VettCoord(k) to VettCoord(k + 1), so NumVC
                                ' points give NumVC - 1 segments, each with its own style code
                                ' VettColTl(k).
                                GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.VettCoord(k).x - R2S3D.OrigineVista3D.x, rito.VettCoord(k).y - R2S3D.OrigineVista3D.y, rito.VettCoord(k).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.VettCoord(k).x - R2S3D.OrigineVista3D.x, rito.VettCoord(k).y - R2S3D.OrigineVista3D.y, rito.VettCoord(k).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.VettCoord(k + 1).x - R2S3D.OrigineVista3D.x, rito.VettCoord(k + 1).y - R2S3D.OrigineVista3D.y, rito.VettCoord(k + 1).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.VettCoord(k + 1).x - R2S3D.OrigineVista3D.x, rito.VettCoord(k + 1).y - R2S3D.OrigineVista3D.y, rito.VettCoord(k + 1).z - R2S3D.OrigineVista3D.z)))
                            Next
                        End If
                        'tratto dinamico
                        If rito.CmdIS.VarCmdS = 3 Then
                            ' The live segment at step 3 takes its style from
                            ' CmdExternalData.LocalVarInteger(0), using the same code mapping as
                            ' the fixed segments.
                            Select Case CmdExternalData.LocalVarInteger(0)
                                Case 1
                                    gr.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                                    gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                                Case 2
                                    gr.Color = System.Drawing.Color.Red
                                    gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                                Case 3
                                    gr.Color = System.Drawing.Color.Lime
                                    gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                                    'tratteggiato
                                Case 4
                                    gr.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                                    gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                                    gr.DashPattern = New Single() {8.0!, 8.0!}
                                Case 5
                                    gr.Color = System.Drawing.Color.Red
                                    gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                                    gr.DashPattern = New Single() {8.0!, 8.0!}
                                Case 6
                                    gr.Color = System.Drawing.Color.Lime
                                    gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                                    gr.DashPattern = New Single() {8.0!, 8.0!}
                                    'puntinata
                                Case 7
                                    gr.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                                    gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                                    gr.DashPattern = New Single() {2.0!, 8.0!}
                                Case 8
                                    gr.Color = System.Drawing.Color.Red
                                    gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                                    gr.DashPattern = New Single() {2.0!, 8.0!}
                                Case 9
                                    gr.Color = System.Drawing.Color.Lime
                                    gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                                    gr.DashPattern = New Single() {2.0!, 8.0!}
                                Case 10
                                    gr.Color = System.Drawing.Color.Blue
                                    gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                                Case 11
                                    gr.Color = System.Drawing.Color.Magenta
                                    gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                            End Select

                            GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                        End If

                    Case MsgLoader.GetMsg(1107) 'RUOTA
                        If rito.CmdIS.VarCmdS = 5 Then
                            viola.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                            '***CORREZIONE DIREZIONE ANGOLARE
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            ' Step 5: Vis3D previews from the cursor, both clicked points and the
                            ' value in CmdExternalData.LocalVarSingle(0), then a dashed line runs
                            ' from P1Click to the cursor.
                            Vis3D.DisegnoDinamicoRuotaCAD3D(GBuffers.BufferGraphicTemp, PosFine.x, PosFine.y, PosFine.z, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.z, CmdExternalData.LocalVarSingle(0))
                            GBuffers.BufferGraphicTemp.DrawLine(viola, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                        End If

                    Case MsgLoader.GetMsg(1108) 'specchio
                        If rito.CmdIS.VarCmdS = 4 Then
                            viola.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                            '***CORREZIONE DIREZIONE ANGOLARE
                            If Cod = 0 Then rito.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PosFine.x, PosFine.y, PosFine.z, 0)
                            ' Step 4: Vis3D previews from the cursor and P1Click, then a dashed
                            ' line joins them.
                            Vis3D.DisegnoDinamicoSpecchioCAD3D(GBuffers.BufferGraphicTemp, PosFine.x, PosFine.y, PosFine.z, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z)
                            GBuffers.BufferGraphicTemp.DrawLine(viola, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                        End If

                    Case MsgLoader.GetMsg(1110) 'ridimensiona
                        viola.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                        ' viola is made dashed for every step of this command. Step 4 draws
                        ' P1Click to the cursor, step 5 draws VettCoord(1) to VettCoord(2), and
                        ' step 6 draws both.
                        If rito.CmdIS.VarCmdS = 4 Or rito.CmdIS.VarCmdS = 6 Then
                            GBuffers.BufferGraphicTemp.DrawLine(viola, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                        End If
                        If rito.CmdIS.VarCmdS = 5 Or rito.CmdIS.VarCmdS = 6 Then
                            GBuffers.BufferGraphicTemp.DrawLine(viola, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.VettCoord(1).x - R2S3D.OrigineVista3D.x, rito.VettCoord(1).y - R2S3D.OrigineVista3D.y, rito.VettCoord(1).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.VettCoord(1).x - R2S3D.OrigineVista3D.x, rito.VettCoord(1).y - R2S3D.OrigineVista3D.y, rito.VettCoord(1).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.VettCoord(2).x - R2S3D.OrigineVista3D.x, rito.VettCoord(2).y - R2S3D.OrigineVista3D.y, rito.VettCoord(2).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.VettCoord(2).x - R2S3D.OrigineVista3D.x, rito.VettCoord(2).y - R2S3D.OrigineVista3D.y, rito.VettCoord(2).z - R2S3D.OrigineVista3D.z)))
                        End If

                    Case MsgLoader.GetMsg(2010), MsgLoader.GetMsg(1262), "rasterradd"
                        ' Each stored pair k is drawn as a dashed red line from the CoordRel point
                        ' to the CoordAss point. The number k is written 5 px right and 2 px below
                        ' the CoordRel end. A 6 px orange dot is centred on the CoordAss end,
                        ' offset 3 px. At step 4 only pairs 1 to NumVC - 1 are drawn; at steps 3,
                        ' 5 and 6, all NumVC.
                        If rito.NumVC > 0 Then
                            gr.Color = System.Drawing.Color.Red
                            gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                            gr.DashPattern = New Single() {8.0!, 8.0!}
                            If rito.CmdIS.VarCmdS = 4 Then
                                Dim k As Integer
                                For k = 1 To rito.NumVC - 1
                                    GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordAssX(k) - R2S3D.OrigineVista3D.x, rito.CoordAssY(k) - R2S3D.OrigineVista3D.y, rito.CoordAssZ(k) - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordAssX(k) - R2S3D.OrigineVista3D.x, rito.CoordAssY(k) - R2S3D.OrigineVista3D.y, rito.CoordAssZ(k) - R2S3D.OrigineVista3D.z)))
                                    GBuffers.BufferGraphicTemp.DrawString(k.ToString.Trim, f, Brushes.Red, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)) + 5, R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)) + 2)
                                    GBuffers.BufferGraphicTemp.FillEllipse(Brushes.Orange, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordAssX(k) - R2S3D.OrigineVista3D.x, rito.CoordAssY(k) - R2S3D.OrigineVista3D.y, rito.CoordAssZ(k) - R2S3D.OrigineVista3D.z)) - 3, R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordAssX(k) - R2S3D.OrigineVista3D.x, rito.CoordAssY(k) - R2S3D.OrigineVista3D.y, rito.CoordAssZ(k) - R2S3D.OrigineVista3D.z)) - 3, 6, 6)
                                Next
                            ElseIf rito.CmdIS.VarCmdS = 3 Or rito.CmdIS.VarCmdS = 5 Or rito.CmdIS.VarCmdS = 6 Then
                                Dim k As Integer
                                For k = 1 To rito.NumVC
                                    GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordAssX(k) - R2S3D.OrigineVista3D.x, rito.CoordAssY(k) - R2S3D.OrigineVista3D.y, rito.CoordAssZ(k) - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordAssX(k) - R2S3D.OrigineVista3D.x, rito.CoordAssY(k) - R2S3D.OrigineVista3D.y, rito.CoordAssZ(k) - R2S3D.OrigineVista3D.z)))
                                    GBuffers.BufferGraphicTemp.DrawString(k.ToString.Trim, f, Brushes.Red, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)) + 5, R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)) + 2)
                                    GBuffers.BufferGraphicTemp.FillEllipse(Brushes.Orange, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordAssX(k) - R2S3D.OrigineVista3D.x, rito.CoordAssY(k) - R2S3D.OrigineVista3D.y, rito.CoordAssZ(k) - R2S3D.OrigineVista3D.z)) - 3, R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordAssX(k) - R2S3D.OrigineVista3D.x, rito.CoordAssY(k) - R2S3D.OrigineVista3D.y, rito.CoordAssZ(k) - R2S3D.OrigineVista3D.z)) - 3, 6, 6)
                                Next
                            End If
                        End If
                        ' At step 4 a dashed line also joins P1Click to the cursor.
                        If rito.CmdIS.VarCmdS = 4 Then
                            viola.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                            GBuffers.BufferGraphicTemp.DrawLine(viola, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                        End If

                    Case "nuvgeoref"
                        ' The same pair drawing as the previous case, plus the target image placed
                        ' 8 px left of and above each CoordRel point. Step 3 draws pairs 1 to
                        ' NumVC - 1 and a dashed line from P1Click to the cursor. Step 2 draws all
                        ' NumVC pairs.
                        If rito.NumVC > 0 Then
                            gr.Color = System.Drawing.Color.Red
                            gr.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                            gr.DashPattern = New Single() {8.0!, 8.0!}
                            If rito.CmdIS.VarCmdS = 3 Then
                                Dim k As Integer
                                For k = 1 To rito.NumVC - 1
                                    GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordAssX(k) - R2S3D.OrigineVista3D.x, rito.CoordAssY(k) - R2S3D.OrigineVista3D.y, rito.CoordAssZ(k) - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordAssX(k) - R2S3D.OrigineVista3D.x, rito.CoordAssY(k) - R2S3D.OrigineVista3D.y, rito.CoordAssZ(k) - R2S3D.OrigineVista3D.z)))
                                    GBuffers.BufferGraphicTemp.DrawString(k.ToString.Trim, f, Brushes.Red, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)) + 5, R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)) + 2)
                                    GBuffers.BufferGraphicTemp.FillEllipse(Brushes.Orange, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordAssX(k) - R2S3D.OrigineVista3D.x, rito.CoordAssY(k) - R2S3D.OrigineVista3D.y, rito.CoordAssZ(k) - R2S3D.OrigineVista3D.z)) - 3, R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordAssX(k) - R2S3D.OrigineVista3D.x, rito.CoordAssY(k) - R2S3D.OrigineVista3D.y, rito.CoordAssZ(k) - R2S3D.OrigineVista3D.z)) - 3, 6, 6)
                                    ' The image is loaded from resources on first use and kept for
                                    ' all later pairs and moves.
                                    If mImmagineTarghet3D Is Nothing Then mImmagineTarghet3D = My.Resources.Resources.targhet
                                    GBuffers.BufferGraphicTemp.DrawImage(mImmagineTarghet3D, CInt(R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)) - 8), CInt(R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)) - 8))
                                Next

                            ElseIf rito.CmdIS.VarCmdS = 2 Then
                                Dim k As Integer
                                For k = 1 To rito.NumVC
                                    GBuffers.BufferGraphicTemp.DrawLine(gr, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordAssX(k) - R2S3D.OrigineVista3D.x, rito.CoordAssY(k) - R2S3D.OrigineVista3D.y, rito.CoordAssZ(k) - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordAssX(k) - R2S3D.OrigineVista3D.x, rito.CoordAssY(k) - R2S3D.OrigineVista3D.y, rito.CoordAssZ(k) - R2S3D.OrigineVista3D.z)))
                                    GBuffers.BufferGraphicTemp.DrawString(k.ToString.Trim, f, Brushes.Red, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)) + 5, R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)) + 2)
                                    GBuffers.BufferGraphicTemp.FillEllipse(Brushes.Orange, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordAssX(k) - R2S3D.OrigineVista3D.x, rito.CoordAssY(k) - R2S3D.OrigineVista3D.y, rito.CoordAssZ(k) - R2S3D.OrigineVista3D.z)) - 3, R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordAssX(k) - R2S3D.OrigineVista3D.x, rito.CoordAssY(k) - R2S3D.OrigineVista3D.y, rito.CoordAssZ(k) - R2S3D.OrigineVista3D.z)) - 3, 6, 6)
                                    If mImmagineTarghet3D Is Nothing Then mImmagineTarghet3D = My.Resources.Resources.targhet
                                    GBuffers.BufferGraphicTemp.DrawImage(mImmagineTarghet3D, CInt(R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)) - 8), CInt(R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.CoordRelX(k) - R2S3D.OrigineVista3D.x, rito.CoordRelY(k) - R2S3D.OrigineVista3D.y, rito.CoordRelZ(k) - R2S3D.OrigineVista3D.z)) - 8))
                                Next
                            End If
                        End If
                        If rito.CmdIS.VarCmdS = 3 Then
                            viola.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                            GBuffers.BufferGraphicTemp.DrawLine(viola, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                        End If

                    Case "nuvsposta", "dislincostr"
                        ' Step 3 only: a dashed line from P1Click to the cursor.
                        If rito.CmdIS.VarCmdS = 3 Then
                            viola.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                            GBuffers.BufferGraphicTemp.DrawLine(viola, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                        End If

                    Case MsgLoader.GetMsg(1122), "distpfmis", "distpftaf" 'DISTANZA PE T
                        ' Step 2 draws a dashed line and the 3D length label, built the same way
                        ' as for the line command.
                        If rito.CmdIS.VarCmdS = 2 Then
                            viola.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                            GBuffers.BufferGraphicTemp.DrawLine(viola, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                            If rito.InfoCursore = 1 Or rito.InfoCursore = 4 Or rito.InfoCursore = 5 Or rito.InfoCursore = 6 Then
                                GBuffers.BufferGraphicTemp.TranslateTransform(R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x + (PosFine.x - CmdExternalData.P1Click.x) / 2.0#, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y + (PosFine.y - CmdExternalData.P1Click.y) / 2.0#, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z + (PosFine.z - CmdExternalData.P1Click.z) / 2.0#)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x + (PosFine.x - CmdExternalData.P1Click.x) / 2.0#, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y + (PosFine.y - CmdExternalData.P1Click.y) / 2.0#, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z + (PosFine.z - CmdExternalData.P1Click.z) / 2.0#)))
                                a = From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z) - From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)
                                b = From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z) - From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)
                                ThpCAD.Azimut(a, b, c)
                                ThpCAD.AzimutToDirez(c)
                                If c >= Math.PI / 2.0# And c <= 3 * Math.PI / 2.0# Then
                                    GBuffers.BufferGraphicTemp.RotateTransform(Convert.ToSingle((c - Math.PI) * 180.0# / Math.PI))
                                Else
                                    GBuffers.BufferGraphicTemp.RotateTransform(Convert.ToSingle(c * 180.0# / Math.PI))
                                End If
                                GBuffers.BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1873) + NumFormat.MyOutFormat(Math.Sqrt(Math.Pow(PosFine.x - CmdExternalData.P1Click.x, 2.0#) + Math.Pow(PosFine.y - CmdExternalData.P1Click.y, 2.0#) + Math.Pow(PosFine.z - CmdExternalData.P1Click.z, 2.0#)), CubeOfficeAppCore.var_global.dec_mis, 0), f, Brushes.Gray, 0, 0)
                                GBuffers.BufferGraphicTemp.ResetTransform()
                            End If
                        End If

                    Case MsgLoader.GetMsg(1123) 'DISTRAMPA
                        If rito.CmdIS.VarCmdS = 2 Then
                            viola.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                            GBuffers.BufferGraphicTemp.DrawLine(viola, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                        End If
                        ' Step 2 draws one dashed line from P1Click. Step 3 draws the dashed path
                        ' P1Click, P2Click, cursor.
                        If rito.CmdIS.VarCmdS = 3 Then
                            viola.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                            GBuffers.BufferGraphicTemp.DrawLine(viola, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)))
                            GBuffers.BufferGraphicTemp.DrawLine(viola, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P2Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P2Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P2Click.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, PosFine.x - R2S3D.OrigineVista3D.x, PosFine.y - R2S3D.OrigineVista3D.y, PosFine.z - R2S3D.OrigineVista3D.z)))
                        End If

                    Case MsgLoader.GetMsg(1306), MsgLoader.GetMsg(1307), MsgLoader.GetMsg(1308), MsgLoader.GetMsg(1309), MsgLoader.GetMsg(1310), MsgLoader.GetMsg(1345), MsgLoader.GetMsg(1346), MsgLoader.GetMsg(1347), MsgLoader.GetMsg(1348), MsgLoader.GetMsg(1349) 'superfcollab, ruotasez, specchiosez, estendi, esplodi
                        ' From step 2 on, each stored point VettCoord(1 to NumVC) gets a 10 px
                        ' blue dot. Step 10 also passes this test and adds a 12 px coral dot on
                        ' P1Click.
                        If rito.CmdIS.VarCmdS > 1 Then
                            For k As Integer = 1 To rito.NumVC
                                GBuffers.BufferGraphicTemp.FillEllipse(Brushes.Blue, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.VettCoord(k).x - R2S3D.OrigineVista3D.x, rito.VettCoord(k).y - R2S3D.OrigineVista3D.y, rito.VettCoord(k).z - R2S3D.OrigineVista3D.z)) - 5, R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, rito.VettCoord(k).x - R2S3D.OrigineVista3D.x, rito.VettCoord(k).y - R2S3D.OrigineVista3D.y, rito.VettCoord(k).z - R2S3D.OrigineVista3D.z)) - 5, 10, 10)
                            Next
                        End If
                        If rito.CmdIS.VarCmdS = 10 Then 'arraypolar
                            GBuffers.BufferGraphicTemp.FillEllipse(Brushes.Coral, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)) - 6, R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, x1, y1, cx1, cy1, CmdExternalData.P1Click.x - R2S3D.OrigineVista3D.x, CmdExternalData.P1Click.y - R2S3D.OrigineVista3D.y, CmdExternalData.P1Click.z - R2S3D.OrigineVista3D.z)) - 6, 12, 12)
                        End If

                End Select
            Catch ex As System.OverflowException
                gr.Dispose()
                f.Dispose()
                br.Dispose()
                blu.Dispose()
                viola.Dispose()
                Vis3D = Nothing
                Exit Sub
            Catch ex As Exception
                ' Any other failure is shown in an error message box, then execution continues to
                ' the blit, so whatever was drawn before the error still appears.
                Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1879) + vbCrLf + ex.Message, MsgLoader.GetMsg(458), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            End Try
            ' Vis3D is released after the previews; the next move rebuilds it from the view as it
            ' is then.
            Vis3D = Nothing
        End If

        'Disegno immagine
        If Not GBuffers.BufferBitmapTemp Is Nothing Then
            ' The temporary buffer, now holding the crosshair, highlights and previews, is copied
            ' onto the picture box. When the selection button is off, the buffer is copied as
            ' earlier drawing left it.
            Using gSchermo As Graphics = PicCAD3D.CreateGraphics
                gSchermo.DrawImage(GBuffers.BufferBitmapTemp, 0, 0)
            End Using
        End If
        'vfinestra
        If CubeOfficeAppCore.var_global.FinestraZoom Then
            ' When the zoom-window option is on, rito.mCAD2DWindow is given the cursor pixel
            ' position through FinestraDiZoom.
            rito.mCAD2DWindow.FinestraDiZoom(e.X, e.Y)
        End If
        ' Normal exit: the five GDI objects created for this move are disposed, as on every early
        ' exit above.
        gr.Dispose()
        f.Dispose()
        br.Dispose()
        blu.Dispose()
        viola.Dispose()
        ' The picture box takes input focus on every move that reaches this point.
        PicCAD3D.Focus()
    End Sub

End Class

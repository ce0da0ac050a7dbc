' Handles mouse, keyboard, resize and wheel events on the plan picture box, and redraws the plan
' view. All handlers share the viewport held in R2S2D: the real-coordinate limits vwpMin/vwpMax,
' the pixel size vwpFin and the scale FattScreen. Each handler that changes the viewport must call
' FattoreScalaPixel before any ScreenToReal or RealToScreen conversion, and only then call
' RigeneraGrafica. RigeneraGrafica passes the plan buffer to DisegnaGrafica. DisegnaGrafica clears
' the buffer, hands the geometry to mdl_DisegnaGrafica, and then draws command markers,
' topographic points with their labels, selection contours and the axis icon on top. It then
' copies the buffer bitmap to the control and updates the panoramic view.
Imports CubeDoc.Types
Imports CubeDoc
Imports CubeDoc.CubeDocument
Imports System.Drawing.Text

Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Math

Imports System.IO
Imports System.Drawing.Drawing2D
Imports CubeDoc.CubeModelli
Imports CubeCustomComponents
Imports AppShared
Imports AppSharedCS
Imports CubeOfficeAppCore
Imports CubeReports

Partial Public Class frm_CAD2D
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Mouse release on the plan does three jobs: it completes a window selection, ends a dynamic
    ''' pan started by a command, and ends a middle-button pan.
    ''' </summary>
    Private Sub PicCADPianta_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) _
        Handles PicCADPianta.MouseUp

        ' The rito state is shared with other windows, so a release is ignored unless the plan is
        ' the active window.
        If rito.getActiveWindow() <> CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.Pianta Then Exit Sub

        Dim cDoc As CubeDocument
        Dim DisPianta As CubeEntDisPianta
        Dim Layers As CubeLayers
        Dim PuntiTopo As CubePuntiTopo
        cDoc = getActiveDocument()
        DisPianta = cDoc.GetEntDisPianta
        Layers = cDoc.GetLayers
        PuntiTopo = cDoc.GetPuntiTopo

        'gestione della selezione con finestra
        If rito.SelFin = True Then
            ' The release point, converted to real coordinates, becomes the second corner of the
            ' selection window; P1Click is the first corner.
            CmdExternalData.P2Click.x = R2S2D.ScreenToRealX(e.X)
            CmdExternalData.P2Click.y = R2S2D.ScreenToRealY(e.Y)
            ' gestione degli zoom  in uscita .al minimo zoom-out
            If Abs(CmdExternalData.P1Click.x - CmdExternalData.P2Click.x) < Teta Or Abs(CmdExternalData.P1Click.y - CmdExternalData.P2Click.y) < Teta Then
                ' If either side of the window is narrower than Teta, the window counts as
                ' degenerate: window mode is cleared and nothing is selected.
                rito.SelFin = False
                Exit Sub
            End If
            ' The corners are put in order so P1 holds the minimum and P2 the maximum. Only an X
            ' swap sets ResetP2_P1, so the flag records a right-to-left drag. Example: P1.x=10,
            ' P2.x=4 becomes P1.x=4, P2.x=10 with ResetP2_P1=True.
            Dim WC As Double, ResetP2_P1 As Boolean
            If CmdExternalData.P1Click.x > CmdExternalData.P2Click.x Then
                WC = CmdExternalData.P1Click.x
                CmdExternalData.P1Click.x = CmdExternalData.P2Click.x
                CmdExternalData.P2Click.x = WC
                ResetP2_P1 = True
            End If
            If CmdExternalData.P1Click.y > CmdExternalData.P2Click.y Then
                WC = CmdExternalData.P1Click.y
                CmdExternalData.P1Click.y = CmdExternalData.P2Click.y
                CmdExternalData.P2Click.y = WC
            End If
            ' The selection routine receives the ordered window plus the drag-direction flag.
            SelezioneConFinestra(DisPianta, ResetP2_P1)

            ' Window mode is cleared before the topographic points are told the selection has
            ' ended.
            rito.SelFin = False
            PuntiTopo.NotifyEndSelection()
        End If


        ' A dynamic pan under the command given by message 1095 ends on any button release. A full
        ' redraw (Fast=False) follows, and the handler returns without checking for a
        ' middle-button pan.
        If rito.CmdIS.VarCmdP = MsgLoader.GetMsg(1095) And rito.PanDin = True Then
            rito.PanDin = False

            RigeneraGrafica(False)
            Exit Sub
        End If

        ' Releasing the middle button ends a pan. The normal cursor is rebuilt from the embedded
        ' sel_norm resource, and the view gets a full redraw.
        If e.Button = Windows.Forms.MouseButtons.Middle And rito.PanDin = True Then
            ' lo riporto a zero
            PicCADPianta.Cursor = New Cursor(New System.IO.MemoryStream(My.Resources.sel_norm))
            rito.PanDin = False
            RigeneraGrafica(False)
        End If
    End Sub

    ''' <summary>
    ''' Key presses are forwarded to rito only while the plan is the active window.
    ''' </summary>
    Private Sub PicCADPianta_PreviewKeyDown(sender As System.Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) _
        Handles PicCADPianta.PreviewKeyDown
        If rito.getActiveWindow() <> CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.Pianta Then Exit Sub
        rito.EventiTastieraPianta(e)
    End Sub

    ''' <summary>
    ''' While the form is minimised the viewport is left unchanged, so it keeps the last real size
    ''' of the control.
    ''' </summary>
    Private Sub PicCADPianta_Resize(sender As System.Object, e As System.EventArgs) Handles PicCADPianta.Resize
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        ' The pixel size of the viewport follows the control, and the scale is recomputed before
        ' the view is initialised.
        R2S2D.vwpFinX = PicCADPianta.Width
        R2S2D.vwpFinY = PicCADPianta.Height
        R2S2D.FattoreScalaPixel(R2S2D.vwpFinX, R2S2D.vwpFinY, True)
        Try
            ' If view initialisation fails, a message is shown and the handler returns without
            ' redrawing.
            InizializzaVista(0)
        Catch ex As Exception
            MessageBox.Show(ex.Message + vbCrLf + MsgLoader.GetMsg(470), MsgLoader.GetMsg(458),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        ' The redraw is full quality because a resize is a single event.
        RigeneraGrafica(False)
    End Sub

    ' _______________________________________________________________________
    '
    ' modificata x intergrazione elementi flottanti
    ' ultima modifica 5-3-2009
    '
    '_________________________________________________________________________
    Private Sub PicCADPianta_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles PicCADPianta.MouseWheel
        ' Wheel zoom keeps the real point under the cursor fixed while the view limits grow or
        ' shrink.
        rito.ContIntelliList = 0
        'aggiorno le coordinate relative al centro di zoom
        If MouseStop = False Then
            ' The zoom centre is captured only while MouseStop is False. Once MouseStop is set,
            ' later wheel events reuse the same centre, so a burst of notches zooms about one
            ' point.
            WZCenterX = R2S2D.ScreenToRealX(e.X)
            WZCenterY = R2S2D.ScreenToRealY(e.Y)

            MouseStop = True
            LastMouseStopTime = System.DateTime.Now.Ticks
        End If
        'zoom in

        If e.Delta > 0 Then
            ' riduzione degli estremi della visuale
            R2S2D.vwpMaxY = R2S2D.vwpMaxY - rito.FattZoom / R2S2D.FattScreen
            ' Each edge moves inward by FattZoom/FattScreen real units, a constant number of
            ' pixels. Example: FattZoom=20 and FattScreen=2 px per unit move each edge 10 units.
            R2S2D.vwpMaxX = R2S2D.vwpMaxX - rito.FattZoom / R2S2D.FattScreen
            R2S2D.vwpMinY = R2S2D.vwpMinY + rito.FattZoom / R2S2D.FattScreen
            R2S2D.vwpMinX = R2S2D.vwpMinX + rito.FattZoom / R2S2D.FattScreen
            ' controlli di chiusura, se avviene si ritorna indietro
            If R2S2D.vwpMinY >= R2S2D.vwpMaxY Then
                ' If an axis would collapse, only that axis is restored. X and Y are checked
                ' separately, so one axis can zoom while the other stays put.
                R2S2D.vwpMinY = R2S2D.vwpMinY - rito.FattZoom / R2S2D.FattScreen
                R2S2D.vwpMaxY = R2S2D.vwpMaxY + rito.FattZoom / R2S2D.FattScreen
            End If
            If R2S2D.vwpMinX >= R2S2D.vwpMaxX Then
                R2S2D.vwpMinX = R2S2D.vwpMinX - rito.FattZoom / R2S2D.FattScreen
                R2S2D.vwpMaxX = R2S2D.vwpMaxX + rito.FattZoom / R2S2D.FattScreen
            End If
        End If

        'zoom out
        If e.Delta < 0 Then
            ' aumento degli estremi della visuale
            R2S2D.vwpMaxY = R2S2D.vwpMaxY + rito.FattZoom / R2S2D.FattScreen
            ' Zoom-out has no upper limit on the viewport extent.
            R2S2D.vwpMaxX = R2S2D.vwpMaxX + rito.FattZoom / R2S2D.FattScreen
            R2S2D.vwpMinY = R2S2D.vwpMinY - rito.FattZoom / R2S2D.FattScreen
            R2S2D.vwpMinX = R2S2D.vwpMinX - rito.FattZoom / R2S2D.FattScreen
        End If
        ' The scale must be recomputed here, because the conversion of e.X and e.Y just below
        ' depends on the new limits.
        R2S2D.FattoreScalaPixel(R2S2D.vwpFinX, R2S2D.vwpFinY, True)

        ' WK is the real point now under the cursor. Shifting both limits by WK minus the centre
        ' puts the centre back under the cursor without changing the extent. Example: centre x=100
        ' and WK.x=103 means both X limits drop by 3.
        Dim WK As New co2d
        WK.x = R2S2D.ScreenToRealX(e.X)
        WK.y = R2S2D.ScreenToRealY(e.Y)

        R2S2D.vwpMaxX = R2S2D.vwpMaxX - (WK.x - WZCenterX)
        R2S2D.vwpMinX = R2S2D.vwpMinX - (WK.x - WZCenterX)
        R2S2D.vwpMaxY = R2S2D.vwpMaxY - (WK.y - WZCenterY)
        R2S2D.vwpMinY = R2S2D.vwpMinY - (WK.y - WZCenterY)

        ' The wheel uses a reduced redraw and then refreshes the screen.
        RigeneraGrafica(True)

        RefreshScreen()
    End Sub

    '___________________________________________________________________________________________
    '
    ' modificata x intergrazione elementi flottanti
    ' ultima modifica 5-3-2009
    '___________________________________________________________________________________________
    Public Sub FattoreGraficaPianta()
        ' Runs the same sizing and scale step as the resize handler, without initialising the view
        ' or redrawing.
        R2S2D.vwpFinX = PicCADPianta.Width
        R2S2D.vwpFinY = PicCADPianta.Height
        R2S2D.FattoreScalaPixel(R2S2D.vwpFinX, R2S2D.vwpFinY, True)
    End Sub

    '___________________________________________________________________________________________
    '
    ' modificata x intergrazione elementi flottanti
    ' ultima modifica 25-4-2008
    '
    ' ultima modifica 26.01.2009
    '   aggiunta opzione parametro fast per ridurre tipo di
    '   disegno durante eventi Long operation MouseWheel
    '___________________________________________________________________________________________
    Sub RigeneraGrafica(Fast As Boolean)

        Try

            ' controllo del minimo ritardo tra i comandi di rigenerazione- l'adeguamento e medio in funzione dell sistema di puntamento e dell'utilizzo 
            ' del mouse-wheel
            LastRegenTime = Date.Now.Ticks
            ' LastRegenTime marks when the redraw started, and RegenPending records whether it was
            ' a reduced one.
            RegenPending = Fast
            ' Draws into the plan buffer with NoVideo=False, so the result is also copied to the
            ' screen. Any exception is shown in a message box and is not passed on.
            DisegnaGrafica(GBuffers.BufferGraphicPianta, Fast, False)

        Catch ex As Exception
            MessageBox.Show(ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the settings object that the shared drawing module needs: the target buffer, the
    ''' surface, view state, the coordinate transform, and a clipper.
    ''' </summary>
    Function InitNewDisegnaGraficaParams _
        (BufferGraphic As CubeOfficeAppCore.ExtendedGraphics, Fast As Boolean, NoVideo As Boolean,
         clearSurface As Boolean) _
        As DisegnaGraficaParams
        Dim cl As New CubeNativeUtils.Clipper2D
        ' The clipper is bounded by the current control size, while the buffer clip region uses
        ' vwpFin. The two match only after vwpFin has been updated from the control.
        cl.SetClipBounds(0, 0, PicCADPianta.Size.Width, PicCADPianta.Size.Height)
        Dim DP As DisegnaGraficaParams
        DP = New DisegnaGraficaParams
        DP.clipper = cl
        DP.BufferGraphic = BufferGraphic
        DP.Fast = Fast
        DP.NoVideo = NoVideo
        DP.surface = PicCADPianta
        DP.ZoomRasON = rito.ZoomRasON
        DP.RasterBordo = rito.RasterBordo
        DP.rito = rito
        DP.R2S = R2S2D
        DP.BufferGraphic.SetClipRegion _
            (New Region(New Rectangle(0, 0, R2S2D.vwpFinX, R2S2D.vwpFinY)))

        ' Clearing with the control's background colour makes the redraw start from an empty
        ' image.
        If clearSurface = True Then DP.BufferGraphic.Clear(DP.surface.BackColor)
        Return DP
    End Function

    ''' <summary>
    ''' Redraws the whole plan into BufferGraphic. Drawing order matters, because later items are
    ''' painted over earlier ones.
    ''' </summary>
    Friend Sub DisegnaGrafica(ByVal BufferGraphic As ExtendedGraphics, ByVal Fast As Boolean, ByVal NoVideo As Boolean)


        ' There is nothing to draw into when there is no buffer or the control has zero size.
        If IsNothing(BufferGraphic) Then Exit Sub
        If (PicCADPianta.Size.Width <= 0 Or PicCADPianta.Size.Height <= 0) Then Exit Sub

        Dim cDoc As CubeDocument = getActiveDocument()
        Dim Layers As CubeLayers = cDoc.GetLayers
        Dim PuntiTopo As CubePuntiTopo = cDoc.GetPuntiTopo

        ' istanzio il nuovo gestore di linee
        Dim LinTable As CubeLineTable = cDoc.GetLineTable
        ' The module draws the geometry first, on the cleared buffer; everything below overlays
        ' it.
        Dim DP = InitNewDisegnaGraficaParams(BufferGraphic, Fast, NoVideo, True)
        mdl_DisegnaGrafica.DisegnaGrafica(DP)

        ' In step 2 of the vernorm and adattalib commands, a flag marks each stored relative
        ' coordinate.
        If (rito.CmdIS.VarCmdP = "vernorm" And rito.CmdIS.VarCmdS = 2) _
            Or (rito.CmdIS.VarCmdP = "adattalib" And rito.CmdIS.VarCmdS = 2) Then

            Dim imaFlag As New Bitmap(My.Resources.bandiera)
            imaFlag.MakeTransparent(Color.Magenta)
            ' The loop starts at index 1, so element 0 of CoordRelX/CoordRelY is never drawn. The
            ' offsets place the image point 16 px right and 32 px down from its corner on the
            ' coordinate.
            For IMF = 1 To rito.CoordRelX.GetUpperBound(0)
                BufferGraphic.DrawImage _
                    (imaFlag _
                    , CInt(R2S2D.RealToScreenX(rito.CoordRelX(IMF)) - 16) _
                    , CInt(R2S2D.RealToScreenY(rito.CoordRelY(IMF)) - 32))
            Next
            imaFlag.Dispose()
        End If
        'brush di scrittura nomi, pthere de pt edificati, staz coo riferim
        Dim Ybrush As New SolidBrush(Color.FromArgb(64, Color.Yellow))

        ' PenNull is a single pen reused for every overlay below. Its width, colour, dash and caps
        ' are changed and reset along the way.
        Dim PenNull As New Pen(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(6))
        PenNull.Width = 1
        ' brush di pulizia
        Dim WBrush As SolidBrush = New SolidBrush(PicCADPianta.BackColor)
        'brush di selezione
        Dim Mbrush As SolidBrush = New SolidBrush(Color.FromArgb(64, Color.White))

        Dim path As GraphicsPath = New GraphicsPath    'selezione
        Dim path1 As GraphicsPath = New GraphicsPath
        Dim PenYel As Pen = New Pen(Color.Yellow)

        'QUESTO BLOCCO E'PER IL MOMENTO VALIDO SOLO PER MISUR IN DISPOSTTIVO MOBILE
        If rito.CmdIS.VarCmdP = "mistps" And rito.CmdIS.VarCmdS = 2 Then
            ' In step 2 of mistps, a dashed violet arrow links P1Click to P2Click, with a prism
            ' drawn at P1 and a station at P2. Each 16x32 icon is shifted by -8,-32, so it sits
            ' centred above its point.
            Dim imaStaz As New Bitmap(My.Resources.staz_cele)
            Dim imaPrisma As New Bitmap(My.Resources.prisma)

            PenNull.Width = 4
            PenNull.DashStyle = DashStyle.Dash
            PenNull.StartCap = LineCap.ArrowAnchor
            PenNull.Color = Color.BlueViolet

            BufferGraphic.DrawLine(PenNull, R2S2D.RealToScreenX(CmdExternalData.P1Click.x), R2S2D.RealToScreenY(CmdExternalData.P1Click.y), _
                                              R2S2D.RealToScreenX(CmdExternalData.P2Click.x), R2S2D.RealToScreenY(CmdExternalData.P2Click.y))


            BufferGraphic.DrawImage(imaPrisma, R2S2D.RealToScreenX(CmdExternalData.P1Click.x) - 8, _
                                           R2S2D.RealToScreenY(CmdExternalData.P1Click.y) - 32, 16, 32)
            BufferGraphic.DrawImage(imaStaz, R2S2D.RealToScreenX(CmdExternalData.P2Click.x) - 8, R2S2D.RealToScreenY(CmdExternalData.P2Click.y) - 32, 16, _
                                           32)

            ' The width and start cap are restored here; the dash style is reset before the points
            ' are drawn.
            PenNull.Width = 1
            PenNull.StartCap = LineCap.Flat

            imaStaz.Dispose()
            imaPrisma.Dispose()
        End If

        ' In steps 4 and 5 of tpspicch, VettCoord(1) gets the station icon, (2) the arrow icon and
        ' (3) the stake icon. A green line joins 1 to 2, and a violet line joins 1 to 3. Step 5
        ' also needs VettCoord(4), which gets a prism and a red line from 1.
        If rito.CmdIS.VarCmdP = "tpspicch" And (rito.CmdIS.VarCmdS = 4 Or rito.CmdIS.VarCmdS = 5) Then
            Dim imaStaz As New Bitmap(My.Resources.staz_cele)
            Dim imaPicch As New Bitmap(My.Resources.picch_1632)
            Dim imaPrisma As New Bitmap(My.Resources.freccia_or)

            PenNull.Width = 2
            PenNull.DashStyle = DashStyle.Dash
            PenNull.Color = Color.Green
            BufferGraphic.DrawLine(PenNull, R2S2D.RealToScreenX(rito.VettCoord(1).x), R2S2D.RealToScreenY(rito.VettCoord(1).y), _
                                              R2S2D.RealToScreenX(rito.VettCoord(2).x), R2S2D.RealToScreenY(rito.VettCoord(2).y))

            PenNull.Color = Color.BlueViolet
            BufferGraphic.DrawLine(PenNull, R2S2D.RealToScreenX(rito.VettCoord(1).x), R2S2D.RealToScreenY(rito.VettCoord(1).y), _
                                              R2S2D.RealToScreenX(rito.VettCoord(3).x), R2S2D.RealToScreenY(rito.VettCoord(3).y))

            BufferGraphic.DrawImage(imaStaz, R2S2D.RealToScreenX(rito.VettCoord(1).x) - 8, _
                                           R2S2D.RealToScreenY(rito.VettCoord(1).y) - 32, 16, _
                                           32)
            BufferGraphic.DrawImage(imaPrisma, R2S2D.RealToScreenX(rito.VettCoord(2).x) - 8, _
                                           R2S2D.RealToScreenY(rito.VettCoord(2).y) - 32, 16, _
                                           32)
            BufferGraphic.DrawImage(imaPicch, R2S2D.RealToScreenX(rito.VettCoord(3).x) - 8, _
                                           R2S2D.RealToScreenY(rito.VettCoord(3).y) - 32, 16, _
                                           32)
            If rito.CmdIS.VarCmdS = 5 Then
                Dim imaPrisma1 As New Bitmap(My.Resources.prisma)

                PenNull.Color = Color.Red

                BufferGraphic.DrawLine(PenNull, R2S2D.RealToScreenX(rito.VettCoord(1).x), R2S2D.RealToScreenY(rito.VettCoord(1).y), _
                                              R2S2D.RealToScreenX(rito.VettCoord(4).x), R2S2D.RealToScreenY(rito.VettCoord(4).y))

                BufferGraphic.DrawImage(imaPrisma1, R2S2D.RealToScreenX(rito.VettCoord(4).x) - 8, _
                                            R2S2D.RealToScreenY(rito.VettCoord(4).y) - 32, 16, _
                                            32)
                imaPrisma1.Dispose()
            End If
            PenNull.Width = 1
            ' Resets the end cap and width so that these markers do not affect the pen used for
            ' the points.
            PenNull.EndCap = LineCap.Flat

            imaStaz.Dispose()
            imaPicch.Dispose()
            imaPrisma.Dispose()
        End If

        ' The points are addressed by a 1-based index from 1 to GetCount.
        Dim Count As Integer = PuntiTopo.GetCount

        ' The pen is made solid with flat caps again, so point symbols are never drawn dashed or
        ' with arrows, whichever overlay ran before.
        PenNull.DashStyle = DashStyle.Solid
        PenNull.EndCap = LineCap.Flat
        PenNull.StartCap = LineCap.Flat

        If PenNull.Width = 0 Then PenNull.Width = 1

        ' Start values for the last text and symbol colour indices; -2 is not a colour index used
        ' by the points.
        Dim oldcolor As Integer = -2, oldBrushcolor As Integer = -2
        Dim oldFont As Font
        ' Default label font. Relabel mode measures and draws its text with this font, which is
        ' not scaled with the zoom.
        oldFont = New Font("Arial", rito.PtDimEtic, FontStyle.Regular)

        PenNull.Color = Color.DarkBlue
        ' A one-element array reused as the text anchor for each point.
        Dim punto(0) As PointF

        For I = 1 To Count
            Dim PuntoTopo = PuntiTopo.PointByIndex(I)
            ' The point's layer index selects the layer that supplies the default colours, the
            ' switches and the name.
            Dim Layer = Layers.LayerByIndex(PuntoTopo.Layer)

            'ora faccio la disegnazione della sola geometria poiché le linee sono quelle di default
            'modifica del 8-3-2019
            If Layers.IsLayerVisible(PuntoTopo.Layer) And Not PuntoTopo.IsDeleted() And PuntoTopo.Tipo > -1 _
                AndAlso Not OutOfLimit2D(PuntoTopo) Then

                ' A point is drawn only if its layer is visible, it is not deleted, its Tipo is 0
                ' or more, and it lies inside the 2D limits. PtModoRil=False draws symbols and
                ' scaled labels; True draws boxed labels.
                If rito.PtModoRil = False Then
                    Dim colorPunto As Integer
                    'calcolo il colore delle scritte nei punti
                    If PuntoTopo.ColoreTxt = -1 Then
                        ' A text colour of -1 means the point inherits its layer's colour;
                        ' otherwise its own colour-table index is used.
                        colorPunto = Layer.Colore
                    Else
                        colorPunto = PuntoTopo.ColoreTxt
                    End If
                    If oldBrushcolor <> colorPunto Then Ybrush.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(colorPunto) _
                        Else oldBrushcolor = colorPunto

                    Dim colorSimbolo As Integer
                    'calcolo il colore dei simboli nei punti
                    If PuntoTopo.ColoreSimb = -1 Then
                        ' The symbol colour follows the same rule, with -1 meaning the layer
                        ' colour.
                        colorSimbolo = Layer.Colore
                    Else
                        colorSimbolo = PuntoTopo.ColoreSimb
                    End If
                    If oldcolor <> colorSimbolo Then PenNull.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(colorSimbolo) _
                        Else oldcolor = colorSimbolo

                    'disegno punto
                    If Layer.SimbOFF = False Then _
                        GrafPianta.DisegnaSimboloPuntoTopo(I, PenNull, PuntoTopo.Pos.x, PuntoTopo.Pos.y, BufferGraphic)

                    ' The label is anchored at the point position plus its own offset, given in
                    ' real units.
                    If Layer.NomiOFF = False Then
                        punto(0).X = R2S2D.RealToScreenX(PuntoTopo.Pos.x + PuntoTopo.OffsetX)
                        punto(0).Y = R2S2D.RealToScreenY(PuntoTopo.Pos.y + PuntoTopo.OffsetY)

                        ' calcolo grandezza font in base al fattore scarla e correzione dimensioni carattere
                        Dim wsize As Single = (PuntoTopo.HFont / 1000 * CharFact * R2S2D.FattScreen)

                        ' The font size scales with zoom: HFont/1000*CharFact*FattScreen. Example:
                        ' HFont=2000, CharFact=1, FattScreen=5 gives 10. The floor of 2 means only
                        ' the 3000 ceiling can skip a label.
                        If wsize < 2 Then wsize = 2
                        If wsize > 0.1 And wsize < 3000 Then
                            oldFont.Dispose()
                            ' A new font is built for each point from the point's own font name
                            ' and size.
                            oldFont = New Font(PuntoTopo.NomeFont, wsize, FontStyle.Regular)

                            Dim pstr As String
                            Dim ndec As Integer
                            ' The label template has its placeholders replaced by point data.
                            ' Coordinates use dec_coordScreen decimals, elevation uses
                            ' dec_quotaScreen, and the three standard deviations use dec_scarti.
                            pstr = PuntoTopo.Etichetta.Replace("[nome]", PuntoTopo.Nome).Replace(
                                "[descrizione]", PuntoTopo.Descrizione).
                                Replace("[codice]", PuntoTopo.Code).Replace(
                                    "[coordx]",
                                    NumFormat.MyOutFormat(PuntoTopo.Pos.x,
                                                          dec_coordScreen, 0)).Replace(
                                        "[coordy]",
                                        NumFormat.MyOutFormat(PuntoTopo.Pos.y,
                                                              dec_coordScreen, 0)).
                                Replace(
                                    "[quota]",
                                    NumFormat.MyOutFormat(PuntoTopo.Pos.z,
                                                          dec_quotaScreen, 0)).
                                Replace("[layer]", Layer.Nome).
                                Replace(
                                    "[sqmx]",
                                    NumFormat.MyOutFormat(PuntoTopo.sqmE,
                                                          dec_scarti, 0)).
                                Replace(
                                    "[sqmy]",
                                    NumFormat.MyOutFormat(PuntoTopo.sqmN,
                                                          dec_scarti, 0)).
                                Replace(
                                    "[sqmz]",
                                    NumFormat.MyOutFormat(PuntoTopo.sqmZ,
                                                          dec_scarti, 0))

                            ' The text is split on CRLF into the shared StringUtils.StrEstr array,
                            ' and ndec gets the number of lines. The array must be read before any
                            ' other split replaces it.
                            ndec = StringUtils.estrai(vbCrLf, pstr)

                            ' The first line is drawn at full size; lines that are blank after
                            ' trimming are skipped.
                            If ndec >= 1 AndAlso StringUtils.StrEstr(0).Trim <> "" Then BufferGraphic.DrawString _
                                (StringUtils.StrEstr(0), oldFont, Ybrush, punto(0))
                            If ndec > 1 Then
                                ' Lines after the first use HFont-0.5, falling back to the full
                                ' size if that is not positive. Each line moves down wsize*1.35
                                ' px, for example 13.5 px at size 10. The minimum of 2 does not
                                ' apply here.
                                wsize = ((PuntoTopo.HFont - 0.5) / 1000 * CharFact * R2S2D.FattScreen)
                                If wsize <= 0 Then wsize = PuntoTopo.HFont / 1000 * CharFact * R2S2D.FattScreen
                                oldFont.Dispose()
                                oldFont = New Font(PuntoTopo.NomeFont, wsize, FontStyle.Regular)
                                For I1 As Integer = 2 To ndec
                                    punto(0).Y += wsize * 1.35
                                    If StringUtils.StrEstr(I1 - 1).Trim <> "" Then BufferGraphic.DrawString _
                                        (StringUtils.StrEstr(I1 - 1), oldFont, Ybrush, punto(0))
                                Next I1
                            End If

                            ' The per-point font is released once its label has been drawn.
                            oldFont.Dispose()
                        End If
                    End If

                    ' A Pregeo vertex gets a filled blue circle and a direction point gets an
                    ' outlined one. The diameter is DimSimb/2*FattScreen, and the circle is
                    ' centred on the point by subtracting half the diameter.
                    If PuntoTopo.IsPregeoVertexPt Then
                        Ybrush.Color = Color.Blue
                        BufferGraphic.FillEllipse _
                            (Ybrush, R2S2D.RealToScreenX(PuntoTopo.Pos.x) - (PuntoTopo.DimSimb / 4 * R2S2D.FattScreen) _
                            , R2S2D.RealToScreenY(PuntoTopo.Pos.y) - (PuntoTopo.DimSimb / 4 * R2S2D.FattScreen) _
                            , PuntoTopo.DimSimb / 2 * R2S2D.FattScreen, PuntoTopo.DimSimb / 2 * R2S2D.FattScreen)

                    ElseIf PuntoTopo.IsPregeoDirectionPt() Then
                        PenNull.Color = Color.Blue
                        BufferGraphic.DrawEllipse _
                            (PenNull, R2S2D.RealToScreenX(PuntoTopo.Pos.x) - (PuntoTopo.DimSimb / 4 * R2S2D.FattScreen) _
                            , R2S2D.RealToScreenY(PuntoTopo.Pos.y) - (PuntoTopo.DimSimb / 4 * R2S2D.FattScreen) _
                            , PuntoTopo.DimSimb / 2 * R2S2D.FattScreen, PuntoTopo.DimSimb / 2 * R2S2D.FattScreen)

                    End If
                Else ' modo Ril
                    ' Relabel mode builds the same substituted text, but draws it unsplit in a
                    ' box.
                    Dim imageText As String
                    imageText = PuntoTopo.Etichetta.Replace("[nome]", PuntoTopo.Nome).Replace("[descrizione]", _
                                                            PuntoTopo.Descrizione).
                        Replace("[codice]", PuntoTopo.Code).Replace("[coordx]",
                                                                    NumFormat.MyOutFormat(
                                                                        PuntoTopo.Pos.x,
                                                                        dec_coordScreen, 0)).
                        Replace("[coordy]",
                                NumFormat.MyOutFormat(
                                    PuntoTopo.Pos.y,
                                    dec_coordScreen, 0)).
                        Replace("[quota]",
                                NumFormat.MyOutFormat(
                                    PuntoTopo.Pos.z,
                                    dec_quotaScreen, 0)).
                        Replace("[layer]", Layer.Nome).Replace(
                            "[sqmx]",
                            NumFormat.MyOutFormat(PuntoTopo.sqmE,
                                                  dec_scarti, 0)).Replace(
                                                      "[sqmy]",
                                                      NumFormat.MyOutFormat(PuntoTopo.sqmN,
                                                                            dec_scarti, 0)).Replace(
                                                                                "[sqmz]",
                                                                                NumFormat.MyOutFormat(PuntoTopo.sqmZ,
                                                                                                      dec_scarti, 0))

                    ' The box is sized to the measured text, in the default font.
                    Dim sz As SizeF = BufferGraphic.MeasureString(imageText, oldFont)

                    punto(0).X = R2S2D.RealToScreenX(PuntoTopo.Pos.x)
                    punto(0).Y = R2S2D.RealToScreenY(PuntoTopo.Pos.y)
                    ' ottimizzo calcolando se lo stile è cambiato

                    Dim colorFondo As Integer
                    ' The box fill is the layer colour at alpha 160, so the drawing stays partly
                    ' visible beneath it.
                    colorFondo = Layers.LayerByIndex(PuntoTopo.Layer).Colore
                    If oldBrushcolor <> colorFondo Then
                        Ybrush.Color = Color.FromArgb(160, _
                                                CInt(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(colorFondo).R), _
                                                CInt(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(colorFondo).G), _
                                                CInt(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(colorFondo).B))

                    Else
                        oldBrushcolor = colorFondo
                    End If

                    ' A red 6x6 square is centred on the point. The label box starts 3 px to the
                    ' right of it and 3 px below.
                    BufferGraphic.FillRectangle(Brushes.Red, punto(0).X - 3, punto(0).Y - 3, 6, 6)
                    If Layer.NomiOFF = False Then
                        'ottimizzo calcolando se lo stile è cambiato

                        BufferGraphic.FillRectangle(Ybrush, punto(0).X + 3, punto(0).Y + 3, sz.Width, sz.Height)
                        BufferGraphic.DrawRectangle(PenNull, punto(0).X + 3, punto(0).Y + 3, sz.Width, sz.Height)


                        BufferGraphic.DrawString(imageText, oldFont, Brushes.Black, punto(0).X + 3, punto(0).Y + 3)
                    End If
                End If

                ' Selected points are highlighted, and their notable points are drawn only when no
                ' command is active.
                If PuntoTopo.Sel = True Then

                    rito.EvidenziaPuntoTopo(I)
                    If rito.CmdIS.VarCmdP = "" Then
                        PuntiNotevoliPuntoTopo(I, BufferGraphic)
                    End If

                End If
            End If
        Next I

        ' rettangoli di selezioni
        GrafPianta.DisegnaContorni(BufferGraphic, Ybrush, Mbrush, PenNull, PenYel)

        ' The axis icon sits at fixed pixel offsets from the bottom-left corner. The X arrow runs
        ' from (15, h-15) to (90, h-15), and the Y arrow from (15, h-15) up to (15, h-90). With
        ' SistCat set, the letters are E and N instead of X and Y.
        If rito.IconaAssi = True Then
            ' riferimento assoluto

            PenYel.Color = Color.Green
            PenYel.Width = 2
            PenYel.DashStyle = DashStyle.Solid
            Ybrush.Color = Color.Green



            ' disegno scritta
            oldFont = New Font("Arial", 10)

            ' prima freccia
            punto = New PointF(2) {}
            'disegnoFreccia
            punto(0).X = 90
            ' vwpFinY is the viewport height in pixels, so the icon follows the bottom edge when
            ' the control is resized.
            punto(0).Y = R2S2D.vwpFinY - 15
            punto(1).X = 80
            punto(1).Y = R2S2D.vwpFinY - 20
            punto(2).X = 80
            punto(2).Y = R2S2D.vwpFinY - 10

            BufferGraphic.DrawLine(PenYel, 15, R2S2D.vwpFinY - 15, punto(0).X, punto(0).Y)
            BufferGraphic.FillPolygon(Ybrush, punto)
            If SistCat = False Then
                BufferGraphic.DrawString("X", oldFont, Ybrush, punto(0).X + 5, punto(0).Y - 7)
            Else
                BufferGraphic.DrawString("E", oldFont, Ybrush, punto(0).X + 5, punto(0).Y - 7)
            End If

            ' seconda freccia
            PenYel.Color = Color.Red
            Ybrush.Color = Color.Red

            'disegnoFreccia
            punto(0).X = 15
            punto(0).Y = R2S2D.vwpFinY - 90
            punto(1).X = 10
            punto(1).Y = R2S2D.vwpFinY - 80
            punto(2).X = 20
            punto(2).Y = R2S2D.vwpFinY - 80

            BufferGraphic.DrawLine(PenYel, 15, R2S2D.vwpFinY - 15, 15, punto(0).Y)
            BufferGraphic.FillPolygon(Ybrush, punto)
            If SistCat = False Then
                BufferGraphic.DrawString("Y", oldFont, Ybrush, punto(0).X - 6, punto(0).Y - 20)
            Else
                BufferGraphic.DrawString("N", oldFont, Ybrush, punto(0).X - 6, punto(0).Y - 20)
            End If
            ' A cyan 10x10 square covers the origin where the two arrows meet.
            Ybrush.Color = Color.Cyan
            'disegnoquadratelloest
            punto = New PointF(3) {}

            punto(0).X = 10
            punto(0).Y = R2S2D.vwpFinY - 10
            punto(1).X = 10
            punto(1).Y = R2S2D.vwpFinY - 20
            punto(2).X = 20
            punto(2).Y = R2S2D.vwpFinY - 20
            punto(3).X = 20
            punto(3).Y = R2S2D.vwpFinY - 10
            BufferGraphic.FillPolygon(Ybrush, punto)

            oldFont.Dispose()
        End If

        ' Every GDI object created in this method is released before the image is shown.
        PenNull.Dispose()

        PenYel.Dispose()
        Ybrush.Dispose()
        WBrush.Dispose()
        path.Dispose()
        path1.Dispose()

        Mbrush.Dispose()

        ' disegno video -------------------------
        If NoVideo = False Then
            ' The finished image is shown by copying GBuffers.BufferGraphicPianta's bitmap,
            ' GBuffers.BufferBitmapPianta, onto the control at 0,0. Callers that pass NoVideo=True
            ' skip this step.
            If Not IsNothing(GBuffers.BufferBitmapPianta) Then
                Using gVideo = PicCADPianta.CreateGraphics()
                    gVideo.DrawImage(GBuffers.BufferBitmapPianta, 0, 0)
                End Using
            End If
        End If

        ' The panoramic view gets the visible rectangle in real coordinates. Screen Y grows
        ' downward, so the bottom row vwpFinY gives the minimum real Y and row 0 gives the
        ' maximum.
        If VistaPanoramica = True Then
            var_global.frm_vistapanor.MinRiqX = R2S2D.ScreenToRealX(0)
            var_global.frm_vistapanor.MinRiqY = R2S2D.ScreenToRealY(R2S2D.vwpFinY)
            var_global.frm_vistapanor.MaxRiqX = R2S2D.ScreenToRealX(R2S2D.vwpFinX)
            var_global.frm_vistapanor.MaxRiqY = R2S2D.ScreenToRealY(0)
            var_global.frm_vistapanor.DisegnaVistaPanoramica(False)
        End If

    End Sub
End Class

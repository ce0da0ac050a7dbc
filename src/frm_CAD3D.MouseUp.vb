' Handles mouse-up, wheel, key and resize events on the 3D picture box, plus helpers that set the
' pixel scale and redraw the view. Mouse-up ends whichever drag mode is flagged on rito: window
' selection, orbit or pan. For window selection it orders the two CmdExternalData click points
' into a rectangle before selecting. Wheel zoom changes the real-coordinate bounds in R2S3D,
' recomputes the scale, then shifts the bounds so the stored centre stays under the cursor. Resize
' rebuilds the off-screen bitmaps and graphics in GBuffers and then redraws.
Imports CubeOfficeAppCore
Imports AppShared
Imports AppSharedCS
Imports CubeDoc

Partial Public Class frm_CAD3D
    Inherits STX_ControlBehavior_Form

#Region "Gestione finestra MDI,ridimensionamento,ritaglio,zoom"

    ''' <summary>
    ''' Modes are tested in a fixed order: selection, then orbit, then pan. Only the first flag that
    ''' is set is handled, and the sub then exits.
    ''' </summary>
    Private Sub PicCAD3D_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCAD3D.MouseUp
        'Gestione mouse Up per il secondo click di selezione(selezione con finestra)
        '************************************************************************************
        If rito.SelFin = True Then
            ' The flag is cleared first, so both the early exit and a normal selection leave
            ' window-selection mode off.
            rito.SelFin = False
            Dim tmp As Double
            Dim trovato As Boolean

            Dim Piano As CubeEntDisPianta
            Piano = var_global.getActiveDocument().GetEntDisPianta

            'Prendo le coordinate reali della posizione del mouse in coordinate schermo
            CmdExternalData.P2Click.x = R2S3D.ScreenToRealX3D(e.X)
            ' P2Click is converted to real coordinates so it can be compared with P1Click in the
            ' same units.
            CmdExternalData.P2Click.y = R2S3D.ScreenToRealY3D(e.Y)

            ' A rectangle narrower or shorter than Teta in either axis is dropped without
            ' selecting. For example, if Teta were 0.01 and the two Y values differed by 0.005,
            ' the sub would exit here.
            If Math.Abs(CmdExternalData.P1Click.x - CmdExternalData.P2Click.x) < var_global.Teta Or Math.Abs(CmdExternalData.P1Click.y - CmdExternalData.P2Click.y) < var_global.Teta Then
                rito.SelFin = False
                Exit Sub
            End If 'Controllo per evitare SelFin con P1=P2
            ' After these swaps P1 holds the minimum and P2 the maximum on each axis. trovato is
            ' True only when the X values were swapped, so only the horizontal drag direction is
            ' passed on. For example, P1.x=10 and P2.x=4 become 4 and 10, with trovato True.
            If CmdExternalData.P1Click.x > CmdExternalData.P2Click.x Then
                tmp = CmdExternalData.P1Click.x
                CmdExternalData.P1Click.x = CmdExternalData.P2Click.x
                CmdExternalData.P2Click.x = tmp
                trovato = True
            Else
                trovato = False
            End If
            If CmdExternalData.P1Click.y > CmdExternalData.P2Click.y Then
                tmp = CmdExternalData.P1Click.y
                CmdExternalData.P1Click.y = CmdExternalData.P2Click.y
                CmdExternalData.P2Click.y = tmp
            End If
            SelezioneConFinestra3D(Piano, trovato)
            Exit Sub
        End If

        'Gestione mouse Up per il secondo click di Orbita3D(movimento della telecamera 3D)
        '*********************************************************************************
        If rito.Orbita3D = True Then
            ' Restores the cursor and ends the orbit with a non-fast redraw.
            PicCAD3D.Cursor = System.Windows.Forms.Cursors.Default
            rito.Orbita3D = False
            rito.RigeneraGrafica(False)
            Exit Sub
        End If

        'Gestione mouse Up per il secondo click di Pan(pan della vista corrente)  
        '*********************************************************************
        If rito.PanDin = True Then
            ' Pan ends the same way as orbit: cursor reset, flag cleared, full redraw.
            PicCAD3D.Cursor = System.Windows.Forms.Cursors.Default
            rito.PanDin = False
            rito.RigeneraGrafica(False)
            Exit Sub
        End If
    End Sub

    Private Sub PicCAD3D_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCAD3D.MouseWheel
        'Gestione ZoomDinamico3D con la ruota del mouse
        '**********************************************
        Dim PuntoReale As CubeDoc.Types.co2d

        rito.ContIntelliList = 0

        ' The zoom centre is captured only while MouseStop is False, so later wheel events reuse
        ' the first centre for as long as MouseStop stays True.
        If MouseStop = False Then
            WZCenterX = R2S3D.ScreenToRealX3D(e.X)
            WZCenterY = R2S3D.ScreenToRealY3D(e.Y)
            MouseStop = True
        End If
        ' Zoom in moves each bound inward by FattZoom/FattScreen3D. For example, with FattZoom 10
        ' and FattScreen3D 2, each side moves 5 units and the width shrinks by 10.
        If e.Delta > 0 Then
            'abbraccio
            R2S3D.MaxY3D = R2S3D.MaxY3D - rito.FattZoom / R2S3D.FattScreen3D
            R2S3D.MaxX3D = R2S3D.MaxX3D - rito.FattZoom / R2S3D.FattScreen3D
            R2S3D.MinY3D = R2S3D.MinY3D + rito.FattZoom / R2S3D.FattScreen3D
            R2S3D.MinX3D = R2S3D.MinX3D + rito.FattZoom / R2S3D.FattScreen3D
            ' If an axis's bounds meet or cross, that axis's step is undone, so the view never
            ' inverts and further zoom in stops there.
            If R2S3D.MinY3D >= R2S3D.MaxY3D Then
                R2S3D.MinY3D = R2S3D.MinY3D - rito.FattZoom / R2S3D.FattScreen3D
                R2S3D.MaxY3D = R2S3D.MaxY3D + rito.FattZoom / R2S3D.FattScreen3D
            End If
            If R2S3D.MinX3D >= R2S3D.MaxX3D Then
                R2S3D.MinX3D = R2S3D.MinX3D - rito.FattZoom / R2S3D.FattScreen3D
                R2S3D.MaxX3D = R2S3D.MaxX3D + rito.FattZoom / R2S3D.FattScreen3D
            End If
        End If
        ' Zoom out is the inverse: each bound moves outward by the same step. There is no upper
        ' limit on the step.
        If e.Delta < 0 Then
            'Allontanamento
            R2S3D.MaxY3D = R2S3D.MaxY3D + rito.FattZoom / R2S3D.FattScreen3D
            R2S3D.MaxX3D = R2S3D.MaxX3D + rito.FattZoom / R2S3D.FattScreen3D
            R2S3D.MinY3D = R2S3D.MinY3D - rito.FattZoom / R2S3D.FattScreen3D
            R2S3D.MinX3D = R2S3D.MinX3D - rito.FattZoom / R2S3D.FattScreen3D
        End If
        ' The scale must be recomputed before ScreenToReal so that the cursor point is mapped with
        ' the new bounds.
        R2S3D.FattoreScalaPixel(rito.FinX3D, rito.FinY3D)

        PuntoReale.x = R2S3D.ScreenToRealX3D(e.X)
        PuntoReale.y = R2S3D.ScreenToRealY3D(e.Y)
        ' The bounds are shifted by the drift of the point under the cursor. For example, if
        ' WZCenterX is 100 and the new point is 103, every X bound moves by -3.
        R2S3D.MaxX3D = R2S3D.MaxX3D - (PuntoReale.x - WZCenterX)
        R2S3D.MinX3D = R2S3D.MinX3D - (PuntoReale.x - WZCenterX)
        R2S3D.MaxY3D = R2S3D.MaxY3D - (PuntoReale.y - WZCenterY)
        R2S3D.MinY3D = R2S3D.MinY3D - (PuntoReale.y - WZCenterY)
        RigeneraGrafica(True)
        RefreshScreen()
    End Sub


    Private Sub PicCAD3D_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles PicCAD3D.PreviewKeyDown
        ''Gestione dei tasti freccia nella finestra dell'elenco intellisense
        ''*****************************************************************
        If rito.getActiveWindow() = AppWindowIDs.ActiveWindowEnum.CADWINDOW3D Then rito.EventiTastiera3D(e)
    End Sub

    Private Sub PicCAD3D_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicCAD3D.Resize
        ' Gestione del ridimensionamento della picCAD3D
        '**********************************************
        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub  'Se la finestra corrente viene ridotta ad icona la sub si esclude

        'Adatta le dimensioni della pictureBOx alla griglia grafica
        rito.FinX3D = PicCAD3D.Width
        rito.FinY3D = PicCAD3D.Height

        'Iridisce il programma quando la picture box si riduce ad icona
        If rito.FinX3D <= 0 Or rito.FinY3D <= 0 Then Exit Sub
        R2S3D.FattoreScalaPixel(rito.FinX3D, rito.FinY3D)

        Try
            ' The old buffers are kept until the new ones are assigned, then disposed. Each
            ' graphics object is disposed before its bitmap.
            Dim OldGraphic3D As IDisposable = TryCast(CObj(GBuffers.BufferGraphic3D), IDisposable)
            Dim OldBitmap3D As IDisposable = TryCast(CObj(GBuffers.BufferBitmap3D), IDisposable)
            Dim OldBitmapTemp As IDisposable = TryCast(CObj(GBuffers.BufferBitmapTemp), IDisposable)
            Dim OldGraphicTemp As IDisposable = TryCast(CObj(GBuffers.BufferGraphicTemp), IDisposable)
            ' The screen Graphics only supplies the control's resolution to the new bitmaps, and
            ' Using disposes it straight away.
            Using G As Graphics = PicCAD3D.CreateGraphics
                GBuffers.BufferBitmap3D = New Bitmap(PicCAD3D.Size.Width, PicCAD3D.Size.Height, G)
                GBuffers.BufferBitmapTemp = New Bitmap(PicCAD3D.Size.Width, PicCAD3D.Size.Height, G)
            End Using
            GBuffers.BufferGraphic3D = ExtendedGraphics.FromImage(GBuffers.BufferBitmap3D, 0, My.Settings.RasterQuality)
            GBuffers.BufferGraphicTemp = ExtendedGraphics.FromImage(GBuffers.BufferBitmapTemp, 0, My.Settings.RasterQuality)
            If OldGraphic3D IsNot Nothing Then OldGraphic3D.Dispose()
            If OldGraphicTemp IsNot Nothing Then OldGraphicTemp.Dispose()
            If OldBitmap3D IsNot Nothing Then OldBitmap3D.Dispose()
            If OldBitmapTemp IsNot Nothing Then OldBitmapTemp.Dispose()
        Catch ex As Exception
            ' On failure a message is shown and the sub exits without redrawing.
            Dim ErrResize As String = MsgLoader.GetMsg(1880)
            Dim ErrText As String = MsgLoader.GetMsg(458)
            MessageBox.Show(ex.Message & vbCrLf & ErrResize, ErrText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try
        rito.RigeneraGrafica(False)
    End Sub

#End Region

#Region "Definizione funzioni di interfaccia grafica"

    ''' <summary>
    ''' Sets the window size and pixel scale the same way Resize does, without rebuilding the
    ''' buffers.
    ''' </summary>
    Friend Sub FattoreGraficaVista3D()
        ' Usata all'apertura della finestra grafica del doc
        '**************************************************
        rito.FinX3D = PicCAD3D.Width
        rito.FinY3D = PicCAD3D.Height
        R2S3D.FattoreScalaPixel(rito.FinX3D, rito.FinY3D)
    End Sub

    ''' <summary>
    ''' Draws into BufferGraphic3D and passes Fast through. Exceptions are shown in a message box
    ''' and not raised to the caller.
    ''' </summary>
    Public Sub RigeneraGrafica(ByVal Fast As Boolean)
        Try
            DisegnaGrafica3D(GBuffers.BufferGraphic3D, Fast, False)
        Catch ex As Exception
            MessageBox.Show(ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try
    End Sub

#End Region

End Class

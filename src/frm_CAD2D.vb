' A 2D CAD drawing window that hosts a CADPanel, keeps off-screen graphic buffers and a
' real-to-screen coordinate mapper, and turns mouse input into commands for the rito object. The
' constructor builds the buffers and the mapper, sets default drawing bounds and notifies the
' user-action callback. Load and Resize rebuild the buffers through InizializzaVista and recompute
' the pixel scale. Resize only flags RegenPending, and the panel's Paint handler regenerates
' before copying BufferBitmapPianta to the screen. Closing is cancelled while AllowClose is false,
' with the callback told instead, and OnFormClosed disposes the buffers.
Imports CubeOfficeAppCore.AppWindowIDs

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_CAD2D
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_CAD2D))
        Me.PicCADPianta = New CubeCustomComponents.CADPanel()
        Me.RegenTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'PicCADPianta
        '
        Me.PicCADPianta.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.PicCADPianta, "PicCADPianta")
        Me.PicCADPianta.Name = "PicCADPianta"
        '
        'RegenTimer
        '
        Me.RegenTimer.Enabled = True
        '
        'frm_CAD2D
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PicCADPianta)
        Me.DoubleBuffered = True
        Me.Name = "frm_CAD2D"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PicCADPianta As CubeCustomComponents.CADPanel
    Friend WithEvents RegenTimer As System.Windows.Forms.Timer

    ''' <summary>
    ''' Supplies the command state (CmdIS), the command line text, the pan state and the coordinate
    ''' parsing used by the mouse handlers.
    ''' </summary>
    Private rito As rito
    Private fCAD As CubeOfficeAppCore.ThpCAD

    ''' <summary>
    ''' Created in the constructor, reinitialised on load, resize and focus-taking clicks, and set
    ''' to Nothing once the form has closed.
    ''' </summary>
    Public GBuffers As CubeOfficeAppCore.GraphicBuffers2D

    ''' <summary>
    ''' Converts between real drawing coordinates and panel pixels; its viewport bounds are copied
    ''' into rito when a dynamic pan starts.
    ''' </summary>
    Public R2S2D As CubeOfficeAppCore.CalcR2S2D

    Private mAllowClose As Boolean
    Private mOnUserAction As CAD2DUserActionEvent
    Private mSelNormCursor As Cursor

    ' Vars used to sync events between mouse and the Main timer
    Friend WZCenterX As Double
    Friend WZCenterY As Double
    Friend MouseStop As Boolean
    ''' <summary>
    ''' Set by Resize and consumed by the next Paint, which clears it before regenerating, so each
    ''' flag yields one regeneration.
    ''' </summary>
    Friend RegenPending As Boolean
    ''' <summary>
    ''' While true, the next Resize passes False as the last argument of FattoreScalaPixel; Resize
    ''' then clears it whether or not the window is minimized.
    ''' </summary>
    Friend ZoomFitPendingOnShow As Boolean

    ' Vars to try to reduce flickering when too many regen are triggered by the system clock
    Friend LastRegenTime As Long
    ''' <summary>
    ''' Both timestamps start at -1, set in the constructor.
    ''' </summary>
    Friend LastMouseStopTime As Long

#Region "CLASS_LEVEL_PROPERTIES"
    Public Property AllowClose() As Boolean
        Get
            AllowClose = mAllowClose
        End Get
        Set(ByVal Value As Boolean)
            mAllowClose = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' The callback receives uaeidFormCreated before InitializeComponent runs, so at that moment
    ''' PicCADPianta and RegenTimer do not exist yet.
    ''' </summary>
    Public Sub New(ByVal rito As rito, ByVal fCAD As CubeOfficeAppCore.ThpCAD, ByVal userActionEvent As CAD2DUserActionEvent)

        Me.rito = rito
        Me.fCAD = fCAD

        GBuffers = New CubeOfficeAppCore.GraphicBuffers2D
        R2S2D = New CubeOfficeAppCore.CalcR2S2D

        ' Set the default DWG bounds
        R2S2D.SetDwgRealBounds(-10, -10, 10, 10)

        mAllowClose = True
        mOnUserAction = userActionEvent
        If Not IsNothing(mOnUserAction) Then mOnUserAction.Invoke(Me, CAD2DUserActionEventId.uaeidFormCreated, Nothing)

        ' Chiamata necessaria per inizializzare il Windows Form designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        PicCADPianta.Cursor = New Cursor(New System.IO.MemoryStream(My.Resources.sel_norm))
        ' Replaces the designer's black background; Load later passes this colour to Init2D, so
        ' the buffers are cleared to it.
        PicCADPianta.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(AppShared.ColorMng.SfondoGrafica)
        LastRegenTime = -1
        LastMouseStopTime = -1

    End Sub


#Region "FORM_EVENTS"

    Private Sub frm_CAD2D_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Builds the buffers at the panel's initial size and then computes the pixel scale for the
        ' viewport.
        InizializzaVista(0)
        R2S2D.FattoreScalaPixel(R2S2D.vwpFinX, R2S2D.vwpFinY, True)

        ApplicaMessaggi()

    End Sub

    Public Sub InizializzaVista(ByVal GdiQual As Short)

        Try
            If IsNothing(GBuffers) Then Exit Sub
            ' The buffers are sized to the panel's current size, so this must rerun whenever that
            ' size changes; the early exit covers the period after the form has closed.
            GBuffers.Init2D(PicCADPianta.Size.Width, PicCADPianta.Size.Height, PicCADPianta.BackColor, PicCADPianta.CreateGraphics, GdiQual, My.Settings.RasterQuality)

            ' The cursor is loaded from resources only once and reused on every later call.
            If IsNothing(mSelNormCursor) Then mSelNormCursor = New Cursor(New System.IO.MemoryStream(My.Resources.sel_norm))
            PicCADPianta.Cursor = mSelNormCursor

        Catch ex As Exception
            ' Failures are reported in a message box instead of being propagated, so Load and
            ' Resize continue.
            MessageBox.Show(AppShared.MsgLoader.GetMsg(470) & vbCrLf & ex.Message, AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub


    Private Sub frm_CAD2D_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' If the form is minimized then do not rebuild the view
        If WindowState <> FormWindowState.Minimized Then

            InizializzaVista(0)
            ' Resizing rescales the current viewport to the new pixel size; the redraw is deferred
            ' to Paint through RegenPending.
            R2S2D.FattoreScalaPixel(R2S2D.vwpFinX, R2S2D.vwpFinY, Not ZoomFitPendingOnShow)


            RegenPending = True

            Invalidate()
        End If

        ZoomFitPendingOnShow = False

    End Sub

    Private Sub frm_CAD2D_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If Not mAllowClose Then
            ' Cancelling keeps the form open, and the callback decides what closing means.
            e.Cancel = True
            If Not IsNothing(mOnUserAction) Then mOnUserAction.Invoke(Me, CAD2DUserActionEventId.uaeidCloseForm, Nothing)
        Else
            If Not IsNothing(mOnUserAction) Then mOnUserAction.Invoke(Me, CAD2DUserActionEventId.uaeidFormClosed, Nothing)
        End If

    End Sub

    Protected Overrides Sub OnFormClosed(e As System.Windows.Forms.FormClosedEventArgs)
        MyBase.OnFormClosed(e)

        ' Runs after the base handler, so FormClosed subscribers can still use the buffers.
        GBuffers.Dispose()
        GBuffers = Nothing
    End Sub


#End Region

#Region "VIEW_EVENTS"

    Private Sub PicCADPianta_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicCADPianta.Paint

        ' Nothing is painted until Init2D has produced a bitmap; a pending regeneration redraws
        ' the buffer first.
        If Not IsNothing(GBuffers.BufferBitmapPianta) Then
            If RegenPending Then
                RegenPending = False
                RigeneraGrafica(False)
            End If
            e.Graphics.DrawImage(GBuffers.BufferBitmapPianta, 0, 0)
        End If

    End Sub

#End Region

#Region "MOUSE_EVENTS"

    Private Sub PicCADPianta_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCADPianta.MouseDoubleClick

        ' In tablet mode a double click sends one of two message-table commands, chosen by whether
        ' a dynamic pan is active.
        If CubeOfficeAppCore.var_global.TabletMode Then
            If Not rito.PanDin Then
                Rito_InviaComando.InviaComando(AppShared.MsgLoader.GetMsg(1095), True)
            Else
                Rito_InviaComando.InviaComando(AppShared.MsgLoader.GetMsg(1380), True)
            End If
        End If
        ' Zoom all if required
        If e.Button = MouseButtons.Middle Then
            Rito_InviaComando.InviaComando(AppShared.MsgLoader.GetMsg(1088), True)
            Exit Sub
        End If

    End Sub

    Private Sub PicCADPianta_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCADPianta.MouseDown

        Dim PixelClick As CubeDoc.Types.co3d
        Dim SC As Short

        ' A click on an inactive graphics window first resets any command-window input, takes
        ' focus and rebuilds and redraws the view.
        Dim activeWin As ActiveWindowEnum = rito.getActiveWindow
        If activeWin <> ActiveWindowEnum.awGrafica Then
            If activeWin = ActiveWindowEnum.awCommands Then ResettaComandi()

            Focus()

            FattoreGraficaPianta()
            InizializzaVista(0)
            DisegnaGrafica(GBuffers.BufferGraphicPianta, False, False)
        End If

        ' The middle button, or the left button while the current command is message 1095, starts
        ' a dynamic pan that stores the click point and the viewport bounds as its origin.
        If e.Button = MouseButtons.Middle Or (e.Button = MouseButtons.Left And rito.CmdIS.VarCmdP = AppShared.MsgLoader.GetMsg(1095)) Then
            rito.PanDin = True
            rito.PZoom.x = e.X
            rito.PZoom.y = e.Y
            rito.minX_din = R2S2D.vwpMinX
            rito.minY_din = R2S2D.vwpMinY
            rito.maxX_din = R2S2D.vwpMaxX
            rito.maxY_din = R2S2D.vwpMaxY
            PicCADPianta.Cursor = Cursors.Hand
        ElseIf e.Button = MouseButtons.Left Then

            ' Commas become dots so a locale decimal comma cannot clash with the X,Y separator,
            ' for example 12,5 and 3,25 give "12.5,3.25".
            Dim MousePos As String = R2S2D.ScreenToRealX(e.X).ToString.Replace(",", ".") & "," & R2S2D.ScreenToRealY(e.Y).ToString.Replace(",", ".")

            'IDE Test punti nei comandi
            If rito.CmdIS.VarCmdP = "" Then
                ' With no command active, a left click goes to grip handling.
                GestioneGrips(e)
                Exit Sub
            ElseIf rito.CmdIS.VarCmdP = AppShared.MsgLoader.GetMsg(492) And rito.CmdIS.VarCmdS = CAD_StatoPunto.cspPuntoRettangolare Then

                ' Typed text takes priority: it is sent as a command and the field cleared before
                ' the mouse position is recomputed.
                MousePos = rito.RigaComando.Text.Trim
                If MousePos <> "" Then ' ti passo le coordinate calcolate o quelle digitate?
                    rito.ScrClick.X = e.X : rito.ScrClick.Y = e.Y
                    Rito_InviaComando.InviaComando(MousePos, False)
                    MousePos = "" : rito.RigaComando.Text = ""
                End If
                MousePos = R2S2D.ScreenToRealX(e.X).ToString.Replace(",", ".") & "," & R2S2D.ScreenToRealY(e.Y).ToString.Replace(",", ".")

                ' exit the control stream until the correct coordinates have been provided
                If Not rito.EstraiCoordinate(MousePos, PixelClick, SC, 0, "") Then Exit Sub

                P1Click = PixelClick

                ' SC is a Short tested as a Boolean, so any nonzero value skips drawing the cross
                ' marker.
                If SC Then Exit Sub
                DisegnaCrocetta(P1Click.x, P1Click.y, GBuffers.BufferGraphicPianta) : Exit Sub
            End If


            ' For any other command in a positive state, the clicked real coordinates are sent as
            ' the command text after the screen click is recorded.
            If rito.CmdIS.VarCmdS > 0 Then
                rito.ScrClick.X = e.X : rito.ScrClick.Y = e.Y
                Rito_InviaComando.InviaComando(MousePos, False)
            End If
        End If

        ' The right button is always forwarded to rito.
        If e.Button = MouseButtons.Right Then rito.TastoDestroMouse(e)

    End Sub

#End Region

End Class

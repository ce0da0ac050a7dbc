' Hosts a 3D drawing surface. The constructor sets up the graphics buffers and a projection
' calculator with default bounds, view angles and viewing distance. Load and resize rebuild the
' buffers at the picture's size before rescaling pixels. Paint regenerates the buffered image only
' when RegenPending is set, then draws it. Closing depends on AllowClose and is reported through
' the user-action callback. The shared helpers project 3D points onto the screen with a
' perspective divide, and From2Dto3D maps a screen point back to 3D at a given height.
Imports AppShared
Imports CubeOfficeAppCore

Partial Public Class frm_CAD3D
    Inherits AppSharedCS.STX_ControlBehavior_Form

    ''' <summary>
    ''' While false, FormClosing cancels every close request and only reports uaeidCloseForm, so the
    ''' owner decides when the form really goes.
    ''' </summary>
    Public Property AllowClose() As Boolean
        Get
            Return mAllowClose
        End Get
        Set(value As Boolean)
            mAllowClose = value
        End Set
    End Property

    Public Sub New(rito As rito, fCAD As CubeOfficeAppCore.ThpCAD, userActionEvent As CAD3DUserActionEvent)

        Me.rito = rito
        Me.fCAD = fCAD

        ' Inizializza Grafici e Matrici 3D.
        GBuffers = New GraphicBuffers3D()
        R2S3D = New CalcR2S3D()
        R2S3D.SetRealBounds(-10R, -10R, 10, 10)
        R2S3D.AngVert = 50
        R2S3D.AngOriz = 50
        R2S3D.DistPtoVis = 90000000
        ' Defaults to true, so the form closes normally unless the owner turns this off.
        mAllowClose = True

        mOnUserAction = userActionEvent

        ' Chiamata necessaria per Progettazione Windows Form.
        InitializeComponent()

        ' This resource cursor stays only until InizializzaVista succeeds, which switches to the
        ' default cursor.
        PicCAD3D.Cursor = New Cursor(New IO.MemoryStream(My.Resources.sel_norm))
        PicCAD3D.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(AppShared.ColorMng.SfondoGrafica)
    End Sub

    Private Sub frm_CAD3D_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        InizializzaVista(0)
        ' Runs after InizializzaVista, both here and on resize, so the buffers match the current
        ' picture size first.
        R2S3D.FattoreScalaPixel(rito.FinX3D, rito.FinY3D)
        ApplicaMessaggi()
    End Sub
    Private Sub frm_CAD3D_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' A minimized form has no usable client area, so the buffers are left as they were.
        If WindowState <> FormWindowState.Minimized Then
            InizializzaVista(0)
            R2S3D.FattoreScalaPixel(rito.FinX3D, rito.FinY3D)
            ' Regeneration is deferred to the next Paint rather than done here.
            RegenPending = True
            PicCAD3D.Invalidate()
        End If
    End Sub

    Private Sub frm_CAD3D_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mAllowClose = False Then
            e.Cancel = True

            If Not IsNothing(mOnUserAction) Then
                mOnUserAction(Me, CAD3DUserActionEventId.uaeidCloseForm, Nothing)
            End If
        Else
            If Not IsNothing(mOnUserAction) Then
                mOnUserAction(Me, CAD3DUserActionEventId.uaeidFormClosed, Nothing)
            End If
        End If
    End Sub
    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        MyBase.OnFormClosed(e)

        ' After this, GBuffers is Nothing, so a late Paint throws inside its Try and is silently
        ' ignored.
        GBuffers.Dispose()
        GBuffers = Nothing
    End Sub

    Private Sub PicCAD3D_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicCAD3D.Paint
        Try
            If Not IsNothing(GBuffers.BufferBitmap3D) Then
                If RegenPending Then
                    ' The flag is cleared before regenerating, so each request triggers at most
                    ' one regeneration.
                    RegenPending = False
                    RigeneraGrafica(False)
                End If

                ' Any exception while painting is swallowed and leaves the frame undrawn.
                e.Graphics.DrawImage(GBuffers.BufferBitmap3D, 0, 0)
            End If
        Catch exc As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Lets outside code force a full regeneration on the next paint.
    ''' </summary>
    Public Sub ExternalForcedRedraw()
        RegenPending = True
        PicCAD3D.Invalidate()
    End Sub
#Region "Netxxx"
    Friend Sub InizializzaVista(ByVal GdiQual As Short)
        Dim gr As Graphics = Nothing

        Try
            ' A temporary Graphics is used only while the buffers are built and is disposed in
            ' Finally.
            gr = PicCAD3D.CreateGraphics
            If Not IsNothing(GBuffers) Then
                GBuffers.Init3D(PicCAD3D.Size.Width, PicCAD3D.Size.Height, PicCAD3D.BackColor, gr, GdiQual, My.MySettings.Default.RasterQuality)

                PicCAD3D.Cursor = Cursors.Default
            End If
        Catch exc As Exception
            MessageBox.Show(MsgLoader.GetMsg(470) & vbNewLine & exc.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            If Not IsNothing(gr) Then gr.Dispose()
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Example with dpv=10, s1=0, c1=1, s2=0, c2=1 and the point (2,3,0): tmp1=2, tmp2=20, result
    ''' 10*2/20=1. If tmp2 reaches zero, the division yields infinity or NaN.
    ''' </summary>
    Public Shared Function From3Dto2DX(ByVal dpv As Double, ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double, ByVal cpX As Double, ByVal cpY As Double, ByVal cpZ As Double) As Double
        Dim tmp1 As Double, tmp2 As Double

        tmp1 = cpY * s1 + cpX * c1
        tmp2 = cpY * c1 * s2 - cpX * s1 * s2 - cpZ * c2 + dpv * 2
        From3Dto2DX = dpv * tmp1 / tmp2
    End Function
    ''' <summary>
    ''' Shares the same denominator as From3Dto2DX. The same example gives tmp1=3 and a result of
    ''' 1.5.
    ''' </summary>
    Public Shared Function From3Dto2DY(ByVal dpv As Double, ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double, ByVal cpX As Double, ByVal cpY As Double, ByVal cpZ As Double) As Double
        Dim tmp1 As Double, tmp2 As Double

        tmp1 = cpY * c1 * c2 - cpX * s1 * c2 + cpZ * s2
        tmp2 = cpY * c1 * s2 - cpX * s1 * s2 - cpZ * c2 + dpv * 2
        From3Dto2DY = dpv * tmp1 / tmp2
    End Function
    ''' <summary>
    ''' Inverts the projection for a point whose Z is fixed at Zc. The screen X and Y each give a
    ''' linear equation in the unknown X and Y, which are solved with the 2x2 determinant b. When b
    ''' is zero, the 2D coordinates are simply offset by the view origin.
    ''' </summary>
    Friend Sub From2Dto3D(ByVal dpv As Double, ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double, ByVal X2d As Double, ByVal Y2d As Double, ByVal Zc As Double, ByRef X3d As Double, ByRef Y3d As Double, ByRef Z3d As Double)
        Dim X1 As Double, Y1 As Double, L1 As Double
        Dim X2 As Double, Y2 As Double, L2 As Double
        Dim b As Double

        ' Zc is made relative to the view origin before solving, and the origin is added back to
        ' every output.
        Zc -= R2S3D.OrigineVista3D.z
        X1 = ((-X2d / dpv) * c1 * s2 - s1)
        Y1 = ((-X2d / dpv) * s1 * s2 + c1)
        L1 = ((-X2d / dpv) * (Zc * c2 + dpv * 2))

        X2 = ((-Y2d / dpv) * c1 * s2 - c1 * c2)
        Y2 = ((-Y2d / dpv) * s1 * s2 - s1 * c2)
        L2 = ((-Y2d / dpv) * (Zc * c2 + dpv * 2) + Zc * s2)
        b = Y1 * X2 - X1 * Y2
        If b <> 0 Then
            X3d = ((X1 * L2 - L1 * X2) / b) + R2S3D.OrigineVista3D.x
            Y3d = ((L2 * Y1 - L1 * Y2) / b) + R2S3D.OrigineVista3D.y
        Else
            X3d = X2d + R2S3D.OrigineVista3D.x
            Y3d = Y2d + R2S3D.OrigineVista3D.y
        End If
        Z3d = Zc + R2S3D.OrigineVista3D.z
    End Sub
    Private Sub PicCAD3D_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PicCAD3D.MouseDoubleClick
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            ' Sends the command text from message 1088 only on a middle-button double-click.
            Rito_InviaComando.InviaComando(MsgLoader.GetMsg(1088), True)
        End If
    End Sub


End Class

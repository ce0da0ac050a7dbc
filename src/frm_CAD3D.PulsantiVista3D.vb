' Draws the live crosshair cursor and the snap markers of the 3D view, and handles the 3D toolbar
' and the preset-view menu. Every drawing path projects a world point the same way. It subtracts
' R2S3D.OrigineVista3D, passes the result to From3Dto2DX/From3Dto2DY with DistPtoVis and the sines
' and cosines of AngOriz and AngVert, then maps it to pixels with RealToScreenX3D/RealToScreenY3D.
' The view handlers change shared state on R2S3D or on the checked buttons, then call
' rito.RigeneraGrafica(False) to redraw. The cursor routine instead paints over
' GBuffers.BufferBitmap3D, so it relies on that bitmap holding the last regenerated scene.
Imports CubeDoc
Imports Pregeo1060
Imports CubeDoc.Types
Imports CubeOfficeAppCore

Imports ActivationCube
Imports CubeDoc.CubeStile

Partial Public Class frm_CAD3D
    Inherits AppSharedCS.STX_ControlBehavior_Form

#Region "DISSEGNO GENERALE"
    ''' <summary>
    ''' Servono per poter pitturare il SimboloSnap3D... quindi per ora niente
    ''' il cursore potrebbe essere gestito come gli altri.. consideralo come buffer
    ''' avanzato ma poi refreshi tutto e riparte come l'altro. Secondo me è la strada
    ''' giusta.
    ''' </summary>
    Friend Sub DisegnaCursore3D(ByVal crx As Double, ByVal cry As Double, ByVal PosSnap As Types.co3d, ByVal ValTipoSnap As Short)
        ' Paints the scene from the back buffer, then draws a four-armed cross at (crx, cry) on
        ' the plane at rito.Elevazione. The arms are turned by rito.RotazAssi: red along one axis,
        ' green along the perpendicular one. A snap symbol is added when the conditions below
        ' allow it. Everything is drawn straight onto the control, so the next buffer paint erases
        ' it.
        Dim SinFiH, CosFiH, SinFiV, CosFiV As Double
        Dim Dpx As Double
        Dim PuntoP As co2d

        ' A zero screen factor leaves no usable arm length, so nothing is drawn.
        If R2S3D.FattScreen3D = 0 Then Exit Sub
        Try
            ' Arm length in real units, rito.FinX3D scaled down by the screen factor, used for all
            ' four arms.
            Dpx = rito.FinX3D / R2S3D.FattScreen3D
        Catch
            Dpx = rito.FinX3D
        End Try
        ' Angles are in gradians (400 per turn), so multiplying by π/200 converts them to radians;
        ' for example 100 becomes π/2.
        SinFiH = Math.Sin((R2S3D.AngOriz * Math.PI / 200))
        CosFiH = Math.Cos((R2S3D.AngOriz * Math.PI / 200))
        SinFiV = Math.Sin((R2S3D.AngVert * Math.PI / 200))
        CosFiV = Math.Cos((R2S3D.AngVert * Math.PI / 200))


        Dim BufferGr As ExtendedGraphics = Nothing

        Try

            ' Draws on a Graphics made from PicCAD3D itself, not on the buffer bitmap, so the
            ' stored scene is never altered by the cursor.
            BufferGr = New ExtendedGraphics(PicCAD3D.CreateGraphics())

            ' Copying the whole buffer first wipes the cross drawn on the previous call before the
            ' new one is drawn.
            BufferGr.DrawImage(GBuffers.BufferBitmap3D, 0, 0)
            ' End of the first red arm, already shifted by the view origin like the start point.
            ' Example with RotazAssi = 0, Dpx = 10, cursor (5, 5) and origin (0, 0): Sin(0) = 0
            ' and Cos(0) = 1, giving (5, 15).
            PuntoP.x = crx + Dpx * Math.Sin(-rito.RotazAssi) - R2S3D.OrigineVista3D.x
            PuntoP.y = cry + Dpx * Math.Cos(-rito.RotazAssi) - R2S3D.OrigineVista3D.y
            BufferGr.DrawLine(Pens.Red, _
                              R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinFiH, SinFiV, _
                                CosFiH, CosFiV, crx - R2S3D.OrigineVista3D.x, _
                                 cry - R2S3D.OrigineVista3D.y, _
                                 rito.Elevazione - R2S3D.OrigineVista3D.z)), _
                              R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinFiH, SinFiV, _
                                 CosFiH, CosFiV, crx - R2S3D.OrigineVista3D.x, _
                                  cry - R2S3D.OrigineVista3D.y, _
                                  rito.Elevazione - R2S3D.OrigineVista3D.z)), _
                              R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinFiH, SinFiV, _
                                CosFiH, CosFiV, PuntoP.x, _
                                 PuntoP.y, _
                                 rito.Elevazione - R2S3D.OrigineVista3D.z)), _
                              R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinFiH, SinFiV, _
                                 CosFiH, CosFiV, PuntoP.x, _
                                  PuntoP.y, _
                                  rito.Elevazione - R2S3D.OrigineVista3D.z)))
            ' Subtracting the same offset gives the opposite red arm; with the numbers above it
            ' ends at (5, -5).
            PuntoP.x = crx - Dpx * Math.Sin(-rito.RotazAssi) - R2S3D.OrigineVista3D.x
            PuntoP.y = cry - Dpx * Math.Cos(-rito.RotazAssi) - R2S3D.OrigineVista3D.y
            BufferGr.DrawLine(Pens.Red, _
                              R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinFiH, SinFiV, _
                                CosFiH, CosFiV, crx - R2S3D.OrigineVista3D.x, _
                                 cry - R2S3D.OrigineVista3D.y, _
                                 rito.Elevazione - R2S3D.OrigineVista3D.z)), _
                              R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinFiH, SinFiV, _
                                 CosFiH, CosFiV, crx - R2S3D.OrigineVista3D.x, _
                                  cry - R2S3D.OrigineVista3D.y, _
                                  rito.Elevazione - R2S3D.OrigineVista3D.z)), _
                              R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinFiH, SinFiV, _
                                CosFiH, CosFiV, PuntoP.x, _
                                 PuntoP.y, _
                                 rito.Elevazione - R2S3D.OrigineVista3D.z)), _
                              R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinFiH, SinFiV, _
                                 CosFiH, CosFiV, PuntoP.x, _
                                  PuntoP.y, _
                                  rito.Elevazione - R2S3D.OrigineVista3D.z)))
            ' Adding π/2 turns the direction a quarter turn. With RotazAssi = 0, Sin(π/2) = 1 and
            ' Cos(π/2) ≈ 0, so the green arm ends at (15, 5).
            PuntoP.x = crx + Dpx * Math.Sin(-rito.RotazAssi + Math.PI / 2) - R2S3D.OrigineVista3D.x
            PuntoP.y = cry + Dpx * Math.Cos(-rito.RotazAssi + Math.PI / 2) - R2S3D.OrigineVista3D.y
            BufferGr.DrawLine(Pens.Green, _
                              R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinFiH, SinFiV, _
                                CosFiH, CosFiV, crx - R2S3D.OrigineVista3D.x, _
                                 cry - R2S3D.OrigineVista3D.y, _
                                 rito.Elevazione - R2S3D.OrigineVista3D.z)), _
                              R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinFiH, SinFiV, _
                                 CosFiH, CosFiV, crx - R2S3D.OrigineVista3D.x, _
                                  cry - R2S3D.OrigineVista3D.y, _
                                  rito.Elevazione - R2S3D.OrigineVista3D.z)), _
                              R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinFiH, SinFiV, _
                                CosFiH, CosFiV, PuntoP.x, _
                                 PuntoP.y, _
                                 rito.Elevazione - R2S3D.OrigineVista3D.z)), _
                              R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinFiH, SinFiV, _
                                 CosFiH, CosFiV, PuntoP.x, _
                                  PuntoP.y, _
                                  rito.Elevazione - R2S3D.OrigineVista3D.z)))
            ' Opposite green arm; in the same example it ends at (-5, 5).
            PuntoP.x = crx - Dpx * Math.Sin(-rito.RotazAssi + Math.PI / 2) - R2S3D.OrigineVista3D.x
            PuntoP.y = cry - Dpx * Math.Cos(-rito.RotazAssi + Math.PI / 2) - R2S3D.OrigineVista3D.y
            BufferGr.DrawLine(Pens.Green, _
                              R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinFiH, SinFiV, _
                                CosFiH, CosFiV, crx - R2S3D.OrigineVista3D.x, _
                                 cry - R2S3D.OrigineVista3D.y, _
                                 rito.Elevazione - R2S3D.OrigineVista3D.z)), _
                              R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinFiH, SinFiV, _
                                 CosFiH, CosFiV, crx - R2S3D.OrigineVista3D.x, _
                                  cry - R2S3D.OrigineVista3D.y, _
                                  rito.Elevazione - R2S3D.OrigineVista3D.z)), _
                              R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinFiH, SinFiV, _
                                CosFiH, CosFiV, PuntoP.x, _
                                 PuntoP.y, _
                                 rito.Elevazione - R2S3D.OrigineVista3D.z)), _
                              R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinFiH, SinFiV, _
                                 CosFiH, CosFiV, PuntoP.x, _
                                  PuntoP.y, _
                                  rito.Elevazione - R2S3D.OrigineVista3D.z)))

            ' The snap symbol needs a snap type, either an active command (VarCmdS) or grips
            ' (TipoGrips), and the SiSimboloOsnap setting. VB And/Or evaluate every operand, which
            ' is harmless here because none has side effects.
            If ValTipoSnap > 0 _
               And (rito.CmdIS.VarCmdS > 0 Or rito.TipoGrips > 0) _
               Then
                If rito.SiSimboloOsnap Then
                    DisegnaSimboloSnap3D(ValTipoSnap, PosSnap, BufferGr)
                End If

            End If
        Catch ex As Exception
            'non faccio niente
        Finally
            ' The Graphics is released even when drawing fails; any exception is swallowed, so a
            ' failed frame just leaves the last image shown.
            If Not IsNothing(BufferGr) Then BufferGr.Dispose()

        End Try

    End Sub

#End Region

#Region "PUNTI NOTEVOLI"

    ''' <summary>
    ''' Marks topographic point number Snap_i in the 3D view with an 8×8 pixel navy square and a
    ''' gray border. It draws on a Graphics that the caller supplies and keeps owning.
    ''' </summary>
    Friend Sub PuntiNotevoliPuntoTopo3D(ByVal Snap_i As Integer, ByVal BufferGr As ExtendedGraphics)
        Dim md As CubeDocument = var_global.getActiveDocument
        Dim Mlayer As CubeGeoLayer = md.GetLayers
        Dim mPtTopo As CubePuntiTopo = md.GetPuntiTopo


        Dim BrushSn As New SolidBrush(Color.FromArgb(255, 0, 0, 128))
        Dim PennaSn As Pen


        Dim lp, bp As Single
        Dim PuntoIn As CubeDoc.CubePuntoTopo
        Dim SinFiH, CosFiH, SinFiV, CosFiV As Double


        ' Same gradian-to-radian conversion as the cursor, so the marker lands on the same
        ' projection as the scene.
        SinFiH = Math.Sin((R2S3D.AngOriz * Math.PI / 200))
        CosFiH = Math.Cos((R2S3D.AngOriz * Math.PI / 200))
        SinFiV = Math.Sin((R2S3D.AngVert * Math.PI / 200))
        CosFiV = Math.Cos((R2S3D.AngVert * Math.PI / 200))

        PennaSn = New Pen(Color.Gray)
        PennaSn.DashStyle = Drawing2D.DashStyle.Solid

        ' Snap_i is used as given; its range is whatever PointByIndex accepts.
        PuntoIn = mPtTopo.PointByIndex(Snap_i)
        ' Subtracting 4 from the projected pixel, half the 8-pixel size, centres the square on the
        ' point.
        lp = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinFiH, _
                                                                SinFiV, CosFiH, CosFiV, _
                                                                PuntoIn.Pos.x - R2S3D.OrigineVista3D.x, _
                                                                PuntoIn.Pos.y - R2S3D.OrigineVista3D.y, _
                                                                PuntoIn.Pos.z - R2S3D.OrigineVista3D.z)) - 4
        bp = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinFiH, _
                                                             SinFiV, CosFiH, CosFiV, _
                                                             PuntoIn.Pos.x - R2S3D.OrigineVista3D.x, _
                                                             PuntoIn.Pos.y - R2S3D.OrigineVista3D.y, _
                                                             PuntoIn.Pos.z - R2S3D.OrigineVista3D.z)) - 4
        BufferGr.FillRectangle(BrushSn, lp, bp, 8, 8)
        BufferGr.DrawRectangle(PennaSn, lp, bp, 8, 8)

        ' Only the brush and pen created here are disposed; BufferGr belongs to the caller and
        ' stays open.
        BrushSn.Dispose()

        PennaSn.Dispose()

    End Sub


#End Region


#Region "                       CONTROLLI WINDOWS"


#Region "                       BarraProsp"

    ''' <summary>
    ''' Maps the perspective slider to the viewing distance, then redraws.
    ''' </summary>
    Private Sub BarraProsp_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BarraProsp.ValueChanged
        ' Runs only while the 3D window is active, so moving the slider elsewhere changes nothing.
        If rito.getActiveWindow = AppWindowIDs.ActiveWindowEnum.Wind3D Then


            ' The distance scales with the smaller extent of the view. Example: X extent 100, Y
            ' extent 200, slider 75 gives 100 × 75 / 150 = 50.
            If R2S3D.MaxX_V3D - R2S3D.MinX_V3D < R2S3D.MaxY_V3D - R2S3D.MinY_V3D Then
                R2S3D.DistPtoVis = (R2S3D.MaxX_V3D - R2S3D.MinX_V3D) * BarraProsp.Value / 150
            Else
                R2S3D.DistPtoVis = (R2S3D.MaxY_V3D - R2S3D.MinY_V3D) * BarraProsp.Value / 150
            End If
            ' At the slider maximum the computed value is replaced by a very large distance,
            ' overriding the formula above.
            If BarraProsp.Value = BarraProsp.Maximum Then
                R2S3D.DistPtoVis = 90000000 'infinito
            End If
            rito.RigeneraGrafica(False)

        End If
    End Sub


#End Region

    Private Sub TableLayoutPanel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TableLayoutPanel1.Paint

    End Sub

    ''' <summary>
    ''' The orbit, pan and selection buttons act as a radio group: each click checks its own button
    ''' and clears the other two.
    ''' </summary>
    Private Sub btnOrbita3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOrbita3D.Click
        btnSelezione3D.Checked = False
        btnPanDinamico3D.Checked = False
        btnOrbita3D.Checked = True
    End Sub

    Private Sub btnPanDinamico3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPanDinamico3D.Click
        btnSelezione3D.Checked = False
        btnPanDinamico3D.Checked = True
        btnOrbita3D.Checked = False
    End Sub

    Private Sub btnSelezione3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelezione3D.Click
        btnSelezione3D.Checked = True
        btnPanDinamico3D.Checked = False
        btnOrbita3D.Checked = False
    End Sub

    ''' <summary>
    ''' Redraws the scene on each grid button click.
    ''' </summary>
    Private Sub btnGrid3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGrid3D.Click
        rito.RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' Border, shade-and-border and shade are exclusive display modes. Each click checks one,
    ''' clears the others and redraws so the new mode is applied.
    ''' </summary>
    Private Sub btnBordo3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBordo3D.Click
        btnBordo3D.Checked = True
        btnOmbreBordo3D.Checked = False
        btnOmbre3D.Checked = False
        rito.RigeneraGrafica(False)
    End Sub

    Private Sub btnOmbreBordo3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOmbreBordo3D.Click
        btnBordo3D.Checked = False
        btnOmbreBordo3D.Checked = True
        btnOmbre3D.Checked = False
        rito.RigeneraGrafica(False)
    End Sub

    Private Sub btnOmbre3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOmbre3D.Click
        btnBordo3D.Checked = False
        btnOmbreBordo3D.Checked = False
        btnOmbre3D.Checked = True
        rito.RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' Preset views set both angles in gradians and redraw. This one uses 0 for both.
    ''' </summary>
    Private Sub AltoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AltoToolStripMenuItem.Click
        R2S3D.AngOriz = 0
        R2S3D.AngVert = 0
        rito.RigeneraGrafica(False)
    End Sub

    Private Sub BassoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BassoToolStripMenuItem.Click
        R2S3D.AngOriz = 0
        ' A vertical angle of 200 gradians is a half turn from the view above.
        R2S3D.AngVert = 200
        rito.RigeneraGrafica(False)
    End Sub

    Private Sub DestraToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DestraToolStripMenuItem.Click
        ' The four side views share a vertical angle of 100 gradians (a quarter turn) and differ
        ' only in horizontal angle: 0, 100, 200 and 300.
        R2S3D.AngOriz = 100
        R2S3D.AngVert = 100
        rito.RigeneraGrafica(False)
    End Sub

    Private Sub SinistraToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SinistraToolStripMenuItem.Click
        R2S3D.AngOriz = 300
        R2S3D.AngVert = 100
        rito.RigeneraGrafica(False)
    End Sub

    Private Sub FronteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FronteToolStripMenuItem.Click
        R2S3D.AngOriz = 0
        R2S3D.AngVert = 100
        rito.RigeneraGrafica(False)
    End Sub

    Private Sub RetroToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RetroToolStripMenuItem.Click
        R2S3D.AngOriz = 200
        R2S3D.AngVert = 100
        rito.RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' The four axonometric views tilt by 50 gradians vertically and sit at horizontal angles 50,
    ''' 150, 250 and 350, each halfway between two side views.
    ''' </summary>
    Private Sub SOAssonometricoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SOAssonometricoToolStripMenuItem.Click
        R2S3D.AngOriz = 250
        R2S3D.AngVert = 50
        rito.RigeneraGrafica(False)
    End Sub

    Private Sub SEAssonometricoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SEAssonometricoToolStripMenuItem.Click
        R2S3D.AngOriz = 150
        R2S3D.AngVert = 50
        rito.RigeneraGrafica(False)
    End Sub

    Private Sub NEAssonometricoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NEAssonometricoToolStripMenuItem.Click
        R2S3D.AngOriz = 50
        R2S3D.AngVert = 50
        rito.RigeneraGrafica(False)
    End Sub

    Private Sub NOAssonometricoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NOAssonometricoToolStripMenuItem.Click
        R2S3D.AngOriz = 350
        R2S3D.AngVert = 50
        rito.RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' Sets the form caption, button texts, tooltips and view menu captions from the message table
    ''' by numeric id. Several tooltips join two messages with a line break. Call it again after the
    ''' message set changes to refresh the labels.
    ''' </summary>
    Friend Sub ApplicaMessaggi()
        Me.Text = AppShared.MsgLoader.GetMsg(561)
        btnOrbita3D.Text = AppShared.MsgLoader.GetMsg(105)
        BtnViste3D.Text = AppShared.MsgLoader.GetMsg(115)
        btnSelezione3D.Text = AppShared.MsgLoader.GetMsg(565)


        btnOrbita3D.ToolTipText = AppShared.MsgLoader.GetMsg(106) & vbCrLf & AppShared.MsgLoader.GetMsg(557)
        btnPanDinamico3D.Text = AppShared.MsgLoader.GetMsg(107)
        btnPanDinamico3D.ToolTipText = AppShared.MsgLoader.GetMsg(108) & vbCrLf & AppShared.MsgLoader.GetMsg(667)
        btnSelezione3D.ToolTipText = AppShared.MsgLoader.GetMsg(668) & vbCrLf & AppShared.MsgLoader.GetMsg(669)
        btnGrid3D.ToolTipText = AppShared.MsgLoader.GetMsg(111) & vbCrLf & AppShared.MsgLoader.GetMsg(670)
        btnBordo3D.ToolTipText = AppShared.MsgLoader.GetMsg(112)
        btnOmbreBordo3D.ToolTipText = AppShared.MsgLoader.GetMsg(113)
        BtnViste3D.ToolTipText = AppShared.MsgLoader.GetMsg(116)
        AltoToolStripMenuItem.Text = AppShared.MsgLoader.GetMsg(671)
        BassoToolStripMenuItem.Text = AppShared.MsgLoader.GetMsg(117)
        DestraToolStripMenuItem.Text = AppShared.MsgLoader.GetMsg(118)
        SinistraToolStripMenuItem.Text = AppShared.MsgLoader.GetMsg(119)
        FronteToolStripMenuItem.Text = AppShared.MsgLoader.GetMsg(120)
        RetroToolStripMenuItem.Text = AppShared.MsgLoader.GetMsg(121)
        SOAssonometricoToolStripMenuItem.Text = AppShared.MsgLoader.GetMsg(672)
        SEAssonometricoToolStripMenuItem.Text = AppShared.MsgLoader.GetMsg(673)
        NEAssonometricoToolStripMenuItem.Text = AppShared.MsgLoader.GetMsg(674)
        NOAssonometricoToolStripMenuItem.Text = AppShared.MsgLoader.GetMsg(675)

    End Sub

#End Region
End Class

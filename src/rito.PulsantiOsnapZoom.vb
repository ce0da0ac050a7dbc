Imports AppShared
Imports CubeOfficeAppCore
Imports CubePCLCoreInterop
Imports CubeNativeUtilsInterop
Imports CubeDoc

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

#Region "Osnap"
    ''' <summary>
    ''' Only Checked turns the snap on. Indeterminate counts as off.
    ''' </summary>
    Private Sub BtnOsnap3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap3.Click
        ' Osnap is indexed by the snap number, so each button in this region writes the slot that
        ' has its own number. Buttons 3 to 14 write slots 3 to 14.
        If BtnOsnap3.CheckState = CheckState.Checked Then
            Osnap(3) = True
        Else
            Osnap(3) = False
        End If
        ' The menu item copies the array, and AttivaDisattivaSnapOggetto is called only after both
        ' are updated.
        OpOsnap3.Checked = Osnap(3)
        AttivaDisattivaSnapOggetto()
    End Sub
    ''' <summary>
    ''' Follows the same pattern as snap 3. The button's CheckState sets slot 4, the OpOsnap4 menu
    ''' item is set from the array, and the snap state is then applied.
    ''' </summary>
    Private Sub BtnOsnap4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap4.Click
        If BtnOsnap4.CheckState = CheckState.Checked Then
            Osnap(4) = True
        Else
            Osnap(4) = False
        End If
        OpOsnap4.Checked = Osnap(4)
        AttivaDisattivaSnapOggetto()
    End Sub
    ''' <summary>
    ''' Works like the snap 3 and 4 handlers. The button decides slot 5, and OpOsnap5 is set from
    ''' that slot before AttivaDisattivaSnapOggetto runs.
    ''' </summary>
    Private Sub BtnOsnap5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap5.Click
        If BtnOsnap5.CheckState = CheckState.Checked Then
            Osnap(5) = True
        Else
            Osnap(5) = False
        End If
        OpOsnap5.Checked = Osnap(5)
        AttivaDisattivaSnapOggetto()
    End Sub
    ''' <summary>
    ''' Works like the snap 3 handler for slot 6. The order stays the same: array first, then the
    ''' menu item, then AttivaDisattivaSnapOggetto.
    ''' </summary>
    Private Sub BtnOsnap6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap6.Click
        If BtnOsnap6.CheckState = CheckState.Checked Then
            Osnap(6) = True
        Else
            Osnap(6) = False
        End If
        OpOsnap6.Checked = Osnap(6)
        AttivaDisattivaSnapOggetto()
    End Sub
    ''' <summary>
    ''' Works like the snap 3 handler for slot 7, with the matching OpOsnap7 menu item.
    ''' </summary>
    Private Sub BtnOsnap7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap7.Click
        If BtnOsnap7.CheckState = CheckState.Checked Then
            Osnap(7) = True
        Else
            Osnap(7) = False
        End If
        OpOsnap7.Checked = Osnap(7)
        AttivaDisattivaSnapOggetto()
    End Sub
    ''' <summary>
    ''' Works like the snap 3 handler for slot 8. This is the last snap handler that also updates a
    ''' menu item.
    ''' </summary>
    Private Sub BtnOsnap8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap8.Click
        If BtnOsnap8.CheckState = CheckState.Checked Then
            Osnap(8) = True
        Else
            Osnap(8) = False
        End If
        OpOsnap8.Checked = Osnap(8)
        AttivaDisattivaSnapOggetto()
    End Sub
    Private Sub BtnOsnap9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap9.Click
        ' Snaps 9 to 14 update only the array here, because there is no menu item for them in this
        ' handler.
        If BtnOsnap9.CheckState = CheckState.Checked Then
            Osnap(9) = True
        Else
            Osnap(9) = False
        End If
        AttivaDisattivaSnapOggetto()
    End Sub
    ''' <summary>
    ''' Works like the snap 9 handler for slot 10. Only the array changes before the snap state is
    ''' applied.
    ''' </summary>
    Private Sub BtnOsnap10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap10.Click
        If BtnOsnap10.CheckState = CheckState.Checked Then
            Osnap(10) = True
        Else
            Osnap(10) = False
        End If
        AttivaDisattivaSnapOggetto()
    End Sub
    Private Sub BtnOsnap11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap11.Click
        If BtnOsnap11.CheckState = CheckState.Checked Then
            Osnap(11) = True
        Else
            Osnap(11) = False
        End If
        AttivaDisattivaSnapOggetto()
    End Sub
    Private Sub BtnOsnap12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap12.Click
        If BtnOsnap12.CheckState = CheckState.Checked Then
            Osnap(12) = True
        Else
            Osnap(12) = False
        End If
        AttivaDisattivaSnapOggetto()
    End Sub
    Private Sub BtnOsnap13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap13.Click
        If BtnOsnap13.CheckState = CheckState.Checked Then
            Osnap(13) = True
        Else
            Osnap(13) = False
        End If
        AttivaDisattivaSnapOggetto()
    End Sub
    ''' <summary>
    ''' Snap 14 is the highest slot written here. These handlers read no slots below 3.
    ''' </summary>
    Private Sub BtnOsnap14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap14.Click
        If BtnOsnap14.CheckState = CheckState.Checked Then
            Osnap(14) = True
        Else
            Osnap(14) = False
        End If
        AttivaDisattivaSnapOggetto()
    End Sub
#End Region

    Private Sub imp_Rito_btnPianta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Commands are looked up by message number through MsgLoaderImp rather than written as
        ' literal strings.
        InviaComando(MsgLoaderImp.GetMsg(1383), True)
    End Sub

    ''' <summary>
    ''' Every toolbar button in this file passes True as ByPass. Typed commands in RigaComando_KeyUp
    ''' and the Delete key in the keyboard handlers pass False. The flag goes unchanged to
    ''' Rito_InviaComando.InviaComando.
    ''' </summary>
    Private Sub btnV3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnV3D.Click
        InviaComando(MsgLoaderImp.GetMsg(1384), True)
    End Sub

    Private Sub btnFBook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFBook.Click
        ' This command name is a literal rather than a message lookup, so it is not affected by
        ' MsgLoaderImp.
        InviaComando("openfbwnd", True)
    End Sub

    ''' <summary>
    ''' This button sends message 2786. BtnTabellaPuntiTopo, in the topographic points region, sends
    ''' message 1385. The two buttons therefore do not send the same command text.
    ''' </summary>
    Private Sub BtnTablePunti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTablePunti.Click
        InviaComando(MsgLoaderImp.GetMsg(2786), True)
    End Sub

    Private Sub btnFinVert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinVert.Click
        ' Exactly one layout button stays checked. The flags are set before SistemaLayoutFin is
        ' called, which runs with the new choice already in place.
        btnFinVert.Checked = True
        btnFinOriz.Checked = False
        btnFinCascade.Checked = False
        SistemaLayoutFin()
    End Sub

    ''' <summary>
    ''' Mirrors btnFinVert_Click, with only the horizontal choice checked. The other two flags are
    ''' cleared before SistemaLayoutFin runs.
    ''' </summary>
    Private Sub btnFinOriz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinOriz.Click
        btnFinVert.Checked = False
        btnFinOriz.Checked = True
        btnFinCascade.Checked = False
        SistemaLayoutFin()
    End Sub

    ''' <summary>
    ''' Mirrors the other two layout handlers, with only the cascade choice checked.
    ''' </summary>
    Private Sub btnFinCascade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinCascade.Click
        btnFinVert.Checked = False
        btnFinOriz.Checked = False
        btnFinCascade.Checked = True
        SistemaLayoutFin()
    End Sub

    Private Sub obsolete_btnFullScreenPianta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub obsolete_btnFullScreen3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ListScale_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListScale.KeyPress
        ' Chr(13) is Enter, so typed scales are applied only when confirmed.
        If e.KeyChar = Chr(13) Then
            ' Trim removes surrounding spaces first, so " 1:500 " is read the same as "1:500".
            Dim vStr As String = ListScale.Text.Trim
            ' The text must start with "1:". Only the part after it is the scale denominator.
            If vStr.StartsWith("1:") = False Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1667), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' On bad input only the box text is reset to "1:200". ScalaPianta and CharFact
                ' keep their previous values and nothing is redrawn.
                ListScale.Text = "1:200"
                Exit Sub
            End If
            ' Substring(2) drops the two characters of the "1:" prefix. For example, "1:500"
            ' leaves "500".
            vStr = vStr.Substring(2)
            ' Val reads only the leading number and returns 0 for empty or non-numeric text. So
            ' "1:" and "1:abc" are rejected here, and "1:500xyz" is accepted as 500.
            If Val(vStr) <= 0 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1668), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ListScale.Text = "1:200"
                Exit Sub
            End If
            ' For example "1:500" gives ScalaPianta = 500, and the same factor goes to CharFact
            ' before the graphics are rebuilt.
            ScalaPianta = CSng(Val(vStr))
            ' CSng narrows the Double from Val to Single. For example, "1:500" gives 500 exactly,
            ' and the same value is copied to var_global.CharFact.
            var_global.CharFact = ScalaPianta
            ' RigeneraGrafica(False) redraws with the new scale. The same call follows view
            ' changes in ExternalCommand and ZoomSuCoordinate.
            RigeneraGrafica(False)
        End If
    End Sub

    Private Sub ListScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListScale.SelectedIndexChanged
        ' Same validation as the Enter handler in ListScale_KeyPress. Keep both in step so typed
        ' and picked scales are checked the same way.
        Dim vStr As String = ListScale.Text.Trim
        If vStr.StartsWith("1:") = False Then
            MessageBox.Show(MsgLoaderImp.GetMsg(1667), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ListScale.Text = "1:200"
            Exit Sub
        End If
        vStr = vStr.Substring(2)
        If Val(vStr) <= 0 Then
            MessageBox.Show(MsgLoaderImp.GetMsg(1668), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ListScale.Text = "1:200"
            Exit Sub
        End If
        ' This path runs when an entry is picked from the list, not on Enter. A valid pick
        ' therefore takes effect at once, with no confirm key.
        ScalaPianta = CSng(Val(vStr))
        var_global.CharFact = ScalaPianta
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' Each zoom button only sends a command selected by message number. The zoom itself is done by
    ''' whatever handles that command behind InviaComando, not in this handler.
    ''' </summary>
    Private Sub ToolStripButtonZoomLim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomLim.Click
        InviaComando(MsgLoaderImp.GetMsg(1088), True)
    End Sub

    Private Sub ToolStripButtonZoomFin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomFin.Click
        InviaComando(MsgLoaderImp.GetMsg(1089), True)
    End Sub

    Private Sub ToolStripButtonZoomPto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomPto.Click
        InviaComando(MsgLoaderImp.GetMsg(1090), True)
    End Sub

    Private Sub ToolStripButtonFinZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonFinZoom.Click
        InviaComando(MsgLoaderImp.GetMsg(1091), True)
    End Sub

    Private Sub ToolStripButtonZoomPi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomPi.Click
        InviaComando(MsgLoaderImp.GetMsg(1092), True)
    End Sub

    Private Sub ToolStripButtonZoomMe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomMe.Click
        ' The zoom buttons use messages 1088 to 1092, 1094 and 1095. This button sends 1094.
        InviaComando(MsgLoaderImp.GetMsg(1094), True)
    End Sub

    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        InviaComando(MsgLoaderImp.GetMsg(1095), True)
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        ' Toggles TabTree directly. This is separate from tbTree, which is switched from the
        ' toolbar menu.
        TabTree.Visible = Not TabTree.Visible
    End Sub

    Public Function GetMdiClientWindow() As MdiClient Implements RitoInterfaceDef.GetMdiClientWindow
        ' Returns the first MdiClient among the form's direct controls. The result is Nothing when
        ' the form is not an MDI container.
        For Each f As Control In Me.Controls
            If TypeOf f Is MdiClient Then Return CType(f, MdiClient)
        Next
        Return Nothing
    End Function

#Region "Log Comandi"
    Private Sub btnLogComandi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogComandi.Click
        ' If the log file does not exist, nothing is shown.
        If IO.File.Exists(mStrTempFolder & MsgLoaderImp.GetMsg(1400) & ".txt") Then
            ' The editor is disposed when VisualizzaEditor returns.
            Using editorLog As ThEditor.ShowEditor = New ThEditor.ShowEditor
                ' One of the two branches below always sets this point before it is passed to the
                ' editor.
                Dim puntoinizioShowText As System.Drawing.Point
                ' The client is looked up again on every click through GetMdiClientWindow, so the
                ' position follows the current control list.
                Dim mdiClientWindow As MdiClient = GetMdiClientWindow()
                Dim puntoSx As Integer = -1
                Dim puntoAlto As Integer = -1
                If IsNothing(mdiClientWindow) = False Then
                    ' Left is relative to the form, which is the space PointToScreen below
                    ' converts from.
                    puntoSx = mdiClientWindow.Left
                    ' Height is used as the y value. It matches the client's bottom edge only when
                    ' the client's Top is 0.
                    puntoAlto = mdiClientWindow.Height
                End If
                ' Both values stay at -1 when there is no MDI client, which selects the fallback
                ' position.
                If puntoSx >= 0 And puntoAlto >= 0 Then
                    ' Opens the log at the bottom-left of the MDI client area, 3 px in from its
                    ' left edge. The y value is the client's height in form coordinates, converted
                    ' to screen coordinates.
                    puntoinizioShowText = Me.PointToScreen(New System.Drawing.Point(puntoSx + 3, puntoAlto))
                Else
                    ' Without an MDI client, the editor is placed 8 px above the top of the
                    ' command bar.
                    puntoinizioShowText = Me.PointToScreen(New System.Drawing.Point(0, TbBarraComando.Bounds.Top - 8))
                End If
                ' For example a 1200x900 client area gives an 800x300 editor: two thirds of the
                ' width and one third of the height.
                Dim ShowTextW As Integer = CInt(Me.ClientSize.Width * 2 / 3)
                ' CInt rounds to the nearest integer. For example, a client height of 902 gives
                ' 300.67, which becomes 301.
                Dim ShowTextH As Integer = CInt(Me.ClientSize.Height / 3)

                ' The settings are gathered in one parameter object and passed to VisualizzaEditor
                ' in a single call.
                Dim VisualizzaEditorArgs As New ThEditor.ShowEditor.VisualizzaEditorParams
                ' Must be the same path tested in the File.Exists check above.
                VisualizzaEditorArgs.Filename = mStrTempFolder & MsgLoaderImp.GetMsg(1400) & ".txt"
                VisualizzaEditorArgs.Tipo = 5
                ' PosFin is a screen point, because both branches above convert with
                ' Me.PointToScreen.
                VisualizzaEditorArgs.PosFin = puntoinizioShowText
                VisualizzaEditorArgs.FinW = ShowTextW
                VisualizzaEditorArgs.FinH = ShowTextH
                editorLog.VisualizzaEditor(VisualizzaEditorArgs)
            End Using
        End If
    End Sub
#End Region

    Private Sub btnCalcolatrice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalcolatrice.Click
        ' Starts the calculator as a separate process found by name. The returned Process is not
        ' kept, so this form neither tracks it nor closes it.
        Process.Start("calc.exe")
    End Sub

#Region "Barre CAD"

    Private Sub btnOpCAD1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpCAD1.Click
        ' The button caption is sent as the command, so the caption must be a valid command name.
        InviaComando(btnOpCAD1.Text, True)
    End Sub

    ''' <summary>
    ''' Buttons 2 to 5 send their captions in the same way. CreaPulsantiOpzione fills those captions
    ''' from the square-bracket options of a prompt. Button 1's caption comes from the braces.
    ''' </summary>
    Private Sub btnOpCAD2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpCAD2.Click
        InviaComando(btnOpCAD2.Text, True)
    End Sub

    Private Sub btnOpCAD3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpCAD3.Click
        InviaComando(btnOpCAD3.Text, True)
    End Sub

    Private Sub btnOpCAD4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpCAD4.Click
        InviaComando(btnOpCAD4.Text, True)
    End Sub

    Private Sub btnOpCAD5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpCAD5.Click
        InviaComando(btnOpCAD5.Text, True)
    End Sub

    Private Sub VisteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VisteToolStripMenuItem.Click
        ' Toggles the toolbar's visibility. The menu check mark is refreshed only when the toolbar
        ' dropdown opens.
        If tbLayout.Visible = True Then
            tbLayout.Visible = False
        Else
            tbLayout.Visible = True
        End If
    End Sub

    Private Sub LayerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayerToolStripMenuItem.Click
        ' Works like the layout toolbar toggle, for the layer toolbar. The menu check mark is
        ' refreshed later, in the dropdown-opening handler.
        If tbLayer.Visible = True Then
            tbLayer.Visible = False
        Else
            tbLayer.Visible = True
        End If
    End Sub

    Private Sub ZoomToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomToolStripMenuItem.Click
        If tbZoom.Visible = True Then
            tbZoom.Visible = False
        Else
            tbZoom.Visible = True
        End If
    End Sub

    Private Sub GestioneProgettoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GestioneProgettoToolStripMenuItem.Click
        ' A single Not gives the same toggle as the If/Else form the other toolbar items use.
        tbTree.Visible = Not tbTree.Visible
    End Sub

    Private Sub OsnapToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OsnapToolStripMenuItem.Click
        If tbOsnap.Visible = True Then
            tbOsnap.Visible = False
        Else
            tbOsnap.Visible = True
        End If
    End Sub

    Private Sub CadDisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CadDisToolStripMenuItem.Click
        ' Works like the other toolbar toggles. Only tbDisegno's visibility changes here, and its
        ' menu check mark waits for the next dropdown opening.
        If tbDisegno.Visible = True Then
            tbDisegno.Visible = False
        Else
            tbDisegno.Visible = True
        End If
    End Sub

    Private Sub CadModifToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CadModifToolStripMenuItem.Click
        If tbModifCAD.Visible = True Then
            tbModifCAD.Visible = False
        Else
            tbModifCAD.Visible = True
        End If
    End Sub

    Private Sub PrincToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrincToolStripMenuItem.Click
        If TbPrinc.Visible = True Then
            TbPrinc.Visible = False
        Else
            TbPrinc.Visible = True
        End If
    End Sub

    Private Sub PuntiTopograficiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PuntiTopograficiToolStripMenuItem.Click
        If TbPuntiTopo.Visible = True Then
            TbPuntiTopo.Visible = False
        Else
            TbPuntiTopo.Visible = True
        End If
    End Sub


    Private Sub TbMisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbMisToolStripMenuItem.Click
        If tbMisure.Visible = True Then
            tbMisure.Visible = False
        Else
            tbMisure.Visible = True
        End If
    End Sub

    Private Sub ToolStripDropDownButtonBarre_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripDropDownButtonBarre.DropDownOpening
        ' These menu items do not track toolbar visibility themselves. They are refreshed from the
        ' toolbars each time the dropdown opens, so a toolbar hidden elsewhere shows correctly.
        OsnapToolStripMenuItem.Checked = tbOsnap.Visible
        CadDisToolStripMenuItem.Checked = tbDisegno.Visible
        CadModifToolStripMenuItem.Checked = tbModifCAD.Visible
        TbMisToolStripMenuItem.Checked = tbMisure.Visible
        GestioneProgettoToolStripMenuItem.Checked = tbTree.Visible
        LayerToolStripMenuItem.Checked = tbLayer.Visible
        VisteToolStripMenuItem.Checked = tbLayout.Visible
        PrincToolStripMenuItem.Checked = TbPrinc.Visible
        ZoomToolStripMenuItem.Checked = tbZoom.Visible
        PuntiTopograficiToolStripMenuItem.Checked = TbPuntiTopo.Visible
    End Sub

#End Region

#Region "Barra Disegno"

    ''' <summary>
    ''' Each drawing button sends one command selected by message number. The numbers do not follow
    ''' button order, so check the number itself when changing a button.
    ''' </summary>
    Private Sub BtnDisLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDisLine.Click
        InviaComando(MsgLoaderImp.GetMsg(24), True)
    End Sub

    Private Sub BtnDisPoli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDisPoli.Click
        InviaComando(MsgLoaderImp.GetMsg(25), True)
    End Sub

    Private Sub BtnDisCerchCR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDisCerchCR.Click
        InviaComando(MsgLoaderImp.GetMsg(23), True)
    End Sub

    Private Sub btnPoligono_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPoligono.Click
        InviaComando(MsgLoaderImp.GetMsg(1099), True)
    End Sub

    Private Sub btnRettangolo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRettangolo.Click
        InviaComando(MsgLoaderImp.GetMsg(27), True)
    End Sub
    Private Sub btnArco3P_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnArco3P.Click
        InviaComando(MsgLoaderImp.GetMsg(26), True)
    End Sub
    Private Sub btnEllisse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEllisse.Click
        InviaComando(MsgLoaderImp.GetMsg(28), True)
    End Sub
    Private Sub btnPunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPunto.Click
        InviaComando(MsgLoaderImp.GetMsg(31), True)
    End Sub
    Private Sub btnCampitura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCampitura.Click
        InviaComando(MsgLoaderImp.GetMsg(30), True)
    End Sub

    Private Sub btnTesto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTesto.Click
        InviaComando(MsgLoaderImp.GetMsg(1101), True)
    End Sub
    Private Sub BtnTestoDin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTestoDin.Click
        InviaComando(MsgLoaderImp.GetMsg(492), True)
    End Sub
    Private Sub btnFaccia3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFaccia3D.Click
        InviaComando(MsgLoaderImp.GetMsg(29), True)
    End Sub
    Private Sub btnBarbetta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBarbetta.Click
        InviaComando(MsgLoaderImp.GetMsg(1100), True)
    End Sub

#End Region

#Region "Barra Modifica"

    ''' <summary>
    ''' Message 1104 is also the command that the Delete key sends in all three keyboard handlers
    ''' below. The button passes ByPass True, and the key passes False.
    ''' </summary>
    Private Sub btnCancella_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancella.Click
        InviaComando(MsgLoaderImp.GetMsg(1104), True)
    End Sub

    Private Sub btnSposta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSposta.Click
        InviaComando(MsgLoaderImp.GetMsg(1105), True)
    End Sub

    Private Sub btnCopia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopia.Click
        InviaComando(MsgLoaderImp.GetMsg(1106), True)
    End Sub

    Private Sub btnRuota_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRuota.Click
        InviaComando(MsgLoaderImp.GetMsg(1107), True)
    End Sub
    Private Sub btnSpecchio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpecchio.Click
        InviaComando(MsgLoaderImp.GetMsg(1108), True)
    End Sub
    Private Sub btnScala_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScala.Click
        InviaComando(MsgLoaderImp.GetMsg(1109), True)
    End Sub
    Private Sub btnAllinea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllinea.Click
        InviaComando(MsgLoaderImp.GetMsg(1110), True)
    End Sub
    Private Sub btnCima_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCima.Click
        InviaComando(MsgLoaderImp.GetMsg(1112), True)
    End Sub
    Private Sub btnRaccorda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRaccorda.Click
        InviaComando(MsgLoaderImp.GetMsg(1111), True)
    End Sub
    Private Sub btnOffset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOffset.Click
        ' Offset uses message 803, outside the 1099 to 1118 range that most edit buttons here use.
        InviaComando(MsgLoaderImp.GetMsg(803), True)
    End Sub
    Private Sub btnTaglia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTaglia.Click
        InviaComando(MsgLoaderImp.GetMsg(1113), True)
    End Sub
    Private Sub btnEstendi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEstendi.Click
        InviaComando(MsgLoaderImp.GetMsg(1114), True)
    End Sub
    Private Sub btnSpezza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpezza.Click
        InviaComando(MsgLoaderImp.GetMsg(1115), True)
    End Sub
    Private Sub btnEsplodi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEsplodi.Click
        InviaComando(MsgLoaderImp.GetMsg(1116), True)
    End Sub

    Private Sub btnPrimoPiano_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrimoPiano.Click
        InviaComando(MsgLoaderImp.GetMsg(1174), True)
    End Sub

    Private Sub btnSecondoPiano_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSecondoPiano.Click
        InviaComando(MsgLoaderImp.GetMsg(1176), True)
    End Sub

    Private Sub btnRaggruppa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRaggruppa.Click
        InviaComando(MsgLoaderImp.GetMsg(1117), True)
    End Sub
    Private Sub btnSepara_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSepara.Click
        InviaComando(MsgLoaderImp.GetMsg(1118), True)
    End Sub

#End Region

#Region "Barra Comandi"

#Region "Barra Misure"

    Private Sub ToolStripButtonMisCoord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMisCoord.Click
        ' The measure buttons send messages 1121 to 1126, one for each button, in button order.
        InviaComando(MsgLoaderImp.GetMsg(1121), True)
    End Sub

    Private Sub ToolStripButtonMisDist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMisDist.Click
        InviaComando(MsgLoaderImp.GetMsg(1122), True)
    End Sub

    Private Sub ToolStripButtonMisAngle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMisAngle.Click
        InviaComando(MsgLoaderImp.GetMsg(1123), True)
    End Sub

    Private Sub ToolStripButtonMisArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMisArea.Click
        InviaComando(MsgLoaderImp.GetMsg(1124), True)
    End Sub

    Private Sub ToolStripButtonMisVol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMisVol.Click
        InviaComando(MsgLoaderImp.GetMsg(1125), True)
    End Sub

    Private Sub ToolStripButtonListEnt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonListEnt.Click
        InviaComando(MsgLoaderImp.GetMsg(1126), True)
    End Sub

#End Region

#Region "Principale"

    Private Sub BtnCopiaClip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCopiaClip.Click
        ' Copy and paste to the clipboard use the low message numbers 11 and 12.
        InviaComando(MsgLoaderImp.GetMsg(11), True)
    End Sub
    Private Sub BtnIncollaClip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnIncollaClip.Click
        InviaComando(MsgLoaderImp.GetMsg(12), True)
    End Sub
    Private Sub BtnPropCAD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPropCAD.Click
        InviaComando(MsgLoaderImp.GetMsg(1119), True)
    End Sub
    Private Sub BtnCopiaProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCopiaProp.Click
        InviaComando(MsgLoaderImp.GetMsg(1120), True)
    End Sub

#End Region

#Region "Punti Topografici"

    Private Sub BtnNuovoPtoTopo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNuovoPtoTopo.Click
        ' The topographic point buttons send messages 1246, 1248 and 1385.
        InviaComando(MsgLoaderImp.GetMsg(1246), True)
    End Sub

    Private Sub BtnPropPtoTopo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPropPtoTopo.Click
        InviaComando(MsgLoaderImp.GetMsg(1248), True)
    End Sub

    Private Sub BtnTabellaPuntiTopo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTabellaPuntiTopo.Click
        InviaComando(MsgLoaderImp.GetMsg(1385), True)
    End Sub

    Private Sub BtnCodiciPunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InviaComando(MsgLoaderImp.GetMsg(2015), True)
    End Sub

    Private Sub BtnArchPunti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnArchPunti.Click
        ' Like btnFBook, this button sends a literal command name rather than a message lookup.
        InviaComando("archpunti", True)
    End Sub

#End Region

#End Region


#Region "Gestione Tastiera Temporanea"
    ''' <summary>
    ''' Handles key events from the 3D view. ShiftPress and CtrlPress are stored before any branch,
    ''' so they are updated for every key, including Escape, F8 and Delete.
    ''' </summary>
    Friend Sub EventiTastiera3D(e As PreviewKeyDownEventArgs)
        ShiftPress = e.Shift
        CtrlPress = e.Control
        ' Escape resets the running commands first and then clears the selection.
        If e.KeyCode = Keys.Escape Then
            Rito_ResettaComandi.ResettaComandi()
            ResetSelezione()
        ElseIf e.KeyCode = Keys.F8 Then
            ' F8 only calls OrtoOnOff and adds nothing to the command line.
            OrtoOnOff()
        ElseIf e.KeyCode = Keys.Delete Then
            ' Delete sends the same command as the erase toolbar button.
            InviaComando(MsgLoaderImp.GetMsg(1104), False)
        Else
            ' Any other key is appended to the command line by its lowercase key name and cleaned
            ' below, so the command line collects input even while the 3D view has focus.
            Dim mstr As String = e.KeyCode.ToString.ToLower
            ' A key name of one character skips the chain, so it is kept as its raw lowercase key
            ' name.
            If mstr.Length > 1 Then
                ' This chain runs over the new key name only, so text typed earlier is kept as it
                ' is. For example "D5" becomes "5", "numpad5" becomes "5", "divide" becomes "/",
                ' "decimal" becomes "." and "add" becomes "+".
                mstr = If(mstr.Length = 2 AndAlso mstr.StartsWith("d"), mstr.Substring(1), mstr).Replace("numpad", "").Replace("shiftkey", "").Replace("controlkey", "").Replace("return", "").Replace("subtract", "-").Replace("oemminus", "-").Replace("multiply", "*").Replace("divide", "/").Replace("capital", "").Replace(", control", "").Replace("oem5", "").Replace("back", "").Replace("oemcomma", ",").Replace("oemperiod", ".").Replace("oemquestion", "ù").Replace("oem7", "à").Replace("oemtilde", "ò").Replace("oem1", "è").Replace("insert", "").Replace("oem6", "").Replace("oemopenbrackets", "").Replace("end", "").Replace("home", "").Replace("decimal", ".").Replace("add", "+")
            End If
            ' The converted text is appended, never replacing what is there, so keys build up a
            ' command across presses. Enter in RigaComando_KeyUp then sends it. Names not in the
            ' chain pass through whole. For example, F5 adds "f5" and the space bar adds "space".
            RigaComando.Text = RigaComando.Text & mstr
            ' Puts the caret at the end of the text.
            RigaComando.SelectionStart = RigaComando.Text.Length
            ' Focus moves to RigaComando, so later keystrokes go into the command line directly
            ' instead of through this handler.
            RigaComando.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Has the same branches as EventiTastiera3D, applied to plan-view key events. Escape, F8 and
    ''' Delete act directly, and any other key is converted and appended to RigaComando.
    ''' </summary>
    Friend Sub EventiTastieraPianta(e As PreviewKeyDownEventArgs)
        ShiftPress = e.Shift
        CtrlPress = e.Control
        If e.KeyCode = Keys.Escape Then
            Rito_ResettaComandi.ResettaComandi()
            ResetSelezione()
        ElseIf e.KeyCode = Keys.F8 Then
            OrtoOnOff()
        ElseIf e.KeyCode = Keys.Delete Then
            ' Here Delete passes ByPass False, while the erase toolbar button sends the same
            ' message with True.
            InviaComando(MsgLoaderImp.GetMsg(1104), False)
        Else
            Dim mstr As String = e.KeyCode.ToString.ToLower
            If mstr.Length > 1 Then
                ' Same replacement chain as the 3D handler, so change all three copies together.
                ' The "end" key name is dropped by the "end" pattern.
                mstr = If(mstr.Length = 2 AndAlso mstr.StartsWith("d"), mstr.Substring(1), mstr).Replace("numpad", "").Replace("shiftkey", "").Replace("controlkey", "").Replace("return", "").Replace("subtract", "-").Replace("oemminus", "-").Replace("multiply", "*").Replace("divide", "/").Replace("capital", "").Replace(", control", "").Replace("oem5", "").Replace("back", "").Replace("oemcomma", ",").Replace("oemperiod", ".").Replace("oemquestion", "ù").Replace("oem7", "à").Replace("oemtilde", "ò").Replace("oem1", "è").Replace("insert", "").Replace("oem6", "").Replace("oemopenbrackets", "").Replace("end", "").Replace("home", "").Replace("decimal", ".").Replace("add", "+")
            End If
            ' All three views append to the same RigaComando, so text begun in one view stays in
            ' the box when input continues from another.
            RigaComando.Text = RigaComando.Text & mstr
            RigaComando.SelectionStart = RigaComando.Text.Length
            RigaComando.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the plan and 3D handlers, this one is Private, so only code inside rito can call it.
    ''' </summary>
    Private Sub EventiTastieraSez(e As PreviewKeyDownEventArgs)
        ShiftPress = e.Shift
        CtrlPress = e.Control
        If e.KeyCode = Keys.Escape Then
            Rito_ResettaComandi.ResettaComandi()
            ResetSelezione()
        ElseIf e.KeyCode = Keys.F8 Then
            OrtoOnOff()
        ElseIf e.KeyCode = Keys.Delete Then
            ' Works like the other two handlers: erase by message 1104, with ByPass False.
            InviaComando(MsgLoaderImp.GetMsg(1104), False)
        Else
            Dim mstr As String = e.KeyCode.ToString.ToLower
            If mstr.Length > 1 Then
                ' Third copy of the key-name chain. It must stay identical to the other two, or
                ' the section view will read keys differently from the plan and 3D views.
                mstr = If(mstr.Length = 2 AndAlso mstr.StartsWith("d"), mstr.Substring(1), mstr).Replace("numpad", "").Replace("shiftkey", "").Replace("controlkey", "").Replace("return", "").Replace("subtract", "-").Replace("oemminus", "-").Replace("multiply", "*").Replace("divide", "/").Replace("capital", "").Replace(", control", "").Replace("oem5", "").Replace("back", "").Replace("oemcomma", ",").Replace("oemperiod", ".").Replace("oemquestion", "ù").Replace("oem7", "à").Replace("oemtilde", "ò").Replace("oem1", "è").Replace("insert", "").Replace("oem6", "").Replace("oemopenbrackets", "").Replace("end", "").Replace("home", "").Replace("decimal", ".").Replace("add", "+")
            End If
            RigaComando.Text = RigaComando.Text & mstr
            RigaComando.SelectionStart = RigaComando.Text.Length
            RigaComando.Focus()
        End If
    End Sub
#End Region

    Private Sub RigaComando_Click(sender As Object, e As EventArgs) Handles RigaComando.Click
        ' The on-screen keyboard is shown only in tablet mode. Otherwise a click does nothing
        ' extra.
        If var_global.TabletMode = True Then
            var_global.MostraTastiera()
        End If
    End Sub

    ''' <summary>
    ''' Runs on key release. The box then already holds everything typed, and only Enter triggers
    ''' any action.
    ''' </summary>
    Private Sub RigaComando_KeyUp(sender As Object, e As KeyEventArgs) Handles RigaComando.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Every Enter is logged, including an empty line, before any command is sent.
            Dim mstr As String = RigaComando.Text.Trim
            ' UpdateLogComandi gets the trimmed text. A non-empty entry is logged as the prompt
            ' followed by what was typed. An empty entry logs the current command and its prompt.
            UpdateLogComandi(mstr)
            ' Non-empty text is sent exactly as typed, after trimming, with ByPass False.
            If mstr.Length > 0 Then
                InviaComando(mstr, False)
            ElseIf mstr.Length = 0 AndAlso Not CmdIS.VarCmdOpDef = "" Then
                RigaComando.Text = CmdIS.VarCmdOpDef
                InviaComando(CmdIS.VarCmdOpDef, False)
            End If
        End If
    End Sub

End Class

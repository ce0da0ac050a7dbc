' Handles a right-click on the form by reading the active command's name (CmdIS.VarCmdP) and step
' number (CmdIS.VarCmdS). Depending on these, it either opens a context menu or replays the
' command's default option (CmdIS.VarCmdOpDef). A replay shows the option in RigaComando and then
' passes it to InviaComando with False. Further click handlers send fixed command strings from
' MsgLoaderImp to InviaComando with True. Two snap buttons copy their check state into the Osnap
' array and a matching menu item, then call AttivaDisattivaSnapOggetto.
Imports CubeOfficeAppCore

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

    ''' <summary>
    ''' Select Case evaluates the case labels in order on every call, and the first label equal to
    ''' VarCmdP wins. Most labels come from MsgLoaderImp.GetMsg, so the text loaded at run time
    ''' decides the branch. If a loaded message equals a literal in a later case, the earlier case
    ''' takes it. A name that matches no label does nothing.
    ''' </summary>
    Public Sub TastoDestroMouse(e As MouseEventArgs) Implements RitoInterfaceDef.TastoDestroMouse
        Select Case CmdIS.VarCmdP
            Case ""
                ' With an empty command name, the selection menu opens with Confirm disabled and
                ' Properties enabled. The other cases below use the opposite pattern.
                ConfermaSelezioneToolStripMenuItem.Enabled = False
                ProprietaToolStripMenuItem.Enabled = True
                ' The menu is placed at Cursor.Position, the pointer's screen coordinates, which
                ' is what ContextMenuStrip.Show(x, y) expects.
                PopMenuSelez.Show(Cursor.Position.X, Cursor.Position.Y)
            Case MsgLoaderImp.GetMsg(1104), MsgLoaderImp.GetMsg(1105), MsgLoaderImp.GetMsg(1106), MsgLoaderImp.GetMsg(1107), MsgLoaderImp.GetMsg(1108), MsgLoaderImp.GetMsg(1182), MsgLoaderImp.GetMsg(1117), MsgLoaderImp.GetMsg(1109), MsgLoaderImp.GetMsg(1119), MsgLoaderImp.GetMsg(17), MsgLoaderImp.GetMsg(19), _
            MsgLoaderImp.GetMsg(18), MsgLoaderImp.GetMsg(20), MsgLoaderImp.GetMsg(11), MsgLoaderImp.GetMsg(1118), MsgLoaderImp.GetMsg(1110), MsgLoaderImp.GetMsg(1174), MsgLoaderImp.GetMsg(1176), MsgLoaderImp.GetMsg(1248), MsgLoaderImp.GetMsg(1103), MsgLoaderImp.GetMsg(1125), _
            MsgLoaderImp.GetMsg(1116), MsgLoaderImp.GetMsg(1126), MsgLoaderImp.GetMsg(1249), MsgLoaderImp.GetMsg(1131), MsgLoaderImp.GetMsg(1250), MsgLoaderImp.GetMsg(1290), MsgLoaderImp.GetMsg(923), MsgLoaderImp.GetMsg(925), "collegaallin", "scollega", "strumout", _
            MsgLoaderImp.GetMsg(1178), MsgLoaderImp.GetMsg(2012), MsgLoaderImp.GetMsg(1197), "nuvgeoref", MsgLoaderImp.GetMsg(1254), "orstaztps", MsgLoaderImp.GetMsg(1256), "demelab", MsgLoaderImp.GetMsg(1085), MsgLoaderImp.GetMsg(1206), MsgLoaderImp.GetMsg(1258), "prgsuplanim", "collxyz", MsgLoaderImp.GetMsg(1102), MsgLoaderImp.GetMsg(1294)

                ' At step 1, these commands get the selection menu with Confirm enabled and
                ' Properties disabled, so the user can close the selection from the menu. The
                ' checks below still run afterwards because this block does not exit.
                If CmdIS.VarCmdS = 1 Then
                    ConfermaSelezioneToolStripMenuItem.Enabled = True
                    ProprietaToolStripMenuItem.Enabled = False
                    PopMenuSelez.Show(Cursor.Position.X, Cursor.Position.Y)
                End If

                ' This check reads CmdIS afresh. It replays only at step 4, only when the name
                ' equals the literal "copia", and only when a default exists. For example, S=4,
                ' P="copia" and OpDef="x" sends "x" and falls through to the next check.
                If CmdIS.VarCmdS = 4 And CmdIS.VarCmdP = "copia" And CmdIS.VarCmdOpDef <> "" Then
                    RigaComando.Text = CmdIS.VarCmdOpDef
                    InviaComando(CmdIS.VarCmdOpDef, False)
                End If

                ' Steps 4 and 5 replay the default only for the command named by message 1107.
                ' Because the previous check may already have called InviaComando, this condition
                ' sees whatever CmdIS state that call left behind.
                If (CmdIS.VarCmdS = 4 Or CmdIS.VarCmdS = 5) And CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1107) And CmdIS.VarCmdOpDef <> "" Then
                    RigaComando.Text = CmdIS.VarCmdOpDef
                    InviaComando(CmdIS.VarCmdOpDef, False)
                    Exit Sub
                End If

            Case MsgLoaderImp.GetMsg(1180)
                ' At step 1 the selection menu opens, and at steps 3 or 7 the default is replayed.
                ' This replay has no empty-string guard, so an empty default is still written to
                ' RigaComando and sent.
                If CmdIS.VarCmdS = 1 Then
                    ConfermaSelezioneToolStripMenuItem.Enabled = True
                    ProprietaToolStripMenuItem.Enabled = False
                    PopMenuSelez.Show(Cursor.Position.X, Cursor.Position.Y)
                End If

                If CmdIS.VarCmdS = 3 Or CmdIS.VarCmdS = 7 Then
                    RigaComando.Text = CmdIS.VarCmdOpDef
                    InviaComando(CmdIS.VarCmdOpDef, False)
                    Exit Sub
                End If

            Case MsgLoaderImp.GetMsg(1114), MsgLoaderImp.GetMsg(1120)
                ' These two commands open the selection menu only at step 2 and never replay a
                ' default on right-click.
                If CmdIS.VarCmdS = 2 Then
                    ConfermaSelezioneToolStripMenuItem.Enabled = True
                    ProprietaToolStripMenuItem.Enabled = False
                    PopMenuSelez.Show(Cursor.Position.X, Cursor.Position.Y)
                End If

            Case MsgLoaderImp.GetMsg(1113), MsgLoaderImp.GetMsg(1115)
                ' The default is replayed at any step and without an empty check, so the
                ' right-click always acts as "send the default" for these commands.
                RigaComando.Text = CmdIS.VarCmdOpDef
                InviaComando(CmdIS.VarCmdOpDef, False)
                Exit Sub

            Case MsgLoaderImp.GetMsg(1235), MsgLoaderImp.GetMsg(1226), MsgLoaderImp.GetMsg(492), MsgLoaderImp.GetMsg(25), MsgLoaderImp.GetMsg(2364), MsgLoaderImp.GetMsg(1124), MsgLoaderImp.GetMsg(1095), MsgLoaderImp.GetMsg(1046), MsgLoaderImp.GetMsg(1043), MsgLoaderImp.GetMsg(1055), _
                "divarea", MsgLoaderImp.GetMsg(2013), "dissez", "dissezmul", "adattalib", "divarecon", MsgLoaderImp.GetMsg(1252), "elimstaz", "monografiapf", "distpfmis", "distpftaf", "misdistsq", "misinterall", MsgLoaderImp.GetMsg(1203), _
                "gpsptinq", "nstaztps", MsgLoaderImp.GetMsg(1204), "disprof", "disprogsez", "dislincostr", MsgLoaderImp.GetMsg(24), "andterrprof", "dtmpp", MsgLoaderImp.GetMsg(1202)
                ' The default is replayed at any step, but only when it is non-empty. With an
                ' empty default, the right-click does nothing for this group.
                If CmdIS.VarCmdOpDef <> "" Then
                    RigaComando.Text = CmdIS.VarCmdOpDef
                    InviaComando(CmdIS.VarCmdOpDef, False)
                    Exit Sub
                End If

            Case "nuovastaz", "nuovagps", "nuovalivell"
                ' All three names replay at steps 1 and 2. There is no Exit Sub after this block,
                ' so the step-4 check below still runs on the state InviaComando leaves.
                If CmdIS.VarCmdS = 1 Or CmdIS.VarCmdS = 2 Then
                    RigaComando.Text = CmdIS.VarCmdOpDef
                    InviaComando(CmdIS.VarCmdOpDef, False)
                End If
                ' Only "nuovastaz" also replays at step 4. For example, P="nuovagps" with S=4
                ' matches neither check and nothing happens.
                If CmdIS.VarCmdP = "nuovastaz" And CmdIS.VarCmdS = 4 Then
                    RigaComando.Text = CmdIS.VarCmdOpDef
                    InviaComando(CmdIS.VarCmdOpDef, False)
                    Exit Sub
                End If

            Case "collegastaz", "collegagps"
                ' The selection menu opens at step 1. The default is replayed at step 4, with no
                ' empty-string guard.
                If CmdIS.VarCmdS = 1 Then
                    ConfermaSelezioneToolStripMenuItem.Enabled = True
                    ProprietaToolStripMenuItem.Enabled = False
                    PopMenuSelez.Show(Cursor.Position.X, Cursor.Position.Y)
                End If
                If CmdIS.VarCmdS = 4 Then
                    RigaComando.Text = CmdIS.VarCmdOpDef
                    InviaComando(CmdIS.VarCmdOpDef, False)
                    Exit Sub
                End If
            Case MsgLoaderImp.GetMsg(2010), MsgLoaderImp.GetMsg(2011)
                ' The selection menu opens at step 1. Steps 3 through 6 replay the default, with
                ' no empty-string guard.
                If CmdIS.VarCmdS = 1 Then
                    ConfermaSelezioneToolStripMenuItem.Enabled = True
                    ProprietaToolStripMenuItem.Enabled = False
                    PopMenuSelez.Show(Cursor.Position.X, Cursor.Position.Y)
                End If
                If CmdIS.VarCmdS = 3 Or CmdIS.VarCmdS = 4 Or CmdIS.VarCmdS = 5 Or CmdIS.VarCmdS = 6 Then
                    RigaComando.Text = CmdIS.VarCmdOpDef
                    InviaComando(CmdIS.VarCmdOpDef, False)
                    Exit Sub
                End If
            Case "contornonc", "contornorc", "contornovc", "contornont", "contornort", "contornovt", "contornonp", "contornorp", "contornovp", MsgLoaderImp.GetMsg(1028), MsgLoaderImp.GetMsg(1031), MsgLoaderImp.GetMsg(1035), MsgLoaderImp.GetMsg(1040), MsgLoaderImp.GetMsg(1037), MsgLoaderImp.GetMsg(2479), MsgLoaderImp.GetMsg(2502)  'PER FARE CONTORNI O SEMPLICI PERIMETRI
                ' At step 3 the contour menu opens with its undo-last-point, finish-tracing and
                ' point-sequence items enabled. The selection menu is not used here.
                If CmdIS.VarCmdS = 3 Then
                    AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Enabled = True
                    FineTracciamentoContornoToolStripMenuItem.Enabled = True
                    SequenzaPuntiToolStripMenuItem.Enabled = True
                    PopMenuContorni.Show(Cursor.Position.X, Cursor.Position.Y)
                End If
                ' Replaying at step 1 requires a non-empty default. At step 3 the menu above is
                ' shown instead, and at other steps nothing happens.
                If CmdIS.VarCmdOpDef <> "" And CmdIS.VarCmdS = 1 Then
                    RigaComando.Text = CmdIS.VarCmdOpDef
                    InviaComando(CmdIS.VarCmdOpDef, False)
                    Exit Sub
                End If

            Case "nuovoallin"
                ' Steps 1 to 4 replay the default unconditionally, so an empty default is also
                ' sent. Steps from 5 upward do nothing.
                If CmdIS.VarCmdS = 1 Or CmdIS.VarCmdS = 2 Or CmdIS.VarCmdS = 3 Or CmdIS.VarCmdS = 4 Then
                    RigaComando.Text = CmdIS.VarCmdOpDef
                    InviaComando(CmdIS.VarCmdOpDef, False)
                    Exit Sub
                End If

            Case MsgLoaderImp.GetMsg(1246), MsgLoaderImp.GetMsg(401), "ptodasez"
                ' Step 1 is excluded here, so a right-click before step 2 does nothing for these
                ' three commands.
                If CmdIS.VarCmdS = 2 Or CmdIS.VarCmdS = 3 Or CmdIS.VarCmdS = 4 Then
                    RigaComando.Text = CmdIS.VarCmdOpDef
                    InviaComando(CmdIS.VarCmdOpDef, False)
                    Exit Sub
                End If
            Case MsgLoaderImp.GetMsg(868), MsgLoaderImp.GetMsg(904), "rasterraddcad", MsgLoaderImp.GetMsg(867)
                ' The default is replayed only when it is non-empty and the step is 2 or 3. Both
                ' conditions are evaluated, because And does not short-circuit.
                If CmdIS.VarCmdOpDef <> "" And (CmdIS.VarCmdS = 2 Or CmdIS.VarCmdS = 3) Then
                    RigaComando.Text = CmdIS.VarCmdOpDef
                    InviaComando(CmdIS.VarCmdOpDef, False)
                    Exit Sub
                End If

            Case MsgLoaderImp.GetMsg(1262), "rasterradd"
                ' The default is replayed when it is non-empty at steps 3 to 7. For example, S=8
                ' with any default leaves the right-click with no effect.
                If CmdIS.VarCmdOpDef <> "" And (CmdIS.VarCmdS = 3 Or CmdIS.VarCmdS = 4 Or CmdIS.VarCmdS = 5 Or CmdIS.VarCmdS = 6 Or CmdIS.VarCmdS = 7) Then
                    RigaComando.Text = CmdIS.VarCmdOpDef
                    InviaComando(CmdIS.VarCmdOpDef, False)
                    Exit Sub
                End If
            Case "offset3d"
                ' The default is replayed only at step 5. Any other step, or an empty default at
                ' step 5 (which is still sent), gives no other action.
                If CmdIS.VarCmdS = 5 Then
                    RigaComando.Text = CmdIS.VarCmdOpDef
                    InviaComando(CmdIS.VarCmdOpDef, False)
                    Exit Sub
                End If
            Case "pregeopv", "pregeopd", "cancpvpd"
                ' These three commands replay their default only at step 1, without checking it
                ' for empty text.
                If CmdIS.VarCmdS = 1 Then
                    RigaComando.Text = CmdIS.VarCmdOpDef
                    InviaComando(CmdIS.VarCmdOpDef, False)
                    Exit Sub
                End If
            Case MsgLoaderImp.GetMsg(1306), MsgLoaderImp.GetMsg(1307), MsgLoaderImp.GetMsg(1308), MsgLoaderImp.GetMsg(1309), MsgLoaderImp.GetMsg(1310), MsgLoaderImp.GetMsg(1345), MsgLoaderImp.GetMsg(1346), MsgLoaderImp.GetMsg(1347), MsgLoaderImp.GetMsg(1349)
                ' The default is replayed only at steps 11 or 12. This is the last case, so ending
                ' without Exit Sub changes nothing.
                If CmdIS.VarCmdS = 11 Or CmdIS.VarCmdS = 12 Then
                    RigaComando.Text = CmdIS.VarCmdOpDef
                    InviaComando(CmdIS.VarCmdOpDef, False)
                End If
        End Select
    End Sub

    Private Sub obsolete_btnOrbita3D_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub obsolete_btnPanDinamico3D_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub obsolete_btnSelezione3D_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub obsolete_btnGrid3D_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub obsolete_btnBordo3D_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub obsolete_btnOmbreBordo3D_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub obsolete_btnOmbre3D_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub obsolete_AltoToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub obsolete_BassoToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub obsolete_DestraToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub obsolete_SinistraToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub obsolete_FronteToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub obsolete_RetroToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub obsolete_SOAssonometricoToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub obsolete_SEAssonometricoToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub obsolete_NEAssonometricoToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub obsolete_NOAssonometricoToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub imp_Rito_btnLayer_Click(sender As Object, e As EventArgs)
        ' The command text is taken from the message loader, and True is passed as the second
        ' argument. The right-click replays above all pass False.
        InviaComando(MsgLoaderImp.GetMsg(1096), True)
    End Sub

    Private Sub imp_Rito_btnOnOff_Click(sender As Object, e As EventArgs)
        InviaComando(MsgLoaderImp.GetMsg(1382), True)
    End Sub

    Private Sub imp_Rito_LayerDaEntToolStripMenuItem_Click(sender As Object, e As EventArgs)
        InviaComando(MsgLoaderImp.GetMsg(16), True)
    End Sub

    Private Sub SpostaSuLayerCorrenteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SpostaSuLayerCorrenteToolStripMenuItem.Click
        ' Sends the command loaded as message 17, which is also one of the labels in the first
        ' group of TastoDestroMouse.
        InviaComando(MsgLoaderImp.GetMsg(17), True)
    End Sub

    Private Sub IsolaILayerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles IsolaILayerToolStripMenuItem.Click
        InviaComando(MsgLoaderImp.GetMsg(18), True)
    End Sub

    Private Sub SpegniILayerSelezionatiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SpegniILayerSelezionatiToolStripMenuItem.Click
        InviaComando(MsgLoaderImp.GetMsg(19), True)
    End Sub

    Private Sub BloccaILayerSelezionatiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BloccaILayerSelezionatiToolStripMenuItem.Click
        ' Sends message 20, which the right-click handler also lists in its first group. There, a
        ' right-click at step 1 offers the selection menu.
        InviaComando(MsgLoaderImp.GetMsg(20), True)
    End Sub

    Private Sub AttivaTuttiILayerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AttivaTuttiILayerToolStripMenuItem.Click
        InviaComando(MsgLoaderImp.GetMsg(21), True)
    End Sub

    Private Sub SbloccaTuttiILayerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SbloccaTuttiILayerToolStripMenuItem.Click
        InviaComando(MsgLoaderImp.GetMsg(22), True)
    End Sub

    Private Sub btnOsnap1_Click(sender As Object, e As EventArgs) Handles btnOsnap1.Click
        ' Only CheckState.Checked turns slot 1 on. Unchecked and Indeterminate both store False.
        If btnOsnap1.CheckState = CheckState.Checked Then
            Osnap(1) = True
        Else
            Osnap(1) = False
        End If
        ' The matching menu item is set from the array rather than from the button, so the two
        ' controls end up showing the same value.
        OpOsnap1.Checked = Osnap(1)
        ' This is called last, after both the array slot and the menu item hold the new value.
        AttivaDisattivaSnapOggetto()
    End Sub

    Private Sub BtnOsnap2_Click(sender As Object, e As EventArgs) Handles BtnOsnap2.Click
        ' This follows the same pattern for slot 2. Only Checked stores True, and the others store
        ' False.
        If BtnOsnap2.CheckState = CheckState.Checked Then
            Osnap(2) = True
        Else
            Osnap(2) = False
        End If
        OpOsnap2.Checked = Osnap(2)
        ' As with the first snap button, this is called only after Osnap(2) and OpOsnap2 have been
        ' updated.
        AttivaDisattivaSnapOggetto()
    End Sub

End Class

' Saves the currently selected CAD entities as a block file, with a base point the user supplies,
' as a three-state command driven by CmdIS.VarCmdS. State 1 builds the selection. In state 2 the
' confirm text checks that something is selected and moves on to state 3. State 3 parses a point,
' asks for a file name, writes the block relative to that point, adds a preview image when one can
' be made, and restarts at state 1.
Imports CubeDoc
Imports AppShared
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.AppReferences
Imports CubePCLCoreInterop.AppModels

Class Cmd_createblock
    Inherits CmdBaseClass

    Public Shared Sub CreaBloccoTHP(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        If CmdIS.VarCmdS = 1 Then
            ' ======================================================
            SelezioneGenerale(StriCmd) ' effettua la selezione sul disegno CAD
            ' ======================================================
        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If Not SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelSpecial_ONLY) Then
                ' nessuna entita' grafica selezionata
                MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Stepping back from state 2 to state 1 lets the user go on selecting after the
                ' warning.
                CmdIS.VarCmdS -= 1
                Exit Sub
            End If
            CmdIS.VarCmdS = 3
            SetLblIstruz(MsgLoader.GetMsg(1417)) '"dammi punto base oggetto!)"  
        ElseIf CmdIS.VarCmdS = 3 Then
            Dim punto As CubeDoc.Types.co3d
            Dim z As Short
            Dim StriCoord As String = StriCmd
            Dim ZDefault As Double = 0
            Dim striDistOst As String = ""

            ' If the input does not parse as a point, nothing changes and the command stays in
            ' state 3 so another point can be given.
            If EstraiCoordinate(StriCoord, punto, z, ZDefault, striDistOst) Then
                P1Click = punto
                ' ======================================================
                ' inizio componente specifica
                ' ======================================================
                Dim fileint As String
                ' ======================================================
                Dim FStrDial As New System.Windows.Forms.SaveFileDialog
                FStrDial.FileName = ""
                FStrDial.Filter = MsgLoader.GetMsg(593) & " (*." & AppStartup.fileExtens & ")|*." & AppStartup.fileExtens

                FStrDial.FilterIndex = 0

                If FStrDial.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    fileint = FStrDial.FileName()
                    ' The check is case-insensitive. A name that already ends with the extension,
                    ' even in capitals, is kept as typed; a bare name such as "wall" gets the
                    ' extension appended.
                    If Not fileint.ToLower.EndsWith("." & AppStartup.fileExtens) Then
                        fileint = fileint & "." & AppStartup.fileExtens
                    End If

                    ' The block is written with the parsed point as its base, so entity positions
                    ' are stored relative to it.
                    InOutData.SalvaBloccoTHP(fileint, P1Click.x, P1Click.y, P1Click.z)
                    Dim r As New CubeOfficeAppCore.CalcRaster
                    Dim Preview As String = ""
                    ' The preview is built from the plan view's bitmap buffer. When StringPreview
                    ' returns False, the block file is still saved, just without a preview.
                    If r.StringPreview(rito.mCAD2DWindow.GBuffers.BufferBitmapPianta, GetPicCADPiantaBackColor(), Preview) Then
                        InOutData.AggiungiAnteprimaTHP(fileint, Preview)
                    End If

                End If

                ' Disposed whether the dialog returned OK or was cancelled.
                FStrDial.Dispose()
                ' ======================================================
                ' fine componente specifica
                ' ======================================================
                SetLblIstruz(MsgLoader.GetMsg(600)) '"Seleziona entita' da inserire nel blocco THP (INS=Fine)"
                ' Reached after both saving and cancelling, so a cancelled dialog also ends the
                ' cycle back at selection, with the confirm text as the default option.
                CmdIS.VarCmdS = 1
                CmdIS.VarCmdOpDef = MsgLoader.GetMsg(601) ''INS
                RigeneraGrafica(False, False)
            End If

        End If

    End Sub

End Class

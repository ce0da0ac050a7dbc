' Places survey points along selected drawing entities through an interactive command that moves
' forward one step per call, driven by the shared state CmdIS.VarCmdS. Each command-line entry
' arrives as StriCmd. Step 1 gathers a selection, step 2 confirms it, step 3 chooses step mode or
' count mode, step 4 takes a positive number, and step 5 takes a name prefix, writes undo data and
' creates the points. The mode, number and prefix are carried between calls in LocalVarString(0),
' LocalVarDouble(0) and LocalVarString(1).
Imports CubeDoc.Types
Imports AppShared
Imports AppSharedCS
Imports ArchPunti
Imports CubeOfficeAppCore

Public Class Cmd_EquidistantPTs
    Inherits CmdBaseClass

    Public Shared Sub drawEquiPts(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)

        Dim Doc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Doc.GetLayers()
        Dim Contorno As Disegno = Nothing

        Dim Punti As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo()

        Dim no As Integer

        If CmdIS.VarCmdS = 1 Then
            SelezioneGenerale(StriCmd)
        ElseIf (CmdIS.VarCmdS = 2) And (StriCmd = MsgLoader.GetMsg(601)) Then
            ' With no active graphic-entity selection, the state drops back by one so that the
            ' next entry restarts selection.
            If Not (SelezioneAttiva(SystemTypes.ST_ENTGRAFICA)) Then
                MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Exit Sub
            End If
            ' Only the first selected entity is checked here. The nine listed types end the
            ' command with a warning and deselect that entity, leaving the state at 2.
            no = entGrafiche.GetFirstSelected(Contorno)

            Select Case Contorno.EntityType
                Case CubeDoc.Types.EntityTypeEnum.DE_EDIFICIO,
                    CubeDoc.Types.EntityTypeEnum.DE_STRADA,
                    CubeDoc.Types.EntityTypeEnum.DE_SCARPATA,
                    CubeDoc.Types.EntityTypeEnum.DE_ROCCIA,
                    CubeDoc.Types.EntityTypeEnum.DE_ALBERO,
                    CubeDoc.Types.EntityTypeEnum.DE_RECINZIONE,
                    CubeDoc.Types.EntityTypeEnum.DE_BUCAINVAL,
                    CubeDoc.Types.EntityTypeEnum.DE_AREA,
                    CubeDoc.Types.EntityTypeEnum.DE_POINT
                    MessageBox.Show(MsgLoader.GetMsg(2583), MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Contorno.Sel = False
                    Exit Sub
                Case Else
                    SetLblIstruz(MsgLoader.GetMsg(2805))
                    CmdIS.VarCmdS = 3
            End Select
        ElseIf (CmdIS.VarCmdS = 3) Then
            ' The step-mode entry also shows the total length of a single selected entity as a
            ' hint for choosing the step. With several entities selected, only a generic prompt is
            ' shown. Both modes advance the state to 4.
            If ((StriCmd = MsgLoader.GetMsg(2586))) Then
                If StriCmd.Trim <> "" Then
                    LocalVarString(0) = StriCmd
                    Dim lun As Double = 0
                    If (entGrafiche.CountSelected > 1) Then
                        SetLblIstruz(MsgLoader.GetMsg(2587))
                    Else
                        no = entGrafiche.GetFirstSelected(Contorno)

                        Select Case Contorno.EntityType
                            Case EntityTypeEnum.DE_SPEZZ
                                lun = Contorno.LunghezzaSpezzata(False)
                            ' Vertex 2's x is used as the radius, so x = 5 gives 2·π·5 ≈ 31.42.
                            Case EntityTypeEnum.DE_CIRCLE
                                lun = 2 * Math.PI * Contorno.VertexCoords(2).x
                            ' A column's length is vertex 2's x times its z, for example 2 × 3 =
                            ' 6.
                            Case EntityTypeEnum.DE_COLUMN
                                lun = Contorno.VertexCoords(2).x * Contorno.VertexCoords(2).z
                            Case EntityTypeEnum.DE_POLI
                                ' Flags = 0 passes False to LunghezzaSpezzata and any other value
                                ' passes True, which is the argument DE_POLIGON always uses. Types
                                ' not listed leave the length at 0.
                                If (Contorno.Flags = 0) Then
                                    lun = Contorno.LunghezzaSpezzata(False)
                                Else
                                    lun = Contorno.LunghezzaSpezzata(True)
                                End If
                            Case EntityTypeEnum.DE_POLIGON
                                lun = Contorno.LunghezzaSpezzata(True)
                        End Select
                        SetLblIstruz(MsgLoader.GetMsg(2588) + " " + AppSharedCS.NumFormat.UnitlessMyOutFormat(lun, "0.00", 0) + " " + MsgLoader.GetMsg(2589))
                    End If
                End If
                CmdIS.VarCmdS = 4
            ElseIf ((StriCmd = MsgLoader.GetMsg(2585))) Then
                If StriCmd.Trim <> "" Then
                    LocalVarString(0) = StriCmd
                    SetLblIstruz(MsgLoader.GetMsg(2590))
                    CmdIS.VarCmdS = 4
                End If
            End If
        ElseIf (CmdIS.VarCmdS = 4) Then
            ' Val reads the leading number with a dot as the decimal separator, so "2.5m" gives
            ' 2.5. Text with no number gives 0, which is rejected while the state stays at 4 for
            ' another try.
            If Val(StriCmd) > 0 Then
                LocalVarDouble(0) = Val(StriCmd)
                SetLblIstruz(MsgLoader.GetMsg(2591))
                ' A suggested name is placed on the command line, and the line then waits for a
                ' string, which the next call receives as the prefix.
                rito.RigaComando.Text = frm_rito_globals.HintNextName()
                frm_rito_globals.ForceFocus(rito.RigaComando)
                CmdIS.VarCmdS = 5
                rito.AspettaStringa = True
            Else
                MessageBox.Show(MsgLoader.GetMsg(2592), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub

            End If
        ElseIf (CmdIS.VarCmdS = 5) Then
            Dim Ind As Integer = entGrafiche.GetFirstSelected(Contorno)
            ' The point count is taken before any point is added, so it marks where the new points
            ' begin in the 1-based point list.
            no = Punti.GetCount
            If (StriCmd.Trim <> "") Then
                ' A name that is empty or already used by a point is refused without changing
                ' state, so the user can type another prefix.
                If Punti.PointExistsByName(StriCmd) Then
                    MessageBox.Show(MsgLoader.GetMsg(1898), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                Else
                    LocalVarString(1) = StriCmd
                End If
            Else 'nome vuoto, esco
                MessageBox.Show(MsgLoader.GetMsg(2365), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' questo e' il prefisso per renderlo univoco
            Dim strName As String = LocalVarString(1)

            ' The undo record holds the opcode, the active window, the prior point count and each
            ' existing point's coordinate and origin data. It is written and closed before any
            ' point is created.
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(Convert.ToInt16(CubeUndoOpCode.UNDO_EQUIDISTANCEPOINTS4)) 'undo
            var_global.MemUndo.Write(CType(CmdExternalData.ThpFinCAD, Short)) 'undo
            var_global.MemUndo.Write(no) ' var che ricorda da dove parte la cancellazione
            'si segna lo stato dei punti prima della loro cancellazione se ce ne sono
            For ii As Integer = 1 To no
                Punti.PointByIndex(ii).WriteCoordsOriginDataToUndoStream(var_global.MemUndo)
            Next
            var_global.MemUndo.Close()
            Dim skipped As Integer = 0 'conta il numero di punti saltati
            ' Visits every selected entity through GetFirstSelected and GetNextSelected, ending
            ' when the returned index is 0. The stored mode string is compared in lower case
            ' against the mode messages.
            Do While (Ind > 0 And Not (IsNothing(Contorno)))
                If CmdExternalData.LocalVarString(0).ToLower = MsgLoader.GetMsg(2585) Then
                    Dim ParamsCreate As New Disegno.createPointsParams()
                    ParamsCreate.n = CmdExternalData.LocalVarDouble(0)
                    If (ParamsCreate.n = 0) Then
                        'never gets here
                    Else
                        ' createPointsfromEntity fills ParamsCreate.points. A point that overlaps
                        ' an existing one is counted in skipped and not stored. Each other point
                        ' is stored under the prefix with a unique name forced.
                        Contorno.createPointsfromEntity(ParamsCreate)
                        For i As Integer = 0 To ParamsCreate.points.Count - 1
                            Dim pos As co3d = ParamsCreate.points(i)
                            Dim ptop As New PtiTopo
                            If Not ptop.PuntoSovrapposto(pos, fCAD) Then
                                ptop.MemorizzaNuovoPuntoEForzaNomeUnivoco(0, 0, pos, strName, "", "", 1)
                            Else
                                skipped = skipped + 1
                            End If
                        Next
                    End If
                ElseIf CmdExternalData.LocalVarString(0).ToLower = MsgLoader.GetMsg(2586) Then
                    Dim ParamsCreate As New Disegno.createPointsParams()
                    ParamsCreate.mStep = CmdExternalData.LocalVarDouble(0)
                    If (ParamsCreate.mStep = 0) Then
                        'never gets here
                    Else
                        Contorno.createPointsfromEntity(ParamsCreate)
                        For i As Integer = 0 To ParamsCreate.points.Count - 1
                            Dim ptop As New PtiTopo
                            Dim point As co3d = ParamsCreate.points(i)
                            If Not ptop.PuntoSovrapposto(point, fCAD) Then 'memorizzazione punto e forza nome univoco a meno che sia stato introdotto un prefisso
                                ptop.MemorizzaNuovoPuntoEForzaNomeUnivoco(0, 0, point, strName, "", "", 1)
                            Else
                                skipped = skipped + 1
                            End If
                        Next
                    End If

                End If
                Ind = entGrafiche.GetNextSelected(Ind, Contorno)
            Loop

            ' Clears the selection, redraws, resets the command state and refreshes project
            ' management.
            entGrafiche.UnselectAll()
            RigeneraGrafica(False, False)
            Rito_ResettaComandi.ResettaComandi()
            AggiornaAutoGestioneProgetto()
        End If
    End Sub
End Class

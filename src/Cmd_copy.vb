' Copies the selected CAD entities by the displacement from a base point to one or more
' destination points, stepping through CmdIS.VarCmdS on successive calls. Step 1 gathers the
' selection, step 2 confirms it and step 3 takes the base point. Step 4 repeats: each destination
' writes an undo record and appends a translated copy of every selected entity, until the repeat
' keyword clears the selection and restarts.
Imports AppShared
Imports CubeOfficeAppCore

Friend Class Cmd_copy
    Inherits CmdBaseClass

    Public Shared Sub CopiaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim mCurDocument As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim PuntiTopo As CubeDoc.CubePuntiTopo = mCurDocument.GetPuntiTopo()
        Dim i As Integer
        Dim IReaderCAD As Integer
        Dim mCoord As CubeDoc.Types.co3d
        Dim mTipoInput As Short
        Dim DifX As Double
        Dim DifY As Double
        Dim DifZ As Double
        Dim NumEntGraphicCheck As Integer
        Dim NumEntNew As Integer
        Dim ListaBlocchi() As Short
        Dim NumBlocco() As Short

        If CmdIS.VarCmdS = 1 Then
            SelezionaSoloCAD(StriCmd, entGrafiche)
        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            ' The step advances only when the confirm keyword arrives; with no CAD selection
            ' active it warns and drops back to step 1 to select again.
            If SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelCAD_Only) = False Then
                MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
            Else
                CmdIS.VarCmdS = 3
                SetLblIstruz(MsgLoader.GetMsg(1524))
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            SetLblIstruz(MsgLoader.GetMsg(1526))
            If EstraiCoordinate(StriCmd, mCoord, mTipoInput) = True Then
                P1Click = mCoord
                CmdIS.VarCmdS = 4
                CmdIS.VarCmdOpDef = ""
            End If
        ElseIf CmdIS.VarCmdS = 4 Then
            ' The repeat keyword ends this copy run: the selection is cleared and the command
            ' restarts at step 1 with the confirm keyword as default.
            If StriCmd = MsgLoader.GetMsg(1380) Then   'AltraCopia
                For i = 1 To entGrafiche.GetCount
                    If entGrafiche.EntDisPiantaByIndex(i).Sel = True Then
                        entGrafiche.EntDisPiantaByIndex(i).Sel = False
                    End If
                Next i
                SetLblIstruz(MsgLoader.GetMsg(1153))
                CmdIS.VarCmdS = 1
                CmdIS.VarCmdOpDef = MsgLoader.GetMsg(601)

                AggiornaAutoGestioneProgetto()
                RigeneraGrafica(False)

            Else
                Cursor.Current = Cursors.WaitCursor
                If EstraiCoordinate(StriCmd, mCoord, mTipoInput) = True Then
                    If mTipoInput = 0 Then
                        ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, mCoord.x, mCoord.y, mCoord.z)
                    End If
                    ' MemoryBlock fills these tables from the drawing, and NewBlockNumber later
                    ' uses them to replace a copied entity's nonzero block number.
                    ReDim NumBlocco(0)
                    ReDim ListaBlocchi(0)
                    MemoryBlock(entGrafiche, NumBlocco, ListaBlocchi)
                    ' The displacement is destination minus base: base (1,1,0) and destination
                    ' (4,5,0) move each copy by (3,4,0).
                    DifX = mCoord.x - P1Click.x
                    DifY = mCoord.y - P1Click.y
                    DifZ = mCoord.z - P1Click.z
                    NumEntGraphicCheck = entGrafiche.GetCount  'controllo se esiste gia' ent
                    NumEntNew = 0
                    Call var_global.ReindirFileUndo()
                    Call var_global.MemUndo.Write(CShort(4))
                    Call var_global.MemUndo.Write(CShort(ThpFinCAD))
                    Call var_global.MemUndo.Write(NumEntGraphicCheck)
                    Call var_global.MemUndo.Close()
                    IReaderCAD = NumEntGraphicCheck
                    ' The loop bound is fixed at the count taken before copying, so entities
                    ' appended during the loop are never visited.
                    For i = 1 To IReaderCAD Step 1
                        If entGrafiche.EntDisPiantaByIndex(i).Sel = True Then
                            NumEntNew = NumEntNew + 1
                        End If
                    Next i
                    If NumEntNew <> 0 Then
                        NumEntNew = 0
                        For i = 1 To IReaderCAD Step 1
                            Dim OldGraf As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                            If OldGraf.Sel = True Then
                                NumEntNew = NumEntNew + 1
                                ' The copy is moved by the displacement while the original
                                ' stays in place and selected, so a further destination copies
                                ' it again and undo (dropping the entities after the count)
                                ' leaves the drawing as it was.
                                Dim NewGrafica As CubeDoc.Types.Disegno = CreaCopiaEntCAD(OldGraf, OldGraf.EntityType, True)
                                NewGrafica.TranslateVertices(DifX, DifY, DifZ)
                                If NewGrafica.NumBlocco <> 0 Then
                                    NewGrafica.NumBlocco = NewBlockNumber(NewGrafica.NumBlocco, NumBlocco, ListaBlocchi)
                                End If
                            End If
                        Next i
                        ' Selected topographic points are not copied by the loop above; the user
                        ' is warned and they are unselected.
                        If SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelPTOPO_Only) = True Then
                            MessageBox.Show(MsgLoader.GetMsg(1815), MsgLoader.GetMsg(1816), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                            PuntiTopo.UnselectAll()
                        End If
                        SetLblIstruz(MsgLoader.GetMsg(1527))
                        ' The same input is parsed again, so this succeeds whenever the
                        ' destination above did; the command stays in step 4 with the repeat
                        ' keyword as default, so the next point makes another copy from the same
                        ' base.
                        If EstraiCoordinate(StriCmd, mCoord, mTipoInput) = True Then
                            CmdIS.VarCmdS = 4
                            CmdIS.VarCmdOpDef = MsgLoader.GetMsg(1380)
                            Cursor.Current = Cursors.Default
                            RigeneraGrafica(False)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

End Class

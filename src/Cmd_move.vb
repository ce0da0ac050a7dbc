' Translates the selected entities of the active document, and optionally its selected topographic
' points, by the vector between two picked points. SpostaCAD runs once per input and advances the
' shared step counter CmdIS.VarCmdS. Step 1 handles selection, step 2 confirms it, and step 3
' stores the first point in P1Click. Step 4 takes the second point, computes the shift and writes
' the undo records. The undo data for each entity is saved before that entity is moved.
Imports AppShared
Imports CubeDoc
Imports CubeOfficeAppCore

Friend Class Cmd_move
	Inherits CmdBaseClass
	
	Public Shared Sub SpostaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
		Dim TmpPunto, Scost As Types.co3d
		Dim TmpSnapT As Short
		Dim EntQt, p, i As Integer
		Dim Stato As Boolean
        Dim Documento As CubeDocument
		Dim PuntiTopo As CubePuntiTopo
		
        Documento = var_global.getActiveDocument
		PuntiTopo = Documento.GetPuntiTopo()
		
		If CmdIS.VarCmdS = 1 Then 
			SelezioneGenerale(StriCmd)
        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If Not SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelSpecial_ONLY) Then
                MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Exit Sub
            End If
            CmdIS.VarCmdS = 3
            SetLblIstruz(MsgLoader.GetMsg(1524))
        ElseIf CmdIS.VarCmdS = 3 Then
            SetLblIstruz(MsgLoader.GetMsg(1526))
            Dim Intero As Double
            Dim Stringa As String = ""
            ' Only valid coordinates advance the command to step 4; otherwise the step stays at 3.
            If EstraiCoordinate(StriCmd, TmpPunto, TmpSnapT, Intero, Stringa) Then
                P1Click = TmpPunto
                CmdIS.VarCmdS = 4
            End If
        Else
            If CmdIS.VarCmdS = 4 Then
                Dim DeltaX, DeltaY, DeltaZ As Double
                Dim Intero As Double
                Dim Stringa As String = ""

                Cursor.Current = Cursors.WaitCursor
                If EstraiCoordinate(StriCmd, TmpPunto, TmpSnapT, Intero, Stringa) Then
                    If TmpSnapT = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, TmpPunto.x, TmpPunto.y, TmpPunto.z, 0)
                    ' The shift is the second point minus the first: moving from (10, 5, 0) to
                    ' (13, 9, 1) gives (3, 4, 1).
                    DeltaX = TmpPunto.x - P1Click.x
                    DeltaY = TmpPunto.y - P1Click.y
                    DeltaZ = TmpPunto.z - P1Click.z

                    var_global.ReindirFileUndo()
                    ' A Short code 3 and ThpFinCAD as a Short fill bytes 0 to 3. The next 4 bytes
                    ' are skipped to hold the record count, which is written after the loop.
                    var_global.MemUndo.Write(3S)
                    var_global.MemUndo.Write(CType(ThpFinCAD, Short))
                    var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
                    i = 0
                    EntQt = entGrafiche.GetCount()

                    For p = 1 To EntQt
                        With entGrafiche.EntDisPiantaByIndex(p)
                            If .Sel Then
                                ' Undo data is stored before TranslateVertices, so it keeps the
                                ' original coordinates. The variable i tracks the records stored.
                                MemorizzaDatiUndoCAD(i, entGrafiche.EntDisPiantaByIndex(p), p)
                                .TranslateVertices(DeltaX, DeltaY, DeltaZ)
                                .Sel = False
                            End If
                        End With
                    Next p
                    ' Offset 4 sits right after the two Shorts, where the skipped count slot was
                    ' left.
                    var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                    var_global.MemUndo.Write(i)
                    var_global.MemUndo.Close()

                    If SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelPTOPO_Only) Then
                        ' Topographic points move only if the user answers Yes; answering No just
                        ' deselects them.
                        If MessageBox.Show(MsgLoader.GetMsg(1574), MsgLoader.GetMsg(1575), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            var_global.ReindirFileUndo()
                            ' A second undo record with code 32 uses the same header and count
                            ' layout for the moved points.
                            var_global.MemUndo.Write(32S)
                            var_global.MemUndo.Write(CType(ThpFinCAD, Short))
                            var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
                            i = 0
                            Stato = False
                            For p = 1 To PuntiTopo.GetCount()
                                With PuntiTopo.PointByIndex(p)
                                    If .Sel Then
                                        MemorizzaDatiUndoPuntiTopo(i, PuntiTopo.PointByIndex(p), p)
                                        ' Each point is fixed at its current position plus the
                                        ' same shift applied to the entities.
                                        Scost.x = .Pos.x + DeltaX
                                        Scost.y = .Pos.y + DeltaY
                                        Scost.z = .Pos.z + DeltaZ
                                        .AddFixedCoords(False, Scost)
                                        .Sel = False
                                    End If
                                End With
                            Next p
                            var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                            var_global.MemUndo.Write(i)
                            var_global.MemUndo.Close()
                            ElaboraTuttiContorni()
                            If Stato Then MessageBox.Show(MsgLoader.GetMsg(1801), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            PuntiTopo.UnselectAll()
                        End If
                    End If
                    SetLblIstruz(MsgLoader.GetMsg(1151))
                    ' The command resets to step 1 with message 601 as the default operation,
                    ' ready for a new selection.
                    CmdIS.VarCmdS = 1
                    CmdIS.VarCmdOpDef = MsgLoader.GetMsg(601)
                    Cursor.Current = Cursors.Default
                    RigeneraGrafica(False, False)
                End If
            End If
        End If
	End Sub
End Class

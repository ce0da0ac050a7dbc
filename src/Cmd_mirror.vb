' Mirrors the selected CAD entities of the active document across a line picked with two points.
' For each selected entity it creates a reflected copy through CreaCopiaEntCAD, and it only
' deselects the original. SpecchioCAD runs once per user input and advances the shared step
' counter CmdIS.VarCmdS. Step 1 collects the selection, step 2 confirms it, and step 3 stores the
' first axis point in P1Click. Step 4 takes the second point, writes an undo header and builds the
' copies. Each copy's vertices are reflected with fCAD.Simmetrico, and each entity type decides
' which vertices are reflected.
Imports AppShared
Imports CubeDoc
Imports CubeOfficeAppCore

Friend Class Cmd_mirror
	Inherits CmdBaseClass
	
	''' <summary>
	''' StriCmd is the raw input for the current step: either a command word or coordinate text read
	''' by EstraiCoordinate. entGrafiche is the entity collection read and copied from.
	''' </summary>
	Public Shared Sub SpecchioCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
		Dim TmpPunto As Types.co3d
		Dim TmpSnapT As Short
        Dim Documento As CubeDocument
		Dim PuntiTopo As CubePuntiTopo
		
        Documento = var_global.getActiveDocument
		PuntiTopo = Documento.GetPuntiTopo()
		
		If CmdIS.VarCmdS = 1 Then
			SelezionaSoloCAD(StriCmd, entGrafiche, 0)
        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If Not SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelCAD_Only) Then
                MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Dropping back one step returns to selection so the user can pick again.
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Exit Sub
            End If
            CmdIS.VarCmdS = 3
            SetLblIstruz(MsgLoader.GetMsg(1804))
        ElseIf CmdIS.VarCmdS = 3 Then
            ' The label is set on every call at this step, so it stays visible when the point is
            ' rejected and the step remains 3.
            SetLblIstruz(MsgLoader.GetMsg(1805))
            If EstraiCoordinate(StriCmd, TmpPunto, TmpSnapT, 0, "") Then
                P1Click = TmpPunto
                CmdIS.VarCmdS = 4
            End If
        Else
            If CmdIS.VarCmdS = 4 Then
                Dim NewBlkNum(), NumBloccoOkt() As Short
                Dim Scostamento As Double
                Dim i, p, EntQt, EntSel As Integer
                Dim PuntoB1 As Types.co3d
                Dim PDest, PSimm As Types.co2d
                Dim DirDaRif As Double
                Dim Copia As Types.Disegno

                Cursor.Current = Cursors.WaitCursor
                ' On unparsable input the step stays at 4, so the next input is again treated as
                ' the second axis point.
                If Not EstraiCoordinate(StriCmd, TmpPunto, TmpSnapT, Scostamento, "") Then
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If
                ' Only an unsnapped point, snap type 0, is checked by ControlloDirezione against
                ' the first point.
                If TmpSnapT = 0 Then
                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, TmpPunto.x, TmpPunto.y, TmpPunto.z, 0)
                End If
                ' MemoryBlock fills these two arrays, and NewBlockNumber later uses them to remap
                ' each copy's block number.
                ReDim NewBlkNum(0)
                ReDim NumBloccoOkt(0)
                MemoryBlock(entGrafiche, NewBlkNum, NumBloccoOkt)
                P2Click = TmpPunto
                EntQt = entGrafiche.GetCount()
                ' The undo header is a Short code 8, ThpFinCAD as a Short and the entity count
                ' taken before any copy is made. That is 2 + 2 + 4 bytes, with no data for
                ' individual entities.
                var_global.ReindirFileUndo()
                var_global.MemUndo.Write(8S)
                var_global.MemUndo.Write(CType(ThpFinCAD, Short))
                var_global.MemUndo.Write(EntQt)
                var_global.MemUndo.Close()
                ' The first pass only counts the selected entities. If there are none, nothing
                ' below runs.
                For p = 1 To EntQt
                    If entGrafiche.EntDisPiantaByIndex(p).Sel Then EntSel += 1
                Next
                If EntSel <> 0 Then
                    EntSel = 0
                    For p = 1 To EntQt
                        With entGrafiche.EntDisPiantaByIndex(p)
                            If .Sel Then
                                ' The original is deselected and left unchanged, and all
                                ' reflection is applied to Copia.
                                .Sel = False
                                EntSel += 1
                                Copia = CreaCopiaEntCAD(entGrafiche.EntDisPiantaByIndex(p), .EntityType, True)
                                With Copia
                                    Select Case .EntityType
                                        Case Types.EntityTypeEnum.POLILINEA, Types.EntityTypeEnum.SPIANAMENTO, Types.EntityTypeEnum.NOTE_PREG, Types.EntityTypeEnum.SINTESI
                                            For i = 1 To .Num
                                                ' These types reflect vertices 1 to Num in place,
                                                ' each across the line from P1Click to P2Click.
                                                fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, .VertexCoords(i).x, .VertexCoords(i).y, PDest.x, PDest.y)
                                                .SetVertexX(i, PDest.x)
                                                .SetVertexY(i, PDest.y)
                                            Next i
                                        Case Types.EntityTypeEnum.CIRCLE
                                            fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, .VertexCoords(1).x, .VertexCoords(1).y, PDest.x, PDest.y)
                                            .SetVertexX(1, PDest.x)
                                            .SetVertexY(1, PDest.y)
                                        Case Types.EntityTypeEnum.ARC
                                            fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, .VertexCoords(1).x, .VertexCoords(1).y, PDest.x, PDest.y)
                                            ' A point on the arc is built at distance
                                            ' VertexCoords(2).x from the centre, at angle
                                            ' VertexCoords(2).y plus π/2, with sine giving X and
                                            ' cosine giving Y. For distance 2 and angle 0 this
                                            ' gives the centre plus (2, 0).
                                            PuntoB1.x = .VertexCoords(1).x + (.VertexCoords(2).x * Math.Sin(.VertexCoords(2).y + (Math.PI / 2)))
                                            PuntoB1.y = .VertexCoords(1).y + (.VertexCoords(2).x * Math.Cos(.VertexCoords(2).y + (Math.PI / 2)))
                                            fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, PuntoB1.x, PuntoB1.y, PSimm.x, PSimm.y)
                                            ' The reflected point, taken relative to the reflected
                                            ' centre, gives the new direction. Its azimuth is
                                            ' converted by AzimutToDirez before use.
                                            PuntoB1.x = PSimm.x - PDest.x
                                            PuntoB1.y = PSimm.y - PDest.y
                                            ThpCAD.Azimut(PuntoB1.x, PuntoB1.y, DirDaRif)
                                            ThpCAD.AzimutToDirez(DirDaRif)
                                            .SetVertexX(1, PDest.x)
                                            .SetVertexY(1, PDest.y)
                                            ' The new angle is the converted direction minus
                                            ' vertex 2's Z value. Vertex 2's X, the distance used
                                            ' above, is left unchanged because reflection keeps
                                            ' distances.
                                            .SetVertexY(2, DirDaRif - .GetVertexZ(2))
                                        Case Types.EntityTypeEnum.PUNTO
                                            fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, .VertexCoords(1).x, .VertexCoords(1).y, PDest.x, PDest.y)
                                            .SetVertexX(1, PDest.x)
                                            .SetVertexY(1, PDest.y)
                                        Case Types.EntityTypeEnum.HATCH
                                            ' A positive TipoLin reflects GetVertexCount()
                                            ' vertices, while 0, -1 and -2 reflect Num vertices.
                                            ' Any other value leaves the copy's coordinates
                                            ' unreflected.
                                            If .TipoLin > 0 Then
                                                For i = 1 To .GetVertexCount()
                                                    fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, .VertexCoords(i).x, .VertexCoords(i).y, PDest.x, PDest.y)
                                                    .SetVertexX(i, PDest.x)
                                                    .SetVertexY(i, PDest.y)
                                                Next i
                                            ElseIf .TipoLin = 0 Or .TipoLin = -1 Or .TipoLin = -2 Then
                                                For i = 1 To .Num
                                                    fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, .VertexCoords(i).x, .VertexCoords(i).y, PDest.x, PDest.y)
                                                    .SetVertexX(i, PDest.x)
                                                    .SetVertexY(i, PDest.y)
                                                Next i
                                            End If
                                        Case Types.EntityTypeEnum.QUOTAX
                                            fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, .VertexCoords(1).x, .VertexCoords(1).y, PDest.x, PDest.y)
                                            .SetVertexX(1, PDest.x)
                                            .SetVertexY(1, PDest.y)
                                        Case Types.EntityTypeEnum.QUOTAZ
                                            ' QUOTAZ always reflects exactly nine vertices,
                                            ' whatever Num holds.
                                            For i = 1 To 9
                                                fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, .VertexCoords(i).x, .VertexCoords(i).y, PDest.x, PDest.y)
                                                .SetVertexX(i, PDest.x)
                                                .SetVertexY(i, PDest.y)
                                            Next i
                                        Case Types.EntityTypeEnum.QUOTAALTIM
                                            ' Only vertex 2 is reflected, and then
                                            ' CostruisciQuotaturaAltim rebuilds the copy from that
                                            ' vertex and the copy's Stri text.
                                            fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, .VertexCoords(2).x, .VertexCoords(2).y, PDest.x, PDest.y)
                                            .SetVertexX(2, PDest.x)
                                            .SetVertexY(2, PDest.y)
                                            CostruisciQuotaturaAltim(Copia, Copia.Stri)
                                    End Select
                                    ' Types without a case above keep their copied coordinates. A
                                    ' nonzero block number is remapped through the arrays filled
                                    ' by MemoryBlock.
                                    If .NumBlocco <> 0 Then .NumBlocco = NewBlockNumber(.NumBlocco, NewBlkNum, NumBloccoOkt)
                                End With
                            End If
                        End With
                    Next p
                    ' Selected topographic points are not mirrored, so the user is warned and the
                    ' points are deselected.
                    If SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelPTOPO_Only) Then
                        MessageBox.Show(MsgLoader.GetMsg(1806), MsgLoader.GetMsg(1807), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        PuntiTopo.UnselectAll()
                    End If
                    SetLblIstruz(MsgLoader.GetMsg(1157))
                    ' The command resets to step 1 with message 601 as the default operation,
                    ' ready for a new selection.
                    CmdIS.VarCmdS = 1
                    CmdIS.VarCmdOpDef = MsgLoader.GetMsg(601)
                    Cursor.Current = Cursors.Default
                    AggiornaAutoGestioneProgetto()
                    RigeneraGrafica(False, False)
                End If
            End If
        End If
		
	End Sub
End Class

' Draws slope hatching between two polylines as a three-step command driven by
' CmdExternalData.CmdIS.VarCmdS: the user picks a first polyline, then a different second one,
' then types a spacing. DisegnaBarbetta keeps the picked entity indices in LocalVarInteger(0) and
' (1) between calls. It asks DeterminaVersoScarpata which side of the first polyline faces the
' second. It then casts perpendicular rays from points along the first polyline onto the second
' and adds one line per hit. Every new line goes into one fresh block and is passed at once to
' ModificaLineaScarpata, which trims it against earlier lines of that block.
Option Strict Off
Option Explicit On

Friend Class Cmd_slopehatch
	Inherits CmdBaseClass
		''' <summary>
		''' Called once per user input, with VarCmdS selecting the step. A step that succeeds
		''' advances VarCmdS, while a rejected pick exits with VarCmdS unchanged, so the same step
		''' repeats on the next input.
		''' </summary>
		Public Shared Sub DisegnaBarbetta(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
			Dim P2Click As CubeDoc.Types.co3d
			Dim PickAs As Short
			Dim PickEd As Integer
			Dim PickPl As Integer
			Dim DeltaX As Double
			Dim DeltaY As Double
			Dim Dist As Double
			Dim i As Integer
			Dim np As Integer
			Dim Incr As Double
			Dim P1 As CubeDoc.Types.co2d
			Dim P2 As CubeDoc.Types.co2d
			Dim Pint As CubeDoc.Types.co2d
			Dim Npint As Short
			Dim VettPint(0) As CubeDoc.Types.co2d
			Dim nBlocco As Short
			Dim DistMin As Single
			Dim AzimutSeg As Double
			Dim VarStack As Integer
			Dim b2 As Boolean
			Dim VersoMuro As Short
			Dim Poli2 As CubeDoc.Types.Disegno
			
			
			If CmdExternalData.CmdIS.VarCmdS = 1 Then
				If SelezionaSingolaEntCAD(entGrafiche, StriCmd, PickAs, PickEd, PickPl, P2Click) Then
					CmdExternalData.P1Click = P2Click
					
					' Only a pick that hits an entity (PickEd > 0) advances; a point picked in
					' empty space leaves the command at step 1.
					If PickEd > 0 Then
						With entGrafiche.EntDisPiantaByIndex(PickEd)
							If .EntityType <> CubeDoc.Types.EntityTypeEnum.ENT_POL Then
								MessageBox.Show(AppShared.MsgLoader.GetMsg(1677) & "!", AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
								Exit Sub
							End If
							' The index is kept in LocalVarInteger(0) because the step 2 and step
							' 3 calls of this method need it.
							CmdExternalData.LocalVarInteger(0) = PickEd
							.Sel = True
						End With
						EvidenziaSelezione.Evidenzia((CmdExternalData.DimFontTB), (CmdExternalData.CmdIS))
						CmdExternalData.CmdIS.VarCmdS = 2
						SetLblIstruz(AppShared.MsgLoader.GetMsg(1678))
						CmdExternalData.CmdIS.VarCmdOpDef = ""
					End If
				End If
			ElseIf CmdExternalData.CmdIS.VarCmdS = 2 Then 
				If SelezionaSingolaEntCAD(entGrafiche, StriCmd, PickAs, PickEd, PickPl, P2Click) Then
					If PickEd > 0 Then
						With entGrafiche.EntDisPiantaByIndex(PickEd)
							If .EntityType <> CubeDoc.Types.EntityTypeEnum.ENT_POL Then
								MessageBox.Show(AppShared.MsgLoader.GetMsg(1677) & "!", AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
								Exit Sub
							End If
							' Picking the same polyline twice is refused, since the hatch needs
							' two distinct boundaries.
							If CmdExternalData.LocalVarInteger(0) = PickEd Then
								MessageBox.Show(AppShared.MsgLoader.GetMsg(1679), AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
								Exit Sub
							End If
							CmdExternalData.LocalVarInteger(1) = PickEd
							.Sel = True
						End With
						EvidenziaSelezione.Evidenzia((CmdExternalData.DimFontTB), (CmdExternalData.CmdIS))
						CmdExternalData.CmdIS.VarCmdS = 3
						SetLblIstruz(AppShared.MsgLoader.GetMsg(1680))
						' 0.5 is offered as the default spacing for step 3.
						CmdExternalData.CmdIS.VarCmdOpDef = "0.5"
					End If
				End If
				
			ElseIf CmdExternalData.CmdIS.VarCmdS = 3 Then 
				' In step 3 the typed text is parsed as a distance; a zero or negative value shows
				' a message and keeps the command at step 3.
				EstraiCoordinate(StriCmd, P2Click, PickAs, Dist, "")
				If Dist > 0 Then
					' VersoMuro becomes 1 or -1 and later turns each ray 90 degrees to one side or
					' the other of the segment direction.
					DeterminaVersoScarpata(entGrafiche, CmdExternalData.LocalVarInteger(0), CmdExternalData.LocalVarInteger(1), VersoMuro)
					' All lines of this run share one free block number, so ModificaLineaScarpata
					' compares only lines from this hatch.
					nBlocco = CmdExternalData.fCAD.FreeBlock(CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.PIANTA, 1)
					b2 = False
					
					' VarStack starts at the current entity count and is incremented before each
					' added line, so it tracks the index of the line just created.
					VarStack = entGrafiche.GetCount
					
					' The undo record stores a marker 1, the active window and the entity count
					' before any line is added.
					CubeOfficeAppCore.var_global.ReindirFileUndo()
					CubeOfficeAppCore.var_global.MemUndo.Write(CShort(1))
					CubeOfficeAppCore.var_global.MemUndo.Write(CShort(CmdExternalData.ThpFinCAD))
					CubeOfficeAppCore.var_global.MemUndo.Write(VarStack)
					CubeOfficeAppCore.var_global.MemUndo.Close()
					
					With entGrafiche.EntDisPiantaByIndex(CmdExternalData.LocalVarInteger(0))
						Poli2 = entGrafiche.EntDisPiantaByIndex(CmdExternalData.LocalVarInteger(1))
						For i = 1 To .Num - 1
							DeltaX = .VertexCoords(i + 1).x - .VertexCoords(i).x
							DeltaY = .VertexCoords(i + 1).y - .VertexCoords(i).y
							' Azimut gives the segment direction as an angle whose sine scales x
							' and whose cosine scales y, as the stepping below uses it.
							CubeOfficeAppCore.ThpCAD.Azimut(DeltaX, DeltaY, AzimutSeg)

							' Points are placed every Dist along the segment from its start; e.g.
							' length 2 with Dist 0.5 gives offsets 0, 0.5, 1, 1.5 and 2, so five
							' rays.
							For Incr = 0 To System.Math.Sqrt(DeltaX * DeltaX + DeltaY * DeltaY) Step Dist
								P1.x = .VertexCoords(i).x + (Incr * System.Math.Sin(AzimutSeg))
								P1.y = .VertexCoords(i).y + (Incr * System.Math.Cos(AzimutSeg))
								' The ray runs 1000 units from P1, perpendicular to the segment
								' (pi/2 times VersoMuro added to the azimuth), so the second
								' polyline must lie within that reach to be hit.
								P2.x = P1.x + (1000 * System.Math.Sin(AzimutSeg + (1.5707963267948966 * CDbl(VersoMuro))))
								P2.y = P1.y + (1000 * System.Math.Cos(AzimutSeg + (1.5707963267948966 * CDbl(VersoMuro))))
								Npint = 0
								' Every segment of the second polyline is tested, and all hits are
								' gathered in VettPint from index 1.
								For np = 1 To Poli2.Num - 1
									If CubeOfficeAppCore.ThpCAD.real_intersection(Poli2.VertexCoords(np).x, Poli2.VertexCoords(np).y, Poli2.VertexCoords(np + 1).x, Poli2.VertexCoords(np + 1).y, P1.x, P1.y, P2.x, P2.y, Pint.x, Pint.y) Then
										Npint = Npint + 1
										ReDim Preserve VettPint(Npint)
										VettPint(Npint) = Pint
									End If
								Next np
								If Npint = 1 Then
									Pint = VettPint(1)
								ElseIf Npint > 1 Then 
									DeltaX = P1.x - VettPint(1).x
									DeltaY = P1.y - VettPint(1).y
									Pint = VettPint(1)
									'Minima distanza
									DistMin = System.Math.Sqrt(DeltaX * DeltaX + DeltaY * DeltaY)
									For np = 2 To Npint
										DeltaX = P1.x - VettPint(np).x
										DeltaY = P1.y - VettPint(np).y
										If System.Math.Sqrt(DeltaX * DeltaX + DeltaY * DeltaY) < DistMin Then
											DistMin = System.Math.Sqrt(DeltaX * DeltaX + DeltaY * DeltaY)
											Pint = VettPint(np)
										End If
									Next np
								End If
								' A ray that misses the second polyline adds no line.
								If Npint <> 0 Then
									VarStack = VarStack + 1
									With entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.ENT_LIN)
										.SetVertexCount(2, True)
										.SetVertexX(1, P1.x)
										.SetVertexY(1, P1.y)
										' b2 alternates full and half lines: one hit gets a line
										' to the intersection, the next a line to the midpoint of
										' P1 and the intersection. b2 isn't reset per segment, so
										' the pattern continues across vertices.
										If b2 = False Then
											.SetVertexX(2, Pint.x)
											.SetVertexY(2, Pint.y)
											b2 = True
										Else
											.SetVertexX(2, (P1.x + Pint.x) / 2)
											.SetVertexY(2, (P1.y + Pint.y) / 2)
											b2 = False
										End If
										.Colore = CubeOfficeAppCore.var_global.ImpostDis(1)
										.TipoLin = CubeOfficeAppCore.var_global.ImpostDis(2)
										.Spessore = CubeOfficeAppCore.var_global.ImpostDis(3)
										.NumBlocco = nBlocco
									End With
									' The new line is trimmed at once against the lines added
									' before it in the same block.
									ModificaLineaScarpata(entGrafiche, VarStack, nBlocco)
								End If
							Next Incr
						Next 'i
						' Both polylines are deselected after hatching, and the command returns to
						' step 1 for a new pair.
						.Sel = False
						Poli2.Sel = False
					End With
					RigeneraGrafica(False, False)
					CmdExternalData.CmdIS.VarCmdS = 1
					SetLblIstruz(AppShared.MsgLoader.GetMsg(1681))
				Else
					MessageBox.Show(AppShared.MsgLoader.GetMsg(1682), AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				End If
			End If
			
		End Sub
		
		
		
		
		''' <summary>
		''' Takes the line at index IdLin and finds where it crosses any earlier entity (index below
		''' IdLin) in block blk, using that entity's first two vertices as a segment. With one
		''' crossing, both lines get their end vertex moved to it. With several, only the crossing
		''' nearest the new line's start vertex is used, cutting the new line and that one earlier
		''' line. Start vertices are not changed here.
		''' </summary>
		Private Shared Sub ModificaLineaScarpata(ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByVal IdLin As Integer, ByVal blk As Short)
			Dim i As Integer
			Dim np As Short
			Dim VettPint(0) As CubeDoc.Types.co2d
			Dim GLine(0) As Integer
			Dim Dist As Double
			Dim IdMin As Integer
			Dim xInt As Double
			Dim yInt As Double
			Dim Lin As CubeDoc.Types.Disegno
			
			
			With entGrafiche.EntDisPiantaByIndex(IdLin)
				For i = 1 To IdLin - 1
					Lin = entGrafiche.EntDisPiantaByIndex(i)
					If Lin.NumBlocco = blk Then
						If CubeOfficeAppCore.ThpCAD.real_intersection(Lin.VertexCoords(1).x, Lin.VertexCoords(1).y, Lin.VertexCoords(2).x, Lin.VertexCoords(2).y, .VertexCoords(1).x, .VertexCoords(1).y, .VertexCoords(2).x, .VertexCoords(2).y, xInt, yInt) Then
							np = np + 1
							' VettPint and GLine grow together, so entry np holds a crossing point
							' and the index of the line it came from.
							ReDim Preserve VettPint(np)
							ReDim Preserve GLine(np)
							VettPint(np).x = xInt
							VettPint(np).y = yInt
							GLine(np) = i
						End If
					End If
				Next i
				
				If np > 0 Then
					If np = 1 Then
						.SetVertexX(2, VettPint(1).x)
						.SetVertexY(2, VettPint(1).y)
						With entGrafiche.EntDisPiantaByIndex(GLine(1))
							.SetVertexX(2, VettPint(1).x)
							.SetVertexY(2, VettPint(1).y)
						End With
					ElseIf np > 1 Then 
						Dist = System.Math.Sqrt(System.Math.Pow(.VertexCoords(1).x - VettPint(1).x, 2) + System.Math.Pow(.VertexCoords(1).y - VettPint(1).y, 2))
						xInt = VettPint(1).x
						yInt = VettPint(1).y
						IdMin = GLine(1)

						For i = 2 To np
							If System.Math.Sqrt(System.Math.Pow(.VertexCoords(1).x - VettPint(i).x, 2) + System.Math.Pow(.VertexCoords(1).y - VettPint(i).y, 2)) < Dist Then
								Dist = System.Math.Sqrt(System.Math.Pow(.VertexCoords(1).x - VettPint(i).x, 2) + System.Math.Pow(.VertexCoords(1).y - VettPint(i).y, 2))
								xInt = VettPint(i).x
								yInt = VettPint(i).y
								IdMin = GLine(i)
							End If
						Next i
						.SetVertexX(2, xInt)
						.SetVertexY(2, yInt)
						With entGrafiche.EntDisPiantaByIndex(IdMin)
							.SetVertexX(2, xInt)
							.SetVertexY(2, yInt)
						End With
					End If
				End If
			End With
		End Sub
		
		
		
		''' <summary>
		''' Returns in Verso, as 1 or -1, the side of the first polyline's first segment that faces
		''' the outline formed with the second polyline.
		''' </summary>
		Private Shared Sub DeterminaVersoScarpata(ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByVal idPoli1 As Integer, ByVal idPoli2 As Integer, ByRef Verso As Short)
			Dim Coords() As CubeDoc.Types.co2d
			Dim i As Integer
			Dim NC As Integer
			Dim dP As CubeDoc.Types.co2d
			Dim DeltaX As Double
			Dim DeltaY As Double
			Dim D1 As Double
			Dim Teta As Double
			Dim Poli2 As CubeDoc.Types.Disegno
			
			With entGrafiche.EntDisPiantaByIndex(idPoli1)
				Poli2 = entGrafiche.EntDisPiantaByIndex(idPoli2)
				
				' Coords joins both polylines into one outline; index 0 is left unused and NC
				' counts the vertices from 1.
				NC = .Num + Poli2.Num
				ReDim Coords(NC)
				For i = 1 To .Num
					Coords(i).x = .VertexCoords(i).x
					Coords(i).y = .VertexCoords(i).y
				Next i
				
				DeltaX = Coords(.Num).x - (Poli2.VertexCoords(1)).x
				DeltaY = Coords(.Num).y - (Poli2.VertexCoords(1)).y
				D1 = System.Math.Sqrt(DeltaX * DeltaX + DeltaY * DeltaY)
				DeltaX = Coords(.Num).x - (Poli2.VertexCoords(Poli2.Num)).x
				DeltaY = Coords(.Num).y - (Poli2.VertexCoords(Poli2.Num)).y
				' The second polyline is appended in its own order when its first vertex is at
				' least as close to the first polyline's end as its last vertex; otherwise it is
				' reversed. E.g. with 3 and 4 vertices (NC 7), the reversed loop maps i = 4 to
				' vertex 4 and i = 7 to vertex 1.
				If D1 <= System.Math.Sqrt(DeltaX * DeltaX + DeltaY * DeltaY) Then
					For i = .Num + 1 To NC
						Coords(i).x = (Poli2.VertexCoords(i - .Num)).x
						Coords(i).y = (Poli2.VertexCoords(i - .Num)).y
					Next i
				Else
					For i = .Num + 1 To NC
						Coords(i).x = (Poli2.VertexCoords(NC - i + 1)).x
						Coords(i).y = (Poli2.VertexCoords(NC - i + 1)).y
					Next i
				End If
				
				DeltaX = (.VertexCoords(2)).x - (.VertexCoords(1)).x
				DeltaY = (.VertexCoords(2)).y - (.VertexCoords(1)).y
				CubeOfficeAppCore.ThpCAD.Azimut(DeltaX, DeltaY, Teta)
				Verso = 1
				' The probe lies var_global.Teta * 10 away from the first vertex, turned 10
				' degrees (pi/18) toward the Verso = 1 side of the first segment.
				dP.x = (.VertexCoords(1)).x + (CubeOfficeAppCore.var_global.Teta * 10 * System.Math.Sin(Teta + (0.17453292519943295 * CDbl(Verso))))
				dP.y = (.VertexCoords(1)).y + (CubeOfficeAppCore.var_global.Teta * 10 * System.Math.Cos(Teta + (0.17453292519943295 * CDbl(Verso))))
				' Verso stays 1 only when PtoInside returns 4 for the probe; any other result
				' gives -1.
				If CubeDoc.CubeGeomUtils.PtoInside((Coords), NC, dP.x, dP.y, (CubeOfficeAppCore.var_global.Teta), False) = 4 Then
					Verso = 1
				Else
					Verso = -1
				End If
			End With
		End Sub
	End Class

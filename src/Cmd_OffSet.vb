' Makes parallel offset copies of CAD entities through a step machine kept in CmdIS.VarCmdS,
' re-entered with each command input. Steps 1 and 2 fix the offset distance, either typed directly
' or measured between two picked points, and keep it in LocalVarDouble(0). Step 3 picks a non-text
' entity and keeps its index and picked vertex in LocalVarInteger(0) and (1). Step 4 reads a side
' point and adds the offset copy. After each copy control returns to step 3, so several entities
' can be offset by the same distance.
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.var_global
Imports CubeDoc.Types
Imports CubeDoc
Imports AppShared
Imports AppSharedCS


Friend Class Cmd_offset
	Inherits CubeOffice.CmdBaseClass
	Public Shared Sub OffSetCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
		Dim Cop As co3d, TipoCop As Short, Num1 As Double
		Dim pSimp As Disegno
		Dim CodEnt As Integer, CodVrt As Integer
		Dim AzSimp As Double, AzSimpOld As Double
		Dim pCopy As Disegno
		Dim va As Double, vb As Double, vc As Double, tgg As Short
		Dim vtx(4) As co2d
		Dim Txt As String, TxtCad As String
		
		If CmdIS.VarCmdS = 1 Then
			TxtCad = StriCmd
			Txt = ""
			If Not EstraiCoordinate(TxtCad, Cop, TipoCop, Num1, Txt) Then Exit Sub
			' A nonzero Num1 is taken as the distance and the second point is skipped; otherwise
			' the input point starts a two-point measure.
			If Num1 <> 0 Then
				LocalVarDouble(0) = Num1
				CmdIS.VarCmdS = 3
				Call SetLblIstruz(MsgLoader.GetMsg(1822) & " (" & NumFormat.MyOutFormat(LocalVarDouble(0), dec_mis, 0) & ")")
			Else
				P1Click = Cop
				CmdIS.VarCmdS = 2
				Call SetLblIstruz(MsgLoader.GetMsg(834))
			End If
		ElseIf CmdIS.VarCmdS = 2 Then
			TxtCad = StriCmd
			Txt = ""
			If Not EstraiCoordinate(TxtCad, Cop, TipoCop, Num1, Txt) Then Exit Sub
			If Num1 <> 0 Then
				LocalVarDouble(0) = Num1
				CmdIS.VarCmdS = 3
				Call SetLblIstruz(MsgLoader.GetMsg(1822) & " (" & NumFormat.MyOutFormat(LocalVarDouble(0), dec_mis, 0) & ")")
			Else
				If TipoCop = 0 Then Call ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
					Cop.x, Cop.y, Cop.z, 0)
				P2Click = Cop
				' The distance is planar and z is ignored, so points (0,0,5) and (3,4,0) give 5.
				LocalVarDouble(0) = Math.Sqrt((P2Click.x - P1Click.x) ^ 2 + (P2Click.y - P1Click.y) ^ 2)

                CmdIS.VarCmdS = 3
				Call SetLblIstruz(MsgLoader.GetMsg(1822) & " (" & NumFormat.MyOutFormat(LocalVarDouble(0), dec_mis, 0) & ")")
			End If
		ElseIf CmdIS.VarCmdS = 3 Then
			If SelezionaSingolaEntCAD(entGrafiche, StriCmd, TipoCop, CodEnt, CodVrt, Cop) Then
				' A CodEnt of zero or less leaves the step at 3, so the user can pick again.
				If CodEnt > 0 Then
					pSimp = entGrafiche.EntDisPiantaByIndex(CodEnt)
					' Text entities are refused with a warning, and the step stays at 3.
					If pSimp.Tipo = CubeDoc.Types.EntityTypeEnum.TypeTesto Then
						Call MessageBox.Show(MsgLoader.GetMsg(1823), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
						Exit Sub
					Else
						' The picked vertex index is kept because, for polylines, step 4 takes its
						' side test from the segment that starts at that vertex.
						LocalVarInteger(0) = CodEnt
						LocalVarInteger(1) = CodVrt
						pSimp.Sel = True
                        Call EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)
                        CmdIS.VarCmdS = 4
						Call SetLblIstruz(MsgLoader.GetMsg(1824))
					End If
				End If
			End If
		ElseIf CmdIS.VarCmdS = 4 Then
			TxtCad = StriCmd
			Num1 = 0
			Txt = ""
			If Not EstraiCoordinate(TxtCad, Cop, TipoCop, Num1, Txt) Then Exit Sub
			pSimp = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
			pSimp.Sel = False
			
			Select Case pSimp.Tipo
				Case CubeDoc.Types.EntityTypeEnum.TypeSegmento, CubeDoc.Types.EntityTypeEnum.TypeFreccia
					' Side test: AzSimpOld is the segment's azimuth from vertex 1 to vertex 2, and
					' AzSimp is the azimuth from vertex 1 to the side point. Comparing them picks
					' a perpendicular of minus or plus a quarter turn.
					va = pSimp.VertexCoords(2).x - pSimp.VertexCoords(1).x
					vb = pSimp.VertexCoords(2).y - pSimp.VertexCoords(1).y
					Call ThpCAD.Azimut(va, vb, AzSimp)
					AzSimpOld = AzSimp
					vc = AzSimp
					va = Cop.x - pSimp.VertexCoords(1).x
					vb = Cop.y - pSimp.VertexCoords(1).y
					Call ThpCAD.Azimut(va, vb, AzSimp)
					If AzSimpOld >= AzSimp Then
						AzSimp = AzSimpOld - PIGRECO / 2
					Else
						AzSimp = AzSimpOld + PIGRECO / 2 '·Scambiato + con -
					End If
					' The plain comparison above does not allow for angles wrapping at zero. For a
					' segment azimuth below π/4 or above 1.75π, a side point left of both ends (or
					' right of both ends) turns the direction by a half turn.
					If (vc < PIGRECO / 4) And Cop.x < pSimp.VertexCoords(1).x And Cop.x < pSimp.VertexCoords(2).x Then AzSimp = AzSimp - PIGRECO
					If (vc > PIGRECO * 1.75) And Cop.x > pSimp.VertexCoords(1).x And Cop.x > pSimp.VertexCoords(2).x Then AzSimp = AzSimp + PIGRECO
					
					' The undo record holds opcode 38, ThpFinCAD and the entity count taken before
					' the copy is added; the other branches write the same record.
					CodEnt = entGrafiche.GetCount
					Call ReindirFileUndo()
					MemUndo.Write(38S)
					MemUndo.Write(CShort(ThpFinCAD))
					MemUndo.Write(CodEnt)
					MemUndo.Close()
					CodEnt = CodEnt + 1
                    pCopy = CreaCopiaEntCAD(pSimp, pSimp.EntityType, True)
                    ' Both ends move by the same vector (d·sin AzSimp, d·cos AzSimp), so the angle
                    ' is measured from the +y axis. With d = 2 and AzSimp = π/2, each x grows by 2
                    ' and y is unchanged.
                    pCopy.SetVertexX(1, pSimp.VertexCoords(1).x + (LocalVarDouble(0) * Math.Sin(AzSimp)))
					pCopy.SetVertexY(1, pSimp.VertexCoords(1).y + (LocalVarDouble(0) * Math.Cos(AzSimp)))
					pCopy.SetVertexX(2, pSimp.VertexCoords(2).x + (LocalVarDouble(0) * Math.Sin(AzSimp)))
					pCopy.SetVertexY(2, pSimp.VertexCoords(2).y + (LocalVarDouble(0) * Math.Cos(AzSimp)))
					Call UpgradeBuffer(pCopy)
				Case CubeDoc.Types.EntityTypeEnum.TypeArco, CubeDoc.Types.EntityTypeEnum.TypeCerchio
					' Vertex 1 is the centre and the x of vertex 2 is the radius. A side point
					' farther away than the radius grows it by the distance, and a nearer one
					' shrinks it. With radius 5 and distance 2, a click 7 away gives 7 and a click
					' 3 away gives 3.
					va = Cop.x - pSimp.VertexCoords(1).x
					vb = Cop.y - pSimp.VertexCoords(1).y
					vc = Math.Sqrt(va * va + vb * vb)
					
					If vc > pSimp.VertexCoords(2).x Then
						vc = pSimp.VertexCoords(2).x + LocalVarDouble(0)
					Else
						vc = pSimp.VertexCoords(2).x - LocalVarDouble(0)
					End If
					
					' A new radius of zero or less exits at step 4 with no copy and no redraw.
					If vc > 0 Then
						CodEnt = entGrafiche.GetCount
						Call ReindirFileUndo()
						MemUndo.Write(38S)
						MemUndo.Write(CShort(ThpFinCAD))
						MemUndo.Write(CodEnt)
						MemUndo.Close()
						CodEnt = CodEnt + 1
						pCopy = CreaCopiaEntCAD(pSimp, pSimp.EntityType, True)
						pCopy.SetVertexX(2, vc)
						Call UpgradeBuffer(pCopy)
					Else
						Exit Sub
					End If
				Case CubeDoc.Types.EntityTypeEnum.TypePolyline, CubeDoc.Types.EntityTypeEnum.TypeRettangolo, CubeDoc.Types.EntityTypeEnum.TypePoligono
					' The side test uses the picked segment, from vertex LocalVarInteger(1) to the
					' next one, in the same way as for a single segment. Here the wrap correction
					' shifts AzSimpOld by a full turn, and only the sign tgg is kept.
					va = pSimp.VertexCoords(LocalVarInteger(1) + 1).x - pSimp.VertexCoords(LocalVarInteger(1)).x
					vb = pSimp.VertexCoords(LocalVarInteger(1) + 1).y - pSimp.VertexCoords(LocalVarInteger(1)).y
					Call ThpCAD.Azimut(va, vb, AzSimp)
					AzSimpOld = AzSimp
					vc = AzSimp
					va = Cop.x - pSimp.VertexCoords(LocalVarInteger(1)).x
					vb = Cop.y - pSimp.VertexCoords(LocalVarInteger(1)).y
					Call ThpCAD.Azimut(va, vb, AzSimp)
					If (vc < PIGRECO / 4) And Cop.x < pSimp.VertexCoords(LocalVarInteger(1)).x And Cop.x < pSimp.VertexCoords(LocalVarInteger(1) + 1).x Then AzSimpOld = AzSimpOld + 2 * PIGRECO
					If (vc > PIGRECO * 1.75) And Cop.x > pSimp.VertexCoords(LocalVarInteger(1)).x And Cop.x > pSimp.VertexCoords(LocalVarInteger(1) + 1).x Then AzSimpOld = AzSimpOld - 2 * PIGRECO

					' tgg is +1 where the segment branch would subtract a quarter turn. The
					' azimuths below run from each later vertex back to the earlier one, half a
					' turn from the side test, so adding tgg·π/2 to them lands on the same side.
					If AzSimpOld >= AzSimp Then
						tgg = 1 '·Scambiato 1 con -1
					Else
						tgg = -1
					End If
					
					CodEnt = entGrafiche.GetCount
					Call ReindirFileUndo()
					MemUndo.Write(38S)
					MemUndo.Write(CShort(ThpFinCAD))
					MemUndo.Write(CodEnt)
					MemUndo.Close()
					CodEnt = CodEnt + 1
					pCopy = CreaCopiaEntCAD(pSimp, pSimp.EntityType, True)
					' Each interior vertex becomes the crossing of its two adjacent segments after
					' both are shifted by the distance toward side tgg. vtx(0)-vtx(1) is the
					' shifted incoming segment, vtx(2)-vtx(3) is the shifted outgoing one, and
					' vtx(4) is where they cross.
					For CodVrt = 2 To pSimp.Num - 1
						va = pSimp.VertexCoords(CodVrt - 1).x - pSimp.VertexCoords(CodVrt).x
						vb = pSimp.VertexCoords(CodVrt - 1).y - pSimp.VertexCoords(CodVrt).y
						Call ThpCAD.Azimut(va, vb, AzSimp)
						AzSimp = AzSimp + PIGRECO / 2 * tgg
						vtx(0).x = pSimp.VertexCoords(CodVrt - 1).x + (LocalVarDouble(0) * Math.Sin(AzSimp))
						vtx(0).y = pSimp.VertexCoords(CodVrt - 1).y + (LocalVarDouble(0) * Math.Cos(AzSimp))
						vtx(1).x = pSimp.VertexCoords(CodVrt).x + (LocalVarDouble(0) * Math.Sin(AzSimp))
						vtx(1).y = pSimp.VertexCoords(CodVrt).y + (LocalVarDouble(0) * Math.Cos(AzSimp))
						va = pSimp.VertexCoords(CodVrt).x - pSimp.VertexCoords(CodVrt + 1).x
						vb = pSimp.VertexCoords(CodVrt).y - pSimp.VertexCoords(CodVrt + 1).y
						Call ThpCAD.Azimut(va, vb, AzSimp)
						AzSimp = AzSimp + PIGRECO / 2 * tgg
						vtx(2).x = pSimp.VertexCoords(CodVrt).x + (LocalVarDouble(0) * Math.Sin(AzSimp))
						vtx(2).y = pSimp.VertexCoords(CodVrt).y + (LocalVarDouble(0) * Math.Cos(AzSimp))
						vtx(3).x = pSimp.VertexCoords(CodVrt + 1).x + (LocalVarDouble(0) * Math.Sin(AzSimp))
						vtx(3).y = pSimp.VertexCoords(CodVrt + 1).y + (LocalVarDouble(0) * Math.Cos(AzSimp))
						' Parallel offset segments have no intersection, and the offset end of the
						' incoming segment is used instead.
						If Not ThpCAD.intersection(vtx(0).x, vtx(0).y, vtx(1).x, vtx(1).y, vtx(2).x, vtx(2).y, vtx(3).x, vtx(3).y, vtx(4).x, vtx(4).y) Then vtx(4).x = vtx(1).x : vtx(4).y = vtx(1).y
						pCopy.SetVertexX(CodVrt, vtx(4).x)
						pCopy.SetVertexY(CodVrt, vtx(4).y)
					Next
					' The end vertices have only one adjacent segment. For open polylines (Flags
					' 0), polygons and rectangles, vertex 1 takes the shifted start of the first
					' segment and the last vertex takes the shifted end of the last segment.
					va = pSimp.VertexCoords(1).x - pSimp.VertexCoords(2).x
					vb = pSimp.VertexCoords(1).y - pSimp.VertexCoords(2).y
					Call ThpCAD.Azimut(va, vb, AzSimp)
					AzSimp = AzSimp + PIGRECO / 2 * tgg
					vtx(0).x = pSimp.VertexCoords(1).x + (LocalVarDouble(0) * Math.Sin(AzSimp))
					vtx(0).y = pSimp.VertexCoords(1).y + (LocalVarDouble(0) * Math.Cos(AzSimp))
					vtx(1).x = pSimp.VertexCoords(2).x + (LocalVarDouble(0) * Math.Sin(AzSimp))
					vtx(1).y = pSimp.VertexCoords(2).y + (LocalVarDouble(0) * Math.Cos(AzSimp))
					If (pSimp.Tipo = CubeDoc.Types.EntityTypeEnum.TypePolyline And pSimp.Flags = 0) Or pSimp.Tipo = CubeDoc.Types.EntityTypeEnum.TypePoligono Or pSimp.Tipo = CubeDoc.Types.EntityTypeEnum.TypeRettangolo Then
						pCopy.SetVertexX(1, vtx(0).x)
						pCopy.SetVertexY(1, vtx(0).y)
					End If
					va = pSimp.VertexCoords(pSimp.Num - 1).x - pSimp.VertexCoords(pSimp.Num).x
					vb = pSimp.VertexCoords(pSimp.Num - 1).y - pSimp.VertexCoords(pSimp.Num).y
					Call ThpCAD.Azimut(va, vb, AzSimp)
					AzSimp = AzSimp + PIGRECO / 2 * tgg
					vtx(2).x = pSimp.VertexCoords(pSimp.Num - 1).x + (LocalVarDouble(0) * Math.Sin(AzSimp))
					vtx(2).y = pSimp.VertexCoords(pSimp.Num - 1).y + (LocalVarDouble(0) * Math.Cos(AzSimp))
					vtx(3).x = pSimp.VertexCoords(pSimp.Num).x + (LocalVarDouble(0) * Math.Sin(AzSimp))
					vtx(3).y = pSimp.VertexCoords(pSimp.Num).y + (LocalVarDouble(0) * Math.Cos(AzSimp))
					If (pSimp.Tipo = CubeDoc.Types.EntityTypeEnum.TypePolyline And pSimp.Flags = 0) Or pSimp.Tipo = CubeDoc.Types.EntityTypeEnum.TypePoligono Or pSimp.Tipo = CubeDoc.Types.EntityTypeEnum.TypeRettangolo Then
						pCopy.SetVertexX(pSimp.Num, vtx(3).x)
						pCopy.SetVertexY(pSimp.Num, vtx(3).y)
					End If
					' A polyline with Flags 1 is closed, with its last vertex on the first, as
					' Cmd_polygon builds it. Both ends take the crossing of the shifted first and
					' last segments, so the copy stays closed.
					If pSimp.Tipo = CubeDoc.Types.EntityTypeEnum.TypePolyline And pSimp.Flags = 1 Then
						If Not ThpCAD.intersection(vtx(0).x, vtx(0).y, vtx(1).x, vtx(1).y, vtx(2).x, vtx(2).y, vtx(3).x, vtx(3).y, vtx(4).x, vtx(4).y) Then vtx(4).x = vtx(1).x : vtx(4).y = vtx(1).y
						pCopy.SetVertexX(1, vtx(4).x)
						pCopy.SetVertexY(1, vtx(4).y)
						pCopy.SetVertexX(pSimp.Num, vtx(4).x)
						pCopy.SetVertexY(pSimp.Num, vtx(4).y)
					End If
					Call UpgradeBuffer(pCopy)
			End Select
			' After the redraw the step returns to 3 with the same distance, so the next pick
			' offsets another entity.
			Call RigeneraGrafica(True, False)
			CmdIS.VarCmdS = 3
			Call SetLblIstruz(MsgLoader.GetMsg(1822))
		End If
	End Sub
End Class

' Draws a regular polygon in three steps held in CmdIS.VarCmdS: the centre, then the radius, then
' the side count. The radius is either typed or taken as the distance to a second point, and is
' kept in LocalVarDouble(0). The result is a closed polyline with one vertex per side plus a
' repeat of the first, and the step returns to 1.
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.var_global
Imports CubeDoc.Types
Imports CubeDoc
Imports AppShared

Friend Class Cmd_polygon
	Inherits CubeOffice.CmdBaseClass
	Public Shared Sub DisegnaPoligono(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
		Dim Cop As co3d, TipoCop As Short, Num1 As Double
		Dim Vrt As Short, CodEnt As Integer, i As Short
		Dim Az As Double
		Dim Txt As String, TxtCad As String
		
		If CmdIS.VarCmdS = 1 Then
			TxtCad = StriCmd
			Num1 = 0 : Txt = ""
			If Not EstraiCoordinate(TxtCad, Cop, TipoCop, Num1, Txt) Then Exit Sub
			P1Click = Cop
			CmdIS.VarCmdS = 2
			Call SetLblIstruz(MsgLoader.GetMsg(1522))
		ElseIf CmdIS.VarCmdS = 2 Then
			TxtCad = StriCmd
			Txt = ""
			Call EstraiCoordinate(TxtCad, Cop, TipoCop, Num1, Txt)
			If TipoCop = 0 Then Call ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
				Cop.x, Cop.y, Cop.z, 0)
			' A second point on the centre gives no radius, so the step stays at 2.
			If Num1 = 0 Then
				If ThpCAD.PuntiCoincidenti(P1Click.x, P1Click.y, Cop.x, Cop.y) Then Exit Sub
				Num1 = Math.Sqrt((P1Click.x - Cop.x) ^ 2 + (P1Click.y - Cop.y) ^ 2)
			End If
			LocalVarDouble(0) = Num1
			
			CmdIS.VarCmdS = 3
			Call SetLblIstruz(MsgLoader.GetMsg(1523))
		ElseIf CmdIS.VarCmdS = 3 Then
			TxtCad = StriCmd
			Txt = ""
			Call EstraiCoordinate(TxtCad, Cop, TipoCop, Num1, Txt)
			' Int truncates for the range check but Convert.ToInt16 rounds, so 3.6 passes as 3 yet
			' builds 4 sides. The upper bound keeps Vrt + 1 within Short.
			If Int(Num1) <= 2 Or Int(Num1) > 32700 Then
                Call MessageBox.Show(MsgLoader.GetMsg(1692), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            Else
				Vrt = System.Convert.ToInt16(Num1)
			End If
			
			CodEnt = entGrafiche.GetCount
			Call ReindirFileUndo()
			MemUndo.Write(1S)
			MemUndo.Write(CShort(ThpFinCAD))
			MemUndo.Write(CodEnt)
			MemUndo.Close()
			CodEnt = CodEnt + 1
			
			Dim pon As Disegno = entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.TypePolyline)
			
            pon.SetVertexCount(Vrt + 1, False)

            pon.Colore = ImpostDis(1) 'Pcor3D
            pon.TipoLin = ImpostDis(2) 'PCorLin
            pon.Spessore = ImpostDis(3) 'Pspess
			
			' Vertices start straight above the centre along +y and step clockwise by 2π/Vrt. With
			' 4 sides and radius 10 about the origin they are (0,10), (10,0), (0,-10), (-10,0).
			Az = 0
			For i = 1 To Vrt
				pon.SetVertexX(i, P1Click.x + (LocalVarDouble(0) * Math.Sin(Az)))
				pon.SetVertexY(i, P1Click.y + (LocalVarDouble(0) * Math.Cos(Az)))
				pon.SetVertexZ(i, P1Click.z)
				Az = Az + (2 * PIGRECO) / Vrt
			Next 
			' Flags 1 marks the polyline as closed, with its last vertex equal to the first, which
			' the offset command relies on.
			pon.VertexCoords(Vrt + 1) = pon.VertexCoords(1)
            pon.Flags = 1
			Call UpgradeBuffer(pon)
			CmdIS.VarCmdS = 1
			Call SetLblIstruz(MsgLoader.GetMsg(1243))
		End If
	End Sub
End Class

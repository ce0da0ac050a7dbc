' Adds a point entity at each entered coordinate. The step stays at 1, so every valid input writes
' an undo record with the entity count taken before the add. It then creates a one-vertex point
' with the colour, line type and thickness from ImpostDis.
Imports CubeOfficeAppCore.var_global
Imports CubeDoc.Types
Imports CubeDoc

Friend Class Cmd_point
	Inherits CubeOffice.CmdBaseClass
	Public Shared Sub DisegnaPunto(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
		Dim Cop As co3d, TipoCop As Short
		Dim CodEnt As Integer
		Dim Txt As String, TxtCad As String
		
		If CmdIS.VarCmdS = 1 Then
			TxtCad = StriCmd
			Txt = ""
			If EstraiCoordinate(TxtCad, Cop, TipoCop, 0, Txt) Then
				P1Click = Cop
				CodEnt = entGrafiche.GetCount
                Call ReindirFileUndo()

                ' Opcode 1 with the prior entity count is the same record the polygon command
                ' writes.
                MemUndo.Write(1S)
                MemUndo.Write(CShort(ThpFinCAD))

                MemUndo.Write(CodEnt)
                MemUndo.Close()
                CodEnt = CodEnt + 1

                Dim disPunto As Disegno = Nothing
                disPunto = entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.TypePunto)
                disPunto.SetVertexCount(1, True)

                disPunto.Colore = ImpostDis(1) 'Pcor3D
                disPunto.TipoLin = ImpostDis(2) 'PCorLin
                disPunto.Spessore = ImpostDis(3) 'Pspess

                disPunto.VertexCoords(1) = P1Click

                Call UpgradeBuffer(disPunto)
            End If
        End If
	End Sub
End Class

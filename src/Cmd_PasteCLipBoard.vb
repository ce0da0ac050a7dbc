' Pastes a block described by clipboard text of ';'-separated fields: a marker, a file path and a
' base point. Each call checks the clipboard and asks the yes/no question before it looks at the
' step. At step 1 the input point becomes the insertion point, an undo group is recorded, and
' InOutData.ImportaBloccoTHP places the file's content. The graphics, the layer list and the
' project data are then refreshed.
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.var_global
Imports CubeDoc.Types
Imports CubeDoc
Imports AppShared
Imports AppShared.StringUtils
Imports AppShared.FileUtils


Friend Class Cmd_pasteclipboard
	Inherits CubeOffice.CmdBaseClass
	Public Shared Sub IncollaAppuntiCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
		Dim curDoc As CubeDoc.CubeDocument
		Dim Layers As CubeLayers
		Dim PuntiTopo As CubePuntiTopo
		Dim Cop As co3d, TipoCop As Short
		Dim CodEnt As Integer
		Dim FileClip As String
		Dim BlkCanc As Short, L_Coord As Boolean
		Dim Txt As String, TxtCad As String
		
		
		curDoc = getActiveDocument()
		Layers = curDoc.GetLayers
		PuntiTopo = curDoc.GetPuntiTopo
		If (Not System.Windows.Forms.Clipboard.ContainsText) Then
            Call MessageBox.Show(MsgLoader.GetMsg(1853), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) : Exit Sub
		End If
		FileClip = System.Windows.Forms.Clipboard.GetText
		' The fields must be the marker thpclipcad, a file that FileReady accepts, then x, y and z
		' of the base point. Val reads numbers with a period as the decimal separator and stops at
		' the first other character.
		If estrai(";", FileClip) < 4 Then
            Call MessageBox.Show(MsgLoader.GetMsg(1853), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) : Exit Sub
		End If
		If Not StrEstr(0) = "thpclipcad" Or Not FileReady(StrEstr(1), True) Then
            Call MessageBox.Show(MsgLoader.GetMsg(1853), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) : Exit Sub
		End If
		P1Click.x = Val(StrEstr(2))
		P1Click.y = Val(StrEstr(3))
		P1Click.z = Val(StrEstr(4))
		FileClip = StrEstr(1)
		If MessageBox.Show(MsgLoader.GetMsg(1854), MsgLoader.GetMsg(878), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
			BlkCanc = fCAD.FreeBlock(ThpFinCAD, 1)
		Else
			BlkCanc = 0
		End If
		
		If CmdIS.VarCmdS = 1 Then
			TxtCad = StriCmd
			Txt = ""
			If EstraiCoordinate(TxtCad, Cop, TipoCop, 0, Txt) Then
				P2Click = Cop
				
				' The undo group stores the counts of entities, topographic points and layers
				' taken before the import.
				Call ReindirFileUndo()
				MemUndo.Write(System.Convert.ToInt16(CubeUndoOpCode.UNDO_UNDOGROUP))
				MemUndo.Write(CShort(ThpFinCAD))
				CodEnt = entGrafiche.GetCount
				MemUndo.Write(CodEnt)
				CodEnt = PuntiTopo.GetCount
				MemUndo.Write(CodEnt)
				CodEnt = Layers.GetCount
				MemUndo.Write(CodEnt)
				MemUndo.Close()
				Call InOutData.ImportaBloccoTHP(FileClip, P1Click.x, P1Click.y, P1Click.z, P2Click.x, P2Click.y, P2Click.z, L_Coord, BlkCanc)
                Call RigeneraGrafica(False, False)
                Call PopolaListaLayer()
                Call AggiornaAutoGestioneProgetto()
				' L_Coord is set by the import and only triggers this warning.
				If L_Coord Then
                    Call MessageBox.Show(MsgLoader.GetMsg(1852), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
				End If
			End If
		End If
	End Sub
End Class

' Imports a point-cloud file (.xyz, .las or .laz) into the active document's point clouds. The
' file is loaded first. The undo record is written and the cloud added only after a successful
' load, so a failed load leaves both the document and the undo stream unchanged.
Imports CubeDoc
Imports CubeDoc.Types
Imports AppShared
Imports CubeOfficeAppCore
Imports System.Windows.Forms
Imports AppSharedCS
Imports CubePCLCoreInterop

Public Class Cmd_pclin
    Inherits CmdBaseClass

    Public Shared Sub ImportPointCloud()

        Dim FD As OpenFileDialog = New OpenFileDialog

        With FD
            .CheckFileExists = True
            .CheckPathExists = True
            .FileName = ""
            .Filter = MsgLoader.GetMsg(108101) & "|*.xyz;*.las;*.laz"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim NomeFileInput As String = FD.FileName
                'Carico PTS da file con STClib
                Dim pc As StxPointCloud = New StxPointCloud
                Dim OK As Boolean = False
                Try
                    ' A return code of 0 means success. Any other code, or a thrown exception,
                    ' counts as failure and shows an error.
                    OK = (pc.LoadFromFile(NomeFileInput, 0) = 0)
                Catch ex As Exception
                    OK = False
                End Try
                If (OK = False) Then
                    Dim Caption As String = MsgLoader.GetMsg(20051)
                    MessageBox.Show(MsgLoader.GetMsg(108103), Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                Dim pcs As CubePointClouds = var_global.getActiveDocument.GetPointClouds
                var_global.ReindirFileUndo()
                var_global.MemUndo.Write(Convert.ToInt16(CubeUndoOpCode.UNDO_ADDPOINTCLOUD))
                var_global.MemUndo.Write(CType(CmdExternalData.ThpFinCAD, Short))
                ' The undo record stores the cloud count before the addition, after the opcode and
                ' the active window.
                var_global.MemUndo.Write(pcs.GetCount)
                var_global.MemUndo.Close()

                'Aggiorna Data file
                Dim NameFile As String = IO.Path.GetFileName(NomeFileInput)
                ' The file name alone becomes the cloud's name, and the full path is passed as
                ' well.
                pcs.AddNewPointCloudPCL(NameFile, NomeFileInput, pc)

            End If
        End With

    End Sub

End Class

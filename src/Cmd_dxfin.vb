' Imports a DXF or DWG file chosen by the user into the active document. A DWG is first copied to
' the temp folder and converted to DXF by an external converter in the application folder, and the
' converted DXF then replaces the input path. The import runs only in the architectural points or
' planimetry window. It writes an undo group holding the current entity, point and layer counts,
' loads the file through DXFImporter, refreshes layers and project state, and then deletes the
' temporary files.
Imports CubeDoc
Imports CubeDoc.Types
Imports AppShared
Imports CubeOfficeAppCore
Imports System.Windows.Forms
Imports AppSharedCS

Public Class Cmd_dxfin
    Inherits CmdBaseClass

    Public Shared Sub ImportDXF()

        ' The window is read before the dialog opens because it later decides whether anything is
        ' imported.
        Dim activeWindow As AppWindowIDs.ActiveWindowEnum = rito.getActiveWindow

        Dim CubeDoc As CubeDocument = var_global.getActiveDocument

        Dim CubeLayers As CubeLayers = CubeDoc.GetLayers
        Dim CubePunti As CubePuntiTopo = CubeDoc.GetPuntiTopo
        Dim CubeEntGrafiche As CubeEntDisPianta = CubeDoc.GetEntDisPianta

        Dim no As Integer
        Dim DirUserTmp As String = AppSharedCS.AppParameterSet.GetTempFolder
        Dim NomeFileInput As String


        Dim FD As System.Windows.Forms.OpenFileDialog = New OpenFileDialog
        Dim dirname As String = ""
        With FD
            .FileName = ""
            .Filter = MsgLoader.GetMsg(1093) & "|*.dxf;*.dwg|" & MsgLoader.GetMsg(2457) & " (*.dxf)|*.dxf|" & MsgLoader.GetMsg(2458) & " (*.dwg)|*.dwg"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then

                NomeFileInput = FD.FileName
                dirname = IO.Path.GetDirectoryName(NomeFileInput)
                If Not (System.IO.File.Exists(NomeFileInput)) Then
                    Exit Sub
                End If
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                Try
                    ' Temp file names are appended directly to the temp folder string, so that
                    ' string must end with a path separator. Any stale converted DXF is deleted
                    ' first so that an old file cannot pass the existence check after conversion.
                    If (NomeFileInput.ToLower.EndsWith("dwg")) Then
                        If (System.IO.File.Exists(Application.StartupPath + "\a9convert.exe")) Then
                            System.IO.File.Copy(NomeFileInput, DirUserTmp + "dwgtemp.dwg", True)
                            If System.IO.File.Exists(DirUserTmp + "dwgtemp.dxf") Then System.IO.File.Delete(DirUserTmp + "dwgtemp.dxf")
                            Dim psInfo As New ProcessStartInfo 'GESTIONE DelLA lentezza USANDO ANZICHE A9CONVERT IL PROCESSO COME DA http://www.computing.co.uk/computing/tutorials/1820814/executing-external-programs-net-applications 2010
                            psInfo.FileName = Application.StartupPath + "\a9convert.exe"
                            ' Both paths are wrapped in double quotes so that spaces survive, and
                            ' the trailing arguments set the output format.
                            psInfo.Arguments = " " + Convert.ToChar(34) + DirUserTmp + "dwgtemp.dwg" + Convert.ToChar(34) + " " + Convert.ToChar(34) + DirUserTmp + "dwgtemp.dxf" + Convert.ToChar(34) + " DXF R2000"

                            psInfo.WindowStyle = ProcessWindowStyle.Hidden
                            Using proc As Process = Process.Start(psInfo)
                            ' Blocks until the converter ends. If no DXF was produced, an error is
                            ' shown and the command ends.
                            proc.WaitForExit()
                            If proc.HasExited Then
                                NomeFileInput = DirUserTmp + "dwgtemp.dxf"
                                If Not (System.IO.File.Exists(NomeFileInput)) Then
                                    MessageBox.Show(MsgLoader.GetMsg(20074), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    FD.Dispose()
                                    Exit Sub
                                End If
                            End If
                            End Using
                        Else
                            MessageBox.Show(MsgLoader.GetMsg(20075), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            FD.Dispose()
                            Cursor.Current = Cursors.Default
                            Exit Sub
                        End If

                    End If
                Catch exc As Exception
                    MessageBox.Show(MsgLoader.GetMsg(20074), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    FD.Dispose()
                    Exit Sub
                End Try
                FD.Dispose()

                Rito_ResettaComandi.ResettaComandi()
                rito.ResetSelezione()

                If (activeWindow = AppWindowIDs.ActiveWindowEnum.ARCHPTS Or activeWindow = AppWindowIDs.ActiveWindowEnum.PLANIMETRY) Then
                    Dim th As CubeOfficeAppCore.DXFImporter.ResultOfLoadDXF

                    ' The undo record stores the opcode and window, then the counts in the order
                    ' entities, points and layers, all taken before loading.
                    var_global.ReindirFileUndo()
                    var_global.MemUndo.Write(Convert.ToInt16(CubeUndoOpCode.UNDO_UNDOGROUP))
                    var_global.MemUndo.Write(CType(activeWindow, Short))
                    no = CubeEntGrafiche.GetCount
                    var_global.MemUndo.Write(no)
                    no = CubePunti.GetCount()
                    var_global.MemUndo.Write(no)
                    no = CubeLayers.GetCount()
                    var_global.MemUndo.Write(no)
                    var_global.MemUndo.Close()

                    Dim dxfimp As DXFImporter = New DXFImporter
                    ' dirname is the folder of the file the user chose, not the temp folder, even
                    ' for a converted DWG.
                    th = dxfimp.LoadDXF(NomeFileInput, rito.ScalaPianta, dirname)
                    ' On ERROR or CANCELED the progress bar is hidden and the cursor restored. The
                    ' temporary files stay in place on these paths.
                    Select Case th
                        Case DXFImporter.ResultOfLoadDXF.ERROR
                            MessageBox.Show(MsgLoader.GetMsg(1576), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            rito.ProgBar.Visible = False

                            FD.Dispose()
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                            System.Windows.Forms.Cursor.Show()
                            Exit Sub
                        Case DXFImporter.ResultOfLoadDXF.CANCELED
                            rito.ProgBar.Visible = False

                            FD.Dispose()
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                            System.Windows.Forms.Cursor.Show()
                            Exit Sub
                    End Select

                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    Rito_InviaComando.InviaComando(MsgLoader.GetMsg(1088), True)

                    PopolaListaLayer()
                    AggiornaAutoGestioneProgetto()

                    If System.IO.File.Exists(DirUserTmp + "dwgtemp.dxf") Then System.IO.File.Delete(DirUserTmp + "dwgtemp.dxf")
                    If System.IO.File.Exists(DirUserTmp + "dwgtemp.dwg") Then System.IO.File.Delete(DirUserTmp + "dwgtemp.dwg")

                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                End If
                ' A confirmed dialog always leaves here, so the disposal and cursor reset after
                ' End With run only when the dialog is cancelled.
                Exit Sub
            End If
        End With
        FD.Dispose()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        System.Windows.Forms.Cursor.Show()
    End Sub

End Class

' Ends dynamic panning when the text/pan string arrives. In the 2D window it also redraws,
' restores the saved instruction, command state and normal cursor; PanDin is cleared in every
' window.
Imports CubeOfficeAppCore.AppWindowIDs
Imports AppShared

Module Cmd_dynpan
    Public Sub PanDinamico(ByVal ThpFinCAD As ActiveWindowEnum, ByVal StriCmd As String)
        If StriCmd = MsgLoader.GetMsg(1380) Then 'se Text/pan esce
            If ThpFinCAD = ActiveWindowEnum.W2Dwin Then
                rito.RigeneraGrafica(False)
                rito.LblIstruz.Text = rito.CmdIS.IstruzMem
                rito.CmdIS.MemToStd()
                rito.mCAD2DWindow.PicCADPianta.Cursor = New Cursor(New IO.MemoryStream(My.Resources.sel_norm))
            End If
            rito.PanDin = False
        End If
    End Sub
End Module

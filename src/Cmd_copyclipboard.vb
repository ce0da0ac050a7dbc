' Saves the selected entities to a temporary block file and puts a text reference to it on the
' clipboard, using the same steps: select, confirm, then pick the base point.
Imports AppShared
Imports CubeOfficeAppCore

Friend Class Cmd_copyclipboard
    Inherits CmdBaseClass

    Public Shared Sub CopiaAppuntiCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim mTempFolder As String
        Dim mCoord As CubeDoc.Types.co3d
        Dim mTipoInput As Short

        mTempFolder = AppSharedCS.AppParameterSet.GetTempFolder()

        If CmdIS.VarCmdS = 1 Then
            SelezioneGenerale(StriCmd)
        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelSpecial_ONLY) = False Then
                MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
            Else
                CmdIS.VarCmdS = 3
                SetLblIstruz(MsgLoader.GetMsg(1855))
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            If EstraiCoordinate(StriCmd, mCoord, mTipoInput) = True Then
                P1Click = mCoord
                ' The block is saved relative to the picked base point; the temp folder path is
                ' joined directly to the file name, so it must end with a separator.
                InOutData.SalvaBloccoTHP(mTempFolder & "clipcad.tmp", P1Click.x, P1Click.y, P1Click.z)
                Clipboard.Clear()
                ' The clipboard text is the marker, the file path and the base point joined by
                ' semicolons; commas become dots, so a decimal comma as in 12,5 is written as
                ' 12.5.
                Clipboard.SetText("thpclipcad;" & mTempFolder & "clipcad.tmp" & ";" & P1Click.x.ToString.Replace(",", ".") & ";" & P1Click.y.ToString.Replace(",", ".") & ";" & P1Click.z.ToString.Replace(",", "."))
                SetLblIstruz(MsgLoader.GetMsg(1133))
                CmdIS.VarCmdS = 1
                CmdIS.VarCmdOpDef = MsgLoader.GetMsg(601)
                RigeneraGrafica(False)
            End If
        End If
    End Sub

End Class

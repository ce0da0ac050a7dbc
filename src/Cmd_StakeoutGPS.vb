' Runs the stakeout command in two steps. After a general selection, the confirming entry requires
' a selected graphic point and opens a stakeout dialog modally. The what argument chooses the
' dialog: 0 gives frm_StakeOut and 1 gives frm_StakeOutTopo. Any other value shows no dialog but
' still clears the selection and resets commands.
Imports CubeDoc.Types
Imports AppShared
Imports CubeOfficeAppCore

Public Class Cmd_StakeoutGPS
    Inherits CmdBaseClass

    Public Shared Sub doStakeout(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByVal what As Short)

        If CmdIS.VarCmdS = 1 Then
            SelezioneGenerale(StriCmd)
        ElseIf (CmdIS.VarCmdS = 2) And (StriCmd = MsgLoader.GetMsg(601)) Then


            'A Prendo la selezione attiva.
            If Not (SelezioneAttiva(SystemTypes.ST_PUNTOGRAFICO)) Then
                MessageBox.Show(MsgLoader.GetMsg(30104), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Stepping the state back lets the next entry restart selection.
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
            Else
                Dim pointCADselected As Boolean = False

                ' The scan stops at the first selected DE_POINT entity; the dialog is only told
                ' whether such a point exists.
                Dim n As Integer = entGrafiche.GetCount
                For ind = 1 To n

                    Dim entG As Disegno
                    entG = entGrafiche.EntDisPiantaByIndex(ind)
                    If entG.Sel And entG.EntityType = EntityTypeEnum.DE_POINT Then
                        pointCADselected = True
                        Exit For
                    End If
                Next

                Select Case what
                    Case 0
                        Dim newfrm As frm_StakeOut = New frm_StakeOut
                        newfrm.pointCADselected = pointCADselected
                        newfrm.ShowDialog()
                    Case 1
                        Dim newfrm As frm_StakeOutTopo = New frm_StakeOutTopo
                        newfrm.pointCADselected = pointCADselected
                        newfrm.ShowDialog()
                End Select

                entGrafiche.UnselectAll()
                Rito_ResettaComandi.ResettaComandi()

                AggiornaAutoGestioneProgetto()

            End If
        End If

    End Sub

End Class

Module Cmd_properties
	''' <summary>
	''' State 1 hands StriCmd to the selection routine. State 2 with option 601 opens the properties
	''' dialog; every way out of it except the empty-selection one resets commands and selection.
	''' </summary>
	Sub PropCAD(ByVal StriCmd As String)
		Dim PuntTopo As CubeDoc.CubePuntiTopo
		Dim EntGrafiche As CubeDoc.CubeEntDisPianta

		Dim FrmProp As CubeOfficeAppCore.frm_prop
        With CubeOfficeAppCore.var_global.getActiveDocument()

            .GetLayers()

            PuntTopo = .GetPuntiTopo()
            EntGrafiche = .GetEntDisPianta()
		End With

		If rito.CmdIS.VarCmdS() = 1 Then
			rito.SelezionaSoloCAD(StriCmd, EntGrafiche, 0)
		ElseIf rito.CmdIS.VarCmdS() = 2 And StriCmd = AppShared.MsgLoader.GetMsg(601) Then

			If rito.SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelCAD_Only) = False Then
				MessageBox.Show(AppShared.MsgLoader.GetMsg(1430), AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
				' Steps back to state 1 and skips the reset, so the command stays in selection.
				rito.CmdIS.VarCmdS = rito.CmdIS.VarCmdS - 1 'almeno un entita' deve essera selezionato
				Exit Sub
			End If

			FrmProp = New CubeOfficeAppCore.frm_prop()
			FrmProp.ShowDialog()

			' Annulla is cleared here so the next command starts from False. The graphics are not
			' regenerated on this path.
			If CubeOfficeAppCore.var_global.Annulla = True Then
				CubeOfficeAppCore.var_global.Annulla = False
				FrmProp.Dispose()
				rito.LblIstruz.Text = AppShared.MsgLoader.GetMsg(602)
				rito.CmdIS.VarCmdS = 1
				rito.CmdIS.VarCmdOpDef = AppShared.MsgLoader.GetMsg(601)
				ResettaComandi()
				rito.ResetSelezione()
				Exit Sub
			End If

			FrmProp.Dispose()

			If rito.SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelPTOPO_Only) = True Then
				'termina selezione
				PuntTopo.UnselectAll()
			End If

			'rigenera grafica
			rito.RigeneraGrafica(False) 'simbolo deselezionato
			rito.AggiornaAutoGestioneProgetto()

			rito.LblIstruz.Text = AppShared.MsgLoader.GetMsg(602)
			rito.CmdIS.VarCmdS = 1
			rito.CmdIS.VarCmdOpDef = AppShared.MsgLoader.GetMsg(601)

			ResettaComandi()
			rito.ResetSelezione()
		End If
	End Sub

End Module

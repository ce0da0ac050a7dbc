' Deletes the selected CAD entities and, when topographic points are selected as well, deletes
' those points after counting what depends on them. The command is a two-step state held in
' rito.CmdIS.VarCmdS: step 1 opens the general selection, and a later call in step 2 with the
' confirm string does the work. Each batch writes its own undo record into Var_global.MemUndo
' before any data changes, with entities and points in separate records. Entities and points are
' marked as deleted rather than removed, and the graphics and project are refreshed at the end.
Imports CubeOfficeAppCore.AppWindowIDs
Imports AppShared
Imports CubeDoc

Module Cmd_delete
    Public Sub CancellaCAD(ByVal ThpFinCAD As ActiveWindowEnum _
                          , ByVal StriCmd As String _
                          , ByVal entGrafiche As CubeEntDisPianta _
                          )
        Dim dbDoc As CubeDocument = CubeOfficeAppCore.Var_global.getActiveDocument()
        dbDoc.GetLayers()
        Dim dbPtTopo As CubePuntiTopo = dbDoc.GetPuntiTopo()
        Dim i As Integer
        Dim numpti As Integer
        Dim indice As Integer
        Dim indice2 As Integer
        ' Step 1 only passes the command string to the general selection. Deletion runs on a later
        ' call in step 2 whose command string equals message 601.
        If rito.CmdIS.VarCmdS = 1 Then
            rito.SelezioneGenerale(StriCmd, 1, 0)
        ElseIf rito.CmdIS.VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            ' Without a special selection nothing is deleted: a warning that depends on the window
            ' is shown, and the step goes back one so the user can select again.
            If Not rito.SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelSpecial_ONLY) Then
                If ThpFinCAD = ActiveWindowEnum.WSezwin Then
                    MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                rito.CmdIS.VarCmdS = rito.CmdIS.VarCmdS - 1
                Exit Sub
            End If
            ' Undo record layout: an Int16 command type, an Int16 window, then 4 bytes skipped as
            ' a placeholder at offset 4. That placeholder is filled with the final value of i
            ' after the loop has written the data for each entity.
            CubeOfficeAppCore.Var_global.ReindirFileUndo()
            CubeOfficeAppCore.Var_global.MemUndo.Write(Convert.ToInt16(TipoComandoUndo.ComandoMacroCancellazione))
            CubeOfficeAppCore.Var_global.MemUndo.Write(CShort(ThpFinCAD))
            CubeOfficeAppCore.Var_global.MemUndo.Seek(4, IO.SeekOrigin.Current) 'x sicurezza!
            i = 0
            indice = 1
            numpti = entGrafiche.GetCount()
            ' Indices are 1-based and run up to the count read before the loop. Nothing is
            ' removed, so every index stays valid for the whole loop.
            Do While indice <= numpti
                Dim dd As Types.Disegno = entGrafiche.EntDisPiantaByIndex(indice)
                If dd.Sel Then
                    ' Undo data is saved before the entity is altered, so it captures the entity
                    ' as it was.
                    rito.MemorizzaDatiUndoCAD(i, dd, indice)
                    ' Deleting the active section resets rito.idSezAttiva to -1, so a deleted
                    ' section is never left active.
                    If dd.EntityType = Types.EntityTypeEnum.SEZIONE AndAlso dd.Flags = rito.idSezAttiva Then
                        rito.idSezAttiva = -1
                    End If
                    ' Setting EntityType to 0 marks the entity as deleted in place. Clearing Sel
                    ' means it no longer passes the dd.Sel test.
                    dd.EntityType = 0
                    dd.sel = False
                End If
                indice = indice + 1
            Loop

            ' Offset 4 is just past the two Int16 header fields.
            CubeOfficeAppCore.Var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
            CubeOfficeAppCore.Var_global.MemUndo.Write(i)
            CubeOfficeAppCore.Var_global.MemUndo.Close()
            'Cancello i punti topo
            If rito.SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelPTOPO_Only) Then
                Dim dbOfb As CubeFieldbook = dbDoc.GetFieldbook()
                'controllo cancellazione
                Dim nSurv As Int32 = dbOfb.GetSurveyCount()
                Dim quantiPtiCoordCalc As Integer = 0
                Dim quantiPtiStazione As Integer = 0
                Dim quantiPtiMisurati As Integer = 0
                Dim quantiPtiAggregatore As Integer = 0
                Dim lstStazioni As New List(Of CubeTPSStation)
                numpti = dbPtTopo.GetCount()
                Dim iPtCoordSource As Integer
                indice = 1
                While indice <= numpti
                    Dim ptTopo As CubePuntoTopo = dbPtTopo.PointByIndex(indice)
                    Dim sorgentiCoordCnt As Int32 = ptTopo.GetCoordSourcesCount()
                    If ptTopo.sel = True Then
                        ' For a selected station point, every TPS station in every survey whose
                        ' name matches the point name (ignoring case) is collected. In those
                        ' stations, a measure found by that name has its NomePunto emptied, and
                        ' each such measure counts as a measured point.
                        If (ptTopo.Tipo = PuntoTopoTypeEnum.Stazione) Then
                            For cntSurvey As Int32 = 1 To nSurv
                                Dim survey As CubeSurvey = dbOfb.SurveyByIndex(cntSurvey)
                                Dim nStaz As Int32 = survey.GetTPSStationCount()
                                For iStaz As Int32 = 1 To nStaz
                                    Dim canDel As Boolean = False
                                    Dim staz As CubeTPSStation = survey.TPSStationByIndex(iStaz)
                                    If String.Compare(staz.NomeStazione, ptTopo.Nome, True) = 0 Then
                                        lstStazioni.Add(staz)
                                        canDel = True
                                    End If
                                    If (canDel = True) Then
                                        'ok cancella misure della stazione che utilizzano punto cancellato
                                        Dim nMes As Int32 = staz.GetTPSMeasureCount()
                                        For iMis As Int32 = 1 To nMes
                                            'controllo POSSIBILE RINOMINA
                                            Dim mis As CubeTPSMeasure = _
                                            staz.TPSMeasureByName(ptTopo.Nome, -1)
                                            If (Not IsNothing(mis)) Then
                                                mis.NomePunto = String.Empty
                                                quantiPtiMisurati += 1
                                            End If
                                        Next
                                    End If
                                Next
                            Next
                        End If
                        ' Each coordinate source of a selected point adds one to the counter for
                        ' its type; other source types are not counted. Example: a point with one
                        ' Calculated and one UsedInSurveyMeas source adds 1 to quantiPtiCoordCalc
                        ' and 1 to quantiPtiMisurati.
                        For iPtCoordSource = 0 To sorgentiCoordCnt - 1
                            Select Case ptTopo.GetCoordSourceType(iPtCoordSource)
                                Case PointCoordSourceType.Calculated
                                    quantiPtiCoordCalc += 1
                                Case PointCoordSourceType.BtnStaz
                                    quantiPtiStazione += 1
                                Case PointCoordSourceType.PtAggregatore
                                    quantiPtiAggregatore += 1
                                Case PointCoordSourceType.UsedInSurveyMeas
                                    quantiPtiMisurati += 1
                            End Select
                        Next
                    End If
                    indice = indice + 1
                End While
                Dim msgStaz As String = MsgLoader.GetMsg(2640)
                Dim msgPtiTopo As String = MsgLoader.GetMsg(2641)
                Dim msgStaz2 As String = MsgLoader.GetMsg(2642)
                Dim msgPtiTx As String = MsgLoader.GetMsg(2643)
                Dim rispMsg As DialogResult = DialogResult.None
                ' Confirmation is asked only when a counter is positive. The dialog shows message
                ' 2727 followed by four lines, each made of a count and its label.
                Dim askDel As Boolean = (quantiPtiCoordCalc > 0) _
                Or (quantiPtiStazione > 0) _
                Or (quantiPtiAggregatore > 0) _
                Or (quantiPtiMisurati > 0)
                If (askDel) Then
                    rispMsg = MessageBox.Show(String.Format(MsgLoader.GetMsg(2727) + vbCrLf + _
                                                        "{0} {1}" + vbCrLf + _
                                                        "{2} {3}" + vbCrLf + _
                                                        "{4} {5}" + vbCrLf + _
                                                        "{6} {7}", _
                                                        quantiPtiCoordCalc, msgPtiTopo, _
                                                    quantiPtiStazione, msgStaz, _
                                                    quantiPtiAggregatore, msgPtiTx, _
                                                    quantiPtiMisurati, msgStaz2), _
                        MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                End If
                ' rispMsg starts as None, so with no dependencies the Not askDel test lets
                ' deletion go ahead with no dialog. With dependencies, only a Yes answer does.
                If (rispMsg = DialogResult.Yes) Or (Not askDel) Then
                    'fine controllo cancellazione punti topo
                    'Applica punti Topografici
                    CubeOfficeAppCore.Var_global.ReindirFileUndo()
                    CubeOfficeAppCore.Var_global.MemUndo.Write(Convert.ToInt16(TipoComandoUndo.ComandoMacroModificaPuntiTopo))
                    CubeOfficeAppCore.Var_global.MemUndo.Write(CShort(ThpFinCAD))
                    CubeOfficeAppCore.Var_global.MemUndo.Seek(4, IO.SeekOrigin.Current) 'x sicurezza!
                    i = 0
                    Dim numpti2 As Integer = dbPtTopo.GetCount()
                    indice2 = 1
                    Do While indice2 <= numpti2
                        Dim pt As CubePuntoTopo = dbPtTopo.PointByIndex(indice2)
                        If pt.sel Then
                            rito.MemorizzaDatiUndoPuntiTopo(i, pt, indice2)
                        End If
                        indice2 += 1
                    Loop
                    'fine salvo gli elementi cancellati per Undo
                    Dim conGeneraTinContorno As Contorno = Nothing
                    ' Notifications stay paused for the whole marking loop. NotifyDeleted and the
                    ' two resume calls come after it, and the surveys are then recalculated.
                    dbPtTopo.PauseAllNotifications()
                    numpti = dbPtTopo.GetCount()
                    indice = 1
                    Do While indice <= numpti
                        Dim ptTopo As CubePuntoTopo = dbPtTopo.PointByIndex(indice)
                        If ptTopo.sel Then
                            ' Contour processing and the logical deletion of survey elements by
                            ' point name both run before the point itself is marked as deleted.
                            conGeneraTinContorno = rito.ElaboraContornoSePuntoCoinvolto(ptTopo)
                            'Cancello rilievi monodimensionali
                            dbOfb.LogicDeleteOfSurveyElementsByPtName(ptTopo.Nome)
                            ptTopo.MarkAsDeleted()
                        End If
                        ' conGeneraTinContorno is checked on every pass, whether or not the point
                        ' is selected. The TIN is rebuilt for the contour found by that reference.
                        If (Not IsNothing(conGeneraTinContorno)) Then
                            Call CubeOfficeAppCore.CalcDTM.ElaboraContornoForTINOnly(dbDoc.GetContorni().ContornoIndexByContornoRef(conGeneraTinContorno))
                        End If
                        indice = indice + 1
                    Loop
                    dbPtTopo.NotifyDeleted()
                    dbPtTopo.ResumeNotification(PuntiTopoObsNotifyReason.Deleted, True)
                    dbPtTopo.ResumeAllNotifications(False)
                    dbOfb.RecalcSurveys(Nothing)
                    CubeOfficeAppCore.Var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                    CubeOfficeAppCore.Var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.Var_global.MemUndo.Close()
                Else
                    ' On No, the point selection is cleared and no point is deleted.
                    dbPtTopo.UnselectAll()
                End If
            End If
            ' Graphics are regenerated and the step reset to 1 on every step-2 run that passed the
            ' selection check, including runs where point deletion was declined.
            rito.RigeneraGrafica(False)
            'Aggiornamento automatico grafica 2D e 3D se lista modif pieno
            rito.CmdIS.VarCmdS = 1
            rito.AggiornaAutoGestioneProgetto()
        End If
    End Sub
End Module

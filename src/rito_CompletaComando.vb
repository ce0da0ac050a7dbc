''' <summary>
''' Routes one entered command to its handler. The active document, its plan entity container, the
''' active window and the contour set are fetched first, and the argument text is lowered.
''' CmdIS.VarCmdP is then compared in turn against names from ClsCmd.GetCmdName, a few
''' MsgLoaderImp.GetMsg strings and some fixed literals. Each match calls one routine in a Cmd_
''' module, rito, rito.mCAD2DWindow or Rito_InputVariabili, passing the lowered text and, for entity
''' work, EntCad. Many editing, layer and measure cases run their handler only while the CAD or
''' CAD3D window is active. An unmatched name shows a warning box.
''' </summary>
Module Rito_CompletaComando
    ''' <summary>
    ''' Each call dispatches exactly one command. StriCmd is passed ByVal, so lowering it below
    ''' changes only the local copy and the caller keeps its original casing. Handlers get StriCmd
    ''' plus, as needed, EntCad, ActiveW, ActDocument or contorni. Only selectPoly also receives the
    ''' matched command name itself.
    ''' </summary>
    Public Sub CompletaComando(ByVal CmdIS As CubeOfficeAppCore.CmdInputState.CmdInputStateHolder, ByVal R2S As CubeOfficeAppCore.CalcR2S2D, ByVal StriCmd As String)
        Dim ActDocument As CubeDoc.CubeDocument
        ' These four lookups run before dispatch for every command, including zoom, raster and
        ' COGO commands that never use them, so a failure in any of them blocks every command.
        ActDocument = CubeOfficeAppCore.var_global.getActiveDocument
        ' ActDocument is used here without a Nothing check. If getActiveDocument returns Nothing,
        ' a NullReferenceException is raised on this line before any case is tested.
        Dim EntCad As CubeDoc.CubeEntDisPianta = ActDocument.GetEntDisPianta()
        ' The active window is read once. Every window guard below compares this value, and it is
        ' also handed to the pan, delete, group and ungroup handlers.
        Dim ActiveW As CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum = rito.getActiveWindow()
        ' Only the case that calls selezionaPuntiInterni uses this contour set. No other case in
        ' this method passes it on.
        Dim contorni As CubeDoc.CubeContorni = ActDocument.GetContorni()

        ' Lowering before dispatch means every handler sees its arguments in lower case; for
        ' example, "Z 10" arrives as "z 10". CmdIS.VarCmdP is not lowered and is compared
        ' unchanged. Literal cases such as "ptatopo" or "gridlimits" therefore match only when
        ' VarCmdP compares equal to them under the project's Option Compare setting.
        StriCmd = StriCmd.ToLower
        ' Select Case evaluates the Case expressions from top to bottom and stops at the first
        ' match. Every GetCmdName and GetMsg lookup above the matching case therefore runs on each
        ' dispatch. If two lookups return the same string, only the earlier case can ever be
        ' taken, so reordering cases can change which handler receives a shared name.
        Select Case CmdIS.VarCmdP
            'Zoom e Pan
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1088) : Cmd_zoomli.ZoomLimits()
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1092) : Cmd_zoomin.ZoomIn()
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1094) : Cmd_zoomout.ZoomOut()
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1089) : Cmd_zoomwi.ZoomFinestra(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1090) : Cmd_zoompt.ZoomPuntoTopo(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1095) : Cmd_dynpan.PanDinamico(ActiveW, StriCmd)
                'Disegno di Entita'
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(24) : Cmd_line.DisegnaLinea(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(31) : Cmd_point.DisegnaPunto(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(23) : Cmd_circlece.DisegnaCerchio(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1098) : Cmd_circle3p.DisegnaCerchio3P(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1232) : Cmd_circle2p.DisegnaCerchio2P(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1233) : Cmd_circlettr.DisegnaCerchioTanTanRaggio(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(26) : Cmd_arc3p.DisegnaArco3P(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1237) : Cmd_arcce.DisegnaArcoCentroRaggioInizioFine(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1239) : Cmd_arcbe.DisegnaArcoInizioFineRaggio(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(25) : Cmd_polyline.DisegnaPolilinea(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(2364) : Cmd_pthatch.DisegnaCampitura(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(2368) : Cmd_enthatch.DisegnaCampituraDaPoli(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(27) : Cmd_rectangle.DisegnaRettangolo(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(28) : Cmd_ellipse.DisegnaEllisse(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1099) : Cmd_polygon.DisegnaPoligono(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1100) : Cmd_slopehatch.DisegnaBarbetta(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1101) : Cmd_text.DisegnaTesto(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(492) : Cmd_dyntext.DisegnaTestoDinamico(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(29) : Cmd_3dface.DisegnaFaccia3D(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(2596) : Cmd_EquidistantPTs.drawEquiPts(StriCmd, EntCad)
            ' From here on, most edit cases run their handler only when ActiveW is CAD_WINDOW or
            ' CAD3D_WINDOW. In any other window the case has still matched, so Case Else is not
            ' reached and the command ends silently, with no message.
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1104) 'Cancella
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    ' Delete, like group and ungroup, also receives ActiveW. Because of the guard,
                    ' that value can only be CAD_WINDOW or CAD3D_WINDOW when the call is made.
                    Cmd_delete.CancellaCAD(ActiveW, StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1105) 'Sposta
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    Cmd_move.SpostaCAD(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1106) 'Copia
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    Cmd_copy.CopiaCAD(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1107) 'ruota
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    Cmd_rotate.RuotaCAD(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1108) 'Specchio
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    Cmd_mirror.SpecchioCAD(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1109) 'Scala
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    Cmd_scale.ScalaCAD(StriCmd, EntCad)
                End If
            ' This case matches either the command-table name or the text returned by
            ' MsgLoaderImp.GetMsg(1182). Both strings lead to the same RaggruppaCAD call.
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1117), CubeOfficeAppCore.MsgLoaderImp.GetMsg(1182) 'Raggruppa
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    Cmd_group.RaggruppaCAD(ActiveW, StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1118) 'separa
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    Cmd_ungroup.SeparaCAD(ActiveW, StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(803) 'parallelo
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    Cmd_offset.OffSetCAD(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1112) 'giunzione
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    Cmd_join.CimaCAD(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1111) 'raccorda
                ' Unlike the surrounding edit cases, fillet has no window guard and calls
                ' RaccordaCAD in any active window.
                Cmd_fillet.RaccordaCAD(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1114) 'estendi
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    Cmd_extend.EstendiCAD(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1115) 'spezza
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    Cmd_break.SpezzaCAD(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1113) 'taglia
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    Cmd_trim.TagliaCAD(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1119) 'propieta oggetti
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    Cmd_properties.PropCAD(StriCmd)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1110) 'allineamento
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    Cmd_align.AllineaCAD(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1176) 'inverti ordine
                ' The draw-order, block creation, internal point selection, block import, property
                ' copy and explode cases that follow all lack the window guard. They call their
                ' handler regardless of ActiveW.
                Cmd_backorder.OrdineSecondoPiCAD(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1174) 'ordina primo piano
                Cmd_foreorder.OrdinePrimoPiCAD(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(11) 'copia su clipboard
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    Cmd_copyclipboard.CopiaAppuntiCAD(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(12) 'incolla da clipboard
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    Cmd_pasteclipboard.IncollaAppuntiCAD(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1103) 'crea blocchi
                Cmd_createblock.CreaBloccoTHP(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(2711) ' selezione punti interni
                ' This is the only case given the contour set fetched at the top, alongside EntCad
                ' and the text.
                Cmd_SelAllInterPoints.selezionaPuntiInterni(StriCmd, EntCad, contorni)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(8) 'importa blocchi
                Cmd_impblock.ImportaBloccoTHP(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1120) 'copia proprieta
                Cmd_copyprop.CopiaPropCAD(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1116) 'esplodi
                Cmd_explode.EsplodiCAD(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1189) 'inserisci vertice
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    ' Vertex insertion and deletion are guarded by the CAD window check. The
                    ' sequence joining and polyline-to-constraint cases that follow are not.
                    rito.InserisciVerticePolilinea(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1192) 'cancella vertice
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    rito.CancellaVerticePolilinea(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1195)
                rito.UnisciSequenzaLinee(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1197)
                rito.PolilineeToVincolo(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1199)
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    ' RaccordaVerticePoli serves two command names. The trailing integer (1 here,
                    ' 2 in the next case) is the only argument that distinguishes them, since
                    ' VarCmdP is not passed.
                    rito.RaccordaVerticePoli(StriCmd, EntCad, 1)
                End If

            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1200)
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    rito.RaccordaVerticePoli(StriCmd, EntCad, 2)
                End If

            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1203) 'ortogonalizzazione polilinea
                ' Polyline orthogonalising, joining and conversion to dimensions run without the
                ' window guard.
                rito.OrtogonalizzaPolilinea(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1204) 'unisci polilinee
                rito.UnisciPolilinee(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1206) 'converti in quotatura
                rito.PolilineeInQuota(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1102) 'serie
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    ' The rectangular series case is guarded, so outside the CAD windows it
                    ' matches but does nothing.
                    rito.CreaSerieRettangolareCAD(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(16)
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    ' The five layer cases share the same CAD window guard. Outside those windows
                    ' each matches and then does nothing, and no message is shown.
                    rito.LayerDaEntita(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(17)
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    rito.SpostaSuLayerCorrente(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(18)
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    rito.IsolaLayerSelezionati(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(19)
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    rito.SpegniLayerSelezionati(StriCmd, EntCad)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(20)
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    rito.BloccaLayerSelezionati(StriCmd, EntCad)
                End If


                'Inserimento di variabili puntuali
            Case "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(1448),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(1443),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(1517),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(1445),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2376),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(1441),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(1442),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2380),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(1444),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2371),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(1518),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2382),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2383),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2378),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2389),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2390),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2391),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2392),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2393),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2394),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2395),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2396),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2397),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2398),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2399),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(1446),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(1447),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2373),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2402),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2403),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2404),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2405),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2406),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2407),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2408),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2409),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2410),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2381),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2400),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2401),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(1420),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2411),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2384),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2385),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2386),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2387),
                    "var" & CubeOfficeAppCore.ClsCmd.GetCmdName(2388)
                ' Each of the 47 preceding names is the literal "var" joined to a table name, so
                ' VarCmdP must carry that prefix; for example, a table name "abc" matches only
                ' "varabc". All of them reach one InputVariabili call that receives only StriCmd.
                ' Nothing in this call identifies which of the 47 names matched.
                Call Rito_InputVariabili.InputVariabili(StriCmd)

                'Comandi Raster
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(868)
                ' Raster cases pass only StriCmd. None receives EntCad, the document or the
                ' window, and none is limited by window.
                rito.RasterCarica(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(867)
                rito.RasterScan(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(912)
                rito.RasterScala(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1262)
                rito.RasterGeoreferenzia(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(2369)
                rito.RasterScalaDist(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(890) : rito.RasterSposta(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(893) : rito.RasterRuota(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(900)
                rito.RasterRitaglia(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(904)
                rito.RasterRidimensiona(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(884)
                rito.RasterElimina(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(872)
                rito.RasterEsporta(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(876)
                rito.RasterCopiaAppunti(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(880)
                rito.RasterIncollaAppunti(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(887)
                rito.RasterProprieta(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1084)
                ' InsertMappaWWW sits among the raster cases and is called the same way, with the
                ' lowered text alone.
                rito.InsertMappaWWW(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1272)
                ' RasterCambiaOrdine, and RasterFlip below, each serve two command names. The
                ' names are told apart only by the integer 1 or 2 passed with the text.
                rito.RasterCambiaOrdine(StriCmd, 1)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1274)
                rito.RasterCambiaOrdine(StriCmd, 2)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1276)
                rito.RasterFlip(StriCmd, 1)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1278)
                rito.RasterFlip(StriCmd, 2)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(907)
                rito.RasterUnisci(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1282)
                rito.VettorizzaRaster(StriCmd)

                'Comandi Quotatura
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1127)
                ' The horizontal, vertical and aligned dimension cases, and the dimension update,
                ' write into EntCad.
                rito.DisegnaQuotaturaOriz(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1128)
                rito.DisegnaQuotaturaVert(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1129)
                rito.DisegnaQuotaturaAllin(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1131)
                rito.AggiornaQuotature(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1212)
                ' DisegnaQuotaTerreno receives the whole ActDocument rather than EntCad. It also
                ' gets a mode from 1 to 4, which is the only argument showing which of the four
                ' command names matched.
                rito.DisegnaQuotaTerreno(StriCmd, ActDocument, 1)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1213)
                rito.DisegnaQuotaTerreno(StriCmd, ActDocument, 2)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1214)
                rito.DisegnaQuotaTerreno(StriCmd, ActDocument, 3)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1215)
                rito.DisegnaQuotaTerreno(StriCmd, ActDocument, 4)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1130)
                ' QuotaCurveLiv, unlike the other dimension cases, takes only the text.
                rito.QuotaCurveLiv(StriCmd)


                'Comandi punti e sequenze
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1246)
                ' Point and sequence cases mostly pass StriCmd alone. Block association and the
                ' characteristic points case also receive EntCad.
                rito.NuovoPuntoTopo(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1248)
                rito.PropPtoTopo(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1249)
                rito.ModificaOffSetToponimi(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1250)
                rito.AssociaBloccoPunto(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1252)
                rito.AssociaImmaginePunto(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1254)
                rito.ImpostaCaposaldo(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1256)
                rito.PropPuntoDaTestoVicino(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(401)
                rito.RinominaSequenzaPunti(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1258)
                rito.NuoviPuntiCaratteristici(StriCmd, EntCad)

                'Commands GPS
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(30114)
                ' Stakeout is reached through a table name with mode 0, or through the fixed
                ' literal "ptatopo" with mode 1. The literal does not depend on GetCmdName, so it
                ' matches the same string whatever the table returns.
                Cmd_StakeoutGPS.doStakeout(StriCmd, EntCad, 0)
            Case "ptatopo"
                Cmd_StakeoutGPS.doStakeout(StriCmd, EntCad, 1)

                'Comandi COGO
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1306)
                ' COGO cases pass only StriCmd and have no window guard.
                rito.COGO_PuntoMedio(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1307)
                rito.COGO_PuntoIntersezione(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1308)
                rito.COGO_PuntoProiezione(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1309)
                rito.COGO_QuartoRettangolo(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1310)
                rito.COGO_PuntoProlungamento(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1345)
                rito.COGO_PuntoSquadro(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1346)
                rito.COGO_PuntoIrraggiamento(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1347)
                rito.COGO_SviluppoArco(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1348)
                rito.COGO_PicchettaCurva(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1349)
                rito.COGO_InterPend(StriCmd)

                'Comandi contorni
            Case "contornonc", "contornorc", "contornovc", "contornont",
                 "contornort", "contornovt", "contornonp", "contornorp",
                 "contornovp", CubeOfficeAppCore.ClsCmd.GetCmdName(1028),
                 CubeOfficeAppCore.ClsCmd.GetCmdName(1031),
                 CubeOfficeAppCore.ClsCmd.GetCmdName(1035),
                 CubeOfficeAppCore.ClsCmd.GetCmdName(1040),
                 CubeOfficeAppCore.ClsCmd.GetCmdName(1037),
                 CubeOfficeAppCore.ClsCmd.GetCmdName(2479),
                 CubeOfficeAppCore.ClsCmd.GetCmdName(2502)
                ' Nine fixed "contorno" literals and seven table names all reach this one
                ' DisegnaContorno call with StriCmd alone. The call passes nothing that identifies
                ' which of the sixteen names matched.
                rito.DisegnaContorno(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1046)
                rito.CancellaContorno(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(2578)
                rito.ModificaTrattoContorno(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1043)
                ' ProprietaContorni is the only contour call given a second argument, a fixed
                ' True.
                rito.ProprietaContorni(StriCmd, True)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1049)
                rito.InserisciPuntoCont(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1052)
                rito.RimuoviPuntoCont(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1055)
                rito.AggiungiPuntiContorno(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1058)
                rito.SpezzaContorno(StriCmd)
            Case "monografiapf"
                ' This and the next five cases match fixed literals rather than table names, so
                ' they do not change if the command table changes.
                rito.MonografiePF(StriCmd)
            Case "distpfmis"
                rito.ConfrontaDistPFMisurate(StriCmd)
            Case "distpftaf"
                rito.ConfrontaDistPFTAF(StriCmd)
            Case "pregeopv"
                rito.ImpostaPuntoVertice(StriCmd)
            Case "pregeopd"
                rito.ImpostaPuntoDirezione(StriCmd)
            Case "cancpvpd"
                rito.AnnullaPVoPD(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(2037)
                ' The four mission cases pass EntCad along with the text.
                rito.MissioneDrone(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(2038)
                rito.MissioneDroneSuPolilinea(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(2040)
                rito.SimulaMissioneVolo(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(2045)
                rito.VerificaFotoMissioneDRone(StriCmd, EntCad)

                'Limiti e finestre di stampa
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(491)
                ' Print and grid limit commands call members of rito.mCAD2DWindow rather than rito
                ' itself. The "gridlimits" case is a fixed literal placed between two table-name
                ' cases.
                rito.mCAD2DWindow.LimitiStampa(StriCmd)
            Case "gridlimits"
                rito.mCAD2DWindow.limitiparametratura(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(2763)
                rito.mCAD2DWindow.limitiFinestraTaglio(StriCmd)

                'Comandi di misura
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1121)
                ' Among the measure cases, only distance and area are held back by the CAD window
                ' check. Coordinates, angle, volume and entity listing run in any window.
                rito.LeggiCoordinate(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1122)
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    rito.MisuraDistanza(StriCmd)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1123)
                rito.MisuraAngolo(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1124)
                If ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD_WINDOW Or ActiveW = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D_WINDOW Then
                    rito.MisuraArea(StriCmd)
                End If
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1125)
                rito.MisuraVolume(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1126)
                rito.ListaEntita(StriCmd, EntCad)

                'Esportazione punti
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1178)
                ' Point export to an ASCII file takes only the text.
                rito.EsportaPuntiSuFileASCII(StriCmd)


            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1085) 'trasmissione punti da MSM a CAD
                ' The transfer, triangulation and 3D face inversion cases pass EntCad. DTMdaSRTM3,
                ' ImportaDEM and EstraiDTMdaDEM pass only StriCmd.
                rito.TrasmettiToCAD(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1284)
                rito.TriangolaPunti(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1286)
                rito.InvertiFacce3D(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1288)
                rito.DTMdaSRTM3(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1296)
                rito.ImportaDEM(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1304)
                rito.EstraiDTMdaDEM(StriCmd)

            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1290) ' trasformazione polilinea in curva continua
                ' The curve and spline conversion cases pass EntCad. RegolaArrotondamentoCurve
                ' takes only the text.
                rito.PolilineeToCurve(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(923)
                rito.CurveToPolilinee(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(925)
                rito.PolilineeToB_Spline(StriCmd, EntCad)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(1294)
                rito.RegolaArrotondamentoCurve(StriCmd)
            Case CubeOfficeAppCore.ClsCmd.GetCmdName(2606),
                 CubeOfficeAppCore.MsgLoaderImp.GetMsg(2609),
                 CubeOfficeAppCore.MsgLoaderImp.GetMsg(2765)
                ' One table name and two GetMsg texts reach selectPoly. It is the only handler
                ' that also receives CmdIS.VarCmdP, which is how the matched string reaches it.
                rito.selectPoly(StriCmd, EntCad, CmdIS.VarCmdP)
            Case Else
                ' This runs only when no case matched; a guarded case that matched in the wrong
                ' window never gets here. The text is MsgLoaderImp entry 1341 and the caption is
                ' entry 458, shown with an exclamation icon and a single OK button. Nothing else
                ' is done, so the command is dropped.
                MessageBox.Show(CubeOfficeAppCore.MsgLoaderImp.GetMsg(1341), CubeOfficeAppCore.MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select
    End Sub
End Module

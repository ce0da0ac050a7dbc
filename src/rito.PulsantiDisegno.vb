' Turns clicks on the ribbon buttons of the rito form into text commands, and every handler
' funnels its command through a single call to InviaComando. Most handlers get the command text by
' calling MsgLoader.GetMsg with a fixed integer key when the click happens; some pass a literal
' lowercase string instead. The MsgLoader name is an Imports alias for
' CubeOfficeAppCore.MsgLoaderImp and applies only inside this file. Each handler ignores sender
' and e and keeps no state, so clicks can arrive in any order. The second argument is True
' everywhere except the two profile handlers that use keys 2606 and 2609.
Imports MsgLoader = CubeOfficeAppCore.MsgLoaderImp

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef


    ' comandi primo gruppo scheda PROGETTO
    Private Sub RibbonButtonCopia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCopia.Click
        ' GetMsg runs again on every click and nothing is cached, so InviaComando always receives
        ' whatever the lookup for key 11 returns at that moment.
        InviaComando(MsgLoader.GetMsg(11), True)
    End Sub
    Private Sub RibbonButtonIncolla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonIncolla.Click
        ' Key 12 directly follows the 11 used for RibbonButtonCopia. Keys elsewhere in the file
        ' jump about, so a new button's key can never be inferred from its neighbours and must be
        ' written out by hand.
        InviaComando(MsgLoader.GetMsg(12), True)
    End Sub
    Private Sub RibbonButtonFinestraTaglio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonFinestraTaglio.Click
        ' Key 2763 is far from the 11 and 12 above. Where a handler sits in the file, or which
        ' ribbon group comment it falls under, says nothing about its key.
        InviaComando(MsgLoader.GetMsg(2763), True)
    End Sub
    ' comandi primo gruppo scheda PROGETTO
    Private Sub RibbonButtonGestLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonGestLayer.Click
        ' Key 1096 belongs to this button alone. The seven layer buttons that follow use one
        ' unbroken run of keys, 16 through 22, in file order.
        InviaComando(MsgLoader.GetMsg(1096), True)
    End Sub
    Private Sub RibbonButtonLayerDaEnt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLayerDaEnt.Click
        ' First of the consecutive run: 16 here, then 17, 18, 19 and so on down to 22 for
        ' RibbonButtonLayerSblTutti.
        InviaComando(MsgLoader.GetMsg(16), True)
    End Sub
    Private Sub RibbonButtonLayerSpostaSu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLayerSpostaSu.Click
        InviaComando(MsgLoader.GetMsg(17), True)
    End Sub
    Private Sub RibbonButtonLayerIsola_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLayerIsola.Click
        InviaComando(MsgLoader.GetMsg(18), True)
    End Sub
    Private Sub RibbonButtonLayerSpegni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLayerSpegni.Click
        ' Key 19 sits in the middle of the 16–22 run. Each key is a literal in its own handler, so
        ' changing one never shifts the others.
        InviaComando(MsgLoader.GetMsg(19), True)
    End Sub
    Private Sub RibbonButtonLayerBlocca_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLayerBlocca.Click
        InviaComando(MsgLoader.GetMsg(20), True)
    End Sub
    Private Sub RibbonButtonLayerOnTutti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLayerOnTutti.Click
        InviaComando(MsgLoader.GetMsg(21), True)
    End Sub
    Private Sub RibbonButtonLayerSblTutti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLayerSblTutti.Click
        ' Key 22 closes the layer run. Adding a layer button needs no renumbering here, because no
        ' handler computes its key from another.
        InviaComando(MsgLoader.GetMsg(22), True)
    End Sub
    ' comandi primo gruppo scheda DISEGNA
    Private Sub RibbonButtonDisCerch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisCerch.Click
        ' The drawing buttons start a second consecutive run, from 23 here to 31 for
        ' RibbonButtonDisPto, continuing straight on from the 22 that closed the layer run.
        InviaComando(MsgLoader.GetMsg(23), True)
    End Sub
    Private Sub RibbonButtonDisLinea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisLinea.Click
        InviaComando(MsgLoader.GetMsg(24), True)
    End Sub
    Private Sub RibbonButtonDisPoli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisPoli.Click
        InviaComando(MsgLoader.GetMsg(25), True)
    End Sub
    Private Sub RibbonButtonDisArco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisArco.Click
        InviaComando(MsgLoader.GetMsg(26), True)
    End Sub
    Private Sub RibbonButtonDisRett_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisRett.Click
        InviaComando(MsgLoader.GetMsg(27), True)
    End Sub
    Private Sub RibbonButtonDisEllisse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisEllisse.Click
        ' Key 28 is the sixth key of the 23–31 run; counting 23, 24, 25, 26, 27, 28 down the
        ' handlers confirms the file order and key order agree here.
        InviaComando(MsgLoader.GetMsg(28), True)
    End Sub
    Private Sub RibbonButtonDisFaccia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisFaccia.Click
        InviaComando(MsgLoader.GetMsg(29), True)
    End Sub
    Private Sub RibbonButtonDisCampit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisCampit.Click
        InviaComando(MsgLoader.GetMsg(30), True)
    End Sub
    Private Sub RibbonButtonDisPto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisPto.Click
        InviaComando(MsgLoader.GetMsg(31), True)
    End Sub
    Private Sub RibbonButtonDisPoligono_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisPoligono.Click
        ' This button and the next two use a separate run, 1099, 1100 and 1101, rather than
        ' extending the 23–31 run above.
        InviaComando(MsgLoader.GetMsg(1099), True)
    End Sub
    Private Sub RibbonButtonDisBarb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisBarb.Click
        InviaComando(MsgLoader.GetMsg(1100), True)
    End Sub
    Private Sub RibbonButtonDisTXTmulti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisTXTmulti.Click
        InviaComando(MsgLoader.GetMsg(1101), True)
    End Sub

    Private Sub RibbonButtonDisTXTdin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisTXTdin.Click
        ' Key 492 stands alone: no other handler in this file uses a neighbouring key.
        InviaComando(MsgLoader.GetMsg(492), True)
    End Sub
    ' comandi secondo gruppo scheda DISEGNA
    Private Sub RibbonButtonCanc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCanc.Click
        ' The editing buttons use a run from 1104 to 1115, interrupted only by
        ' RibbonButtonCADOffset, which uses 803.
        InviaComando(MsgLoader.GetMsg(1104), True)
    End Sub
    Private Sub RibbonButtonCADSposta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADSposta.Click
        InviaComando(MsgLoader.GetMsg(1105), True)
    End Sub
    Private Sub RibbonButtonCADCopia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADCopia.Click
        ' RibbonButtonCADCopia and RibbonButtonCopia are different buttons with different keys,
        ' 1106 and 11. Editing either handler leaves the other untouched.
        InviaComando(MsgLoader.GetMsg(1106), True)
    End Sub
    Private Sub RibbonButtonCADRuota_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADRuota.Click
        InviaComando(MsgLoader.GetMsg(1107), True)
    End Sub
    Private Sub RibbonButtonCADspecchio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADspecchio.Click
        InviaComando(MsgLoader.GetMsg(1108), True)
    End Sub
    Private Sub RibbonButtonCADscala_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADscala.Click
        InviaComando(MsgLoader.GetMsg(1109), True)
    End Sub
    Private Sub RibbonButtonCADallinea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADallinea.Click
        ' Key 1110 follows 1109 of RibbonButtonCADscala, keeping the 1104–1112 stretch unbroken
        ' before the 803 exception.
        InviaComando(MsgLoader.GetMsg(1110), True)
    End Sub
    Private Sub RibbonButtonCADRacc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADRacc.Click
        InviaComando(MsgLoader.GetMsg(1111), True)
    End Sub
    Private Sub RibbonButtonCADCima_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADCima.Click
        InviaComando(MsgLoader.GetMsg(1112), True)
    End Sub
    Private Sub RibbonButtonCADOffset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADOffset.Click
        ' The 803 here breaks the sequence, but RibbonButtonCADTaglia picks it up again at 1113,
        ' right after the 1112 of RibbonButtonCADCima, so no key in 1104–1115 goes unused.
        InviaComando(MsgLoader.GetMsg(803), True)
    End Sub
    Private Sub RibbonButtonCADTaglia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADTaglia.Click
        InviaComando(MsgLoader.GetMsg(1113), True)
    End Sub
    Private Sub RibbonButtonCADEstendi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADEstendi.Click
        InviaComando(MsgLoader.GetMsg(1114), True)
    End Sub
    Private Sub RibbonButtonCADSpezza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADSpezza.Click
        ' Key 1115 ends the 1104–1115 run. The next group starts at 1116, so the run effectively
        ' continues across the group boundary.
        InviaComando(MsgLoader.GetMsg(1115), True)
    End Sub
    ' comandi terzo gruppo scheda DISEGNA
    Private Sub RibbonButtonCADEsplodi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADEsplodi.Click
        ' Keys 1116, 1117 and 1118 follow on directly from 1115 above.
        InviaComando(MsgLoader.GetMsg(1116), True)
    End Sub
    Private Sub RibbonButtonCADRaggrupa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADRaggrupa.Click
        ' The Handles clause names RibbonButtonCADRaggrupa exactly as this method does. Wiring
        ' depends only on the Handles clause, never on the method name.
        InviaComando(MsgLoader.GetMsg(1117), True)
    End Sub
    Private Sub RibbonButtonCADSepara_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADSepara.Click
        InviaComando(MsgLoader.GetMsg(1118), True)
    End Sub

    ' comandi quarto gruppo scheda DISEGNA
    Private Sub RibbonButtonCerch3P_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCerch3P.Click
        ' The circle and arc buttons use 1098, 1232, 1233, 1237 and 1239. No handler in this file
        ' uses 1234 through 1236 or 1238.
        InviaComando(MsgLoader.GetMsg(1098), True)
    End Sub
    Private Sub RibbonButtonCerch2P_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCerch2P.Click
        InviaComando(MsgLoader.GetMsg(1232), True)
    End Sub
    Private Sub RibbonButtonCerchTTR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCerchTTR.Click
        InviaComando(MsgLoader.GetMsg(1233), True)
    End Sub
    Private Sub RibbonButtonArcoCeRa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonArcoCeRa.Click
        InviaComando(MsgLoader.GetMsg(1237), True)
    End Sub
    Private Sub RibbonButtonArcoInFi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonArcoInFi.Click
        InviaComando(MsgLoader.GetMsg(1239), True)
    End Sub
    Private Sub RibbonButtonCreaSerie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCreaSerie.Click
        ' Key 1102 falls between the 1101 of RibbonButtonDisTXTmulti and the 1103 of
        ' RibbonButtonCreaBlocco, even though those buttons sit under other group comments.
        InviaComando(MsgLoader.GetMsg(1102), True)
    End Sub
    Private Sub RibbonButtonImpBlocco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImpBlocco.Click
        ' Key 8 is the smallest key passed to GetMsg anywhere in this file.
        InviaComando(MsgLoader.GetMsg(8), True)
    End Sub
    Private Sub RibbonButtonCreaBlocco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCreaBlocco.Click
        InviaComando(MsgLoader.GetMsg(1103), True)
    End Sub
    Private Sub RibbonButtonSelezInterni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonSelezInterni.Click
        InviaComando(MsgLoader.GetMsg(2711), True)
    End Sub
    Private Sub RibbonButtonCADProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADProp.Click
        ' Keys 1119 and 1120 for the two property buttons are consecutive. The next pair, 1174 and
        ' 1176, skips 1175.
        InviaComando(MsgLoader.GetMsg(1119), True)
    End Sub
    Private Sub RibbonButtonCopiaProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCopiaProp.Click
        InviaComando(MsgLoader.GetMsg(1120), True)
    End Sub
    Private Sub RibbonButtonPrimoPiano_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPrimoPiano.Click
        InviaComando(MsgLoader.GetMsg(1174), True)
    End Sub
    Private Sub RibbonButtonSecondoPiano_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonSecondoPiano.Click
        InviaComando(MsgLoader.GetMsg(1176), True)
    End Sub
    Private Sub RibbonButtonInsVertPoli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonInsVertPoli.Click
        ' The three vertex-related handlers use 1189, 1192 and 1199, each a literal with no
        ' pattern the code relies on.
        InviaComando(MsgLoader.GetMsg(1189), True)
    End Sub
    Private Sub RibbonButtonRimVertPoli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRimVertPoli.Click
        InviaComando(MsgLoader.GetMsg(1192), True)
    End Sub
    Private Sub RibbonButtonRaccVPoli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRaccVPoli.Click
        InviaComando(MsgLoader.GetMsg(1199), True)
    End Sub
    ' comandi quinto gruppo scheda DISEGNA
    Private Sub RibbonButtonUniLInee_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonUniLinee.Click
        ' Visual Basic identifiers are case-insensitive, so the method name spelled UniLInee still
        ' compiles and is wired to RibbonButtonUniLinee through its Handles clause. Key 1195 is
        ' sent.
        InviaComando(MsgLoader.GetMsg(1195), True)
    End Sub
    Private Sub RibbonButtonUnisciPoli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonUnisciPoli.Click
        InviaComando(MsgLoader.GetMsg(1204), True)
    End Sub
    Private Sub RibbonButtonPerimetra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPerimetra.Click
        ' Key 2009 sits in this group next to 1204 and 1197. The order of keys within a group is
        ' arbitrary, and no handler depends on it.
        InviaComando(MsgLoader.GetMsg(2009), True)
    End Sub
    Private Sub RibbonButtonPoliVinc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPoliVinc.Click
        InviaComando(MsgLoader.GetMsg(1197), True)
    End Sub
    Private Sub RibbonButtonOrtoPoli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonOrtoPoli.Click
        InviaComando(MsgLoader.GetMsg(1203), True)
    End Sub
    Private Sub RibbonButtonPoliInquota_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPoliInQuota.Click
        ' The Handles clause writes RibbonButtonPoliInQuota with a capital Q and the method name
        ' has a lowercase q; case-insensitivity makes them match. Key 1206 is sent.
        InviaComando(MsgLoader.GetMsg(1206), True)
    End Sub
    ' comandi primo gruppo scheda PROPRIETA' 
    Private Sub RibbonButtonMisCoord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonMisCoord.Click
        ' The measuring buttons run from 1121 here to 1126 for RibbonButtonListEnt.
        ' RibbonButtonPropQuotatura then drops to 10.
        InviaComando(MsgLoader.GetMsg(1121), True)
    End Sub
    Private Sub RibbonButtonMisDist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonMisDist.Click
        InviaComando(MsgLoader.GetMsg(1122), True)
    End Sub
    Private Sub RibbonButtonMisAng_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonMisAng.Click
        InviaComando(MsgLoader.GetMsg(1123), True)
    End Sub
    Private Sub RibbonButtonMisArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonMisArea.Click
        InviaComando(MsgLoader.GetMsg(1124), True)
    End Sub
    Private Sub RibbonButtonMisVol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonMisVol.Click
        InviaComando(MsgLoader.GetMsg(1125), True)
    End Sub
    Private Sub RibbonButtonListEnt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonListEnt.Click
        InviaComando(MsgLoader.GetMsg(1126), True)
    End Sub
    Private Sub RibbonButtonPropQuotatura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPropQuotatura.Click
        ' Key 10 is the second smallest key in the file, after the 8 of RibbonButtonImpBlocco.
        InviaComando(MsgLoader.GetMsg(10), True)
    End Sub
    ' comandi secondo gruppo scheda PROPRIETA' 
    Private Sub RibbonButtonQTOrizz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonQTOrizz.Click
        ' The dimension group uses 1127, 1128, 1129, 1212, 1131 and 1130. RibbonButtonQtAgg (1131)
        ' comes before RibbonButtonQtCurve (1130) in the file, which is harmless because each
        ' handler stands alone.
        InviaComando(MsgLoader.GetMsg(1127), True)
    End Sub
    Private Sub RibbonButtonQTVert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonQTVert.Click
        InviaComando(MsgLoader.GetMsg(1128), True)
    End Sub
    Private Sub RibbonButtonQtAllin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonQtAllin.Click
        InviaComando(MsgLoader.GetMsg(1129), True)
    End Sub
    Private Sub RibbonButtonQtPianoCAD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonQtPianoCAD.Click
        InviaComando(MsgLoader.GetMsg(1212), True)
    End Sub
    Private Sub RibbonButtonQtAgg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonQtAgg.Click
        InviaComando(MsgLoader.GetMsg(1131), True)
    End Sub
    Private Sub RibbonButtonQtCurve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonQtCurve.Click
        ' Key 1130 is lower than the 1131 used just above, one case where file order and key order
        ' run opposite ways.
        InviaComando(MsgLoader.GetMsg(1130), True)
    End Sub
    ' comandi primo gruppo scheda TOPO
    Private Sub RibbonButtonNewPtoTopo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonNewPtoTopo.Click
        ' The topo point buttons use 1246, 1248, 1258, 2596, 1250, 1252 and 1385, none of them
        ' derived from another.
        InviaComando(MsgLoader.GetMsg(1246), True)
    End Sub
    Private Sub RibbonButtonPropPtiTopo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPropPtiTopo.Click
        InviaComando(MsgLoader.GetMsg(1248), True)
    End Sub
    Private Sub RibbonButtonPTCaratt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPTCaratt.Click
        InviaComando(MsgLoader.GetMsg(1258), True)
    End Sub
    Private Sub RibbonButtonPuntiEqui_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPuntiEqui.Click
        InviaComando(MsgLoader.GetMsg(2596), True)
    End Sub
    Private Sub RibbonButtonAssBlocco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonAssBlocco.Click
        InviaComando(MsgLoader.GetMsg(1250), True)
    End Sub
    Private Sub RibbonButtonAssImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonAssImg.Click
        InviaComando(MsgLoader.GetMsg(1252), True)
    End Sub
    Private Sub RibbonButtonTabPtiTopo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonTabPtiTopo.Click
        InviaComando(MsgLoader.GetMsg(1385), True)
    End Sub
    ''' <summary>
    ''' This method has no Handles clause, so a click reaches it only if it is attached with
    ''' AddHandler. Without that, its call with key 2010 never runs.
    ''' </summary>
    Private Sub RibbonButtonTrasfCoord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InviaComando(MsgLoader.GetMsg(2010), True)
    End Sub
    Private Sub RibbonButtonTrasFacc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Like the handler above, this one lacks a Handles clause and sends key 2011 only if
        ' connected with AddHandler.
        InviaComando(MsgLoader.GetMsg(2011), True)
    End Sub
    Private Sub RibbonButtonDefPolig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Key 2013 follows 2011 above, skipping 2012. This handler also has no Handles clause.
        InviaComando(MsgLoader.GetMsg(2013), True)
    End Sub
    Private Sub RibbonButtonCompRig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InviaComando(MsgLoader.GetMsg(2014), True)
    End Sub
    Private Sub RibbonButtonGestoCodeP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Keys 2015 and 2016, in this handler and the next, are consecutive. Neither method has a
        ' Handles clause.
        InviaComando(MsgLoader.GetMsg(2015), True)
    End Sub
    Private Sub RibbonButtonElabCodeP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InviaComando(MsgLoader.GetMsg(2016), True)
    End Sub
    Private Sub RibbonButtonCaposaldo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Key 1254 sits among the 1250 and 1252 used by the Ass buttons, yet this method, unlike
        ' theirs, has no Handles clause.
        InviaComando(MsgLoader.GetMsg(1254), True)
    End Sub
    Private Sub RibbonButtonCOGO_Medio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_Medio.Click
        ' The COGO buttons use two unbroken runs: 1306 to 1310 for the five handlers starting
        ' here, then 1345 to 1349.
        InviaComando(MsgLoader.GetMsg(1306), True)
    End Sub
    Private Sub RibbonButtonCOGO_Inter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_Inter.Click
        InviaComando(MsgLoader.GetMsg(1307), True)
    End Sub
    Private Sub RibbonButtonCOGO_Proiez_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_Proiez.Click
        InviaComando(MsgLoader.GetMsg(1308), True)
    End Sub
    Private Sub RibbonButtonCOGO_4rett_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_4rett.Click
        InviaComando(MsgLoader.GetMsg(1309), True)
    End Sub
    Private Sub RibbonButtonCOGO_prolung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_prolung.Click
        InviaComando(MsgLoader.GetMsg(1310), True)
    End Sub

    Private Sub RibbonButtonCOGO_Squadro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_Squadro.Click
        ' Key 1345 begins the second COGO run, which ends at 1349 with RibbonButtonCOGO_IntPend.
        InviaComando(MsgLoader.GetMsg(1345), True)
    End Sub

    Private Sub RibbonButtonCOGO_Irraggiam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_Irraggiam.Click
        InviaComando(MsgLoader.GetMsg(1346), True)
    End Sub


    Private Sub RibbonButtonCOGO_SvilArc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_SvilArc.Click
        InviaComando(MsgLoader.GetMsg(1347), True)
    End Sub

    Private Sub RibbonButtonCOGO_PicchCurva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_PicchCurva.Click
        InviaComando(MsgLoader.GetMsg(1348), True)
    End Sub

    Private Sub RibbonButtonCOGO_IntPend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_IntPend.Click
        ' Key 1349 closes the 1345–1349 run.
        InviaComando(MsgLoader.GetMsg(1349), True)
    End Sub


    Private Sub RibbonButtonContNC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContNC.Click
        ' Here the command text is a literal, not a GetMsg lookup, so it never depends on
        ' MsgLoader and is passed unchanged. The nine contorno literals cover every pairing of n,
        ' r or v with c, t or p.
        InviaComando("contornonc", True)
    End Sub
    Private Sub RibbonButtonContRC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContRC.Click
        InviaComando("contornorc", True)
    End Sub
    Private Sub RibbonButtonContVC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContVC.Click
        InviaComando("contornovc", True)
    End Sub
    Private Sub RibbonButtonContNT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContNT.Click
        InviaComando("contornont", True)
    End Sub
    Private Sub RibbonButtonContRT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContRT.Click
        InviaComando("contornort", True)
    End Sub
    Private Sub RibbonButtonContVT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContVT.Click
        InviaComando("contornovt", True)
    End Sub
    Private Sub RibbonButtonContNP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContNP.Click
        ' Changing any of these literals changes the exact text InviaComando receives; nothing
        ' here normalises case or spacing.
        InviaComando("contornonp", True)
    End Sub
    Private Sub RibbonButtonContRP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContRP.Click
        InviaComando("contornorp", True)
    End Sub
    Private Sub RibbonButtonContVP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContVP.Click
        InviaComando("contornovp", True)
    End Sub
    Private Sub RibbonButtonContPart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContPart.Click
        ' GetMsg lookups resume here. The five handlers from this one onward use 1028, 1031, 1035,
        ' 1040 and 1037.
        InviaComando(MsgLoader.GetMsg(1028), True)
    End Sub
    Private Sub RibbonButtonContFabb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContFabb.Click
        InviaComando(MsgLoader.GetMsg(1031), True)
    End Sub
    Private Sub RibbonButtonContAI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContAI.Click
        InviaComando(MsgLoader.GetMsg(1035), True)
    End Sub
    Private Sub RibbonButtonContStrad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContStrad.Click
        InviaComando(MsgLoader.GetMsg(1040), True)
    End Sub
    Private Sub RibbonButtonContH2O_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContH2O.Click
        InviaComando(MsgLoader.GetMsg(1037), True)
    End Sub
    Private Sub RibbonButtonDTMVinc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDTMVinc.Click
        ' Key 2479 is also sent by RibbonButtonDTMVinc1. Two buttons issue the same command, so
        ' changing the key in only one would make them diverge.
        InviaComando(MsgLoader.GetMsg(2479), True)
    End Sub
    Private Sub RibbonButtonDTMEscl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDTMEscl.Click
        ' Key 2502 is shared with RibbonButtonDTMEscl1, just as 2479 is shared by the two DTMVinc
        ' handlers.
        InviaComando(MsgLoader.GetMsg(2502), True)
    End Sub
    Private Sub RibbonButtonPropCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPropCont.Click
        ' The contour editing keys step by 3: 1043, 1046, 1049, 1052, 1055. RibbonButtonDividiCont
        ' then continues the step with 1058, after RibbonButtonModTrattoCont interrupts with 2578.
        InviaComando(MsgLoader.GetMsg(1043), True)
    End Sub
    Private Sub RibbonButtonCancCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCancCont.Click
        InviaComando(MsgLoader.GetMsg(1046), True)
    End Sub
    Private Sub RibbonButtonInserPtoCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonInserPtoCont.Click
        InviaComando(MsgLoader.GetMsg(1049), True)
    End Sub
    Private Sub RibbonButtonElimPtoCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonElimPtoCont.Click
        InviaComando(MsgLoader.GetMsg(1052), True)
    End Sub
    Private Sub RibbonButtonAggSeriePtiCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonAggSeriePtiCont.Click
        InviaComando(MsgLoader.GetMsg(1055), True)
    End Sub
    Private Sub RibbonButtonModTrattoCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonModTrattoCont.Click
        ' Key 2578 is the only key in this contour editing sequence that breaks the step of 3.
        InviaComando(MsgLoader.GetMsg(2578), True)
    End Sub
    Private Sub RibbonButtonDividiCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDividiCont.Click
        ' Key 1058 is 1055 plus 3, so the step-of-3 sequence resumes after the 2578 exception.
        InviaComando(MsgLoader.GetMsg(1058), True)
    End Sub
    Private Sub RibbonButtonElabDTM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonElabDTM.Click
        InviaComando(MsgLoader.GetMsg(1284), True)
    End Sub
    Private Sub RibbonButtonDTMVinc1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDTMVinc1.Click
        ' This duplicates RibbonButtonDTMVinc's command with key 2479, so both buttons act
        ' identically as long as their keys stay equal.
        InviaComando(MsgLoader.GetMsg(2479), True)
    End Sub
    Private Sub RibbonButtonDTMEscl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDTMEscl1.Click
        ' This is the counterpart of RibbonButtonDTMEscl and sends the same key, 2502.
        InviaComando(MsgLoader.GetMsg(2502), True)
    End Sub
    Private Sub RibbonButtonDTMInvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDTMInvert.Click
        ' Key 1286 follows the 1284 of RibbonButtonElabDTM. The curve buttons after it use 1290,
        ' 923 and 925.
        InviaComando(MsgLoader.GetMsg(1286), True)
    End Sub
    Private Sub RibbonButtonPoliCurve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPoliCurve.Click
        InviaComando(MsgLoader.GetMsg(1290), True)
    End Sub
    Private Sub RibbonButtonCurvePoli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCurvePoli.Click
        InviaComando(MsgLoader.GetMsg(923), True)
    End Sub
    Private Sub RibbonButtonCurveSpline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCurveSpline.Click
        ' Keys 923 and 925 are two apart, like 1284 and 1286 above; no code depends on this
        ' spacing.
        InviaComando(MsgLoader.GetMsg(925), True)
    End Sub

    Private Sub RibbonButtonProfiloSingolo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonProfiloSingolo.Click
        ' The flag is False here, one of only two handlers in this file that pass False. Any
        ' behaviour InviaComando ties to that flag therefore differs for this button and the next.
        InviaComando(MsgLoader.GetMsg(2606), False)
    End Sub
    Private Sub RibbonButtonProfiloElementi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonProfiloElementi.Click
        ' This handler also passes False, paired with key 2609.
        InviaComando(MsgLoader.GetMsg(2609), False)
    End Sub
    ''' <summary>
    ''' The imp_Rito_ prefix and the missing Handles clause mean this method runs only if it is
    ''' attached with AddHandler. When it does run it passes True, unlike the two profile handlers
    ''' above.
    ''' </summary>
    Private Sub imp_Rito_RibbonButtonProfiloEsistente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        InviaComando(MsgLoader.GetMsg(2723), True)
    End Sub

    ''' <summary>
    ''' Key 2726 is three above the 2723 of the handler above. Like that handler, this one has no
    ''' Handles clause and passes True.
    ''' </summary>
    Private Sub imp_Rito_RibbonButtonNuovoProfiloTastiera_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        InviaComando(MsgLoader.GetMsg(2726), True)
    End Sub
    ' comandi primo gruppo scheda RASTER
    Private Sub RibbonButtonRasOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRasOpen.Click
        ' Raster keys run 868, 867, 872, 876, 880, 884, 887. RibbonButtonRasScan, listed second,
        ' has the lower key, 867.
        InviaComando(MsgLoader.GetMsg(868), True)
    End Sub
    Private Sub RibbonButtonRasScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRasScan.Click
        InviaComando(MsgLoader.GetMsg(867), True)
    End Sub
    Private Sub RibbonButtonRasExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRasExport.Click
        InviaComando(MsgLoader.GetMsg(872), True)
    End Sub
    Private Sub RibbonButtonRasterCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRasterCut.Click
        InviaComando(MsgLoader.GetMsg(876), True)
    End Sub
    Private Sub RibbonButtonRasterPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRasterPaste.Click
        ' Key 880 keeps the step of 4 from 872 and 876. RibbonButtonPropRaster breaks that step
        ' with 887, three after the 884 of RibbonButtonRasterCanc.
        InviaComando(MsgLoader.GetMsg(880), True)
    End Sub
    Private Sub RibbonButtonRasterCanc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRasterCanc.Click
        InviaComando(MsgLoader.GetMsg(884), True)
    End Sub
    Private Sub RibbonButtonPropRaster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPropRaster.Click
        InviaComando(MsgLoader.GetMsg(887), True)
    End Sub
    ' comandi secondo gruppo scheda RASTER
    Private Sub RibbonButtonRasMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRasMove.Click
        ' The second raster group uses 890, 893, 900, 904 and 907, which carries on past the 887
        ' of the first group.
        InviaComando(MsgLoader.GetMsg(890), True)
    End Sub
    Private Sub RibbonButtonRasRotate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRasRotate.Click
        InviaComando(MsgLoader.GetMsg(893), True)
    End Sub
    Private Sub RibbonButtonRasCrop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRasCrop.Click
        InviaComando(MsgLoader.GetMsg(900), True)
    End Sub
    Private Sub RibbonButtonRasRidim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRasRidim.Click
        InviaComando(MsgLoader.GetMsg(904), True)
    End Sub
    Private Sub RibbonButtonUnisci_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonUnisci.Click
        InviaComando(MsgLoader.GetMsg(907), True)
    End Sub
    ' comandi terzo gruppo scheda RASTER
    Private Sub RibbonButtonRasterPP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRasterPP.Click
        ' Keys 1272 and 1274 are two apart. The next pair is listed out of order, 1278 before
        ' 1276.
        InviaComando(MsgLoader.GetMsg(1272), True)
    End Sub
    Private Sub RibbonButtonRasterSP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRasterSP.Click
        InviaComando(MsgLoader.GetMsg(1274), True)
    End Sub
    Private Sub RibbonButtonRasCapVert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRasCapVert.Click
        InviaComando(MsgLoader.GetMsg(1278), True)
    End Sub
    Private Sub RibbonButtonRasVapOriz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRasVapOriz.Click
        ' Key 1276 is lower than the 1278 just above, another case where key order does not follow
        ' file order.
        InviaComando(MsgLoader.GetMsg(1276), True)
    End Sub
    ' comandi settimo gruppo scheda DISEGNA/TESTO 
    Private Sub RibbonButtonFactScale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonFactScale.Click
        ' Key 912 is the only lookup under this group comment.
        InviaComando(MsgLoader.GetMsg(912), True)
    End Sub

    ' comandi primo gruppo scheda LIBROMISURE
    Private Sub RibbonButtonPregeoStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPregeoStart.Click
        ' Literal commands return here. The whole libromisure group passes fixed strings, except
        ' RibbonButtonPregeoIN.
        InviaComando("pregeostart", True)
    End Sub

    Private Sub RibbonButtonPregeoIN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPregeoIN.Click
        ' This is the only handler in this group that uses GetMsg, with key 945. The text it sends
        ' can therefore differ from a fixed literal.
        InviaComando(MsgLoader.GetMsg(945), True)
    End Sub
    Private Sub RibbonButtonContOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContOut.Click
        InviaComando("prgcontout", True)
    End Sub
    Private Sub RibbonButtonVerifMis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonVerifMis.Click
        ' The literals distpfmis and distpftaf, used by RibbonButtonVerifTAF, share their first
        ' six letters; editing one never affects the other.
        InviaComando("distpfmis", True)
    End Sub
    Private Sub RibbonButtonArchMis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonArchMis.Click
        InviaComando("archmisurate", True)
    End Sub
    Private Sub RibbonButtonMonogrPF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonMonogrPF.Click
        InviaComando("monografiapf", True)
    End Sub
    Private Sub RibbonButtonArchTAF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonArchTAF.Click
        InviaComando("archpunti", True)
    End Sub
    Private Sub RibbonButtonNuovoPV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonNuovoPV.Click
        ' pregeopv and pregeopd, in this handler and the next, differ only in their last letter,
        ' and are passed unchanged with the True flag.
        InviaComando("pregeopv", True)
    End Sub
    Private Sub RibbonButtonNuovoPD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonNuovoPD.Click
        InviaComando("pregeopd", True)
    End Sub
    Private Sub RibbonButtonCancPVPD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCancPVPD.Click
        InviaComando("cancpvpd", True)
    End Sub
    Private Sub RibbonButtonImpEDM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImpEDM.Click
        ' The literal empin is sent with True. Like every literal here, it is fixed at compile
        ' time.
        InviaComando("empin", True)
    End Sub
    Private Sub RibbonButtonVerifTAF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonVerifTAF.Click
        InviaComando("distpftaf", True)
    End Sub
    Private Sub RibbonButtonGestLibP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonGestLibP.Click
        InviaComando("gestlibp", True)
    End Sub
    Private Sub RibbonButtonFirmaPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonFirmaPDF.Click
        InviaComando("firmapdf", True)
    End Sub
    Private Sub RibbonButtonSisterOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonSisterOut.Click
        ' Last handler in the file. It passes the literal sisterout with True, so every ribbon
        ' click in this file has one of the same two outcomes: a lookup or a literal handed to
        ' InviaComando.
        InviaComando("sisterout", True)
    End Sub


End Class

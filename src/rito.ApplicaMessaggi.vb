Imports CubeDoc

Imports AppShared.AppSharedObj
Imports CubeCustomComponents.AppMainShared
Imports CubeOfficeAppCore
Imports CubePCLCoreInterop
Imports AppSharedCS
Imports ArchPunti
Imports LibrettoMisure
Imports ConversioneCoordinate
Imports CubeReports
Imports GestioneDB
Imports ThEditor.PublicEnum_ThEditor
Imports AppShared.AppShareGeodesia


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

    ''' <summary>
    ''' Applies the current language's captions and tooltips to the main window, reading each text
    ''' from MsgLoaderImp by numeric message id. This covers ribbon tabs, panels and buttons, the
    ''' orb menu, toolbar buttons, context menu items and status labels. Repainting is off for the
    ''' whole run and back on in the Finally block. The assignments do not depend on each other,
    ''' except where one property is written twice; then the later line decides what the user sees.
    ''' Calling the method again overwrites every text with a fresh lookup.
    ''' </summary>
    Private Sub ApplicaMessaggi()

        ' Everything sits in one Try. The first lookup or assignment that throws skips every line
        ' after it. Controls further down then keep whatever text they had before this method ran.
        Try

            ' WM_SETREDRAW with a wParam of 0 stops the form from repainting. Without it, each of
            ' the several hundred property changes below could trigger its own redraw and flicker.
            ' Reading Me.Handle here also creates the form's window handle if it does not exist
            ' yet. This call must keep its partner in the Finally block. Otherwise the form would
            ' stay unable to paint after this method returns.
            WinAPI.SendMessageA(Me.Handle, WinAPI.WM_SETREDRAW, CType(0, IntPtr), CType(0, IntPtr))

            ' Message 393 is also the caption of RibbonButtonTabPtiTopo further down. Changing
            ' that message text renames both controls.
            BtnTablePunti.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(393)
            ' ToolStrip items have a single ToolTipText string, so the heading and the body are
            ' joined with vbCrLf into two lines. Ribbon items use separate ToolTipTitle and
            ' ToolTip properties instead.
            BtnTablePunti.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(393) & vbCrLf &
            CubeOfficeAppCore.MsgLoaderImp.GetMsg(2785)

            ' Only the caption of RibbonButtonFinestraTaglio is set, and its tooltip keeps its
            ' earlier value. Message 108039 is read nowhere else in this method, so editing it
            ' renames just this button. Like every lookup below, it runs while repainting is off.
            ' The new caption only appears once the Finally block turns drawing back on and
            ' refreshes.
            RibbonButtonFinestraTaglio.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(108039)

            ' Most ribbon buttons below follow the same three-part pattern. Text is the caption on
            ' the button, ToolTipTitle is the tooltip heading, and ToolTip is its body. When a
            ' button sets only some of these here, the others keep the values they had before this
            ' method ran.
            RibbonButtonSelezInterni.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2708)
            ' The three ids run in a row: 2708 for the caption, 2709 for the tooltip body and 2710
            ' for its heading. The id just before the run, 2707, captions RibbonButtonCopiaGeoide
            ' near the end of the method. A new message placed next to these ids would sit between
            ' two unrelated buttons.
            RibbonButtonSelezInterni.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2709)
            RibbonButtonSelezInterni.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2710)

            ' RibbonButtonDTMEscl.Text is assigned again further down with the same message, 576,
            ' so the order of the two lines does not change the result. Its ToolTip 847 and
            ' ToolTipTitle 848 are the same pair that RibbonButtonDTMEscl1 uses.
            RibbonButtonDTMEscl.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(576)
            RibbonButtonDTMEscl.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(847)
            RibbonButtonDTMEscl.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(848)

            ' RibbonButtonPPKinematic takes three consecutive ids: 63338 caption, 63339 body,
            ' 63340 heading. Other buttons in the same range do not keep that order.
            ' RibbonButtonStaticoSingola uses 63174, 63173 and 63192, and RibbonButtonStopGo uses
            ' 63334, 63193 and 63172. A message id in this range therefore cannot be found by
            ' counting from a neighbouring button.
            RibbonButtonPPKinematic.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(63338)
            RibbonButtonPPKinematic.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(63339)
            RibbonButtonPPKinematic.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(63340)


            ' The post-processing tab gets only a caption, from 63375. RibbonTabMisure,
            ' RibbonTabTopografia and the other main tabs further down get a ToolTip and a
            ' ToolTipTitle as well. This tab gets neither, so it keeps whatever tooltip it had
            ' before this method ran.
            RibbonTabPostProcessing.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(63375)

            ' The " GPS" suffix, with its leading space, is a literal. It appears unchanged in
            ' every language; only the part from message 30116 is translated.
            RibbonButtonPTtoGPS.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(30116) & " GPS"

            ' RibbonButtonPTopo gets only its caption, from 30137, and no tooltip. Together with
            ' the 30116 used for the GPS button above, these are the only ids in the 301xx range
            ' that this method reads.
            RibbonButtonPTopo.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(30137)
            ' The "..." is appended in code rather than stored in the message, so it shows in
            ' every language. A message that already ended in dots would show them twice. Message
            ' 613 is also the caption of RibbonButtonConversione, which gets it without the dots.
            RibbonButtonConverCoord.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(613) & "..."

            ' Message 109001 is read only here. RibbonButtonGeo's tooltip is not written by this
            ' method, so switching language leaves that tooltip unchanged.
            RibbonButtonGeo.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(109001)

            ' RibbonButtonCalcoloRete uses 2750 for the heading and 2751 for the body. These
            ' belong to a run of ids, 2744 to 2761, that supplies tooltips to controls spread over
            ' the whole method. 2744 and 2745 go to the two schema controls, 2746 and 2747 to
            ' RibbonButtonContAutomatico, 2748 and 2749 to RibbonButtonStaticoMultipla, and 2752
            ' to 2756 to single tooltip bodies. The rest go to RibbonButtonEditaLibretto,
            ' RibbonButtonImportaFile, RibbonButtonEsportaFile and
            ' RibbonButtonCompensazioneAltimetrica. Reusing one of these ids for another control
            ' would change both texts at once.
            RibbonButtonCalcoloRete.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2582)
            RibbonButtonCalcoloRete.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2750)
            RibbonButtonCalcoloRete.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2751)

            ' Only the caption and the tooltip heading are set for RibbonButtonProfiloSingolo. Its
            ' ToolTip body is not touched by this method.
            RibbonButtonProfiloSingolo.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2607)
            RibbonButtonProfiloSingolo.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2617)

            ' The caption and the tooltip heading both come from message 2766, so they always read
            ' the same.
            RibbonButtonMultiProfili.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2766)
            RibbonButtonMultiProfili.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2766)

            ' RibbonButtonProfiloElementi gets a caption and a heading but no body. Its caption
            ' 2618 is part of a run of captions from 2617 to 2622. In order they belong to
            ' RibbonButtonProfiloSingolo, this button, RibbonButtonProfiloEsistente,
            ' RibbonButtonNuovoProfiloTastiera, RibbonButtonStaticoMultipla and
            ' RibbonButtonProfili. The heading 2610 lies outside that run, close to the 2607 used
            ' as ProfiloSingolo's heading.
            RibbonButtonProfiloElementi.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2618)
            RibbonButtonProfiloElementi.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2610)

            ' RibbonButtonProfiloEsistente and RibbonButtonNuovoProfiloTastiera each get a caption
            ' and a tooltip body here but no ToolTipTitle. Their headings therefore stay as they
            ' were before this method ran. The two bodies are adjacent ids, 2724 and 2725.
            RibbonButtonProfiloEsistente.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2619)
            RibbonButtonProfiloEsistente.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2724)

            RibbonButtonNuovoProfiloTastiera.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2620)
            RibbonButtonNuovoProfiloTastiera.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2725)

            ' RibbonButtonProfili is the one button in this profile group that gets all three
            ' properties. Its caption is 2622 and its body 2623, and the heading 2624 follows on
            ' the lines below.
            RibbonButtonProfili.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2622)
            RibbonButtonProfili.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2623)
            ' Message 2624 is both this button's tooltip heading and the caption of
            ' RibbonPanelProfili on the next line.
            RibbonButtonProfili.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2624)
            RibbonPanelProfili.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2624)

            ' The caption 2621 comes from the middle of the profile caption run, between 2620 and
            ' 2622. The tooltip pair comes instead from the tooltip run: 2748 for the heading and
            ' 2749 for the body.
            RibbonButtonStaticoMultipla.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2621)
            RibbonButtonStaticoMultipla.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2748)
            RibbonButtonStaticoMultipla.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2749)

            ' The volume ids are not in property order. The panel is 100051, the button caption
            ' 100049, its heading 100050 and its body 100052. Sorted by id they read caption,
            ' heading, panel, body, which is the order to follow when adding a message to this
            ' group.
            RibbonPanelVolumi.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(100051)
            RibbonCalcoloVolumi.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(100049)
            RibbonCalcoloVolumi.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(100052)
            RibbonCalcoloVolumi.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(100050)

            ' Message 100041 gives both the caption and the tooltip heading of
            ' RibbonButtonCurveLivello. Message 100044 does the same for
            ' RibbonButtonArrotondamentoCurve.
            RibbonButtonCurveLivello.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(100041)
            RibbonButtonCurveLivello.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(100041)
            RibbonButtonCurveLivello.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(100047)

            RibbonButtonArrotondamentoCurve.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(100044)
            RibbonButtonArrotondamentoCurve.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(100044)
            RibbonButtonArrotondamentoCurve.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(100048)

            ' RibbonButtonPTCaratt is a separate control from RibbonButtonPtiCaratt further down.
            ' This one uses 388 and 1350; the other uses 387 and 389.
            RibbonButtonPTCaratt.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(388)
            RibbonButtonPTCaratt.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1350)

            ' RibbonButtonPuntiEqui gets caption 2594 and body 2595 but no ToolTipTitle, so its
            ' tooltip heading keeps its earlier value.
            RibbonButtonPuntiEqui.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2594)
            RibbonButtonPuntiEqui.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2595)

            ' Only the tooltip of RibbonButtonModTrattoCont is set here. Its caption comes later,
            ' from message 581, in the contour block.
            RibbonButtonModTrattoCont.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2681)
            RibbonButtonModTrattoCont.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2577)

            ' RibbonButton7Parametri and RibbonButtonAggiungeSistema get only captions, from the
            ' consecutive ids 2540 and 2541. No tooltip is written for either button.
            RibbonButton7Parametri.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2540)
            RibbonButtonAggiungeSistema.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2541)

            ' For RibbonButtonStaticoSingola the body is 63173, the heading 63192 and the caption
            ' 63174. The body id is one above 63172, which is the heading of RibbonButtonStopGo
            ' below. The two buttons' ids therefore interleave instead of forming one block each.
            RibbonButtonStaticoSingola.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(63173)
            RibbonButtonStaticoSingola.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(63192)
            RibbonButtonStaticoSingola.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(63174)

            RibbonButtonStopGo.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(63172)
            RibbonButtonStopGo.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(63193)
            RibbonButtonStopGo.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(63334)

            ' RibbonButtonPostprocessing gets only its caption, from 63153. Its tooltip is not
            ' written by this method.
            RibbonButtonPostprocessing.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(63153)

            ' Message 2521 is both the caption and the tooltip heading.
            RibbonButtonSistemaRiferimento.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2521)
            RibbonButtonSistemaRiferimento.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2754)
            RibbonButtonSistemaRiferimento.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2521)

            ' RibbonButtonPredefinito and RibbonButtonSistemaLocale take 2522 and 2523, the two
            ' ids after RibbonButtonSistemaRiferimento's 2521. Only their captions are set.
            RibbonButtonPredefinito.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2522)
            RibbonButtonSistemaLocale.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2523)

            ' Message 40342 is the panel caption. It is also the tooltip heading of both controls
            ' in the panel, RibbonBtnOpenFbSchemaDlg and RibbonCheckBoxFbSchemaOnOff.
            RibbonPanelFbookSchema.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(40342)
            RibbonBtnOpenFbSchemaDlg.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(40345)
            RibbonBtnOpenFbSchemaDlg.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(40342)
            RibbonBtnOpenFbSchemaDlg.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2744)

            ' The ribbon check box is localized through the same three properties as a button. Its
            ' body, 2745, is the id right after RibbonBtnOpenFbSchemaDlg's body 2744. Its caption,
            ' 40340, is separate from the panel's 40342 and the dialog button's 40345.
            RibbonCheckBoxFbSchemaOnOff.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(40340)
            RibbonCheckBoxFbSchemaOnOff.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(40342)
            RibbonCheckBoxFbSchemaOnOff.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2745)

            ' Both entries append "..." in code, like RibbonButtonConverCoord, so the dots show in
            ' every language. Their ids are consecutive, 2482 and 2483, and neither gets a tooltip
            ' here.
            RibbonButtontaslapuntitopo.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2482) & "..."
            RibbonButtonrototrasla2d3d.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2483) & "..."

            ' Message 2428 is both the caption and the tooltip heading.
            RibbonButtonEsportaFile.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2428)
            RibbonButtonEsportaFile.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2760)
            RibbonButtonEsportaFile.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2428)

            ' WarningLabel gets only its Text, from message 2366, which is read nowhere else in
            ' this method.
            WarningLabel.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2366)
            ' The orb menu entries that open a further step get "..." appended in code.
            ' RibbonOrbMenuItemSalva, RibbonOrbMenuItemRecenti, RibbonOrbMenuItemImporta,
            ' RibbonOrbMenuItemEsporta and the option buttons take the bare message. Message 1
            ' also captions RibbonButtonNewPtoTopo, there without dots.
            RibbonOrbMenuItemNuovo.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1) & "..."
            RibbonOrbMenuItemApri.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2) & "..."
            RibbonOrbMenuItemSalva.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(3)
            RibbonOrbMenuItemSalvaNome.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(6) & "..."
            RibbonOrbMenuItemSalvaCopia.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(7) & "..."
            RibbonOrbMenuItemRecenti.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(158)
            RibbonOrbMenuItemImporta.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(159)
            RibbonOrbMenuItemEsporta.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(160)
            RibbonOrbMenuItemImpostazioni.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(161) & "..."
            RibbonOrbMenuItemImpostaStili.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(414)
            ' The three orb option buttons take the consecutive captions 163, 164 and 165.
            ' Tooltips for RibbonOrbOptionButtonChiudi (166 and 167) and
            ' RibbonOrbOptionButtonConfig (795 and 796) are written near the end of the method.
            ' RibbonOrbOptionButtonGuida gets no tooltip at all here.
            RibbonOrbOptionButtonGuida.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(163)
            RibbonOrbOptionButtonConfig.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(164)
            RibbonOrbOptionButtonChiudi.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(165)
            ' RibbonButtonCubeA, RibbonButtonRW5 and RibbonButtonGeoGis take their headings from
            ' one run: 533, 534 and 535. Their captions and bodies are scattered: captions 34, 35
            ' and 38, bodies 806, 36 and 807. The matching import captions use 808 to 810 and the
            ' export captions 608 to 610. Each of these three names therefore has three separate
            ' caption messages that must be edited one by one.
            RibbonButtonCubeA.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(34)
            RibbonButtonCubeA.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(806)
            RibbonButtonCubeA.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(533)
            RibbonButtonRW5.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(35)
            RibbonButtonRW5.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(36)
            RibbonButtonRW5.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(534)
            RibbonButtonGeoGis.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(38)
            RibbonButtonGeoGis.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(807)
            RibbonButtonGeoGis.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(535)
            ' From RibbonButtonNewLib to RibbonButtonStampa1, most buttons take caption, body and
            ' heading as three ids in a row: 39 to 41, 44 to 46 and 47 to 49.
            ' RibbonButtonInsMappaWWW breaks the pattern, with caption 13 and tooltip ids 42 and
            ' 43. Message 13 is read only for that caption.
            RibbonButtonNewLib.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(39)
            RibbonButtonNewLib.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(40)
            RibbonButtonNewLib.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(41)
            RibbonButtonInsMappaWWW.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(13)
            RibbonButtonInsMappaWWW.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(42)
            RibbonButtonInsMappaWWW.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(43)
            RibbonButtonToAutoCAD.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(44)
            RibbonButtonToAutoCAD.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(45)
            RibbonButtonToAutoCAD.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(46)
            RibbonButtonStampa1.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(47)
            RibbonButtonStampa1.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(48)
            RibbonButtonStampa1.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(49)
            ' RibbonButtonDxfOut and RibbonButtonDXFIn only get their tooltips here. Their
            ' captions are set further down, from messages 800 and 799.
            RibbonButtonDxfOut.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(415)
            RibbonButtonDxfOut.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(416)
            RibbonButtonDXFIn.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(50)
            RibbonButtonDXFIn.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(659)
            ' RibbonButtonZoomLim's caption is 52, but its tooltip comes from 417 and 418 rather
            ' than 53 and 54. Those two belong to RibbonButtonZoomFin below.
            RibbonButtonZoomLim.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(52)
            RibbonButtonZoomLim.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(417)
            RibbonButtonZoomLim.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(418)
            ' RibbonButtonZoomFin takes caption 157, away from the low zoom ids, with body 53 and
            ' heading 54. The order here is body before heading, the reverse of ZoomLim's 417 body
            ' and 418 heading.
            RibbonButtonZoomFin.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(157)
            RibbonButtonZoomFin.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(53)
            RibbonButtonZoomFin.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(54)
            ' RibbonButtonZoomPto and RibbonButtonVistaFinZoom each use three consecutive ids, 55
            ' to 57 and 58 to 60, in the order caption, body, heading.
            RibbonButtonZoomPto.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(55)
            RibbonButtonZoomPto.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(56)
            RibbonButtonZoomPto.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(57)
            RibbonButtonVistaFinZoom.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(58)
            RibbonButtonVistaFinZoom.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(59)
            RibbonButtonVistaFinZoom.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(60)
            ' Only the tooltip of RibbonButtonImpPregeo1 is set here. Its caption comes later,
            ' from message 801.
            RibbonButtonImpPregeo1.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(419)
            RibbonButtonImpPregeo1.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(420)
            ' For the zoom-in, zoom-out and pan buttons, Text and ToolTipTitle share one message
            ' (61, 64 and 67), so the heading always matches the caption.
            RibbonButtonZoomPiu.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(61)
            RibbonButtonZoomPiu.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(62)
            RibbonButtonZoomPiu.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(61)
            RibbonButtonZoomMeno.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(64)
            RibbonButtonZoomMeno.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(65)
            RibbonButtonZoomMeno.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(64)
            RibbonButtonZoomPan.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(67)
            RibbonButtonZoomPan.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(68)
            RibbonButtonZoomPan.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(67)
            ' RibbonButtonCopia uses 70 to 72, and its panel RibbonPanelClip takes 69, the id just
            ' before. The body 71 is reused as the second line of BtnCopiaClip's tooltip, just as
            ' RibbonButtonIncolla's body 74 is reused by BtnIncollaClip.
            RibbonButtonCopia.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(70)
            RibbonButtonCopia.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(71)
            RibbonButtonCopia.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(72)
            RibbonPanelClip.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(69)
            ' RibbonButtonGestLayer uses 76 to 78 and is written before RibbonButtonIncolla, which
            ' uses 73 to 75. The line order here does not follow the ids. Its heading 78 is also
            ' the first line of btnLayer's toolbar tooltip.
            RibbonButtonGestLayer.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(76)
            RibbonButtonGestLayer.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(77)
            RibbonButtonGestLayer.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(78)
            RibbonButtonIncolla.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(73)
            RibbonButtonIncolla.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(74)
            RibbonButtonIncolla.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(75)
            ' RibbonButtonLayerDaEnt and RibbonButtonLayerSpostaSu use two consecutive triples, 79
            ' to 81 and 82 to 84, as caption, body and heading. The menu item
            ' SpostaSuLayerCorrenteToolStripMenuItem does not reuse 82 to 84; it has its own 732
            ' to 734.
            RibbonButtonLayerDaEnt.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(79)
            RibbonButtonLayerDaEnt.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(80)
            RibbonButtonLayerDaEnt.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(81)
            RibbonButtonLayerSpostaSu.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(82)
            RibbonButtonLayerSpostaSu.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(83)
            RibbonButtonLayerSpostaSu.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(84)
            ' The tooltip heading 251 is the same message used for RibbonPanelLayer and
            ' LayerToolStripMenuItem.
            RibbonButtonMenuLayer.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(85)
            RibbonButtonMenuLayer.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2753)
            RibbonButtonMenuLayer.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(251)
            ' From here on, each layer button uses one id for both caption and heading and the
            ' next id for the body: 86 and 87, 89 and 90, 92 and 93, 95 and 96, 98 and 99. The ids
            ' in between are not layer texts. 88 and 91 are the headings of RibbonTabMisure and
            ' RibbonTabModelli3D, and 94 and 97 are RibbonTabRaster's final body and heading.
            RibbonButtonLayerIsola.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(86)
            RibbonButtonLayerIsola.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(87)
            RibbonButtonLayerIsola.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(86)
            RibbonButtonLayerSpegni.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(89)
            RibbonButtonLayerSpegni.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(90)
            RibbonButtonLayerSpegni.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(89)
            ' RibbonButtonLayerBlocca uses 92 and 93. The menu item
            ' BloccaILayerSelezionatiToolStripMenuItem again has its own ids, 740 to 742.
            RibbonButtonLayerBlocca.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(92)
            RibbonButtonLayerBlocca.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(93)
            RibbonButtonLayerBlocca.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(92)
            ' Message 95 also captions AttivaTuttiILayerToolStripMenuItem, and body 96 is that
            ' menu item's second tooltip line. This button and that menu item therefore change
            ' together.
            RibbonButtonLayerOnTutti.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(95)
            RibbonButtonLayerOnTutti.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(96)
            RibbonButtonLayerOnTutti.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(95)
            ' In the same way, 98 captions SbloccaTuttiILayerToolStripMenuItem and 99 is its
            ' second tooltip line.
            RibbonButtonLayerSblTutti.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(98)
            RibbonButtonLayerSblTutti.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(99)
            RibbonButtonLayerSblTutti.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(98)
            ' Message 101 gives the panel caption, the button caption and the button's tooltip
            ' heading.
            RibbonPanelLingua.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(101)
            RibbonButtonLingua.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(101)
            RibbonButtonLingua.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2694)
            RibbonButtonLingua.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(101)
            ' The four main tabs keep captions and bodies in step, one for one: captions 148 to
            ' 151 and bodies 153 to 156. Their headings, 88, 63, 66 and 91, fall in gaps between
            ' the zoom and layer ids and do not follow that step.
            RibbonTabMisure.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(148)
            RibbonTabMisure.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(153)
            RibbonTabMisure.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(88)
            RibbonTabTopografia.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(149)
            RibbonTabTopografia.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(154)
            RibbonTabTopografia.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(63)
            RibbonTabContorni.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(150)
            RibbonTabContorni.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(155)
            RibbonTabContorni.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(66)
            ' Message 91 is RibbonTabModelli3D's heading. RibbonTabRaster.ToolTip also receives 91
            ' a few lines below, but that value is replaced by 94 later. In the end, 91 shows only
            ' on this tab.
            RibbonTabModelli3D.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(151)
            RibbonTabModelli3D.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(156)
            RibbonTabModelli3D.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(91)
            ' RibbonTabRaster's ToolTip is assigned again further down, from message 94, and that
            ' later line is the one the tab keeps. Its ToolTipTitle is set there again with the
            ' same 97, and its Text is only set there.
            RibbonTabRaster.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(91)
            RibbonTabRaster.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(97)
            ' RibbonTabPregeo's ToolTip and ToolTipTitle are assigned again further down, from 928
            ' and 929. Those later values are the ones that remain, together with the tab's
            ' caption from 927.
            RibbonTabPregeo.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(100)
            RibbonTabPregeo.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(421)
            ' The quick-access buttons from RibbonButtonNuovo to RibbonButtonVideo get tooltips
            ' only, in pairs from 206 to 219. The body is on the even id and the heading on the
            ' odd one: Nuovo 206 and 207, Apri 208 and 209, up to Video 218 and 219. Their
            ' captions are not set by this method.
            RibbonButtonNuovo.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(206)
            RibbonButtonNuovo.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(207)
            RibbonButtonApri.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(208)
            RibbonButtonApri.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(209)
            RibbonButtonSalva.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(210)
            RibbonButtonSalva.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(211)
            RibbonButtonUndo.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(212)
            RibbonButtonUndo.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(213)
            RibbonButtonStampa.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(214)
            RibbonButtonStampa.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(215)
            RibbonButtonHelp.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(216)
            RibbonButtonHelp.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(217)
            RibbonButtonVideo.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(218)
            RibbonButtonVideo.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(219)
            ' TabProgetto takes its caption and ToolTipText from 422 and 423. Unlike most toolbar
            ' buttons here, its tooltip is a single message with no second line joined by vbCrLf.
            TabProgetto.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(422)
            TabProgetto.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(423)
            ' RibbonTabInizio and RibbonTabCAD only get their tooltips here. Their captions come
            ' later, from messages 797 and 802.
            RibbonTabInizio.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(32)
            RibbonTabInizio.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(33)
            RibbonTabCAD.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(103)
            RibbonTabCAD.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(104)
            ' The separators carry text and are set like captions. RibbonSeparator1 further down
            ' shares message 1638 with RibbonOrbCopiaUtilità.
            RibbonSeparator2.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(532)
            ' These import captions use 808 to 810. The matching export buttons further down use
            ' 608 to 610, so the two sets are edited separately.
            RibbonButtonImportaCubeA.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(808)
            RibbonButtonImportaRW5.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(809)
            RibbonButtonImportaGeoGis.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(810)
            ' The import captions from RibbonButtonImpTHP to RibbonButtonImpCXF run from 536 to
            ' 544 in line order. RibbonButtonImpPtCloud breaks the run with 108101.
            ' RibbonSeparator3 then takes 545, the id right after the run.
            RibbonButtonImpTHP.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(536)
            ' Message 537 also captions RibbonButtonExpDXF. Message 543 captions both
            ' RibbonButtonImpShape and RibbonButtonExpShape. Changing either message renames the
            ' import and the export entry alike.
            RibbonButtonImpDXF.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(537)
            RibbonButtonImpPregeo.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(538)
            RibbonButtonImpEMP.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(539)
            RibbonButtonImpASCII.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(540)
            RibbonButtonMappaWWW.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(541)
            RibbonButtonImpGIS.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(542)
            RibbonButtonImpShape.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(543)
            RibbonButtonImpCXF.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(544)
            RibbonButtonImpPtCloud.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(108101)
            RibbonSeparator3.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(545)
            RibbonButtonExpDXF.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(537)
            ' The export captions continue after separator 545 with 546 and 547, and
            ' RibbonSeparator4 then takes 548. The editors that follow use 549 to 553. None of
            ' these lines sets a tooltip.
            RibbonButtonExpASCII.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(546)
            RibbonButtonExpBMP.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(547)
            RibbonSeparator4.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(548)
            RibbonButtonEditTipoLinea.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(549)
            RibbonButtonEditCampit.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(550)
            RibbonButtonEditSimbPto.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(551)
            RibbonButtonStileStampa.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(552)
            RibbonButtonStileQuote.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(553)
            ' The ribbon drawing buttons use consecutive triples of caption, body and heading:
            ' RibbonButtonDisLinea 168 to 170, RibbonButtonDisPoli 171 to 173 and
            ' RibbonButtonDisCerch 174 to 176. The scheme continues through RibbonButtonCerch3P
            ' 177 to 179 and RibbonButtonDisArco 182 to 184, up to RibbonButtonDisPoligono 203 to
            ' 205. Single-id captions sit between the triples: 180, 181, 185, 186 and the panel's
            ' 196. Within a triple the ids can be found by counting: 171 is the caption, 172 the
            ' body, 173 the heading.
            RibbonButtonDisLinea.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(168)
            RibbonButtonDisLinea.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(169)
            RibbonButtonDisLinea.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(170)
            RibbonButtonDisPoli.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(171)
            RibbonButtonDisPoli.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(172)
            RibbonButtonDisPoli.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(173)
            RibbonButtonDisCerch.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(174)
            RibbonButtonDisCerch.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(175)
            RibbonButtonDisCerch.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(176)
            ' LblStrumSnap shares message 125 with OsnapToolStripMenuItem. LblStrumPrinc shares
            ' 126 with PrincToolStripMenuItem.
            LblStrumSnap.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(125)
            LblStrumPrinc.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(126)
            ' BtnStrumReset takes 556, while BtnStrumAnnulla takes 127. The id 127 continues the
            ' run 124 to 126 used by LblIstruz, LblStrumSnap and LblStrumPrinc.
            BtnStrumReset.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(556)
            BtnStrumAnnulla.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(127)
            ' btnPianta gets its tooltip here and its caption a few lines below. The two
            ' assignments are independent, so their order does not matter.
            btnPianta.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(558) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(559)
            LblIstruz.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(124)
            ' LblOrto gets its caption here from 237 and its tooltip much later, from 239.
            ' lblSpessVideo and lblOpParam follow the same split. Their captions, 243 and 244, are
            ' set here, and their tooltips, 242 and 245, are set in the label block near LblElev.
            LblOrto.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(237)
            lblSpessVideo.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(243)
            lblOpParam.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(244)
            ' Only the caption is set here. The tooltip of ToolStripDropDownButtonBarre follows
            ' later, from message 247.
            ToolStripDropDownButtonBarre.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(246)
            ' lbl_scala_tit takes 272, the id between RibbonButtonCADspecchio's heading 271 and
            ' RibbonButtonCADscala's body 273. RibbonButtonCADscala takes its caption from 568
            ' instead.
            lbl_scala_tit.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(272)
            btnPianta.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(560)
            btnV3D.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(561)
            ' The first tooltip line repeats the caption message 561, followed by the body from
            ' 562.
            btnV3D.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(561) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(562)
            ' Message 938 is both the first line of this tooltip and the caption of
            ' RibbonPanelPregeoLib.
            btnFBook.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(938)
            btnFBook.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(938) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(2784)
            ' btnFinVert and btnFinOriz get single-line tooltips, 563 and 564, and no captions.
            ' Nothing is joined to them with vbCrLf.
            btnFinVert.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(563)
            btnFinOriz.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(564)
            ' These drawing buttons get only their captions here. Their ToolTip and ToolTipTitle
            ' are set much later, in the CAD block.
            RibbonButtonDisArco.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(182)
            RibbonButtonDisRett.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(187)
            RibbonButtonDisEllisse.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(190)
            RibbonButtonDisFaccia.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(193)
            RibbonButtonDisCampit.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(197)
            ' The panel caption 196 sits between RibbonButtonDisFaccia's heading 195 and
            ' RibbonButtonDisCampit's caption 197, inside the run of drawing triples.
            RibbonPanelCADDisegno.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(196)
            RibbonButtonDisPto.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(200)
            RibbonButtonDisPoligono.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(203)
            ' RibbonButtonDisTXTdin is the only button in this group that gets all three
            ' properties here, 226 to 228. RibbonButtonDisBarb (220) and RibbonButtonCreaSerie
            ' (229) get their tooltips in the CAD block further down. RibbonButtonDisTXTmulti (223
            ' to 225) is set entirely there.
            RibbonButtonDisTXTdin.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(226)
            RibbonButtonDisTXTdin.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(227)
            RibbonButtonDisTXTdin.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(228)
            RibbonButtonDisBarb.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(220)
            RibbonButtonCreaSerie.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(229)
            RibbonButtonImpBlocco.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(232)
            ' RibbonButtonCreaBlocco takes caption 254 here; its tooltip, 255 and 256, is written
            ' later. Its ids lie outside the 220 to 234 run used by the buttons just above it.
            RibbonButtonCreaBlocco.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(254)
            ' Message 257 also captions RibbonButtonCancCont. Messages 260 and 266 used just below
            ' are reused by RibbonButtonRasMove and RibbonButtonRasRotate.
            RibbonButtonCanc.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(257)
            RibbonButtonCADSposta.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(260)
            ' The CAD editing captions step by three from 257: RibbonButtonCanc 257,
            ' RibbonButtonCADSposta 260, RibbonButtonCADCopia 263, RibbonButtonCADRuota 266 and
            ' RibbonButtonCADspecchio 269. Each button's body and heading are the next two ids.
            ' RibbonButtonCADscala breaks the step by using 568.
            RibbonButtonCADCopia.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(263)
            RibbonButtonCADRuota.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(266)
            RibbonButtonCADspecchio.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(269)
            ' The caption of RibbonButtonCADscala comes from 568, while its tooltip uses 273 and
            ' 274.
            RibbonButtonCADscala.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(568)
            RibbonButtonCADscala.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(273)
            RibbonButtonCADscala.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(274)
            ' The step of three resumes at 275 with RibbonButtonCADallinea, then continues with
            ' 278, 281 and 284; RibbonButtonCADOffset's 284 is set later. RibbonButtonCADTaglia
            ' takes 287 and the panel caption takes 290. From RibbonButtonCADEstendi the triples
            ' restart at 291 and go on through 294, 297, 300, 303 and 306, up to
            ' RibbonButtonCopiaProp at 309.
            RibbonButtonCADallinea.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(275)
            RibbonButtonCADRacc.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(278)
            RibbonButtonCADCima.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(281)
            RibbonButtonCADTaglia.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(287)
            ' RibbonPanelModifCont is assigned again in the contour block with the same message,
            ' 290. The same message also captions RibbonPanelModifCAD and RibbonPanelModifRaster.
            RibbonPanelModifCont.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(290)
            RibbonButtonCADEstendi.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(291)
            RibbonButtonCADSpezza.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(294)
            RibbonButtonCADEsplodi.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(297)
            RibbonPanelModifCAD.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(290)
            RibbonButtonCADRaggrupa.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(300)
            RibbonButtonCADSepara.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(303)
            RibbonButtonCADProp.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(306)
            RibbonButtonCopiaProp.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(309)
            ' RibbonButtonEditPoli takes caption 317. Its tooltip, 318 and 319, is written in the
            ' CAD block, followed by the captions 320 to 328.
            RibbonButtonEditPoli.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(317)
            ' The captions of RibbonButtonMisDist and RibbonButtonMisAng are set again in the
            ' measurement block with the same ids, 335 and 339, where their tooltips are also
            ' filled in.
            RibbonButtonMisDist.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(335)
            RibbonButtonMisAng.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(339)
            ' The three panel captions 329, 330 and 331 come just before the measurement triples,
            ' which start at 332 with RibbonButtonMisCoord.
            RibbonPanelMisura.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(329)
            ' RibbonButtonListEnt uses 348 to 350. Its body 349 is also the second line of
            ' ToolStripButtonListEnt's tooltip, so editing 349 changes both controls.
            RibbonButtonListEnt.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(348)
            RibbonButtonListEnt.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(349)
            RibbonButtonListEnt.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(350)
            RibbonPanelCalcoli.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(330)
            RibbonPanelQuotature.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(331)
            ' These buttons use consecutive triples of caption, body and heading. They are
            ' RibbonButtonPropQuotatura 351 to 353, RibbonButtonQTOrizz 354 to 356,
            ' RibbonButtonQTVert 357 to 359, RibbonButtonQtAllin 360 to 362, RibbonButtonQtCurve
            ' 363 to 365 and RibbonButtonQtAltimetrie 366 to 368. RibbonButtonQtPianoCAD takes
            ' 369, near the end of the method.
            RibbonButtonPropQuotatura.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(351)
            RibbonButtonPropQuotatura.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(352)
            RibbonButtonPropQuotatura.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(353)
            RibbonButtonQTOrizz.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(354)
            RibbonButtonQTOrizz.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(355)
            RibbonButtonQTOrizz.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(356)
            RibbonButtonQTVert.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(357)
            RibbonButtonQTVert.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(358)
            RibbonButtonQTVert.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(359)
            RibbonButtonQtAllin.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(360)
            RibbonButtonQtAllin.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(361)
            RibbonButtonQtAllin.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(362)
            RibbonButtonQtCurve.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(363)
            RibbonButtonQtCurve.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(364)
            RibbonButtonQtCurve.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(365)
            RibbonButtonQtAltimetrie.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(366)
            RibbonButtonQtAltimetrie.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(367)
            RibbonButtonQtAltimetrie.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(368)
            RibbonButtonQtAgg.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(370)
            ' Message 1 is shared with RibbonOrbMenuItemNuovo, which appends "..." to it.
            RibbonButtonNewPtoTopo.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1)
            ' Message 375 is both the caption and the tooltip heading.
            RibbonButtonCogoPti.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(375)
            RibbonButtonCogoPti.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(376)
            RibbonButtonCogoPti.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(375)
            ' The COGO captions run from 377 to 386 in line order, one id per button. None of
            ' these buttons gets a tooltip here.
            RibbonButtonCOGO_Medio.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(377)
            RibbonButtonCOGO_Inter.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(378)
            RibbonButtonCOGO_Proiez.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(379)
            RibbonButtonCOGO_4rett.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(380)
            RibbonButtonCOGO_prolung.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(381)
            RibbonButtonCOGO_Squadro.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(382)
            RibbonButtonCOGO_Irraggiam.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(383)
            RibbonButtonCOGO_SvilArc.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(384)
            RibbonButtonCOGO_PicchCurva.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(385)
            RibbonButtonCOGO_IntPend.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(386)
            ' RibbonButtonPtiCaratt uses 387 for both caption and heading and 389 for the body.
            ' Editing 387 changes this caption and this heading together.
            RibbonButtonPtiCaratt.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(387)
            RibbonButtonPtiCaratt.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(389)
            RibbonButtonPtiCaratt.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(387)
            ' RibbonButtonPropPtiTopo uses the triple 390 to 392 as caption, body and heading. The
            ' panel caption on the next line, 253, is outside this run.
            RibbonButtonPropPtiTopo.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(390)
            RibbonButtonPropPtiTopo.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(391)
            RibbonButtonPropPtiTopo.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(392)
            RibbonPanelPuntiTopo.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(253)
            RibbonButtonTabPtiTopo.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(393)
            RibbonButtonTabPtiTopo.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(394)
            RibbonButtonTabPtiTopo.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(395)
            ' RibbonButtonEditorSimboli uses 396 to 398. RibbonButtonPuntiVicini below takes 2770
            ' for its caption and 2782 and 2783 for its tooltip, far from the 39x run.
            RibbonButtonEditorSimboli.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(396)
            RibbonButtonEditorSimboli.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(397)
            RibbonButtonEditorSimboli.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(398)
            RibbonButtonPuntiVicini.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2770)
            RibbonButtonPuntiVicini.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2782)
            RibbonButtonPuntiVicini.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2783)
            ' RibbonButtonRinominaPunti and RibbonButtonProprietàDaTesto share the tooltip heading
            ' 402.
            RibbonButtonRinominaPunti.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(399)
            RibbonButtonRinominaPunti.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(400)
            RibbonButtonRinominaPunti.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(402)
            RibbonButtonProprietàDaTesto.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(403)
            RibbonButtonProprietàDaTesto.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(404)
            RibbonButtonProprietàDaTesto.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(402)
            ' RibbonButtonOffsetTesti and RibbonButtonAssocia use consecutive triples, 406 to 408
            ' and 409 to 411. The two captions that follow, 412 and 413, continue the same run
            ' without tooltips.
            RibbonButtonOffsetTesti.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(406)
            RibbonButtonOffsetTesti.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(407)
            RibbonButtonOffsetTesti.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(408)
            RibbonButtonAssocia.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(409)
            RibbonButtonAssocia.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(410)
            RibbonButtonAssocia.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(411)
            ' One message, 2768, fills the caption, the tooltip body and the tooltip heading.
            RibbonButtonOperazioniVarie.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2768)
            RibbonButtonOperazioniVarie.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2768)
            RibbonButtonOperazioniVarie.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2768)
            RibbonButtonAssBlocco.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(412)
            RibbonButtonAssImg.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(413)
            ' The contour buttons take their tooltips from 1000 to 1059. Most use a body id and,
            ' two ids later, a heading: RibbonButtonContPart 1027 and 1029, RibbonButtonContFabb
            ' 1030 and 1032, RibbonButtonContH2O 1036 and 1038, RibbonButtonContStrad 1039 and
            ' 1041. RibbonButtonContAI is the exception, with body 1033 and heading 1034. The same
            ' spacing of three runs from RibbonButtonContNC at 1000 to RibbonButtonDividiCont at
            ' 1057.
            RibbonButtonContPart.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(569)
            RibbonButtonContPart.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1027)
            RibbonButtonContPart.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1029)
            RibbonButtonContFabb.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(570)
            RibbonButtonContFabb.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1030)
            RibbonButtonContFabb.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1032)
            RibbonButtonContAI.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(571)
            RibbonButtonContAI.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1033)
            RibbonButtonContAI.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1034)
            ' The panel caption 572 sits between RibbonButtonContAI's caption 571 and
            ' RibbonButtonContH2O's caption 573, so not every id in this caption run belongs to a
            ' button.
            RibbonPanelContEDM.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(572)
            RibbonButtonContH2O.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(573)
            RibbonButtonContH2O.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1036)
            RibbonButtonContH2O.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1038)
            RibbonButtonContStrad.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(574)
            RibbonButtonContStrad.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1039)
            RibbonButtonContStrad.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1041)
            ' RibbonButtonDTMVinc and RibbonButtonDTMVinc1 share the tooltip body 844 but differ
            ' in caption and heading.
            RibbonButtonDTMVinc.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(575)
            RibbonButtonDTMVinc.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(844)
            RibbonButtonDTMVinc.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2478)
            ' This is the second assignment of this caption. It uses the same 576 as the one near
            ' the top, so the visible text is the same either way.
            RibbonButtonDTMEscl.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(576)
            ' Message 137 also captions ProprietaToolStripMenuItem in the context menu.
            RibbonButtonPropCont.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(137)
            RibbonButtonPropCont.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1042)
            RibbonButtonPropCont.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1044)
            ' RibbonButtonCancCont's tooltip, body 1045 and heading 1047, comes from the contour
            ' range, even though its caption 257 is shared with RibbonButtonCanc.
            RibbonButtonCancCont.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(257)
            RibbonButtonCancCont.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1045)
            RibbonButtonCancCont.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1047)
            ' The contour editing captions follow each other from 577 to 581. They belong to
            ' RibbonButtonInserPtoCont, RibbonButtonElimPtoCont, RibbonButtonAggSeriePtiCont,
            ' RibbonButtonDividiCont and RibbonButtonModTrattoCont. The DTM captions continue the
            ' run at 582 to 585.
            RibbonButtonInserPtoCont.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(577)
            RibbonButtonInserPtoCont.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1048)
            RibbonButtonInserPtoCont.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1050)
            RibbonButtonElimPtoCont.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(578)
            RibbonButtonElimPtoCont.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1051)
            RibbonButtonElimPtoCont.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1053)
            RibbonButtonAggSeriePtiCont.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(579)
            RibbonButtonAggSeriePtiCont.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1054)
            RibbonButtonAggSeriePtiCont.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1056)
            RibbonPanelModifCont.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(290)
            RibbonButtonDividiCont.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(580)
            RibbonButtonDividiCont.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1057)
            RibbonButtonDividiCont.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1059)
            RibbonButtonModTrattoCont.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(581)
            ' The DTM tooltips mostly come from 842 to 851. RibbonButtonElabDTM uses 842 and 843.
            ' RibbonButtonDTMVinc and RibbonButtonDTMVinc1 share body 844, RibbonButtonDTMEscl and
            ' RibbonButtonDTMEscl1 share 847 and 848, and RibbonButtonDTMInvert uses 850 and 851.
            ' RibbonButtonDTMVinc is the only one whose heading, 2478, lies outside that range.
            RibbonButtonElabDTM.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(582)
            RibbonButtonElabDTM.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(842)
            RibbonButtonElabDTM.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(843)
            RibbonButtonDTMVinc1.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(583)
            RibbonButtonDTMVinc1.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(844)
            RibbonButtonDTMVinc1.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(846)
            ' RibbonButtonDTMEscl1 uses the same tooltip pair, 847 and 848, as
            ' RibbonButtonDTMEscl.
            RibbonButtonDTMEscl1.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(584)
            RibbonButtonDTMEscl1.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(847)
            RibbonButtonDTMEscl1.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(848)
            RibbonButtonDTMInvert.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(585)
            RibbonButtonDTMInvert.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(850)
            RibbonButtonDTMInvert.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(851)
            ' RibbonPanelCurveLiv takes 854. RibbonButtonPoliCurve then uses caption 587 with
            ' tooltip 855 and 856. The caption 587 follows the contour caption run that ends at
            ' 585, not the 85x run of its own tooltip.
            RibbonPanelCurveLiv.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(854)
            RibbonButtonPoliCurve.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(587)
            RibbonButtonPoliCurve.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(855)
            RibbonButtonPoliCurve.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(856)
            ' RibbonButtonCurvePoli uses caption 857, heading 858 and body 922.
            ' RibbonButtonCurveSpline uses caption 859, body 924 and heading 926. Their bodies and
            ' the spline heading lie after 921, the last raster id in this method, so the curve
            ' texts are split across two ranges.
            RibbonButtonCurvePoli.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(857)
            RibbonButtonCurvePoli.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(922)
            RibbonButtonCurvePoli.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(858)
            RibbonButtonCurveSpline.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(859)
            RibbonButtonCurveSpline.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(924)
            RibbonButtonCurveSpline.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(926)
            ' These are the RibbonTabRaster values that remain, because they run after the earlier
            ' ones. The ToolTip becomes 94 instead of 91, and the ToolTipTitle stays 97.
            RibbonTabRaster.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(860)
            RibbonTabRaster.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(94)
            RibbonTabRaster.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(97)
            RibbonPanelRasterInOut.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(861)
            ' The raster buttons keep the order caption, body, heading, but the gap before the
            ' heading varies. RibbonButtonRasOpen is fully consecutive, 862 to 864.
            ' RibbonButtonRasScan has 865, 866 and 869, and RibbonButtonRasExport has 870, 871 and
            ' 873. These ids cannot be derived with a fixed step.
            RibbonButtonRasOpen.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(862)
            RibbonButtonRasOpen.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(863)
            RibbonButtonRasOpen.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(864)
            RibbonButtonRasScan.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(865)
            RibbonButtonRasScan.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(866)
            RibbonButtonRasScan.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(869)
            RibbonButtonRasExport.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(870)
            RibbonButtonRasExport.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(871)
            RibbonButtonRasExport.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(873)
            RibbonButtonRasterCut.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(874)
            RibbonButtonRasterCut.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(875)
            RibbonButtonRasterCut.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(877)
            RibbonButtonRasterPaste.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(878)
            RibbonButtonRasterPaste.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(879)
            RibbonButtonRasterPaste.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(881)
            RibbonButtonRasterCanc.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(882)
            RibbonButtonRasterCanc.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(883)
            RibbonButtonRasterCanc.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(885)
            ' Messages 290, 306, 260 and 266 in this raster block are shared with the CAD panel,
            ' the CAD properties button and the CAD move and rotate buttons.
            RibbonPanelModifRaster.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(290)
            RibbonButtonPropRaster.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(306)
            RibbonButtonPropRaster.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(886)
            RibbonButtonPropRaster.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(888)
            RibbonButtonRasMove.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(260)
            RibbonButtonRasMove.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(889)
            RibbonButtonRasMove.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(891)
            RibbonButtonRasRotate.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(266)
            RibbonButtonRasRotate.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(892)
            RibbonButtonRasRotate.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(894)
            ' RibbonButtonRasCrop (898, 899, 901) and RibbonButtonRasRidim (902, 903, 905) keep
            ' the order caption, body, heading. RibbonButtonUnisci reverses it, with body 906,
            ' heading 908 and caption 909. RibbonButtonFactScale takes caption 2697 from outside
            ' the range, while its tooltip stays at 911 and 913.
            RibbonButtonRasCrop.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(898)
            RibbonButtonRasCrop.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(899)
            RibbonButtonRasCrop.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(901)
            RibbonButtonRasRidim.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(902)
            RibbonButtonRasRidim.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(903)
            RibbonButtonRasRidim.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(905)
            RibbonButtonUnisci.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(909)
            RibbonButtonUnisci.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(906)
            RibbonButtonUnisci.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(908)
            RibbonButtonFactScale.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2697)
            RibbonButtonFactScale.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(911)
            RibbonButtonFactScale.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(913)
            RibbonButtonOrdine.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(914)
            RibbonButtonOrdine.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(915)
            RibbonButtonOrdine.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(916)
            ' RibbonButtonRasterPP and RibbonButtonRasterSP share messages 315 and 316 with
            ' RibbonButtonPrimoPiano and RibbonButtonSecondoPiano.
            RibbonButtonRasterPP.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(315)
            RibbonButtonRasterSP.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(316)
            ' RibbonButtonRasCapovolgi uses the consecutive triple 917 to 919.
            ' RibbonButtonRasCapVert and RibbonButtonRasVapOriz take the next two ids, 920 and
            ' 921, as captions only.
            RibbonButtonRasCapovolgi.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(917)
            RibbonButtonRasCapovolgi.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(918)
            RibbonButtonRasCapovolgi.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(919)
            RibbonButtonRasCapVert.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(920)
            RibbonButtonRasVapOriz.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(921)
            ' Message 253 is also the caption of RibbonPanelPuntiTopo.
            PuntiTopograficiToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(253)
            ' The context menu selection entries get captions only, from 129, 131, 133, 135 and
            ' 136, and ProprietaToolStripMenuItem takes 137 below. No tooltip is written for these
            ' menu items.
            ConfermaSelezioneToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(129)
            AnnullaSelezioneToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(131)
            InvertiSelezioneToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(133)
            SelezionaTuttoToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(135)
            SelezioneRapidaToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(136)
            ProprietaToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(137)
            RibbonButtonExpCube.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(608)
            RibbonButtonExpRW5.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(609)
            RibbonButtonExpGeoGis.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(610)
            ' RibbonPanelTrasformazioni takes 611, and its two buttons take 612 and 613. Each
            ' button uses one id for both caption and heading, plus a body from the tooltip run:
            ' 2755 and 2756.
            RibbonPanelTrasformazioni.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(611)
            RibbonButtonRoto.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(612)
            RibbonButtonRoto.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2755)
            RibbonButtonRoto.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(612)
            RibbonButtonConversione.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(613)
            RibbonButtonConversione.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2756)
            RibbonButtonConversione.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(613)
            OsnapToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(125)
            ' These menu captions use 248, 249, 250 and 252. TbMisToolStripMenuItem takes 649 from
            ' outside that run. The id 251 goes to LayerToolStripMenuItem, which is written near
            ' the end of the method.
            CadDisToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(248)
            CadModifToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(249)
            TbMisToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(649)
            VisteToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(250)
            PrincToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(126)
            GestioneProgettoToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(252)
            ' The caption ids 1074 to 1077 are spread over the method. 1074 goes to
            ' RibbonButtonExpGoogle here. 1075 goes to RibbonButtonExpPregeo, 1076 to
            ' RibbonButtonDataBase and 1077 to RibbonPanelDB, all written near the end.
            RibbonButtonExpGoogle.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1074)
            ' ToolStripButton1 and btnCalcolatrice get single-line tooltips, from 123 and 660.
            ' btnLogComandi joins 661 and 662 into two lines.
            ToolStripButton1.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(123)
            btnCalcolatrice.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(660)
            btnLogComandi.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(661) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(662)
            ' LblListDescr takes 663, but LblListCode takes 607, not 664. BtnAnnulla then
            ' continues the run with 665 and 666.
            LblListDescr.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(663)
            LblListCode.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(607)
            ' BtnAnnulla's ToolTipText is a single message, 666, with no heading line. It is a
            ' different control from BtnStrumAnnulla, whose caption comes from 127.
            BtnAnnulla.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(665)
            BtnAnnulla.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(666)
            ' The toolbar tooltip is the ribbon heading followed by the body. Message 374 is
            ' RibbonButtonNewPtoTopo's ToolTipTitle and 373 its ToolTip, set on the next two
            ' lines. Change both sides together to keep them alike.
            BtnNuovoPtoTopo.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(374) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(373)
            RibbonButtonNewPtoTopo.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(373)
            RibbonButtonNewPtoTopo.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(374)
            ' The second line, 391, is the ToolTip of RibbonButtonPropPtiTopo.
            BtnPropPtoTopo.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(676) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(391)
            ' The second line, 394, is the ToolTip of RibbonButtonTabPtiTopo.
            BtnTabellaPuntiTopo.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(677) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(394)
            ' BtnArchPunti's tooltip is built only from its own ids, 678 and 679. The two point
            ' buttons above reuse ribbon bodies instead.
            BtnArchPunti.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(678) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(679)
            ' tbSelGestProgetto and tbZoomGestProgetto share the second tooltip line, 680.
            tbSelGestProgetto.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(110) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(680)
            tbZoomGestProgetto.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(681) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(680)
            ' Three messages joined by two vbCrLf give a three-line tooltip: 682, 683 and 684.
            tbRegenAutoProject.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(682) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(683) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(684)
            ' tbRegenTreeProject has a two-line tooltip from 685 and 686. With
            ' tbRegenAutoProject's three lines above, the ids 682 to 686 are divided between these
            ' two buttons.
            tbRegenTreeProject.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(685) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(686)
            TabStrumenti.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(554)
            LblStrumZoom.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(687)
            ' This toolbar tooltip is 418, a line break, then 417. RibbonButtonZoomLim uses the
            ' same pair as its ToolTipTitle and ToolTip, so both controls show the same heading
            ' and body. ZoomFin (54 then 53) and ZoomPto (57 then 56) follow the same rule.
            ' Editing one of these messages changes the ribbon button and the toolbar button
            ' together.
            ToolStripButtonZoomLim.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(418) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(417)
            ToolStripButtonZoomFin.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(54) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(53)
            ToolStripButtonZoomPto.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(57) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(56)
            ' The first line, 688, is specific to this button. The body, 59, is shared with
            ' RibbonButtonVistaFinZoom's ToolTip.
            ToolStripButtonFinZoom.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(688) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(59)
            ' The zoom-in, zoom-out and pan toolbar tooltips start with 61, 64 and 67. Each of
            ' these ids is both the caption and the heading of RibbonButtonZoomPiu,
            ' RibbonButtonZoomMeno or RibbonButtonZoomPan. The second lines are the ribbon bodies
            ' 62, 65 and 68. Editing 61 therefore changes a ribbon caption, a ribbon heading and a
            ' toolbar tooltip at once.
            ToolStripButtonZoomPi.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(61) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(62)
            ToolStripButtonZoomMe.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(64) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(65) & vbCrLf
            ToolStripButton8.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(67) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(68)
            ' Each snap button takes one message in a row starting at 689, so btnOsnap1 is 689 and
            ' BtnOsnap12 is 700. BtnOsnap13 takes two messages, 701 and 702, so from there on the
            ' id is no longer 688 plus the button number. BtnOsnap14 uses 703, not 702.
            btnOsnap1.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(689)
            BtnOsnap2.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(690)
            BtnOsnap3.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(691)
            BtnOsnap4.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(692)
            BtnOsnap5.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(693)
            BtnOsnap6.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(694)
            BtnOsnap7.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(695)
            BtnOsnap8.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(696)
            BtnOsnap9.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(697)
            BtnOsnap10.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(698)
            BtnOsnap11.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(699)
            BtnOsnap12.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(700)
            BtnOsnap13.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(701) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(702)
            BtnOsnap14.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(703)
            ' The drawing toolbar tooltips take their own lines from one run, 704 to 725, in line
            ' order. Most buttons use two ids from it, a heading and a body, as BtnDisLine does
            ' with 704 and 705. A button whose first line is borrowed from a ribbon heading uses
            ' only one id from the run: BtnDisPoli takes 706, btnEllisse 715, btnPunto 716 and
            ' BtnTestoDin 721.
            BtnDisLine.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(704) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(705)
            ' The first line, 173, is RibbonButtonDisPoli's ToolTipTitle.
            BtnDisPoli.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(173) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(706)
            ' btnPoligono, btnRettangolo, btnArco3P and BtnDisCerchCR use their own pairs, 707 to
            ' 714. They do not use the ribbon ids of RibbonButtonDisPoligono, RibbonButtonDisRett,
            ' RibbonButtonDisArco or RibbonButtonDisCerch, so those ribbon tooltips and these
            ' toolbar tooltips can differ.
            btnPoligono.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(707) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(708)
            btnRettangolo.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(709) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(710)
            btnArco3P.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(711) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(712)
            BtnDisCerchCR.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(713) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(714)
            ' The first lines of these tooltips reuse ribbon headings: 192 from
            ' RibbonButtonDisEllisse and 202 from RibbonButtonDisPto. Further down, 228 comes from
            ' RibbonButtonDisTXTdin.
            btnEllisse.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(192) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(715)
            btnPunto.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(202) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(716)
            ' btnCampitura (717 and 718), btnTesto (719 and 720), btnFaccia3D (722 and 723) and
            ' btnBarbetta (724 and 725) use pairs found only on the toolbar. The id 721 between
            ' them is BtnTestoDin's body.
            btnCampitura.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(717) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(718)
            btnTesto.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(719) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(720)
            BtnTestoDin.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(228) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(721)
            btnFaccia3D.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(722) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(723)
            btnBarbetta.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(724) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(725)
            ' The measurement toolbar tooltips mirror the ribbon measurement buttons as heading
            ' then body. MisCoord is 334 and 333, MisDist 338 and 336, MisArea 344 and 343, and
            ' MisVol 347 and 346. MisAngle uses 337 as heading, while RibbonButtonMisAng uses 341,
            ' so those two headings differ.
            ToolStripButtonMisCoord.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(334) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(333)
            ToolStripButtonMisDist.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(338) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(336)
            ToolStripButtonMisAngle.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(337) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(340)
            ToolStripButtonMisArea.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(344) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(343)
            ToolStripButtonMisVol.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(347) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(346)
            ' ToolStripButtonListEnt starts with its own heading, 726, and reuses
            ' RibbonButtonListEnt's body, 349, as the second line.
            ToolStripButtonListEnt.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(726) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(349) & vbCrLf
            ' BtnCopiaClip and BtnIncollaClip put their own first lines, 727 and 728, above the
            ' bodies 71 and 74 of RibbonButtonCopia and RibbonButtonIncolla.
            BtnCopiaClip.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(727) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(71)
            BtnIncollaClip.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(728) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(74)
            ' The heading 308 and the body 307 are RibbonButtonCADProp's ToolTipTitle and ToolTip.
            BtnPropCAD.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(308) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(307)
            ' BtnCopiaProp uses its own first line, 729, and RibbonButtonCopiaProp's body, 310.
            ' btnLayer turns this around, with RibbonButtonGestLayer's heading 78 as the first
            ' line and its own 730 as the body. btn_cmd_layer has a single line, 731.
            BtnCopiaProp.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(729) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(310)
            btnLayer.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(78) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(730)
            btn_cmd_layer.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(731)
            ' Message 81 is both the caption and the first tooltip line. The second line, 80, is
            ' RibbonButtonLayerDaEnt's ToolTip.
            LayerDaEntToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(81)
            LayerDaEntToolStripMenuItem.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(81) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(80)
            SpostaSuLayerCorrenteToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(732)
            SpostaSuLayerCorrenteToolStripMenuItem.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(733) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(734)
            ' IsolaILayerToolStripMenuItem borrows the caption 86 from RibbonButtonLayerIsola but
            ' has its own tooltip lines, 735 and 736.
            IsolaILayerToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(86)
            IsolaILayerToolStripMenuItem.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(735) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(736)
            ' The caption 334 is the same message as the first line of this button's tooltip.
            ToolStripButtonMisCoord.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(334)
            ' The layer menu items borrow their captions from the ribbon in only some cases.
            ' IsolaILayer, AttivaTutti and SbloccaTutti use 86, 95 and 98, while
            ' SpegniILayerSelezionati and BloccaILayerSelezionati use their own 737 and 740. All
            ' of their first tooltip lines are menu-specific: 735, 738, 741, 743 and 744.
            SpegniILayerSelezionatiToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(737)
            SpegniILayerSelezionatiToolStripMenuItem.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(738) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(739)
            BloccaILayerSelezionatiToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(740)
            BloccaILayerSelezionatiToolStripMenuItem.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(741) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(742)
            AttivaTuttiILayerToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(95)
            AttivaTuttiILayerToolStripMenuItem.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(743) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(96)
            SbloccaTuttiILayerToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(98)
            SbloccaTuttiILayerToolStripMenuItem.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(744) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(99)
            btnOnOff.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(745) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(746)
            ' btnCancella, btnSposta and btnCopia start their tooltips with 259, 262 and 265, the
            ' ribbon headings of RibbonButtonCanc, RibbonButtonCADSposta and RibbonButtonCADCopia.
            ' From btnRuota on, most of the modify toolbar uses its own pairs, from 750 upwards,
            ' instead of the ribbon headings.
            btnCancella.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(259) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(747)
            btnSposta.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(262) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(748)
            btnCopia.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(265) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(749)
            btnRuota.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(750) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(751)
            btnSpecchio.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(752) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(753)
            btnScala.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(754) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(755)
            ' btnAllinea has a three-line tooltip from 756, 757 and 758, so btnCima's pair starts
            ' at 759.
            btnAllinea.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(756) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(757) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(758)
            btnCima.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(759) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(760)
            ' btnRaccorda's first line is 804, outside the 750 to 778 run. Its second line, 761,
            ' stays in the run, between btnCima's 760 and btnOffset's 762.
            btnRaccorda.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(804) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(761)
            btnOffset.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(762) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(763)
            btnTaglia.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(764) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(765)
            btnEstendi.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(766) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(767)
            btnSpezza.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(768) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(769)
            ' The first line, 299, is RibbonButtonCADEsplodi's ToolTipTitle.
            btnEsplodi.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(299) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(770)
            ' btnPrimoPiano and btnSecondoPiano have separate tooltips, 771 and 772 against 773
            ' and 774. Their ribbon counterparts share a single pair.
            btnPrimoPiano.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(771) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(772)
            btnSecondoPiano.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(773) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(774)
            btnRaggruppa.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(775) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(776)
            btnSepara.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(777) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(778)
            ' The nine line-style entries use 779 to 787 in a fixed order: Nera, Rossa and Verde
            ' within Continua, then within Tratteggiata, then within Punteggiata.
            ' LineaRossaTratteggiata, for example, is 779 plus 3 for the second pattern plus 1 for
            ' the second name, which gives 783.
            LineaNeraContinuaToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(779)
            LineaRossaContinuaToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(780)
            LineaVerdeContinuaToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(781)
            LineaNeraTratteggiataToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(782)
            LineaRossaTratteggiataToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(783)
            LineaVerdeTratteggiataToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(784)
            LineaNeraPunteggiataToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(785)
            LineaRossaPunteggiataToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(786)
            LineaVerdePunteggiataToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(787)
            ' The next three menu items take 788 to 790, the ids right after the line-style run,
            ' and get captions only.
            AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(788)
            SequenzaPuntiToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(789)
            FineTracciamentoContornoToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(790)
            ' " 0.00" is a literal, not a formatted number, so it shows a dot as the decimal
            ' separator in every culture.
            LblElev.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(236) & " 0.00"
            LblElev.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(238) & vbCrLf & CubeOfficeAppCore.MsgLoaderImp.GetMsg(791)
            LblOrto.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(239)
            ' LblPolar and LblOsnap take their captions from 792 and 793, right after 791. Their
            ' tooltips, 240 and 241, come from the older run beside LblOrto's 239.
            LblPolar.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(792)
            LblPolar.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(240)
            LblOsnap.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(793)
            LblOsnap.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(241)
            ' These two lines complete the labels whose captions were set earlier: lblSpessVideo
            ' from 243 and lblOpParam from 244. Their tooltips, 242 and 245, lie on either side of
            ' those caption ids.
            lblSpessVideo.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(242)
            lblOpParam.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(245)
            ToolStripDropDownButtonBarre.ToolTipText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(247)
            LayerToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(251)
            ZoomToolStripMenuItem.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(687)
            ' OrbText is set on Ribbon1 itself rather than on an item, from 794. That id sits just
            ' before the option-button tooltips 795 and 796.
            Ribbon1.OrbText = CubeOfficeAppCore.MsgLoaderImp.GetMsg(794)
            ' These lines complete the orb option buttons whose captions were set near the top.
            ' RibbonOrbOptionButtonChiudi gets 166 and 167, right after its caption 165.
            ' RibbonOrbOptionButtonConfig gets 795 and 796, from a different range.
            RibbonOrbOptionButtonChiudi.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(166)
            RibbonOrbOptionButtonChiudi.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(167)
            RibbonOrbOptionButtonConfig.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(795)
            RibbonOrbOptionButtonConfig.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(796)
            RibbonTabInizio.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(797)
            ' RibbonPanelInOut takes 798, between RibbonTabInizio's caption 797 and the DXF
            ' captions 799 and 800.
            RibbonPanelInOut.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(798)
            RibbonButtonDXFIn.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(799)
            RibbonButtonDxfOut.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(800)
            RibbonButtonExpPregeo.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1075)
            ' RibbonButtonDataBase gets caption 1076 and tooltip ids 2692 and 2693. The two
            ' buttons after it, RibbonButtonCaricaDB and RibbonButtonGestioneDB, take captions
            ' only, from 90057 and 90059.
            RibbonButtonDataBase.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1076)
            RibbonButtonDataBase.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2692)
            RibbonButtonDataBase.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2693)
            RibbonButtonCaricaDB.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(90057)
            RibbonButtonGestioneDB.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(90059)

            RibbonButtonImpPregeo1.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(801)
            ' Message 687 captions RibbonPanelVista, LblStrumZoom, ZoomToolStripMenuItem and
            ' RibbonButtonVistaAltro. The button appends " ..." with a leading space, unlike the
            ' other entries.
            RibbonPanelVista.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(687)
            RibbonButtonVistaAltro.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(687) & " ..."
            RibbonButtonVistaAltro.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(687)
            RibbonButtonVistaAltro.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2752)
            ' RibbonPanelDB takes 1077, the id after RibbonButtonDataBase's caption 1076.
            RibbonPanelDB.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1077)
            RibbonPanelLayer.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(251)
            RibbonTabCAD.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(802)
            RibbonButtonCerch3P.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(177)
            ' This repeats the 175 already assigned to RibbonButtonDisCerch's ToolTip in the
            ' drawing block, so the value is the same either way.
            RibbonButtonDisCerch.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(175)
            RibbonButtonCerch3P.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(179)
            ' RibbonButtonCerch2P and RibbonButtonCerchTTR take 180 and 181, one id each with no
            ' tooltip. This is why RibbonButtonDisArco's triple starts at 182.
            RibbonButtonCerch2P.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(180)
            RibbonButtonCerchTTR.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(181)
            ' These lines complete RibbonButtonDisArco, whose caption 182 was set in the drawing
            ' block, with body 183 and heading 184. The two buttons after it take 185 and 186 as
            ' captions only.
            RibbonButtonDisArco.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(183)
            RibbonButtonDisArco.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(184)
            RibbonButtonArcoCeRa.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(185)
            RibbonButtonArcoInFi.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(186)
            ' RibbonButtonDisRett, captioned earlier from 187, gets 188 and 189 here.
            ' RibbonButtonDisEllisse gets body 191 on the next line, and its heading 192 a few
            ' lines further down.
            RibbonButtonDisRett.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(188)
            RibbonButtonDisRett.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(189)
            RibbonButtonDisEllisse.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(191)
            ' This completes RibbonButtonCerch3P's tooltip, whose heading is set a few lines up.
            ' The lines are independent and can be regrouped.
            RibbonButtonCerch3P.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(178)
            RibbonButtonDisEllisse.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(192)
            ' The remaining drawing buttons get body and heading from the two ids after the
            ' caption set earlier. RibbonButtonDisFaccia has caption 193 and gets 194 and 195.
            ' RibbonButtonDisCampit (197) gets 198 and 199, RibbonButtonDisPto (200) gets 201 and
            ' 202, RibbonButtonDisPoligono (203) gets 204 and 205, and RibbonButtonDisBarb (220)
            ' gets 221 and 222.
            RibbonButtonDisFaccia.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(194)
            RibbonButtonDisFaccia.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(195)
            RibbonButtonDisCampit.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(198)
            RibbonButtonDisCampit.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(199)
            RibbonButtonDisPto.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(201)
            RibbonButtonDisPto.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(202)
            RibbonButtonDisPoligono.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(204)
            RibbonButtonDisPoligono.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(205)
            RibbonButtonDisBarb.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(221)
            RibbonButtonDisBarb.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(222)
            ' RibbonButtonDisTXTmulti is set entirely here, from 223 to 225. Its ids fill the gap
            ' between RibbonButtonDisBarb's 220 to 222 and RibbonButtonDisTXTdin's 226 to 228.
            RibbonButtonDisTXTmulti.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(223)
            RibbonButtonDisTXTmulti.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(224)
            RibbonButtonDisTXTmulti.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(225)
            ' RibbonButtonCreaSerie, RibbonButtonImpBlocco and RibbonButtonCreaBlocco get the two
            ' ids after their captions 229, 232 and 254. This completes triples begun in the
            ' drawing block.
            RibbonButtonCreaSerie.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(230)
            RibbonButtonCreaSerie.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(231)
            RibbonButtonImpBlocco.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(233)
            RibbonButtonImpBlocco.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(234)
            RibbonButtonCreaBlocco.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(255)
            RibbonButtonCreaBlocco.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(256)
            ' From RibbonButtonCanc to RibbonButtonCopiaProp, each CAD button gets body and
            ' heading as caption plus one and caption plus two. Canc, with caption 257, gets 258
            ' and 259. CADSposta (260) gets 261 and 262, and so on up to CopiaProp (309), which
            ' gets 310 and 311. The headings 259, 262, 265 and 299 also serve as the first lines
            ' of toolbar tooltips.
            RibbonButtonCanc.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(258)
            RibbonButtonCanc.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(259)
            RibbonButtonCADSposta.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(261)
            RibbonButtonCADSposta.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(262)
            RibbonButtonCADCopia.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(264)
            RibbonButtonCADCopia.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(265)
            RibbonButtonCADRuota.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(267)
            RibbonButtonCADRuota.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(268)
            RibbonButtonCADspecchio.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(270)
            RibbonButtonCADspecchio.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(271)
            RibbonButtonCADallinea.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(276)
            RibbonButtonCADallinea.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(277)
            RibbonButtonCADRacc.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(279)
            RibbonButtonCADRacc.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(280)
            RibbonButtonCADCima.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(282)
            RibbonButtonCADCima.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(283)
            ' RibbonButtonCADOffset is set entirely here, from 284 to 286. Its ids fill its slot
            ' between RibbonButtonCADCima's 281 to 283 and RibbonButtonCADTaglia's 287 to 289.
            ' Unlike its neighbours, its caption is not written in the earlier CAD block.
            RibbonButtonCADOffset.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(284)
            RibbonButtonCADOffset.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(285)
            RibbonButtonCADOffset.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(286)
            RibbonButtonCADTaglia.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(288)
            RibbonButtonCADTaglia.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(289)
            RibbonButtonCADEstendi.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(292)
            RibbonButtonCADEstendi.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(293)
            RibbonButtonCADSpezza.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(295)
            RibbonButtonCADSpezza.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(296)
            RibbonButtonCADEsplodi.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(298)
            RibbonButtonCADEsplodi.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(299)
            RibbonButtonCADRaggrupa.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(301)
            RibbonButtonCADRaggrupa.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(302)
            RibbonButtonCADSepara.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(304)
            RibbonButtonCADSepara.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(305)
            RibbonButtonCADProp.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(307)
            RibbonButtonCADProp.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(308)
            RibbonButtonCopiaProp.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(310)
            RibbonButtonCopiaProp.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(311)
            ' RibbonButtonPrimoPiano and RibbonButtonSecondoPiano share the tooltip body 313 and
            ' the heading 314. They differ only in caption, 315 and 316.
            RibbonButtonPrimoPiano.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(313)
            RibbonButtonSecondoPiano.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(313)
            RibbonButtonPrimoPiano.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(314)
            RibbonButtonSecondoPiano.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(314)
            RibbonButtonPrimoPiano.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(315)
            RibbonButtonSecondoPiano.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(316)
            ' RibbonButtonEditPoli's tooltip, 318 and 319, completes the triple started by caption
            ' 317. The next nine lines are captions only, 320 to 328, one id each.
            RibbonButtonEditPoli.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(318)
            RibbonButtonEditPoli.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(319)
            RibbonButtonInsVertPoli.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(320)
            RibbonButtonRimVertPoli.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(321)
            RibbonButtonRaccVPoli.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(322)
            RibbonButtonUniLinee.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(323)
            RibbonButtonUnisciPoli.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(324)
            RibbonButtonPerimetra.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(325)
            RibbonButtonPoliVinc.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(326)
            RibbonButtonOrtoPoli.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(327)
            RibbonButtonPoliInQuota.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(328)
            ' These are the final values for RibbonTabPregeo and override the tooltip set near the
            ' top.
            RibbonTabPregeo.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(927)
            RibbonTabPregeo.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(928)
            RibbonTabPregeo.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(929)

            ' Most Pregeo buttons use four ids each: caption, body, one id this method does not
            ' read, then heading. RibbonButtonPregeoStart has 931, 932 and 934, and
            ' RibbonButtonGestLibP has 939, 940 and 942. Panel captions take the ids between
            ' groups of buttons: 930, 938, 951, 972 and 985.
            RibbonPanelPregeoProg.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(930)
            RibbonButtonPregeoStart.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(931)
            RibbonButtonPregeoStart.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(932)
            RibbonButtonPregeoStart.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(934)

            RibbonPanelPregeoLib.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(938)
            RibbonButtonGestLibP.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(939)
            RibbonButtonGestLibP.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(940)
            RibbonButtonGestLibP.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(942)

            RibbonButtonPregeoIN.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(943)
            RibbonButtonPregeoIN.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(944)
            RibbonButtonPregeoIN.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(946)

            RibbonButtonContOut.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(947)
            RibbonButtonContOut.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(948)
            RibbonButtonContOut.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(950)

            ' RibbonPanelTafMis takes 951. The five buttons after it have their captions four ids
            ' apart: 952, 956, 960, 964 and 968. Each heading is three above its caption, for
            ' example 952 and 955.
            RibbonPanelTafMis.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(951)
            RibbonButtonVerifMis.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(952)
            RibbonButtonVerifMis.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(953)
            RibbonButtonVerifMis.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(955)
            RibbonButtonArchMis.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(956)
            RibbonButtonArchMis.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(957)
            RibbonButtonArchMis.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(959)
            RibbonButtonVerifTAF.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(960)
            RibbonButtonVerifTAF.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(961)
            RibbonButtonVerifTAF.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(963)
            RibbonButtonArchTAF.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(964)
            RibbonButtonArchTAF.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(965)
            RibbonButtonArchTAF.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(967)
            RibbonButtonMonogrPF.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(968)
            RibbonButtonMonogrPF.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(969)
            RibbonButtonMonogrPF.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(971)
            ' RibbonPanelPV_PD takes 972. Its three buttons use 973 to 984 in the same four-id
            ' pattern: RibbonButtonNuovoPV 973, 974, 976, RibbonButtonNuovoPD 977, 978, 980, and
            ' RibbonButtonCancPVPD 981, 982, 984.
            RibbonPanelPV_PD.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(972)
            RibbonButtonNuovoPV.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(973)
            RibbonButtonNuovoPV.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(974)
            RibbonButtonNuovoPV.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(976)
            RibbonButtonNuovoPD.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(977)
            RibbonButtonNuovoPD.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(978)
            RibbonButtonNuovoPD.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(980)
            RibbonButtonCancPVPD.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(981)
            RibbonButtonCancPVPD.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(982)
            RibbonButtonCancPVPD.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(984)
            ' RibbonButtonImpEDM and RibbonButtonPropAgg break the four-id pattern, with three
            ' consecutive ids each: 986 to 988 and 989 to 991. RibbonButtonFirmaPDF and
            ' RibbonButtonSisterOut return to it, with 992, 993, 995 and 996, 997, 999.
            RibbonPanelEDM.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(985)
            RibbonButtonImpEDM.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(986)
            RibbonButtonImpEDM.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(987)
            RibbonButtonImpEDM.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(988)
            RibbonButtonPropAgg.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(989)
            RibbonButtonPropAgg.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(990)
            RibbonButtonPropAgg.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(991)
            RibbonButtonFirmaPDF.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(992)
            RibbonButtonFirmaPDF.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(993)
            RibbonButtonFirmaPDF.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(995)
            RibbonButtonSisterOut.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(996)
            RibbonButtonSisterOut.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(997)
            RibbonButtonSisterOut.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(999)
            ' Each measurement button gets its caption, body and heading from messages 332 to 347.
            ' The captions of MisDist and MisAng repeat the earlier assignments with the same ids.
            RibbonButtonMisCoord.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(332)
            RibbonButtonMisCoord.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(333)
            RibbonButtonMisCoord.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(334)
            RibbonButtonMisDist.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(335)
            RibbonButtonMisDist.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(336)
            ' RibbonButtonMisDist's heading is 338, not 337. The id 337 is read only as the first
            ' tooltip line of ToolStripButtonMisAngle.
            RibbonButtonMisDist.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(338)
            RibbonButtonMisAng.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(339)
            RibbonButtonMisAng.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(340)
            RibbonButtonMisAng.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(341)
            RibbonButtonMisArea.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(342)
            RibbonButtonMisArea.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(343)
            RibbonButtonMisArea.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(344)
            RibbonButtonMisVol.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(345)
            RibbonButtonMisVol.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(346)
            RibbonButtonMisVol.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(347)
            ' RibbonButtonQtPianoCAD gets only its caption, 369, the id right after
            ' RibbonButtonQtAltimetrie's triple 366 to 368.
            RibbonButtonQtPianoCAD.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(369)
            ' This completes RibbonButtonQtAgg, whose caption was set earlier from message 370.
            RibbonButtonQtAgg.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(371)
            RibbonButtonQtAgg.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(372)
            ' These contour buttons only get tooltips here. Their captions are not set by this
            ' method.
            RibbonButtonContNC.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1000)
            RibbonButtonContNC.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1002)
            ' The nine buttons from RibbonButtonContNC to RibbonButtonContVP use body and heading
            ' pairs spaced three apart, from 1000 and 1002 up to 1024 and 1026. The next body in
            ' that sequence, 1027, belongs to RibbonButtonContPart.
            RibbonButtonContRC.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1003)
            RibbonButtonContRC.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1005)
            RibbonButtonContVC.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1006)
            RibbonButtonContVC.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1008)
            RibbonButtonContNT.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1009)
            RibbonButtonContNT.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1011)
            RibbonButtonContRT.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1012)
            RibbonButtonContRT.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1014)
            RibbonButtonContVT.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1015)
            RibbonButtonContVT.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1017)
            RibbonButtonContNP.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1018)
            RibbonButtonContNP.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1020)
            RibbonButtonContRP.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1021)
            RibbonButtonContRP.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1023)
            RibbonButtonContVP.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1024)
            RibbonButtonContVP.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1026)
            RibbonButtonExpShape.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(543)
            ' The dots are appended in code here too, as with the other orb entries.
            RibbonOrbMenuCheckUpdates.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1577) & "..."
            ' RibbonButtonEditaLibretto takes caption 1588 with tooltip 2757 and 2758.
            ' RibbonButtonImportaFile takes caption 1589, body 2759 and the same 1589 as its
            ' heading. RibbonButtonNuovoLibretto then takes 1591, with no tooltip.
            RibbonButtonEditaLibretto.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1588)
            RibbonButtonEditaLibretto.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2757)
            RibbonButtonEditaLibretto.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2758)
            RibbonButtonImportaFile.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1589)
            RibbonButtonImportaFile.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2759)
            RibbonButtonImportaFile.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1589)
            ' RibbonButtonCompensazioneAltimetrica draws on three separate ranges: caption 2652,
            ' body 2761 and heading 40482.
            RibbonButtonCompensazioneAltimetrica.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2652)
            RibbonButtonCompensazioneAltimetrica.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2761)
            RibbonButtonCompensazioneAltimetrica.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(40482)
            RibbonButtonNuovoLibretto.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1591)
            RibbonPanelLibrettoCampagna.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(40141)
            ' The six buttons from RibbonButtonChiamaLibretto to
            ' RibbonButtonLivellazioneGeometrica take captions only, from 1608 to 1613 in line
            ' order.
            RibbonButtonChiamaLibretto.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1608)
            RibbonButtonCaricaLibretto.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1609)
            RibbonButtonVedilibretto.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1610)
            RibbonButtonAccorpaLibretti.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1611)
            RibbonButtonLivellazioneTrigonometrica.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1612)
            RibbonButtonLivellazioneGeometrica.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1613)
            ' The caption id 11501 lies far from the other orb ids nearby: 1577 for the updates
            ' entry, and 1637 and 1638 for the entries below.
            RibbonOrbMenuAttivazione.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(11501) & "..."
            ' Message 1638 is shared with RibbonSeparator1 two lines below.
            RibbonOrbCopiaUtilità.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1638)
            RibbonOrbGestioneLavoro.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1637) & "..."
            RibbonSeparator1.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1638)
            ' RibbonButtonCopiaImmagine and RibbonButtonCopiaDB continue after 1638 with 1639 and
            ' 1640. RibbonButtonCopiaGeoide takes 2707, from another range.
            RibbonButtonCopiaImmagine.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1639)
            RibbonButtonCopiaDB.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1640)
            RibbonButtonCopiaGeoide.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2707)
            ' RibbonButtonEGSI takes only a caption, from 2476. Its tooltip is not written by this
            ' method.
            RibbonButtonEGSI.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2476)
            ' RibbonButtonContAutomatico uses 2518 for its caption. Its tooltip uses 2746 and
            ' 2747, the pair that follows the schema controls' 2744 and 2745.
            RibbonButtonContAutomatico.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2518)
            RibbonButtonContAutomatico.ToolTip = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2746)
            RibbonButtonContAutomatico.ToolTipTitle = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2747)
            ' RibbonOrbRelNotes takes 2530 with no dots appended, unlike RibbonOrbMenuCheckUpdates
            ' and RibbonOrbMenuAttivazione above.
            RibbonOrbRelNotes.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2530)
            RibbonButtonDownloadLevel.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2654)

            ' The three Monitoraggio texts use 107000 to 107002: 107000 for the tab, 107001 for
            ' the button and 107002 for the panel. They are the last lookups in the Try, so an
            ' exception raised anywhere above leaves them with their earlier texts.
            RibbonPanelGestioneMonitoraggio.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(107002)
            RibbonTabMonitoraggio.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(107000)
            RibbonButtonProgettiMonitoraggio.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(107001)

        Catch ex As Exception
            ' Only the exception message is shown, not its type or stack trace, and nothing is
            ' retried. After one failure, the interface stays partly untranslated until this
            ' method runs again.
            MessageBox.Show(ex.Message)
        Finally
            ' This runs whether or not an exception occurred. A wParam of 1 switches repainting
            ' back on. If this line were dropped or moved into the Try, a single failing lookup
            ' would leave the main window ignoring paint requests.
            WinAPI.SendMessageA(Me.Handle, WinAPI.WM_SETREDRAW, CType(1, IntPtr), CType(0, IntPtr))
            ' Switching WM_SETREDRAW back on does not repaint what changed while drawing was off.
            ' Refresh invalidates the form and its child controls and redraws them at once.
            ' Without it, old captions would stay on screen until something else caused a paint.
            Me.Refresh()
        End Try

    End Sub

End Class

' Settings dialogs and view plumbing for the main ribbon window. ImpostazioniGenerali,
' StiliQuotatura and StilidiStampa each fill a modal form from the current global state and show
' it. Unless var_global.Annulla is set afterwards, the first two copy the edited values back into
' globals, My.Settings and ribbon controls, and the general settings path then relays out and
' regenerates the graphics. The remaining methods pass regeneration, buffer upgrades, bitmap
' updates, view initialisation and screen refresh to the 2D and 3D CAD windows, skipping a window
' that is Nothing or not active. TrovaMaxMin merges the extents of the active document's entity
' collections and stores them in the 2D or 3D view transform.
Imports AppShared
Imports AppSharedCS
Imports System.Math
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.MdlAppInterop
Imports CubeOfficeAppCore.var_global
Imports CubeCore
Imports CubeCore.gConst
Imports CubeCore.UserInteractionMode

Imports Cube3D.Gui2D
Imports CubeCore.GeoAppMode
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeCore.Logging
Imports CubeNativeUtilsInterop.Interop

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

#Region " Vars "
    'Variabili globali impostazioni e piccola barra
    'Variabili di Impostazione
    '2D

    'variabili stili di stampa 
#End Region 'Vars

#Region " Private "
#End Region 'Private

#Region " Public "

#End Region 'Public

#Region " Methods "
    ''' <summary>
    ''' Modal general-settings editor. It loads globals and settings into frmImpostazioni, shows it,
    ''' and on confirmation writes the values back in the same grouping. It saves My.Settings once,
    ''' then calls LayoutByVariabili and RigeneraGrafica so the new values take effect on screen.
    ''' Cancel is detected through var_global.Annulla after ShowDialog returns.
    ''' </summary>
    Friend Sub ImpostazioniGenerali()

        Dim rl As CubeLayers = var_global.getActiveDocument.GetLayers

        Dim frm As New CubeOfficeAppCore.frmImpostazioni

        'Imposta il 2D
        frm.DimFontTB.Text = My.Settings.DimFontTB.MyOutFormat("0.00")
        frm.DimFontGrid.Text = My.Settings.DimFontGrid.MyOutFormat("0.00")
        frm.OpTablet.Checked = var_global.TabletMode
        frm.DimFontModoRil.Text = PtDimEtic.ToString.Trim

        ' The swatch shows the colour, while the colour index itself travels in Tag and Text. On
        ' confirm, the index is read back from Text.
        frm.lbl_colore.BackColor = GlobalColorTable.GlobalColorTable.ColorTable(ColorMng.SfondoGrafica)
        frm.lbl_colore.Tag = ColorMng.SfondoGrafica
        frm.lbl_colore.Text = ColorMng.SfondoGrafica.ToString.Trim()

        frm_colori.checkBackgroundColor(ColorMng.SfondoGrafica, frm.lbl_colore)

        ' DimCursore is 1-based and the list is 0-based. A DimCursore of 3 selects item 2, and the
        ' confirm branch adds the 1 back.
        frm.ListDimCurs.SelectedIndex = DimCursore - 1
        ' Axis rotation is shown negated and in user angle units. The confirm branch applies the
        ' inverse (UAngToRad, then times -1), so an unchanged field round-trips to the same
        ' RotazAssi.
        frm.TxtRotazAssi.Text = (-1.0 * RadToUAng(RotazAssi)).MyOutFormat(dec_ang)
        frm.txtFattZoom.Text = FattZoom.MyOutFormat("0")
        frm.ListInfoDin.SelectedIndex = InfoCursore

        ' The check box mirrors whether the IntelliList timer is running. On confirm, the timer
        ' itself is started or stopped.
        If TimerIntelliList.Enabled = True Then
            frm.opIntelliList.Checked = True
        Else
            frm.opIntelliList.Checked = False
        End If
        frm.opSpessVideo.Checked = SpessoriVideo
        frm.opIconaAssi.Checked = IconaAssi
        frm.opFaccia3D.Checked = TriangleFill
        frm.opBordoRaster.Checked = RasterBordo
        frm.OpZoomRasON.Checked = ZoomRasON
        frm.ListQualRaster.SelectedIndex = My.Settings.RasterQuality
        frm.OpRas3D.Checked = Ras3D_ON
        frm.opOrto.Checked = Ortho
        frm.opOsnap.Checked = SnapOggetto
        frm.opCurvePoli.Checked = CurvePoli
        ' Osnap is used with indices 1 through 14, one check box per index.
        frm.opOsnap1.Checked = Osnap(1)
        frm.opOsnap2.Checked = Osnap(2)
        frm.opOsnap3.Checked = Osnap(3)
        frm.opOsnap4.Checked = Osnap(4)
        frm.opOsnap5.Checked = Osnap(5)
        frm.opOsnap6.Checked = Osnap(6)
        frm.opOsnap7.Checked = Osnap(7)
        frm.opOsnap8.Checked = Osnap(8)
        frm.opOsnap9.Checked = Osnap(9)
        frm.opOsnap10.Checked = Osnap(10)
        frm.opOsnap11.Checked = Osnap(11)
        frm.opOsnap12.Checked = Osnap(12)
        frm.opOsnap13.Checked = Osnap(13)
        frm.opOsnap14.Checked = Osnap(14)
        frm.txtDimOsnap.Text = DimSimbOsnap.MyOutFormat("0")
        frm.txtDimSa.Text = dim_sa.MyOutFormat("0")
        frm.opPuntPolar.Checked = PuntPolare
        ' The polar step is held in radians and shown in user angle units with dec_ang decimals.
        frm.txtPassoPuntPolar.Text = RadToUAng(PassoPuntPolare).MyOutFormat(dec_ang)
        ' Only the matching option is checked here. On confirm, SistCat is derived solely from
        ' opSistCart.
        If SistCat = True Then
            frm.OpSistCatasto.Checked = True
        Else
            frm.opSistCart.Checked = True
        End If
        ' Elevation is held in metres and shown in the local unit. It is converted back with
        ' ValueFromLocalUnittoMeter on confirm.
        frm.TxtElevazione.Text = ValueFromMeterToLocalUnit(Elevazione, dec_coord)
        frm.ListModoQuota.SelectedIndex = ModoQuota

        rl.LayerByIndexNoThrow(ParamLayer)


        Dim Econf As CalcR2S2D
        Dim RealMinX As Double
        Dim RealMaxX As Double
        Dim RealMinY As Double
        Dim RealMaxY As Double
        Econf = mCAD2DWindow.R2S2D
        RealMinX = Econf.GetVwpMinX
        RealMaxX = Econf.GetVwpMaxX
        RealMinY = Econf.GetVwpMinY
        RealMaxY = Econf.GetVwpMaxY()
        ' Forces the Y parameter step to match the X step each time the dialog opens.
        ParamPassoY = ParamPassoX

        'Impostazione Autosave
        If My.Settings.MinAutosave > 0 Then
            frm.OpAutosave.Checked = True
            frm.TxtMinAutosave.Text = My.Settings.MinAutosave.ToString.Trim
        Else
            frm.OpAutosave.Checked = False
            frm.TxtMinAutosave.Text = "10"
        End If

        frm.ListVerAutoCAD.SelectedIndex = My.Settings.AcadVer

        ' ShowDialog blocks until the form closes. The branch below relies on var_global.Annulla,
        ' not on the DialogResult.
        frm.ShowDialog()
        If var_global.Annulla = True Then
            ' The flag is reset so that a stale cancel cannot make the next dialog discard its
            ' changes.
            var_global.Annulla = False
            frm.Close()
            frm.Dispose()
        Else
            ' Val parses leading numeric text and yields 0 for non-numeric input, so a bad entry
            ' is stored as 0 rather than raising.
            My.Settings.DimFontTB = Val(frm.DimFontTB.Text)
            My.Settings.DimFontGrid = Val(frm.DimFontGrid.Text)
            var_global.TabletMode = frm.OpTablet.Checked
            My.Settings.TabletMode = var_global.TabletMode
            ' Unlike Val, CInt throws on non-numeric text. That would abort the confirm branch
            ' before My.Settings.Save runs.
            PtDimEtic = CInt(frm.DimFontModoRil.Text)

            'Precisione angolo
            Teta = Val(frm.ListPrecGen.Text)
            My.Settings.teta = Teta

            ' Converts the label text back to the colour index, as set when the form was filled or
            ' as changed in the dialog.
            ColorMng.SfondoGrafica = Convert.ToInt16(frm.lbl_colore.Text)

            ' Index 7 is resolved to 255 or 0 from the current table entry 7, and entry 7 is then
            ' rewritten. Example: choosing 7 while entry 7 is White gives 255 and entry 7 becomes
            ' Black. Choosing 7 while it is not White gives 0 and entry 7 becomes White.
            If (ColorMng.SfondoGrafica = 7) Then
                Dim bkLine As Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                If (bkLine = Color.White) Then
                    ColorMng.SfondoGrafica = 255
                Else
                    ColorMng.SfondoGrafica = 0
                End If
            End If
            ' Any background index other than 0 sets table entry 7 to Black.
            If (ColorMng.SfondoGrafica = 0) Then
                GlobalColorTable.GlobalColorTable.ColorTable(7) = Color.White
            Else
                GlobalColorTable.GlobalColorTable.ColorTable(7) = Color.Black
            End If

            My.Settings.SfondoGrafica = ColorMng.SfondoGrafica

            ' Both picture boxes take the table colour of the chosen index. The off-screen buffers
            ' copy that colour so redraws paint the same background; buffers not yet created are
            ' skipped.
            mCAD2DWindow.PicCADPianta.BackColor = GlobalColorTable.GlobalColorTable.ColorTable(ColorMng.SfondoGrafica)
            mCAD3DWindow.PicCAD3D.BackColor = GlobalColorTable.GlobalColorTable.ColorTable(ColorMng.SfondoGrafica)
            If (Not IsNothing(mCAD2DWindow.GBuffers)) Then
                mCAD2DWindow.GBuffers.BkColor2D = mCAD2DWindow.PicCADPianta.BackColor
            End If
            If (Not IsNothing(mCAD3DWindow.GBuffers)) Then
                mCAD3DWindow.GBuffers.BkColor3D = mCAD3DWindow.PicCAD3D.BackColor
            End If

            ' Converts the 0-based selection back to the 1-based DimCursore, e.g. item 2 gives 3.
            DimCursore = frm.ListDimCurs.SelectedIndex + 1

            My.Settings.DimCursore = DimCursore

            InfoCursore = frm.ListInfoDin.SelectedIndex
            My.Settings.InfoCursore = InfoCursore

            RotazAssi = UAngToRad(Val(frm.TxtRotazAssi.Text)) * -1

            If frm.opIntelliList.Checked = True Then
                TimerIntelliList.Enabled = True
            Else
                TimerIntelliList.Enabled = False
            End If
            ' The setting is persisted from the timer state, so it matches what is actually
            ' running.
            My.Settings.IntelliList = TimerIntelliList.Enabled

            FattZoom = Val(frm.txtFattZoom.Text)
            My.Settings.FattZoom = FattZoom
            SpessoriVideo = frm.opSpessVideo.Checked
            IconaAssi = frm.opIconaAssi.Checked

            TriangleFill = frm.opFaccia3D.Checked
            RasterBordo = frm.opBordoRaster.Checked
            ZoomRasON = frm.OpZoomRasON.Checked
            My.Settings.ZoomRasON = ZoomRasON
            My.Settings.RasterQuality = frm.ListQualRaster.SelectedIndex
            Ras3D_ON = frm.OpRas3D.Checked
            My.Settings.Ras3D_ON = Ras3D_ON

            ' These snap and display toggles are updated in memory only and are not written to
            ' My.Settings here.
            Ortho = frm.opOrto.Checked
            SnapOggetto = frm.opOsnap.Checked
            CurvePoli = frm.opCurvePoli.Checked
            Osnap(1) = frm.opOsnap1.Checked
            Osnap(2) = frm.opOsnap2.Checked
            Osnap(3) = frm.opOsnap3.Checked
            Osnap(4) = frm.opOsnap4.Checked
            Osnap(5) = frm.opOsnap5.Checked
            Osnap(6) = frm.opOsnap6.Checked
            Osnap(7) = frm.opOsnap7.Checked
            Osnap(8) = frm.opOsnap8.Checked
            Osnap(9) = frm.opOsnap9.Checked
            Osnap(10) = frm.opOsnap10.Checked
            Osnap(11) = frm.opOsnap11.Checked
            Osnap(12) = frm.opOsnap12.Checked
            Osnap(13) = frm.opOsnap13.Checked
            Osnap(14) = frm.opOsnap14.Checked


            ' Ribbon snap buttons are synced for all 14 indices, and the OpOsnap controls for
            ' indices 1 to 8. This happens before AttivaDisattivaSnapOggetto runs.
            btnOsnap1.Checked = Osnap(1)
            BtnOsnap2.Checked = Osnap(2)
            BtnOsnap3.Checked = Osnap(3)
            BtnOsnap4.Checked = Osnap(4)
            BtnOsnap5.Checked = Osnap(5)
            BtnOsnap6.Checked = Osnap(6)
            BtnOsnap7.Checked = Osnap(7)
            BtnOsnap8.Checked = Osnap(8)
            BtnOsnap9.Checked = Osnap(9)
            BtnOsnap10.Checked = Osnap(10)
            BtnOsnap11.Checked = Osnap(11)
            BtnOsnap12.Checked = Osnap(12)
            BtnOsnap13.Checked = Osnap(13)
            BtnOsnap14.Checked = Osnap(14)

            OpOsnap1.Checked = Osnap(1)
            OpOsnap2.Checked = Osnap(2)
            OpOsnap3.Checked = Osnap(3)
            OpOsnap4.Checked = Osnap(4)
            OpOsnap5.Checked = Osnap(5)
            OpOsnap6.Checked = Osnap(6)
            OpOsnap7.Checked = Osnap(7)
            OpOsnap8.Checked = Osnap(8)

            AttivaDisattivaSnapOggetto()

            ' Convert.ToInt16 throws on empty or non-numeric text and on values outside the Int16
            ' range.
            DimSimbOsnap = Convert.ToInt16(frm.txtDimOsnap.Text)
            My.Settings.dimSimbSnap = DimSimbOsnap
            dim_sa = Convert.ToInt16(frm.txtDimSa.Text)
            My.Settings.dim_sa = dim_sa
            PuntPolare = frm.opPuntPolar.Checked
            PassoPuntPolare = UAngToRad(Val(frm.txtPassoPuntPolar.Text))

            ' Cadastral mode is used whenever the cartesian option is unchecked.
            If frm.opSistCart.Checked = True Then
                SistCat = False
            Else
                SistCat = True
            End If
            Elevazione = ValueFromLocalUnittoMeter(frm.TxtElevazione)
            ' The elevation label combines a localized message prefix with the elevation converted
            ' back to the local unit.
            LblElev.Text = MsgLoaderImp.GetMsg(236) & ValueFromMeterToLocalUnit(Elevazione, dec_coord)
            ModoQuota = frm.ListModoQuota.SelectedIndex
            'Impostazione Autosave
            If frm.OpAutosave.Checked Then
                ' The timer interval is fixed at 60000 ms, one minute, whatever number of minutes
                ' was entered. The minute count goes only to My.Settings.
                My.Settings.MinAutosave = Convert.ToInt16(frm.TxtMinAutosave.Text)
                TimerAutosave.Interval = 60000
                TimerAutosave.Enabled = True
            Else
                My.Settings.MinAutosave = 0
                TimerAutosave.Enabled = False
            End If
            My.Settings.AcadVer = frm.ListVerAutoCAD.SelectedIndex

            ' A single Save follows all the assignments above, so settings are persisted together.
            My.Settings.Save()
            frm.Close()
            frm.Dispose()
            ' After the form is disposed, layout is recomputed and CharFact is set to the plan
            ' scale. A full (non-fast) regeneration then redraws both windows with the new values.
            LayoutByVariabili()
            CharFact = ScalaPianta
            RigeneraGrafica(False)
        End If



    End Sub
    ''' <summary>
    ''' Edits the dimension-style globals through frm_StileQt. Values are shown with dec_mis
    ''' decimals and read back with Val, which turns non-numeric text into 0. Nothing is written to
    ''' My.Settings here.
    ''' </summary>
    Friend Sub StiliQuotatura()

        Dim F As New CubeOfficeAppCore.frm_StileQt()

        F.txt_offset1.Text = DMOffSet1.MyOutFormat(dec_mis)
        F.txt_offset2.Text = DMOffSet2.MyOutFormat(dec_mis)
        F.txt_DimSimb.Text = DMSimb.MyOutFormat(dec_mis)
        F.txt_DimFont.Text = DMHText.MyOutFormat(dec_mis)
        F.txt_Prefix.Text = DMPrefix
        F.txt_Suffix.Text = DMSuffix
        F.ListFont.Text = DMFont
        F.ListPosiz.SelectedIndex = DMPosQt
        F.ListPrecDec.SelectedIndex = DMPrec
        F.ListSimboli.SelectedIndex = DMTipoSimb
        F.ListSopprimi.SelectedIndex = DMSopprimi
        ' A DMTpSimbQt from 0 to 4 checks the matching option. Any other value leaves all five
        ' unchecked.
        Select Case DMTpSimbQt
            Case 0
                F.OpSimbAlti0.Checked = True
            Case 1
                F.OpSimbAlti1.Checked = True
            Case 2
                F.OpSimbAlti2.Checked = True
            Case 3
                F.OpSimbAlti3.Checked = True
            Case 4
                F.OpSimbAlti4.Checked = True
        End Select
        F.TxtDimSimbAltim.Text = DMSimbQt.MyOutFormat(dec_mis)

        F.ShowDialog()
        ' On cancel, the flag is cleared after disposal so the next dialog starts with Annulla
        ' False.
        If var_global.Annulla = True Then
            F.Close()
            F.Dispose()
            var_global.Annulla = False
        Else
            DMOffSet1 = Val(F.txt_offset1.Text)
            DMOffSet2 = Val(F.txt_offset2.Text)
            DMSimb = Val(F.txt_DimSimb.Text)
            DMHText = Val(F.txt_DimFont.Text)
            DMPrefix = F.txt_Prefix.Text
            DMSuffix = F.txt_Suffix.Text
            DMFont = F.ListFont.Text
            DMPosQt = F.ListPosiz.SelectedIndex
            DMPrec = F.ListPrecDec.SelectedIndex
            DMTipoSimb = F.ListSimboli.SelectedIndex
            DMSopprimi = F.ListSopprimi.SelectedIndex
            DMSimbQt = Val(F.TxtDimSimbAltim.Text)
            ' The first checked option wins. If none is checked, DMTpSimbQt keeps its previous
            ' value.
            If F.OpSimbAlti0.Checked = True Then
                DMTpSimbQt = 0
            ElseIf F.OpSimbAlti1.Checked = True Then
                DMTpSimbQt = 1
            ElseIf F.OpSimbAlti2.Checked = True Then
                DMTpSimbQt = 2
            ElseIf F.OpSimbAlti3.Checked = True Then
                DMTpSimbQt = 3
            ElseIf F.OpSimbAlti4.Checked = True Then
                DMTpSimbQt = 4
            End If

            F.Close()
            F.Dispose()
        End If


    End Sub
    ''' <summary>
    ''' Opens the print dialog for the active window on its second tab. It is prefilled with the
    ''' plan scale as ratio text (ScalaPianta 500 gives "1:500") and with the viewport extents. The
    ''' extents always come from the 2D window's transform, whichever window is active. Nothing is
    ''' read back, and Close and Dispose run however the dialog was dismissed.
    ''' </summary>
    Friend Sub StilidiStampa()

        Dim WID As AppWindowIDs.ActiveWindowEnum
        WID = getActiveWindow()

        Dim fStampa As New CubeOfficeAppCore.frm_stampa(WID)

        fStampa.TabControl1.SelectTab("TabPage2")
        fStampa.ListScale.Text = "1:" & ScalaPianta.ToString.Trim()
        fStampa.txt_maxX.Text = mCAD2DWindow.R2S2D.vwpMaxX.MyOutFormat(dec_coord)
        fStampa.txt_minX.Text = mCAD2DWindow.R2S2D.vwpMinX.MyOutFormat(dec_coord)
        fStampa.txt_maxY.Text = mCAD2DWindow.R2S2D.vwpMaxY.MyOutFormat(dec_coord)
        fStampa.txt_minY.Text = mCAD2DWindow.R2S2D.vwpMinY.MyOutFormat(dec_coord)
        fStampa.ShowDialog()
        fStampa.Close()
        fStampa.Dispose()


    End Sub
    ''' <summary>
    ''' Global regeneration gate: while NoRegenGr is True the call does nothing. Otherwise each
    ''' window that exists regenerates, with Fast passed through unchanged.
    ''' </summary>
    Friend Sub RigeneraGrafica(ByVal Fast As Boolean)
        If (NoRegenGr = False) Then

            If (Not IsNothing(mCAD2DWindow)) Then
                mCAD2DWindow.RigeneraGrafica(Fast)
            End If
            If (Not IsNothing(mCAD3DWindow)) Then
                mCAD3DWindow.RigeneraGrafica(Fast)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Pushes document ED into the 2D and 3D buffers of whichever windows exist, passing Nothing as
    ''' the second argument in both calls.
    ''' </summary>
    Public Sub UpgradeBuffer(ED As CubeDoc.Types.Disegno) Implements CubeOfficeAppCore.RitoInterfaceDef.UpgradeBuffer
        If Not IsNothing(mCAD2DWindow) Then

            mCAD2DWindow.UpgradeBuffer2D(ED, Nothing)

        End If

        If Not IsNothing(mCAD3DWindow) Then

            mCAD3DWindow.UpgradeBuffer3D(ED, Nothing)

        End If

    End Sub
    ''' <summary>
    ''' Forwards the bitmap update to each CAD window that exists; either may be Nothing.
    ''' </summary>
    Private Sub UpgradeWindowsBitmap()
        If (Not IsNothing(mCAD2DWindow)) Then
            mCAD2DWindow.UpgradeWindowsBitmap()
        End If
        If (Not IsNothing(mCAD3DWindow)) Then
            mCAD3DWindow.UpgradeWindowsBitmap()
        End If
    End Sub

    ''' <summary>
    ''' Reinitialises only the active window, and only for CAD2D or CADPRO; other window IDs do
    ''' nothing. Any exception is shown as a warning box with localized text plus the exception
    ''' message, then swallowed.
    ''' </summary>
    Private Sub InizializzaVista(GdiQual As Short)
        Dim ActivedID As AppWindowIDs.ActiveWindowEnum = getActiveWindow()
        Try
            Select Case ActivedID
                Case AppWindowIDs.ActiveWindowEnum.CAD2D
                    mCAD2DWindow.InizializzaVista(GdiQual)
                    Exit Select
                Case AppWindowIDs.ActiveWindowEnum.CADPRO
                    mCAD3DWindow.InizializzaVista(GdiQual)
                    Exit Select
            End Select

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(MsgLoaderImp.GetMsg(470) & vbCrLf & ex.Message, MsgLoaderImp.GetMsg(458),
                                                 MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True after a 2D refresh, for the Browser (no work), or after a 3D refresh that does
    ''' not throw. Returns False on a 3D exception or for any other window ID. Exceptions from the
    ''' 2D refresh are not caught here.
    ''' </summary>
    Public Function RitoRefreshScreen() As Boolean Implements CubeOfficeAppCore.RitoInterfaceDef.RitoRefreshScreen
        Dim ActivedID As AppWindowIDs.ActiveWindowEnum = getActiveWindow()
        Select Case ActivedID

            Case AppWindowIDs.ActiveWindowEnum.CAD2D
                mCAD2DWindow.RefreshScreen()
                Exit Select

            Case AppWindowIDs.ActiveWindowEnum.Browser
                Exit Select

            Case AppWindowIDs.ActiveWindowEnum.CADPRO
                Try
                    mCAD3DWindow.RefreshScreen()
                Catch
                    Return False
                End Try
                Exit Select
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Computes drawing extents and stores them in the view transform selected by Dove, which is
    ''' compared against the window IDs. The 3D limits of the document's collections are merged into
    ''' one box. In 3D that box is then projected to screen coordinates before storing.
    ''' </summary>
    Friend Sub TrovaMaxMin(ByVal Dove As Short)
        Dim docRef = var_global.getActiveDocument()
        Dim layers = docRef.GetLayers()

        Dim PT = docRef.GetPuntiTopo()
        Dim CD = docRef.GetContorni()
        Dim RS = docRef.GetEntRaster
        Dim EP = docRef.GetEntDisPianta()
        Dim NUG = docRef.GetPointClouds()
        Dim DMS = docRef.GetDEMs()
        Dim MT = docRef.GetMappeTerreno()


        Dim varC As Integer
        Dim varR As Integer
        Dim varP As Integer
        Dim varNuv As Integer
        Dim varMappeTerreno As Integer
        Dim varE As Integer
        Dim varS As Integer
        Dim varSegID As Integer

        varC = CD.GetCount
        varP = PT.GetCount
        varR = RS.GetCount
        varE = EP.GetCount
        varSegID = docRef.GetEntProgSez.GetCount
        varNuv = NUG.GetCount
        varMappeTerreno = DMS.GetCount + MT.GetCount

        varS = EP.GetCount()

        ' If every counted collection is empty, the method returns early and the existing bounds
        ' stay untouched. The entity collection is checked through varS.
        If (varS = 0) And (varR = 0) And (varP = 0) And (varC = 0) And (varNuv = 0) And (varMappeTerreno = 0) And (varSegID = 0) Then
            Return

        End If
        ' The merged box starts with all coordinates NaN, and each collection's 3D limits are
        ' added to it.
        Dim LimDxf As coRect3d
        LimDxf.SetAllNaNs()

        Dim LimEp As coRect3d = EP.Get3DLimits()
        LimDxf.Add(LimEp)
        Dim LimPT As coRect3d = PT.Get3DLimits()
        LimDxf.Add(LimPT)
        Dim LimRs As coRect3d = RS.Get3DLimits()
        LimDxf.Add(LimRs)

        Dim LimNuv As coRect3d = NUG.Get3DLimits()
        LimDxf.Add(LimNuv)
        Dim LimMappe As coRect3d = DMS.Get3DLimits()
        LimDxf.Add(LimMappe)
        Dim LimMappeTerreno As coRect3d = MT.Get3DLimits()
        LimDxf.Add(LimMappeTerreno)

        Dim Limiti() As co3d
        Dim cosAngOriz As Double
        Dim sinAngOriz As Double
        Dim cosAngVert As Double
        Dim sinAngVert As Double

        If Dove = AppWindowIDs.ActiveWindowEnum.CAD2D Then
            ' In 2D, the parameter rectangle is added at z 0, but only when ParamOnOff is True.
            If ParamOnOff = True Then
                LimDxf.Add(ParamMinX, ParamMinY, 0)
                LimDxf.Add(ParamMaxX, ParamMaxY, 0)
            End If


        ElseIf Dove = AppWindowIDs.ActiveWindowEnum.CADPRO Then
            ' The eight box corners are shifted by the 3D view origin and projected to the screen
            ' plane. The extents become the bounds of those projected points at z 0. Angles are
            ' multiplied by PI/200, i.e. treated as gradians: AngOriz 100 gives sin 1 and cos 0.
            Limiti = LimDxf.GetBoxVertices()
            sinAngOriz = Sin(mCAD3DWindow.R2S3D.AngOriz * PI / 200.0#)
            cosAngOriz = Cos(mCAD3DWindow.R2S3D.AngOriz * PI / 200.0#)
            sinAngVert = Sin(mCAD3DWindow.R2S3D.AngVert * PI / 200.0#)
            cosAngVert = Cos(mCAD3DWindow.R2S3D.AngVert * PI / 200.0#)

            Dim LimDxf3D As New coRect3d()
            LimDxf3D.SetAllNaNs()
            For i = 0 To 7
                Dim ptC As New co3d
                Dim ptCano As New co3d
                Dim ptTemp As New co3d
                ptTemp.x = Limiti(i).x
                ptTemp.y = Limiti(i).y
                ptTemp.z = Limiti(i).z
                ptC.x = ptTemp.x - mCAD3DWindow.R2S3D.OrigineVista3D.x
                ptC.y = ptTemp.y - mCAD3DWindow.R2S3D.OrigineVista3D.y
                ptC.z = ptTemp.z - mCAD3DWindow.R2S3D.OrigineVista3D.z
                ptCano.x = frm_CAD3D.From3Dto2DX(
                            mCAD3DWindow.R2S3D.DistPtoVis, sinAngOriz, sinAngVert, cosAngOriz, cosAngVert,
                            ptC.x, ptC.y, ptC.z)
                ptCano.y = frm_CAD3D.From3Dto2DY(mCAD3DWindow.R2S3D.DistPtoVis, sinAngOriz, sinAngVert, cosAngOriz,
                                                 cosAngVert, ptC.x, ptC.y, ptC.z)
                LimDxf3D.Add(ptCano.x, ptCano.y, 0.0#)
            Next
            LimDxf = LimDxf3D

        End If

        ' The fallback applies only when both corners are invalid, e.g. when nothing valid was
        ' merged. The extents then become the cube from -10 to 10.
        If Not (LimDxf.min.IsValid() = True Or LimDxf.max.IsValid() = True) Then
            LimDxf.min.setxyz(-10, -10, -10)
            LimDxf.max.setxyz(10, 10, 10)
        End If
        ' Thin boxes are widened in z. For example, min.z 2 and max.z 4 (size 2) become -3 and 9.
        If LimDxf.GetSize.z < 10 Then
            LimDxf.min.z = LimDxf.min.z - 5
            LimDxf.max.z = LimDxf.max.z + 5
        End If
        ' The 2D branch stores only x and y through as_co2d. The else branch handles any Dove
        ' other than CAD2D and stores x/y limits in R2S3D, so z is passed on in neither branch.
        If Dove = AppWindowIDs.ActiveWindowEnum.CAD2D Then
            mCAD2DWindow.R2S2D.SetDwgRealBounds(LimDxf.min.as_co2d, LimDxf.max.as_co2d)

        Else
            mCAD3DWindow.R2S3D.MinX3D = LimDxf.min.x
            mCAD3DWindow.R2S3D.MinY3D = LimDxf.min.y
            mCAD3DWindow.R2S3D.MaxX3D = LimDxf.max.x
            mCAD3DWindow.R2S3D.MaxY3D = LimDxf.max.y
        End If


    End Sub

#End Region
End Class

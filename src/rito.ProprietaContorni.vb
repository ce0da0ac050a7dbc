Imports AppSharedCS

Imports CubeOfficeAppCore.AppWindowIDs
Imports CubeOfficeAppCore.var_global

Imports AppShared
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.InOutData


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef


    ''' <summary>
    ''' Runs as a two-stage command driven by CmdIS.VarCmdS. Stage 1 handles one pick per call and
    ''' marks boundaries with Sel. Stage 2 runs only when VarCmdS is 2 and StriCmd equals message
    ''' 601. It opens frm_PropCont for every boundary still marked, and after OK writes the values
    ''' back, records undo data and clears the selection. With VarCmdS 2 and any other command text
    ''' the call does nothing. Eseguito is assigned only after the dialog closes; the pick step and
    ''' the empty or invalid selection exits leave it as the caller passed it.
    ''' </summary>
    Public Sub ProprietaContorni(ByVal StriCmd As String, ByRef Eseguito As Boolean)

        ' Read once. The window decides which highlight routine runs during picking, and on
        ' confirm its value is written into the undo record.
        Dim activeW As ActiveWindowEnum = getActiveWindow()

        ' All collections come from the active document. par_pgs and par_edp are only used at the
        ' end to clear their selections, and par_lbd only for survey lookups by id or title.
        Dim pd As CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument()

        ' Layers are looked up by index to show a boundary's layer name, and the chosen name is
        ' mapped back to an index through LayerByName on confirm.
        Dim par_lay As CubeLayers = pd.GetLayers()
        Dim par_pgs As CubePuntiTopo = pd.GetPuntiTopo()
        Dim par_cnt As CubeContorni = pd.GetContorni()
        Dim par_edp As CubeEntDisPianta = pd.GetEntDisPianta()
        Dim par_lbd As CubeFieldBook = pd.GetFieldbook()

        ' r serves several Integer loops over boundaries, surveys and grid rows. a is a Short loop
        ' variable used for the survey title match, the inner-area rebuild and the side-style
        ' write-back.
        Dim r As Integer
        Dim a As Short

        Dim ind_cnt As Integer

        Dim p1 As co3d

        Dim ind_lbd As Integer

        ' Proprietario, Località and the other aggregate values below are passed to
        ' AnalizzaSelezioneContorni in stage 2. The single-boundary branch reads owner, locality
        ' and notes from the boundary record instead.
        Dim Proprietario As String

        Dim SuperficieInclinata As Double
        Dim Perimetro As Double
        Dim PerimetroInclinato As Double
        Dim Località As String

        Dim Nota1 As String
        Dim Nota2 As String

        Dim NomeContorno As String
        Dim Qualita As String
        Dim Madre As String

        Dim layer As Short
        Dim tipologia As Short
        Dim remoto As Short

        ' Text locals start empty rather than Nothing, so the "[xxx]" comparisons in the
        ' multi-selection branch compare strings.
        Nota1 = ""
        Nota2 = ""

        Proprietario = ""
        Località = ""

        NomeContorno = ""
        Qualita = ""
        Madre = ""

        ' Set when a closed-only type is asked for on a boundary that is not closed. It is read
        ' once after the dialog is disposed, so at most one warning is shown.
        Dim modifica_layer_tipologia As Boolean = False

        ' Stage 1 collects picks, one call per click. Stage 2 opens the dialog for everything
        ' selected.
        If CmdIS.VarCmdS = 1 Then
            ' When this returns False nothing is marked or stored and VarCmdS stays at 1. ind_cnt
            ' above 0 means a boundary was hit; otherwise the click missed and only the point is
            ' kept.
            If SelezionaSingoloContorno(StriCmd, tipologia, ind_cnt, ind_lbd, p1) Then

                ' The click point is stored before branching, so both the hit and the miss paths
                ' below start from the raw pick.
                CmdExternalData.P1Click = p1

                If ind_cnt > 0 Then

                    ' Stage 2 finds its boundaries only through this flag. Picking the same
                    ' boundary again sets it True again and does not toggle it off.
                    par_cnt.ContornoByIndex(ind_cnt).Sel = True

                    If activeW = ActiveWindowEnum.WindowPianta Then
                        ' In a window other than plan or 3D the boundary is still marked, but
                        ' nothing is highlighted, and control falls through to the end of the
                        ' method.
                        mCAD2DWindow.EvidenziaContorno2D(ind_cnt, mCAD2DWindow.GBuffers.BufferGraphicPianta)

                        ' Leaves VarCmdS at 1, so further picks add more boundaries to the
                        ' selection.
                        Exit Sub
                    ElseIf activeW = ActiveWindowEnum.Window3D Then
                        mCAD3DWindow.EvidenziaContorno3D(ind_cnt, mCAD3DWindow.GBuffers.BufferGraphic3D)

                        Exit Sub
                    End If
                Else
                    ' Miss path: no boundary is marked.
                    If activeW = ActiveWindowEnum.WindowPianta Then
                        CmdExternalData.P1Click = p1

                    ElseIf activeW = ActiveWindowEnum.Window3D Then
                        ' In 3D the stored point is made relative to the view origin, for example
                        ' p1.x 105.0 with OrigineVista3D.x 100.0 stores 5.0. Only x and y are
                        ' adjusted; z is left as stored from p1.
                        CmdExternalData.P1Click.x = (p1.x - mCAD3DWindow.R2S3D.OrigineVista3D.x)
                        CmdExternalData.P1Click.y = (p1.y - mCAD3DWindow.R2S3D.OrigineVista3D.y)

                    End If
                    ' SelFin is raised and the call returns without changing VarCmdS.
                    SelFin = True

                    Exit Sub
                End If
            End If

        ElseIf (CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601)) Then

            ' Without an active boundary selection, warn and return to picking under command 601.
            If Not SelezioneAttiva(4) Then
                ' Message 1952 is shown with title 458. The Sel flags are left as they are.
                MessageBox.Show(MsgLoaderImp.GetMsg(1952), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CmdIS.VarCmdS = 1
                CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)

                Exit Sub
            End If

            ' num_contorni counts the selected boundaries. ind_ultimo_selezionato is the index
            ' that the single-boundary branch reads, and that the side-style write-back uses after
            ' OK.
            Dim num_contorni As Integer
            Dim id_lib As Short

            Dim ind_ultimo_selezionato As Integer

            Dim tipo_selezione As Short

            ' classe, ra, rd and superficie_cens are shown only on the Italy page for a single
            ' boundary of type 2 to 6. superficie_cens is also shown as txt_area and, for types 7,
            ' 10 and 11, as txt_sup_cens.
            Dim classe As Short
            Dim ra As Single
            Dim rd As Single

            Dim superficie_cens As Single

            'NON VINCOLA LA SELEZIONE ALLO STESSO LAYER
            AnalizzaSelezioneContorni(num_contorni, ind_ultimo_selezionato, tipo_selezione, layer, NomeContorno, Qualita, classe, superficie_cens, ra, rd, remoto, Madre, id_lib, SuperficieInclinata, PerimetroInclinato, Perimetro, Nota1, Nota2, Proprietario, Località)

            ' Nothing selected: exit with no dialog, leaving VarCmdS and Eseguito as they were.
            If num_contorni = 0 Then
                Exit Sub
            End If

            ' Created only after the empty-selection exit. Both the cancel and confirm paths close
            ' and dispose it, so it is never reused across calls.
            Dim FormProprietaCont As New frm_PropCont
            ' Italia controls both the side labels and which fields are saved below.
            Dim Italia As Boolean = False

            ' Italia is fixed for the whole call. The tab layout below also checks the language
            ' again inside each type case.
            If LanguageSettings.GetActiveLanguageID = LanguageIDs.LanguageID.IT_Italiano Then
                Italia = True
            End If

            Dim num_punti As Integer

            ' One boundary: fields come from the boundary record itself. Several boundaries: the
            ' aggregated values are used, with placeholders where they differ.
            If num_contorni = 1 Then

                Dim campo As Contorno

                ' The record at ind_ultimo_selezionato supplies the inner areas, point names,
                ' layer, owner, locality, notes, exposed area and side styles shown in the dialog.
                campo = par_cnt.ContornoByIndex(ind_ultimo_selezionato)

                ' estrai splits AreeInterne on "|", leaves the pieces in StrEstr starting at index
                ' 0, and returns the number of pieces.
                num_punti = estrai("|", campo.AreeInterne)
                FormProprietaCont.lst_areeInterne.Items.Clear()
                ' Indirizzo tells the form which boundary it is editing. The multi-selection
                ' branch sets -1 instead.
                FormProprietaCont.Indirizzo = ind_ultimo_selezionato

                If num_punti > 0 Then
                    ' CShort throws OverflowException above 32767 pieces.
                    Dim cnt As Short = CShort(num_punti - 1)
                    ' The loop stops one short of the piece count. This matches the save step,
                    ' which puts a "|" after every name, so "A|B|" gives 3 pieces and 2 names.
                    For r = 1 To cnt

                        ' Names of boundaries that no longer exist are dropped here. The save step
                        ' rebuilds AreeInterne from this list, so after OK they are gone for good.
                        If par_cnt.ExistsContornoByName(StrEstr(r - 1)) Then
                            Dim idx As Integer
                            idx = par_cnt.IndexByName(StrEstr(r - 1))
                            ' Each entry keeps the name and the current index. On confirm, the
                            ' AreeInterne string is rebuilt from each item's ToString.
                            FormProprietaCont.lst_areeInterne.Items.Add(New frm_PropCont.ProxyContorni(StrEstr(r - 1), idx))
                        End If

                    Next
                End If

                ' Inner-area editing is only offered for a single boundary. The multi branch
                ' disables the same four controls, and the save step only rebuilds AreeInterne
                ' when num_contorni is 1.
                FormProprietaCont.lst_areeInterne.Enabled = True
                FormProprietaCont.lbl_listaAreeInterne.Enabled = True
                FormProprietaCont.cmb_Contorni.Enabled = True
                FormProprietaCont.lbl_listaContorni.Enabled = True

                ' StrEstr is reused, so the point names now replace the inner-area names. The
                ' inner-area loop above must finish before this call.
                num_punti = estrai("|", campo.StriPunti)
                ' With 2 pieces or fewer, the fields and the side grid are left unfilled.
                If num_punti > 2 Then

                    Dim lay_ As Layer
                    ' campo.layer is the layer index stored on the boundary record, not the
                    ' aggregated layer value from AnalizzaSelezioneContorni.
                    lay_ = par_lay.LayerByIndex(campo.layer)

                    ' The name comes from the aggregate NomeContorno. Both layer labels get the
                    ' name, so the label read on confirm holds it whichever page ends up visible.
                    FormProprietaCont.txt_nome_cont.Text = NomeContorno
                    FormProprietaCont.lbl_layer.Text = lay_.Nome
                    FormProprietaCont.lbl_layer_g.Text = lay_.Nome

                    If id_lib > 0 Then

                        ' CShort throws OverflowException above 32767 surveys. Survey indices run
                        ' from 1.
                        Dim nc As Short = CShort(par_lbd.GetSurveyCount)
                        ' The first survey whose idLibretto equals id_lib supplies the title. If
                        ' none matches, ListLib keeps the text the form gave it.
                        For r = 1 To nc

                            Dim campo3 As CubeSurvey
                            campo3 = par_lbd.SurveyByIndex(r)

                            If campo3.idLibretto = id_lib Then
                                FormProprietaCont.ListLib.Text = campo3.Titolo
                                Exit For
                            End If
                        Next

                    ElseIf id_lib = 0 Then
                        ' Survey id 0 is shown as message 1325.
                        FormProprietaCont.ListLib.Text = MsgLoaderImp.GetMsg(1325)
                    Else
                        ' A negative id gets the placeholder both as an added item and as the
                        ' text.
                        FormProprietaCont.ListLib.Items.Add(MsgLoaderImp.GetMsg(650))
                        FormProprietaCont.ListLib.Text = MsgLoaderImp.GetMsg(650)
                    End If


                    ' -10 means the selected boundaries have different types. The placeholder item
                    ' carries -10, and the save step skips the type while the list shows message
                    ' 650.
                    If tipo_selezione = -10 Then
                        ' In this case the owner, locality, area, perimeter and note boxes are not
                        ' filled, and the tab pages stay as the form set them up.
                        FormProprietaCont.ListTipo.Items.Add(New frm_PropCont.TipologiaCont(MsgLoaderImp.GetMsg(650), -10))
                        FormProprietaCont.ListTipo.SelectedIndex = FormProprietaCont.ListTipo.Items.Count - 1
                    Else

                        FormProprietaCont.txt_proprietario.Text = campo.Proprietario
                        FormProprietaCont.txt_località.Text = campo.Località
                        ' The census area is formatted with "0.000". The exposed area uses the
                        ' invariant culture, so it always has "." as the decimal point, which Val
                        ' reads back on confirm: 12.5 is shown as "12.5" and saved as 12.5.
                        FormProprietaCont.txt_area.Text = NumFormat.MyOutFormat(superficie_cens, "0.000")
                        FormProprietaCont.txt_area_inclinata.Text = campo.SupCensEsposta.ToString(System.Globalization.CultureInfo.InvariantCulture)

                        '11/05/2010
                        FormProprietaCont.txt_perimetro.Text = ModUniMeasure.ValueFromMeterToLocalUnit(PerimetroInclinato, "0.000")
                        ' Both perimeters are stored in meters and converted to the local unit for
                        ' display. The save step converts the box text back with
                        ' ValueFromLocalUnittoMeter.
                        FormProprietaCont.txt_perimetro_inclinato.Text = ModUniMeasure.ValueFromMeterToLocalUnit(Perimetro, "0.000")

                        FormProprietaCont.txt_nota1.Text = campo.Nota1
                        FormProprietaCont.txt_nota2.Text = campo.Nota2

                        ' cercaTipoLista maps the type code to a list index. On confirm,
                        ' cercaTipodaIndiceLista maps the selected index back to a code.
                        FormProprietaCont.ListTipo.SelectedIndex = FormProprietaCont.cercaTipoLista(tipo_selezione)

                        ' Type codes not listed below, such as 8 or 9, change no page visibility
                        ' and fill none of the Italy-page fields.
                        Select Case tipo_selezione

                            Case 1
                                ' Type 1 uses the general page in every language. On confirm with
                                ' Italia, the census area of a type 1 boundary is read from
                                ' txt_area rather than txt_sup_cens.
                                FormProprietaCont.TabPager.ShowOnlyThisPage(FormProprietaCont.TabPage_pnl_Gen)

                            Case 7
                                Select Case LanguageSettings.GetActiveLanguageID

                                    Case LanguageIDs.LanguageID.IT_Italiano
                                        ' When only the Italy page is visible, the confirm step
                                        ' reads the layer from lbl_layer instead of lbl_layer_g.
                                        FormProprietaCont.TabPager.ShowOnlyThisPage(FormProprietaCont.TabPage_pnl_Italia)
                                        FormProprietaCont.pnl_Italia.Controls.Add(FormProprietaCont.txt_nome_cont)
                                        ' Controls.Add moves the name box and the type list out of
                                        ' their previous parent and onto the Italy panel, so they
                                        ' appear on the only visible page.
                                        FormProprietaCont.txt_nome_cont.Location = New Point(187, 37)
                                        FormProprietaCont.pnl_Italia.Controls.Add(FormProprietaCont.ListTipo)
                                        FormProprietaCont.ListTipo.Location = New Point(187, 212)

                                        ' "- - -" is one of the two texts the save step skips.
                                        ' Class, ra, rd, quality and mother therefore stay
                                        ' unchanged for type 7 unless the user types a value; the
                                        ' census area is shown with its real value.
                                        FormProprietaCont.txt_classe.Text = "- - -"
                                        FormProprietaCont.txt_ra.Text = "- - -"
                                        FormProprietaCont.txt_rd.Text = "- - -"
                                        FormProprietaCont.txt_sup_cens.Text = NumFormat.MyOutFormat(superficie_cens, "0.000")
                                        FormProprietaCont.txt_qualita.Text = "- - -"
                                        FormProprietaCont.TxtMadre.Text = "- - -"
                                        FormProprietaCont.lbl_ditta.Text = "- - -"
                                    Case Else
                                        FormProprietaCont.TabPager.ShowOnlyThisPage(FormProprietaCont.TabPage_pnl_Gen)
                                End Select

                            Case 2, 3, 4, 5, 6
                                Select Case LanguageSettings.GetActiveLanguageID

                                    Case LanguageIDs.LanguageID.IT_Italiano
                                        FormProprietaCont.TabPager.ShowOnlyThisPage(FormProprietaCont.TabPage_pnl_Italia)
                                        FormProprietaCont.pnl_Italia.Controls.Add(FormProprietaCont.txt_nome_cont)
                                        FormProprietaCont.txt_nome_cont.Location = New Point(187, 37)
                                        FormProprietaCont.pnl_Italia.Controls.Add(FormProprietaCont.ListTipo)
                                        FormProprietaCont.ListTipo.Location = New Point(187, 212)

                                        ' Class and the two rates carry real values only for types
                                        ' 2 to 6. There the save step reads them back through Val,
                                        ' and the mother and quality texts are saved trimmed.
                                        FormProprietaCont.txt_classe.Text = classe.ToString.Trim
                                        ' ToString uses the current culture, but Val only reads
                                        ' "." as the decimal point. 2,75 becomes "2.75" and reads
                                        ' back as 2.75, while Val("2,75") would give 2.
                                        FormProprietaCont.txt_ra.Text = ra.ToString.Trim.Replace(",", ".")
                                        FormProprietaCont.txt_rd.Text = rd.ToString.Trim.Replace(",", ".")
                                        FormProprietaCont.txt_sup_cens.Text = NumFormat.MyOutFormat(superficie_cens, "0.000")
                                        FormProprietaCont.txt_qualita.Text = Qualita
                                        FormProprietaCont.TxtMadre.Text = Madre
                                        ' lbl_ditta is only filled here and is not read back in
                                        ' this method.
                                        FormProprietaCont.lbl_ditta.Text = "- - -"

                                    Case Else
                                        FormProprietaCont.TabPager.ShowOnlyThisPage(FormProprietaCont.TabPage_pnl_Gen)
                                End Select

                            ' Types 10 and 11 use the same Italy layout and placeholders as type
                            ' 7.
                            Case 10
                                Select Case LanguageSettings.GetActiveLanguageID

                                    Case LanguageIDs.LanguageID.IT_Italiano
                                        FormProprietaCont.TabPager.ShowOnlyThisPage(FormProprietaCont.TabPage_pnl_Italia)
                                        FormProprietaCont.pnl_Italia.Controls.Add(FormProprietaCont.txt_nome_cont)
                                        FormProprietaCont.txt_nome_cont.Location = New Point(187, 37)
                                        FormProprietaCont.pnl_Italia.Controls.Add(FormProprietaCont.ListTipo)
                                        FormProprietaCont.ListTipo.Location = New Point(187, 212)

                                        FormProprietaCont.txt_classe.Text = "- - -"
                                        FormProprietaCont.txt_ra.Text = "- - -"
                                        FormProprietaCont.txt_rd.Text = "- - -"
                                        FormProprietaCont.txt_sup_cens.Text = NumFormat.MyOutFormat(superficie_cens, "0.000")
                                        FormProprietaCont.txt_qualita.Text = "- - -"
                                        FormProprietaCont.TxtMadre.Text = "- - -"
                                        FormProprietaCont.lbl_ditta.Text = "- - -"

                                    Case Else
                                        FormProprietaCont.TabPager.ShowOnlyThisPage(FormProprietaCont.TabPage_pnl_Gen)
                                End Select

                            Case 11
                                Select Case LanguageSettings.GetActiveLanguageID

                                    Case LanguageIDs.LanguageID.IT_Italiano
                                        FormProprietaCont.TabPager.ShowOnlyThisPage(FormProprietaCont.TabPage_pnl_Italia)
                                        FormProprietaCont.pnl_Italia.Controls.Add(FormProprietaCont.txt_nome_cont)
                                        FormProprietaCont.txt_nome_cont.Location = New Point(187, 37)
                                        FormProprietaCont.pnl_Italia.Controls.Add(FormProprietaCont.ListTipo)
                                        FormProprietaCont.ListTipo.Location = New Point(187, 212)

                                        FormProprietaCont.txt_classe.Text = "- - -"
                                        FormProprietaCont.txt_ra.Text = "- - -"
                                        FormProprietaCont.txt_rd.Text = "- - -"
                                        FormProprietaCont.txt_sup_cens.Text = NumFormat.MyOutFormat(superficie_cens, "0.000")
                                        FormProprietaCont.txt_qualita.Text = "- - -"
                                        FormProprietaCont.TxtMadre.Text = "- - -"
                                        FormProprietaCont.lbl_ditta.Text = "- - -"

                                    Case Else
                                        FormProprietaCont.TabPager.ShowOnlyThisPage(FormProprietaCont.TabPage_pnl_Gen)
                                End Select

                        End Select
                    End If

                    ' One row per vertex, one fewer than the pieces: "P1|P2|P3|" gives 4 pieces
                    ' and rows V1 to V3, holding StrEstr(0) to StrEstr(2). The confirm step writes
                    ' the styles back only if the row count still equals NumV.
                    For r = 1 To num_punti - 1
                        FormProprietaCont.GridPunti.Rows.Add()
                        FormProprietaCont.GridPunti.Rows(r - 1).HeaderCell.Value = "V" & r.ToString.Trim
                        FormProprietaCont.GridPunti.Item("pto", r - 1).Value = StrEstr(r - 1)

                        ' ColTl is indexed from 1 by side. Each case stores its code in the cell
                        ' Tag, which is what the confirm step writes back; the visible text only
                        ' changes with Italia.
                        Select Case campo.ColTl(r)

                            ' Codes 1 to 3 show a solid line, 4 to 6 a dashed one and 7 to 9 a
                            ' dotted one, drawn in black, red and dark green in turn. The letter
                            ' prefix appears only in Italian.
                            Case 1
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Value = If(Italia, "NC ( ————————————— )", "—————————————")
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Style.ForeColor = Color.Black
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Tag = 1

                            Case 2
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Value = If(Italia, "RC ( ————————————— )", "—————————————")
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Style.ForeColor = Color.Red
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Tag = 2

                            Case 3
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Value = If(Italia, "VC ( ————————————— )", "—————————————")
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Style.ForeColor = Color.DarkGreen
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Tag = 3

                            Case 4
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Value = If(Italia, "NT ( —    —    —    —    —    —  )", "—    —    —    —    —    —")
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Style.ForeColor = Color.Black
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Tag = 4

                            Case 5
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Value = If(Italia, "RT ( —    —    —    —    —    —  )", "—    —    —    —    —    —")
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Style.ForeColor = Color.Red
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Tag = 5

                            Case 6
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Value = If(Italia, "VT ( —    —    —    —    —    —  )", "—    —    —    —    —    —")
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Style.ForeColor = Color.DarkGreen
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Tag = 6

                            Case 7
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Value = If(Italia, "NP ( ·   ·   ·   ·   ·   ·   ·   ·   ·   · )", "·   ·   ·   ·   ·   ·   ·   ·   ·   ·")
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Style.ForeColor = Color.Black
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Tag = 7

                            Case 8
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Value = If(Italia, "RP ( ·   ·   ·   ·   ·   ·   ·   ·   ·   · )", "·   ·   ·   ·   ·   ·   ·   ·   ·   ·")
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Style.ForeColor = Color.Red
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Tag = 8

                            Case 9
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Value = If(Italia, "VP ( ·   ·   ·   ·   ·   ·   ·   ·   ·   · )", "·   ·   ·   ·   ·   ·   ·   ·   ·   ·")
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Style.ForeColor = Color.DarkGreen
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Tag = 9

                            Case 10
                                ' Codes 10 and 11 take their non-Italian text from messages 30084
                                ' and 30085 and are drawn in blue and magenta.
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Value = If(Italia, "VI ( Vincolo DTM )", MsgLoaderImp.GetMsg(30084))
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Style.ForeColor = Color.Blue
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Tag = 10

                            Case 11
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Value = If(Italia, "ES ( Esclusione DTM )", MsgLoaderImp.GetMsg(30085))
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Style.ForeColor = Color.Magenta
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Tag = 11

                            Case Else
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Value = If(Italia, "NC ( ————————————— )", "—————————————")
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Style.ForeColor = Color.Black
                                ' An unknown side code is shown as code 1 with Tag 1. If the grid
                                ' is saved, the boundary gets 1 for that side.
                                FormProprietaCont.GridPunti.Item("tl", r - 1).Tag = 1

                        End Select

                    Next
                End If

            Else

                ' -1 means there is no single boundary. The grid is disabled so that side styles
                ' are not written back.
                FormProprietaCont.Indirizzo = -1
                ' Only the general page is visible here, so on confirm the layer is read from
                ' lbl_layer_g.
                FormProprietaCont.TabPager.ShowOnlyThisPage(FormProprietaCont.TabPage_pnl_Gen)

                FormProprietaCont.lst_areeInterne.Enabled = False
                FormProprietaCont.lbl_listaAreeInterne.Enabled = False
                FormProprietaCont.cmb_Contorni.Enabled = False
                FormProprietaCont.lbl_listaContorni.Enabled = False
                ' The inner-area list is emptied, but AreeInterne is not rewritten for several
                ' boundaries, so their inner areas stay as they are.
                FormProprietaCont.lst_areeInterne.Items.Clear()

                ' "[xxx]" is what AnalizzaSelezioneContorni returns when a text field differs
                ' across the selection. In that case the placeholder is shown instead.
                If NomeContorno = "[xxx]" Then
                    FormProprietaCont.txt_nome_cont.Text = MsgLoaderImp.GetMsg(650)
                Else
                    FormProprietaCont.txt_nome_cont.Text = NomeContorno
                End If

                ' -10 means the layers differ across the selection.
                If layer = -10 Then
                    ' On confirm this placeholder turns layer into -10, so the layers of the
                    ' selected boundaries are left unchanged.
                    FormProprietaCont.lbl_layer_g.Text = MsgLoaderImp.GetMsg(650)
                Else
                    Dim lay_ As Layer
                    ' layer is the common index returned by AnalizzaSelezioneContorni, which
                    ' differs from -10 only when all selected boundaries share it.
                    lay_ = par_lay.LayerByIndex(layer)
                    FormProprietaCont.lbl_layer_g.Text = lay_.Nome
                End If

                If id_lib > 0 Then

                    ' Same survey lookup as the single-boundary branch, with the same overflow
                    ' limit and the same first-match rule.
                    Dim nc As Short = CShort(par_lbd.GetSurveyCount)
                    For r = 1 To nc

                        Dim campo3 As CubeSurvey
                        campo3 = par_lbd.SurveyByIndex(r)

                        If campo3.idLibretto = id_lib Then
                            FormProprietaCont.ListLib.Text = campo3.Titolo
                            Exit For
                        End If
                    Next

                ElseIf id_lib = 0 Then
                    FormProprietaCont.ListLib.Text = MsgLoaderImp.GetMsg(1325)
                Else
                    FormProprietaCont.ListLib.Items.Add(MsgLoaderImp.GetMsg(650))
                    FormProprietaCont.ListLib.Text = MsgLoaderImp.GetMsg(650)
                End If

                If tipo_selezione = -10 Then
                    FormProprietaCont.ListTipo.Items.Add(New frm_PropCont.TipologiaCont(MsgLoaderImp.GetMsg(650), -10))
                    FormProprietaCont.ListTipo.SelectedIndex = FormProprietaCont.ListTipo.Items.Count - 1
                Else
                    FormProprietaCont.ListTipo.SelectedIndex = FormProprietaCont.cercaTipoLista(tipo_selezione)
                End If

                ' These four boxes get message 650 whatever the selected boundaries hold.
                FormProprietaCont.txt_classe.Text = MsgLoaderImp.GetMsg(650)
                FormProprietaCont.txt_ra.Text = MsgLoaderImp.GetMsg(650)
                FormProprietaCont.txt_rd.Text = MsgLoaderImp.GetMsg(650)
                FormProprietaCont.txt_sup_cens.Text = MsgLoaderImp.GetMsg(650)

                If Qualita = "[xxx]" Then
                    FormProprietaCont.txt_qualita.Text = MsgLoaderImp.GetMsg(650)
                Else
                    FormProprietaCont.txt_qualita.Text = Qualita
                End If

                '01/02/2007
                If Madre = "[xxx]" Then
                    FormProprietaCont.TxtMadre.Text = MsgLoaderImp.GetMsg(650)
                Else
                    FormProprietaCont.TxtMadre.Text = Madre
                End If


                ' Disabling the grid is the only thing that stops the side-style write-back on
                ' confirm. The single branch never disables it.
                FormProprietaCont.lbl_ditta.Text = MsgLoaderImp.GetMsg(650)
                FormProprietaCont.GridPunti.Enabled = False

            End If

            ' Candidate inner areas must be boundaries that are not deleted, not named "***" and
            ' not selected. A boundary that already lists NomeContorno as an inner area is also
            ' left out, so two boundaries cannot contain each other. The box text ends on the last
            ' candidate added, or stays empty if there is none.
            FormProprietaCont.cmb_Contorni.Items.Clear()

            ' CShort throws OverflowException above 32767 boundaries. Boundary indices run from 1.
            Dim num_cont As Short = CShort(par_cnt.GetCount)

            ' At this point the picked boundaries still have Sel set, which is what keeps them out
            ' of the candidate list.
            For r = 1 To num_cont
                Dim campo2 As Contorno
                campo2 = par_cnt.ContornoByIndex(r)

                If Not campo2.IsDeleted() Then
                    If campo2.Nome <> "***" Then
                        If Not campo2.Sel Then
                            If Not campo2.HasInternArea(NomeContorno) Then
                                ' The combo items keep the index r as well as the name.
                                FormProprietaCont.cmb_Contorni.Items.Add(New frm_PropCont.ProxyContorni(campo2.Nome, r))
                                FormProprietaCont.cmb_Contorni.Text = campo2.Nome
                            End If
                        End If
                    End If
                End If
            Next

            ' Modal call: everything below runs after the dialog closes. Cancel is signalled
            ' through var_global.Annulla, not through the return value.
            FormProprietaCont.ShowDialog()

            ' The form sets Annulla when the user cancels; a confirmed dialog leaves it False.
            If var_global.Annulla Then

                Eseguito = False
                ' Annulla is cleared so it does not carry into the next command.
                var_global.Annulla = False
                ' Message 1956 goes to the instruction label.
                LblIstruz.Text = MsgLoaderImp.GetMsg(1956)

                CmdIS.VarCmdS = 1
                CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)

                ' On cancel, no undo record is written and no boundary field changes. Clearing the
                ' selection is left to ResetSelezione instead of the Sel loop used on confirm.
                ResetSelezione()
                ' Close and Dispose end the form's life here, and the method exits straight after.
                FormProprietaCont.Close()
                FormProprietaCont.Dispose()

                Exit Sub

            Else

                ' Eseguito is True for any confirm, even when no field was changed in the dialog.
                Eseguito = True

                Dim tipologia_ As Integer

                ' The type is read once and applied to every selected boundary.
                tipologia_ = FormProprietaCont.cercaTipodaIndiceLista(FormProprietaCont.ListTipo.SelectedIndex)

                ' Only one of the two layer labels belongs to the visible page. For example, with
                ' the Italy page showing, a layer name typed on the general page is ignored.
                If FormProprietaCont.TabPager.IsVisible(FormProprietaCont.TabPage_pnl_Italia) Then

                    ' -10 means leave the layer as it is. A layer name that LayerByName cannot
                    ' find (-1) is treated the same way.
                    If FormProprietaCont.lbl_layer.Text = MsgLoaderImp.GetMsg(650) Then
                        layer = -10
                    Else
                        ' LayerByName is called with both flags False, and -1 is treated as not
                        ' found.
                        layer = LayerByName(FormProprietaCont.lbl_layer.Text, False, False)
                        If layer = -1 Then
                            layer = -10
                        End If
                    End If

                Else

                    If FormProprietaCont.lbl_layer_g.Text = MsgLoaderImp.GetMsg(650) Then
                        layer = -10
                    Else
                        layer = LayerByName(FormProprietaCont.lbl_layer_g.Text, False, False)
                        If layer = -1 Then
                            layer = -10
                        End If
                    End If
                End If

                ' The undo file is only prepared on confirm. The cancel path above never writes to
                ' it.
                ReindirFileUndo()

                ' The undo record starts with the code 43 and the window id, each as a Short.
                var_global.MemUndo.Write(CShort(43))
                var_global.MemUndo.Write(CShort(activeW))
                ' The two Shorts fill offsets 0 to 3. Skipping 4 bytes reserves offsets 4 to 7 for
                ' the Integer written after the loop, so the data that follows starts at offset 8.
                var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)

                Dim m As Integer

                ' This pass reads the count as an Integer, while the candidate loop above converts
                ' it with CShort.
                m = par_cnt.GetCount
                For r = 1 To m

                    Dim contorno As Contorno
                    contorno = par_cnt.ContornoByIndex(r)

                    If Not contorno.IsDeleted Then

                        If contorno.Sel Then

                            ' The name box is copied even when it is blank. Later name updates
                            ' skip blank text, so this is the only path that can give a boundary
                            ' an empty name.
                            If contorno.Nome = "***" Then
                                contorno.Nome = FormProprietaCont.txt_nome_cont.Text
                            End If

                            ' The snapshot is taken before the layer, type and field changes
                            ' below. The "***" rename above runs before it.
                            MemorizzaDatiUndoContorno(ind_cnt, contorno, r)

                            ' layer is -10 when the label held the placeholder or named an unknown
                            ' layer, and then the boundary keeps its layer.
                            If layer <> -10 Then
                                contorno.layer = layer
                            End If

                            ' The ListTipo text equals message 650 only when the placeholder item
                            ' added for differing types is selected.
                            If FormProprietaCont.ListTipo.Text <> MsgLoaderImp.GetMsg(650) Then
                                Select Case tipologia_
                                    ' These types are only set on boundaries that ContornoChiuso
                                    ' reports as closed. An open boundary keeps its old type and
                                    ' raises the flag for the warning shown after the dialog is
                                    ' gone.
                                    Case 2, 3, 4, 5, 6, 9
                                        'If esiste contorno completo
                                        If CalcDTM.ContornoChiuso(r) Then
                                            ' For example, type 4 on a boundary where
                                            ' ContornoChiuso(r) is False leaves Tipo as it was and
                                            ' raises the flag.
                                            contorno.Tipo = CShort(tipologia_)
                                        Else
                                            modifica_layer_tipologia = True
                                        End If
                                    Case Else
                                        ' Every other code, including 1, 7, 10 and 11, is applied
                                        ' with no check that the boundary is closed.
                                        contorno.Tipo = CShort(tipologia_)
                                End Select
                            End If

                            '18/09/2007
                            If FormProprietaCont.txt_qualita.Text.ToLower.Trim <> MsgLoaderImp.GetMsg(655) And FormProprietaCont.txt_qualita.Text.ToLower.Trim <> "- - -" Then
                                ' Each of the text fields below is saved only when its lowercased,
                                ' trimmed text differs from message 655 and from "- - -". The "- -
                                ' -" placeholders shown on the Italy page therefore leave those
                                ' values untouched.
                                contorno.Qualita = FormProprietaCont.txt_qualita.Text.Trim
                            End If

                            '01/02/2007
                            If FormProprietaCont.TxtMadre.Text.ToLower.Trim <> MsgLoaderImp.GetMsg(655) And FormProprietaCont.TxtMadre.Text.ToLower.Trim <> "- - -" Then
                                contorno.Madre = FormProprietaCont.TxtMadre.Text.Trim
                            End If

                            ' Class is written as a whole number.
                            If FormProprietaCont.txt_classe.Text.ToLower.Trim <> MsgLoaderImp.GetMsg(655) And FormProprietaCont.txt_classe.Text.ToLower.Trim <> "- - -" Then
                                ' Val returns 0 for non-numeric text. CShort rounds and throws
                                ' OverflowException outside the Short range.
                                contorno.Classe = CShort(Val(FormProprietaCont.txt_classe.Text.Trim))
                            End If

                            '23/07/2007
                            If FormProprietaCont.txt_rd.Text.ToLower.Trim <> MsgLoaderImp.GetMsg(655) And FormProprietaCont.txt_rd.Text.ToLower.Trim <> "- - -" Then
                                ' Val reads the leading number and stops at the first character it
                                ' cannot use: "3.5" gives 3.5, while "abc" gives 0 and is stored.
                                contorno.RD = CSng(Val(FormProprietaCont.txt_rd.Text.Trim))
                            End If

                            '23/07/2007
                            If FormProprietaCont.txt_ra.Text.ToLower.Trim <> MsgLoaderImp.GetMsg(655) And FormProprietaCont.txt_ra.Text.ToLower.Trim <> "- - -" Then
                                contorno.RA = CSng(Val(FormProprietaCont.txt_ra.Text.Trim))
                            End If

                            ' Italia picks which box supplies the census area. The choice uses
                            ' contorno.Tipo after the type change above, so a boundary just set to
                            ' type 1 takes the value from txt_area.
                            If Italia Then

                                If contorno.Tipo = 1 Then

                                    If FormProprietaCont.txt_area.Text.ToLower.Trim <> MsgLoaderImp.GetMsg(655) And FormProprietaCont.txt_area.Text.ToLower.Trim <> "- - -" Then
                                        ' txt_area belongs to the general page that type 1 shows,
                                        ' while the other types show txt_sup_cens on the Italy
                                        ' page.
                                        contorno.SupCens = CSng(Val(FormProprietaCont.txt_area.Text.Trim))
                                    End If
                                Else

                                    If FormProprietaCont.txt_sup_cens.Text.ToLower.Trim <> MsgLoaderImp.GetMsg(655) And FormProprietaCont.txt_sup_cens.Text.ToLower.Trim <> "- - -" Then
                                        contorno.SupCens = CSng(Val(FormProprietaCont.txt_sup_cens.Text.Trim))
                                    End If
                                End If

                                ' A blank name is ignored, so the boundary keeps its old name.
                                If FormProprietaCont.txt_nome_cont.Text.ToLower.Trim <> MsgLoaderImp.GetMsg(655) Then
                                    ' The untrimmed text is stored, so leading or trailing spaces
                                    ' in the box stay in the name.
                                    If FormProprietaCont.txt_nome_cont.Text.Trim <> "" Then
                                        contorno.Nome = FormProprietaCont.txt_nome_cont.Text
                                    End If
                                End If

                                ' Text equal to message 655 after lowercasing leaves the survey id
                                ' as it is.
                                If FormProprietaCont.ListLib.Text.ToLower.Trim <> MsgLoaderImp.GetMsg(655) Then

                                    If FormProprietaCont.ListLib.Text.ToLower.Trim = MsgLoaderImp.GetMsg(1325) Then

                                        ' Text equal to message 1325 after lowercasing maps back
                                        ' to survey id 0, the same id that the display step shows
                                        ' as message 1325.
                                        contorno.idLibretto = 0

                                    Else

                                        ' CShort throws OverflowException above 32767 surveys.
                                        Dim nc As Short = CShort(par_lbd.GetSurveyCount)
                                        For a = 1 To nc

                                            Dim campo3 As CubeSurvey
                                            campo3 = par_lbd.SurveyByIndex(a)

                                            ' Only surveys with a positive id are matched, by
                                            ' title and ignoring case. If no title matches,
                                            ' idLibretto is left unchanged.
                                            If campo3.idLibretto > 0 Then
                                                If campo3.Titolo.ToLower = FormProprietaCont.ListLib.Text.ToLower Then
                                                    contorno.idLibretto = CShort(campo3.idLibretto)
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                End If

                            Else

                                ' Without Italian, the survey book is never written back from the
                                ' dialog.
                                If FormProprietaCont.txt_area.Text.ToLower.Trim <> MsgLoaderImp.GetMsg(655) And FormProprietaCont.txt_area.Text.ToLower.Trim <> "- - -" Then
                                    ' Without Italian, txt_area supplies the census area whatever
                                    ' the boundary type.
                                    contorno.SupCens = CSng(Val(FormProprietaCont.txt_area.Text.Trim))
                                End If

                                If FormProprietaCont.txt_nome_cont.Text.ToLower.Trim <> MsgLoaderImp.GetMsg(655) Then
                                    If FormProprietaCont.txt_nome_cont.Text.Trim <> "" Then
                                        contorno.Nome = FormProprietaCont.txt_nome_cont.Text
                                    End If
                                End If
                            End If

                            '23/07/2007
                            If num_contorni = 1 OrElse FormProprietaCont.txt_area_inclinata.Text.Trim <> "" Then
                                ' With one boundary the value is always written, so a blank box
                                ' stores Val("") = 0. With several boundaries a blank box keeps
                                ' each boundary's own value.
                                contorno.SupCensEsposta = Val(FormProprietaCont.txt_area_inclinata.Text.Trim)
                            End If

                            '11/05/2010
                            If num_contorni = 1 OrElse FormProprietaCont.txt_perimetro.Text.Trim <> "" Then
                                ' The conversion reads the text box passed to it and returns
                                ' meters, the unit in which the display step started.
                                contorno.Perimetro = ModUniMeasure.ValueFromLocalUnittoMeter(FormProprietaCont.txt_perimetro)
                            End If
                            If num_contorni = 1 OrElse FormProprietaCont.txt_perimetro_inclinato.Text.Trim <> "" Then
                                contorno.PerimetroInclinato = ModUniMeasure.ValueFromLocalUnittoMeter(FormProprietaCont.txt_perimetro_inclinato)
                            End If

                            ' The same rule as the exposed area: one boundary always takes the
                            ' trimmed text, even empty, while several boundaries only take text
                            ' that is not blank.
                            If num_contorni = 1 OrElse FormProprietaCont.txt_proprietario.Text.Trim <> "" Then
                                contorno.Proprietario = FormProprietaCont.txt_proprietario.Text.Trim
                            End If

                            If num_contorni = 1 OrElse FormProprietaCont.txt_località.Text.Trim <> "" Then
                                contorno.Località = FormProprietaCont.txt_località.Text.Trim
                            End If

                            If num_contorni = 1 OrElse FormProprietaCont.txt_nota1.Text.Trim <> "" Then
                                contorno.Nota1 = FormProprietaCont.txt_nota1.Text.Trim
                            End If
                            If num_contorni = 1 OrElse FormProprietaCont.txt_nota2.Text.Trim <> "" Then
                                contorno.Nota2 = FormProprietaCont.txt_nota2.Text.Trim
                            End If

                            '09/05/2005
                            If num_contorni = 1 Then
                                ' With an empty list AreeInterne ends as "". Names dropped when
                                ' the list was filled are not restored.
                                contorno.AreeInterne = ""

                                ' CShort throws OverflowException above 32767 list items.
                                Dim num_aree As Short = CShort(FormProprietaCont.lst_areeInterne.Items.Count)

                                For a = 1 To num_aree

                                    contorno.AreeInterne &= FormProprietaCont.lst_areeInterne.Items(a - 1).ToString & "|"

                                Next
                            End If

                            ' The grid stays enabled only when the single-boundary branch ran, so
                            ' the styles are written only for single selections.
                            If FormProprietaCont.GridPunti.Enabled Then

                                Dim campo As Contorno
                                ' The record is fetched again by index instead of using the loop's
                                ' contorno.
                                campo = par_cnt.ContornoByIndex(ind_ultimo_selezionato)

                                ' The side styles are written only if the grid still has one row
                                ' per vertex (row count equals NumV). The rows are written to the
                                ' boundary at ind_ultimo_selezionato.
                                If Not campo.IsDeleted() AndAlso FormProprietaCont.GridPunti.Rows.Count = campo.NumV Then

                                    ' CShort throws OverflowException above 32768 rows.
                                    Dim cnt As Short = CShort(FormProprietaCont.GridPunti.Rows.Count - 1)
                                    ' CShort converts the code held in each row's Tag, which the
                                    ' fill step set from 1 to 11.
                                    For a = 0 To cnt
                                        ' Grid rows start at 0 and sides at 1, so row a goes to
                                        ' side a + 1.
                                        campo.ColTl(a + 1) = CShort(FormProprietaCont.GridPunti.Item("tl", a).Tag)
                                    Next
                                End If
                            End If

                        End If

                        ' Sel is cleared on every boundary that is not deleted, whether or not it
                        ' was selected. This ends the selection.
                        contorno.Sel = False

                    End If

                Next

                ' Returning to offset 4 fills the gap reserved before the loop with the Integer
                ' ind_cnt.
                var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                ' ind_cnt is 0 when this step starts, because it is a local and only the pick step
                ' assigns it, and that step always exits. Whatever MemorizzaDatiUndoContorno
                ' leaves in it is what gets stored here.
                var_global.MemUndo.Write(ind_cnt)
                ' Closing the undo stream ends the record. MemUndo is not written again in this
                ' method.
                var_global.MemUndo.Close()

                'Elimina la selezione per tutte le entità
                If SelezioneAttiva(1) Then
                    '25/11/2004
                    par_edp.UnselectAll()
                End If

                ' Selection codes 1 and 2 guard the drawing entities and the points, so none of
                ' the three kinds of selection outlives the command.
                If SelezioneAttiva(2) Then
                    '25/11/2004
                    par_pgs.UnselectAll()
                End If

                ' The redraw runs after all Sel flags are cleared, so no highlight is drawn.
                RigeneraGrafica(False)
                ' This runs after the redraw, once all boundary changes are in place.
                AggiornaAutoGestioneProgetto()

                ' The command returns to picking under command 601, as on the cancel and
                ' no-selection paths.
                CmdIS.VarCmdS = 1
                CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)

                ' The dialog is closed and disposed before the warning, so the warning box does
                ' not appear over the properties form.
                FormProprietaCont.Close()
                FormProprietaCont.Dispose()

                ' The warning runs after the dialog is disposed and the drawing redrawn. It
                ' appears once, however many open boundaries were skipped.
                If modifica_layer_tipologia Then
                    ' Message 2549 is shown with title 458.
                    MessageBox.Show(MsgLoaderImp.GetMsg(2549), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

            End If
        End If

    End Sub



End Class

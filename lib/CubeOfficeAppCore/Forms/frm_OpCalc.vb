Namespace CubeOfficeAppCore

    ' Options of a calculation, one page per calculation. OpzioniDiCalcolo puts the page number
    ' in Tag and the explanation in LblDescrizione; the caller reads the page's controls after OK.
    ' Pages: 1 measured-distances archive, 2 raster properties, 6 renaming of imported points,
    ' 7 export of points to an ASCII file, 11 DEM, 14 raster vectorisation, 19 characteristic points.
    Public Class frm_OpCalc
        Inherits Form

        ''' <summary>
        ''' The fields an export column can name. Colonne offers the members up to SigmaV; Nome
        ''' through froll have no entry there, so this form never offers them.
        ''' </summary>
        Public Enum ASCII_ItemsName
            nomeDelPunto
            coordToNWE
            coordToNNS
            coordToNZ
            descrizioneDelPunto
            codiceDelPunto
            Latitudine
            Longitudine
            Quota
            CenterPhaseZ
            AntennaHeight
            FixStatus
            PDOP
            HDOP
            VDOP
            GDOP
            TDOP
            MinSigZ
            MajSigZ
            VertSigZ
            NumeroSatelliti
            Epoche
            strutturaDati
            startWeek
            startSeconds
            endWeek
            endSeconds
            oraInizioGPS
            tiltDeltas
            centerPhaseZ_of_baselines
            TitoloSurvey
            nomeBaseStation
            CenterPhaseECEF
            SigmaH
            SigmaV
            Nome
            PtKey
            Tipo
            NomeOrig
            SD
            fattoEst
            froll
        End Enum

        ' One column of the export: the field and its heading.
        Public Class ASCII_Items
            ''' <summary>
            ''' Identifies the field to write; the private name is only the heading.
            ''' </summary>
            Public description As ASCII_ItemsName
            Private ReadOnly mNome As String

            Public Sub New(ByVal d As ASCII_ItemsName, ByVal nome As String)
                description = d
                mNome = nome
            End Sub

            ''' <summary>
            ''' The heading is what the CheckedListBox and, through ExpFormats, the format list
            ''' display.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return mNome
            End Function
        End Class

        ' An export format: a fixed list of columns (standard, its heading written as the first
        ' line) or the columns checked by the user (custom).
        Public Class ExpFormats
            ''' <summary>
            ''' custom_star is never created in this form. Only standard and custom formats are
            ''' added to ComboBoxFormats.
            ''' </summary>
            Public Enum typeOfFormat
                standard
                custom
                custom_star
            End Enum

            ''' <summary>
            ''' Any type but standard enables the column checklist in PaginaASCII, so the user's
            ''' checks decide the columns.
            ''' </summary>
            Public FormatType As typeOfFormat
            Public Format As New List(Of ASCII_Items)
            Private ReadOnly mNome As String

            Public Sub New(ByVal tipo As typeOfFormat, ByVal nome As String, ByVal ParamArray colonne() As ASCII_Items)
                FormatType = tipo
                mNome = nome
                Format.AddRange(colonne)
            End Sub

            Public Overrides Function ToString() As String
                ' A standard format shows its headings joined with commas, so the first one reads
                ' "Nome,Est,Nord,Quota,Descrizione". Other formats show their name.
                If FormatType = typeOfFormat.standard Then Return String.Join(",", Format.Select(Function(c) c.ToString()))
                Return mNome
            End Function
        End Class

        ' The columns WriteDataToExport writes, in the order offered.
        Public Shared ReadOnly Colonne As ASCII_Items() = {
            New ASCII_Items(ASCII_ItemsName.nomeDelPunto, "Nome"), New ASCII_Items(ASCII_ItemsName.coordToNWE, "Est"),
            New ASCII_Items(ASCII_ItemsName.coordToNNS, "Nord"), New ASCII_Items(ASCII_ItemsName.coordToNZ, "Quota"),
            New ASCII_Items(ASCII_ItemsName.descrizioneDelPunto, "Descrizione"), New ASCII_Items(ASCII_ItemsName.codiceDelPunto, "Codice"),
            New ASCII_Items(ASCII_ItemsName.Latitudine, "Latitudine"), New ASCII_Items(ASCII_ItemsName.Longitudine, "Longitudine"),
            New ASCII_Items(ASCII_ItemsName.Quota, "Quota ellissoidica"), New ASCII_Items(ASCII_ItemsName.CenterPhaseZ, "Quota centro di fase"),
            New ASCII_Items(ASCII_ItemsName.AntennaHeight, "Altezza antenna"), New ASCII_Items(ASCII_ItemsName.FixStatus, "Soluzione"),
            New ASCII_Items(ASCII_ItemsName.PDOP, "PDOP"), New ASCII_Items(ASCII_ItemsName.HDOP, "HDOP"), New ASCII_Items(ASCII_ItemsName.VDOP, "VDOP"),
            New ASCII_Items(ASCII_ItemsName.GDOP, "GDOP"), New ASCII_Items(ASCII_ItemsName.TDOP, "TDOP"),
            New ASCII_Items(ASCII_ItemsName.MinSigZ, "Sigma minore"), New ASCII_Items(ASCII_ItemsName.MajSigZ, "Sigma maggiore"),
            New ASCII_Items(ASCII_ItemsName.VertSigZ, "Sigma verticale"), New ASCII_Items(ASCII_ItemsName.NumeroSatelliti, "Satelliti"),
            New ASCII_Items(ASCII_ItemsName.Epoche, "Epoche"), New ASCII_Items(ASCII_ItemsName.strutturaDati, "Struttura dati"),
            New ASCII_Items(ASCII_ItemsName.startWeek, "Settimana inizio"), New ASCII_Items(ASCII_ItemsName.startSeconds, "Secondi inizio"),
            New ASCII_Items(ASCII_ItemsName.endWeek, "Settimana fine"), New ASCII_Items(ASCII_ItemsName.endSeconds, "Secondi fine"),
            New ASCII_Items(ASCII_ItemsName.oraInizioGPS, "Ora inizio"), New ASCII_Items(ASCII_ItemsName.tiltDeltas, "Delta inclinazione"),
            New ASCII_Items(ASCII_ItemsName.centerPhaseZ_of_baselines, "Quota centro di fase base"), New ASCII_Items(ASCII_ItemsName.TitoloSurvey, "Rilievo"),
            New ASCII_Items(ASCII_ItemsName.nomeBaseStation, "Stazione base"), New ASCII_Items(ASCII_ItemsName.CenterPhaseECEF, "Centro di fase ECEF"),
            New ASCII_Items(ASCII_ItemsName.SigmaH, "Sigma H"), New ASCII_Items(ASCII_ItemsName.SigmaV, "Sigma V")}

        ''' <summary>
        ''' MaximumSize with height 0 wraps the text at 420 pixels and leaves the height free.
        ''' </summary>
        Public LblDescrizione As New Label With {.Name = "LblDescrizione", .AutoSize = True, .MaximumSize = New Size(420, 0)}

        ''' <summary>
        ''' Filled in PaginaMisurate with file names only; single selection, kept visible when the
        ''' list loses focus.
        ''' </summary>
        Public ListDis As New ListView With {.View = View.List, .MultiSelect = False, .HideSelection = False, .Size = New Size(260, 160)}

        ''' <summary>
        ''' Filled from the raster in PaginaRaster and read back by the caller after OK.
        ''' </summary>
        Public lbl_file_img As New TextBox, txt_ras_orig_x As New TextBox, txt_ras_orig_y As New TextBox
        Public txt_ras_scalaX As New TextBox, txt_ras_scalaY As New TextBox
        ''' <summary>
        ''' This and the other layer combos are created by ListaLayer only when their page is built,
        ''' so on other pages they stay Nothing.
        ''' </summary>
        Public lbl_layer_ras As ComboBox

        ''' <summary>
        ''' The four renaming choices share one panel in PaginaRinomina. "Do not rename" is the
        ''' default.
        ''' </summary>
        Public OpRinomNessuna As New RadioButton With {.Text = "Non rinominare", .Checked = True}
        Public OpRinomAnte As New RadioButton With {.Text = "Anteponi il testo"}
        Public OpRinomPoste As New RadioButton With {.Text = "Posponi il testo"}
        Public OpRinomSeq As New RadioButton With {.Text = "Numera in sequenza da"}
        ''' <summary>
        ''' The sequence starts at 1 unless the user types another start.
        ''' </summary>
        Public TxtRinomAnte As New TextBox, TxtRinomSeq As New TextBox With {.Text = "1"}

        ''' <summary>
        ''' Filled only by PaginaASCII, with three standard formats and one custom format.
        ''' </summary>
        Public ComboBoxFormats As ComboBox = Lista(False)
        Public CheckedListBoxSelezione As New CheckedListBox With {.CheckOnClick = True, .Size = New Size(220, 160)}
        Public CheckBoxIntestazione As New CheckBox With {.Text = "Scrivi l'intestazione", .Checked = True}
        Public TxtPrefASCII As New TextBox, TxtSuffASCII As New TextBox
        ''' <summary>
        ''' Tab is the default. OpSepTesto is private, so the caller treats "not OpTabASCII" as "use
        ''' TxtSepASCII", which defaults to a comma.
        ''' </summary>
        Public OpTabASCII As New RadioButton With {.Text = "Tabulazione", .Checked = True}
        Private ReadOnly OpSepTesto As New RadioButton With {.Text = "Carattere"}
        Public TxtSepASCII As New TextBox With {.Text = ",", .Width = 40}
        ''' <summary>
        ''' UTF-8 is preselected; the caller tells the encoding apart by which of the three public
        ''' buttons is checked.
        ''' </summary>
        Public RadioButtonUTF8 As New RadioButton With {.Text = "UTF-8", .Checked = True}
        Public RadioButtonASCII As New RadioButton With {.Text = "ASCII"}
        Public RadioButtonCP1252 As New RadioButton With {.Text = "Windows-1252"}
        ''' <summary>
        ''' Degrees, minutes and seconds are asked for only by checking this button. Decimal degrees
        ''' are the private default.
        ''' </summary>
        Public RadioButtonSessaG As New RadioButton With {.Text = "Sessagesimali"}
        Private ReadOnly OpGradiDecimali As New RadioButton With {.Text = "Gradi decimali", .Checked = True}
        ''' <summary>
        ''' The item order fixes the cases in UniMisLocale: 0 m, 1 cm, 2 mm, 3 ft, 4 in, 5 ftU, 6
        ''' inU.
        ''' </summary>
        Private ReadOnly ListUniMisLocale As ComboBox = Lista(False, "m", "cm", "mm", "ft", "in", "ftU", "inU")

        Public LblLayerDEM As ComboBox, TxtNomeDEM As New TextBox With {.Text = "DEM"}
        ''' <summary>
        ''' Transparency percentages from 0 to 90 in steps of 10, held as strings.
        ''' </summary>
        Public ListTraspDEM As ComboBox = Lista(False, "0", "10", "20", "30", "40", "50", "60", "70", "80", "90")

        ''' <summary>
        ''' The default 5 is in tenths of a pixel, as the page label says, so half a pixel.
        ''' </summary>
        Public lbl_layer_vettras As ComboBox, txt_aprox_rasvett As New TextBox With {.Text = "5"}
        Public op_poli_rasvett As New CheckBox With {.Text = "Approssima con polilinee", .Checked = True}

        Public LblLayerPtiCar As ComboBox, TxtStartPtiCar As New TextBox With {.Text = "1"}
        Public OpPtiCacPC As New CheckBox, OpPtiCarEL As New CheckBox, OpPtiCarML As New CheckBox, OpPtiCarVP As New CheckBox
        Public OpPtiCarVC As New CheckBox, OpPtiCarVF As New CheckBox, OpPtiCarCC As New CheckBox, OpPtiCarCA As New CheckBox
        ''' <summary>
        ''' Excluding double points is the only characteristic-point option checked by default.
        ''' </summary>
        Public OpPtiCarIT As New CheckBox, OpPtiCarNoDoppi As New CheckBox With {.Checked = True}

        Private ReadOnly mTavola As TableLayoutPanel
        ''' <summary>
        ''' Maps a page number to the function that builds it. Only the page chosen through Tag is
        ''' built, in OnLoad.
        ''' </summary>
        Private ReadOnly mPagine As New Dictionary(Of Short, Func(Of TableLayoutPanel))

        Public Sub New()
            mTavola = Tabella(Me, "Opzioni")
            Intera(mTavola, LblDescrizione)
            ' These keys are the values the caller puts in Tag. Any other number builds no page.
            mPagine(1) = AddressOf PaginaMisurate
            mPagine(2) = AddressOf PaginaRaster
            mPagine(6) = AddressOf PaginaRinomina
            mPagine(7) = AddressOf PaginaASCII
            mPagine(11) = AddressOf PaginaDEM
            mPagine(14) = AddressOf PaginaVettorizza
            mPagine(19) = AddressOf PaginaPuntiCaratteristici
        End Sub

        ' The factor from metres to the unit chosen for the exported coordinates.
        Public ReadOnly Property UniMisLocale As Double
            Get
                ' SelectedIndex -1 (nothing chosen) and 0 both give meter through Case Else.
                ' Inches use twelve times the foot, so index 4 returns 12 × FootInternational.
                Select Case ListUniMisLocale.SelectedIndex
                    Case 1 : Return AppShared.ModUniMeasure.centimeter
                    Case 2 : Return AppShared.ModUniMeasure.millimeter
                    Case 3 : Return AppShared.ModUniMeasure.FootInternational
                    Case 4 : Return 12 * AppShared.ModUniMeasure.FootInternational
                    Case 5 : Return AppShared.ModUniMeasure.FootUSA
                    Case 6 : Return 12 * AppShared.ModUniMeasure.FootUSA
                    Case Else : Return AppShared.ModUniMeasure.meter
                End Select
            End Get
        End Property

        Protected Overrides Sub OnLoad(e As EventArgs)
            ' Val turns a missing or non-numeric Tag into 0, which is no key. The form then shows
            ' only the description and OK/Cancel.
            Dim pagina As Short = CShort(Val(Tag))
            If mPagine.ContainsKey(pagina) Then
                ' The page is built after the caller has set Tag and before MyBase.OnLoad raises
                ' Load, so Load handlers already find every field.
                Dim t = mPagine(pagina)()
                Intera(mTavola, t)
            End If
            OkAnnulla(Me, mTavola)
            MyBase.OnLoad(e)
        End Sub

        Private Shared Function Nuova() As TableLayoutPanel
            ' Each page has two columns, a label beside its field.
            Return New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True}
        End Function

        Private Function PaginaMisurate() As TableLayoutPanel
            Dim t = Nuova()
            ' Each file of the "misurate" folder under the resource folder is listed by name,
            ' without its path. No folder leaves the list empty.
            Dim cartella = IO.Path.Combine(AppSharedCS.AppParameterSet.GetResFolder(), "misurate")
            If IO.Directory.Exists(cartella) Then
                For Each f In IO.Directory.GetFiles(cartella)
                    ListDis.Items.Add(IO.Path.GetFileName(f))
                Next
            End If
            Riga(t, "Archivi", ListDis)
            Return t
        End Function

        ' Filled from the raster whose index the caller put in var_global.PubInteger(0).
        Private Function PaginaRaster() As TableLayoutPanel
            Dim t = Nuova()
            lbl_layer_ras = ListaLayer()
            Dim doc = var_global.getActiveDocument()
            ' The raster's layer index is turned into the layer name for the combo.
            Dim r = doc.GetEntRaster().EntRasterByIndex(var_global.PubInteger(0))
            lbl_file_img.Text = r.FileRaster
            lbl_layer_ras.Text = doc.GetLayers().LayerByIndex(r.Layer).Nome
            ' The origin uses the document's coordinate decimals, while the scale factors always
            ' show six.
            txt_ras_orig_x.Text = r.Origine.x.MyOutFormat(CInt(var_global.dec_coord))
            txt_ras_orig_y.Text = r.Origine.y.MyOutFormat(CInt(var_global.dec_coord))
            txt_ras_scalaX.Text = r.FattScalaX.MyOutFormat(6)
            txt_ras_scalaY.Text = r.FattScalaY.MyOutFormat(6)
            Riga(t, "File immagine", lbl_file_img)
            Riga(t, "Layer", lbl_layer_ras)
            Riga(t, "Origine X", txt_ras_orig_x)
            Riga(t, "Origine Y", txt_ras_orig_y)
            Riga(t, "Scala X", txt_ras_scalaX)
            Riga(t, "Scala Y", txt_ras_scalaY)
            Return t
        End Function

        Private Function PaginaRinomina() As TableLayoutPanel
            Dim t = Nuova()
            Dim p As New FlowLayoutPanel With {.AutoSize = True, .FlowDirection = FlowDirection.TopDown}
            ' Placing all four buttons in one panel makes them one group of radio buttons, so only
            ' one can be checked.
            For Each c As Control In {OpRinomNessuna, OpRinomAnte, OpRinomPoste, OpRinomSeq}
                c.AutoSize = True
                p.Controls.Add(c)
            Next
            Intera(t, p)
            Riga(t, "Testo da anteporre o posporre", TxtRinomAnte)
            Riga(t, "Primo numero della sequenza", TxtRinomSeq)
            Return t
        End Function

        Private Function PaginaASCII() As TableLayoutPanel
            Dim t = Nuova()
            Dim col = Colonne
            ' The three standard formats differ in their order or last field: Nome, Est, Nord,
            ' Quota, Descrizione; the same with Nord before Est; and Codice in place of
            ' Descrizione.
            ComboBoxFormats.Items.Add(New ExpFormats(ExpFormats.typeOfFormat.standard, "", col(0), col(1), col(2), col(3), col(4)))
            ComboBoxFormats.Items.Add(New ExpFormats(ExpFormats.typeOfFormat.standard, "", col(0), col(2), col(1), col(3), col(4)))
            ComboBoxFormats.Items.Add(New ExpFormats(ExpFormats.typeOfFormat.standard, "", col(0), col(1), col(2), col(3), col(5)))
            ' The custom format holds no columns of its own; the checked items of
            ' CheckedListBoxSelezione supply them.
            ComboBoxFormats.Items.Add(New ExpFormats(ExpFormats.typeOfFormat.custom, "Personalizzato"))
            ' The checklist holds the same ASCII_Items objects as the formats, so the caller can
            ' read description from either.
            CheckedListBoxSelezione.Items.AddRange(col)
            ' The handler is attached before SelectedIndex is set to 0. That first selection runs
            ' it and disables the checklist for the standard format.
            AddHandler ComboBoxFormats.SelectedIndexChanged,
                Sub() CheckedListBoxSelezione.Enabled = (CType(ComboBoxFormats.SelectedItem, ExpFormats).FormatType <> ExpFormats.typeOfFormat.standard)
            ComboBoxFormats.SelectedIndex = 0
            ' Preselects the unit whose symbol matches the program's distance unit. A symbol
            ' missing from the list gives IndexOf -1, and Math.Max turns it into 0 (m).
            ListUniMisLocale.SelectedIndex = Math.Max(0, ListUniMisLocale.Items.IndexOf(AppShared.ModUniMeasure.SimboloDist(AppShared.ModUniMeasure.UniMisDist)))
            ComboBoxFormats.Width = 260
            Riga(t, "Formato", ComboBoxFormats)
            Riga(t, "Colonne (personalizzato)", CheckedListBoxSelezione)
            Opzione(t, CheckBoxIntestazione, CheckBoxIntestazione.Text)
            Riga(t, "Prefisso di riga", TxtPrefASCII)
            Riga(t, "Suffisso di riga", TxtSuffASCII)
            Gruppo(t, "Separatore", OpTabASCII, OpSepTesto, TxtSepASCII)
            Gruppo(t, "Codifica", RadioButtonUTF8, RadioButtonASCII, RadioButtonCP1252)
            Gruppo(t, "Latitudine e longitudine", OpGradiDecimali, RadioButtonSessaG)
            Riga(t, "Unità delle coordinate", ListUniMisLocale)
            Return t
        End Function

        Private Function PaginaDEM() As TableLayoutPanel
            Dim t = Nuova()
            LblLayerDEM = ListaLayer()
            ' Opens at 0 % transparency.
            ListTraspDEM.SelectedIndex = 0
            Riga(t, "Layer", LblLayerDEM)
            Riga(t, "Nome", TxtNomeDEM)
            Riga(t, "Trasparenza (%)", ListTraspDEM)
            Return t
        End Function

        Private Function PaginaVettorizza() As TableLayoutPanel
            Dim t = Nuova()
            lbl_layer_vettras = ListaLayer()
            Riga(t, "Layer", lbl_layer_vettras)
            Riga(t, "Approssimazione (decimi di pixel)", txt_aprox_rasvett)
            Opzione(t, op_poli_rasvett, op_poli_rasvett.Text)
            Return t
        End Function

        Private Function PaginaPuntiCaratteristici() As TableLayoutPanel
            Dim t = Nuova()
            LblLayerPtiCar = ListaLayer()
            Riga(t, "Layer dei punti", LblLayerPtiCar)
            Riga(t, "Nome del primo punto", TxtStartPtiCar)
            Opzione(t, OpPtiCacPC, "Punti CAD")
            Opzione(t, OpPtiCarEL, "Estremi delle linee")
            Opzione(t, OpPtiCarML, "Punti medi delle linee")
            Opzione(t, OpPtiCarVP, "Vertici delle polilinee")
            Opzione(t, OpPtiCarVC, "Vertici dei contorni")
            Opzione(t, OpPtiCarVF, "Vertici delle facce 3D")
            Opzione(t, OpPtiCarCC, "Centri dei cerchi")
            Opzione(t, OpPtiCarCA, "Centri degli archi")
            Opzione(t, OpPtiCarIT, "Intersezioni")
            ' Page 19 offers nine kinds of characteristic point and the double-point exclusion,
            ' each read by the caller from its public check box.
            Opzione(t, OpPtiCarNoDoppi, "Escludi i punti doppi")
            Return t
        End Function

    End Class

End Namespace

Namespace CubeOfficeAppCore

    ' Properties of the selected boundaries (command 1043). rito fills the fields, shows one page
    ' (general, or the Italian cadastral one) through TabPager, and reads the fields back after OK;
    ' a cancel is reported in var_global.Annulla. GridPunti lists the vertices ("pto") with the
    ' style of the side that follows ("tl", its code in the cell's Tag): a click on the style
    ' chooses another. The inner areas are boundaries picked from cmb_Contorni.
    Public Class frm_PropCont
        Inherits Form

        ' A boundary in a list: its name and index.
        Public Class ProxyContorni
            Public ReadOnly Nome As String
            Public ReadOnly Indice As Integer

            Public Sub New(ByVal nome As String, ByVal indice As Integer)
                Me.Nome = nome
                Me.Indice = indice
            End Sub

            Public Overrides Function ToString() As String
                Return Nome
            End Function
        End Class

        ' A boundary type in ListTipo: its name and code (-10 for "several").
        Public Class TipologiaCont
            ''' <summary>
            ''' The code that cercaTipoLista and cercaTipodaIndiceLista compare and return.
            ''' </summary>
            Public ReadOnly Nome As String
            Public ReadOnly Tipo As Short

            Public Sub New(ByVal nome As String, ByVal tipo As Short)
                Me.Nome = nome
                Me.Tipo = tipo
            End Sub

            Public Overrides Function ToString() As String
                Return Nome
            End Function
        End Class

        ' Shows one page of a tab control at a time, keeping the others for later.
        Public Class Pager
            Private ReadOnly mTab As TabControl
            Private ReadOnly mPagine As New List(Of TabPage)

            ''' <summary>
            ''' Takes the pages present at construction, so it must be built after both pages are
            ''' added.
            ''' </summary>
            Public Sub New(ByVal tab As TabControl)
                mTab = tab
                mPagine.AddRange(tab.TabPages.Cast(Of TabPage))
            End Sub

            ''' <summary>
            ''' Clears the tab control and adds back only the given page. Calling it again with
            ''' another page swaps the visible page.
            ''' </summary>
            Public Sub ShowOnlyThisPage(ByVal pagina As TabPage)
                mTab.TabPages.Clear()
                mTab.TabPages.Add(pagina)
            End Sub

            ''' <summary>
            ''' True only for the page the last ShowOnlyThisPage left in the tab control.
            ''' </summary>
            Public Function IsVisible(ByVal pagina As TabPage) As Boolean
                Return mTab.TabPages.Contains(pagina)
            End Function
        End Class

        Public Indirizzo As Integer = -1
        Public TabPage_pnl_Gen As New TabPage("Generale"), TabPage_pnl_Italia As New TabPage("Catasto")
        Public TabPager As Pager
        Public pnl_Italia As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True}

        Public txt_nome_cont As New TextBox With {.Width = 200}
        ''' <summary>
        ''' lbl_layer belongs to the cadastral page and lbl_layer_g to the general page. Both
        ''' receive the same layer names in the constructor.
        ''' </summary>
        Public lbl_layer As ComboBox = Lista(True), lbl_layer_g As ComboBox = Lista(True)
        Public ListLib As ComboBox = Lista(True), ListTipo As ComboBox = Lista(False)
        Public txt_proprietario As New TextBox, txt_località As New TextBox
        Public txt_area As New TextBox, txt_area_inclinata As New TextBox, txt_perimetro As New TextBox, txt_perimetro_inclinato As New TextBox
        Public txt_nota1 As New TextBox, txt_nota2 As New TextBox
        Public txt_classe As New TextBox, txt_ra As New TextBox, txt_rd As New TextBox, txt_sup_cens As New TextBox
        Public txt_qualita As New TextBox, TxtMadre As New TextBox
        ''' <summary>
        ''' A label, so on the cadastral page it keeps its automatic width instead of the 200 pixels
        ''' given to the editable fields.
        ''' </summary>
        Public lbl_ditta As New Label With {.AutoSize = True}
        Public lst_areeInterne As New ListBox With {.Size = New Size(200, 80)}
        Public lbl_listaAreeInterne As New Label With {.Text = "Aree interne", .AutoSize = True}
        ''' <summary>
        ''' The Aggiungi handler accepts only ProxyContorni items from this list.
        ''' </summary>
        Public cmb_Contorni As ComboBox = Lista(False)
        Public lbl_listaContorni As New Label With {.Text = "Contorni", .AutoSize = True}
        Public GridPunti As New DataGridView With {.Size = New Size(330, 380), .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .RowHeadersWidth = 50, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}

        ' Side styles by code: Italian abbreviation and colour (the drawn line is added by StileLato).
        Private Shared ReadOnly Stili As (Sigla As String, Colore As Color)() = {
            ("NC", Color.Black), ("RC", Color.Red), ("VC", Color.DarkGreen), ("NT", Color.Black), ("RT", Color.Red), ("VT", Color.DarkGreen),
            ("NP", Color.Black), ("RP", Color.Red), ("VP", Color.DarkGreen), ("VI", Color.Blue), ("ES", Color.Magenta)}

        Public Sub New()
            Dim t = Tabella(Me, "Proprietà contorni")
            ' The tab control and the vertex grid sit side by side in a two-column table.
            Dim tc As New TabControl With {.Size = New Size(420, 430)}
            tc.TabPages.AddRange({TabPage_pnl_Gen, TabPage_pnl_Italia})
            ' Both pages are already in the tab control, so the Pager starts with both.
            TabPager = New Pager(tc)
            Dim fianco As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True}
            fianco.Controls.Add(tc)
            fianco.Controls.Add(GridPunti)
            Intera(t, fianco)

            Dim g As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True}
            TabPage_pnl_Gen.AutoScroll = True
            TabPage_pnl_Gen.Controls.Add(g)
            Riga(g, "Nome", txt_nome_cont)
            Riga(g, "Layer", lbl_layer_g)
            Riga(g, "Tipo", ListTipo)
            Riga(g, "Libretto", ListLib)
            Riga(g, "Proprietario", txt_proprietario)
            Riga(g, "Località", txt_località)
            Riga(g, "Superficie", txt_area)
            Riga(g, "Superficie inclinata", txt_area_inclinata)
            Riga(g, "Perimetro", txt_perimetro)
            Riga(g, "Perimetro inclinato", txt_perimetro_inclinato)
            Riga(g, "Nota 1", txt_nota1)
            Riga(g, "Nota 2", txt_nota2)
            g.Controls.Add(lbl_listaContorni)
            g.Controls.Add(cmb_Contorni)
            ' An empty filler label takes the first column, so the Aggiungi/Rimuovi buttons land
            ' in the second column under the boundary list.
            g.Controls.Add(New Label With {.AutoSize = True})
            Dim bottoni As New FlowLayoutPanel With {.AutoSize = True}
            Dim bAgg As New Button With {.Text = "Aggiungi", .AutoSize = True}, bRim As New Button With {.Text = "Rimuovi", .AutoSize = True}
            bottoni.Controls.AddRange({bAgg, bRim})
            g.Controls.Add(bottoni)
            g.Controls.Add(lbl_listaAreeInterne)
            g.Controls.Add(lst_areeInterne)

            ' Absolute layout: rito moves the name box to (187, 37) and the type list to (187, 212).
            TabPage_pnl_Italia.Controls.Add(pnl_Italia)
            ' Rows are placed at y = 37 + 25·i, so "Nome" (i = 0) lands at 37 and "Tipo" (i = 7)
            ' at 212. Those two rows carry only a label here; their fields are the ones placed
            ' there from outside.
            Dim righe = {("Nome", CType(Nothing, Control)), ("Classe", txt_classe), ("Qualità", txt_qualita), ("Reddito dominicale", txt_rd),
                         ("Reddito agrario", txt_ra), ("Superficie censuaria", txt_sup_cens), ("Particella madre", TxtMadre), ("Tipo", Nothing),
                         ("Ditta", lbl_ditta), ("Layer", lbl_layer)}
            For i = 0 To righe.Length - 1
                Dim y = 37 + i * 25
                ' The label sits 3 pixels lower than its field so the texts line up.
                pnl_Italia.Controls.Add(New Label With {.Text = righe(i).Item1, .Location = New Point(10, y + 3), .AutoSize = True})
                If righe(i).Item2 IsNot Nothing Then
                    righe(i).Item2.Location = New Point(187, y)
                    ' Editable fields are widened to 200; a label keeps its automatic width.
                    If Not TypeOf righe(i).Item2 Is Label Then righe(i).Item2.Width = 200
                    pnl_Italia.Controls.Add(righe(i).Item2)
                End If
            Next

            GridPunti.Columns.Add("pto", "Punto")
            GridPunti.Columns.Add("tl", "Lato")
            ' Neither column is typed into: vertices are fixed, and side styles change only
            ' through the click menu.
            GridPunti.Columns("pto").ReadOnly = True
            GridPunti.Columns("tl").ReadOnly = True

            Dim doc = var_global.getActiveDocument()
            Dim layers = doc.GetLayers()
            For i = 1 To layers.GetCount()
                ' Deleted layers are skipped, so a combo index can differ from the layer's index
                ' in the document.
                If layers.LayerByIndex(i).IsDeleted() Then Continue For
                lbl_layer.Items.Add(layers.LayerByIndex(i).Nome)
                lbl_layer_g.Items.Add(layers.LayerByIndex(i).Nome)
            Next
            ' Message 1325 takes index 0, so survey i of the field book sits at index i of
            ' ListLib.
            ListLib.Items.Add(MsgLoaderImp.GetMsg(1325))
            Dim fb = doc.GetFieldbook()
            For i = 1 To fb.GetSurveyCount()
                ListLib.Items.Add(fb.SurveyByIndex(i).Titolo)
            Next
            ' Codes 1 to 6, 10 and 11. Other codes can still be shown, because cercaTipoLista
            ' appends them.
            For Each tp In {(1S, "Contorno generico"), (2S, "Particella"), (3S, "Fabbricato"), (4S, "Area interna"), (5S, "Strade"), (6S, "Acque"),
                            (10S, "Vincolo DTM"), (11S, "Esclusione DTM")}
                ListTipo.Items.Add(New TipologiaCont(tp.Item2, tp.Item1))
            Next

            OkAnnulla(Me, t, True)
            AddHandler bAgg.Click, Sub()
                                       Dim c = TryCast(cmb_Contorni.SelectedItem, ProxyContorni)
                                       ' Duplicates are found by name, not by index, so a boundary
                                       ' whose name is already listed is not added twice.
                                       If c IsNot Nothing AndAlso Not lst_areeInterne.Items.Cast(Of Object).Any(Function(x) x.ToString() = c.Nome) Then lst_areeInterne.Items.Add(c)
                                   End Sub
            AddHandler bRim.Click, Sub()
                                       ' With nothing selected the click does nothing.
                                       If lst_areeInterne.SelectedIndex >= 0 Then lst_areeInterne.Items.RemoveAt(lst_areeInterne.SelectedIndex)
                                   End Sub
            AddHandler GridPunti.CellClick, AddressOf GridPunti_CellClick
        End Sub

        ' The index in ListTipo of a type code; a code the list lacks is added to it.
        Public Function cercaTipoLista(ByVal tipo As Integer) As Integer
            ' Linear search by code. Code 10 is found at index 6 of the initial list.
            For i = 0 To ListTipo.Items.Count - 1
                If CType(ListTipo.Items(i), TipologiaCont).Tipo = tipo Then Return i
            Next
            ' Items.Add returns the new entry's position, so an unknown code such as 7 becomes
            ' "Tipo 7" at index 8 of the initial eight entries.
            Return ListTipo.Items.Add(New TipologiaCont("Tipo " & tipo, CShort(tipo)))
        End Function

        ' The type code of a ListTipo entry; -10 (unchanged) when none is chosen.
        Public Function cercaTipodaIndiceLista(ByVal indice As Integer) As Short
            ' Covers SelectedIndex -1, so an empty choice reads as -10.
            If indice < 0 OrElse indice >= ListTipo.Items.Count Then Return -10
            Return CType(ListTipo.Items(indice), TipologiaCont).Tipo
        End Function

        ' The text and colour a side of the given style code shows.
        Public Shared Function StileLato(ByVal codice As Integer, ByVal italia As Boolean) As (Testo As String, Colore As Color)
            ' A code outside 1 to 11 (the length of Stili) falls back to style 1, black solid.
            If codice < 1 OrElse codice > Stili.Length Then codice = 1
            Dim s = Stili(codice - 1)
            Dim linea As String
            ' Codes 1–3 draw a solid line, 4–6 a dashed one, and 7–9 a dotted one. Codes 10 and 11
            ' return message 30084 or 30085 with their colour, ignoring italia and the
            ' abbreviation.
            Select Case codice
                Case 1 To 3 : linea = "—————————————"
                Case 4 To 6 : linea = "—    —    —    —    —    —"
                Case 7 To 9 : linea = "·   ·   ·   ·   ·   ·   ·   ·   ·   ·"
                Case Else : Return (MsgLoaderImp.GetMsg(30084 + codice - 10), s.Colore)
            End Select
            ' With italia, code 2 reads "RC ( ——— … )" in red; without it, the bare line in the
            ' same colour.
            Return (If(italia, s.Sigla & " ( " & linea & " )", linea), s.Colore)
        End Function

        Private Sub GridPunti_CellClick(sender As Object, e As DataGridViewCellEventArgs)
            ' Only clicks on data rows of the side column open the menu.
            If e.RowIndex < 0 OrElse GridPunti.Columns(e.ColumnIndex).Name <> "tl" Then Return
            Dim cella = GridPunti.Item(e.ColumnIndex, e.RowIndex)
            ' The current text tells the two forms apart: only the cadastral form wraps the line
            ' in brackets. The chosen style is written back in the same form.
            Dim italia = Convert.ToString(cella.Value).Contains("(")
            Dim m As New ContextMenuStrip
            ' The menu always lists all eleven styles in their cadastral form, whatever form the
            ' cell shows.
            For codice = 1 To Stili.Length
                ' The copy gives each menu item's lambda its own code, so it does not see the loop
                ' variable's value after the loop.
                Dim c = codice
                Dim st = StileLato(c, True)
                m.Items.Add(st.Testo, Nothing, Sub()
                                                   Dim s = StileLato(c, italia)
                                                   cella.Value = s.Testo
                                                   cella.Style.ForeColor = s.Colore
                                                   ' Text, colour and code are set together, so the Tag
                                                   ' read back after OK always matches what the cell
                                                   ' shows.
                                                   cella.Tag = c
                                               End Sub)
            Next
            ' The menu opens at the mouse, with the screen position converted to grid coordinates.
            m.Show(GridPunti, GridPunti.PointToClient(Cursor.Position))
        End Sub

    End Class

End Namespace

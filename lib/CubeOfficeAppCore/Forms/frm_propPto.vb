Namespace CubeOfficeAppCore

    ' Properties of the selected survey points. The fields show the first selected point; with
    ' several points, the name and coordinates are disabled, a value that differs among them shows
    ' GetMsg(650) and the free fields GetMsg(655), both read by rito as "leave unchanged". Layer and
    ' colours read GetMsg(10253) as unchanged and GetMsg(10327) as by layer; a chosen colour is in
    ' the label's Tag.
    Public Class frm_propPto
        Inherits Form

        ''' <summary>
        ''' topoPoint is read only when isSingleSelection is True. selInfo carries the values shared
        ''' by the selection, with "[xxx]" or -10 where the points differ.
        ''' </summary>
        Public Structure PropPuntoParams
            Public topoPoint As CubeDoc.CubePuntoTopo
            Public isSingleSelection As Boolean
            Public selInfo As PointsSelectionInfo
        End Structure

        Public txt_nome_punto As New TextBox, txt_informazione As New TextBox With {.Width = 260}
        Public list_code As ComboBox = Lista(True)
        Public ckb_FixedCoord As New CheckBox
        Public txt_coord_x As New TextBox, txt_coord_y As New TextBox, txt_coord_z As New TextBox
        Public lbl_layer As ComboBox = Lista(False)
        Public lbl_colore_simb As Label = EtichettaColore(), lbl_colore As Label = EtichettaColore()
        ''' <summary>
        ''' Filled with the names of the installed font families.
        ''' </summary>
        Public lbl_font As ComboBox = Lista(True, FontFamily.Families.Select(Function(ff) CObj(ff.Name)).ToArray())
        Public ListSimboli As ComboBox = Lista(True, Numeri(0, 15))
        Public fTopo As New PtiTopo
        Public txt_dim_font As New TextBox, txt_dim_simb As New TextBox, txt_etichetta As New TextBox With {.Multiline = True, .Height = 48}
        Public txt_offsetx As New TextBox, txt_offsety As New TextBox, txt_rotaz_simb As New TextBox
        Public txt_sqmx As New TextBox, txt_sqmy As New TextBox, txt_sqmz As New TextBox
        Public cmb_risorsa As ComboBox = Lista(True)

        Public Sub New(ByVal params As PropPuntoParams)
            Dim t = Tabella(Me, "Proprietà punti")
            Dim tc = Schede(t, 440, 420)
            Dim g = Pagina(tc, "Generale")
            Riga(g, "Nome", txt_nome_punto)
            Riga(g, "Descrizione", txt_informazione)
            Riga(g, "Codice", list_code)
            Riga(g, "Layer", lbl_layer)
            Opzione(g, ckb_FixedCoord, "Coordinate fisse")
            Riga(g, "X", txt_coord_x)
            Riga(g, "Y", txt_coord_y)
            Riga(g, "Z", txt_coord_z)
            Riga(g, "Sqm X", txt_sqmx)
            Riga(g, "Sqm Y", txt_sqmy)
            Riga(g, "Sqm Z", txt_sqmz)
            Riga(g, "Risorse", cmb_risorsa)
            Dim s = Pagina(tc, "Simbolo ed etichetta")
            Riga(s, "Simbolo", ListSimboli)
            Riga(s, "Dimensione simbolo", txt_dim_simb)
            Riga(s, "Rotazione simbolo", txt_rotaz_simb)
            Riga(s, "Colore simbolo", lbl_colore_simb)
            Riga(s, "Etichetta", txt_etichetta)
            Riga(s, "Carattere", lbl_font)
            Riga(s, "Altezza testo", txt_dim_font)
            Riga(s, "Colore testo", lbl_colore)
            Riga(s, "Spostamento X", txt_offsetx)
            Riga(s, "Spostamento Y", txt_offsety)
            OkAnnulla(Me, t)
            ' Riempi runs after all the controls are placed, since it fills the lists and fields
            ' built above.
            Riempi(params)
        End Sub

        Private Shared Function EtichettaColore() As Label
            ' A label used as a colour picker: a click opens its menu just below it. A negative
            ' result from the colour chooser leaves the colour unchanged.
            Dim l As New Label With {.AutoSize = False, .Size = New Size(120, 20), .BorderStyle = BorderStyle.FixedSingle, .TextAlign = ContentAlignment.MiddleCenter}
            Dim m As New ContextMenuStrip
            m.Items.Add(MsgLoaderImp.GetMsg(10253), Nothing, Sub() ImpostaColore(l, -10))
            m.Items.Add(MsgLoaderImp.GetMsg(10327), Nothing, Sub() ImpostaColore(l, -1))
            m.Items.Add("...", Nothing, Sub()
                                            Dim c = frm_colori.ScegliColore(l.FindForm())
                                            If c >= 0 Then ImpostaColore(l, c)
                                        End Sub)
            l.ContextMenuStrip = m
            AddHandler l.Click, Sub() m.Show(l, 0, l.Height)
            Return l
        End Function

        ' -10 unchanged, -1 by layer, otherwise the colour index (also kept in Tag).
        Private Shared Sub ImpostaColore(ByVal l As Label, ByVal colore As Integer)
            ' Tag is set in every case, so a caller reads -10, -1 or the colour index from Tag and
            ' not from the label's text or colour.
            l.Tag = colore
            Select Case colore
                Case -10 : l.Text = MsgLoaderImp.GetMsg(10253) : l.BackColor = SystemColors.Control
                Case -1 : l.Text = MsgLoaderImp.GetMsg(10327) : l.BackColor = SystemColors.Control
                Case Else
                    l.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(colore)
                    frm_colori.checkBackgroundColor(CShort(colore), l)
            End Select
        End Sub

        Private Sub Riempi(ByVal params As PropPuntoParams)
            Dim p = params.topoPoint
            Dim info = params.selInfo
            Dim singolo = params.isSingleSelection
            Dim molti = MsgLoaderImp.GetMsg(650), invariato = MsgLoaderImp.GetMsg(655)
            Dim doc = var_global.getActiveDocument()
            Dim layers = doc.GetLayers()

            ' Item 0 is the "unchanged" entry, followed by the layers that are not deleted. The
            ' combo stays on item 0 unless exactly one point is selected.
            lbl_layer.Items.Add(MsgLoaderImp.GetMsg(10253))
            For i = 1 To layers.GetCount()
                If Not layers.LayerByIndex(i).IsDeleted() Then lbl_layer.Items.Add(layers.LayerByIndex(i).Nome)
            Next
            lbl_layer.SelectedIndex = 0
            ' p.Layer is used as a 1-based index into the layer collection.
            If singolo Then lbl_layer.Text = layers.LayerByIndex(p.Layer).Nome

            ' The codes of all non-deleted points in the document, not only the selected ones,
            ' without duplicates or empty codes, in sorted order.
            Dim codici As New SortedSet(Of String)
            Dim pt = doc.GetPuntiTopo()
            For i = 1 To pt.GetCount()
                If Not pt.PointByIndex(i).IsDeleted() AndAlso pt.PointByIndex(i).Code <> "" Then codici.Add(pt.PointByIndex(i).Code)
            Next
            list_code.Items.AddRange(codici.ToArray())

            txt_nome_punto.Enabled = singolo
            txt_coord_x.Enabled = singolo : txt_coord_y.Enabled = singolo : txt_coord_z.Enabled = singolo
            If singolo Then
                txt_nome_punto.Text = p.Nome
                Dim dec As Integer = var_global.dec_coord
                ' The coordinates are shown with var_global.dec_coord decimals.
                txt_coord_x.Text = p.Pos.x.MyOutFormat(dec) : txt_coord_y.Text = p.Pos.y.MyOutFormat(dec) : txt_coord_z.Text = p.Pos.z.MyOutFormat(dec)
                ckb_FixedCoord.Checked = p.HasFixedCoords()
                ' Risorsa is a "|"-separated list of paths: only the file names are listed, empty
                ' entries are skipped, and the first one is shown.
                For Each r In p.Risorsa.Split("|"c).Where(Function(x) x <> "")
                    cmb_risorsa.Items.Add(IO.Path.GetFileName(r))
                Next
                If cmb_risorsa.Items.Count > 0 Then cmb_risorsa.SelectedIndex = 0
            End If
            ' "[xxx]" in selInfo marks a text that differs among the points; the numeric values
            ' below use -10 for the same purpose.
            txt_informazione.Text = If(info.Descrizione = "[xxx]", molti, info.Descrizione)
            list_code.Text = If(info.Code = "[xxx]", molti, info.Code)
            lbl_font.Text = If(info.NomeFont = "[xxx]", molti, info.NomeFont)
            ' A symbol number above 15 is shown as differing too, like -10.
            ListSimboli.Text = If(info.Simbolo = -10 OrElse info.Simbolo > 15, molti, info.Simbolo.ToString())
            txt_dim_font.Text = If(info.HFont = -10, molti, CDbl(info.HFont).MyOutFormat(2))
            txt_dim_simb.Text = If(info.DimSimb = -10, molti, info.DimSimb.MyOutFormat(2))
            ' These values are not in selInfo: a single point shows its own, and several points
            ' show the "leave unchanged" text.
            txt_etichetta.Text = If(singolo, p.Etichetta, invariato)
            txt_rotaz_simb.Text = If(singolo, p.RotSimb.MyOutFormat(4), invariato)
            txt_offsetx.Text = If(singolo, p.OffsetX.MyOutFormat(3), invariato)
            txt_offsety.Text = If(singolo, p.OffsetY.MyOutFormat(3), invariato)
            txt_sqmx.Text = If(singolo, p.sqmE.MyOutFormat(3), invariato)
            txt_sqmy.Text = If(singolo, p.sqmN.MyOutFormat(3), invariato)
            txt_sqmz.Text = If(singolo, p.sqmZ.MyOutFormat(3), invariato)
            ' A colour of -10 puts the label into its "unchanged" state; any other value is shown
            ' as given.
            ImpostaColore(lbl_colore_simb, If(info.ColoreSimb = -10, -10, info.ColoreSimb))
            ImpostaColore(lbl_colore, If(info.ColoreTxt = -10, -10, info.ColoreTxt))
        End Sub

    End Class

End Namespace

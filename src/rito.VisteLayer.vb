' Manages the main form's MDI view windows, the project tool panel, saved window layout and the
' layer, colour, line-type and thickness pickers. View commands show or hide the 2D, 3D, fieldbook
' and point-table windows, and every command ends by re-arranging the MDI children and the tool
' panel. GetLayout and SaveLayout form a pair: both use My.Settings and the ToolStripManager key
' "thc2", so what one writes the other reads back. The four picker lists are rebuilt from the
' active document's layer and line tables. Their selections are written to var_global.ImpostDis
' slots 1 to 3, where -1 means "use the active layer's own value" and any other value is offset by
' one from the list position because entry 0 is always the default entry.
Imports AppSharedCS
Imports CubeDoc
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.AppWindowIDs
Imports AppShared
Imports CubeNativeUtilsInterop

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

#Region "Oggetti vari"

#End Region

#Region "Gestione Viste"

    ' MDI windows volatile reference


    Friend Sub GestioneViste(ByVal StriCmd As String)
        ' Read before any window is shown or hidden, so it reflects the window that was active
        ' when the command arrived; the 3D case passes it to TrovaMaxMin.
        Dim LastWindow = getActiveWindow()

        Try
            ' SuspendLayout is paired with ResumeLayout in Finally, so layout resumes even when a
            ' step throws; any exception raised here is discarded.
            Me.SuspendLayout()
            ' Viste MDI
            Select Case StriCmd
                ' Each case matches either the localized text from MsgLoaderImp.GetMsg or a fixed
                ' command string. A window that is hidden or minimized is shown or restored and
                ' its ribbon button is checked; a window that is visible and not minimized is
                ' hidden and unchecked. For example, a minimized 2D window is restored to Normal,
                ' not hidden.
                Case MsgLoaderImp.GetMsg(1383), "open2dwnd" 'VISTE|PIANTA|GENERALE
                    If mCAD2DWindow.Visible = False Or mCAD2DWindow.WindowState = FormWindowState.Minimized Then
                        If mCAD2DWindow.Visible = False Then
                            mCAD2DWindow.Show()
                        ElseIf mCAD2DWindow.WindowState = FormWindowState.Minimized Then
                            mCAD2DWindow.WindowState = FormWindowState.Normal
                        End If
                        Me.btnPianta.Checked = True
                        ' The view is reinitialized and the graphics regenerated only on the show
                        ' path, so hiding a window does no redraw work.
                        Me.InizializzaVista(0)
                        Me.RigeneraGrafica(False)
                        Me.TabTree.SelectedTab = Me.TabProgetto
                    Else
                        mCAD2DWindow.Hide()
                        Me.btnPianta.Checked = False
                    End If
                Case MsgLoaderImp.GetMsg(1384), "open3dwnd" 'VISTE|3D|AXON
                    If mCAD3DWindow.Visible = False Or mCAD3DWindow.WindowState = FormWindowState.Minimized Then
                        If mCAD3DWindow.Visible = False Then
                            mCAD3DWindow.Show()
                        ElseIf mCAD3DWindow.WindowState = FormWindowState.Minimized Then
                            mCAD3DWindow.WindowState = FormWindowState.Normal
                        End If
                        Me.btnV3D.Checked = True
                        ' TrovaEstremiReali runs on every opening. TrovaMaxMin runs only while the
                        ' Limiti3DCalc setting is False, and setting it to True afterwards makes
                        ' later openings skip it until something resets the flag.
                        TrovaEstremiReali()
                        If My.Settings.Limiti3DCalc = False Then
                            TrovaMaxMin(CShort(LastWindow))
                            My.Settings.Limiti3DCalc = True
                        End If
                        Me.InizializzaVista(0)
                        Me.RigeneraGrafica(False)
                        Me.TabTree.SelectedTab = Me.TabProgetto
                    Else
                        mCAD3DWindow.Hide()
                        Me.btnV3D.Checked = False
                    End If
                ' Same toggle as the drawing windows, but with no view initialization or graphics
                ' regeneration.
                Case MsgLoaderImp.GetMsg(2787), "openfbwnd"
                    If mFieldbookWindow.Visible = False Or mFieldbookWindow.WindowState = FormWindowState.Minimized Then
                        If mFieldbookWindow.Visible = False Then
                            mFieldbookWindow.Show()
                        ElseIf mFieldbookWindow.WindowState = FormWindowState.Minimized Then
                            mFieldbookWindow.WindowState = FormWindowState.Normal
                        End If
                        Me.btnFBook.Checked = True
                        Me.TabTree.SelectedTab = Me.TabProgetto
                    Else
                        mFieldbookWindow.Hide()
                        Me.btnFBook.Checked = False
                    End If
                ' The point table is matched only by its message text, with no literal command
                ' alias, and it does not switch the project tab.
                Case MsgLoaderImp.GetMsg(2786)
                    If mTablePointView.Visible = False Or mTablePointView.WindowState = FormWindowState.Minimized Then
                        If mTablePointView.Visible = False Then
                            mTablePointView.Show()
                        ElseIf mTablePointView.WindowState = FormWindowState.Minimized Then
                            mTablePointView.WindowState = FormWindowState.Normal
                        End If
                        Me.BtnTablePunti.Checked = True
                    Else
                        mTablePointView.Hide()
                        Me.BtnTablePunti.Checked = False
                    End If

            End Select
            ' Runs after every command, including one that matches no case, so the MDI arrangement
            ' always follows the current tiling buttons.
            SistemaLayoutFin()
        Catch ex As Exception
        Finally
            Me.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Only marks the layout as pending; the layout itself is not recomputed inside the resize
    ''' event.
    ''' </summary>
    Private Sub rito_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        mSistemaLayoutFinPending = True
    End Sub

    ' Finestre del programma 
    ''' <summary>
    ''' Vertical tiling wins when both buttons are checked; with neither, windows cascade. The tool
    ''' panel is laid out only while both tbTree and TabTree are visible.
    ''' </summary>
    Private Sub SistemaLayoutFin()

        ' tipo di finestre
        If Me.btnFinVert.Checked Then
            Me.LayoutMdi(MdiLayout.TileVertical)
        ElseIf Me.btnFinOriz.Checked Then
            Me.LayoutMdi(MdiLayout.TileHorizontal)
        Else
            Me.LayoutMdi(MdiLayout.Cascade)
        End If

        'layout ALBERO PROGETTI
        If Me.tbTree.Visible Then
            ' An exception while positioning is discarded, leaving each control where the
            ' statements before the failure put it.
            Try
                'tbTree
                If Me.TabTree.Visible Then
                    ' tbTree is moved into the project tab, and TabTree gets a fixed width of 220.
                    ' Every width below is derived from TabTree's client width.
                    Me.tbTree.Parent = Me.TabProgetto
                    Me.tbTree.Visible = True
                    Me.TabTree.Width = 220
                    Me.tbTree.Top = 20
                    Me.tbTree.Left = 0
                    Me.tbTree.Width = 212
                    '
                    Me.TreeProject.Left = 1
                    ' The tree starts one pixel below tbTree's bottom edge, so it moves whenever
                    ' tbTree's height changes.
                    Me.TreeProject.Top = Me.tbTree.Top + Me.tbTree.Height + 1
                    '
                    Me.LblStrumZoom.Width = Me.TabTree.ClientRectangle.Width
                    Me.BtnStrumZoomLim.Top = Me.LblStrumZoom.Top + Me.LblStrumZoom.Height + 2
                    Me.BtnStrumZoomFin.Top = Me.LblStrumZoom.Top + Me.LblStrumZoom.Height + 2
                    Me.BtnStrumPanDin.Top = Me.LblStrumZoom.Top + Me.LblStrumZoom.Height + 2
                    ' The three zoom buttons share the client width minus 15, with 2-pixel gaps.
                    ' The Double quotient is rounded on assignment, so a client width of 215 gives
                    ' (215-15)/3 = 66.67, which becomes 67, and Left values of 0, 69 and 138.
                    Me.BtnStrumZoomLim.Width = (Me.TabTree.ClientRectangle.Width - 15) / 3
                    Me.BtnStrumZoomFin.Width = (Me.TabTree.ClientRectangle.Width - 15) / 3
                    Me.BtnStrumPanDin.Width = (Me.TabTree.ClientRectangle.Width - 15) / 3
                    Me.BtnStrumZoomLim.Left = 0
                    Me.BtnStrumZoomFin.Left = Me.BtnStrumZoomLim.Left + Me.BtnStrumZoomLim.Width + 2
                    Me.BtnStrumPanDin.Left = Me.BtnStrumZoomFin.Left + Me.BtnStrumZoomFin.Width + 2
                    '
                    Me.LblStrumSnap.Width = Me.TabTree.ClientRectangle.Width
                    ' Each row's Top is chained from the previous row's Top + Height + 2. The rows
                    ' stack as zoom label, zoom buttons, snap label, two snap rows, main label,
                    ' then reset/undo, so changing any control's height shifts every row below it.
                    Me.LblStrumSnap.Top = Me.BtnStrumZoomLim.Top + Me.BtnStrumZoomLim.Height + 2
                    Me.OpOsnap1.Top = Me.LblStrumSnap.Top + Me.LblStrumSnap.Height + 2
                    Me.OpOsnap2.Top = Me.LblStrumSnap.Top + Me.LblStrumSnap.Height + 2
                    Me.OpOsnap3.Top = Me.LblStrumSnap.Top + Me.LblStrumSnap.Height + 2
                    Me.OpOsnap4.Top = Me.LblStrumSnap.Top + Me.LblStrumSnap.Height + 2
                    ' Four snap buttons per row. The second row subtracts 16 instead of 15, and
                    ' rounding can make its buttons one pixel narrower. With a width of 218, the
                    ' first row gets 203/4 = 50.75, which becomes 51, and the second gets 202/4 =
                    ' 50.5, which rounds to even as 50.
                    Me.OpOsnap1.Width = (Me.TabTree.ClientRectangle.Width - 15) / 4
                    Me.OpOsnap2.Width = (Me.TabTree.ClientRectangle.Width - 15) / 4
                    Me.OpOsnap3.Width = (Me.TabTree.ClientRectangle.Width - 15) / 4
                    Me.OpOsnap4.Width = (Me.TabTree.ClientRectangle.Width - 15) / 4
                    Me.OpOsnap1.Left = 0
                    Me.OpOsnap2.Left = Me.OpOsnap1.Left + Me.OpOsnap1.Width + 2
                    Me.OpOsnap3.Left = Me.OpOsnap2.Left + Me.OpOsnap2.Width + 2
                    Me.OpOsnap4.Left = Me.OpOsnap3.Left + Me.OpOsnap3.Width + 2
                    '
                    Me.OpOsnap5.Top = Me.OpOsnap1.Top + Me.OpOsnap1.Height + 2
                    Me.OpOsnap6.Top = Me.OpOsnap1.Top + Me.OpOsnap1.Height + 2
                    Me.OpOsnap7.Top = Me.OpOsnap1.Top + Me.OpOsnap1.Height + 2
                    Me.OpOsnap8.Top = Me.OpOsnap1.Top + Me.OpOsnap1.Height + 2
                    Me.OpOsnap5.Width = (Me.TabTree.ClientRectangle.Width - 16) / 4
                    Me.OpOsnap6.Width = (Me.TabTree.ClientRectangle.Width - 16) / 4
                    Me.OpOsnap7.Width = (Me.TabTree.ClientRectangle.Width - 16) / 4
                    Me.OpOsnap8.Width = (Me.TabTree.ClientRectangle.Width - 16) / 4
                    Me.OpOsnap5.Left = 0
                    Me.OpOsnap6.Left = Me.OpOsnap5.Left + Me.OpOsnap5.Width + 2
                    Me.OpOsnap7.Left = Me.OpOsnap6.Left + Me.OpOsnap6.Width + 2
                    Me.OpOsnap8.Left = Me.OpOsnap7.Left + Me.OpOsnap7.Width + 2
                    '
                    Me.LblStrumPrinc.Width = Me.TabTree.ClientRectangle.Width
                    Me.LblStrumPrinc.Top = Me.OpOsnap5.Top + Me.OpOsnap5.Height + 2
                    Me.BtnStrumReset.Top = Me.LblStrumPrinc.Top + Me.LblStrumPrinc.Height + 2
                    Me.BtnStrumAnnulla.Top = Me.LblStrumPrinc.Top + Me.LblStrumPrinc.Height + 2
                    ' Reset and undo split the client width minus 12 into two halves separated by
                    ' a 2-pixel gap.
                    Me.BtnStrumReset.Width = (Me.TabTree.ClientRectangle.Width - 12) / 2
                    Me.BtnStrumAnnulla.Width = (Me.TabTree.ClientRectangle.Width - 12) / 2
                    Me.BtnStrumReset.Left = 0
                    Me.BtnStrumAnnulla.Left = Me.BtnStrumReset.Left + Me.BtnStrumReset.Width + 2
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

#End Region

#Region "Coordinatore GiAllSetting"

    ''' <summary>
    ''' When SetDef is True, the saved window state and toolstrip positions are skipped, but the
    ''' ribbon height is still taken from settings. SistemaLayoutFin runs twice: once after the
    ''' command bar is set up and again after the status-bar controls are hidden.
    ''' </summary>
    Private Sub GetLayout(ByVal SetDef As Boolean)
        ' Gest. stato finestra
        Me.SuspendLayout()
        If Not SetDef Then
            Me.WindowState = My.Settings.RitoState
        End If
        ' Ribbon 
        Me.Ribbon1.Height = My.Settings.RibbonHeight
        ' appCore Status Bar
        BarraStato.Dock = System.Windows.Forms.DockStyle.Bottom
        BarraStato.Visible = True
        ' An exception from reading the command bar's parent is discarded, so the rest of the
        ' restore continues.
        Try

            ' barra comandi
            If TbBarraComando.Parent.AccessibleName = "sinistra" Or TbBarraComando.Parent.AccessibleName = "destra" Then
            End If
            TbBarraComando.Visible = True
        Catch ex As Exception

        End Try
        SistemaLayoutFin()
        ' barre utent
        If SetDef = False Then
            ' The key must match the one SaveLayout passes to ToolStripManager.SaveSettings, or
            ' the saved toolbar positions are not found.
            ToolStripManager.LoadSettings(Me, "thc2")
        End If
        ' After loading, only toolbars whose parent panel has AccessibleName "SfondoCAD" are
        ' forced visible; toolbars docked elsewhere keep their loaded visibility.
        If tbOsnap.Parent.AccessibleName = "SfondoCAD" Then
            tbOsnap.Visible = True
        End If
        If tbLayer.Parent.AccessibleName = "SfondoCAD" Then
            tbLayer.Left = 0
            tbLayer.Visible = True
        End If
        If tbLayout.Parent.AccessibleName = "SfondoCAD" Then
            tbLayout.Visible = True
        End If
        If tbZoom.Parent.AccessibleName = "SfondoCAD" Then
            tbZoom.Visible = True
        End If

        ' One Font instance, sized by DimFontTB, is shared by every listed control, so they all
        ' change size together.
        Dim FontTB As New Font("Arial", Me.DimFontTB, FontStyle.Regular)
        Me.TbBarraComando.Font = FontTB
        Me.LblIstruz.Font = FontTB
        Me.RigaComando.Font = FontTB
        Me.btnOpCAD1.Font = FontTB
        Me.btnOpCAD2.Font = FontTB
        Me.btnOpCAD3.Font = FontTB
        Me.btnOpCAD4.Font = FontTB
        Me.btnOpCAD5.Font = FontTB
        Me.LblListDescr.Font = FontTB
        Me.ListDescrizioni.Font = FontTB
        Me.LblListCode.Font = FontTB
        Me.ListCodici.Font = FontTB
        Me.BtnAnnulla.Font = FontTB
        Me.BarraStato.Font = FontTB
        Me.tbLayout.Font = FontTB
        Me.ListScale.Font = FontTB
        Me.TreeProject.Font = FontTB


        ' barra stato
        BarraStato.Dock = System.Windows.Forms.DockStyle.Bottom
        ' The progress bar and the status-bar operation controls are hidden on every restore,
        ' whatever state they had before.
        ProgBar.Visible = False
        btnOpCAD1.Visible = False
        btnOpCAD2.Visible = False
        btnOpCAD3.Visible = False
        btnOpCAD4.Visible = False
        btnOpCAD5.Visible = False
        LblListDescr.Visible = False
        ListDescrizioni.Visible = False
        LblListCode.Visible = False
        ListCodici.Visible = False
        BtnAnnulla.Visible = False
        SistemaLayoutFin()
        BarraStato.Visible = True

        If TbBarraComando.Parent.AccessibleName = "sinistra" Or TbBarraComando.Parent.AccessibleName = "destra" Then
        End If
        TbBarraComando.Visible = True


        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Mirrors GetLayout by saving the window state, the toolstrip positions under "thc2" and the
    ''' ribbon height. The settings reach the user store only through the final Save call.
    ''' </summary>
    Private Sub SaveLayout()
        ' Gest. stato finestra
        My.Settings.RitoState = Me.WindowState
        ' Barra comando utente
        ToolStripManager.SaveSettings(Me, "thc2")
        ' Ribbon
        My.Settings.RibbonHeight = Me.Ribbon1.Height
        My.Settings.Save()
    End Sub

#End Region

#Region "ListaLayer"

    'Procedure lista Layer
    Friend Sub PopolaListaLayer()
        ' Layers are read with indices 1 to GetCount inclusive, and entries with an empty name are
        ' skipped, so list positions differ from table indices. For example, with layers 1 "0", 2
        ' "" and 3 "Muri" (active), the list is ["0", "Muri"] and index 1 is selected. If no
        ' listed layer is the active one, SelectedIndex stays -1 and nothing is selected.
        Dim irig As Short
        Dim m_iActLayer As Short

        Dim LayerTable As CubeLayers = getActiveDocument().GetLayers
        'Pulisce lista layer


        m_iActLayer = -1

        ' Pulisce Composit Lista Layer
        ListLayer.Items.Clear()

        Dim ActiveLayer As Types.Layer = LayerTable.GetActiveLayer()
        For irig = 1 To LayerTable.GetCount()
            Dim m_LayerX As Types.Layer = LayerTable.LayerByIndex(irig)

            If (m_LayerX.Nome <> "") Then
                ' Aggiunge il layer dalla lista layer
                ListLayer.Items.Add(m_LayerX.Nome)
                ' Matches by object identity, not by field values, so the active layer is found
                ' only when GetActiveLayer returns the same instance that LayerByIndex returns.
                If Object.ReferenceEquals(m_LayerX, ActiveLayer) Then
                    m_iActLayer = ListLayer.Items.Count - 1
                End If
            End If
        Next
        ' Seleziona il layer attivo del disegno
        ListLayer.SelectedIndex = m_iActLayer
    End Sub

    ''' <summary>
    ''' Entry 0 is the default entry, followed by 256 entries "0" to "255", so list index = colour +
    ''' 1; for example, colour 7 is index 8. ImpostDis(1) = -1 selects the default. A value outside
    ''' -1 to 255 sets no selection after the Clear.
    ''' </summary>
    Private Sub PopolaListaColori()
        'Pulisce lista colori
        Dim irig As Short
        ListColor.Items.Clear()
        ' Aggiunge lo stile di default dalla lista colori al Composito
        ListColor.Items.Add(MsgLoaderImp.GetMsg(567))
        For irig = 0 To 255
            ' Aggiunge il colore alla lista colori
            ListColor.Items.Add(irig.ToString.Trim())
        Next
        ' Seleziona il colore 
        If var_global.ImpostDis(1) = -1 Then
            ListColor.SelectedIndex = 0
        ElseIf var_global.ImpostDis(1) >= 0 And var_global.ImpostDis(1) <= 255 Then
            ListColor.SelectedIndex = var_global.ImpostDis(1) + 1
        End If

    End Sub

    ''' <summary>
    ''' The first loop finds the table index whose Tipo equals the active layer's Tipo_linea, which
    ''' gives the default entry its label. idex2 starts at 0, so when no entry matches, the first
    ''' table entry's name is used. All line types are then appended, so list index = table index +
    ''' 1.
    ''' </summary>
    Private Sub PopolaListaLinee()
        Dim idex As Short
        Dim idx As Short
        Dim idex2 As Short

        Dim CurDocument As CubeDocument = getActiveDocument()
        Dim LayerTable As CubeLayers = CurDocument.GetLayers
        Dim LineTable As CubeLineTable = CurDocument.GetLineTable

        Dim ActiveLayer As Types.Layer = LayerTable.GetActiveLayer()
        'Pulisce lista linee

        Dim m_LineX As Types.TipoLinea

        ' Cerca il tipo di linea corrispondente al valore attuale
        For idex = 0 To LineTable.GetCount() - 1
            m_LineX = LineTable.LineTypeByIndex(idex)

            If m_LineX.Tipo = ActiveLayer.Tipo_linea Then
                idex2 = idex
                Exit For
            End If
        Next
        ' Pulisce Composito Lista Linee
        ListLine.Items.Clear()

        ' Aggiunge lo stile di default dalla lista linee al composito
        m_LineX = LineTable.LineTypeByIndex(idex2)
        ' Names of 10 or more characters are cut to their first 10 in the default label; a
        ' 12-character name shows only its first 10.
        If m_LineX.Nome.Length >= 10 Then
            ListLine.Items.Add(MsgLoaderImp.GetMsg(567) & " " & m_LineX.Nome.Substring(0, 10))
        Else
            ListLine.Items.Add(MsgLoaderImp.GetMsg(567) & " " & m_LineX.Nome)
        End If

        For idex = 0 To LineTable.GetCount() - 1
            ' Aggiunge linea dalla lista linee del documento attivo
            m_LineX = LineTable.LineTypeByIndex(idex)
            ListLine.Items.Add(m_LineX.Nome)
        Next
        ' Seleziona la riga
        If var_global.ImpostDis(2) = -1 Then
            ListLine.SelectedIndex = 0
        Else
            ' ImpostDis(2) holds a line-type code (Tipo), not a table index, so the code is looked
            ' up. For example, code 3 at table index 2 selects list index 3.
            For idx = 0 To LineTable.GetCount() - 1
                m_LineX = LineTable.LineTypeByIndex(idx)
                If m_LineX.Tipo = var_global.ImpostDis(2) Then
                    ListLine.SelectedIndex = (idx + 1)
                    Exit Sub
                End If
            Next
            ' No line type in the table has the stored code: the default entry is selected.
            var_global.ImpostDis(2) = -1
            ListLine.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' The default entry shows the active layer's Spessore divided by 10 with two decimals. Entries
    ''' 1 to 50 show 0.10 to 5.00. A stored value k selects list index k+1, which shows (k+1)/10, so
    ''' stored values 0 to 49 cover the 50 entries.
    ''' </summary>
    Private Sub PopolaListaSpessori()
        Dim m_ati As Short
        ' pulisce lista spessori
        Dim ActiveLayer As Types.Layer = getActiveDocument().GetLayers.GetActiveLayer()
        ListSpess.Items.Clear()
        ' Aggiunge lo stile di default dalla lista spessori al composito
        ListSpess.Items.Add(MsgLoaderImp.GetMsg(567) & ": " & NumFormat.MyOutFormat(ActiveLayer.Spessore / 10, "0.00", 0))
        For m_ati = 1 To 50
            ' Aggiunge all'array lista spessori con 2 cifre decimali
            ListSpess.Items.Add(NumFormat.MyOutFormat(m_ati / 10, "0.00", 0))
        Next

        If var_global.ImpostDis(3) = -1 Then
            ListSpess.SelectedIndex = 0
        Else
            ListSpess.SelectedIndex = var_global.ImpostDis(3) + 1
        End If
    End Sub


    ''' <summary>
    ''' Finds the non-deleted project section whose id equals the active section id and activates
    ''' the layer named "PR_" plus that section's name; for example, section "Nord" activates
    ''' "PR_Nord". With no matching section, the active layer is left unchanged.
    ''' </summary>
    Private Sub LayerDaProgettoAttivo()
        Dim Doc As CubeDocument = var_global.getActiveDocument()
        '
        Dim Layers As CubeLayers = Doc.GetLayers
        Dim ProgettoSez As CubeProgettiSez = Doc.GetProgSez


        Dim b As Short
        Dim newactivelayer As String = ""
        Dim id As Short = ProgettoSez.GetIdProgSezAttivo()
        For b = 0 To ProgettoSez.GetCount() - 1
            Dim ProgSez As CubeProgSez = ProgettoSez.ProgSezByIndex(b)
            If ProgSez.IsDeleted = False AndAlso ProgSez.id = id Then
                newactivelayer = "PR_" & ProgSez.Nome
                Exit For
            End If
        Next

        If newactivelayer <> "" Then
            Dim idx As Short
            idx = Layers.LayerIndexByName(newactivelayer)
            Layers.SetActiveLayerIndex(idx)
        End If
    End Sub

#End Region

#Region "ComboBox Spessore linee e colori"

    ''' <summary>
    ''' A result of -1 from the name lookup means the selected text matched no layer, and nothing
    ''' changes. On success, the colour, line and thickness lists are rebuilt because their default
    ''' entries show the newly active layer's values.
    ''' </summary>
    Private Sub ListLayer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim idx As Short = InOutData.LayerByName(ListLayer.Text, False, False)
        If idx <> -1 Then
            getActiveDocument().GetLayers.SetActiveLayerIndex(idx)
            PopolaListaColori()
            PopolaListaLinee()
            PopolaListaSpessori()
        End If
    End Sub

    ' disegna voce lista layer
    Private Sub ListLayer_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' Rebuilds the map from list position to table index using the same skip-empty-name rule
        ' as PopolaListaLayer. id2 is 1-based, so item e.Index uses id2(e.Index + 1). With layers
        ' 1 "0", 2 "" and 3 "Muri", id2(1) = 1 and id2(2) = 3. The map is rebuilt on every item
        ' draw.
        Dim LayerTable As CubeLayers = getActiveDocument().GetLayers
        ' determina se il menu è selezionato 
        Dim id2(LayerTable.GetCount()) As Short
        Dim m_iLayer As Short
        Dim m_Layer As Types.Layer
        Dim contalay As Short

        Dim selected As Boolean = ((e.State And DrawItemState.Selected) = DrawItemState.Selected)
        Dim IsComboBoxEdit As Boolean = ((e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit)

        contalay = 0
        For m_iLayer = 1 To LayerTable.GetCount()
            m_Layer = LayerTable.LayerByIndex(m_iLayer)
            If (m_Layer.Nome <> "") Then
                contalay = contalay + 1
                id2(contalay) = m_iLayer
            End If
        Next

        If e.Index <> -1 Then
            Dim tmpLayer As Types.Layer = LayerTable.LayerByIndex(id2(e.Index + 1))
            Dim theRect As System.Drawing.Rectangle = e.Bounds
            ' The highlight rectangle is shrunk by one pixel on each side so its border stays
            ' inside the item bounds.
            theRect.Inflate(-1, -1)
            ' pulisce il rettangolo della voce
            e.Graphics.FillRectangle(New SolidBrush(System.Drawing.SystemColors.Window), New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            ' disegna visibilità layer
            If tmpLayer.Visibile = True Then
                ' Icons sit in 18-pixel columns at x offsets 0, 18 and 36, the colour swatch is at
                ' 54 and the text starts at 72.
                e.Graphics.DrawImage(My.Resources.layerOn, e.Bounds.Left, e.Bounds.Top)
            Else
                e.Graphics.DrawImage(My.Resources.layer_off, e.Bounds.Left, e.Bounds.Top)
            End If
            ' disegna lock layer
            If tmpLayer.Bloccato = False Then
                e.Graphics.DrawImage(My.Resources.unlock, e.Bounds.Left + 18, e.Bounds.Top)
            Else
                e.Graphics.DrawImage(My.Resources.lock, e.Bounds.Left + 18, e.Bounds.Top)
            End If
            ' disegna print layer
            If tmpLayer.No_print = False Then
                e.Graphics.DrawImage(My.Resources.si_print, e.Bounds.Left + 36, e.Bounds.Top)
            Else
                e.Graphics.DrawImage(My.Resources.no_print, e.Bounds.Left + 36, e.Bounds.Top)
            End If
            ' disegna colore layer
            Dim newBito As New Bitmap(16, 16)                           'bitmap nuovo
            Dim pnColoreBordoLay As New Pen(Brushes.Black)
            Dim spennel As Brush                                        'brush di filling
            ' The layer's Colore is used as an index into the shared colour table.
            spennel = New SolidBrush(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(tmpLayer.Colore))
            pnColoreBordoLay.Width = 1.0F
            Dim grlay As Graphics = Graphics.FromImage(newBito)         'XGraphcs dell'immagine
            grlay.FillRectangle(spennel, 0, 0, 16, 16)
            grlay.DrawRectangle(pnColoreBordoLay, 0, 0, 15, 15)
            e.Graphics.DrawImage(newBito, e.Bounds.Left + 54, e.Bounds.Top)
            ' disegna il testo della voce
            e.Graphics.DrawString(Me.ListLayer.Items(e.Index).ToString, Me.ListLayer.Font, Brushes.Black, New RectangleF(e.Bounds.X + 72, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            e.DrawFocusRectangle()
            ' disegna rettangolo voce selezionata 
            If selected = True And IsComboBoxEdit = False Then
                e.Graphics.FillRectangle(New SolidBrush(Color.FromArgb(32, 0, 125, 255)), theRect)
                e.Graphics.DrawRectangle(Pens.Blue, theRect)
            End If
            newBito.Dispose()
            grlay.Dispose()
            spennel.Dispose()
            pnColoreBordoLay.Dispose()
        End If

    End Sub

    ' disegna voce lista colori
    Private Sub ListColor_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' Item 0 is the default entry and shows the active layer's colour; any other item shows
        ' colour e.Index - 1, so item 8 shows colour 7. The text starts 15 pixels right, next to
        ' the 16-pixel swatch.
        Dim columnx As Short
        Dim LayerTable As CubeLayers = getActiveDocument().GetLayers
        ' determina se il menu è selezionato 
        Dim selected As Boolean = ((e.State And DrawItemState.Selected) = DrawItemState.Selected)
        Dim IsComboBoxEdit As Boolean = ((e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit)

        If e.Index <> -1 Then
            Dim theRect As System.Drawing.Rectangle = e.Bounds
            theRect.Inflate(-1, -1)
            ' pulisce il rettangolo della voce
            e.Graphics.FillRectangle(New SolidBrush(System.Drawing.SystemColors.Window), New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            ' disegna colore 
            columnx = e.Index
            Dim newBito As New Bitmap(16, 16)
            Dim pnColoreBordo As New Pen(Brushes.Black)
            Dim spennel As Brush
            If columnx = 0 Then
                Dim sttmp As Types.Layer = LayerTable.GetActiveLayer()
                spennel = New SolidBrush(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(sttmp.Colore))
            Else
                columnx = e.Index - 1
                spennel = New SolidBrush(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(columnx))
            End If
            pnColoreBordo.Width = 1.0F
            Dim gr As Graphics = Graphics.FromImage(newBito)
            gr.FillRectangle(spennel, 0, 0, 16, 16)
            gr.DrawRectangle(pnColoreBordo, 0, 0, 15, 15)
            e.Graphics.DrawImage(newBito, e.Bounds.Left, e.Bounds.Top)
            ' disegna il testo della voce
            e.Graphics.DrawString(ListColor.Items(e.Index).ToString, ListColor.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            e.DrawFocusRectangle()
            ' disegna rettangolo voce selezionata 
            If selected = True And IsComboBoxEdit = False Then
                e.Graphics.FillRectangle(New SolidBrush(Color.FromArgb(32, 0, 125, 255)), theRect)
                e.Graphics.DrawRectangle(Pens.Blue, theRect)
            End If
            newBito.Dispose()
            gr.Dispose()
            spennel.Dispose()
            pnColoreBordo.Dispose()
        End If
    End Sub

    Private Sub ListColor_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Interrompe la gestione se rimuove tutte le voci
        If Visible = False Then
            Exit Sub
        End If
        ' Undoes the +1 offset used when the list is filled: the default entry stores -1 and the
        ' item "7" stores 7.
        var_global.ImpostDis(1) = ListColor.SelectedIndex - 1
    End Sub

    Private Sub ListLine_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim m_LineX As Types.TipoLinea
        ' Interrompe la gestione se rimuove tutte le voci
        If Visible = False Then
            Exit Sub
        End If
        Dim LineTable As CubeLineTable = getActiveDocument().GetLineTable
        ' List index 0 is the default entry and stores -1. Any other index stores the Tipo code of
        ' table entry SelectedIndex - 1, which is the form PopolaListaLinee searches for when
        ' restoring the selection.
        If ListLine.SelectedIndex - 1 = -1 Then
            var_global.ImpostDis(2) = -1
            Exit Sub
        End If
        m_LineX = LineTable.LineTypeByIndex(ListLine.SelectedIndex - 1)
        var_global.ImpostDis(2) = m_LineX.Tipo
    End Sub

    Private Sub ListSpess_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Interrompe la gestione se rimuove tutte le voci
        If Visible = False Then
            Exit Sub
        End If
        ' Stores the list position minus one, the same offset PopolaListaSpessori adds back when
        ' selecting; the default entry stores -1.
        var_global.ImpostDis(3) = ListSpess.SelectedIndex - 1
    End Sub


#End Region

End Class

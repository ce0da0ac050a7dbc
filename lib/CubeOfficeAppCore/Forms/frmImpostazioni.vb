Namespace CubeOfficeAppCore

    ' General settings (command 14). rito fills the controls, reads them back after OK, and takes
    ' var_global.Annulla as the cancel.
    Public Class frmImpostazioni
        Inherits Form

        Public DimFontTB As New TextBox, DimFontGrid As New TextBox, DimFontModoRil As New TextBox
        Public OpTablet As New CheckBox
        Public lbl_colore As New Label With {.AutoSize = False, .Size = New Size(60, 20), .BorderStyle = BorderStyle.FixedSingle, .TextAlign = ContentAlignment.MiddleCenter}
        ''' <summary>
        ''' Whatever text this list holds, OnLoad replaces it with var_global.Teta.
        ''' </summary>
        Public ListPrecGen As ComboBox = Lista(True, "0.1", "0.01", "0.001", "0.0001", "0.00001", "0.000001", "0.0000001", "0.00000001")
        Public ListDimCurs As ComboBox = Lista(False, Numeri(1, 100))
        Public ListInfoDin As ComboBox = Lista(False, "Nessuna", "Coordinate", "Distanza", "Istruzioni", "Coordinate e istruzioni", "Coordinate e distanza", "Tutte", "Distanza e istruzioni")
        Public TxtRotazAssi As New TextBox, txtFattZoom As New TextBox
        Public opIntelliList As New CheckBox, opSpessVideo As New CheckBox, opIconaAssi As New CheckBox, opFaccia3D As New CheckBox
        Public opBordoRaster As New CheckBox, OpZoomRasON As New CheckBox, OpRas3D As New CheckBox
        Public ListQualRaster As ComboBox = Lista(False, "Bassa", "Media", "Alta")
        Public opOrto As New CheckBox, opOsnap As New CheckBox, opCurvePoli As New CheckBox
        Public opOsnap1 As New CheckBox, opOsnap2 As New CheckBox, opOsnap3 As New CheckBox, opOsnap4 As New CheckBox
        Public opOsnap5 As New CheckBox, opOsnap6 As New CheckBox, opOsnap7 As New CheckBox, opOsnap8 As New CheckBox
        Public opOsnap9 As New CheckBox, opOsnap10 As New CheckBox, opOsnap11 As New CheckBox, opOsnap12 As New CheckBox
        Public opOsnap13 As New CheckBox, opOsnap14 As New CheckBox
        Public txtDimOsnap As New TextBox, txtDimSa As New TextBox
        Public opPuntPolar As New CheckBox, txtPassoPuntPolar As New TextBox
        Public opSistCart As New RadioButton, OpSistCatasto As New RadioButton
        Public TxtElevazione As New TextBox
        Public ListModoQuota As ComboBox = Lista(False, "Nessuna", "Quota X", "Quota Y", "Quota XY", "Quota Z")
        Public OpAutosave As New CheckBox, TxtMinAutosave As New TextBox
        Public ListVerAutoCAD As ComboBox = Lista(False, "R12", "2000", "2004", "2007", "2010", "2013", "2018")

        Public Sub New()
            Dim t = Tabella(Me, "Impostazioni")
            ' A 460 × 480 tab control; each page below gets its rows and options in display order.
            Dim tc = Schede(t, 460, 480)

            Dim g = Pagina(tc, "Generale")
            Riga(g, "Precisione generale", ListPrecGen)
            Riga(g, "Elevazione", TxtElevazione)
            Riga(g, "Modo quota", ListModoQuota)
            Opzione(g, opSistCart, "Sistema cartesiano (X, Y)")
            Opzione(g, OpSistCatasto, "Sistema catastale (E, N)")
            Riga(g, "Rotazione assi", TxtRotazAssi)
            Opzione(g, OpAutosave, "Salvataggio automatico")
            Riga(g, "Minuti tra i salvataggi", TxtMinAutosave)
            Riga(g, "Versione AutoCAD", ListVerAutoCAD)
            Opzione(g, opIntelliList, "Suggerimenti sulla riga di comando")
            Opzione(g, OpTablet, "Modalità tablet")

            Dim v = Pagina(tc, "Visualizzazione")
            Riga(v, "Colore sfondo", lbl_colore)
            Riga(v, "Carattere barra comandi", DimFontTB)
            Riga(v, "Carattere griglie", DimFontGrid)
            Riga(v, "Carattere modo rilievo", DimFontModoRil)
            Riga(v, "Dimensione cursore (%)", ListDimCurs)
            Riga(v, "Informazioni al cursore", ListInfoDin)
            Riga(v, "Fattore di zoom", txtFattZoom)
            Opzione(v, opSpessVideo, "Spessori a video")
            Opzione(v, opIconaAssi, "Icona assi")
            Opzione(v, opFaccia3D, "Riempimento facce 3D")
            Opzione(v, opCurvePoli, "Curve come polilinee")
            Opzione(v, opBordoRaster, "Bordo raster")
            Opzione(v, OpZoomRasON, "Raster durante lo zoom")
            Riga(v, "Qualità raster", ListQualRaster)
            Opzione(v, OpRas3D, "Raster in 3D")

            Dim s = Pagina(tc, "Snap")
            Opzione(s, opOrto, "Orto")
            Opzione(s, opOsnap, "Snap ad oggetto")
            ' Snaps 1 to 14 (rito.Osnap), named as their toolbar buttons (messages 689 to 701, and 703).
            Dim cb() As CheckBox = {opOsnap1, opOsnap2, opOsnap3, opOsnap4, opOsnap5, opOsnap6, opOsnap7, opOsnap8, opOsnap9, opOsnap10, opOsnap11, opOsnap12, opOsnap13, opOsnap14}
            For i = 0 To cb.Length - 1
                ' i = 12 gives message 701, and i = 13 (opOsnap14) skips 702 and takes 703.
                Opzione(s, cb(i), MsgLoaderImp.GetMsg(If(i < 13, 689 + i, 703)))
            Next
            Riga(s, "Dimensione simbolo snap", txtDimOsnap)
            Riga(s, "Area di selezione", txtDimSa)
            Opzione(s, opPuntPolar, "Puntamento polare")
            Riga(s, "Passo polare", txtPassoPuntPolar)

            OkAnnulla(Me, t, True)
            ' The colour swatch is clickable and opens the colour choice.
            AddHandler lbl_colore.Click, AddressOf ScegliColore
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            ' Runs after the base OnLoad. Any text put in ListPrecGen before the dialog was shown
            ' is replaced by Teta, with up to ten decimals, no trailing zeros and a dot. 0.001
            ' shows as "0.001", even if that is not one of the listed entries.
            MyBase.OnLoad(e)
            ListPrecGen.Text = var_global.Teta.ToString("0.##########", Globalization.CultureInfo.InvariantCulture)
        End Sub

        Private Sub ScegliColore(sender As Object, e As EventArgs)
            Dim idx As Integer = frm_colori.ScegliColore(Me)
            ' A negative index means no colour was chosen, and the label is left unchanged.
            If idx < 0 Then Return
            lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(idx)
            ' The label's Text keeps the chosen colour-table index, so it can be read back from
            ' the dialog after closing.
            lbl_colore.Text = idx.ToString()
            frm_colori.checkBackgroundColor(CShort(idx), lbl_colore)
        End Sub

    End Class

End Namespace

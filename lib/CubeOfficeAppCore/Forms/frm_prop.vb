Namespace CubeOfficeAppCore

    ' Properties of the selected plan entities: layer, colour, line type and weight. An empty
    ' field leaves that property as it is; OK sets the others on every selected entity, under an undo
    ' record laid out as copiaprop's (code 37). A cancel is reported in var_global.Annulla.
    Public Class frm_prop
        Inherits Form

        Private ReadOnly ListLayer As ComboBox = ListaLayer()
        Private ReadOnly TxtColore As New TextBox, TxtTipoLin As New TextBox, TxtSpessore As New TextBox

        Public Sub New()
            Dim t = Tabella(Me, "Proprietà")
            ListLayer.Items.Insert(0, "")
            ListLayer.SelectedIndex = 0
            Riga(t, "Layer", ListLayer)
            Riga(t, "Colore (-1 = da layer)", TxtColore)
            Riga(t, "Tipo linea (-1 = da layer)", TxtTipoLin)
            Riga(t, "Spessore (-1 = da layer)", TxtSpessore)
            OkAnnulla(Me, t, True)
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            If DialogResult <> DialogResult.OK Then Return
            Dim doc = var_global.getActiveDocument()
            Dim layer As Integer = If(ListLayer.SelectedIndex <= 0, -1, doc.GetLayers().LayerIndexByName(ListLayer.Text))
            Dim ep = doc.GetEntDisPianta()
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(CShort(37))
            var_global.MemUndo.Write(CShort(ActiveWindowModule.getActiveWindow()))
            var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
            Dim registrate = 0
            For i = 1 To ep.GetCount()
                Dim ent = ep.EntDisPiantaByIndex(i)
                If ent.IsDeleted() OrElse Not ent.Sel Then Continue For
                var_global.MemorizzaDatiUndoCAD(registrate, ent, i)
                If layer > 0 Then ent.Layer = CShort(layer)
                If TxtColore.Text.Trim() <> "" Then ent.Colore = CInt(Val(TxtColore.Text))
                If TxtTipoLin.Text.Trim() <> "" Then ent.TipoLin = CInt(Val(TxtTipoLin.Text))
                If TxtSpessore.Text.Trim() <> "" Then ent.Spessore = CInt(Val(TxtSpessore.Text))
                ent.Sel = False
            Next
            var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
            var_global.MemUndo.Write(registrate)
            var_global.MemUndo.Close()
        End Sub

    End Class

End Namespace

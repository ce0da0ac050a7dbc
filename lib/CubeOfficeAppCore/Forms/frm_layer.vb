Namespace CubeOfficeAppCore

    ' Layer manager (command 1096): the drawing's layers in a table (name, colour, line type,
    ' weight, visible, locked, not printed) with the current one; new rows add layers. OK writes
    ' the table back; a cancel is reported in var_global.Annulla.
    Public Class frm_layer
        Inherits Form

        Private ReadOnly Griglia As New DataGridView With {.Size = New Size(640, 320), .AllowUserToDeleteRows = False, .RowHeadersVisible = False,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
        Private ReadOnly ListAttivo As ComboBox = ListaLayer()
        ''' <summary>
        ''' Indici(r) is the layer index of grid row r. Deleted layers are skipped when filling, so
        ''' rows and layers can differ: layers 1 to 3 with layer 2 deleted give Indici {1, 3}.
        ''' </summary>
        Private ReadOnly Indici As New List(Of Integer)

        Public Sub New()
            Dim t = Tabella(Me, "Layer")
            Griglia.Columns.Add("Nome", "Nome")
            For Each c In {"Colore", "Tipo linea", "Spessore"}
                Griglia.Columns.Add(c, c)
            Next
            For Each c In {"Visibile", "Bloccato", "Non stampare"}
                Griglia.Columns.Add(New DataGridViewCheckBoxColumn With {.HeaderText = c})
            Next
            Dim layers = var_global.getActiveDocument().GetLayers()
            ' Layer indexes run from 1 to GetCount.
            For i = 1 To layers.GetCount()
                Dim l = layers.LayerByIndex(i)
                If l.IsDeleted() Then Continue For
                Griglia.Rows.Add(l.Nome, l.Colore, l.Tipo_linea, l.Spessore, l.Visibile, l.Bloccato, l.No_print)
                Indici.Add(i)
            Next
            Riga(t, "Layer", Griglia)
            Riga(t, "Layer corrente", ListAttivo)
            OkAnnulla(Me, t, True)
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            If DialogResult <> DialogResult.OK Then Return
            Dim layers = var_global.getActiveDocument().GetLayers()
            For Each r As DataGridViewRow In Griglia.Rows
                If r.IsNewRow Then Continue For
                Dim nome = Convert.ToString(r.Cells(0).Value).Trim()
                ' A row with a blank name is skipped, so clearing the name of an existing layer
                ' leaves that layer unchanged.
                If nome = "" Then Continue For
                ' Rows below the loaded ones were added by the user: a name that already exists
                ' updates that layer, and a new name adds one. A loaded row keeps its own layer
                ' even when it is renamed.
                Dim l = If(r.Index < Indici.Count, layers.LayerByIndex(Indici(r.Index)),
                           If(layers.LayerExists(nome), layers.LayerByName(nome), layers.AddNewLayer(nome)))
                l.Nome = nome
                ' Val turns an empty or unreadable cell into 0.
                l.Colore = CInt(Val(r.Cells(1).Value))
                l.Tipo_linea = CInt(Val(r.Cells(2).Value))
                l.Spessore = CInt(Val(r.Cells(3).Value))
                ' A check cell that was never set holds Nothing and counts as False.
                l.Visibile = CBool(If(r.Cells(4).Value, False))
                l.Bloccato = CBool(If(r.Cells(5).Value, False))
                l.No_print = CBool(If(r.Cells(6).Value, False))
            Next
            ' The current layer is looked up by the list's text after the rows are written; an
            ' index of 0 or below leaves the current layer as it was.
            Dim attivo = layers.LayerIndexByName(ListAttivo.Text)
            If attivo > 0 Then layers.SetActiveLayerIndex(attivo)
        End Sub

    End Class

End Namespace

Namespace CubeOfficeAppCore

    ' Selection by filter: on TabPuntiTopo the points whose name, description and code match the
    ' patterns (* and ? wildcards, empty = any) on the chosen layer; on TabCAD the plan's entities of
    ' the chosen layer and colour. OK adds them to the selection; a cancel is reported in
    ' var_global.Annulla.
    Public Class frm_selezione
        Inherits Form

        ''' <summary>
        ''' The page selected when OK is pressed decides which filter is applied.
        ''' </summary>
        Public TabControl As New TabControl With {.Size = New Size(380, 200)}
        Public TabPuntiTopo As New TabPage("Punti topografici")
        Public TabCAD As New TabPage("Entità CAD")
        Private ReadOnly TxtNome As New TextBox, TxtDescr As New TextBox, TxtCodice As New TextBox
        ''' <summary>
        ''' Both lists start with "*", meaning any layer.
        ''' </summary>
        Private ReadOnly ListLayerPti As ComboBox = ListaLayerTutti(), ListLayerCAD As ComboBox = ListaLayerTutti()
        Private ReadOnly TxtColore As New TextBox

        Public Sub New(ByVal finestra As AppWindowIDs.ActiveWindowEnum)
            Dim t = Tabella(Me, "Selezione")
            Intera(t, TabControl)
            TabControl.TabPages.AddRange({TabPuntiTopo, TabCAD})
            Dim p As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True}
            TabPuntiTopo.Controls.Add(p)
            Riga(p, "Nome", TxtNome)
            Riga(p, "Descrizione", TxtDescr)
            Riga(p, "Codice", TxtCodice)
            Riga(p, "Layer", ListLayerPti)
            Dim c As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True}
            TabCAD.Controls.Add(c)
            Riga(c, "Layer", ListLayerCAD)
            Riga(c, "Colore (vuoto = tutti)", TxtColore)
            OkAnnulla(Me, t, True)
        End Sub

        Private Shared Function ListaLayerTutti() As ComboBox
            Dim c = ListaLayer()
            c.Items.Insert(0, "*")
            c.SelectedIndex = 0
            Return c
        End Function

        ' A pattern with * and ? matched without regard to case; an empty pattern matches anything.
        Public Shared Function Corrisponde(ByVal valore As String, ByVal filtro As String) As Boolean
            If String.IsNullOrEmpty(filtro) Then Return True
            ' VB Like also treats # and [ ] as patterns. Uppercasing both sides makes the match
            ' ignore case, so "p1*" matches "P12". A null value is compared as "".
            Return If(valore, "").ToUpperInvariant() Like filtro.ToUpperInvariant()
        End Function

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            ' Items are only added to the selection: nothing is deselected.
            If DialogResult <> DialogResult.OK Then Return
            Dim doc = var_global.getActiveDocument()
            If TabControl.SelectedTab Is TabPuntiTopo Then
                ' "*" at index 0 becomes -1, meaning any layer.
                Dim layer As Integer = If(ListLayerPti.SelectedIndex = 0, -1, doc.GetLayers().LayerIndexByName(ListLayerPti.Text))
                Dim pt = doc.GetPuntiTopo()
                For i = 1 To pt.GetCount()
                    Dim p = pt.PointByIndex(i)
                    If p.IsDeleted() Then Continue For
                    ' A point is selected only when the layer and all three patterns match.
                    If (layer < 0 OrElse p.Layer = layer) AndAlso Corrisponde(p.Nome, TxtNome.Text) AndAlso
                       Corrisponde(p.Descrizione, TxtDescr.Text) AndAlso Corrisponde(p.Code, TxtCodice.Text) Then p.Sel = True
                Next
            Else
                Dim layer As Integer = If(ListLayerCAD.SelectedIndex = 0, -1, doc.GetLayers().LayerIndexByName(ListLayerCAD.Text))
                ' An empty box gives -2, meaning any colour. Val reads non-numeric text as 0, so
                ' such text selects colour 0.
                Dim colore As Integer = If(TxtColore.Text.Trim() = "", -2, CInt(Val(TxtColore.Text)))
                Dim ep = doc.GetEntDisPianta()
                For i = 1 To ep.GetCount()
                    Dim ent = ep.EntDisPiantaByIndex(i)
                    If ent.IsDeleted() Then Continue For
                    If (layer < 0 OrElse ent.Layer = layer) AndAlso (colore = -2 OrElse ent.Colore = colore) Then ent.Sel = True
                Next
            End If
        End Sub

    End Class

End Namespace

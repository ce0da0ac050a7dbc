Namespace CubeOfficeAppCore

    ' Picks one point of the drawing from the list of its names: idxPto is its index, 0 when
    ' none was chosen.
    Public Class frm_sel_pto
        Inherits Form

        ''' <summary>
        ''' A 1-based index into the document's point collection.
        ''' </summary>
        Public idxPto As Integer
        Private ReadOnly Lista_ As New ListBox With {.Size = New Size(220, 260)}
        ''' <summary>
        ''' Indici holds the collection index for each list row. Deleted points are skipped, so if
        ''' point 2 is deleted, row 1 maps to index 3.
        ''' </summary>
        Private ReadOnly Indici As New List(Of Integer)

        Public Sub New()
            Dim t = Tabella(Me, "Seleziona punto")
            Dim pt = var_global.getActiveDocument().GetPuntiTopo()
            For i = 1 To pt.GetCount()
                Dim p = pt.PointByIndex(i)
                If p.IsDeleted() Then Continue For
                Lista_.Items.Add(p.Nome)
                Indici.Add(i)
            Next
            Intera(t, Lista_)
            OkAnnulla(Me, t)
            ' A double-click on a row confirms the choice, like OK.
            AddHandler Lista_.DoubleClick, Sub() If Lista_.SelectedIndex >= 0 Then DialogResult = DialogResult.OK
        End Sub

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            idxPto = If(DialogResult = DialogResult.OK AndAlso Lista_.SelectedIndex >= 0, Indici(Lista_.SelectedIndex), 0)
            MyBase.OnFormClosed(e)
        End Sub

    End Class

End Namespace

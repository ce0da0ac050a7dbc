Imports CubeDoc.Types

Namespace CubeOfficeAppCore

' Cutting window (command 2763): the window picked on the plan, editable; OK deletes the plan's
' entities that lie wholly outside it (or, by choice, wholly inside it).
Public Class FinestraTaglio
    Inherits Form

    Private ReadOnly TxtMinX As New TextBox, TxtMaxX As New TextBox, TxtMinY As New TextBox, TxtMaxY As New TextBox
    Private ReadOnly OpEsterni As New RadioButton With {.Text = "Elimina gli oggetti esterni", .Checked = True}
    Private ReadOnly OpInterni As New RadioButton With {.Text = "Elimina gli oggetti interni"}

    Public Sub New(ByVal MaxX As Double, ByVal MinX As Double, ByVal MaxY As Double, ByVal MinY As Double)
        Dim t = Tabella(Me, "Finestra di taglio")
        Dim dec As Integer = CInt(var_global.dec_coord)
        TxtMinX.Text = MinX.MyOutFormat(dec) : TxtMaxX.Text = MaxX.MyOutFormat(dec)
        TxtMinY.Text = MinY.MyOutFormat(dec) : TxtMaxY.Text = MaxY.MyOutFormat(dec)
        Riga(t, "X minima", TxtMinX)
        Riga(t, "X massima", TxtMaxX)
        Riga(t, "Y minima", TxtMinY)
        Riga(t, "Y massima", TxtMaxY)
        Gruppo(t, "Taglio", OpEsterni, OpInterni)
        OkAnnulla(Me, t)
    End Sub

    Private Shared Function Num(ByVal t As TextBox) As Double
        Return Val(t.Text.Replace(",", "."))
    End Function

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        If DialogResult <> DialogResult.OK Then Return
        Dim minX = Num(TxtMinX), maxX = Num(TxtMaxX), minY = Num(TxtMinY), maxY = Num(TxtMaxY)
        If minX >= maxX OrElse minY >= maxY Then
            MessageBox.Show(MsgLoaderImp.GetMsg(490), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            e.Cancel = True
            Return
        End If
        Dim ep = var_global.getActiveDocument().GetEntDisPianta()
        For i = 1 To ep.GetCount()
            Dim ent = ep.EntDisPiantaByIndex(i)
            If ent.IsDeleted() Then Continue For
            Dim dentro = 0, fuori = 0
            For v = 1 To ent.GetVertexCount()
                If ent.IsSpecialVertex(v) Then Continue For
                Dim p As co3d = ent.get_VertexCoords(v)
                If p.x >= minX AndAlso p.x <= maxX AndAlso p.y >= minY AndAlso p.y <= maxY Then dentro += 1 Else fuori += 1
            Next
            If (OpEsterni.Checked AndAlso dentro = 0 AndAlso fuori > 0) OrElse (OpInterni.Checked AndAlso fuori = 0 AndAlso dentro > 0) Then ent.Tipo = 0
        Next
        If AppReferences.RitoIntf IsNot Nothing Then AppReferences.RitoIntf.DoRigeneraGrafica(False)
    End Sub

End Class

End Namespace

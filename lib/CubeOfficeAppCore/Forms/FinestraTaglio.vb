Imports CubeDoc.Types

Namespace CubeOfficeAppCore

' Cutting window (command 2763): the window picked on the plan, editable; OK cuts the plan at its edge
' and deletes what lies outside it (or, by choice, inside it).
Public Class FinestraTaglio
    Inherits Form

    Private ReadOnly TxtMinX As New TextBox, TxtMaxX As New TextBox, TxtMinY As New TextBox, TxtMaxY As New TextBox
    Private ReadOnly OpEsterni As New RadioButton With {.Text = "Elimina gli oggetti esterni", .Checked = True}
    Private ReadOnly OpInterni As New RadioButton With {.Text = "Elimina gli oggetti interni"}

    Public Sub New(ByVal MaxX As Double, ByVal MinX As Double, ByVal MaxY As Double, ByVal MinY As Double)
        Dim t = Tabella(Me, "Finestra di taglio")
        Dim dec As Integer = var_global.dec_coord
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
        Taglia(var_global.getActiveDocument().GetEntDisPianta(), minX, minY, maxX, maxY, OpEsterni.Checked)
        If AppReferences.RitoIntf IsNot Nothing Then AppReferences.RitoIntf.DoRigeneraGrafica(False)
    End Sub

    Private Const Eps As Double = 0.000000001

    ''' <summary>
    ''' Lines and polylines are cut at the window's edge and keep their parts inside (tieniDentro) or outside;
    ''' one left with no part is deleted, and the parts after the first become new entities. Points, texts
    ''' and blocks go whole by their insertion point (vertex 1; a block by its first entity), any other
    ''' entity only when all its vertices are on the removed side. One undo record, laid out as the fillet's
    ''' (code 29), keeps every changed entity as it was and the count before the new ones.
    ''' </summary>
    Public Shared Sub Taglia(ByVal ep As CubeDoc.CubeEntDisPianta, ByVal minX As Double, ByVal minY As Double, ByVal maxX As Double, ByVal maxY As Double, ByVal tieniDentro As Boolean)
        Dim clip As New CubeNativeUtils.Clipper2D
        clip.SetClipBounds(minX, minY, maxX, maxY)
        Dim dentro = Function(p As co3d) p.x >= minX AndAlso p.x <= maxX AndAlso p.y >= minY AndAlso p.y <= maxY
        Dim n = ep.GetCount(), registrate = 0
        Dim blocchi As New Dictionary(Of Integer, Boolean)
        var_global.ReindirFileUndo()
        var_global.MemUndo.Write(CShort(29))
        var_global.MemUndo.Write(CShort(AppWindowIDs.ActiveWindowEnum.wndCAD2D))
        var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
        For i = 1 To n
            Dim ent = ep.EntDisPiantaByIndex(i)
            If ent.IsDeleted() Then Continue For
            Dim parti As List(Of List(Of co3d)) = Nothing
            Dim via As Boolean
            If ent.NumBlocco > 0 OrElse ent.EntityType = EntityTypeEnum.Punto OrElse ent.EntityType = EntityTypeEnum.Testo Then
                Dim fuori = Not dentro(ent.get_VertexCoords(1))
                If ent.NumBlocco > 0 Then
                    If Not blocchi.ContainsKey(ent.NumBlocco) Then blocchi(ent.NumBlocco) = fuori
                    fuori = blocchi(ent.NumBlocco)
                End If
                via = (fuori = tieniDentro)
            ElseIf ent.EntityType = EntityTypeEnum.Linea OrElse ent.EntityType = EntityTypeEnum.Polilinea Then
                parti = Parts(ent, clip, tieniDentro)
                If parti Is Nothing Then Continue For
                via = parti.Count = 0
            Else
                Dim sDentro = 0, sFuori = 0
                For v = 1 To ent.GetVertexCount()
                    If ent.IsSpecialVertex(v) Then Continue For
                    If dentro(ent.get_VertexCoords(v)) Then sDentro += 1 Else sFuori += 1
                Next
                via = (tieniDentro AndAlso sDentro = 0 AndAlso sFuori > 0) OrElse (Not tieniDentro AndAlso sFuori = 0 AndAlso sDentro > 0)
            End If
            If Not via AndAlso parti Is Nothing Then Continue For
            MemorizzaDatiUndoCAD(registrate, ent, i)
            If via Then ent.Tipo = EntityTypeEnum.Nullo : Continue For
            For k = 0 To parti.Count - 1
                Dim d = If(k = 0, ent, ent.CloneEx(0))
                d.SetVertexCount(parti(k).Count)
                For j = 1 To parti(k).Count
                    d.set_VertexCoords(j, parti(k)(j - 1))
                Next
                If d.EntityType = EntityTypeEnum.Polilinea AndAlso d.Flags = Disegno.TypePoly.POLYGON Then d.Flags = Disegno.TypePoly.POLYLINE
            Next
        Next
        var_global.MemUndo.Write(n)
        var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
        var_global.MemUndo.Write(registrate)
        var_global.MemUndo.Close()
    End Sub

    ' The paths left of a line or polyline (a closed one with its closing side) after the cut, each a list
    ' of vertices; Nothing when no side is cut.
    Private Shared Function Parts(ByVal ent As Disegno, ByVal clip As CubeNativeUtils.Clipper2D, ByVal tieniDentro As Boolean) As List(Of List(Of co3d))
        Dim v As New List(Of co3d)
        For j = 1 To ent.GetVertexCount()
            v.Add(ent.get_VertexCoords(j))
        Next
        Dim chiusa = ent.EntityType = EntityTypeEnum.Polilinea AndAlso ent.Flags = Disegno.TypePoly.POLYGON AndAlso v.Count > 2
        If chiusa Then v.Add(v(0))
        Dim runs As New List(Of List(Of co3d)), tagliata = False, aperta = False, primaDaInizio = False
        For j = 0 To v.Count - 2
            Dim a = v(j), b = v(j + 1)
            Dim x1 = a.x, y1 = a.y, x2 = b.x, y2 = b.y, t0 = 0.0, t1 = 1.0
            Dim l2 = (b.x - a.x) * (b.x - a.x) + (b.y - a.y) * (b.y - a.y)
            Dim visibile = clip.ClipLine(x1, y1, x2, y2)
            If visibile AndAlso l2 > 0 Then
                t0 = ((x1 - a.x) * (b.x - a.x) + (y1 - a.y) * (b.y - a.y)) / l2
                t1 = ((x2 - a.x) * (b.x - a.x) + (y2 - a.y) * (b.y - a.y)) / l2
            End If
            ' The kept stretches of this side, from t = 0 at a to t = 1 at b; a mere touch of the edge is none.
            Dim tratti As New List(Of Double())
            If tieniDentro Then
                If visibile Then tratti.Add({t0, t1})
            ElseIf Not visibile Then
                tratti.Add({0, 1})
            Else
                tratti.Add({0, t0})
                tratti.Add({t1, 1})
            End If
            tratti.RemoveAll(Function(t) t(1) - t(0) < Eps)
            If tratti.Count <> 1 OrElse tratti(0)(0) > Eps OrElse tratti(0)(1) < 1 - Eps Then tagliata = True
            For Each t In tratti
                If t(0) > Eps OrElse Not aperta Then runs.Add(New List(Of co3d) From {Lungo(a, b, t(0))})
                If j = 0 AndAlso t(0) <= Eps Then primaDaInizio = True
                runs(runs.Count - 1).Add(Lungo(a, b, t(1)))
            Next
            aperta = tratti.Count > 0 AndAlso tratti(tratti.Count - 1)(1) >= 1 - Eps
        Next
        If Not tagliata Then Return Nothing
        ' A closed one whose first and last parts meet at vertex 1 keeps them as one.
        If chiusa AndAlso aperta AndAlso primaDaInizio AndAlso runs.Count > 1 Then
            runs(runs.Count - 1).AddRange(runs(0).Skip(1))
            runs.RemoveAt(0)
        End If
        Return runs
    End Function

    Private Shared Function Lungo(ByVal a As co3d, ByVal b As co3d, ByVal t As Double) As co3d
        If t <= Eps Then Return a
        If t >= 1 - Eps Then Return b
        Return New co3d(a.x + (b.x - a.x) * t, a.y + (b.y - a.y) * t, a.z + (b.z - a.z) * t)
    End Function

End Class

End Namespace

Namespace CubeOfficeAppCore

    ''' <summary>
    ''' The only channel from the form back to its owner: creation, a close request while closing is
    ''' refused, and the real closing. In this form param is always Nothing.
    ''' </summary>
    Public Delegate Sub TBWndUserActionEvent(ByVal form As frm_Modeless_TabCoord, ByVal eventId As TBWndUserActionEventId, ByVal param As Object)

    ' The point table, an MDI child of rito created hidden at start: the document's points, read
    ' again each time the window is shown or activated. An edited cell is written back to its point
    ' as the point properties write it (undo record 31, field book flagged after a move, then a
    ' redraw); a name already in use or a coordinate that is no number puts the old value back. With
    ' AllowClose False a user close is reported to the owner (uaeidCloseForm), which hides the window.
    Public Class frm_Modeless_TabCoord
        Inherits Form

        ''' <summary>
        ''' When False, OnFormClosing cancels every close and only reports uaeidCloseForm, so hiding
        ''' or closing is left to the owner.
        ''' </summary>
        Public AllowClose As Boolean = True
        Private ReadOnly mOnUserAction As TBWndUserActionEvent
        Private ReadOnly Griglia As DataGridView = TabellaPunti(True)
        ''' <summary>
        ''' Maps each grid row to the 1-based index of its point in the document. Deleted points are
        ''' skipped, so row 0 may stand for point 3.
        ''' </summary>
        Private ReadOnly Indici As New List(Of Integer)
        ''' <summary>
        ''' True while Aggiorna refills the grid, so the CellValueChanged events raised by Rows.Add
        ''' are not taken as user edits.
        ''' </summary>
        Private Caricando As Boolean

        Public Sub New(ByVal userActionEvent As TBWndUserActionEvent)
            mOnUserAction = userActionEvent
            ' Raised before the grid is configured or added, so the owner gets an empty form here.
            If mOnUserAction IsNot Nothing Then mOnUserAction.Invoke(Me, TBWndUserActionEventId.uaeidFormCreated, Nothing)
            Text = "Tabella punti"
            ' Only ReadOnly is switched off. Adding and deleting rows stay disabled from
            ' TabellaPunti(True), which keeps one Indici entry for each row.
            Griglia.ReadOnly = False
            AddHandler Griglia.CellValueChanged, AddressOf CellaModificata
            Controls.Add(Griglia)
        End Sub

        ' Columns of a point table: name, E (X), N (Y), elevation, description, code.
        Friend Shared Function TabellaPunti(ByVal soloLettura As Boolean) As DataGridView
            ' Adding and deleting rows follow editability: a read-only table also refuses new and
            ' removed rows.
            Dim g As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = soloLettura, .AllowUserToAddRows = Not soloLettura,
                .AllowUserToDeleteRows = Not soloLettura, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
            For Each c In {"Nome", "X (Est)", "Y (Nord)", "Quota", "Descrizione", "Codice"}
                g.Columns.Add(c, c)
            Next
            Return g
        End Function

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            ' Showing the window reloads it, and so does each activation in OnActivated, so
            ' changes made elsewhere appear.
            If Visible Then Aggiorna()
        End Sub

        Protected Overrides Sub OnActivated(e As EventArgs)
            MyBase.OnActivated(e)
            Aggiorna()
        End Sub

        Private Sub Aggiorna()
            Caricando = True
            ' Rows and Indici are cleared together so row i and Indici(i) keep pointing at the
            ' same point.
            Griglia.Rows.Clear()
            Indici.Clear()
            Dim pt = var_global.getActiveDocument().GetPuntiTopo()
            ' The number of decimals for the coordinate cells, passed to every unit conversion
            ' below.
            Dim dec As Integer = var_global.dec_coord
            For i = 1 To pt.GetCount()
                Dim p = pt.PointByIndex(i)
                If p.IsDeleted() Then Continue For
                ' Coordinates are kept in metres and shown in the local unit, so the cells hold
                ' converted values. Edits go back through CoordinataInMetri.
                Griglia.Rows.Add(p.Nome, AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(p.Pos.x, dec),
                                 AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(p.Pos.y, dec),
                                 AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(p.Pos.z, dec), p.Descrizione, p.Code)
                Indici.Add(i)
            Next
            Caricando = False
        End Sub

        Private Sub CellaModificata(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            ' Skips events raised while loading, header cells, and rows that have no entry in
            ' Indici.
            If Caricando OrElse e.RowIndex < 0 OrElse e.RowIndex >= Indici.Count Then Return
            Dim doc = var_global.getActiveDocument()
            Dim pt = doc.GetPuntiTopo()
            Dim idx = Indici(e.RowIndex), p = pt.PointByIndex(idx)
            Dim valore = Griglia.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            Dim testo = Convert.ToString(valore).Trim(), m As Double
            ' An empty name, or a name used by another point, is rejected; idx is excluded so the
            ' point keeps its own name. So is a coordinate that CoordinataInMetri cannot turn into
            ' metres. Description and code are never rejected.
            If (e.ColumnIndex = 0 AndAlso (testo = "" OrElse pt.PointExistsByNameExcludeOne(testo, idx))) OrElse
               (e.ColumnIndex >= 1 AndAlso e.ColumnIndex <= 3 AndAlso Not frm_tabCoord.CoordinataInMetri(valore, m)) Then
                ' The reload is queued with BeginInvoke, so the old values are restored only after
                ' this CellValueChanged handler returns, not while the grid is still raising it.
                BeginInvoke(New Action(AddressOf Aggiorna))
                Return
            End If
            ' The undo record is written before anything changes, so it holds the old state:
            ' record 31, the point window id, a count of 1, the point index, then the point's own
            ' data.
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(CShort(31))
            var_global.MemUndo.Write(CShort(AppWindowIDs.ActiveWindowEnum.wndTPOINT))
            var_global.MemUndo.Write(1)
            var_global.MemUndo.Write(idx)
            p.WriteDataToUndoStream(var_global.MemUndo)
            var_global.MemUndo.Close()
            ' Only the edited axis is replaced below. The other two keep the point's current
            ' values before the whole triple goes to AddFixedCoords.
            Dim pos = p.Pos
            Select Case e.ColumnIndex
                Case 0
                    Dim contorni = doc.GetContorni()
                    For c = 1 To contorni.GetCount()
                        ' Named boundaries get the new name while p.Nome still holds the old one,
                        ' which is why the assignment comes after this loop.
                        If contorni.ContornoByIndex(c).Nome <> "" Then Call New undo().CambiaNomePuntoContorno(c, p.Nome, testo)
                    Next
                    p.Nome = testo
                Case 1, 2, 3
                    If e.ColumnIndex = 1 Then pos.x = m Else If e.ColumnIndex = 2 Then pos.y = m Else pos.z = m
                    ' The boundary that involves the point is looked up before the coordinates
                    ' move, and its TIN is worked out again once they have moved.
                    Dim contorno = If(AppReferences.RitoIntf Is Nothing, Nothing, AppReferences.RitoIntf.ElaboraContornoSePuntoCoinvolto(p))
                    p.AddFixedCoords(False, pos)
                    If contorno IsNot Nothing Then CalcDTM.ElaboraContornoForTINOnly(doc.GetContorni().ContornoIndexByContornoRef(contorno))
                    ' New fixed coordinates: the field book is worked out again, as after the point properties.
                    doc.GetFieldbook().RecalcSurveys(Nothing)
                    ' The GPS surveys are imported again as points after the field book
                    ' recalculation, then the field book lines are rebuilt from the result.
                    InOutData.ImportAllGPSSurveysAsTopoPoints(False, True, True, True)
                    If AppReferences.RitoIntf IsNot Nothing Then AppReferences.RitoIntf.CostruisceLineeLibretto()
                Case 4
                    p.Descrizione = testo
                    p.UpdateOriginsInfoFollowingPT(testo)
                Case 5
                    p.Code = testo
            End Select
            ' Every accepted edit ends with a redraw, whatever the column.
            If AppReferences.RitoIntf IsNot Nothing Then AppReferences.RitoIntf.DoRigeneraGrafica(False)
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            ' The close is cancelled before the owner hears of it, so a handler that hides the
            ' window does not race a real close.
            If Not AllowClose Then
                e.Cancel = True
                If mOnUserAction IsNot Nothing Then mOnUserAction.Invoke(Me, TBWndUserActionEventId.uaeidCloseForm, Nothing)
            ElseIf mOnUserAction IsNot Nothing Then
                mOnUserAction.Invoke(Me, TBWndUserActionEventId.uaeidFormClosed, Nothing)
            End If
        End Sub

    End Class

End Namespace

Namespace CubeOfficeAppCore

    Public Delegate Sub TBWndUserActionEvent(ByVal form As frm_Modeless_TabCoord, ByVal eventId As TBWndUserActionEventId, ByVal param As Object)

    ' The point table, an MDI child of rito created hidden at start: the document's points, read
    ' again each time the window is shown or activated. With AllowClose False a user close is
    ' reported to the owner (uaeidCloseForm), which hides the window.
    Public Class frm_Modeless_TabCoord
        Inherits Form

        Public AllowClose As Boolean = True
        Private ReadOnly mOnUserAction As TBWndUserActionEvent
        Private ReadOnly Griglia As DataGridView = TabellaPunti(True)

        Public Sub New(ByVal userActionEvent As TBWndUserActionEvent)
            mOnUserAction = userActionEvent
            If mOnUserAction IsNot Nothing Then mOnUserAction.Invoke(Me, TBWndUserActionEventId.uaeidFormCreated, Nothing)
            Text = "Tabella punti"
            Controls.Add(Griglia)
        End Sub

        ' Columns of a point table: name, E (X), N (Y), elevation, description, code.
        Friend Shared Function TabellaPunti(ByVal soloLettura As Boolean) As DataGridView
            Dim g As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = soloLettura, .AllowUserToAddRows = Not soloLettura,
                .AllowUserToDeleteRows = Not soloLettura, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
            For Each c In {"Nome", "X (Est)", "Y (Nord)", "Quota", "Descrizione", "Codice"}
                g.Columns.Add(c, c)
            Next
            Return g
        End Function

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Visible Then Aggiorna()
        End Sub

        Protected Overrides Sub OnActivated(e As EventArgs)
            MyBase.OnActivated(e)
            Aggiorna()
        End Sub

        Private Sub Aggiorna()
            Griglia.Rows.Clear()
            Dim pt = var_global.getActiveDocument().GetPuntiTopo()
            Dim dec As Integer = CInt(var_global.dec_coord)
            For i = 1 To pt.GetCount()
                Dim p = pt.PointByIndex(i)
                If p.IsDeleted() Then Continue For
                Griglia.Rows.Add(p.Nome, AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(p.Pos.x, dec),
                                 AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(p.Pos.y, dec),
                                 AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(p.Pos.z, dec), p.Descrizione, p.Code)
            Next
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            If Not AllowClose Then
                e.Cancel = True
                If mOnUserAction IsNot Nothing Then mOnUserAction.Invoke(Me, TBWndUserActionEventId.uaeidCloseForm, Nothing)
            ElseIf mOnUserAction IsNot Nothing Then
                mOnUserAction.Invoke(Me, TBWndUserActionEventId.uaeidFormClosed, Nothing)
            End If
        End Sub

    End Class

End Namespace

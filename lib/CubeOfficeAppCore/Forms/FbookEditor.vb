Namespace CubeOfficeAppCore

    ''' <summary>
    ''' Every call in this window passes Nothing as param.
    ''' </summary>
    Public Delegate Sub FBWndUserActionEvent(ByVal form As FbookEditor, ByVal eventId As FBWndUserActionEventId, ByVal param As Object)

    ' The field-book window, an MDI child of rito created hidden at start: the surveys of the
    ' document with their stations and measures, read again each time the window is shown or
    ' activated. With AllowClose False a user close is reported to the owner (uaeidCloseForm),
    ' which hides the window.
    Public Class FbookEditor
        Inherits Form

        Public AllowClose As Boolean = True
        Private ReadOnly mOnUserAction As FBWndUserActionEvent
        ''' <summary>
        ''' The grid is read-only, and its columns size to fit all of their cells.
        ''' </summary>
        Private ReadOnly Griglia As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells}

        Public Sub New(ByVal userActionEvent As FBWndUserActionEvent)
            mOnUserAction = userActionEvent
            ' The owner is told the form exists before the title and the grid columns are set up.
            If mOnUserAction IsNot Nothing Then mOnUserAction.Invoke(Me, FBWndUserActionEventId.uaeidFormCreated, Nothing)
            Text = "Libretto di campagna"
            ' There are nine columns, each named and headed by the same text. Every Rows.Add in
            ' Aggiorna passes nine values in this order.
            For Each c In {"Rilievo", "Stazione", "Punto", "Altezza", "Angolo orizzontale", "Angolo verticale", "Distanza", "Descrizione", "Codice"}
                Griglia.Columns.Add(c, c)
            Next
            Controls.Add(Griglia)
        End Sub

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            ' The rows are rebuilt each time the window becomes visible.
            If Visible Then Aggiorna()
        End Sub

        Protected Overrides Sub OnActivated(e As EventArgs)
            MyBase.OnActivated(e)
            ' They are also rebuilt on activation, so changes made elsewhere show when the user
            ' returns to the window.
            Aggiorna()
        End Sub

        Private Sub Aggiorna()
            ' Every refresh clears and rebuilds all the rows from the field book.
            Griglia.Rows.Clear()
            Dim fb = var_global.getActiveDocument().GetFieldbook()
            ' For each survey, counted from 1, its TPS stations with their measures come first,
            ' then its GPS stations with their baselines.
            For i = 1 To fb.GetSurveyCount()
                Dim s = fb.SurveyByIndex(i)
                For j = 1 To s.GetTPSStationCount()
                    Dim st = s.TPSStationByIndex(j)
                    If st.Deleted Then Continue For
                    ' A station row leaves the point, angle and distance cells empty and shows the
                    ' station's height.
                    Griglia.Rows.Add(s.Titolo, st.NomeStazione, "", Misura(st.HsStazione), "", "", "", st.InfoStazione, st.CodiceStazione)
                    For k = 1 To st.GetTPSMeasureCount()
                        Dim m = st.TPSMeasureByIndex(k)
                        If m.Deleted Then Continue For
                        ' A measure row shows the point height and distance through Misura and
                        ' both angles through Angolo.
                        Griglia.Rows.Add(s.Titolo, st.NomeStazione, m.NomePunto, Misura(m.HpPunto), Angolo(m.LOmedia), Angolo(m.LVmedia),
                                         Misura(m.DTmedia), m.InfoPunto, m.CodicePunto)
                    Next
                Next
                For j = 1 To s.GetGPSStationCount()
                    Dim g = s.GPSStationByIndex(j)
                    If g.Deleted Then Continue For
                    Griglia.Rows.Add(s.Titolo, g.name, "", Misura(g.antennaHeight), "", "", "", g.info, "")
                    ' Baselines follow their GPS station, skipping deleted ones, and the code cell
                    ' stays empty for GPS rows.
                    For Each b In g.Baselines.Where(Function(x) Not x.Deleted)
                        Griglia.Rows.Add(s.Titolo, g.name, b.name, Misura(b.antennaHeight), "", "", "", b.info, "")
                    Next
                Next
            Next
        End Sub

        Private Shared Function Misura(ByVal v As Double) As String
            ' The value, stored in meters, is converted to the local unit with dec_mis decimals.
            Return AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(v, CInt(var_global.dec_mis))
        End Function

        Private Shared Function Angolo(ByVal v As Double) As String
            ' Angles are formatted with dec_ang decimals.
            Return v.MyOutFormat(CInt(var_global.dec_ang))
        End Function

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            ' The base call runs the other FormClosing handlers before this code decides.
            MyBase.OnFormClosing(e)
            If Not AllowClose Then
                ' With AllowClose False the close is cancelled and the owner gets uaeidCloseForm.
                ' Otherwise the owner gets uaeidFormClosed while the form is still closing.
                e.Cancel = True
                If mOnUserAction IsNot Nothing Then mOnUserAction.Invoke(Me, FBWndUserActionEventId.uaeidCloseForm, Nothing)
            ElseIf mOnUserAction IsNot Nothing Then
                mOnUserAction.Invoke(Me, FBWndUserActionEventId.uaeidFormClosed, Nothing)
            End If
        End Sub

    End Class

End Namespace

Imports System.Globalization
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ' Survey on a web map (tipo 1: the points with geographic coordinates, one chosen to be shown;
    ' tipo 2: the map of the area, centred on their mean). The map opens in the user's browser.
    Public Class frm_MappeOut
        Inherits Form

        ''' <summary>
        ''' Read only in OnLoad and Apri_Click, so the caller sets it before the form is shown. 1
        ''' shows the grid and opens the chosen point at zoom 19. Any other value hides the grid and
        ''' opens the mean of all positions at zoom 16.
        ''' </summary>
        Public tipo As Short = 1
        Private ReadOnly Griglia As New DataGridView With {.Size = New Size(460, 260), .ReadOnly = True, .AllowUserToAddRows = False,
            .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
        ''' <summary>
        ''' Filled in OnLoad in step with the grid rows, one entry per row, so a grid row index also
        ''' picks its position here.
        ''' </summary>
        Private ReadOnly Posizioni As New List(Of co3g)

        Public Sub New()
            Dim t = Tabella(Me, "Mappa")
            For Each c In {"Punto", "Latitudine", "Longitudine"}
                Griglia.Columns.Add(c, c)
            Next
            Intera(t, Griglia)
            Dim apri As New Button With {.Text = "Apri la mappa", .AutoSize = True}
            Dim chiudi As New Button With {.Text = "Chiudi", .AutoSize = True, .DialogResult = DialogResult.Cancel}
            Dim p As New FlowLayoutPanel With {.AutoSize = True}
            p.Controls.AddRange({apri, chiudi})
            Intera(t, p)
            CancelButton = chiudi
            AddHandler apri.Click, AddressOf Apri_Click
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            Griglia.Visible = (tipo = 1)
            Dim pt = var_global.getActiveDocument().GetPuntiTopo()
            For i = 1 To pt.GetCount()
                Dim p = pt.PointByIndex(i)
                Dim g As co3g
                ' A deleted point, or one with no geographic coordinates at ground, gets no grid
                ' row and no position, so the two lists stay aligned.
                If p.IsDeleted() OrElse Not p.GetAverageGeoDegCoordsAtGround(g) Then Continue For
                Posizioni.Add(g)
                ' The invariant culture gives a decimal point whatever the user's locale, and
                ' "0.0000000" rounds to seven places, so 45.46420349 shows as 45.4642035.
                Griglia.Rows.Add(p.Nome, g.Lat.ToString("0.0000000", CultureInfo.InvariantCulture), g.Lon.ToString("0.0000000", CultureInfo.InvariantCulture))
            Next
        End Sub

        ' The address of the web map centred on a position.
        Public Shared Function IndirizzoMappa(ByVal lat As Double, ByVal lon As Double, ByVal zoom As Integer) As String
            ' A decimal comma from a local culture would break the query and the fragment, hence
            ' the invariant culture. Seven places are kept, so 9.2 becomes 9.2000000.
            Dim la = lat.ToString("0.0000000", CultureInfo.InvariantCulture), lo = lon.ToString("0.0000000", CultureInfo.InvariantCulture)
            ' {0} and {1} appear twice: once as the marker position in the query, and again after
            ' the zoom in the fragment that centres the view.
            Return String.Format("https://www.openstreetmap.org/?mlat={0}&mlon={1}#map={2}/{0}/{1}", la, lo, zoom)
        End Function

        Private Sub Apri_Click(sender As Object, e As EventArgs)
            ' With no usable point there is nothing to centre on; the user gets warning 1995 and
            ' no browser is started.
            If Posizioni.Count = 0 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1995), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Dim url As String
            ' With tipo 2 the grid is hidden, and with no current row the code also falls through
            ' to the mean. For two points at latitudes 45.0 and 45.2, the map is centred on 45.1.
            If tipo = 1 AndAlso Griglia.CurrentRow IsNot Nothing Then
                Dim g = Posizioni(Griglia.CurrentRow.Index)
                url = IndirizzoMappa(g.Lat, g.Lon, 19)
            Else
                url = IndirizzoMappa(Posizioni.Average(Function(g) g.Lat), Posizioni.Average(Function(g) g.Lon), 16)
            End If
            Process.Start(url)
        End Sub

    End Class

End Namespace

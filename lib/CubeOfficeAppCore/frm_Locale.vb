Imports CubeDoc
Imports CubeDoc.Types
Imports RefSystemDatum

Namespace CubeOfficeAppCore

    ''' <summary>
    ''' Local reference system: fits the plane similarity (shift, rotation, scale) and height shift
    ''' that carry the GPS points' grid coordinates onto the job's local coordinates, over the
    ''' ticked points that have both. OK makes it the document's system.
    ''' </summary>
    Public Class frm_Locale
        Inherits Form

        Public Structure EditLocalRefSysParams
            ''' <summary>True: the grid is the document's current one (unless it is the default); else WGS84 UTM in the points' zone.</summary>
            Public editingCurrentLocalSystem As Boolean
            Public doc As CubeDocument
            Public givenPoints As GeoPlusLocalsPtList
            ''' <summary>On OK, each given point's local coordinates are worked out again from its geographic ones.</summary>
            Public recalcGivenPointsOnExit As Boolean
        End Structure

        Private ReadOnly mParams As EditLocalRefSysParams
        ''' <summary>
        ''' Working copy of the document's parameters, changed by the constructor and Calcola and
        ''' given to the document only on OK.
        ''' </summary>
        Private ReadOnly mNuovi As CubeRefSys.RefSysParams
        Private ReadOnly griglia As New DataGridView With {.AllowUserToAddRows = False}
        Private ReadOnly lbl_risultato As New Label With {.AutoSize = True}
        Private WithEvents btn_Calcola As New Button With {.Text = "Calcola"}
        ''' <summary>
        ''' OK stays disabled until a Calcola succeeds.
        ''' </summary>
        Private WithEvents btn_OK As New Button With {.Text = "OK", .Enabled = False}
        Private ReadOnly btn_Annulla As New Button With {.Text = "Annulla", .DialogResult = DialogResult.Cancel}

        Public Sub New(params As EditLocalRefSysParams)
            mParams = params
            Text = "Sistema locale"
            ClientSize = New Size(860, 480)
            griglia.Columns.Add(New DataGridViewCheckBoxColumn With {.HeaderText = "Usa"})
            For Each h In {"Punto", "Est locale", "Nord locale", "Quota locale", "Latitudine", "Longitudine", "dE", "dN", "dQ"}
                griglia.Columns.Add(h, h)
            Next
            ' Columns 1 to 9 are read-only, which leaves the Usa tick as the only editable cell.
            For c = 1 To 9
                griglia.Columns(c).ReadOnly = True
            Next
            griglia.SetBounds(10, 10, 840, 380)
            lbl_risultato.Location = New Point(10, 400)
            btn_Calcola.SetBounds(520, 440, 100, 28) : btn_OK.SetBounds(635, 440, 100, 28) : btn_Annulla.SetBounds(750, 440, 100, 28)
            Controls.AddRange({griglia, lbl_risultato, btn_Calcola, btn_OK, btn_Annulla})
            CancelButton = btn_Annulla

            mNuovi = params.doc.GetRefSys().GetRefSysParams(True)
            ' The first point with geographic coordinates gives the UTM zone from its longitude
            ' and the hemisphere from the sign of its latitude, with 0 counted as north.
            Dim primo = params.givenPoints.Items.FirstOrDefault(Function(p) ConGeo(p))
            ' If no point has geographic coordinates, the grid stays as it was.
            If (Not params.editingCurrentLocalSystem OrElse mNuovi.refSysType = CubeRefSys.RefSysTypeEnum.CS_DEFAULT_RS) AndAlso primo IsNot Nothing Then
                mNuovi.refSysType = CubeRefSys.RefSysTypeEnum.CS_PREDEF
                mNuovi.gps_predef = RefSysDatumDB.SistemaUTMWGS84(Geodesia.ZonaUTM(primo.geo.Lon), primo.geo.Lat >= 0)
            End If
            ' Rows are added in the order of Items, so row i is point i; Calcola and its residuals
            ' rely on that.
            For Each p In params.givenPoints.Items
                Dim lat = "", lon = ""
                If ConGeo(p) Then Geodesia.EstraeStringheLatLong(p.geo.Lat, lat, p.geo.Lon, lon)
                ' Points without geographic coordinates start unticked, with empty latitude and
                ' longitude; the dE, dN, dQ cells stay empty until Calcola.
                griglia.Rows.Add(ConGeo(p), p.name, p.loc.x.ToString("0.000"), p.loc.y.ToString("0.000"), p.loc.z.ToString("0.000"), lat, lon)
            Next
        End Sub

        Private Shared Function ConGeo(p As GeoPlusLocalsPt) As Boolean
            ' NaN in either value marks a point with no geographic coordinates.
            Return Not (Double.IsNaN(p.geo.Lat) OrElse Double.IsNaN(p.geo.Lon))
        End Function

        ''' <summary>Fits the local parameters over the ticked points; False when none is usable.</summary>
        Public Function Calcola() As Boolean
            Dim base As New CubeRefSys
            ' A clone forced to the predefined type converts to the plain grid, with no local
            ' transform, and leaves mNuovi untouched.
            Dim pb = mNuovi.Clone()
            pb.refSysType = CubeRefSys.RefSysTypeEnum.CS_PREDEF
            base.SetRefSysParams(pb)
            Dim usati As New List(Of (g As co3d, l As co3d, riga As Integer))
            For i = 0 To mParams.givenPoints.Items.Count - 1
                Dim p = mParams.givenPoints.Items(i)
                If Not ConGeo(p) OrElse Not CBool(griglia.Rows(i).Cells(0).Value) Then Continue For
                Dim g As co3d
                base.ConvertGPSLLHToGrid(p.geo, g)
                usati.Add((g, p.loc, i))
            Next
            If usati.Count = 0 Then Return False
            ' These are the centroids of the grid and local points; the height shift is the mean
            ' of local minus grid height. a starts at 1, so when all used points share one grid
            ' position the scale term stays 1.
            Dim l As New CubeRefSys.ParametriLocali With {
                .XcG = usati.Average(Function(u) u.g.x), .YcG = usati.Average(Function(u) u.g.y),
                .XcL = usati.Average(Function(u) u.l.x), .YcL = usati.Average(Function(u) u.l.y),
                .dQuota = usati.Average(Function(u) u.l.z - u.g.z), .a = 1}
            Dim sxx = 0.0, sa = 0.0, sb = 0.0
            For Each u In usati
                Dim dx = u.g.x - l.XcG, dy = u.g.y - l.YcG, dX2 = u.l.x - l.XcL, dY2 = u.l.y - l.YcL
                ' This is a least-squares fit over offsets from the centroids: a = sa/sxx, b =
                ' sb/sxx. Example: grid (1,0) and (−1,0) mapped to local (0,1) and (0,−1) give sxx
                ' 2, sa 0 and sb 2. That makes a 0 and b 1: rotation 90°, scale 1.
                sxx += dx * dx + dy * dy : sa += dx * dX2 + dy * dY2 : sb += dx * dY2 - dy * dX2
            Next
            ' In a one-line If both statements after Then depend on the test, so with sxx 0
            ' neither a nor b is set.
            If sxx > 0 Then l.a = sa / sxx : l.b = sb / sxx
            mNuovi.refSysType = CubeRefSys.RefSysTypeEnum.CS_LOCAL
            mNuovi.Locale = l
            Dim prova As New CubeRefSys
            ' The new system is tried on a clone, so checking it leaves mNuovi as it is.
            prova.SetRefSysParams(mNuovi.Clone())
            For Each u In usati
                Dim c As co3d
                prova.ConvertGPSLLHToGrid(mParams.givenPoints.Items(u.riga).geo, c)
                ' Residuals, local minus computed, go to the dE, dN, dQ cells (7 to 9) of the
                ' points used.
                griglia.Rows(u.riga).Cells(7).Value = (u.l.x - c.x).ToString("0.000")
                griglia.Rows(u.riga).Cells(8).Value = (u.l.y - c.y).ToString("0.000")
                griglia.Rows(u.riga).Cells(9).Value = (u.l.z - c.z).ToString("0.000")
            Next
            ' The rotation is atan2(b, a) in degrees and the scale is sqrt(a² + b²).
            lbl_risultato.Text = "Punti: " & usati.Count & "   Rotazione: " & (Math.Atan2(l.b, l.a) * 180 / Math.PI).ToString("0.000000") &
                "°   Scala: " & Math.Sqrt(l.a * l.a + l.b * l.b).ToString("0.0000000")
            Return True
        End Function

        Private Sub btn_Calcola_Click(sender As Object, e As EventArgs) Handles btn_Calcola.Click
            btn_OK.Enabled = Calcola()
            If Not btn_OK.Enabled Then
                MessageBox.Show("Spuntare almeno un punto con coordinate geografiche.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Sub

        Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click
            Dim rs = mParams.doc.GetRefSys()
            rs.SetRefSysParams(mNuovi)
            If mParams.recalcGivenPointsOnExit Then
                For Each p In mParams.givenPoints.Items
                    ' This runs after the new system is set, so the points are converted with it.
                    If ConGeo(p) Then rs.ConvertGPSLLHToGrid(p.geo, p.loc)
                Next
            End If
            ' Setting DialogResult closes the modal form and returns OK to the caller.
            DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace

Imports System.IO

Namespace LibrettoMisure

    ''' <summary>
    ''' Least-squares adjustment of a levelling network. The caller fills the measure grid (use,
    ''' A, B, height difference, distance km, height A, height B), the known and unknown points and
    ''' one ListaCoefficienti entry per grid row. Calcola adjusts the ticked rows with weights
    ''' 1/distance(km) and shows the heights, the residuals and the unit-weight error.
    ''' </summary>
    Public Class frm_CompensazioneAltimetrica
        Inherits Form

        ''' <summary>
        ''' Name and height of one point; for unknown points Quota is the approximate height that
        ''' Calcola corrects.
        ''' </summary>
        Public Structure PuntoQuota
            Public Nome As String
            Public Quota As Double
        End Structure

        ''' <summary>
        ''' One observation: HB - HA = Dislivello. Ind*_1/2 are 1-based positions in PuntiIncogniti
        ''' (0 = known point); Mat1/Mat2 the coefficients of A and B; Tn = HB0 - HA0 - Dislivello.
        ''' </summary>
        Public Structure Coefficiente
            Public IndOriginale_1 As Integer
            Public indOriginale_2 As Integer
            Public IndNuovo_1 As Integer
            Public indNuovo_2 As Integer
            Public Mat1 As Double
            Public Mat2 As Double
            Public Tn As Double
            Public Dislivello As Double
            ''' <summary>
            ''' Calcola divides this by 1000 and floors the result at 0.001 before taking the
            ''' weight, so 500 gives weight 2 and 0 gives weight 1000.
            ''' </summary>
            Public Distanza As Double
            ''' <summary>1 once the row took part in the last adjustment.</summary>
            Public Valido As Integer
        End Structure

        ''' <summary>
        ''' Number of leading grid rows and ListaCoefficienti entries that Calcola walks; both must
        ''' hold at least this many.
        ''' </summary>
        Public NumeroEquazioni As Integer
        Public NumeroNoti As Integer
        ''' <summary>
        ''' Size n of the normal system; PuntiIncogniti must hold at least n entries, in the order
        ''' of the IndNuovo indices.
        ''' </summary>
        Public NumeroIncogniti As Integer
        Public NumeroRigheFisse As Integer = 20
        Public PuntiNoti() As PuntoQuota
        Public PuntiIncogniti() As PuntoQuota
        Public ListaCoefficienti() As Coefficiente
        Public ColoreQuotaNota As Color = Color.LightGreen
        Public NomeLibretto As String = ""
        Public FileQuote As String = ""
        Public ThpTempDir As String = ""

        ''' <summary>Adjusted heights of PuntiIncogniti, in the same order, after Calcola.</summary>
        Public QuoteCompensate() As Double
        ''' <summary>
        ''' Unit-weight error of the last successful Calcola, 0 when there was no redundancy.
        ''' </summary>
        Private Sigma0 As Double

        Public WithEvents DataGridViewMisure As New DataGridView
        Private ReadOnly DataGridViewQuote As New DataGridView
        Private ReadOnly lbl_sigma As New Label
        Private WithEvents btn_Calcola As New Button
        Private WithEvents btn_Salva As New Button
        Private WithEvents btn_Chiudi As New Button
        Private ReadOnly mDoc As CubeDoc.CubeDocument

        Public Sub New(doc As CubeDoc.CubeDocument)
            mDoc = doc
            Text = "Compensazione altimetrica"
            Size = New Size(900, 600)
            DataGridViewMisure.Columns.Add(New DataGridViewCheckBoxColumn With {.HeaderText = "Usa"})
            For Each h In {"Punto A", "Punto B", "Dislivello", "Distanza (km)", "Quota A", "Quota B", "Residuo"}
                DataGridViewMisure.Columns.Add(h, h)
            Next
            DataGridViewMisure.AllowUserToAddRows = False
            DataGridViewMisure.SetBounds(5, 5, 880, 330)
            DataGridViewQuote.Columns.Add("Punto", "Punto")
            DataGridViewQuote.Columns.Add("Quota", "Quota compensata")
            DataGridViewQuote.AllowUserToAddRows = False
            DataGridViewQuote.ReadOnly = True
            DataGridViewQuote.SetBounds(5, 340, 600, 210)
            lbl_sigma.SetBounds(615, 340, 270, 40)
            btn_Calcola.Text = "Calcola" : btn_Calcola.SetBounds(615, 400, 120, 30)
            btn_Salva.Text = "Salva quote" : btn_Salva.SetBounds(615, 440, 120, 30)
            btn_Chiudi.Text = "Chiudi" : btn_Chiudi.SetBounds(615, 480, 120, 30)
            Controls.AddRange({DataGridViewMisure, DataGridViewQuote, lbl_sigma, btn_Calcola, btn_Salva, btn_Chiudi})
        End Sub

        ''' <summary>Adjusts the ticked rows; False when the network leaves a height undetermined.</summary>
        Public Function Calcola() As Boolean
            Dim n = NumeroIncogniti
            ' ReDim allocates zeroed arrays, so each call builds the normal system afresh instead
            ' of adding to the previous one.
            ReDim VarGlobal.Uda(n - 1, n - 1), VarGlobal.Udl(n - 1)
            Dim righe As New List(Of Integer)
            For r = 0 To NumeroEquazioni - 1
                ' Reset on every row so that unticked rows end with Valido = 0.
                ListaCoefficienti(r).Valido = 0
                ' An unset check cell holds Nothing and counts as unticked.
                If Not CBool(If(DataGridViewMisure.Rows(r).Cells(0).Value, False)) Then Continue For
                righe.Add(r)
                ListaCoefficienti(r).Valido = 1
                Dim c = ListaCoefficienti(r)
                Dim p = 1 / Math.Max(c.Distanza / 1000, 0.001)
                ' Each row adds p·a·aᵀ to Uda and −p·a·Tn to Udl, skipping known points (index 0).
                ' Example: A unknown 1 with Mat1 −1, B unknown 2 with Mat2 1, p 2: Uda(0,0) +2,
                ' Uda(0,1) and Uda(1,0) −2, Uda(1,1) +2, Udl(0) +2·Tn, Udl(1) −2·Tn.
                Dim ind = {c.IndNuovo_1, c.indNuovo_2}, coef = {c.Mat1, c.Mat2}
                For i = 0 To 1
                    If ind(i) = 0 Then Continue For
                    VarGlobal.Udl(ind(i) - 1) -= p * coef(i) * c.Tn
                    For j = 0 To 1
                        If ind(j) <> 0 Then VarGlobal.Uda(ind(i) - 1, ind(j) - 1) += p * coef(i) * coef(j)
                    Next
                Next
            Next
            ' Fewer ticked rows than unknowns, or a singular matrix from a point not tied to a
            ' known one, returns False and leaves QuoteCompensate as it was.
            If righe.Count < n OrElse Not VarGlobal.CalcoloMatrice(n) Then Return False
            ReDim QuoteCompensate(n - 1)
            For i = 0 To n - 1
                ' After the solve Udl holds the corrections, added to the approximate heights.
                QuoteCompensate(i) = PuntiIncogniti(i).Quota + VarGlobal.Udl(i)
            Next
            Dim vpv = 0.0
            For Each r In righe
                Dim c = ListaCoefficienti(r)
                ' Residual v = Tn + a·x with the solved corrections.
                Dim v = c.Tn + If(c.IndNuovo_1 > 0, c.Mat1 * VarGlobal.Udl(c.IndNuovo_1 - 1), 0) + If(c.indNuovo_2 > 0, c.Mat2 * VarGlobal.Udl(c.indNuovo_2 - 1), 0)
                ' Same weight as in the normal system, so vpv is the weighted sum of squared
                ' residuals.
                vpv += v * v / Math.Max(c.Distanza / 1000, 0.001)
                DataGridViewMisure.Rows(r).Cells(7).Value = v.ToString("0.0000")
            Next
            ' Redundancy is ticked rows minus unknowns; with none left the error is shown as 0.
            Sigma0 = If(righe.Count > n, Math.Sqrt(vpv / (righe.Count - n)), 0)
            lbl_sigma.Text = "Misure: " & righe.Count & "  Incognite: " & n & vbCrLf & "s.q.m. unità di peso (1 km): " & Sigma0.ToString("0.0000")
            DataGridViewQuote.Rows.Clear()
            For i = 0 To n - 1
                DataGridViewQuote.Rows.Add(PuntiIncogniti(i).Nome, QuoteCompensate(i).ToString("0.0000"))
            Next
            Return True
        End Function

        Private Sub btn_Calcola_Click(sender As Object, e As EventArgs) Handles btn_Calcola.Click
            If Not Calcola() Then
                MessageBox.Show("La rete non determina tutte le quote incognite: servono misure che colleghino ogni punto a un punto noto.",
                                Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Sub

        ''' <summary>Writes "name;height" lines of the known and adjusted points.</summary>
        Private Sub btn_Salva_Click(sender As Object, e As EventArgs) Handles btn_Salva.Click
            ' Saving before any successful Calcola does nothing.
            If QuoteCompensate Is Nothing Then Return
            Using dlg As New SaveFileDialog With {.Filter = "CSV (*.csv)|*.csv", .FileName = Path.GetFileNameWithoutExtension(If(NomeLibretto <> "", NomeLibretto, FileQuote)) & "_quote.csv"}
                If dlg.ShowDialog() <> DialogResult.OK Then Return
                Dim righe As New List(Of String)
                For i = 0 To NumeroNoti - 1
                    ' Invariant culture keeps "." as the decimal point whatever the system locale.
                    righe.Add(PuntiNoti(i).Nome & ";" & PuntiNoti(i).Quota.ToString("0.0000", Globalization.CultureInfo.InvariantCulture))
                Next
                For i = 0 To NumeroIncogniti - 1
                    righe.Add(PuntiIncogniti(i).Nome & ";" & QuoteCompensate(i).ToString("0.0000", Globalization.CultureInfo.InvariantCulture))
                Next
                File.WriteAllLines(dlg.FileName, righe, System.Text.Encoding.Default)
            End Using
        End Sub

        Private Sub btn_Chiudi_Click(sender As Object, e As EventArgs) Handles btn_Chiudi.Click
            Close()
        End Sub

    End Class

End Namespace

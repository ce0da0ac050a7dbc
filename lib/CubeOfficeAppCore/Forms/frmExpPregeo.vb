Imports System.Globalization

Namespace CubeOfficeAppCore

    ' Export of the chosen surveys as a PREGEO measurement book: for each total-station survey in
    ' indTopo, a row 1 per station (name, instrument height) and a row 2 per measure (point,
    ' horizontal and vertical angle, slope distance, target height, description); for each GPS
    ' survey in indGPS, a row 1 per base (name, geocentric X,Y,Z at ground, height 0) and a row 2 per
    ' baseline (point, its dX,dY,dZ from the base, the variances of its errors with no covariances,
    ' PDOP, height 0, description).
    Public Class frmExpPregeo
        Inherits Form

        Public NumGPS As Short, NumTopo As Short
        Public indGPS() As Integer, indTopo() As Integer
        Private ReadOnly TxtFile As New TextBox With {.Width = 300}

        Public Sub New()
            Dim t = Tabella(Me, "Esporta libretto PREGEO")
            Riga(t, "File", TxtFile)
            Dim sfoglia As New Button With {.Text = "Sfoglia...", .AutoSize = True}
            t.Controls.Add(New Label)
            t.Controls.Add(sfoglia)
            OkAnnulla(Me, t)
            AddHandler sfoglia.Click, Sub()
                                          Using d As New SaveFileDialog With {.Filter = "PREGEO (*.dat)|*.dat"}
                                              If d.ShowDialog(Me) = DialogResult.OK Then TxtFile.Text = d.FileName
                                          End Using
                                      End Sub
        End Sub

        ' One row: its fields joined and closed by "|"; numbers with a dot and the given decimals.
        Public Shared Function RigaPregeo(ByVal tipo As Integer, ByVal ParamArray campi() As Object) As String
            Dim s As New Text.StringBuilder(tipo.ToString() & "|")
            For Each c In campi
                Dim d = TryCast(c, Tuple(Of Double, Integer))
                s.Append(If(d Is Nothing, Convert.ToString(c).Replace("|", " "), d.Item1.ToString("F" & d.Item2, CultureInfo.InvariantCulture))).Append("|")
            Next
            Return s.ToString()
        End Function

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            If DialogResult <> DialogResult.OK Then Return
            If TxtFile.Text.Trim() = "" Then
                e.Cancel = True
                Return
            End If
            Dim fb = var_global.getActiveDocument().GetFieldbook()
            Dim n = Function(v As Double, dec As Integer) Tuple.Create(v, dec)
            Try
                Using w As New IO.StreamWriter(IO.Path.ChangeExtension(TxtFile.Text.Trim(), ".dat"), False, System.Text.Encoding.Default)
                    For i = 0 To NumTopo - 1
                        Dim s = fb.SurveyByIndex(indTopo(i))
                        For j = 1 To s.GetTPSStationCount()
                            Dim st = s.TPSStationByIndex(j)
                            If st.Deleted Then Continue For
                            w.WriteLine(RigaPregeo(1, st.NomeStazione, n(st.HsStazione, 3), st.InfoStazione))
                            For k = 1 To st.GetTPSMeasureCount()
                                Dim m = st.TPSMeasureByIndex(k)
                                If m.Deleted Then Continue For
                                w.WriteLine(RigaPregeo(2, m.NomePunto, n(m.LOmedia, 4), n(m.LVmedia, 4), n(m.DTmedia, 3), n(m.HpPunto, 3), m.InfoPunto))
                            Next
                        Next
                    Next
                    Dim terna = Function(x As Double, y As Double, z As Double) String.Join(",", {x, y, z}.Select(Function(v) v.ToString("F3", CultureInfo.InvariantCulture)))
                    For i = 0 To NumGPS - 1
                        Dim s = fb.SurveyByIndex(indGPS(i))
                        For j = 1 To s.GetGPSStationCount()
                            Dim st = s.GPSStationByIndex(j)
                            If st.Deleted Then Continue For
                            Dim b = st.ECEFAtGround
                            w.WriteLine(RigaPregeo(1, st.name, terna(b.x, b.y, b.z), n(0, 3)))
                            For Each bl In st.Baselines
                                If bl.Deleted Then Continue For
                                Dim r = bl.ECEFAtGround, er = bl.GpsErr
                                w.WriteLine(RigaPregeo(2, bl.name, terna(r.x - b.x, r.y - b.y, r.z - b.z),
                                                       String.Join(",", {er.x * er.x, er.y * er.y, er.z * er.z, 0.0, 0.0, 0.0}.Select(Function(v) v.ToString("F9", CultureInfo.InvariantCulture))),
                                                       "PDOP=" & Math.Round(bl.PDOP), n(0, 3), bl.info))
                            Next
                        Next
                    Next
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True
                Return
            End Try
        End Sub

    End Class

End Namespace

Imports System.Globalization
Imports CubeDoc

Namespace RefSystemDatum

    ''' <summary>
    ''' Adds a reference system to the database. The caller fills the boxes (from the current
    ''' system, or from the 7-parameter calculation when DadoveViene is "calcolo7parametri"); the
    ''' user names the new country, projection and datum and confirms.
    ''' </summary>
    Public Class Frm_AggiungeSistema
        Inherits Form

        Public DadoveViene As String = ""

        Public txt_info As New TextBox With {.ReadOnly = True}
        ''' <summary>
        ''' Its text picks the projection number when the dialog is confirmed.
        ''' </summary>
        Public WithEvents ComboBoxTrasformazione As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        ''' <summary>
        ''' Editable, so the ellipsoid name stored in the new system is whatever text the box holds.
        ''' </summary>
        Public WithEvents ComboBoxEllissoidi As New ComboBox
        Public WithEvents list_Meridiano As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        ''' <summary>
        ''' These start as Nothing; NuovaCasella creates each one in the constructor.
        ''' </summary>
        Public txt_ModuloDeformazione, txt_FalsoEst, txt_FalsoNord, txt_LatOrigine, txt_lonOrigine, txt_LatPnord, txt_LatPsud,
            txt_Azimuth, txt_rectGrid, txt_longMeridiano, txt_FattoreScala, txt_Tx, txt_Ty, txt_Tz, txt_Rx, txt_Ry, txt_Rz,
            txt_AsseMaggiore, Txt_Schiacciamento, txt_NuovoPaese, txt_nuovaProiezione, txt_nuovoDatum As TextBox

        Private WithEvents btn_OK As New Button With {.Text = "Aggiungi"}
        Private ReadOnly btn_Annulla As New Button With {.Text = "Annulla", .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Text = "Aggiungi sistema di riferimento"
            FormBorderStyle = FormBorderStyle.FixedDialog
            ClientSize = New Size(640, 560)
            Dim y = 10
            ' Two columns 315 px apart; y, captured by the lambda, moves down only after a
            ' right-column control, so each pair of calls shares one row.
            Dim riga = Sub(etichetta As String, c As Control, colonna As Integer)
                           Dim x = 10 + colonna * 315
                           Controls.Add(New Label With {.Text = etichetta, .Location = New Point(x, y + 3), .AutoSize = True})
                           c.SetBounds(x + 155, y, 150, 22)
                           Controls.Add(c)
                           If colonna = 1 Then y += 28
                       End Sub
            txt_info.SetBounds(10, y, 615, 22) : Controls.Add(txt_info) : y += 34
            riga("Paese", NuovaCasella(txt_NuovoPaese), 0) : riga("Proiezione", NuovaCasella(txt_nuovaProiezione), 1)
            riga("Datum", NuovaCasella(txt_nuovoDatum), 0) : riga("Trasformazione", ComboBoxTrasformazione, 1)
            riga("Ellissoide", ComboBoxEllissoidi, 0) : riga("Meridiano", list_Meridiano, 1)
            riga("Semiasse maggiore (m)", NuovaCasella(txt_AsseMaggiore), 0) : riga("Schiacciamento (1/f)", NuovaCasella(Txt_Schiacciamento), 1)
            riga("Long. meridiano (°)", NuovaCasella(txt_longMeridiano), 0) : riga("Fattore di scala", NuovaCasella(txt_ModuloDeformazione), 1)
            riga("Latitudine origine (°)", NuovaCasella(txt_LatOrigine), 0) : riga("Longitudine origine (°)", NuovaCasella(txt_lonOrigine), 1)
            riga("Falso Est (m)", NuovaCasella(txt_FalsoEst), 0) : riga("Falso Nord (m)", NuovaCasella(txt_FalsoNord), 1)
            riga("Parallelo nord (°)", NuovaCasella(txt_LatPnord), 0) : riga("Parallelo sud (°)", NuovaCasella(txt_LatPsud), 1)
            riga("Azimut (°)", NuovaCasella(txt_Azimuth), 0) : riga("Angolo griglia (°)", NuovaCasella(txt_rectGrid), 1)
            riga("Tx (m)", NuovaCasella(txt_Tx), 0) : riga("Rx ("")", NuovaCasella(txt_Rx), 1)
            riga("Ty (m)", NuovaCasella(txt_Ty), 0) : riga("Ry ("")", NuovaCasella(txt_Ry), 1)
            riga("Tz (m)", NuovaCasella(txt_Tz), 0) : riga("Rz ("")", NuovaCasella(txt_Rz), 1)
            ' Left column only, so y is not advanced after it.
            riga("Scala (ppm)", NuovaCasella(txt_FattoreScala), 0)
            btn_OK.SetBounds(380, ClientSize.Height - 40, 115, 28)
            btn_Annulla.SetBounds(510, ClientSize.Height - 40, 115, 28)
            Controls.AddRange({btn_OK, btn_Annulla})
            ' Esc closes the dialog with DialogResult.Cancel.
            CancelButton = btn_Annulla
        End Sub

        ''' <summary>
        ''' ByRef sets the field before riga adds the returned box to the form.
        ''' </summary>
        Private Shared Function NuovaCasella(ByRef t As TextBox) As TextBox
            t = New TextBox
            Return t
        End Function

        Private Sub ComboBoxEllissoidi_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxEllissoidi.SelectedIndexChanged
            ' No match (for example a typed name) leaves the axis and flattening boxes as they
            ' are.
            Dim el = RefSysDatumDB.EllipsoidList.FirstOrDefault(Function(x) x.name = ComboBoxEllissoidi.Text)
            If el Is Nothing Then Return
            txt_AsseMaggiore.Text = el.axis.ToString(CultureInfo.InvariantCulture)
            Txt_Schiacciamento.Text = el.flat.ToString(CultureInfo.InvariantCulture)
        End Sub

        Private Sub list_Meridiano_SelectedIndexChanged(sender As Object, e As EventArgs) Handles list_Meridiano.SelectedIndexChanged
            Dim m = RefSysDatumDB.MeridianList.FirstOrDefault(Function(x) x.name = list_Meridiano.Text)
            ' The box takes the meridian's latDeg value.
            If m IsNot Nothing Then txt_longMeridiano.Text = m.latDeg.ToString(CultureInfo.InvariantCulture)
        End Sub

        Private Shared Function Num(t As TextBox) As Double
            Dim v As Double
            ' Commas become dots, so "12,5" and "12.5" both give 12.5; an empty box fails to
            ' parse.
            If Not Double.TryParse(t.Text.Trim.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, v) Then
                ' The box text becomes the message that btn_OK_Click shows.
                Throw New FormatException(t.Text)
            End If
            Return v
        End Function

        Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click
            If txt_NuovoPaese.Text.Trim = "" OrElse txt_nuovaProiezione.Text.Trim = "" OrElse txt_nuovoDatum.Text.Trim = "" Then
                MessageBox.Show("Indicare paese, proiezione e datum del nuovo sistema.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            Dim s As New CubeRefSys.SistemaRiferimento With {
                .NomePaese = txt_NuovoPaese.Text.Trim, .Proiezione = txt_nuovaProiezione.Text.Trim, .Datum = txt_nuovoDatum.Text.Trim,
                .Ellissoide = ComboBoxEllissoidi.Text, .ProiezioneCatastoItaliano = "", .GrigliatoPaese = ""}
            ' The first non-numeric or empty box aborts before the database is touched, so every
            ' numeric box must be filled.
            Try
                s.DatumR.AsseA = Num(txt_AsseMaggiore) : s.DatumR.Flat = Num(Txt_Schiacciamento)
                s.DatumR.Tx = Num(txt_Tx) : s.DatumR.Ty = Num(txt_Ty) : s.DatumR.Tz = Num(txt_Tz)
                s.DatumR.Rx_arcsec = Num(txt_Rx) : s.DatumR.Ry_arcsec = Num(txt_Ry) : s.DatumR.Rz_arcsec = Num(txt_Rz)
                s.DatumR.Fs_ppm = Num(txt_FattoreScala)
                With s.ProiezioneR
                    ' FirstOrDefault gives 0 when no projection name matches the combo text.
                    .NumeroProiezione = RefSysDatumDB.ProjectionList.Where(Function(p) p.name = ComboBoxTrasformazione.Text).Select(Function(p) p.number).FirstOrDefault()
                    .Meridiano = list_Meridiano.Text
                    .Lat0 = Num(txt_LatOrigine) : .Long0 = Num(txt_lonOrigine) : .Est0 = Num(txt_FalsoEst) : .Nord0 = Num(txt_FalsoNord)
                    .FattoreScala = Num(txt_ModuloDeformazione)
                    .Pnord = Num(txt_LatPnord) : .Psud = Num(txt_LatPsud) : .Az = Num(txt_Azimuth) : .RectG = Num(txt_rectGrid)
                End With
            Catch ex As FormatException
                MessageBox.Show("Valore non numerico: " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End Try
            Try
                RefSysDatumDB.AggiungeSistema(s)
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
            ' Setting DialogResult closes a modal dialog and reports the addition to the caller.
            DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace

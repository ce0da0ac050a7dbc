Imports CubeDoc

Namespace RefSystemDatum

    ''' <summary>Picks a database system: a country, then one of its projection - datum pairs.</summary>
    Public Class SelettoreSistema
        Inherits Panel

        Private WithEvents cmb_Paese As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        Private WithEvents cmb_Sistema As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        Private ReadOnly txt_Dettagli As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}
        Private mSistemi As New List(Of CubeRefSys.SistemaRiferimento)

        Public Event SistemaCambiato As EventHandler

        Public Sub New()
            Size = New Size(420, 200)
            Controls.Add(New Label With {.Text = "Paese", .Location = New Point(0, 3), .AutoSize = True})
            Controls.Add(New Label With {.Text = "Sistema", .Location = New Point(0, 31), .AutoSize = True})
            cmb_Paese.SetBounds(80, 0, 340, 22)
            cmb_Sistema.SetBounds(80, 28, 340, 22)
            txt_Dettagli.SetBounds(0, 58, 420, 140)
            Controls.AddRange({cmb_Paese, cmb_Sistema, txt_Dettagli})
            cmb_Paese.Items.AddRange(RefSysDatumDB.SystemList.Select(Function(s) s.NomePaese).Distinct().ToArray())
        End Sub

        ''' <summary>The chosen system; setting it selects the matching database entry.</summary>
        Public Property Sistema As CubeRefSys.SistemaRiferimento
            Get
                If cmb_Sistema.SelectedIndex < 0 Then Return Nothing
                Return mSistemi(cmb_Sistema.SelectedIndex)
            End Get
            Set(value As CubeRefSys.SistemaRiferimento)
                cmb_Paese.SelectedItem = value.NomePaese
                cmb_Sistema.SelectedIndex = mSistemi.FindIndex(Function(s) s.Proiezione = value.Proiezione AndAlso s.Datum = value.Datum)
            End Set
        End Property

        Public ReadOnly Property HaSistema As Boolean
            Get
                Return cmb_Sistema.SelectedIndex >= 0
            End Get
        End Property

        Private Sub cmb_Paese_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Paese.SelectedIndexChanged
            mSistemi = RefSysDatumDB.SystemList.Where(Function(s) s.NomePaese = CStr(cmb_Paese.SelectedItem)).ToList()
            cmb_Sistema.Items.Clear()
            cmb_Sistema.Items.AddRange(mSistemi.Select(Function(s) s.Proiezione & " - " & s.Datum).ToArray())
        End Sub

        Private Sub cmb_Sistema_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Sistema.SelectedIndexChanged
            txt_Dettagli.Text = ""
            If Not HaSistema Then Return
            Dim s = Sistema
            With s.ProiezioneR
                txt_Dettagli.Text = "Ellissoide: " & s.Ellissoide & " (a = " & s.DatumR.AsseA & ", 1/f = " & s.DatumR.Flat & ")" & vbCrLf &
                    "Proiezione: " & .NomeTrasformazione & ", meridiano " & .Meridiano & vbCrLf &
                    "Origine: lat " & .Lat0 & "°, long " & .Long0 & "°, scala " & .FattoreScala & vbCrLf &
                    "Falso Est " & .Est0 & ", falso Nord " & .Nord0 & vbCrLf &
                    "Datum da WGS84: T = " & s.DatumR.Tx & ", " & s.DatumR.Ty & ", " & s.DatumR.Tz & " m; R = " &
                    s.DatumR.Rx_arcsec & ", " & s.DatumR.Ry_arcsec & ", " & s.DatumR.Rz_arcsec & """; " & s.DatumR.Fs_ppm & " ppm"
            End With
            RaiseEvent SistemaCambiato(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace

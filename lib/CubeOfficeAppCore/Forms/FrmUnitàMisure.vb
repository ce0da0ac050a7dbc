Namespace CubeOfficeAppCore

    ' Units and decimals: shows the current ones; rito applies the chosen ones after OK and takes
    ' var_global.Annulla as the cancel.
    Public Class FrmUnitàMisure
        Inherits Form

        ' The order of the distance units is the one rito's Select Case expects.
        Public ListUniMis As ComboBox = Lista(False, "m", "cm", "mm", "ft", "in", "ftU", "inU")
        ''' <summary>
        ''' The decimal lists are filled by Numeri(0, 8) and OnLoad selects them by an index clamped
        ''' to 0-8, so index n stands for n decimals.
        ''' </summary>
        Public ListUniTemp As ComboBox = Lista(False, "Celsius", "Fahrenheit", "Kelvin")
        Public ListUniPress As ComboBox = Lista(False, "mbar", "hPa", "mmHg", "inHg")
        Public ListUniAng As ComboBox = Lista(False, "Centesimali (gon)", "Sessagesimali", "Radianti")
        Public ListDecMis As ComboBox = Lista(False, Numeri(0, 8))
        Public ListDecAng As ComboBox = Lista(False, Numeri(0, 8))
        Public listDecAngSessag As ComboBox = Lista(False, Numeri(0, 8))
        Public ListDecCoord As ComboBox = Lista(False, Numeri(0, 8))
        Public ListDecCoordScreen As ComboBox = Lista(False, Numeri(0, 8))
        Public ListDecQuota As ComboBox = Lista(False, Numeri(0, 8))
        Public ListDecQuotaScreen As ComboBox = Lista(False, Numeri(0, 8))
        Public ListDecScarti As ComboBox = Lista(False, Numeri(0, 8))

        Public Sub New()
            Dim t = Tabella(Me, "Unità di misura")
            Riga(t, "Distanze", ListUniMis)
            Riga(t, "Angoli", ListUniAng)
            Riga(t, "Temperatura", ListUniTemp)
            Riga(t, "Pressione", ListUniPress)
            Riga(t, "Decimali misure", ListDecMis)
            Riga(t, "Decimali angoli", ListDecAng)
            Riga(t, "Decimali secondi sessagesimali", listDecAngSessag)
            Riga(t, "Decimali coordinate", ListDecCoord)
            Riga(t, "Decimali coordinate a video", ListDecCoordScreen)
            Riga(t, "Decimali quote", ListDecQuota)
            Riga(t, "Decimali quote a video", ListDecQuotaScreen)
            Riga(t, "Decimali scarti", ListDecScarti)
            OkAnnulla(Me, t, True)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            ' An unknown symbol gives IndexOf -1, which Math.Max turns into 0, the first distance
            ' unit.
            ListUniMis.SelectedIndex = Math.Max(0, ListUniMis.Items.IndexOf(AppShared.ModUniMeasure.SimboloDist(AppShared.ModUniMeasure.UniMisDist)))
            Dim simb As String = ""
            AppShared.ModUniMeasure.GetMisTempLocale(AppShared.ModUniMeasure.UniTemp, simb)
            ' The index follows the order °C, °F, K of ListUniTemp; an unmatched symbol gives -1
            ' and leaves the list with no selection.
            ListUniTemp.SelectedIndex = Array.IndexOf({"°C", "°F", "K"}, simb)
            ' Assigning Text selects the item with that text; if none matches, SelectedIndex is -1
            ' and the next line falls back to the first pressure unit.
            ListUniPress.Text = AppShared.ModUniMeasure.UniPress
            If ListUniPress.SelectedIndex < 0 Then ListUniPress.SelectedIndex = 0
            ' The angle code is clamped to 0-2, the three entries of ListUniAng.
            ListUniAng.SelectedIndex = Math.Min(Math.Max(AppShared.ModUniMeasure.UniMisAngle, 0), 2)
            ' dec and liste are parallel arrays: the i-th setting goes into the i-th list, so both
            ' must keep the same order; each value is clamped to 0-8, e.g. 12 selects 8 and -1
            ' selects 0.
            Dim dec() As Short = {var_global.dec_mis, var_global.dec_ang, var_global.dec_angSessag, var_global.dec_coord, var_global.dec_coordScreen,
                                  var_global.dec_quota, var_global.dec_quotaScreen, var_global.dec_scarti}
            Dim liste() As ComboBox = {ListDecMis, ListDecAng, listDecAngSessag, ListDecCoord, ListDecCoordScreen, ListDecQuota, ListDecQuotaScreen, ListDecScarti}
            For i = 0 To liste.Length - 1
                liste(i).SelectedIndex = Math.Min(Math.Max(CInt(dec(i)), 0), 8)
            Next
        End Sub

    End Class

End Namespace

Imports System.Configuration

Namespace CubeOfficeAppCore

    ' The fieldbook scheme drawn over the views: station-to-point lines of the GPS and total-station
    ' surveys (built by rito.CostruisceLineeLibretto) and what of it is shown.
    Public Class SchemaLibretto
        Public schemaLibrettoOn As Boolean
        Public LineeSchemaLibrettoGPS As New List(Of LineaSchemaLib)
        Public LineeSchemaLibrettoTPS As New List(Of LineaSchemaLib)
        Public variabiliSchemaLibretto As New OpzioniSchemaLibretto

        Public Sub Clear()
            LineeSchemaLibrettoGPS.Clear()
            LineeSchemaLibrettoTPS.Clear()
        End Sub
    End Class

    Public Structure LineaSchemaLib
        Public Punto1 As String
        Public Punto2 As String
        Public StartL As CubeDoc.Types.co3d
        Public EndL As CubeDoc.Types.co3d
        ' Index in the global colour table.
        Public Colore As Short
    End Structure

    ' The scheme's options, kept in the user settings.
    Public Class OpzioniSchemaLibretto
        Public visualizzaCollegamentiGPS As Boolean = True
        Public visualizzaCollegamentiPolare As Boolean = True
        Public ColoreGPS As Short = 3
        Public Colorestazioneavanti As Short = 1
        Public Colorepuntoorientamento As Short = 5

        Public Sub LoadFromSettings(ByVal s As ApplicationSettingsBase)
            visualizzaCollegamentiGPS = CBool(s("SchemaLibGPS"))
            visualizzaCollegamentiPolare = CBool(s("SchemaLibPolare"))
            ColoreGPS = CShort(s("SchemaLibColoreGPS"))
            Colorestazioneavanti = CShort(s("SchemaLibColoreAvanti"))
            Colorepuntoorientamento = CShort(s("SchemaLibColoreOrientamento"))
        End Sub

        Public Sub storeInSettings(ByVal s As ApplicationSettingsBase)
            s("SchemaLibGPS") = visualizzaCollegamentiGPS
            s("SchemaLibPolare") = visualizzaCollegamentiPolare
            s("SchemaLibColoreGPS") = ColoreGPS
            s("SchemaLibColoreAvanti") = Colorestazioneavanti
            s("SchemaLibColoreOrientamento") = Colorepuntoorientamento
            s.Save()
        End Sub
    End Class

    Public Class OpzioniDiCalcolo

        ' Shows an options dialog (frm_OpCalc and the like) on the page of the calculation: the form reads
        ' the page from its Tag when it loads; the text explains the choice. True when confirmed.
        Public Shared Function OpzioniDiCalcolo(ByVal frm As Form, ByVal pagina As Short, ByVal titolo As String, ByVal testo As String,
                                         ByVal predefinito As Integer, ByVal proprietario As IWin32Window) As Boolean
            frm.Text = titolo
            frm.Tag = pagina
            For Each c As Control In frm.Controls.Find("LblDescrizione", True)
                c.Text = testo
            Next
            Return frm.ShowDialog(proprietario) = DialogResult.OK
        End Function

    End Class

End Namespace

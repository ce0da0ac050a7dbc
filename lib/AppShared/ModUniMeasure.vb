Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace AppShared

    ''' <summary>The user's units. Distances are kept in meters; UniMisDist is local units per meter.</summary>
    Public Module ModUniMeasure

        Public Const meter As Double = 1.0
        Public Const centimeter As Double = 100.0
        Public Const millimeter As Double = 1000.0
        Public Const FootInternational As Double = 1.0 / 0.3048
        Public Const FootUSA As Double = 3937.0 / 1200.0

        Public UniMisDist As Double = meter
        Public UnitDistSymb As String = "m"
        Public UnitAreaSymb As String = "mq"
        Public UnitVolumeSymb As String = "mc"
        ''' <summary>Small unit (mm, or inches for feet) per millimeter.</summary>
        Public UniMisDistMM As Double = meter
        Public UnitDistSymbMM As String = "mm"

        ''' <summary>Index of the angle unit in the units dialog.</summary>
        Public UniMisAngle As Integer

        Public UniTemp As String = "Celsius"
        Public UnitTempSimb As String = "°C"
        Public UniPress As String = "mbar"
        Public UnitPresSimb As String = "mbar"

        ''' <summary>valore (meters) in the unit of fattore (units per meter; 0 = the user's unit UniMisDist).</summary>
        Public Function ValueFromMeterToLocalUnit(ByVal valore As Double, Optional ByVal decimali As Integer = 4, Optional ByVal fattore As Double = 0) As String
            Return AppSharedCS.NumFormat.MyOutFormat(valore * If(fattore = 0, UniMisDist, fattore), decimali)
        End Function

        Public Function ValueFromMeterToLocalUnit(ByVal valore As Double, ByVal formato As String, Optional ByVal fattore As Double = 0) As String
            Return AppSharedCS.NumFormat.MyOutFormat(valore * If(fattore = 0, UniMisDist, fattore), formato)
        End Function

        Public Function AreaFromMeterToLocalUnit(ByVal valore As Double, ByVal decimali As Integer) As String
            Return AppSharedCS.NumFormat.MyOutFormat(valore * UniMisDist * UniMisDist, decimali)
        End Function

        ''' <summary>The number typed in the box, in local units, as meters.</summary>
        Public Function ValueFromLocalUnittoMeter(ByVal casella As Control) As Double
            Return Val(casella.Text.Replace(",", ".")) / UniMisDist
        End Function

        ''' <summary>
        ''' Each sep-separated part of testo ends with a number in meters (e.g. "X: 12.500 ; Y: 3.000");
        ''' that number is rewritten in local units with the given decimals. An empty sep takes the whole text.
        ''' </summary>
        Public Function StringFromMeterToLocalUnit(ByVal testo As String, ByVal decimali As Integer, ByVal sep As String) As String
            If String.IsNullOrEmpty(testo) Then Return ""
            Dim parti() As String = If(String.IsNullOrEmpty(sep), New String() {testo}, testo.Split(New String() {sep}, StringSplitOptions.None))
            For i As Integer = 0 To parti.Length - 1
                Dim m As Match = Regex.Match(parti(i), "-?\d+(\.\d+)?(?=\s*$)")
                If m.Success Then
                    Dim valore As Double = Double.Parse(m.Value, CultureInfo.InvariantCulture)
                    parti(i) = parti(i).Substring(0, m.Index) & ValueFromMeterToLocalUnit(valore, decimali) & parti(i).Substring(m.Index + m.Length)
                End If
            Next
            Return String.Join(sep, parti)
        End Function

        ''' <summary>Symbol of the distance unit with the given factor (local units per meter).</summary>
        Public Function SimboloDist(ByVal fattore As Double) As String
            Select Case fattore
                Case centimeter : Return "cm"
                Case millimeter : Return "mm"
                Case FootInternational : Return "ft"
                Case FootInternational * 12 : Return "in"
                Case FootUSA : Return "ftU"
                Case FootUSA * 12 : Return "inU"
                Case Else : Return "m"
            End Select
        End Function

        Public Sub SetTextLbl(ByVal etichetta As ToolStripItem, ByVal fattore As Double)
            etichetta.Text = SimboloDist(fattore)
        End Sub

        ''' <summary>Symbol of the temperature unit named (Celsius, Fahrenheit, Kelvin or their symbols).</summary>
        Public Sub GetMisTempLocale(ByVal unita As String, ByRef simbolo As String)
            Dim u As String = If(unita, "").Trim().TrimStart("°"c).ToUpperInvariant()
            If u.StartsWith("F") Then
                simbolo = "°F"
            ElseIf u.StartsWith("K") Then
                simbolo = "K"
            Else
                simbolo = "°C"
            End If
        End Sub

        ''' <summary>Symbol of the pressure unit: the unit's own name, mbar when none is set.</summary>
        Public Sub GetMisPressLocale(ByVal unita As String, ByRef simbolo As String)
            simbolo = If(String.IsNullOrWhiteSpace(unita), "mbar", unita.Trim())
        End Sub

    End Module

End Namespace

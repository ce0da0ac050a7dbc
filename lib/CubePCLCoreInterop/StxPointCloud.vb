' Stands in for the native point-cloud library behind CubePCLCoreInterop.StxPointCloud: reads plain
' .xyz text for real (x y z, then any further columns, separated by spaces, tabs, commas or
' semicolons, "." as decimal point; empty lines and lines starting with # are skipped). .las and
' .laz are not supported in this build.
Imports System.Globalization

Namespace CubePCLCoreInterop

    Public Class StxPointCloud

        Public Const LOAD_OK As Integer = 0
        Public Const LOAD_FORMATO_NON_SUPPORTATO As Integer = 1
        Public Const LOAD_RIGA_NON_VALIDA As Integer = 2
        Public Const LOAD_NESSUN_PUNTO As Integer = 3

        Private ReadOnly mPunti As New List(Of Double())

        Public Function LoadFromFile(ByVal fileName As String, ByVal opzioni As Integer) As Integer
            mPunti.Clear()
            If Not IO.Path.GetExtension(fileName).Equals(".xyz", StringComparison.OrdinalIgnoreCase) Then Return LOAD_FORMATO_NON_SUPPORTATO
            For Each riga As String In IO.File.ReadLines(fileName)
                riga = riga.Trim()
                If riga = "" OrElse riga.StartsWith("#") Then Continue For
                Dim campi() As String = riga.Split(New Char() {" "c, ControlChars.Tab, ","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim p(2) As Double
                For i As Integer = 0 To 2
                    If campi.Length < 3 OrElse Not Double.TryParse(campi(i), NumberStyles.Float, CultureInfo.InvariantCulture, p(i)) Then
                        mPunti.Clear()
                        Return LOAD_RIGA_NON_VALIDA
                    End If
                Next
                mPunti.Add(p)
            Next
            Return If(mPunti.Count = 0, LOAD_NESSUN_PUNTO, LOAD_OK)
        End Function

        Public Function GetNumP() As Integer
            Return mPunti.Count
        End Function

        Public Sub GetPoint_Base0(ByVal indice As Integer, ByRef x As Double, ByRef y As Double, ByRef z As Double)
            Dim p() As Double = mPunti(indice)
            x = p(0) : y = p(1) : z = p(2)
        End Sub

    End Class

End Namespace

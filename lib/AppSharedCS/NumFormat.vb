Imports System.Globalization

Namespace AppSharedCS

    ''' <summary>Number to text with a dot as decimal separator, as Val reads it back.</summary>
    Public Class NumFormat

        Public Shared Function MyOutFormat(ByVal valore As Double, ByVal decimali As Integer, Optional ByVal unita As Integer = 0) As String
            ' Fixed-point with decimali places, a negative count taken as 0, in the invariant
            ' culture. For example, 12.3456 with 2 gives "12.35". unita is not used.
            Return valore.ToString("F" & Math.Max(0, decimali).ToString(), CultureInfo.InvariantCulture)
        End Function

        Public Shared Function MyOutFormat(ByVal valore As Double, ByVal formato As String, Optional ByVal unita As Integer = 0) As String
            ' formato is any .NET numeric format string, and the invariant culture keeps the dot
            ' separator.
            Return valore.ToString(formato, CultureInfo.InvariantCulture)
        End Function

        Public Shared Function UnitlessMyOutFormat(ByVal valore As Double, ByVal formato As String, Optional ByVal unita As Integer = 0) As String
            ' unita is dropped, so the result is the same as MyOutFormat's.
            Return MyOutFormat(valore, formato)
        End Function

    End Class

End Namespace

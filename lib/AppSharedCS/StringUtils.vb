Namespace AppSharedCS

    Public Class StringUtils

        ''' <summary>Fields of the last <see cref="estrai"/> call, 0-based; the slots past the field count are empty.</summary>
        Public Shared StrEstr(255) As String

        ''' <summary>Splits s at every sep into StrEstr and returns the field count (0 for an empty string).</summary>
        Public Shared Function estrai(ByVal sep As String, ByVal s As String) As Integer
            If String.IsNullOrEmpty(s) Then
                ClearFrom(0)
                Return 0
            End If
            Dim campi() As String = If(String.IsNullOrEmpty(sep), New String() {s}, s.Split(New String() {sep}, StringSplitOptions.None))
            If StrEstr Is Nothing OrElse StrEstr.Length <= campi.Length Then ReDim StrEstr(Math.Max(255, campi.Length))
            campi.CopyTo(StrEstr, 0)
            ClearFrom(campi.Length)
            Return campi.Length
        End Function

        Private Shared Sub ClearFrom(ByVal i As Integer)
            If StrEstr Is Nothing Then ReDim StrEstr(255)
            For k As Integer = i To StrEstr.Length - 1
                StrEstr(k) = ""
            Next
        End Sub

        ''' <summary>The fields of s split at sep, or Nothing when s is empty.</summary>
        Public Shared Function SplitStrToArray(ByVal sep As String, ByVal s As String) As String()
            If String.IsNullOrEmpty(s) Then Return Nothing
            Return s.Split(New String() {sep}, StringSplitOptions.None)
        End Function

        ''' <summary>s shortened with "..." to fit maxWidth pixels in font; with PathEllipsis the file name is kept.</summary>
        Public Shared Function Compactstring(ByVal s As String, ByVal maxWidth As Integer, ByVal font As Font, ByVal flags As TextFormatFlags) As String
            If String.IsNullOrEmpty(s) OrElse TextRenderer.MeasureText(s, font).Width <= maxWidth Then Return s
            Dim coda As String = "..."
            Dim testa As String = s
            If (flags And TextFormatFlags.PathEllipsis) = TextFormatFlags.PathEllipsis Then
                Dim nome As String = IO.Path.GetFileName(s)
                testa = s.Substring(0, s.Length - nome.Length).TrimEnd("\"c, "/"c)
                coda = "...\" & nome
            End If
            For n As Integer = testa.Length - 1 To 1 Step -1
                Dim prova As String = testa.Substring(0, n) & coda
                If TextRenderer.MeasureText(prova, font).Width <= maxWidth Then Return prova
            Next
            Return coda
        End Function
    End Class

End Namespace

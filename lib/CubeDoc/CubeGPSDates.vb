Namespace CubeDoc

    ' Kept apart: these members take AppShared.DateTimeUtils.DateFormatEnum (the shared part's).
    Partial Public Class CubeGPSStation

        ''' <summary>Reads the start day: formatDateNET parses s as a .NET date; otherwise s is year, month, day split by sep.</summary>
        Public Sub SetFormattedStartDateUTC(fmt As AppShared.DateTimeUtils.DateFormatEnum, s As String, sep As Char)
            Dim d As Date
            If fmt = AppShared.DateTimeUtils.DateFormatEnum.formatDateNET Then
                If Date.TryParse(s, d) Then StartDateUTC = DateTime.SpecifyKind(d.Date, DateTimeKind.Utc) Else StartDateUTC = Nothing
            Else
                Dim p = s.Split(sep)
                If p.Length = 3 Then SetStartDateUTC(CInt(p(2)), CInt(p(1)), CInt(p(0))) Else StartDateUTC = Nothing
            End If
        End Sub

        ''' <summary>The start day as yyyy{sep}MM{sep}dd for YYYYMMDD, else in .NET's short form; "" when not valid.</summary>
        Public Function GetFormattedStartDateUTC(fmt As AppShared.DateTimeUtils.DateFormatEnum, sep As Char) As String
            If Not StartDateUTC.HasValue Then Return ""
            If fmt = AppShared.DateTimeUtils.DateFormatEnum.YYYYMMDD Then Return StartDateUTC.Value.ToString("yyyy" & sep & "MM" & sep & "dd")
            Return StartDateUTC.Value.ToShortDateString()
        End Function

    End Class

End Namespace

Namespace CubeOfficeAppCore

    ''' <summary>A string split at sep: count fields (a trailing sep gives a last empty field), also left in
    ''' StringUtils.StrEstr as StringUtils.estrai does.</summary>
    Public Class StringSplitter
        Public ReadOnly count As Integer
        Public ReadOnly Campi As String()

        Public Sub New(ByVal sep As String, ByVal s As String)
            count = AppSharedCS.StringUtils.estrai(sep, s)
            Campi = If(count = 0, New String() {}, s.Split(New String() {sep}, StringSplitOptions.None))
        End Sub
    End Class

End Namespace

Imports System.Runtime.CompilerServices

Namespace CubeOfficeAppCore

    ''' <summary>NumFormat.MyOutFormat on the number itself.</summary>
    Public Module ExtensionMethods

        ''' <summary>
        ''' Each overload passes the value and its decimal count or format string straight to
        ''' AppSharedCS.NumFormat.MyOutFormat, so every rounding and formatting rule lives there and
        ''' the result equals a direct call.
        ''' </summary>
        <Extension()> Public Function MyOutFormat(ByVal valore As Double, ByVal decimali As Integer) As String
            Return AppSharedCS.NumFormat.MyOutFormat(valore, decimali)
        End Function

        ''' <summary>
        ''' A text second argument selects this overload, so x.MyOutFormat(2) and
        ''' x.MyOutFormat("0.00") reach different NumFormat overloads.
        ''' </summary>
        <Extension()> Public Function MyOutFormat(ByVal valore As Double, ByVal formato As String) As String
            Return AppSharedCS.NumFormat.MyOutFormat(valore, formato)
        End Function

        <Extension()> Public Function MyOutFormat(ByVal valore As Single, ByVal decimali As Integer) As String
            Return AppSharedCS.NumFormat.MyOutFormat(valore, decimali)
        End Function

        <Extension()> Public Function MyOutFormat(ByVal valore As Single, ByVal formato As String) As String
            Return AppSharedCS.NumFormat.MyOutFormat(valore, formato)
        End Function

        ''' <summary>
        ''' For Short, overload resolution on NumFormat decides which of its methods receives the
        ''' value.
        ''' </summary>
        <Extension()> Public Function MyOutFormat(ByVal valore As Short, ByVal decimali As Integer) As String
            Return AppSharedCS.NumFormat.MyOutFormat(valore, decimali)
        End Function

        <Extension()> Public Function MyOutFormat(ByVal valore As Short, ByVal formato As String) As String
            Return AppSharedCS.NumFormat.MyOutFormat(valore, formato)
        End Function

    End Module

End Namespace

Namespace RefSystemDatum

    Public Class globalVariables_RefSystemDatum

        ''' <summary>Strings the program hands over at start: 0 product name, 1 project, 2 template, 3 backup extension.</summary>
        Public Class globalVariables
            Private Shared ReadOnly valori(3) As String

            Public Shared Sub setExternalStrValue(indice As Integer, valore As String)
                valori(indice) = valore
            End Sub
        End Class

    End Class

End Namespace

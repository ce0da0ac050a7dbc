Namespace LibrettoMisure

    Public Class globalVariables_LibrettiMisure

        ''' <summary>Values the program hands over at start: strings 0 product name, 1-3 extensions, 4 temporary folder; integer 0 language.</summary>
        Public Class globalVariables
            Private Shared ReadOnly stringhe(4) As String
            Private Shared ReadOnly interi(0) As Integer

            Public Shared Sub setExternalStrValue(indice As Integer, valore As String)
                stringhe(indice) = valore
            End Sub

            Public Shared Sub setExternalIntValue(indice As Integer, valore As Integer)
                interi(indice) = valore
            End Sub
        End Class

    End Class

End Namespace

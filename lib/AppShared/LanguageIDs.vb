Namespace AppShared

    Public NotInheritable Class LanguageIDs

        ' Id 0 is the national language (rito.PulsantiLibretto shows the national-only items for it).
        Public Enum LanguageID
            ita = 0
            eng = 1
            fre = 2
            por = 3
            IT_Italiano = ita
            EN_English = eng
            FR_Francais = fre
            PT_Portugues = por
        End Enum

        Public Class LanguageRec
            Public languageId As LanguageID
            Public languageName As String
        End Class

    End Class

End Namespace

' Stand-in for the LibrettoMisure library's localized-file hook, which the library's own forms use
' to find their translated files. The levelling adjustment itself is real, in lib/LibrettoMisure.
Namespace LibrettoMisure

    Public Class LocalizedFileSetter
        Public Class LocalizedFileSetter
            Inherits CubeStubs.LocalizedFileSetterBase
        End Class
    End Class

End Namespace

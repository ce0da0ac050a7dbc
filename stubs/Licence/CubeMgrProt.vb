' Stand-in for the licence protection of the manager variant (CubeMgrProt). There is no protection
' data in this build: the check always refuses.
Public Class CubeMgrProt

    Public Const PROT_RIFIUTATA As Integer = 1

    Public Shared Sub ProtInit()
    End Sub

    ' 0 would mean licensed; this stand-in never says so.
    Public Shared Function CheckProtCubeManager(ByVal fromActivation As Boolean) As Integer
        Return PROT_RIFIUTATA
    End Function

End Class

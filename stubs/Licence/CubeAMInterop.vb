' Stand-in for the licence-server interface CubeAMInterop.CubeAMImportsForCubeMgr that
' Cube_mgr_activation and frm_splash call. No server is reachable: there is no serial number, and
' every code is refused (0 is "refused" for each check).
Namespace CubeAMInterop

    Public Class CubeAMImportsForCubeMgr

        Public Shared Function abc1() As IntPtr
            Return IntPtr.Zero
        End Function

        Public Shared Function abc3(ByVal handle As IntPtr, ByVal serialNumber As String) As Integer
            Return 0
        End Function

        Public Shared Function abc4(ByVal handle As IntPtr, ByVal activationCode As String) As Integer
            Return 0
        End Function

        Public Shared Function abc9(ByVal serialBuffer As String, ByVal length As Integer) As Integer
            Return 0
        End Function

        Public Shared Function abc10(ByVal purchaseCode As String) As Integer
            Return 0
        End Function

        Public Shared Function abc11(ByVal version As UShort, ByVal purchaseCode As String, ByVal serialNumber As String,
                                     ByVal name As String, ByVal field2 As String, ByVal field3 As String,
                                     ByVal address As String, ByVal city As String, ByVal country As String,
                                     ByVal email As String, ByVal phone As String, ByVal workDir As String,
                                     ByVal workDirLength As Integer, ByVal message As String, ByVal messageLength As Integer) As Integer
            Return 0
        End Function

        Public Shared Function abc12(ByVal code As String) As Integer
            Return 0
        End Function

        Public Shared Function IsAIDTypeTimeLimited(ByVal keyType As Integer) As Boolean
            Return False
        End Function

    End Class

End Namespace

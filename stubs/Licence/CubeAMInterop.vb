' Stand-in for the licence-server interface CubeAMInterop.CubeAMImportsForCubeMgr that
' Cube_mgr_activation and frm_splash call. No server is reachable: the installation shows a fixed
' stand-in serial number (it licenses nothing), and every purchase or activation code is refused
' (0 is "refused" for each check), so no activation ever succeeds and no key is made.
Namespace CubeAMInterop

    Public Class CubeAMImportsForCubeMgr

        Public Shared Function abc1() As IntPtr
            Return IntPtr.Zero
        End Function

        Private Const SerialeSostituto As String = "STANDIN-0000-0000"

        ' 1 when the serial is the one this installation shows, so the form goes on to check its fields.
        Public Shared Function abc3(ByVal handle As IntPtr, ByVal serialNumber As String) As Integer
            Return If(serialNumber = SerialeSostituto, 1, 0)
        End Function

        Public Shared Function abc4(ByVal handle As IntPtr, ByVal activationCode As String) As Integer
            Return 0
        End Function

        Public Shared Function abc9(ByRef serialBuffer As String, ByVal length As Integer) As Integer
            serialBuffer = SerialeSostituto
            Return 1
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

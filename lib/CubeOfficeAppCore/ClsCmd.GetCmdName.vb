Namespace CubeOfficeAppCore

    Partial Public Class ClsCmd

        ' Command names are catalogue texts: the lowercase words InviaComando compares the typed input with.
        Public Shared Function GetCmdName(ByVal id As Integer) As String
            Return MsgLoaderImp.GetMsg(id)
        End Function

    End Class

End Namespace

Namespace AppShared

    ' The same catalogue under the name the command files use.
    Public Class MsgLoader
        Inherits CubeOfficeAppCore.MsgLoaderImp
    End Class

End Namespace

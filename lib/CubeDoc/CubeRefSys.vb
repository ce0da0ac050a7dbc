Namespace CubeDoc

    ''' <summary>The other spelling of CubeRefSys (rito.38).</summary>
    Public Class CubeRefSystem
        Inherits CubeRefSys
    End Class

End Namespace

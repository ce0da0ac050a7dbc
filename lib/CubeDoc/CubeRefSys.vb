Namespace CubeDoc

    ''' <summary>The other spelling of CubeRefSys (rito.PostprocessamentoStopAndGo).</summary>
    Public Class CubeRefSystem
        Inherits CubeRefSys
    End Class

End Namespace

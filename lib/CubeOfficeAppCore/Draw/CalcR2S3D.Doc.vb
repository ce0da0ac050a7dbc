Namespace CubeOfficeAppCore

    Partial Public Class CalcR2S3D

        ''' <summary>
        ''' Scaling and screen mapping ignore this field; it acts only during projection.
        ''' </summary>
        Public OrigineVista3D As CubeDoc.Types.co3d

    End Class

End Namespace

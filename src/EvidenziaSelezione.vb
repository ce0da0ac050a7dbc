''' <summary>
''' Forwards highlighting of the current selection to the 2D and 3D CAD windows held by rito. It
''' also wraps their coordinate-conversion and clipping routines in private one-line helpers.
''' Evidenzia is the working entry point, and each window draws its own highlight.
''' </summary>
Module EvidenziaSelezione

#Region " Funzioni locali generiche per formattare le grandezze "


    ''' <summary>
    ''' Converts through the 3D window's R2S3D, so rito.mCAD3DWindow must exist when this is called.
    ''' </summary>
    Private Function RealToScreenX3D(ByVal CoordX As System.Double) As System.Single
        Return rito.mCAD3DWindow.R2S3D.RealToScreenX3D(CoordX)
    End Function

    Private Function RealToScreenY3D(ByVal CoordY As System.Double) As System.Single
        Return rito.mCAD3DWindow.R2S3D.RealToScreenY3D(CoordY)

    End Function

    ''' <summary>
    ''' Both projection helpers pass all eight arguments unchanged to frm_CAD3D.
    ''' </summary>
    Private Function From3Dto2DX(ByVal dpv As Double, ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double, ByVal cpX As Double, ByVal cpY As Double, ByVal cpZ As Double) As Double
        Return frm_CAD3D.From3Dto2DX(dpv, s1, s2, c1, c2, cpX, cpY, cpZ)
    End Function

    Private Function From3Dto2DY(ByVal dpv As Double, ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double, ByVal cpX As Double, ByVal cpY As Double, ByVal cpZ As Double) As Double
        Return frm_CAD3D.From3Dto2DY(dpv, s1, s2, c1, c2, cpX, cpY, cpZ)
    End Function

    ''' <summary>
    ''' Coordinates are ByRef here, so any change rito.OutOfScreen makes through ByRef parameters
    ''' reaches the caller. OutOfScreen3D takes them ByVal, so its callers keep their original
    ''' values.
    ''' </summary>
    Private Function OutOfScreen(ByRef Xpar As Single, ByRef Ypar As Single, ByRef Xfin As Single, ByRef Yfin As Single,
                                  ByVal Clip As Boolean) As Boolean
        Return rito.OutOfScreen(Xpar, Ypar, Xfin, Yfin, Clip)
    End Function

    Private Function OutOfScreen3D(ByVal xpar As Single, ByVal Ypar As Single, ByVal Xfin As Single, ByVal Yfin As Single,
                                    ByVal Clip As Boolean) As Boolean
        Return rito.mCAD3DWindow.OutOfScreen3D(xpar, Ypar, Xfin, Yfin, Clip)
    End Function

#End Region

    ''' <summary>
    ''' Each window is checked separately. When both exist, the selection is highlighted in 2D
    ''' first, then in 3D; when neither exists, nothing happens.
    ''' </summary>
    Public Sub Evidenzia(ByVal DimFontTB As Single, ByVal CmdIS As CubeOfficeAppCore.CmdInputState.CmdInputStateHolder)

        If Not IsNothing(rito.mCAD2DWindow) Then
        rito.mCAD2DWindow.EvidenziaSelezione2D(DimFontTB, CmdIS)
        End If

        If Not IsNothing(rito.mCAD3DWindow) Then
        rito.mCAD3DWindow.EvidenziaSelezione3D(DimFontTB, CmdIS)
        End If

    End Sub


    Friend Sub obsolete_EvidenziaSelezione2D(ByVal R2S As CubeOfficeAppCore.CalcR2S2D,
                                              ByVal LayoutFin As Short, ByVal DimFontTB As Single, ByVal CmdIS As CubeOfficeAppCore.CmdInputState.CmdInputStateHolder)
    End Sub


    Private Sub obsolete_EvidenziaSelezione3D(ByVal R2S As CubeOfficeAppCore.CalcR2S2D,
                                               ByVal LayoutFin As Short, ByVal GB As CubeOfficeAppCore.GraphicBuffers3D, ByVal DimFontTB As Single, ByVal CmdIS As CubeOfficeAppCore.CmdInputState.CmdInputStateHolder)
    End Sub


End Module

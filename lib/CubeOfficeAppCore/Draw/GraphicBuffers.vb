Namespace CubeOfficeAppCore

    ''' <summary>Back buffers of the plan view: the drawing and a temporary copy for the rubber bands.</summary>
    Public Class GraphicBuffers2D
        Implements IDisposable

        ''' <summary>
        ''' The finished plan drawing. BufferGraphicPianta draws into it, and Init2D replaces both
        ''' together.
        ''' </summary>
        Public BufferBitmapPianta As Bitmap
        Public BufferGraphicPianta As ExtendedGraphics
        ''' <summary>
        ''' A second bitmap with the same size, back colour and quality as the plan bitmap, so one
        ''' can be copied onto the other pixel for pixel.
        ''' </summary>
        Public BufferBitmapTemp As Bitmap
        Public BufferGraphicTemp As ExtendedGraphics
        Public BkColor2D As Color

        Public Sub Init2D(ByVal width As Integer, ByVal height As Integer, ByVal backColor As Color, ByVal g As Graphics,
                          ByVal gdiQual As Short, ByVal rasterQuality As Integer)
            ' Disposing first releases the previous bitmaps and graphics, so Init2D can be called
            ' again (for example with a new panel size) without the old ones being left
            ' undisposed.
            Dispose()
            BkColor2D = backColor
            ' The 2D buffers reuse the 3D class's shared builder, so both views create their
            ' bitmaps the same way.
            GraphicBuffers3D.CreaBuffer(width, height, backColor, g, gdiQual, rasterQuality, BufferBitmapPianta, BufferGraphicPianta)
            GraphicBuffers3D.CreaBuffer(width, height, backColor, g, gdiQual, rasterQuality, BufferBitmapTemp, BufferGraphicTemp)
        End Sub

        ''' <summary>
        ''' Each graphics object is disposed before the bitmap it draws on, and every field is set
        ''' to Nothing so a second Dispose, or the Dispose inside Init2D, does nothing more.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If BufferGraphicPianta IsNot Nothing Then BufferGraphicPianta.Dispose() : BufferGraphicPianta = Nothing
            If BufferGraphicTemp IsNot Nothing Then BufferGraphicTemp.Dispose() : BufferGraphicTemp = Nothing
            If BufferBitmapPianta IsNot Nothing Then BufferBitmapPianta.Dispose() : BufferBitmapPianta = Nothing
            If BufferBitmapTemp IsNot Nothing Then BufferBitmapTemp.Dispose() : BufferBitmapTemp = Nothing
        End Sub

    End Class

    ''' <summary>Back buffers of the 3D view.</summary>
    Public Class GraphicBuffers3D
        Implements IDisposable

        Public BufferBitmap3D As Bitmap
        Public BufferGraphic3D As ExtendedGraphics
        Public BufferBitmapTemp As Bitmap
        Public BufferGraphicTemp As ExtendedGraphics
        Public BkColor3D As Color

        Public Sub Init3D(ByVal width As Integer, ByVal height As Integer, ByVal backColor As Color, ByVal g As Graphics,
                          ByVal gdiQual As Short, ByVal rasterQuality As Integer)
            Dispose()
            BkColor3D = backColor
            CreaBuffer(width, height, backColor, g, gdiQual, rasterQuality, BufferBitmap3D, BufferGraphic3D)
            CreaBuffer(width, height, backColor, g, gdiQual, rasterQuality, BufferBitmapTemp, BufferGraphicTemp)
        End Sub

        ''' <summary>
        ''' Fills the two ByRef outputs with a new bitmap and a graphics object that draws into it.
        ''' A gdiQual of zero or less leaves the default smoothing, and any positive value turns on
        ''' antialiasing.
        ''' </summary>
        Friend Shared Sub CreaBuffer(ByVal width As Integer, ByVal height As Integer, ByVal backColor As Color, ByVal g As Graphics,
                                     ByVal gdiQual As Short, ByVal rasterQuality As Integer, ByRef bmp As Bitmap, ByRef eg As ExtendedGraphics)
            ' Sizes are clamped to at least 1 because Bitmap rejects zero, so a 0x0 panel gets a
            ' 1x1 buffer. When g is given, the bitmap takes that Graphics' resolution.
            bmp = If(g Is Nothing, New Bitmap(Math.Max(width, 1), Math.Max(height, 1)), New Bitmap(Math.Max(width, 1), Math.Max(height, 1), g))
            eg = ExtendedGraphics.FromImage(bmp, ExtendedGraphics.RenderModes.MODE2D, rasterQuality)
            If gdiQual > 0 Then eg.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' Starts the buffer filled with the view's back colour, so a fresh buffer shows an
            ' empty view.
            eg.Clear(backColor)
        End Sub

        ''' <summary>
        ''' Same order as the 2D class: graphics first, then their bitmaps, each field cleared so
        ''' repeated calls are harmless.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If BufferGraphic3D IsNot Nothing Then BufferGraphic3D.Dispose() : BufferGraphic3D = Nothing
            If BufferGraphicTemp IsNot Nothing Then BufferGraphicTemp.Dispose() : BufferGraphicTemp = Nothing
            If BufferBitmap3D IsNot Nothing Then BufferBitmap3D.Dispose() : BufferBitmap3D = Nothing
            If BufferBitmapTemp IsNot Nothing Then BufferBitmapTemp.Dispose() : BufferBitmapTemp = Nothing
        End Sub

    End Class

End Namespace

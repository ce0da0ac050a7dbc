Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace CubeOfficeAppCore

    ''' <summary>The drawing surface of the views: a System.Drawing.Graphics with the calls the renderers make.</summary>
    Public Class ExtendedGraphics
        Implements IDisposable

        ''' <summary>
        ''' MODE3D turns on high-speed smoothing in FromImage; MODE2D leaves the Graphics defaults
        ''' as they are.
        ''' </summary>
        Public Enum RenderModes
            MODE2D = 0
            MODE3D = 1
        End Enum

        ''' <summary>
        ''' The wrapped Graphics, for any call this class does not pass through.
        ''' </summary>
        Public ReadOnly Property Graphics As Graphics

        ''' <summary>
        ''' The wrapper takes ownership: Dispose disposes g, so do not wrap a Graphics the caller
        ''' still needs after the wrapper is disposed.
        ''' </summary>
        Public Sub New(ByVal g As Graphics)
            Graphics = g
        End Sub

        ''' <summary>A surface on a bitmap; rasterQuality 0 nearest pixel, 1 bilinear, 2 or more bicubic.</summary>
        Public Shared Function FromImage(ByVal img As Image, ByVal mode As RenderModes, ByVal rasterQuality As Integer) As ExtendedGraphics
            Dim g As Graphics = System.Drawing.Graphics.FromImage(img)
            ' Interpolation affects only how DrawImage scales bitmaps, such as rasters.
            Select Case rasterQuality
                Case Is <= 0 : g.InterpolationMode = InterpolationMode.NearestNeighbor
                Case 1 : g.InterpolationMode = InterpolationMode.Bilinear
                Case Else : g.InterpolationMode = InterpolationMode.HighQualityBicubic
            End Select
            ' HighSpeed turns anti-aliasing off for the 3D view's lines and fills.
            If mode = RenderModes.MODE3D Then g.SmoothingMode = SmoothingMode.HighSpeed
            Return New ExtendedGraphics(g)
        End Function

        Public Sub Clear(ByVal c As Color)
            Graphics.Clear(c)
        End Sub

        Public Sub SetClipRegion(ByVal r As Region)
            ' Passing Nothing removes clipping altogether.
            If r Is Nothing Then Graphics.ResetClip() Else Graphics.Clip = r
        End Sub

        Public Sub TranslateTransform(ByVal dx As Single, ByVal dy As Single)
            ' Each transform call is prepended, so it acts on coordinates before the transforms
            ' already set; ResetTransform goes back to the identity.
            Graphics.TranslateTransform(dx, dy)
        End Sub
        Public Sub RotateTransform(ByVal angle As Single)
            ' The angle is in degrees, clockwise on the y-down surface, about the current origin.
            Graphics.RotateTransform(angle)
        End Sub
        Public Sub ResetTransform()
            Graphics.ResetTransform()
        End Sub

        Public Function MeasureString(ByVal s As String, ByVal f As Font) As SizeF
            Return Graphics.MeasureString(s, f)
        End Function
        ''' <summary>
        ''' The text wraps at width pixels.
        ''' </summary>
        Public Function MeasureString(ByVal s As String, ByVal f As Font, ByVal width As Integer) As SizeF
            Return Graphics.MeasureString(s, f, width)
        End Function
        Public Function MeasureString(ByVal s As String, ByVal f As Font, ByVal width As Integer, ByVal fmt As StringFormat) As SizeF
            Return Graphics.MeasureString(s, f, width, fmt)
        End Function
        ''' <summary>
        ''' Measured as laid out from origin with fmt, with no wrapping width.
        ''' </summary>
        Public Function MeasureString(ByVal s As String, ByVal f As Font, ByVal origin As PointF, ByVal fmt As StringFormat) As SizeF
            Return Graphics.MeasureString(s, f, origin, fmt)
        End Function

        ''' <summary>
        ''' (x,y) is the top-left corner of the text layout.
        ''' </summary>
        Public Sub DrawString(ByVal s As String, ByVal f As Font, ByVal b As Brush, ByVal x As Single, ByVal y As Single)
            Graphics.DrawString(s, f, b, x, y)
        End Sub
        Public Sub DrawString(ByVal s As String, ByVal f As Font, ByVal b As Brush, ByVal x As Single, ByVal y As Single, ByVal fmt As StringFormat)
            Graphics.DrawString(s, f, b, x, y, fmt)
        End Sub
        Public Sub DrawString(ByVal s As String, ByVal f As Font, ByVal b As Brush, ByVal p As PointF)
            Graphics.DrawString(s, f, b, p)
        End Sub
        Public Sub DrawString(ByVal s As String, ByVal f As Font, ByVal b As Brush, ByVal p As PointF, ByVal fmt As StringFormat)
            Graphics.DrawString(s, f, b, p, fmt)
        End Sub
        ''' <summary>
        ''' The text wraps within r and is cut off at its edges.
        ''' </summary>
        Public Sub DrawString(ByVal s As String, ByVal f As Font, ByVal b As Brush, ByVal r As RectangleF)
            Graphics.DrawString(s, f, b, r)
        End Sub
        Public Sub DrawString(ByVal s As String, ByVal f As Font, ByVal b As Brush, ByVal r As RectangleF, ByVal fmt As StringFormat)
            Graphics.DrawString(s, f, b, r, fmt)
        End Sub

        Public Sub DrawLine(ByVal p As Pen, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            Graphics.DrawLine(p, x1, y1, x2, y2)
        End Sub
        Public Sub DrawLine(ByVal p As Pen, ByVal a As PointF, ByVal b As PointF)
            Graphics.DrawLine(p, a, b)
        End Sub
        Public Sub DrawLine(ByVal p As Pen, ByVal a As Point, ByVal b As Point)
            Graphics.DrawLine(p, a, b)
        End Sub
        ''' <summary>
        ''' Joins consecutive points; the line is not closed unless the last point repeats the
        ''' first.
        ''' </summary>
        Public Sub DrawLines(ByVal p As Pen, ByVal pts() As PointF)
            Graphics.DrawLines(p, pts)
        End Sub
        Public Sub DrawLines(ByVal p As Pen, ByVal pts() As Point)
            Graphics.DrawLines(p, pts)
        End Sub

        ''' <summary>
        ''' Closes the outline back to the first point.
        ''' </summary>
        Public Sub DrawPolygon(ByVal p As Pen, ByVal pts() As PointF)
            Graphics.DrawPolygon(p, pts)
        End Sub
        Public Sub DrawPolygon(ByVal p As Pen, ByVal pts() As Point)
            Graphics.DrawPolygon(p, pts)
        End Sub
        Public Sub FillPolygon(ByVal b As Brush, ByVal pts() As PointF)
            Graphics.FillPolygon(b, pts)
        End Sub
        Public Sub FillPolygon(ByVal b As Brush, ByVal pts() As Point)
            Graphics.FillPolygon(b, pts)
        End Sub
        ''' <summary>
        ''' FillMode decides what is inside a self-crossing polygon: Alternate counts crossings,
        ''' Winding uses the winding number.
        ''' </summary>
        Public Sub FillPolygon(ByVal b As Brush, ByVal pts() As PointF, ByVal mode As FillMode)
            Graphics.FillPolygon(b, pts, mode)
        End Sub
        Public Sub FillPolygon(ByVal b As Brush, ByVal pts() As Point, ByVal mode As FillMode)
            Graphics.FillPolygon(b, pts, mode)
        End Sub

        Public Sub DrawRectangle(ByVal p As Pen, ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single)
            Graphics.DrawRectangle(p, x, y, w, h)
        End Sub
        Public Sub DrawRectangle(ByVal p As Pen, ByVal r As Rectangle)
            Graphics.DrawRectangle(p, r)
        End Sub
        Public Sub FillRectangle(ByVal b As Brush, ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single)
            Graphics.FillRectangle(b, x, y, w, h)
        End Sub
        Public Sub FillRectangle(ByVal b As Brush, ByVal r As Rectangle)
            Graphics.FillRectangle(b, r)
        End Sub
        Public Sub FillRectangle(ByVal b As Brush, ByVal r As RectangleF)
            Graphics.FillRectangle(b, r)
        End Sub

        ''' <summary>
        ''' The ellipse is inscribed in the given rectangle.
        ''' </summary>
        Public Sub DrawEllipse(ByVal p As Pen, ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single)
            Graphics.DrawEllipse(p, x, y, w, h)
        End Sub
        Public Sub DrawEllipse(ByVal p As Pen, ByVal r As Rectangle)
            Graphics.DrawEllipse(p, r)
        End Sub
        Public Sub DrawEllipse(ByVal p As Pen, ByVal r As RectangleF)
            Graphics.DrawEllipse(p, r)
        End Sub
        Public Sub FillEllipse(ByVal b As Brush, ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single)
            Graphics.FillEllipse(b, x, y, w, h)
        End Sub
        Public Sub FillEllipse(ByVal b As Brush, ByVal r As Rectangle)
            Graphics.FillEllipse(b, r)
        End Sub
        Public Sub FillEllipse(ByVal b As Brush, ByVal r As RectangleF)
            Graphics.FillEllipse(b, r)
        End Sub

        ''' <summary>
        ''' Angles are in degrees, clockwise from the +x axis of the bounding ellipse.
        ''' </summary>
        Public Sub DrawArc(ByVal p As Pen, ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Graphics.DrawArc(p, x, y, w, h, startAngle, sweepAngle)
        End Sub
        Public Sub DrawArc(ByVal p As Pen, ByVal r As Rectangle, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Graphics.DrawArc(p, r, startAngle, sweepAngle)
        End Sub
        Public Sub DrawArc(ByVal p As Pen, ByVal r As RectangleF, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Graphics.DrawArc(p, r, startAngle, sweepAngle)
        End Sub
        ''' <summary>
        ''' The same arc, filled as a wedge to the centre.
        ''' </summary>
        Public Sub FillPie(ByVal b As Brush, ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Graphics.FillPie(b, x, y, w, h, startAngle, sweepAngle)
        End Sub
        Public Sub FillPie(ByVal b As Brush, ByVal r As Rectangle, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Graphics.FillPie(b, r, startAngle, sweepAngle)
        End Sub

        ''' <summary>
        ''' A cardinal spline through the points; the default tension is 0.5, and 0 gives straight
        ''' segments.
        ''' </summary>
        Public Sub DrawCurve(ByVal p As Pen, ByVal pts() As PointF)
            Graphics.DrawCurve(p, pts)
        End Sub
        Public Sub DrawCurve(ByVal p As Pen, ByVal pts() As Point)
            Graphics.DrawCurve(p, pts)
        End Sub
        Public Sub DrawCurve(ByVal p As Pen, ByVal pts() As PointF, ByVal tension As Single)
            Graphics.DrawCurve(p, pts, tension)
        End Sub
        Public Sub DrawCurve(ByVal p As Pen, ByVal pts() As Point, ByVal tension As Single)
            Graphics.DrawCurve(p, pts, tension)
        End Sub
        ''' <summary>
        ''' A closed spline that joins the last point back to the first.
        ''' </summary>
        Public Sub DrawClosedCurve(ByVal p As Pen, ByVal pts() As PointF, ByVal tension As Single, ByVal mode As FillMode)
            Graphics.DrawClosedCurve(p, pts, tension, mode)
        End Sub
        Public Sub DrawClosedCurve(ByVal p As Pen, ByVal pts() As Point, ByVal tension As Single, ByVal mode As FillMode)
            Graphics.DrawClosedCurve(p, pts, tension, mode)
        End Sub
        Public Sub DrawClosedCurve(ByVal p As Pen, ByVal pts() As PointF)
            Graphics.DrawClosedCurve(p, pts)
        End Sub
        Public Sub DrawClosedCurve(ByVal p As Pen, ByVal pts() As Point)
            Graphics.DrawClosedCurve(p, pts)
        End Sub

        Public Sub DrawPath(ByVal p As Pen, ByVal path As GraphicsPath)
            Graphics.DrawPath(p, path)
        End Sub
        Public Sub FillPath(ByVal b As Brush, ByVal path As GraphicsPath)
            Graphics.FillPath(b, path)
        End Sub

        ''' <summary>
        ''' The drawn size follows the image's resolution as well as its pixel count.
        ''' </summary>
        Public Sub DrawImage(ByVal img As Image, ByVal x As Single, ByVal y As Single)
            Graphics.DrawImage(img, x, y)
        End Sub
        ''' <summary>
        ''' Scaled to w by h.
        ''' </summary>
        Public Sub DrawImage(ByVal img As Image, ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single)
            Graphics.DrawImage(img, x, y, w, h)
        End Sub
        Public Sub DrawImage(ByVal img As Image, ByVal r As Rectangle)
            Graphics.DrawImage(img, r)
        End Sub
        Public Sub DrawImage(ByVal img As Image, ByVal r As RectangleF)
            Graphics.DrawImage(img, r)
        End Sub
        ''' <summary>
        ''' Only the source rectangle srcX, srcY, srcW, srcH, in the given unit, is drawn into dest.
        ''' </summary>
        Public Sub DrawImage(ByVal img As Image, ByVal dest As Rectangle, ByVal srcX As Single, ByVal srcY As Single, ByVal srcW As Single, ByVal srcH As Single, ByVal unit As GraphicsUnit)
            Graphics.DrawImage(img, dest, srcX, srcY, srcW, srcH, unit)
        End Sub
        Public Sub DrawImage(ByVal img As Image, ByVal dest As Rectangle, ByVal srcX As Single, ByVal srcY As Single, ByVal srcW As Single, ByVal srcH As Single, ByVal unit As GraphicsUnit, ByVal attr As ImageAttributes)
            Graphics.DrawImage(img, dest, srcX, srcY, srcW, srcH, unit, attr)
        End Sub
        Public Sub DrawImage(ByVal img As Image, ByVal dest As Rectangle, ByVal src As Rectangle, ByVal unit As GraphicsUnit)
            Graphics.DrawImage(img, dest, src, unit)
        End Sub
        Public Sub DrawImage(ByVal img As Image, ByVal dest As RectangleF, ByVal src As RectangleF, ByVal unit As GraphicsUnit)
            Graphics.DrawImage(img, dest, src, unit)
        End Sub
        ''' <summary>
        ''' The three destination points are the upper-left, upper-right and lower-left corners of a
        ''' parallelogram; the fourth corner follows from them, so the image is mapped affinely.
        ''' </summary>
        Public Sub DrawImage(ByVal img As Image, ByVal dest() As Point, ByVal src As Rectangle, ByVal unit As GraphicsUnit)
            Graphics.DrawImage(img, dest, src, unit)
        End Sub
        Public Sub DrawImage(ByVal img As Image, ByVal dest() As Point, ByVal src As Rectangle, ByVal unit As GraphicsUnit, ByVal attr As ImageAttributes)
            Graphics.DrawImage(img, dest, src, unit, attr)
        End Sub
        Public Sub DrawImage(ByVal img As Image, ByVal dest() As PointF, ByVal src As RectangleF, ByVal unit As GraphicsUnit)
            Graphics.DrawImage(img, dest, src, unit)
        End Sub
        Public Sub DrawImage(ByVal img As Image, ByVal dest() As PointF, ByVal src As RectangleF, ByVal unit As GraphicsUnit, ByVal attr As ImageAttributes)
            Graphics.DrawImage(img, dest, src, unit, attr)
        End Sub

        ''' <summary>
        ''' After this the wrapper must not be used again, since its Graphics is gone.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Graphics.Dispose()
        End Sub

    End Class

End Namespace

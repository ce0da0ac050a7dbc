Imports System.Drawing
Imports CubeOfficeAppCore
Imports Xunit

Namespace Draw
    Public Class DrawTests

        Private Shared Function VistaTutto() As CalcR2S2D
            Dim r As New CalcR2S2D
            r.SetDwgRealBounds(0, 0, 100, 100)
            ' 100 units into 110 pixels: scale 1 pixel per unit with a 5-pixel margin on each
            ' side.
            r.FattoreScalaPixel(110, 110, False)
            Return r
        End Function

        <Fact>
        Public Sub ZoomAllFitsTheDrawingWithAMarginAndMapsBack()
            Dim r = VistaTutto()
            Assert.Equal(1.0, r.FattScreen, 9)
            Assert.Equal(5.0F, r.RealToScreenX(0))
            ' Screen y grows downward, so real y 0 maps to row 105 and y 100 to row 5.
            Assert.Equal(105.0F, r.RealToScreenY(0))
            Assert.Equal(5.0F, r.RealToScreenY(100))
            Assert.Equal(100.0, r.ScreenToRealX(105), 6)
            Assert.Equal(0.0, r.ScreenToRealY(105), 6)
        End Sub

        <Fact>
        Public Sub KeepingTheViewportDoesNotDriftOnRepeatedCalls()
            Dim r = VistaTutto()
            ' Recomputing while keeping the viewport must give the same scale and the same left
            ' edge, -5, however often it runs.
            r.FattoreScalaPixel(True)
            r.FattoreScalaPixel(True)
            Assert.Equal(1.0, r.FattScreen, 9)
            Assert.Equal(-5.0, r.vwpMinX, 9)
        End Sub

        <Fact>
        Public Sub View3DWindowWidensToThePanel()
            Dim r As New CalcR2S3D
            r.SetRealBounds(-10, -10, 10, 10)
            ' Scale follows the tighter side: 100 pixels / 20 units = 5; at that scale the
            ' 200-pixel width covers 40 units, so the window widens to -20..20 around the centre.
            r.FattoreScalaPixel(200, 100)
            Assert.Equal(5.0, r.FattScreen3D, 9)
            ' Real x 0, the centre, lands at pixel 100, and row 50 maps back to real y 0.
            Assert.Equal(100.0F, r.RealToScreenX3D(0))
            Assert.Equal(0.0, r.ScreenToRealY3D(50), 9)
            Assert.Equal(-20.0, r.MinX3D, 9)
        End Sub

        <Fact>
        Public Sub AzimuthIsClockwiseFromNorthAndDirectionClockwiseFromEast()
            Dim az As Double
            ' Azimuth from (dx,dy): east (1,0) is π/2 and west is 3π/2, measured clockwise from
            ' north.
            ThpCAD.Azimut(1, 0, az)
            Assert.Equal(Math.PI / 2, az, 9)
            ThpCAD.Azimut(-1, 0, az)
            Assert.Equal(3 * Math.PI / 2, az, 9)
            ThpCAD.Azimut(0, 1, az)
            ' AzimutToDirez turns north, azimuth 0, into 3π/2 clockwise from east; southeast,
            ' azimuth 3π/4, becomes π/4.
            ThpCAD.AzimutToDirez(az)
            Assert.Equal(3 * Math.PI / 2, az, 9)
            ThpCAD.Azimut(1, -1, az)
            ThpCAD.AzimutToDirez(az)
            Assert.Equal(Math.PI / 4, az, 9)
        End Sub

        <Fact>
        Public Sub LinesMeetBeyondTheSegmentsButSegmentsDoNot()
            Dim x, y As Double
            ' The line through (0,0),(1,0) meets x = 2 at (2,0), past the end of the first
            ' segment.
            Assert.True(ThpCAD.intersection(0, 0, 1, 0, 2, -1, 2, 1, x, y))
            Assert.Equal(2.0, x, 9)
            Assert.Equal(0.0, y, 9)
            ' real_intersection needs the point on both segments, so it fails here and passes once
            ' the first segment reaches x = 4.
            Assert.False(ThpCAD.real_intersection(0, 0, 1, 0, 2, -1, 2, 1, x, y))
            Assert.True(ThpCAD.real_intersection(0, 0, 4, 0, 2, -1, 2, 1, x, y))
            ' Parallel lines y = 0 and y = 1 have no intersection.
            Assert.False(ThpCAD.intersection(0, 0, 1, 0, 0, 1, 1, 1, x, y))
        End Sub

        <Fact>
        Public Sub CircleThroughThreePointsAndNoneForAlignedOnes()
            Dim f As New ThpCAD, cx, cy, r As Double
            ' (0,0),(2,0),(0,2) lie on the circle centred (1,1) with radius √2; collinear points
            ' give False.
            Assert.True(f.CerchioPer3Pti(0, 0, 2, 0, 0, 2, cx, cy, r))
            Assert.Equal(1.0, cx, 9)
            Assert.Equal(1.0, cy, 9)
            Assert.Equal(Math.Sqrt(2), r, 9)
            Assert.False(f.CerchioPer3Pti(0, 0, 1, 1, 2, 2, cx, cy, r))
        End Sub

        <Fact>
        Public Sub SegmentLeavingTheCircleReportsMinusOne()
            Dim f As New ThpCAD, xa, ya, xb, yb As Double
            ' The segment from the centre to (5,0) leaves the radius-2 circle at (2,0): the result
            ' is -1 with the exit in xb; a segment ending inside at (1,0) gives 0.
            Assert.Equal(-1, f.RealIntersectionLineCircle(0, 0, 5, 0, 0, 0, 2, xa, ya, xb, yb))
            Assert.Equal(2.0, xb, 9)
            Assert.Equal(0, f.RealIntersectionLineCircle(0, 0, 1, 0, 0, 0, 2, xa, ya, xb, yb))
        End Sub

        <Fact>
        Public Sub ClippingCutsToTheWindowAndDropsOutsideSegments()
            Dim c As New CubeNativeUtils.Clipper2D
            c.SetClipBounds(0, 0, 100, 100)
            Dim x1 As Single = -50, y1 As Single = 50, x2 As Single = 150, y2 As Single = 20
            ' The endpoints are overwritten in place; slope -30/200 = -0.15 gives y = 50 - 0.15 x
            ' 50 = 42.5 at x = 0 and 50 - 0.15 x 150 = 27.5 at x = 100.
            Assert.True(c.ClipLine(x1, y1, x2, y2))
            Assert.Equal(0.0F, x1)
            Assert.Equal(42.5F, y1)
            Assert.Equal(100.0F, x2)
            Assert.Equal(27.5F, y2)
            ' The first segment stays left of x = 0; the second lies on x + y = -5, which misses
            ' the window although its extent overlaps it.
            Assert.False(c.IsLineVisible(-10, -10, -5, 200))
            Assert.False(c.IsLineVisible(-10, 5, 5, -10))
        End Sub

        <Fact>
        Public Sub BufferShowsALineDrawnThroughTheTransform()
            Dim r = VistaTutto()
            Using buf As New GraphicBuffers2D
                buf.Init2D(110, 110, Color.White, Nothing, 0, 0)
                ' The line at real y = 50 goes through the transform onto row 55; row 20 is left
                ' white.
                buf.BufferGraphicPianta.DrawLine(Pens.Black, r.RealToScreenX(0), r.RealToScreenY(50), r.RealToScreenX(100), r.RealToScreenY(50))
                Assert.Equal(Color.Black.ToArgb(), buf.BufferBitmapPianta.GetPixel(55, 55).ToArgb())
                Assert.Equal(Color.White.ToArgb(), buf.BufferBitmapPianta.GetPixel(55, 20).ToArgb())
                Assert.Equal(Color.White.ToArgb(), buf.BkColor2D.ToArgb())
            End Using
        End Sub

    End Class
End Namespace

Namespace CubeDoc.Types

    Public Structure co2d
        Public x As Double
        Public y As Double

        Public Sub New(x As Double, y As Double)
            Me.x = x
            Me.y = y
        End Sub
    End Structure

    Public Structure co3d
        Public x As Double
        Public y As Double
        Public z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.x = x
            Me.y = y
            Me.z = z
        End Sub

        ''' <summary>
        ''' Sets the three coordinates and returns the structure's value, so calls can be chained;
        ''' co3d is a value type, so the result is a copy, and calling this on a temporary copy
        ''' leaves the original unchanged.
        ''' </summary>
        Public Function setxyz(x As Double, y As Double, z As Double) As co3d
            Me.x = x
            Me.y = y
            Me.z = z
            Return Me
        End Function

        Public Function as_co2d() As co2d
            Return New co2d(x, y)
        End Function

        ''' <summary>
        ''' False when x or y is NaN or infinite; z is not checked, so a point with an unknown
        ''' height still passes.
        ''' </summary>
        Public Function IsValidXY() As Boolean
            Return Not (Double.IsNaN(x) OrElse Double.IsNaN(y) OrElse Double.IsInfinity(x) OrElse Double.IsInfinity(y))
        End Function

        Public Function IsValid() As Boolean
            Return IsValidXY() AndAlso Not (Double.IsNaN(z) OrElse Double.IsInfinity(z))
        End Function

        Public Function Dist2D(p As co3d) As Double
            Return Math.Sqrt((p.x - x) ^ 2 + (p.y - y) ^ 2)
        End Function

        ''' <summary>
        ''' The same as Dist2D without the square root, which is enough to compare distances: from
        ''' (0,0) to (3,4) it gives 25 where Dist2D gives 5.
        ''' </summary>
        Public Function Dist2DSquared(p As co3d) As Double
            Return (p.x - x) ^ 2 + (p.y - y) ^ 2
        End Function

        Public Function Dist3D(p As co3d) As Double
            Return Math.Sqrt((p.x - x) ^ 2 + (p.y - y) ^ 2 + (p.z - z) ^ 2)
        End Function
    End Structure

    ''' <summary>Geographic coordinates: latitude and longitude in degrees, ellipsoidal height.</summary>
    Public Structure co3g
        Public Lat As Double
        Public Lon As Double
        Public Alt As Double

        Public Sub SetAllNaNs()
            Lat = Double.NaN : Lon = Double.NaN : Alt = Double.NaN
        End Sub
    End Structure

    ''' <summary>Bounding box. A NaN bound means empty: Add ignores NaN values.</summary>
    Public Structure coRect2d
        Public min As co2d
        Public max As co2d

        ''' <summary>
        ''' The empty box that Add grows from: with NaN bounds, the first point added becomes both
        ''' min and max, because MinN and MaxN return the other value when one side is NaN.
        ''' </summary>
        Public Sub SetAllNaNs()
            min = New co2d(Double.NaN, Double.NaN)
            max = min
        End Sub

        ''' <summary>
        ''' Each axis is updated on its own: from an empty box, Add(2, 5) gives min = max = (2, 5),
        ''' then Add(-1, NaN) moves min.x to -1 and leaves y as it was.
        ''' </summary>
        Public Sub Add(x As Double, y As Double)
            min.x = MinN(min.x, x) : max.x = MaxN(max.x, x)
            min.y = MinN(min.y, y) : max.y = MaxN(max.y, y)
        End Sub

        Public Sub Add(p As co2d)
            Add(p.x, p.y)
        End Sub

        Public Sub Add(r As coRect2d)
            Add(r.min) : Add(r.max)
        End Sub

        ''' <summary>
        ''' A NaN on either side is ignored; when both are NaN the result stays NaN.
        ''' </summary>
        Friend Shared Function MinN(a As Double, b As Double) As Double
            If Double.IsNaN(b) Then Return a
            If Double.IsNaN(a) Then Return b
            Return Math.Min(a, b)
        End Function

        Friend Shared Function MaxN(a As Double, b As Double) As Double
            If Double.IsNaN(b) Then Return a
            If Double.IsNaN(a) Then Return b
            Return Math.Max(a, b)
        End Function
    End Structure

    Public Structure coRect3d
        Public min As co3d
        Public max As co3d

        Public Sub SetAllNaNs()
            min = New co3d(Double.NaN, Double.NaN, Double.NaN)
            max = min
        End Sub

        Public Sub Add(x As Double, y As Double, z As Double)
            min.x = coRect2d.MinN(min.x, x) : max.x = coRect2d.MaxN(max.x, x)
            min.y = coRect2d.MinN(min.y, y) : max.y = coRect2d.MaxN(max.y, y)
            min.z = coRect2d.MinN(min.z, z) : max.z = coRect2d.MaxN(max.z, z)
        End Sub

        Public Sub Add(p As co3d)
            Add(p.x, p.y, p.z)
        End Sub

        ''' <summary>
        ''' Both corners of r are added, so an empty r changes nothing.
        ''' </summary>
        Public Sub Add(r As coRect3d)
            Add(r.min) : Add(r.max)
        End Sub

        ''' <summary>
        ''' For an empty box every component is NaN.
        ''' </summary>
        Public Function GetSize() As co3d
            Return New co3d(max.x - min.x, max.y - min.y, max.z - min.z)
        End Function

        ''' <summary>
        ''' The z bounds are dropped.
        ''' </summary>
        Public Function as_coRect2D() As coRect2d
            Dim r As coRect2d
            r.min = min.as_co2d()
            r.max = max.as_co2d()
            Return r
        End Function

        ''' <summary>The 8 corners: bit 0 of the index picks x, bit 1 y, bit 2 z (0 = min, 1 = max).</summary>
        Public Function GetBoxVertices() As co3d()
            Dim v(7) As co3d
            For i = 0 To 7
                ' Index 5, binary 101, gives (max.x, min.y, max.z); index 0 is min and index 7 is
                ' max.
                v(i) = New co3d(If((i And 1) = 0, min.x, max.x), If((i And 2) = 0, min.y, max.y), If((i And 4) = 0, min.z, max.z))
            Next
            Return v
        End Function
    End Structure

    ''' <summary>A triangle of the 3D view, sorted by DistBaric for painting.</summary>
    Public Structure Tri3D
        Public v1 As co3d
        Public v2 As co3d
        Public v3 As co3d
        Public FillColor As Single
        Public idBorderColor As Integer
        Public Sel As Boolean
        Public DistBaric As Single
    End Structure

End Namespace

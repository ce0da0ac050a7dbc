Imports System.Math

Namespace CubeOfficeAppCore

    ''' <summary>Plane geometry of the CAD: azimuths (radians, clockwise from +Y), intersections, projections.</summary>
    Partial Public Class ThpCAD

        Public Const PaiG As Double = Math.PI
        ''' <summary>
        ''' Threshold for a near-zero determinant (parallel or degenerate lines) and the slack on
        ''' segment parameters in real_intersection.
        ''' </summary>
        Private Const Toll As Double = 0.000000001

        ''' <summary>
        ''' Atan2 gets (dx, dy) in swapped order, so the angle runs from +Y towards +X, that is
        ''' clockwise: (1,0) gives PI/2, (0,-1) gives PI, and (-1,0) gives -PI/2, lifted to 3PI/2. A
        ''' zero vector gives 0.
        ''' </summary>
        Public Shared Sub Azimut(ByVal dx As Double, ByVal dy As Double, ByRef az As Double)
            If dx = 0 AndAlso dy = 0 Then
                az = 0
                Return
            End If
            az = Atan2(dx, dy)
            If az < 0 Then az += 2 * PI
        End Sub

        ''' <summary>
        ''' Azimuth (clockwise from +Y) to direction: clockwise from +X, in [0, 2PI), the angle the renderers give arcs
        ''' (x = r cos a, y = -r sin a) and RotateTransform gives texts.
        ''' </summary>
        Public Shared Sub AzimutToDirez(ByRef az As Double)
            ' Example: az 0 (pointing +Y) becomes -PI/2, lifted to 3PI/2, and az PI/2 (pointing
            ' +X) becomes 0. The loops also bring inputs several turns out of range back into [0,
            ' 2PI).
            az = az - PI / 2
            While az < 0
                az += 2 * PI
            End While
            While az >= 2 * PI
                az -= 2 * PI
            End While
        End Sub

        Public Shared Function PuntiCoincidenti(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Boolean
            ' The 0.0001 tolerance is checked per axis, so the match region is a square, not a
            ' circle.
            Return Abs(x1 - x2) < 0.0001 AndAlso Abs(y1 - y2) < 0.0001
        End Function

        ''' <summary>Crossing of the infinite lines 1-2 and 3-4; False when they are parallel.</summary>
        Public Shared Function intersection(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double,
                                            ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double,
                                            ByRef xi As Double, ByRef yi As Double) As Boolean
            ' den is the cross product of the two directions and t is the position along 1-2.
            ' Example: (0,0)-(2,2) against (0,2)-(2,0) gives den -8 and t 0.5, so the crossing is
            ' (1,1).
            Dim den As Double = (x2 - x1) * (y4 - y3) - (y2 - y1) * (x4 - x3)
            If Abs(den) < Toll Then Return False
            Dim t As Double = ((x3 - x1) * (y4 - y3) - (y3 - y1) * (x4 - x3)) / den
            xi = x1 + t * (x2 - x1)
            yi = y1 + t * (y2 - y1)
            Return True
        End Function

        ''' <summary>Crossing of the segments 1-2 and 3-4 (ends included).</summary>
        Public Shared Function real_intersection(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double,
                                                 ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double,
                                                 ByRef xi As Double, ByRef yi As Double) As Boolean
            Dim den As Double = (x2 - x1) * (y4 - y3) - (y2 - y1) * (x4 - x3)
            If Abs(den) < Toll Then Return False
            Dim t As Double = ((x3 - x1) * (y4 - y3) - (y3 - y1) * (x4 - x3)) / den
            Dim u As Double = ((x3 - x1) * (y2 - y1) - (y3 - y1) * (x2 - x1)) / den
            ' The Toll slack lets crossings at an endpoint count despite rounding. Collinear
            ' overlapping segments still return False because their den is zero.
            If t < -Toll OrElse t > 1 + Toll OrElse u < -Toll OrElse u > 1 + Toll Then Return False
            xi = x1 + t * (x2 - x1)
            yi = y1 + t * (y2 - y1)
            Return True
        End Function

        ''' <summary>Nearest points of the 3D lines 1-2 and 3-4 (their mid point when they are skew); False when parallel.</summary>
        Public Shared Function Intersection3D(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double,
                                              ByVal x3 As Double, ByVal y3 As Double, ByVal z3 As Double, ByVal x4 As Double, ByVal y4 As Double, ByVal z4 As Double,
                                              ByRef xi As Double, ByRef yi As Double, ByRef zi As Double) As Boolean
            ' s and t locate the points of closest approach on 1-2 and on 3-4. When the lines
            ' really cross, both points coincide and the average is the crossing itself.
            Dim ux = x2 - x1, uy = y2 - y1, uz = z2 - z1
            Dim vx = x4 - x3, vy = y4 - y3, vz = z4 - z3
            Dim wx = x1 - x3, wy = y1 - y3, wz = z1 - z3
            Dim a = ux * ux + uy * uy + uz * uz, b = ux * vx + uy * vy + uz * vz, c = vx * vx + vy * vy + vz * vz
            Dim d = ux * wx + uy * wy + uz * wz, e = vx * wx + vy * wy + vz * wz
            ' den is |u|²|v|² - (u·v)². It is zero when the lines are parallel or either one has
            ' coincident ends.
            Dim den = a * c - b * b
            If Abs(den) < Toll Then Return False
            Dim s = (b * e - c * d) / den, t = (a * e - b * d) / den
            xi = ((x1 + s * ux) + (x3 + t * vx)) / 2
            yi = ((y1 + s * uy) + (y3 + t * vy)) / 2
            zi = ((z1 + s * uz) + (z3 + t * vz)) / 2
            Return True
        End Function

        ''' <summary>Circle through three points; False (radius 0) when they are aligned.</summary>
        Public Function CerchioPer3Pti(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double,
                                       ByRef cx As Double, ByRef cy As Double, ByRef r As Double) As Boolean
            ' d is zero exactly when the points are collinear. Example: (0,0), (2,0), (0,2) give d
            ' 8, centre (1,1) and r √2. On False, cx and cy are left as the caller passed them.
            Dim d As Double = 2 * (x1 * (y2 - y3) + x2 * (y3 - y1) + x3 * (y1 - y2))
            If Abs(d) < Toll Then
                r = 0
                Return False
            End If
            Dim s1 = x1 * x1 + y1 * y1, s2 = x2 * x2 + y2 * y2, s3 = x3 * x3 + y3 * y3
            cx = (s1 * (y2 - y3) + s2 * (y3 - y1) + s3 * (y1 - y2)) / d
            cy = (s1 * (x3 - x2) + s2 * (x1 - x3) + s3 * (x2 - x1)) / d
            r = Sqrt((x1 - cx) ^ 2 + (y1 - cy) ^ 2)
            Return True
        End Function

        ''' <summary>Foot of the perpendicular from (px,py) on the line 1-2.</summary>
        Public Sub ProiectionPointOnLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal px As Double, ByVal py As Double,
                                         ByRef ox As Double, ByRef oy As Double)
            Dim dx = x2 - x1, dy = y2 - y1
            Dim l2 = dx * dx + dy * dy
            ' With coincident line ends there is no direction, so point 1 is returned as the foot.
            If l2 = 0 Then
                ox = x1 : oy = y1
                Return
            End If
            ' t is the fraction along 1-2 and is not clamped, so the foot can fall beyond either
            ' end of the segment.
            Dim t = ((px - x1) * dx + (py - y1) * dy) / l2
            ox = x1 + t * dx
            oy = y1 + t * dy
        End Sub

        ''' <summary>Orthogonal projection on the plane z = a*x + b*y + c (as rito.Piano3Pti gives it).</summary>
        Public Sub ProiectionPointOnPlane(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal px As Double, ByVal py As Double, ByVal pz As Double,
                                          ByRef ox As Double, ByRef oy As Double, ByRef oz As Double)
            ' The plane is a·x + b·y - z + c = 0, with normal (a, b, -1). t scales that normal
            ' back onto the plane. Example: a = b = 0, c = 5 and p = (1,2,0) give t 5, so the
            ' result is (1,2,5).
            Dim t As Double = (a * px + b * py - pz + c) / (a * a + b * b + 1)
            ox = px - t * a
            oy = py - t * b
            oz = pz + t
        End Sub

        ''' <summary>Mirror image of (px,py) about the line 1-2.</summary>
        Public Sub Simmetrico(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal px As Double, ByVal py As Double,
                              ByRef ox As Double, ByRef oy As Double)
            Dim fx, fy As Double
            ProiectionPointOnLine(x1, y1, x2, y2, px, py, fx, fy)
            ' The foot of the perpendicular is the midpoint between the point and its image, so
            ' the image is twice the foot minus the point.
            ox = 2 * fx - px
            oy = 2 * fy - py
        End Sub

        ''' <summary>Crossings of the infinite line 1-2 with a circle; False when they do not meet.</summary>
        Public Function intersection_line_circle(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double,
                                                 ByVal cx As Double, ByVal cy As Double, ByVal r As Double,
                                                 ByRef xa As Double, ByRef ya As Double, ByRef xb As Double, ByRef yb As Double) As Boolean
            ' Solves a·t² + b·t + c = 0 for the line x1 + t·dx. The smaller root goes to (xa, ya).
            ' A tangent line gives two equal points. Coincident ends return False with the outputs
            ' untouched.
            Dim dx = x2 - x1, dy = y2 - y1
            Dim a = dx * dx + dy * dy
            If a = 0 Then Return False
            Dim b = 2 * (dx * (x1 - cx) + dy * (y1 - cy))
            Dim c = (x1 - cx) ^ 2 + (y1 - cy) ^ 2 - r * r
            Dim disc = b * b - 4 * a * c
            If disc < 0 Then Return False
            Dim sq = Sqrt(disc)
            Dim t1 = (-b - sq) / (2 * a), t2 = (-b + sq) / (2 * a)
            xa = x1 + t1 * dx : ya = y1 + t1 * dy
            xb = x1 + t2 * dx : yb = y1 + t2 * dy
            Return True
        End Function

        ''' <summary>Crossings of the segment 1-2 with a circle: -1 when the segment meets it (points set), else 0.</summary>
        Public Function RealIntersectionLineCircle(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double,
                                                   ByVal cx As Double, ByVal cy As Double, ByVal r As Double,
                                                   ByRef xa As Double, ByRef ya As Double, ByRef xb As Double, ByRef yb As Double) As Integer
            Dim dx = x2 - x1, dy = y2 - y1
            Dim a = dx * dx + dy * dy
            If a = 0 Then Return 0
            Dim b = 2 * (dx * (x1 - cx) + dy * (y1 - cy))
            Dim c = (x1 - cx) ^ 2 + (y1 - cy) ^ 2 - r * r
            Dim disc = b * b - 4 * a * c
            If disc < 0 Then Return 0
            Dim sq = Sqrt(disc)
            Dim t1 = (-b - sq) / (2 * a), t2 = (-b + sq) / (2 * a)
            ' Unlike real_intersection, no tolerance is used: only t in [0,1] counts. Example:
            ' segment (0,0)-(1,0) against centre (2,0), r 1.5 gives t1 0.5 and t2 3.5. Only t1
            ' lies on the segment, so both outputs become (0.5,0).
            Dim in1 = t1 >= 0 AndAlso t1 <= 1, in2 = t2 >= 0 AndAlso t2 <= 1
            If Not (in1 OrElse in2) Then Return 0
            If Not in1 Then t1 = t2
            If Not in2 Then t2 = t1
            xa = x1 + t1 * dx : ya = y1 + t1 * dy
            xb = x1 + t2 * dx : yb = y1 + t2 * dy
            ' -1 is the value True converts to as an Integer in Visual Basic, so callers can test
            ' the result as a Boolean.
            Return -1
        End Function

        ''' <summary>Points of an ellipse (semi-axes along rotated Y and X) into 1-based arrays, the last repeating the first as closed polylines do.</summary>
        Public Sub CalcolaPuntiEllisse(ByVal semiAsseY As Double, ByVal semiAsseX As Double, ByVal rotazione As Double,
                                       ByVal cx As Double, ByVal cy As Double, ByRef vx() As Double, ByRef vy() As Double)
            ' 72 steps are 5 degrees each. The arrays run 0 to 73, with index 0 unused and point
            ' 73 at t = 2PI landing back on point 1.
            Const N As Integer = 72
            If semiAsseX <= 0 OrElse semiAsseY <= 0 Then
                ' A zero or negative semi-axis leaves arrays with upper bound 0, meaning no
                ' points.
                ReDim vx(0) : ReDim vy(0)
                Return
            End If
            ReDim vx(N + 1) : ReDim vy(N + 1)
            Dim cr = Cos(rotazione), sr = Sin(rotazione)
            For i As Integer = 1 To N + 1
                Dim t = 2 * PI * (i - 1) / N
                Dim ex = semiAsseX * Cos(t), ey = semiAsseY * Sin(t)
                ' Rotates the axis-aligned point counterclockwise by rotazione in x/y terms, so at
                ' t = 0 the point lies semiAsseX along the rotated X axis.
                vx(i) = cx + ex * cr - ey * sr
                vy(i) = cy + ex * sr + ey * cr
            Next
        End Sub

        ''' <summary>
        ''' Squares a 1-based polyline: each side is turned parallel or perpendicular to the first one when it is within
        ''' toll degrees of it. False (arrays untouched) when a side is further off. Flags 1 marks a closed polygon.
        ''' </summary>
        Public Function OrtogonalizzaVertici(ByRef x() As Double, ByRef y() As Double, ByVal flags As Integer, ByVal toll As Single) As Boolean
            ' The points are 1 to n, so at least three are needed, that is two sides.
            Dim n As Integer = x.GetUpperBound(0)
            If n < 3 Then Return False
            Dim az0 As Double
            ' The first side sets the reference direction, and the first vertex never moves.
            Azimut(x(2) - x(1), y(2) - y(1), az0)
            Dim nx(n), ny(n) As Double
            nx(1) = x(1) : ny(1) = y(1)
            ' A polygon counts as closed only with flags 1 and a last point that repeats the
            ' first. In that case the last vertex is copied from the first instead of being
            ' squared, and the closing side keeps whatever direction results.
            Dim closed As Boolean = (flags = 1) AndAlso PuntiCoincidenti(x(1), y(1), x(n), y(n))
            Dim last As Integer = If(closed, n - 1, n)
            For i As Integer = 2 To last
                Dim dx = x(i) - x(i - 1), dy = y(i) - y(i - 1)
                Dim az As Double
                Azimut(dx, dy, az)
                ' rel is the turn from the first side in quarter turns. k is the nearest whole
                ' quarter and the leftover times 90 is in degrees. Example: a side at 92° against
                ' 0° gives rel ≈ 1.022 and k 1. The 2° off passes a toll of 5, so the side is
                ' snapped to 90°.
                Dim rel As Double = (az - az0) / (PI / 2)
                Dim k As Double = Math.Round(rel)
                If Abs(rel - k) * 90 > toll Then Return False
                Dim azN As Double = az0 + k * PI / 2
                ' Multiplying by the cosine of the leftover angle projects the side onto the
                ' snapped direction. The new vertex is the foot of the perpendicular from the old
                ' side's end, measured from the previous new vertex.
                Dim l As Double = Sqrt(dx * dx + dy * dy) * Cos((rel - k) * PI / 2)
                ' Sin feeds x and Cos feeds y, matching Azimut's clockwise-from-+Y convention.
                nx(i) = nx(i - 1) + l * Sin(azN)
                ny(i) = ny(i - 1) + l * Cos(azN)
            Next
            If closed Then nx(n) = nx(1) : ny(n) = ny(1)
            ' The caller's arrays are replaced only here, so any earlier False leaves them as they
            ' were. Index 0 comes back as 0.
            x = nx : y = ny
            Return True
        End Function

    End Class

    ''' <summary>The ThpCAD functions the commands call without qualification.</summary>
    Public Module ThpCADFunzioni
        ''' <summary>
        ''' Each member of this module forwards its arguments unchanged to the shared ThpCAD method
        ''' of the same name and returns its result.
        ''' </summary>
        Public Sub Azimut(ByVal dx As Double, ByVal dy As Double, ByRef az As Double)
            ThpCAD.Azimut(dx, dy, az)
        End Sub
        Public Sub AzimutToDirez(ByRef az As Double)
            ThpCAD.AzimutToDirez(az)
        End Sub
        Public Function intersection(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double,
                                     ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double,
                                     ByRef xi As Double, ByRef yi As Double) As Boolean
            Return ThpCAD.intersection(x1, y1, x2, y2, x3, y3, x4, y4, xi, yi)
        End Function
        Public Function real_intersection(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double,
                                          ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double,
                                          ByRef xi As Double, ByRef yi As Double) As Boolean
            Return ThpCAD.real_intersection(x1, y1, x2, y2, x3, y3, x4, y4, xi, yi)
        End Function
        Public Function PuntiCoincidenti(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Boolean
            Return ThpCAD.PuntiCoincidenti(x1, y1, x2, y2)
        End Function
    End Module

End Namespace

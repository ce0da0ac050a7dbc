Imports CubeOfficeCore
Imports CubePCLCoreInterop
Imports CubeOfficeAppCore


Partial Public Class frm_CAD3D
    Inherits AppSharedCS.STX_ControlBehavior_Form
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Draws the symbol of one survey point into BufferGraphic, choosing the shape from
    ''' Punto.Simbolo. Every vertex is built in the horizontal plane through the point: only x and y
    ''' are offset, and z is always Punto.Pos.z. Each vertex is then taken relative to
    ''' R2S3D.OrigineVista3D, projected with From3Dto2DX/From3Dto2DY and mapped to screen
    ''' coordinates by RealToScreenX3D/RealToScreenY3D. Because the symbol lies flat, a steep
    ''' vertical view angle squeezes it toward a line. Codes 1 to 15 are built-in shapes and any
    ''' code above 100 takes its segments from Punto.VertSimb. Every other code (0, negatives, 16 to
    ''' 100) matches no Case, so nothing is drawn and no error is raised.
    ''' </summary>
    Private Sub DisegnaSimboloPunto3D(ByVal Punto As CubeDoc.CubePuntoTopo, ByVal Penna As Pen, ByVal BufferGraphic As ExtendedGraphics)
        ' Punti holds screen coordinates only. The 3D vertices are never stored, because each one
        ' is rebuilt inside the projection calls. Each Case sizes the array with ReDim, whose
        ' argument is the upper bound and not the count, so ReDim Punti(3) gives four points
        ' indexed 0 to 3 and ReDim Punti(100) gives 101.
        Dim Punti() As Point
        ' c is the counter for two kinds of loop. In the circle loops it runs 0 to 100 and sets
        ' the angle of each vertex. In the segment loops it steps by 2 and picks the first end of
        ' each pair. Each loop sets c from its own start value, so one loop in a Case leaves
        ' nothing behind for the next.
        Dim c As Integer
        ' These four values depend only on the view angles and not on the point. Every vertex of
        ' every shape drawn in one call is therefore projected through the same view.
        Dim SinPhi, CosPhi, SinTeta, CosTeta As Double

        ' This sets the width on the caller's own pen object, so the pen still has width 1 after
        ' this returns.
        Penna.Width = 1

        ' AngOriz and AngVert are in gons, 400 to a full turn, hence the factor PI / 200: 100 gon
        ' becomes PI / 2 radians. Punto.RotSimb goes straight into Math.Sin and Math.Cos instead,
        ' so it must already be in radians. These four values are computed once per call and
        ' passed to every projection in the order SinPhi, SinTeta, CosPhi, CosTeta.
        SinPhi = Math.Sin(R2S3D.AngOriz * Math.PI / 200)
        ' Example: AngOriz = 100 gives 100 * PI / 200 = PI / 2, so SinPhi is 1 and CosPhi is about
        ' 6E-17 rather than exactly 0, because of floating-point rounding.
        CosPhi = Math.Cos(R2S3D.AngOriz * Math.PI / 200)
        ' Example: AngVert = 50 gon is PI / 4 radians, so SinTeta and CosTeta are both about
        ' 0.7071.
        SinTeta = Math.Sin(R2S3D.AngVert * Math.PI / 200)
        CosTeta = Math.Cos(R2S3D.AngVert * Math.PI / 200)

        ' Offsets use Sin for x and Cos for y, so angle 0 points along +y and a growing angle
        ' turns toward +x, clockwise seen from above. With DimSimb = 2 and RotSimb = 0 the
        ' "+DimSimb / 2" vertex sits at (x, y + 1); with RotSimb = PI / 2 it sits at (x + 1, y).
        ' Each vertex is projected twice, once for screen X and once for screen Y, from two
        ' written copies of the same 3D expression. Any edit must go into both copies, or the two
        ' screen coordinates come from different 3D positions.
        Select Case Punto.Simbolo
            ' Plus sign: one arm along the rotation direction and one at right angles, each
            ' reaching DimSimb / 2 from the point, so the whole cross spans DimSimb.
            Case 1 'Croce+
                ' Punti is declared without bounds, so it is Nothing until a ReDim runs. Each Case
                ' must size it before its first write, and every Case below does so. Here the four
                ' slots hold the two ends of each cross arm.
                ReDim Punti(3)
                ' All three axes are taken relative to R2S3D.OrigineVista3D before projecting. The
                ' same shift has to be applied to every vertex, or the symbol distorts or moves
                ' away from its point.
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                ' The same vertex as the line above, sent through From3Dto2DY and RealToScreenY3D.
                ' Its three coordinate arguments must match the X line exactly.
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' Punti(1) is the opposite end of the first arm. With DimSimb = 2 and RotSimb = 0,
                ' sin 0 = 0 and cos 0 = 1, so Punti(0) lands at (x, y - 1) and Punti(1) at (x, y +
                ' 1), an arm 2 long centred on the point.
                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' Adding PI / 2 to the angle turns the second arm a quarter turn clockwise. With
                ' DimSimb = 2 and RotSimb = 0, sin(PI / 2) = 1 and cos(PI / 2) is about 0, so
                ' Punti(2) lands at (x - 1, y) and Punti(3) at (x + 1, y).
                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' Punti(3) is the plus end of the second arm. Swapping the signs of Punti(2) and
                ' Punti(3) would draw the same stroke, because DrawLine joins them either way.
                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' Segments are drawn in pairs 0-1 and 2-3. A single DrawLines over the four points
                ' would also join point 1 to point 2 and add a third stroke.
                For c = 0 To 3 Step 2
                    ' With c = 0 this joins Punti(0) and Punti(1). With c = 2 it joins Punti(2)
                    ' and Punti(3). c + 1 never goes past 3, the upper bound set by the ReDim.
                    BufferGraphic.DrawLine(Penna, Punti(c), Punti(c + 1))
                Next
            ' Circle of radius DimSimb / 2 approximated by 101 vertices 3.6 degrees apart. Vertex
            ' 100 falls on angle 2 PI, the same place as vertex 0, so the outline is already
            ' closed before DrawPolygon closes it. RotSimb is not used because turning a circle
            ' changes nothing.
            Case 2 'Cerchio
                ' The 101 slots match the loop range 0 to 100 below. Changing one without the
                ' other either leaves points at (0, 0) in the polygon or indexes past the end.
                ReDim Punti(100)
                ' The range includes both ends, so the loop makes 101 passes and the last one sets
                ' vertex 100.
                For c = 0 To 100
                    ' The angle is 2 PI / 100 * c, and RotSimb plays no part. With DimSimb = 2: c
                    ' = 0 gives (x, y + 1), c = 25 gives angle PI / 2 and (x + 1, y), and c = 50
                    ' gives angle PI and (x, y - 1).
                    Punti(c).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                    ' This must use the same angle expression and radius as the X line, or the
                    ' vertex splits between two points on the circle.
                    Punti(c).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Next
                ' The circle is painted only when DimSimb / 2 times FattScreen3D lies strictly
                ' between 0.1 (CSng(100 / 1000)) and 100000. Outside that range the vertices are
                ' still computed but nothing is drawn. Example: DimSimb = 0.5 and FattScreen3D =
                ' 0.3 give 0.075, so the circle is skipped.
                If Punto.DimSimb / 2 * R2S3D.FattScreen3D > CSng(100 / 1000) And Punto.DimSimb / 2 * R2S3D.FattScreen3D < 100000 Then BufferGraphic.DrawPolygon(Penna, Punti)
            ' Triangle inscribed in the circle of radius DimSimb / 2. The first corner lies along
            ' the rotation direction and the others are 120 and 240 degrees further clockwise.
            Case 3 'Triangolo
                ' Four slots hold three corners plus a repeat of the first, because the outline is
                ' drawn with DrawLines.
                ReDim Punti(3)
                ' Corner 0 lies along the rotation direction. With DimSimb = 2 and RotSimb = 0 it
                ' lands at (x, y + 1).
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' 2 PI / 3 is 120 degrees, where sin is about 0.866 and cos is -0.5. With DimSimb
                ' = 2 and RotSimb = 0, corner 1 lands at (x + 0.866, y - 0.5).
                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' 4 PI / 3 is 240 degrees, where sin is about -0.866 and cos is -0.5, so corner 2
                ' lands at (x - 0.866, y - 0.5). All three corners are 1 from the point, and each
                ' side is about 1.732 long.
                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' The fourth vertex repeats the first because DrawLines, unlike DrawPolygon,
                ' leaves the path open. Without it the closing side would be missing.
                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                ' This Y line, like the X line above it, repeats the corner 0 expressions. Both
                ' must be changed together with corner 0, or the closing side ends short of the
                ' first corner.
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' DrawLines over the four points draws the three connected strokes 0-1, 1-2 and
                ' 2-3.
                BufferGraphic.DrawLines(Penna, Punti)
            ' Square with its sides parallel to the cross arms. The corners lie DimSimb *
            ' 0.70710677 (DimSimb / sqrt 2) from the point on the diagonals, that is at (+-DimSimb
            ' / 2, +-DimSimb / 2) in the rotated frame, so each side is DimSimb long. Example:
            ' DimSimb = 2 puts the corners at (+-1, +-1) with sides of 2. The leading minus adds
            ' half a turn to each angle, so the corners run 225, 315, 45, 135 degrees from the
            ' rotation direction, still in order around the square.
            Case 4 'Rombo
                ' Five slots hold four corners plus the closing copy that Punti(4) = Punti(0) sets
                ' after them.
                ReDim Punti(4)
                ' Worked example: DimSimb = 2 and RotSimb = 0 give 2 * 0.70710677 = 1.414, and
                ' 1.414 times sin(PI / 4) = 0.707 is 1. The leading minus then puts corner 0 at (x
                ' - 1, y - 1).
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' At PI * 3 / 4, that is 135 degrees, sin is about 0.707 and cos about -0.707.
                ' With the same values the minus puts corner 1 at (x - 1, y + 1).
                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' At 225 degrees both sin and cos are about -0.707, so corner 2 lands at (x + 1, y
                ' + 1).
                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' At 315 degrees sin is about -0.707 and cos about 0.707, so corner 3 lands at (x
                ' + 1, y - 1). Each corner differs from the one before in only one coordinate, so
                ' the path runs around the square instead of across it.
                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' Copying vertex 0 closes the outline for DrawLines.
                Punti(4) = Punti(0)

                ' Five points give the four sides, the last one ending back on corner 0.
                BufferGraphic.DrawLines(Penna, Punti)
            ' Circle of radius DimSimb / 2 with the plus sign of case 1 inside. The cross arms end
            ' exactly on the circle.
            Case 5 'Cerchio+
                ' This is the same 101-point circle of radius DimSimb / 2 as case 2. Its vertices
                ' start on +y whatever RotSimb is, while the cross drawn next does turn with
                ' RotSimb.
                ReDim Punti(100)
                For c = 0 To 100
                    ' The vertex expressions match case 2 term for term. A change to the circle
                    ' there has to be made here as well, and in cases 9 and 13.
                    Punti(c).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                    Punti(c).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Next
                ' If this size test fails, only the circle is dropped; the cross below is still
                ' drawn.
                If Punto.DimSimb / 2 * R2S3D.FattScreen3D > CSng(100 / 1000) And Punto.DimSimb / 2 * R2S3D.FattScreen3D < 100000 Then BufferGraphic.DrawPolygon(Penna, Punti)

                'Adesso la croce
                ReDim Punti(3)
                ' The ReDim above replaces the 101 circle points with four slots for the cross.
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' The four cross points below are the ones case 1 builds, from the same
                ' expressions. Cases 6, 7, 8, 9, 11 and 12 build them that way too, so a change to
                ' the cross must be made in all of them.
                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' The two arms are separate strokes, as in case 1. The DrawLine loop cannot run
                ' before all four points are set.
                For c = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(c), Punti(c + 1))
                Next
            ' Square of case 4 with the plus sign of case 1 inside. Both reach DimSimb / 2, so the
            ' cross tips touch the midpoints of the sides.
            Case 6 'Rombo+
                'Disegna prima il rombo
                ReDim Punti(4)
                ' The five corners repeat case 4 expression by expression. With DimSimb = 2 and
                ' RotSimb = 0 they run (x - 1, y - 1), (x - 1, y + 1), (x + 1, y + 1), (x + 1, y -
                ' 1). The cross drawn next ends at (x, y +- 1) and (x +- 1, y), which are the
                ' midpoints of those sides.
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' The copy must come after Punti(0) is set. Before that, the slot still holds the
                ' (0, 0) that ReDim left there.
                Punti(4) = Punti(0)

                ' The square is drawn here because the ReDim that follows discards these five
                ' points.
                BufferGraphic.DrawLines(Penna, Punti)

                'Adesso la croce
                ReDim Punti(3)
                ' The cross begins here, the same four points as case 1, written into the fresh
                ' four-slot array.
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' The cross is drawn last, so its strokes lie over the square where the two meet.
                For c = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(c), Punti(c + 1))
                Next
            ' Triangle of case 3 followed by the plus sign of case 1, both sized from DimSimb / 2.
            ' The cross arm along the rotation direction ends on the triangle's first corner.
            Case 7 'Croce x
                ' Four slots hold the triangle of case 3: three corners and a repeat of the first.
                ReDim Punti(3)
                ' Corner 0 lies along the rotation direction. With DimSimb = 2 and RotSimb = 0 it
                ' lands at (x, y + 1), the same spot as cross point Punti(1) further down.
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' The second corner sits at 120 degrees clockwise from corner 0. Its coordinates
                ' are computed exactly as in case 3.
                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' The third corner sits at 240 degrees, again as in case 3.
                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' The closing vertex is recomputed from the corner 0 expressions, not copied.
                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' The triangle has to be drawn now, before the cross points replace its contents.
                BufferGraphic.DrawLines(Penna, Punti)

                ' The array already has four slots, but ReDim without Preserve still makes a new
                ' one with every point at (0, 0). Each slot must be assigned before the DrawLine
                ' loop reads it.
                ReDim Punti(3)
                ' This overwrites the triangle's points, which have already been drawn.
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' The two arms go in as separate segments, as in case 1.
                For c = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(c), Punti(c + 1))
                Next

            ' Eight-armed star: the plus sign of case 1 plus a second pair of arms at 45 and 135
            ' degrees. All arms reach DimSimb / 2, and they are drawn as four separate segments.
            Case 8 'Croce+
                ' Eight slots hold the ends of four arms. Arm k uses indices 2k and 2k + 1.
                ReDim Punti(7)
                ' The first two arms, in Punti(0) to Punti(3), are the cross of case 1.
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' The second arm lies at RotSimb + PI / 2, a quarter turn clockwise of the first.
                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' Points 4-5 and 6-7 are the diagonal arms. Each arm must keep its two ends at an
                ' even index and the next odd index for the Step 2 loop below to pair them.
                Punti(4).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(4).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' With DimSimb = 2 and RotSimb = 0, sin and cos of PI / 4 are both about 0.707.
                ' Punti(4) therefore lands at (x - 0.707, y - 0.707) and Punti(5) at (x + 0.707, y
                ' + 0.707), still 1 from the point.
                Punti(5).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(5).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' At 3 PI / 4, Punti(6) lands at (x - 0.707, y + 0.707) and Punti(7) at (x +
                ' 0.707, y - 0.707). That arm is at right angles to the 4-5 arm and halfway
                ' between the first two.
                Punti(6).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(6).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(7).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(7).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' c takes the values 0, 2, 4 and 6, so four strokes are drawn. c + 1 reaches 7,
                ' the upper bound of the eight-slot array.
                For c = 0 To 7 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(c), Punti(c + 1))
                Next
            ' Circle of radius DimSimb / 2 with the eight-armed star of case 8. Every arm ends on
            ' the circle.
            Case 9 'Cerchio x
                ' This is the same circle as case 2: 101 vertices of radius DimSimb / 2, not
                ' turned by RotSimb.
                ReDim Punti(100)
                For c = 0 To 100
                    Punti(c).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                    Punti(c).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Next
                ' The size test decides only whether the circle is drawn. The star drawn next
                ' appears either way.
                If Punto.DimSimb / 2 * R2S3D.FattScreen3D > CSng(100 / 1000) And Punto.DimSimb / 2 * R2S3D.FattScreen3D < 100000 Then BufferGraphic.DrawPolygon(Penna, Punti)

                'Adesso la croce
                ReDim Punti(7)
                ' The ReDim above resizes the array from 101 points to the eight ends of the star.
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' The eight points follow case 8 expression by expression, so the star here
                ' changes whenever case 8 does only if both are edited.
                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(4).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(4).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(5).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(5).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(6).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(6).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(7).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(7).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' These are the four separate strokes of case 8. Each arm ends on the circle above
                ' because both use radius DimSimb / 2.
                For c = 0 To 7 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(c), Punti(c + 1))
                Next
            ' Unlike case 4, the four corners here are not stored in order around the square. The
            ' path they make is traced at the first corner below.
            Case 10 'Rombo x
                ' These corners lie DimSimb / 2 from the point on the two diagonals, closer in
                ' than the DimSimb * 0.707 corners of case 4.
                ReDim Punti(4)
                ' Corner angles from the rotation direction are 225, 45, 135 and 315 degrees, in
                ' that order. With DimSimb = 2 and RotSimb = 0 the path runs (-0.707, -0.707) to
                ' (0.707, 0.707) through the point, then down the right side to (0.707, -0.707),
                ' then back through the point to (-0.707, 0.707), and down the left side to the
                ' start. Two diagonals and two opposite sides are drawn.
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' Punti(2) is the plus end at RotSimb + 3 PI / 4, which is 135 degrees from the
                ' rotation direction.
                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' Punti(3) is the minus end of that same diagonal, at 315 degrees.
                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' Closing on Punti(0) adds the left side from (-0.707, 0.707) back down to
                ' (-0.707, -0.707) in the example above.
                Punti(4) = Punti(0)

                For c = 0 To 7 Step 2
                    BufferGraphic.DrawLines(Penna, Punti)
                Next
            ' Circle of radius DimSimb / 4 with a plus sign whose arms reach DimSimb / 2, so each
            ' arm sticks out DimSimb / 4 past the circle. Example: DimSimb = 4 gives a circle of
            ' radius 1 and a cross from -2 to +2.
            Case 11 'Cerchio difficile
                ' The 101 slots are refilled with a circle of radius DimSimb / 4, half that of
                ' case 2.
                ReDim Punti(100)
                For c = 0 To 100
                    ' c = 0 gives (x, y + DimSimb / 4). With DimSimb = 4 that is (x, y + 1), while
                    ' the cross arm drawn later in that direction reaches (x, y + 2).
                    Punti(c).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 4 * Math.Sin(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 4 * Math.Cos(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                    Punti(c).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 4 * Math.Sin(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 4 * Math.Cos(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Next
                ' The size test uses DimSimb / 4, the radius actually drawn here, not the DimSimb
                ' / 2 of the other circles.
                If Punto.DimSimb / 4 * R2S3D.FattScreen3D > CSng(100 / 1000) And Punto.DimSimb / 4 * R2S3D.FattScreen3D < 100000 Then BufferGraphic.DrawPolygon(Penna, Punti)

                'Adesso la croce
                ReDim Punti(3)
                ' The cross keeps the full DimSimb / 2 arms of case 1 even though the circle is
                ' halved.
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' The arms are drawn after the circle and are not affected by the size test on it.
                For c = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(c), Punti(c + 1))
                Next
            ' Square at half the size of case 4. The factor 0.5 puts the corners at (+-DimSimb /
            ' 4, +-DimSimb / 4), so the sides are DimSimb / 2 long. The cross arms at DimSimb / 2
            ' extend DimSimb / 4 beyond each side. Example: DimSimb = 2 gives a square of side 1
            ' and a cross from -1 to +1.
            Case 12 'Rombo +
                ' Five slots hold four corners plus the closing copy, as in case 4.
                ReDim Punti(4)
                ' The factor DimSimb * 0.5 * 0.70710677 is about DimSimb * 0.354. Traced with
                ' DimSimb = 2 and RotSimb = 0: 0.707 times sin(PI / 4) = 0.707 is 0.5, so corner 0
                ' lands at (x - 0.5, y - 0.5).
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' Corners 1 to 3 use the angles of case 4 (135, 225 and 315 degrees) at half the
                ' distance, so the order around the square is the same.
                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' Closing copy taken after corner 0 is final, as in case 4.
                Punti(4) = Punti(0)

                ' The small square must be drawn before the ReDim below clears the array.
                BufferGraphic.DrawLines(Penna, Punti)

                'Adesso la croce
                ReDim Punti(3)
                ' The full-size cross of case 1, written into the new four-slot array.
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' Two separate strokes, with the same pairing as every other cross.
                For c = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(c), Punti(c + 1))
                Next


            ' Two concentric circles of radius DimSimb / 2 and DimSimb / 4, with no cross.
            Case 13 'Cerchio grande x
                ' The 101 slots are sized once and serve both circles. The second loop writes
                ' every index again without a ReDim.
                ReDim Punti(100)
                For c = 0 To 100
                    ' The outer circle uses radius DimSimb / 2, exactly as in case 2.
                    Punti(c).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                    Punti(c).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(2 * Math.PI / 100 * c) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Next
                ' The outer circle is drawn, or skipped, before the inner circle's vertices
                ' overwrite the array.
                If Punto.DimSimb / 2 * R2S3D.FattScreen3D > CSng(100 / 1000) And Punto.DimSimb / 2 * R2S3D.FattScreen3D < 100000 Then BufferGraphic.DrawPolygon(Penna, Punti)

                ' h is declared inside this Case, so it exists only in this branch. It counts the
                ' inner circle's vertices the way c counts the outer one's.
                Dim h As Integer
                ' This loop reuses the 101-element array of the outer circle without ReDim, so it
                ' relies on that size being unchanged. Each circle is tested against its own
                ' radius. With DimSimb * FattScreen3D = 0.3 the outer radius gives 0.15 and is
                ' drawn, while the inner gives 0.075 and is skipped.
                For h = 0 To 100
                    ' h = 0 gives (x, y + DimSimb / 4) and h = 50 gives (x, y - DimSimb / 4). Each
                    ' inner vertex lies halfway between the point and the outer vertex with the
                    ' same index.
                    Punti(h).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 4 * Math.Sin(2 * Math.PI / 100 * h) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 4 * Math.Cos(2 * Math.PI / 100 * h) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                    Punti(h).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.DimSimb / 4 * Math.Sin(2 * Math.PI / 100 * h) - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.DimSimb / 4 * Math.Cos(2 * Math.PI / 100 * h) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Next
                ' The second DrawPolygon reads the same array, which now holds only the inner
                ' circle.
                If Punto.DimSimb / 4 * R2S3D.FattScreen3D > CSng(100 / 1000) And Punto.DimSimb / 4 * R2S3D.FattScreen3D < 100000 Then BufferGraphic.DrawPolygon(Penna, Punti)

            ' Outer square of case 4 (side DimSimb) and inner square of case 12 (side DimSimb /
            ' 2), with no cross. The inner square reuses the same five-element array.
            Case 14 'Rombo grande +
                ' Five slots are shared by both squares, each outline drawn with DrawLines over
                ' all five.
                ReDim Punti(4)
                ' The outer corners repeat case 4. With DimSimb = 2 and RotSimb = 0 they sit at (x
                ' +- 1, y +- 1).
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' Closes the outer square by copying its own corner 0.
                Punti(4) = Punti(0)

                ' The outer square is drawn now, while the array still holds its corners.
                BufferGraphic.DrawLines(Penna, Punti)
                ' The inner square overwrites vertices 0 to 3 after the outer outline has been
                ' drawn.
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                ' The inner corner 0 is built as in case 12. With DimSimb = 2 it lands at (x -
                ' 0.5, y - 0.5), halfway along the line from the point to the outer corner (x - 1,
                ' y - 1).
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' Inner corners 1 to 3 use the same angles as the outer ones at half the distance,
                ' so each sits halfway to its outer partner.
                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x - Punto.DimSimb * 0.5 * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.DimSimb * 0.5 * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' This copy must come after vertex 0 has been recomputed for the inner square. The
                ' old vertex 0 would close the inner outline onto an outer corner.
                Punti(4) = Punti(0)
                ' Draws the inner square from the five points now in the array.
                BufferGraphic.DrawLines(Penna, Punti)
            ' Two triangles with the same orientation and circumradius DimSimb / 2 and DimSimb /
            ' 4, one nested inside the other.
            Case 15 'Compass sum
                ' Four slots: three corners and the recomputed closing vertex.
                ReDim Punti(3)
                ' The brackets around Punto.DimSimb / 2 do not change the value, since / and *
                ' share a precedence level and are applied left to right. With DimSimb = 4 and
                ' RotSimb = 0 the outer corner 0 lands at (x, y + 2).
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' 2 * Math.PI / 3 is the same 120 degrees that case 3 writes as Math.PI * 2 / 3.
                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb + 2 * Math.PI / 3) - R2S3D.OrigineVista3D.x, Punto.Pos.y + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb + 2 * Math.PI / 3) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb + 2 * Math.PI / 3) - R2S3D.OrigineVista3D.x, Punto.Pos.y + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb + 2 * Math.PI / 3) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' The third outer corner, at 240 degrees clockwise from the rotation direction.
                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb + 4 * Math.PI / 3) - R2S3D.OrigineVista3D.x, Punto.Pos.y + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb + 4 * Math.PI / 3) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb + 4 * Math.PI / 3) - R2S3D.OrigineVista3D.x, Punto.Pos.y + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb + 4 * Math.PI / 3) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' Vertex 3 is recomputed from the first vertex's expression rather than copied,
                ' which closes the outline the same way.
                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                ' The outer triangle is drawn here, before its points are overwritten.
                BufferGraphic.DrawLines(Penna, Punti)

                ' The inner triangle overwrites all four slots, including closing vertex 3, so no
                ' stale outer corner remains.
                Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + (Punto.DimSimb / 4) * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + (Punto.DimSimb / 4) * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                ' Inner corner 0 uses DimSimb / 4. With DimSimb = 4 and RotSimb = 0 it lands at
                ' (x, y + 1), on the same ray as the outer corner at (x, y + 2).
                Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + (Punto.DimSimb / 4) * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + (Punto.DimSimb / 4) * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' The inner corners keep the outer angles, so each lies halfway between the point
                ' and its outer partner.
                Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + (Punto.DimSimb / 4) * Math.Sin(Punto.RotSimb + 2 * Math.PI / 3) - R2S3D.OrigineVista3D.x, Punto.Pos.y + (Punto.DimSimb / 4) * Math.Cos(Punto.RotSimb + 2 * Math.PI / 3) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + (Punto.DimSimb / 4) * Math.Sin(Punto.RotSimb + 2 * Math.PI / 3) - R2S3D.OrigineVista3D.x, Punto.Pos.y + (Punto.DimSimb / 4) * Math.Cos(Punto.RotSimb + 2 * Math.PI / 3) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                Punti(2).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + (Punto.DimSimb / 4) * Math.Sin(Punto.RotSimb + 4 * Math.PI / 3) - R2S3D.OrigineVista3D.x, Punto.Pos.y + (Punto.DimSimb / 4) * Math.Cos(Punto.RotSimb + 4 * Math.PI / 3) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(2).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + (Punto.DimSimb / 4) * Math.Sin(Punto.RotSimb + 4 * Math.PI / 3) - R2S3D.OrigineVista3D.x, Punto.Pos.y + (Punto.DimSimb / 4) * Math.Cos(Punto.RotSimb + 4 * Math.PI / 3) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))

                ' The closing vertex of the inner triangle repeats the inner corner 0 expressions.
                Punti(3).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + (Punto.DimSimb / 4) * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + (Punto.DimSimb / 4) * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                Punti(3).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + (Punto.DimSimb / 4) * Math.Sin(Punto.RotSimb) - R2S3D.OrigineVista3D.x, Punto.Pos.y + (Punto.DimSimb / 4) * Math.Cos(Punto.RotSimb) - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                ' Draws the inner triangle over the same four-slot array.
                BufferGraphic.DrawLines(Penna, Punti)

            ' Custom symbol: each pair (i - 1, i) with i even is one separate segment, so reading
            ' starts at index 1 and index 0 is never used. With an upper bound of 5, pairs (1, 2)
            ' and (3, 4) are drawn and index 5 is ignored. An upper bound below 2 draws nothing.
            ' VertSimb must not be Nothing, since GetUpperBound is called on it directly.
            Case Is > 100
                ' i indexes Punto.VertSimb, and each step reads the elements i - 1 and i.
                Dim i As Integer
                ' Two slots are enough because each segment is drawn as soon as both of its ends
                ' are computed.
                ReDim Punti(1)
                ' The end value is read once, when the loop starts. i takes 2, 4, 6 and so on, up
                ' to the largest even number not above the upper bound. Upper bound 4 gives i = 2
                ' and 4. Upper bound 1 gives no passes, so nothing is drawn.
                For i = 2 To Punto.VertSimb.GetUpperBound(0) Step 2
                    ' The vertex (X, Y) is turned clockwise by RotSimb (x' = X cos + Y sin, y' =
                    ' -X sin + Y cos) and scaled by the full DimSimb, not DimSimb / 2. A vertex
                    ' (0, 1) therefore lands at DimSimb * (sin r, cos r), the same direction the
                    ' built-in shapes use for angle r. A vertex at distance 0.5 reaches as far as
                    ' a built-in arm. Example: DimSimb = 2, RotSimb = 0, vertex (0.5, 0) lands 1
                    ' unit toward +x from the point.
                    Punti(0).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.VertSimb(i - 1).X * Math.Cos(Punto.RotSimb) * Punto.DimSimb + Punto.VertSimb(i - 1).Y * Math.Sin(Punto.RotSimb) * Punto.DimSimb - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.VertSimb(i - 1).X * Math.Sin(Punto.RotSimb) * Punto.DimSimb + Punto.VertSimb(i - 1).Y * Math.Cos(Punto.RotSimb) * Punto.DimSimb - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                    ' Screen Y of the start vertex VertSimb(i - 1). Its three coordinate arguments
                    ' must match the X line above term for term.
                    Punti(0).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.VertSimb(i - 1).X * Math.Cos(Punto.RotSimb) * Punto.DimSimb + Punto.VertSimb(i - 1).Y * Math.Sin(Punto.RotSimb) * Punto.DimSimb - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.VertSimb(i - 1).X * Math.Sin(Punto.RotSimb) * Punto.DimSimb + Punto.VertSimb(i - 1).Y * Math.Cos(Punto.RotSimb) * Punto.DimSimb - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                    ' This is the end vertex, VertSimb(i). Worked example: DimSimb = 2 and RotSimb
                    ' = PI / 2, so cos is about 0 and sin is 1. A vertex (0, 1) gives x offset 0 *
                    ' 0 * 2 + 1 * 1 * 2 = 2 and y offset -0 * 1 * 2 + 1 * 0 * 2 = 0, landing at (x
                    ' + 2, y). That is a quarter turn clockwise from +y.
                    Punti(1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.VertSimb(i).X * Math.Cos(Punto.RotSimb) * Punto.DimSimb + Punto.VertSimb(i).Y * Math.Sin(Punto.RotSimb) * Punto.DimSimb - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.VertSimb(i).X * Math.Sin(Punto.RotSimb) * Punto.DimSimb + Punto.VertSimb(i).Y * Math.Cos(Punto.RotSimb) * Punto.DimSimb - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                    ' Screen Y of the end vertex, built from the same expressions as the X line
                    ' above.
                    Punti(1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinPhi, SinTeta, CosPhi, CosTeta, Punto.Pos.x + Punto.VertSimb(i).X * Math.Cos(Punto.RotSimb) * Punto.DimSimb + Punto.VertSimb(i).Y * Math.Sin(Punto.RotSimb) * Punto.DimSimb - R2S3D.OrigineVista3D.x, Punto.Pos.y - Punto.VertSimb(i).X * Math.Sin(Punto.RotSimb) * Punto.DimSimb + Punto.VertSimb(i).Y * Math.Cos(Punto.RotSimb) * Punto.DimSimb - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z))
                    ' Each pair is drawn at once as its own stroke. Consecutive pairs join only
                    ' where their coordinates happen to coincide, and Punti(0) and Punti(1) are
                    ' overwritten on the next pass.
                    BufferGraphic.DrawLine(Penna, Punti(0), Punti(1))
                Next
        End Select
    End Sub

#End Region


End Class

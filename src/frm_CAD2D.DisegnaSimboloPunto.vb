' Draws the symbol for one survey point into an off-screen graphics buffer, choosing the shape
' from the point's numeric symbol code. Each shape is built in real-world units around the given
' position, sized by DimSimb and turned by RotSimb. Every vertex passes through
' R2S2D.RealToScreenX/Y before it is drawn with the caller's pen. Codes 1 to 15 combine crosses,
' circles, squares and triangles. Codes above 100 draw line segments from vertex pairs stored on
' the point.
Imports CubeDoc.CubeDocFunctions
Imports System.Drawing.Text
Imports CubeOffice.MenuItemEx

Partial Public Class frm_CAD2D
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Centres the symbol on PosX, PosY as passed in, not on the point's own coordinates. DimSimb
    ''' is in real units, and RotSimb is in radians because it goes straight into Math.Sin/Cos.
    ''' Offsets use Sin for X and Cos for Y, so an angle of zero points along +Y, and larger angles
    ''' turn clockwise when real Y grows upward. Screen positions follow whatever mapping R2S2D
    ''' holds at the time of the call.
    ''' </summary>
    Private Sub DisegnaSimboloPunto(ByVal Punto As CubeDoc.CubePuntoTopo, ByVal Penna As Pen, ByVal PosX As Double, ByVal PosY As Double, ByVal BufferGraphic As CubeOfficeAppCore.ExtendedGraphics)
        ' Holds screen-pixel vertices and is sized anew in each case. Several cases ReDim it a
        ' second time because the cross loops expect exactly four entries, paired as 0–1 and 2–3.
        Dim Punti() As Point
        Dim i As Integer
        ' Codes with no branch (0, negatives, and 16 through 100) draw nothing and raise no error.
        Select Case Punto.Simbolo
            ' Draws two segments of length DimSimb through the centre: one along the rotation
            ' direction and one turned 90°. With DimSimb = 2 and RotSimb = 0, the points are
            ' (PosX, PosY−1), (PosX, PosY+1), (PosX−1, PosY) and (PosX+1, PosY), giving a vertical
            ' and a horizontal arm.
            Case 1 'Croce
                ReDim Punti(3)
                ' Even indices take the minus sign and odd indices the plus sign, so pairs 0–1 and
                ' 2–3 each span the centre. The drawing loop depends on that pairing.
                Punti(0).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(1).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(2).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(2).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti(3).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(3).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                ' Steps by 2 so that each pass joins one opposite pair: i = 0 draws 0–1 and i = 2
                ' draws 2–3.
                For i = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(i), Punti(i + 1))
                Next i
            ' Draws a circle of diameter DimSimb centred on the point. RotSimb plays no part here.
            Case 2 'Cerchio Vuoto
                ' Draws only when the on-screen diameter, DimSimb times FattScreen, is strictly
                ' between 1 and 100000. For example, DimSimb 0.5 with FattScreen 4 gives 2 and is
                ' drawn, while FattScreen 1 gives 0.5 and is skipped.
                If Punto.DimSimb * R2S2D.FattScreen > 1 And Punto.DimSimb * R2S2D.FattScreen < 100000 Then
                    ' The bounding box's top-left corner is real (PosX − DimSimb/2, PosY +
                    ' DimSimb/2). Using the higher Y for the top fits a real Y axis that grows
                    ' upward while screen Y grows downward. Width and height are both the diameter
                    ' scaled by FattScreen.
                    BufferGraphic.DrawEllipse(Penna, R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2), R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2), Punto.DimSimb * R2S2D.FattScreen, Punto.DimSimb * R2S2D.FattScreen)
                End If
            ' Places the vertices on a circle of radius DimSimb/2 at RotSimb, RotSimb + 120° and
            ' RotSimb + 240°. With RotSimb = 0, the apex sits straight up at (PosX, PosY +
            ' DimSimb/2).
            Case 3 'Trian non Pieno orientato verso Nord
                ReDim Punti(3)
                Punti(0).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3))
                Punti(1).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3))
                Punti(2).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3))
                Punti(2).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3))
                ' The fourth entry repeats the apex so that DrawLines receives a closed
                ' three-sided outline.
                Punti(3).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(3).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                BufferGraphic.DrawLines(Penna, Punti)
            ' 0.7071068 is 1/√2, so the corners lie DimSimb/√2 from the centre on the 45°, 135°,
            ' 225° and 315° directions. At RotSimb = 0 this gives an axis-aligned square of side
            ' DimSimb. With DimSimb = 2, the corners are at (PosX ± 1, PosY ± 1).
            Case 4 'Rombo non pieno
                ' Five entries are needed: four corners plus a closing copy of the first.
                ReDim Punti(4)
                Punti(0).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * Math.Sin(Math.PI / 4 + Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * Math.Cos(Math.PI / 4 + Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * Math.Sin(Math.PI / 4 * 3 + Punto.RotSimb))
                Punti(1).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * Math.Cos(Math.PI / 4 * 3 + Punto.RotSimb))
                Punti(2).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * Math.Sin(Math.PI / 4 * 5 + Punto.RotSimb))
                Punti(2).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * Math.Cos(Math.PI / 4 * 5 + Punto.RotSimb))
                Punti(3).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * Math.Sin(Math.PI / 4 * 7 + Punto.RotSimb))
                Punti(3).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * Math.Cos(Math.PI / 4 * 7 + Punto.RotSimb))
                ' Copying the first corner into the last slot closes the outline. Point is a
                ' structure, so this copies the coordinates.
                Punti(4) = Punti(0)
                BufferGraphic.DrawLines(Penna, Punti)
            ' Combines the circle of case 2 with the cross of case 1. The cross is drawn even when
            ' the size check skips the circle.
            Case 5 'Cerchio Vuoto con croce al Centro
                If Punto.DimSimb * R2S2D.FattScreen > 1 And Punto.DimSimb * R2S2D.FattScreen < 100000 Then
                    BufferGraphic.DrawEllipse(Penna, R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2), R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2), Punto.DimSimb * R2S2D.FattScreen, Punto.DimSimb * R2S2D.FattScreen)
                End If
                ReDim Punti(3)
                Punti(0).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(1).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(2).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(2).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti(3).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(3).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                For i = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(i), Punti(i + 1))
                Next i
            ' Combines the square of case 4 with the cross of case 1. The cross arms, of
            ' half-length DimSimb/2, end at the midpoints of the square's sides.
            Case 6 'Rombo non pieno con Croce al centro
                ReDim Punti(4)
                Punti(0).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * Math.Sin(Math.PI / 4 + Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * Math.Cos(Math.PI / 4 + Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * Math.Sin(Math.PI / 4 * 3 + Punto.RotSimb))
                Punti(1).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * Math.Cos(Math.PI / 4 * 3 + Punto.RotSimb))
                Punti(2).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * Math.Sin(Math.PI / 4 * 5 + Punto.RotSimb))
                Punti(2).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * Math.Cos(Math.PI / 4 * 5 + Punto.RotSimb))
                Punti(3).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * Math.Sin(Math.PI / 4 * 7 + Punto.RotSimb))
                Punti(3).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * Math.Cos(Math.PI / 4 * 7 + Punto.RotSimb))
                Punti(4) = Punti(0)
                BufferGraphic.DrawLines(Penna, Punti)
                ' Shrinks the array from five entries to four, dropping the square's corners, so
                ' the cross loop reads exactly two pairs.
                ReDim Punti(3)
                Punti(0).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(1).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(2).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(2).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti(3).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(3).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                For i = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(i), Punti(i + 1))
                Next i
            ' Combines the triangle of case 3 with the cross of case 1. Both use radius DimSimb/2
            ' and the same RotSimb, so the cross's upper arm ends exactly on the triangle's apex.
            Case 7 'Trian non Pieno orientato verso Nord con croce al Centro
                ReDim Punti(3)
                Punti(0).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3))
                Punti(1).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3))
                Punti(2).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3))
                Punti(2).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3))
                Punti(3).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(3).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                BufferGraphic.DrawLines(Penna, Punti)
                ' Allocates a fresh four-entry array for the cross, since the triangle outline has
                ' already been drawn.
                ReDim Punti(3)
                Punti(0).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(1).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(2).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(2).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti(3).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(3).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                For i = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(i), Punti(i + 1))
                Next i
            ' Draws an eight-armed star: four segments of length DimSimb through the centre at
            ' RotSimb, +90°, +45° and +135°, so the arm ends are spaced every 45°.
            Case 8 'X Allungata (Periferico)
                ReDim Punti(7)
                Punti(0).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(1).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(2).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(2).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti(3).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(3).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                ' Entries 4–7 add the two diagonal segments. At RotSimb = 0 and DimSimb = 2, entry
                ' 4 is (PosX − 0.707, PosY − 0.707) and entry 5 is its mirror through the centre.
                Punti(4).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4))
                Punti(4).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4))
                Punti(5).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4))
                Punti(5).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4))
                Punti(6).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4 * 3))
                Punti(6).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4 * 3))
                Punti(7).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4 * 3))
                Punti(7).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4 * 3))
                ' Walks i = 0, 2, 4, 6 and draws the four segments 0–1, 2–3, 4–5 and 6–7.
                For i = 0 To 7 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(i), Punti(i + 1))
                Next i
            ' Combines the circle of case 2 with the star of case 8. As in case 5, the star is
            ' drawn regardless of the circle's size check.
            Case 9 'Cerchio Vuoto con X Allungata
                If Punto.DimSimb * R2S2D.FattScreen > 1 And Punto.DimSimb * R2S2D.FattScreen < 100000 Then
                    BufferGraphic.DrawEllipse(Penna, R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2), R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2), Punto.DimSimb * R2S2D.FattScreen, Punto.DimSimb * R2S2D.FattScreen)
                End If
                ReDim Punti(7)
                Punti(0).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(1).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(2).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(2).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti(3).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(3).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti(4).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4))
                Punti(4).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4))
                Punti(5).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4))
                Punti(5).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4))
                Punti(6).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4 * 3))
                Punti(6).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4 * 3))
                Punti(7).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4 * 3))
                Punti(7).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4 * 3))
                For i = 0 To 7 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(i), Punti(i + 1))
                Next i
            ' Places four corners at distance DimSimb/2 on the ±45° and ±135° directions. At
            ' RotSimb = 0 and DimSimb = 2 the offsets are (−0.707, −0.707), (0.707, 0.707),
            ' (0.707, −0.707) and (−0.707, 0.707). The closed outline therefore runs along one
            ' diagonal, down the right side, along the other diagonal and up the left side,
            ' forming two triangles that meet at the centre.
            Case 10 'Pennato
                ReDim Punti(4)
                Punti(0).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4))
                Punti(0).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4))
                Punti(1).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4))
                Punti(1).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4))
                Punti(2).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4 * 3))
                Punti(2).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4 * 3))
                Punti(3).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4 * 3))
                Punti(3).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4 * 3))
                ' Repeating the first corner brings the outline back to its start.
                Punti(4) = Punti(0)
                For i = 0 To 7 Step 2
                    BufferGraphic.DrawLines(Penna, Punti)
                Next i
            ' Draws a circle of diameter DimSimb/2 centred on the point, inside a full cross. The
            ' cross arms reach DimSimb/2, twice the circle's radius.
            Case 11 'Cerchio vuoto Allungato
                ' This size check tests the smaller diameter, DimSimb/2 times FattScreen, which
                ' matches the circle actually drawn.
                If Punto.DimSimb / 2 * R2S2D.FattScreen > 1 And Punto.DimSimb / 2 * R2S2D.FattScreen < 100000 Then
                    ' The corner offset DimSimb/4 is half of the diameter DimSimb/2, which keeps
                    ' this smaller circle centred on PosX, PosY.
                    BufferGraphic.DrawEllipse(Penna, R2S2D.RealToScreenX(PosX - Punto.DimSimb / 4), R2S2D.RealToScreenY(PosY + Punto.DimSimb / 4), Punto.DimSimb / 2 * R2S2D.FattScreen, Punto.DimSimb / 2 * R2S2D.FattScreen)
                End If
                ReDim Punti(3)
                Punti(0).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(1).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(2).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(2).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti(3).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(3).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                For i = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(i), Punti(i + 1))
                Next i
            ' Draws the square of case 4 at half size, because the extra factor 0.5 gives side
            ' DimSimb/2, with a full-size cross over it. The arms therefore extend past the
            ' square: with DimSimb = 2 the corners are at ±0.5 while the arms reach ±1.
            Case 12 'Rombo non pieno con 2 diagonali
                ReDim Punti(4)
                Punti(0).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * 0.5 * Math.Sin(Math.PI / 4 + Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * 0.5 * Math.Cos(Math.PI / 4 + Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * 0.5 * Math.Sin(Math.PI / 4 * 3 + Punto.RotSimb))
                Punti(1).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * 0.5 * Math.Cos(Math.PI / 4 * 3 + Punto.RotSimb))
                Punti(2).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * 0.5 * Math.Sin(Math.PI / 4 * 5 + Punto.RotSimb))
                Punti(2).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * 0.5 * Math.Cos(Math.PI / 4 * 5 + Punto.RotSimb))
                Punti(3).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * 0.5 * Math.Sin(Math.PI / 4 * 7 + Punto.RotSimb))
                Punti(3).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * 0.5 * Math.Cos(Math.PI / 4 * 7 + Punto.RotSimb))
                Punti(4) = Punti(0)
                BufferGraphic.DrawLines(Penna, Punti)
                ' Allocates four entries for the cross pairs once the square has been drawn.
                ReDim Punti(3)
                Punti(0).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(1).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(2).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(2).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti(3).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(3).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                For i = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(i), Punti(i + 1))
                Next i
            ' Draws two concentric circles, of diameter DimSimb and DimSimb/2.
            Case 13 ' Cerchio con cerchio vuoto allungato concentrico
                ' A single check, on the inner circle's pixel diameter, controls both circles.
                ' Both disappear together once the inner one would be 1 pixel or less, even if the
                ' outer one would still show.
                If Punto.DimSimb / 2 * R2S2D.FattScreen > 1 And Punto.DimSimb / 2 * R2S2D.FattScreen < 100000 Then
                    BufferGraphic.DrawEllipse(Penna, R2S2D.RealToScreenX(PosX - Punto.DimSimb / 2), R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2), Punto.DimSimb * R2S2D.FattScreen, Punto.DimSimb * R2S2D.FattScreen)
                    BufferGraphic.DrawEllipse(Penna, R2S2D.RealToScreenX(PosX - Punto.DimSimb / 4), R2S2D.RealToScreenY(PosY + Punto.DimSimb / 4), Punto.DimSimb / 2 * R2S2D.FattScreen, Punto.DimSimb / 2 * R2S2D.FattScreen)
                End If
            ' Draws the square of case 4 with a half-size square inside it, sharing centre and
            ' rotation.
            Case 14 ' Rombo non pieno con rombo vuoto concentrico
                ReDim Punti(4)
                Punti(0).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * Math.Sin(Math.PI / 4 + Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * Math.Cos(Math.PI / 4 + Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * Math.Sin(Math.PI / 4 * 3 + Punto.RotSimb))
                Punti(1).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * Math.Cos(Math.PI / 4 * 3 + Punto.RotSimb))
                Punti(2).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * Math.Sin(Math.PI / 4 * 5 + Punto.RotSimb))
                Punti(2).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * Math.Cos(Math.PI / 4 * 5 + Punto.RotSimb))
                Punti(3).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * Math.Sin(Math.PI / 4 * 7 + Punto.RotSimb))
                Punti(3).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * Math.Cos(Math.PI / 4 * 7 + Punto.RotSimb))
                Punti(4) = Punti(0)
                BufferGraphic.DrawLines(Penna, Punti)
                ' Reuses the five-entry array without ReDim. Entries 0–3 are overwritten with the
                ' inner corners and entry 4 is reset below, so no outer corner carries into the
                ' second outline.
                Punti(0).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * 0.5 * Math.Sin(Math.PI / 4 + Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * 0.5 * Math.Cos(Math.PI / 4 + Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * 0.5 * Math.Sin(Math.PI / 4 * 3 + Punto.RotSimb))
                Punti(1).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * 0.5 * Math.Cos(Math.PI / 4 * 3 + Punto.RotSimb))
                Punti(2).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * 0.5 * Math.Sin(Math.PI / 4 * 5 + Punto.RotSimb))
                Punti(2).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * 0.5 * Math.Cos(Math.PI / 4 * 5 + Punto.RotSimb))
                Punti(3).X = R2S2D.RealToScreenX(PosX - Punto.DimSimb * 0.7071068F * 0.5 * Math.Sin(Math.PI / 4 * 7 + Punto.RotSimb))
                Punti(3).Y = R2S2D.RealToScreenY(PosY - Punto.DimSimb * 0.7071068F * 0.5 * Math.Cos(Math.PI / 4 * 7 + Punto.RotSimb))
                Punti(4) = Punti(0)
                BufferGraphic.DrawLines(Penna, Punti)
            ' Draws the triangle of case 3 with a second triangle of radius DimSimb/4 inside it at
            ' the same rotation. Each inner vertex lies halfway between the centre and the
            ' matching outer vertex.
            Case 15 ' Trian non Pieno orientato verso Nord con trian non Pieno concentrico
                ReDim Punti(3)
                Punti(0).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3))
                Punti(1).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3))
                Punti(2).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3))
                Punti(2).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3))
                Punti(3).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(3).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                BufferGraphic.DrawLines(Penna, Punti)
                ' Reuses the four entries, rewriting entry 3 with the inner apex so the inner
                ' outline closes on itself.
                Punti(0).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb))
                Punti(0).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb))
                Punti(1).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3))
                Punti(1).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3))
                Punti(2).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3))
                Punti(2).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3))
                Punti(3).X = R2S2D.RealToScreenX(PosX + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb))
                Punti(3).Y = R2S2D.RealToScreenY(PosY + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb))
                BufferGraphic.DrawLines(Penna, Punti)
            ' Codes 101 and above take their shape from Punto.VertSimb: vertices in units of
            ' DimSimb, relative to the centre. VertSimb must be allocated, because GetUpperBound
            ' on Nothing throws.
            Case Is > 100 'Punto Personalizzato
                ReDim Punti(1)
                ' Reads vertices in pairs starting at index 1, so i = 2, 4, … draws segments 1–2,
                ' 3–4 and so on. Entry 0 is never read, and an upper bound below 2 draws nothing.
                ' With an odd upper bound such as 5, the last vertex has no partner and is left
                ' out.
                For i = 2 To Punto.VertSimb.GetUpperBound(0) Step 2
                    ' Each vertex (x, y) is rotated clockwise by RotSimb, using x·cos + y·sin and
                    ' −x·sin + y·cos, then scaled by DimSimb. For example, vertex (1, 0) with
                    ' RotSimb = π/2 and DimSimb = 2 lands at (PosX, PosY − 2), turning east into
                    ' south. This is the same turning sense as the built-in symbols.
                    Punti(0).X = R2S2D.RealToScreenX(PosX + Punto.VertSimb(i - 1).X * Math.Cos(Punto.RotSimb) * Punto.DimSimb + Punto.VertSimb(i - 1).Y * Math.Sin(Punto.RotSimb) * Punto.DimSimb)
                    Punti(0).Y = R2S2D.RealToScreenY(PosY - Punto.VertSimb(i - 1).X * Math.Sin(Punto.RotSimb) * Punto.DimSimb + Punto.VertSimb(i - 1).Y * Math.Cos(Punto.RotSimb) * Punto.DimSimb)
                    Punti(1).X = R2S2D.RealToScreenX(PosX + Punto.VertSimb(i).X * Math.Cos(Punto.RotSimb) * Punto.DimSimb + Punto.VertSimb(i).Y * Math.Sin(Punto.RotSimb) * Punto.DimSimb)
                    Punti(1).Y = R2S2D.RealToScreenY(PosY - Punto.VertSimb(i).X * Math.Sin(Punto.RotSimb) * Punto.DimSimb + Punto.VertSimb(i).Y * Math.Cos(Punto.RotSimb) * Punto.DimSimb)
                    ' Each pair is drawn as its own segment, so consecutive pairs join only if
                    ' they share coordinates.
                    BufferGraphic.DrawLine(Penna, Punti(0), Punti(1))
                Next i
        End Select
    End Sub

End Class

' Highlights one snap point of a selected CAD entity under the cursor. It builds the entity's
' notable points in world coordinates from its vertex data, as endpoints, midpoints, circle
' quadrants, arc ends, vertices, centroids or text-offset points depending on EntCad.Tipo. Each
' candidate is passed in a fixed order to SiPuntoSel together with cdsx and cdsy. The first one it
' accepts is painted as a 10x10 red square on the off-screen Graphics, using mCAD2DWindow.R2S2D to
' turn world coordinates into screen pixels. At most one square is drawn per call, and the brush
' is disposed on every path after it is created.
Imports System.Drawing.Drawing2D

Imports CubeOffice.TestateLavoro
Imports CubeDoc
Imports CubeDoc.Types
Imports AppShared
Imports CubeCustomComponents
Imports CubePCLCoreInterop
Imports CubeOfficeAppCore
Imports System.Drawing.Printing

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

#Region "EVIDENZIA ELEMENTI NOTEVOLI DI UN'ENTITA'"

    ''' <summary>
    ''' Draws nothing unless EntCad.Sel is true. Returns as soon as one candidate point passes
    ''' SiPuntoSel, so the order of candidates within each Tipo decides which point wins when
    ''' several are close to the cursor.
    ''' </summary>
    Private Sub EvidenziaPuntoNotevoliEnt(ByVal EntCad As Disegno, ByVal cdsx As Single, ByVal cdsy As Single, ByVal BufferGr As Graphics)

        Dim Notevoli() As co2d
        Dim i As Integer
        'evidenzia punti notevoli del cursore
        Dim PuntoNotSel As Boolean
        Dim PtNotBrush As SolidBrush
        Dim rad As Double

        ' Returns before the brush exists, so this early exit needs no Dispose.
        If EntCad.Sel = False Then Exit Sub

        ' Gives indices 0 to 7. The cases use slots 1 to 5 at most and never read slot 0, so a new
        ' case needing more than seven points must enlarge this first.
        ReDim Notevoli(7)
        ' Fully opaque, nearly pure red fill shared by every highlight square; it is disposed on
        ' whichever path ends the method.
        PtNotBrush = New SolidBrush(Color.FromArgb(255, 250, 0, 0))

        ' The With block lets every case call RealToScreenX and RealToScreenY on the same
        ' world-to-screen converter.
        With mCAD2DWindow.R2S2D
            Select Case EntCad.Tipo
                Case 1     'line
                    Notevoli(1).x = EntCad.VertexCoords(1).x
                    Notevoli(1).y = EntCad.VertexCoords(1).y
                    Notevoli(2).x = EntCad.VertexCoords(2).x
                    Notevoli(2).y = EntCad.VertexCoords(2).y
                    ' Midpoint of the segment; for ends (0,0) and (10,4) it is (5,2). It is
                    ' checked after both endpoints, so an endpoint under the cursor takes
                    ' priority.
                    Notevoli(3).x = (Notevoli(1).x + Notevoli(2).x) / 2
                    Notevoli(3).y = (Notevoli(1).y + Notevoli(2).y) / 2

                    For ii = 1 To 3
                        PuntoNotSel = SiPuntoSel(Notevoli(ii).x, Notevoli(ii).y, cdsx, cdsy)
                        If PuntoNotSel Then
                            ' Subtracting 5 and using a 10x10 size centres the square on the
                            ' converted screen point.
                            BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(ii).x) - 5, .RealToScreenY(Notevoli(ii).y) - 5, 10, 10)
                            ' Disposed here because Exit Sub skips the Dispose at the end of the
                            ' With block.
                            PtNotBrush.Dispose()
                            Exit Sub
                        End If
                    Next

                Case 3     'circle
                    ' Treats VertexCoords(1) as the centre and VertexCoords(2).x as the radius.
                    ' Points 2 to 5 are the four axis-aligned quadrant points; centre (2,3) with
                    ' radius 4 gives (6,3), (-2,3), (2,7) and (2,-1).
                    Notevoli(1).x = EntCad.VertexCoords(1).x
                    Notevoli(1).y = EntCad.VertexCoords(1).y
                    Notevoli(2).x = EntCad.VertexCoords(1).x + EntCad.VertexCoords(2).x
                    Notevoli(2).y = EntCad.VertexCoords(1).y
                    Notevoli(3).x = EntCad.VertexCoords(1).x - EntCad.VertexCoords(2).x
                    Notevoli(3).y = EntCad.VertexCoords(1).y
                    Notevoli(4).x = EntCad.VertexCoords(1).x
                    Notevoli(4).y = EntCad.VertexCoords(1).y + EntCad.VertexCoords(2).x
                    Notevoli(5).x = EntCad.VertexCoords(1).x
                    Notevoli(5).y = EntCad.VertexCoords(1).y - EntCad.VertexCoords(2).x

                    ' The centre is tested first, then right, left, top and bottom.
                    For ii = 1 To 5
                        PuntoNotSel = SiPuntoSel(Notevoli(ii).x, Notevoli(ii).y, cdsx, cdsy)
                        If PuntoNotSel Then
                            BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(ii).x) - 5, .RealToScreenY(Notevoli(ii).y) - 5, 10, 10)
                            PtNotBrush.Dispose()
                            Exit Sub
                        End If
                    Next

                Case 4     'arc
                    Notevoli(1).x = EntCad.VertexCoords(1).x
                    Notevoli(1).y = EntCad.VertexCoords(1).y
                    ' Since sin(a+π/2)=cos a and cos(a+π/2)=-sin a, this gives centre plus
                    ' radius·cos a in x and centre minus radius·sin a in y. Here a is the start
                    ' angle VertexCoords(2).y; with radius 2 and a=π/2 the point is (cx, cy-2).
                    Notevoli(2).x = EntCad.VertexCoords(1).x + EntCad.VertexCoords(2).x * Math.Sin(EntCad.VertexCoords(2).y + Math.PI / 2)
                    Notevoli(2).y = EntCad.VertexCoords(1).y + EntCad.VertexCoords(2).x * Math.Cos(EntCad.VertexCoords(2).y + Math.PI / 2)
                    ' End point of the arc at start angle plus sweep VertexCoords(2).z, using the
                    ' same formula.
                    Notevoli(3).x = EntCad.VertexCoords(1).x + EntCad.VertexCoords(2).x * Math.Sin(EntCad.VertexCoords(2).y + EntCad.VertexCoords(2).z + Math.PI / 2)
                    Notevoli(3).y = EntCad.VertexCoords(1).y + EntCad.VertexCoords(2).x * Math.Cos(EntCad.VertexCoords(2).y + EntCad.VertexCoords(2).z + Math.PI / 2)
                    'punto sulla curva
                    Notevoli(4).x = EntCad.VertexCoords(1).x + EntCad.VertexCoords(2).x * Math.Sin(EntCad.VertexCoords(2).y + EntCad.VertexCoords(2).z / 2 + Math.PI / 2)
                    ' Mid-arc point at half the sweep, so it lies on the curve and not on the
                    ' chord.
                    Notevoli(4).y = EntCad.VertexCoords(1).y + EntCad.VertexCoords(2).x * Math.Cos(EntCad.VertexCoords(2).y + EntCad.VertexCoords(2).z / 2 + Math.PI / 2)

                    For ii = 1 To 4
                        PuntoNotSel = SiPuntoSel(Notevoli(ii).x, Notevoli(ii).y, cdsx, cdsy)
                        If PuntoNotSel Then
                            BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(ii).x) - 5, .RealToScreenY(Notevoli(ii).y) - 5, 10, 10)
                            PtNotBrush.Dispose()
                            Exit Sub
                        End If
                    Next

                Case 5     'pline

                    ' Only the first vertex is offered as a snap point for this type.
                    Notevoli(1).x = EntCad.VertexCoords(1).x
                    Notevoli(1).y = EntCad.VertexCoords(1).y
                    PuntoNotSel = SiPuntoSel(Notevoli(1).x, Notevoli(1).y, cdsx, cdsy)
                    If PuntoNotSel = True Then
                        BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(1).x) - 5, .RealToScreenY(Notevoli(1).y) - 5, 10, 10)
                        PtNotBrush.Dispose()
                        Exit Sub
                    End If

                Case 6, 8   'pline2d, 3d
                    ' Vertices 1 through Num are tried in order, each reusing slot 1. With Num 0
                    ' the loop does nothing and only the centroid test below runs.
                    Dim num As Integer = EntCad.Num

                    For i = 1 To num
                        Notevoli(1).x = EntCad.VertexCoords(i).x
                        Notevoli(1).y = EntCad.VertexCoords(i).y
                        PuntoNotSel = SiPuntoSel(Notevoli(1).x, Notevoli(1).y, cdsx, cdsy)
                        If PuntoNotSel = True Then
                            BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(1).x) - 5, .RealToScreenY(Notevoli(1).y) - 5, 10, 10)
                            PtNotBrush.Dispose()
                            Exit Sub
                        End If
                    Next

                    'baricentro
                    BaricPoliline(EntCad, Notevoli(1).x, Notevoli(1).y, 0)
                    ' Tested only after every vertex has missed, so a vertex under the cursor
                    ' always wins over the centroid.
                    PuntoNotSel = SiPuntoSel(Notevoli(1).x, Notevoli(1).y, cdsx, cdsy)
                    If PuntoNotSel = True Then
                        BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(1).x) - 5, .RealToScreenY(Notevoli(1).y) - 5, 10, 10)
                        PtNotBrush.Dispose()
                        Exit Sub
                    End If

                Case 9     ' 2dface
                    ' Only the first three vertices are used, so this case assumes exactly three
                    ' corners.
                    For i = 1 To 3
                        Notevoli(1).x = EntCad.VertexCoords(i).x
                        Notevoli(1).y = EntCad.VertexCoords(i).y
                        PuntoNotSel = SiPuntoSel(Notevoli(1).x, Notevoli(1).y, cdsx, cdsy)
                        If PuntoNotSel = True Then
                            BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(1).x) - 5, .RealToScreenY(Notevoli(1).y) - 5, 10, 10)
                            PtNotBrush.Dispose()
                            Exit Sub
                        End If
                    Next

                    'baricentro
                    Notevoli(1).x = (EntCad.VertexCoords(1).x + EntCad.VertexCoords(2).x + EntCad.VertexCoords(3).x) / 3
                    ' Arithmetic mean of the three corners. Corners (0,0), (3,0) and (0,3) give
                    ' (1,1).
                    Notevoli(1).y = (EntCad.VertexCoords(1).y + EntCad.VertexCoords(2).y + EntCad.VertexCoords(3).y) / 3
                    PuntoNotSel = SiPuntoSel(Notevoli(1).x, Notevoli(1).y, cdsx, cdsy)
                    If PuntoNotSel = True Then
                        BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(1).x) - 5, .RealToScreenY(Notevoli(1).y) - 5, 10, 10)
                        PtNotBrush.Dispose()
                        Exit Sub
                    End If

                Case 10     'point

                    ' The insertion point is tried before the point on the symbol's outline.
                    Notevoli(1).x = EntCad.VertexCoords(1).x
                    Notevoli(1).y = EntCad.VertexCoords(1).y
                    PuntoNotSel = SiPuntoSel(Notevoli(1).x, Notevoli(1).y, cdsx, cdsy)
                    If PuntoNotSel = True Then
                        BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(1).x) - 5, .RealToScreenY(Notevoli(1).y) - 5, 10, 10)
                        PtNotBrush.Dispose()
                        Exit Sub
                    End If
                    'punto sulla circonferenza
                    Notevoli(1).x = EntCad.VertexCoords(1).x + EntCad.VertexCoords(0).x * 0.5 * Math.Sin(EntCad.VertexCoords(2).y + Math.PI / 2)
                    ' Offset by half of VertexCoords(0).x in the direction of angle
                    ' VertexCoords(2).y, with the same sin/cos form as the arc. Size 4 at angle 0
                    ' gives a point 2 units to the right in x.
                    Notevoli(1).y = EntCad.VertexCoords(1).y + EntCad.VertexCoords(0).x * 0.5 * Math.Cos(EntCad.VertexCoords(2).y + Math.PI / 2)
                    PuntoNotSel = SiPuntoSel(Notevoli(1).x, Notevoli(1).y, cdsx, cdsy)
                    If PuntoNotSel = True Then
                        BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(1).x) - 5, .RealToScreenY(Notevoli(1).y) - 5, 10, 10)
                        PtNotBrush.Dispose()
                        Exit Sub
                    End If

                Case 7     ' polyline

                    ' Same vertex-then-centroid sequence as the 2D/3D polyline case.
                    Dim num As Integer = EntCad.Num
                    For i = 1 To num
                        Notevoli(1).x = EntCad.VertexCoords(i).x
                        Notevoli(1).y = EntCad.VertexCoords(i).y
                        PuntoNotSel = SiPuntoSel(Notevoli(1).x, Notevoli(1).y, cdsx, cdsy)
                        If PuntoNotSel = True Then
                            BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(1).x) - 5, .RealToScreenY(Notevoli(1).y) - 5, 10, 10)
                            PtNotBrush.Dispose()
                            Exit Sub
                        End If
                    Next

                    'baricentro
                    BaricPoliline(EntCad, Notevoli(1).x, Notevoli(1).y, 0)
                    PuntoNotSel = SiPuntoSel(Notevoli(1).x, Notevoli(1).y, cdsx, cdsy)
                    If PuntoNotSel = True Then
                        BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(1).x) - 5, .RealToScreenY(Notevoli(1).y) - 5, 10, 10)
                        PtNotBrush.Dispose()
                        Exit Sub
                    End If

                Case 11 ' quote
                    Notevoli(1).x = EntCad.VertexCoords(1).x
                    Notevoli(1).y = EntCad.VertexCoords(1).y
                    Notevoli(2).x = EntCad.VertexCoords(2).x
                    Notevoli(2).y = EntCad.VertexCoords(2).y
                    Notevoli(3).x = (Notevoli(1).x + Notevoli(2).x) / 2
                    ' Dimension-line midpoint, checked after both end points.
                    Notevoli(3).y = (Notevoli(1).y + Notevoli(2).y) / 2
                    'punto testo + offset
                    ThpCAD.Azimut(EntCad.VertexCoords(2).x - EntCad.VertexCoords(1).x, EntCad.VertexCoords(2).y - EntCad.VertexCoords(1).y, rad)
                    ' Picks the side for the text point from the direction angle returned by
                    ' Azimut. In 0 to π inclusive, the offset VertexCoords(0) is added to the
                    ' second point. Otherwise it is subtracted from the first point. For example,
                    ' rad = π/2 gives point 2 plus the offset.
                    If rad >= 0 And rad <= Math.PI Then
                        Notevoli(4).x = Notevoli(2).x + EntCad.VertexCoords(0).x
                        Notevoli(4).y = Notevoli(2).y + EntCad.VertexCoords(0).y
                    Else    'rotated > 90 < 270
                        Notevoli(4).x = Notevoli(1).x - EntCad.VertexCoords(0).x
                        Notevoli(4).y = Notevoli(1).y - EntCad.VertexCoords(0).y
                    End If

                    ' Order is first end, second end, midpoint, then text point.
                    For ii = 1 To 4
                        PuntoNotSel = SiPuntoSel(Notevoli(ii).x, Notevoli(ii).y, cdsx, cdsy)
                        If PuntoNotSel Then
                            BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(ii).x) - 5, .RealToScreenY(Notevoli(ii).y) - 5, 10, 10)
                            PtNotBrush.Dispose()
                            Exit Sub
                        End If
                    Next

                Case 12 'solids
                    ' Only vertices 1, 2, 7, 8 and 9 become snap points; slots 3 to 6 of
                    ' VertexCoords are not offered.
                    Notevoli(1).x = EntCad.VertexCoords(1).x
                    Notevoli(1).y = EntCad.VertexCoords(1).y
                    Notevoli(2).x = EntCad.VertexCoords(2).x
                    Notevoli(2).y = EntCad.VertexCoords(2).y
                    Notevoli(3).x = EntCad.VertexCoords(7).x
                    Notevoli(3).y = EntCad.VertexCoords(7).y
                    Notevoli(4).x = EntCad.VertexCoords(8).x
                    Notevoli(4).y = EntCad.VertexCoords(8).y
                    Notevoli(5).x = EntCad.VertexCoords(9).x
                    Notevoli(5).y = EntCad.VertexCoords(9).y

                    For ii = 1 To 5
                        PuntoNotSel = SiPuntoSel(Notevoli(ii).x, Notevoli(ii).y, cdsx, cdsy)
                        If PuntoNotSel Then
                            BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(ii).x) - 5, .RealToScreenY(Notevoli(ii).y) - 5, 10, 10)
                            PtNotBrush.Dispose()
                            Exit Sub
                        End If
                    Next

                Case 13 ' trace
                    Dim num As Integer = EntCad.Num
                    ' Vertices first, then the centroid, then the text point, each test returning
                    ' on the first hit.
                    For i = 1 To num
                        Notevoli(1).x = EntCad.VertexCoords(i).x
                        Notevoli(1).y = EntCad.VertexCoords(i).y
                        PuntoNotSel = SiPuntoSel(Notevoli(1).x, Notevoli(1).y, cdsx, cdsy)
                        If PuntoNotSel = True Then
                            BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(1).x) - 5, .RealToScreenY(Notevoli(1).y) - 5, 10, 10)
                            PtNotBrush.Dispose()
                            Exit Sub
                        End If
                    Next

                    'baricentro
                    BaricPoliline(EntCad, Notevoli(1).x, Notevoli(1).y, 0)
                    PuntoNotSel = SiPuntoSel(Notevoli(1).x, Notevoli(1).y, cdsx, cdsy)
                    If PuntoNotSel = True Then
                        BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(1).x) - 5, .RealToScreenY(Notevoli(1).y) - 5, 10, 10)
                        PtNotBrush.Dispose()
                        Exit Sub
                    End If

                    'punto testo
                    ThpCAD.Azimut(EntCad.VertexCoords(EntCad.Num).x - EntCad.VertexCoords(EntCad.Num - 1).x, EntCad.VertexCoords(EntCad.Num).y - EntCad.VertexCoords(EntCad.Num - 1).y, rad)
                    ' In 0 to π the offset goes on the last vertex; otherwise it is subtracted
                    ' from the first vertex, mirroring the dimension case.
                    If rad >= 0 And rad <= Math.PI Then
                        Notevoli(1).x = EntCad.VertexCoords(EntCad.Num).x + EntCad.VertexCoords(0).x
                        Notevoli(1).y = EntCad.VertexCoords(EntCad.Num).y + EntCad.VertexCoords(0).y
                    Else    'rotated > 90 < 270
                        Notevoli(1).x = EntCad.VertexCoords(1).x - EntCad.VertexCoords(0).x
                        Notevoli(1).y = EntCad.VertexCoords(1).y - EntCad.VertexCoords(0).y
                    End If

                    PuntoNotSel = SiPuntoSel(Notevoli(1).x, Notevoli(1).y, cdsx, cdsy)

                    If PuntoNotSel Then
                        BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(1).x) - 5, .RealToScreenY(Notevoli(1).y) - 5, 10, 10)
                        PtNotBrush.Dispose()
                        Exit Sub
                    End If

                Case 14     'wipeout
                    ' Only vertices 2 and 7 are offered for this type.
                    Notevoli(1).x = EntCad.VertexCoords(2).x
                    Notevoli(1).y = EntCad.VertexCoords(2).y
                    Notevoli(2).x = EntCad.VertexCoords(7).x
                    Notevoli(2).y = EntCad.VertexCoords(7).y

                    For ii = 1 To 2
                        PuntoNotSel = SiPuntoSel(Notevoli(ii).x, Notevoli(ii).y, cdsx, cdsy)
                        If PuntoNotSel Then
                            BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(ii).x) - 5, .RealToScreenY(Notevoli(ii).y) - 5, 10, 10)
                            PtNotBrush.Dispose()
                            Exit Sub
                        End If
                    Next

                Case 15 ' ray (semiretta)
                    Dim num As Integer = EntCad.Num
                    ' Same vertex loop and centroid test as the polylines, followed by one extra
                    ' offset point.
                    For i = 1 To num
                        Notevoli(1).x = EntCad.VertexCoords(i).x
                        Notevoli(1).y = EntCad.VertexCoords(i).y
                        PuntoNotSel = SiPuntoSel(Notevoli(1).x, Notevoli(1).y, cdsx, cdsy)
                        If PuntoNotSel = True Then
                            BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(1).x) - 5, .RealToScreenY(Notevoli(1).y) - 5, 10, 10)
                            PtNotBrush.Dispose()
                            Exit Sub
                        End If
                    Next

                    'baricentro
                    BaricPoliline(EntCad, Notevoli(1).x, Notevoli(1).y, 0)
                    PuntoNotSel = SiPuntoSel(Notevoli(1).x, Notevoli(1).y, cdsx, cdsy)
                    If PuntoNotSel = True Then
                        BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(1).x) - 5, .RealToScreenY(Notevoli(1).y) - 5, 10, 10)
                        PtNotBrush.Dispose()
                        Exit Sub
                    End If

                    'punto su 2a freccia
                    Notevoli(1).x = EntCad.VertexCoords(1).x + EntCad.VertexCoords(0).x
                    ' First vertex shifted by the vector stored in VertexCoords(0).
                    Notevoli(1).y = EntCad.VertexCoords(1).y + EntCad.VertexCoords(0).y

                    PuntoNotSel = SiPuntoSel(Notevoli(1).x, Notevoli(1).y, cdsx, cdsy)
                    If PuntoNotSel = True Then
                        BufferGr.FillRectangle(PtNotBrush, .RealToScreenX(Notevoli(1).x) - 5, .RealToScreenY(Notevoli(1).y) - 5, 10, 10)
                        PtNotBrush.Dispose()
                        Exit Sub
                    End If

            End Select

            ' Reached when no candidate matched or when Tipo has no case, such as 2. Nothing is
            ' drawn then, and the brush is still released.
            PtNotBrush.Dispose()

        End With

    End Sub

#End Region

End Class

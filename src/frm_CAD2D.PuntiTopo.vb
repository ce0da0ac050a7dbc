' Finds and highlights PuntoTopo points in the 2D plan view, and outlines one plan drawing entity.
' RicercaPuntiTopo2D scans the active document's points in index order and reports the 1-based
' index of the first one under the cursor, or 0. EvidenziaPuntoTopo2D takes such an index and
' draws that point's text rectangle and symbol square onto a graphics buffer. EvidenziaDin draws
' the outline of the plan entity at a given index onto the temporary buffer, choosing the shape by
' entity type. All three read the active document through var_global and move between real and
' screen coordinates with R2S2D.
Imports CubeOfficeAppCore
Imports AppShared

Partial Public Class frm_CAD2D
    Inherits System.Windows.Forms.Form

#Region "PtoTopo API"

    ''' <summary>
    ''' The result goes out through Snap_i as the 1-based index of the first point that passes any
    ''' hit test, or 0. Points are tried in index order and the loop exits on the first hit, so when
    ''' points overlap the lower index wins.
    ''' </summary>
    Public Sub RicercaPuntiTopo2D(ByVal cdsX As Single, ByVal cdsY As Single, ByRef Snap_i As Integer)
        ' While the vertical window is active no point is searched and Snap_i stays 0.
        If rito.getActiveWindow = AppWindowIDs.ActiveWindowEnum.ActivewinVerticale Then
            Snap_i = 0
            Exit Sub
        End If

        Dim Doc As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim Lays As CubeDoc.CubeLayers = Doc.GetLayers
        Dim PuntiTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo

        Dim i As Integer, PtoTopo As CubeDoc.CubePuntoTopo
        Dim Layer As CubeDoc.Types.Layer

        Dim Cont2D(4) As CubeDoc.Types.co2d, OkDraw As Boolean
        Snap_i = 0
        For i = 1 To PuntiTopo.GetCount
            PtoTopo = PuntiTopo.PointByIndex(i)

            Layer = Lays.LayerByIndex(PtoTopo.Layer)
            ' A point whose layer index finds no layer is moved to layer 1. This write happens
            ' during a search, so the document changes even when nothing is hit.
            If IsNothing(Layer) Then Layer = Lays.LayerByIndex(1) : PtoTopo.Layer = 1

            ' Points with an empty Nome, and points on hidden or locked layers, can never be hit.
            If PtoTopo.Nome <> "" And Layer.Visibile = True And Layer.Bloccato = False Then
                ' Three SiPuntoSel tests follow, each against the cursor: the point's position,
                ' that position shifted by OffsetX/OffsetY, and one corner of the symbol square.
                If rito.SiPuntoSel(PtoTopo.Pos.x, PtoTopo.Pos.y, cdsX, cdsY) Then Snap_i = i : Exit Sub
                If rito.SiPuntoSel(PtoTopo.Pos.x + PtoTopo.OffsetX, PtoTopo.Pos.y + PtoTopo.OffsetY, cdsX, cdsY) Then Snap_i = i : Exit Sub
                ' The corner lies DimSimb·0.70710678 (half the diagonal of a square of side
                ' DimSimb) from Pos, at angle π/4 + RotSimb, with Sin giving x and Cos giving y.
                ' With RotSimb = 0 and DimSimb = 2, both offsets are 2·0.7071·0.7071 = 1, so the
                ' corner is (x+1, y+1), the same corner EvidenziaPuntoTopo2D draws at 5π/4 by
                ' subtraction.
                If rito.SiPuntoSel(PtoTopo.Pos.x + PtoTopo.DimSimb * 0.70710678F * Math.Sin(0.7853981633974483 + PtoTopo.RotSimb), PtoTopo.Pos.y + PtoTopo.DimSimb * 0.70710678F * Math.Cos(0.7853981633974483 + PtoTopo.RotSimb), cdsX, cdsY) Then Snap_i = i : Exit Sub

                ' The text rectangle is tested only when the layer has NomiOFF False and the
                ' rectangle builder returns True. The cursor is converted to real coordinates
                ' first, and only a PtoInside result of 4 counts as a hit.
                If Not Layer.NomiOFF Then
                    OkDraw = RettangoloTestoPuntoTopo2D(PtoTopo, Cont2D)
                    If OkDraw Then
                        If CubeDoc.CubeGeomUtils.PtoInside(Cont2D, 4, R2S2D.ScreenToRealX(cdsX), R2S2D.ScreenToRealY(cdsY), var_global.Teta, False) = 4 Then Snap_i = i : Exit Sub
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Snap_i is expected to be a valid point index, as RicercaPuntiTopo2D reports on a hit;
    ''' nothing here checks for 0. A Nothing BufferGr falls back to BufferGraphicPianta.
    ''' </summary>
    Public Sub EvidenziaPuntoTopo2D(ByVal Snap_i As Integer, ByVal BufferGr As CubeOfficeAppCore.ExtendedGraphics)
        If IsNothing(BufferGr) Then BufferGr = GBuffers.BufferGraphicPianta

        Dim Doc As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim Lays As CubeDoc.CubeLayers = Doc.GetLayers
        Dim PuntiTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo

        ' Alpha 150 makes this brush semi-transparent; it is used only for the filled square in
        ' the PtModoRil branch.
        Dim PenGray As Pen, brushTL As New SolidBrush(Color.FromArgb(150, 250, 0, 250))

        Dim PtoTopo As CubeDoc.CubePuntoTopo

        Dim Puntini(4) As Point, Cont2D(4) As CubeDoc.Types.co2d, i As Integer

        PenGray = New Pen(Color.Gray)
        PenGray.Width = 1
        PenGray.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot

        PtoTopo = PuntiTopo.PointByIndex(Snap_i)
        ' Cont2D is read from index 1 to 4 into Puntini 0 to 3, and repeating the first point in
        ' Puntini(4) makes DrawLines draw all four sides.
        If RettangoloTestoPuntoTopo2D(PtoTopo, Cont2D) = True Then
            For i = 1 To 4
                Puntini(i - 1).X = R2S2D.RealToScreenX(Cont2D(i).x)
                Puntini(i - 1).Y = R2S2D.RealToScreenY(Cont2D(i).y)
            Next
            Puntini(4) = Puntini(0)
            BufferGr.DrawLines(PenGray, Puntini)
        End If

        ' When PtModoRil is False the square is sized in real units by DimSimb, so it scales with
        ' zoom. Otherwise the centre is converted to screen first and the half-diagonal is
        ' PtDimEtic·1.2 pixels, so the square keeps one size on screen and DimSimb only decides
        ' whether it is drawn.
        If rito.PtModoRil = False Then
            If PtoTopo.DimSimb > 0.0F Then
                ' Subtracting offsets at π/4, 3π/4, 5π/4 and 7π/4 plus RotSimb gives a square of
                ' side DimSimb centred on Pos, turned by RotSimb. For RotSimb = 0 and DimSimb = 2
                ' the corners are (x−1, y−1), (x−1, y+1), (x+1, y+1), (x+1, y−1).
                Puntini(0).X = R2S2D.RealToScreenX(PtoTopo.Pos.x - PtoTopo.DimSimb * 0.70710678F * Math.Sin(0.7853981633974483 + PtoTopo.RotSimb))
                Puntini(0).Y = R2S2D.RealToScreenY(PtoTopo.Pos.y - PtoTopo.DimSimb * 0.70710678F * Math.Cos(0.7853981633974483 + PtoTopo.RotSimb))
                Puntini(1).X = R2S2D.RealToScreenX(PtoTopo.Pos.x - PtoTopo.DimSimb * 0.70710678F * Math.Sin(2.356194490192345 + PtoTopo.RotSimb))
                Puntini(1).Y = R2S2D.RealToScreenY(PtoTopo.Pos.y - PtoTopo.DimSimb * 0.70710678F * Math.Cos(2.356194490192345 + PtoTopo.RotSimb))
                Puntini(2).X = R2S2D.RealToScreenX(PtoTopo.Pos.x - PtoTopo.DimSimb * 0.70710678F * Math.Sin(3.9269908169872414 + PtoTopo.RotSimb))
                Puntini(2).Y = R2S2D.RealToScreenY(PtoTopo.Pos.y - PtoTopo.DimSimb * 0.70710678F * Math.Cos(3.9269908169872414 + PtoTopo.RotSimb))
                Puntini(3).X = R2S2D.RealToScreenX(PtoTopo.Pos.x - PtoTopo.DimSimb * 0.70710678F * Math.Sin(5.497787143782138 + PtoTopo.RotSimb))
                Puntini(3).Y = R2S2D.RealToScreenY(PtoTopo.Pos.y - PtoTopo.DimSimb * 0.70710678F * Math.Cos(5.497787143782138 + PtoTopo.RotSimb))
                Puntini(4) = Puntini(0)
                BufferGr.DrawLines(PenGray, Puntini)
            End If
        Else
            If PtoTopo.DimSimb > 0.0F Then
                ' Same angles as above, but the offsets are in pixels and are applied after
                ' conversion, so the y offset works in screen space.
                Puntini(0).X = R2S2D.RealToScreenX(PtoTopo.Pos.x) - rito.PtDimEtic * Math.Sin(0.7853981633974483 + PtoTopo.RotSimb) * 1.2F
                Puntini(0).Y = R2S2D.RealToScreenY(PtoTopo.Pos.y) - rito.PtDimEtic * Math.Cos(0.7853981633974483 + PtoTopo.RotSimb) * 1.2F
                Puntini(1).X = R2S2D.RealToScreenX(PtoTopo.Pos.x) - rito.PtDimEtic * Math.Sin(2.356194490192345 + PtoTopo.RotSimb) * 1.2F
                Puntini(1).Y = R2S2D.RealToScreenY(PtoTopo.Pos.y) - rito.PtDimEtic * Math.Cos(2.356194490192345 + PtoTopo.RotSimb) * 1.2F
                Puntini(2).X = R2S2D.RealToScreenX(PtoTopo.Pos.x) - rito.PtDimEtic * Math.Sin(3.9269908169872414 + PtoTopo.RotSimb) * 1.2F
                Puntini(2).Y = R2S2D.RealToScreenY(PtoTopo.Pos.y) - rito.PtDimEtic * Math.Cos(3.9269908169872414 + PtoTopo.RotSimb) * 1.2F
                Puntini(3).X = R2S2D.RealToScreenX(PtoTopo.Pos.x) - rito.PtDimEtic * Math.Sin(5.497787143782138 + PtoTopo.RotSimb) * 1.2F
                Puntini(3).Y = R2S2D.RealToScreenY(PtoTopo.Pos.y) - rito.PtDimEtic * Math.Cos(5.497787143782138 + PtoTopo.RotSimb) * 1.2F
                Puntini(4) = Puntini(0)
                ' The fill goes first so the gray dotted border stays visible on top of it.
                BufferGr.FillPolygon(brushTL, Puntini)
                BufferGr.DrawLines(PenGray, Puntini)
            End If
        End If

        ' Both the pen and the brush are created on every call, so they are disposed here.
        PenGray.Dispose()
        brushTL.Dispose()
    End Sub

#End Region

    ''' <summary>
    ''' Acts only while the horizontal window is active. Most cases draw with EraDin, a 3-pixel
    ''' dotted pen in the picture box's background colour. Only the Testo case uses the 1-pixel gray
    ''' EvidDin.
    ''' </summary>
    Private Sub EvidenziaDin(ByVal Snap_i As Integer)
        Dim ActiveWin As AppWindowIDs.ActiveWindowEnum = rito.getActiveWindow
        Dim Doc As CubeDoc.CubeEntDisPianta = var_global.getActiveDocument.GetEntDisPianta, Disegno As CubeDoc.Types.Disegno
        Dim EvidDin As Pen, EraDin As Pen

        Dim Np As Integer, Cont2D(4) As CubeDoc.Types.co2d, Punto() As Point

        EraDin = New Pen(PicCADPianta.BackColor)
        EraDin.Width = 3.0F
        EraDin.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot

        EvidDin = New Pen(Color.Gray)
        EvidDin.Width = 1.0F
        EvidDin.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot

        If ActiveWin = AppWindowIDs.ActiveWindowEnum.ActivewinOrizzontale Then
            ' params is used only for its clipper, in the line case.
            Dim params As DisegnaGraficaParams = InitNewDisegnaGraficaParams(GBuffers.BufferGraphicPianta, False, True, False)
            Try
                Disegno = Doc.EntDisPiantaByIndex(Snap_i)

                Select Case Disegno.EntityType()
                    Case CubeDoc.Types.EntityTypeEnum.Linea, CubeDoc.Types.EntityTypeEnum.LineaConSpessore
                        Dim xf0 As Single = R2S2D.RealToScreenX(Disegno.VertexCoords(1).x),
                            yf0 As Single = R2S2D.RealToScreenY(Disegno.VertexCoords(1).y),
                            xf1 As Single = R2S2D.RealToScreenX(Disegno.VertexCoords(2).x),
                            yf1 As Single = R2S2D.RealToScreenY(Disegno.VertexCoords(2).y)
                        ' The line is drawn only when ClipLine returns True for the screen
                        ' endpoints.
                        If params.clipper.ClipLine(xf0, yf0, xf1, yf1) Then
                            GBuffers.BufferGraphicTemp.DrawLine(EraDin, xf0, yf0, xf1, yf1)
                        End If
                    Case CubeDoc.Types.EntityTypeEnum.Cerchio
                        ' Circles and arcs are skipped when the screen radius, VertexCoords(2).x
                        ' times FattScreen, is 3 or less. The centre is VertexCoords(1). The box's
                        ' top-left corner comes from the real point (cx − r, cy + r), and each
                        ' side is 2r·FattScreen.
                        If Disegno.VertexCoords(2).x * R2S2D.FattScreen > 3 Then
                            GBuffers.BufferGraphicTemp.DrawEllipse(EraDin, R2S2D.RealToScreenX(Disegno.VertexCoords(1).x - Disegno.VertexCoords(2).x), R2S2D.RealToScreenY(Disegno.VertexCoords(1).y + Disegno.VertexCoords(2).x), Disegno.VertexCoords(2).x * 2 * R2S2D.FattScreen, Disegno.VertexCoords(2).x * 2 * R2S2D.FattScreen)
                        End If
                    Case CubeDoc.Types.EntityTypeEnum.Arco
                        If Disegno.VertexCoords(2).x * R2S2D.FattScreen > 3 Then
                            ' The start angle is in VertexCoords(2).y and the sweep is in
                            ' VertexCoords(2).z, both converted from radians to degrees for
                            ' DrawArc.
                            GBuffers.BufferGraphicTemp.DrawArc(EraDin, R2S2D.RealToScreenX(Disegno.VertexCoords(1).x - Disegno.VertexCoords(2).x), R2S2D.RealToScreenY(Disegno.VertexCoords(1).y + Disegno.VertexCoords(2).x), Disegno.VertexCoords(2).x * 2 * R2S2D.FattScreen, Disegno.VertexCoords(2).x * 2 * R2S2D.FattScreen, Disegno.VertexCoords(2).y * 180.0F / Math.PI, Disegno.VertexCoords(2).z * 180.0F / Math.PI)
                        End If
                    Case CubeDoc.Types.EntityTypeEnum.Punto
                        ' A Punto becomes a one-pixel diagonal line starting at its screen
                        ' position.
                        GBuffers.BufferGraphicTemp.DrawLine(EraDin, R2S2D.RealToScreenX(Disegno.VertexCoords(1).x), R2S2D.RealToScreenY(Disegno.VertexCoords(1).y), R2S2D.RealToScreenX(Disegno.VertexCoords(1).x) + 1, R2S2D.RealToScreenY(Disegno.VertexCoords(1).y) + 1)
                    Case CubeDoc.Types.EntityTypeEnum.Spline
                        ' Vertices 1 to Num fill Punto 0 to Num−1, and VertexCoords(0).x serves as
                        ' the curve tension.
                        ReDim Punto(Disegno.Num - 1)

                        For Np = 1 To Disegno.Num
                            Punto(Np - 1).X = R2S2D.RealToScreenX(Disegno.VertexCoords(Np).x)
                            Punto(Np - 1).Y = R2S2D.RealToScreenY(Disegno.VertexCoords(Np).y)
                        Next

                        ' With Flags 0 the curve stays open. Otherwise the last screen point is
                        ' dropped before DrawClosedCurve, which joins the ends itself.
                        If Disegno.Flags = 0 Then
                            GBuffers.BufferGraphicTemp.DrawCurve(EraDin, Punto, Disegno.VertexCoords(0).x)
                        Else
                            ReDim Preserve Punto(Punto.GetUpperBound(0) - 1)
                            GBuffers.BufferGraphicTemp.DrawClosedCurve(EraDin, Punto, Disegno.VertexCoords(0).x, System.Drawing.Drawing2D.FillMode.Alternate)
                        End If
                    Case CubeDoc.Types.EntityTypeEnum.Campitura, CubeDoc.Types.EntityTypeEnum.Poligono, CubeDoc.Types.EntityTypeEnum.Rettangolo, CubeDoc.Types.EntityTypeEnum.PoligonoSpline, CubeDoc.Types.EntityTypeEnum.PoligonoBSpline, CubeDoc.Types.EntityTypeEnum.SegUtente
                        ReDim Punto(Disegno.Num - 1)

                        For Np = 1 To Disegno.Num
                            Punto(Np - 1).X = R2S2D.RealToScreenX(Disegno.VertexCoords(Np).x)
                            Punto(Np - 1).Y = R2S2D.RealToScreenY(Disegno.VertexCoords(Np).y)
                        Next

                        ' These types are drawn as an open polyline through their Num vertices.
                        ' DrawLines joins only consecutive points, so the closing side appears
                        ' only if the data repeat the first vertex.
                        GBuffers.BufferGraphicTemp.DrawLines(EraDin, Punto)
                    Case CubeDoc.Types.EntityTypeEnum.Pvertice
                        ' Vertices 1 to 3 are closed by repeating the first point, giving a
                        ' triangle.
                        ReDim Punto(3)

                        For Np = 1 To 3
                            Punto(Np - 1).X = R2S2D.RealToScreenX(Disegno.VertexCoords(Np).x)
                            Punto(Np - 1).Y = R2S2D.RealToScreenY(Disegno.VertexCoords(Np).y)
                        Next
                        Punto(3) = Punto(0)
                        GBuffers.BufferGraphicTemp.DrawLines(EraDin, Punto)
                    Case CubeDoc.Types.EntityTypeEnum.Testo
                        ' rito.RettangoloTesto fills Cont2D(1) to Cont2D(4) with the text's
                        ' rectangle, which is closed the same way as in EvidenziaPuntoTopo2D.
                        rito.RettangoloTesto(Disegno, Cont2D)
                        ReDim Punto(4)
                        For Np = 1 To 4
                            Punto(Np - 1).X = R2S2D.RealToScreenX(Cont2D(Np).x)
                            Punto(Np - 1).Y = R2S2D.RealToScreenY(Cont2D(Np).y)
                        Next
                        Punto(4) = Punto(0)
                        GBuffers.BufferGraphicTemp.DrawLines(EvidDin, Punto)
                    Case CubeDoc.Types.EntityTypeEnum.Quotatura
                        ' Np += 1 plus the step of Next gives Np = 1, 3, 5, so three separate
                        ' segments are drawn: 1–2, 3–4 and 5–6.
                        For Np = 1 To 5
                            GBuffers.BufferGraphicTemp.DrawLine(EraDin, R2S2D.RealToScreenX(Disegno.VertexCoords(Np).x), R2S2D.RealToScreenY(Disegno.VertexCoords(Np).y), R2S2D.RealToScreenX(Disegno.VertexCoords(Np + 1).x), R2S2D.RealToScreenY(Disegno.VertexCoords(Np + 1).y))
                            Np += 1
                        Next
                End Select
            Catch ex As Exception
                ' Any exception from the entity lookup or from drawing is shown with messages 475
                ' and 458. Execution then continues and the pens are still disposed.
                MessageBox.Show(ex.Message + vbNewLine + MsgLoader.GetMsg(475), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        ' Both pens are disposed on every path, including when the horizontal window is not
        ' active.
        EvidDin.Dispose()
        EraDin.Dispose()
    End Sub

End Class

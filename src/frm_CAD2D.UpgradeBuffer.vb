' Draws the plan view's CAD entities into an off-screen buffer (GBuffers) and copies that buffer
' onto the PicCADPianta picture box. MakePenBrush sets up the pen and brush for one entity from
' its own colour, thickness and line type, or from its layer's when the entity value is -1. It
' also returns the line-type index, which DisegnaLineeConMotivo uses to repeat the line type's
' motif along each segment through DisegnaMotivoLinea. DisegnaTerminazioniQuotatura draws
' dimension end marks, and RealToScreenClippedLine converts a segment to screen space and clips
' it. All of these read the active document's layers and line table and convert coordinates
' through R2S2D. Callers draw into the buffer first and then call UpgradeWindowsBitmap to show the
' result.
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeNativeUtils
Imports CubeNativeUtilsInterop
Imports CubeOfficeAppCore
Imports AppShared

Partial Public Class frm_CAD2D
    Inherits System.Windows.Forms.Form


    Public Sub UpgradeWindowsBitmap()
        'Copia il buffer principale nel bitmap usato per l'aggiornamento interfaccia
        If Not IsNothing(GBuffers.BufferBitmapPianta) Then
            ' Draws through a temporary Graphics from CreateGraphics, so the image is not kept by
            ' the control: a later repaint of PicCADPianta wipes it unless this method runs again.
            Using g As Graphics = Me.PicCADPianta.CreateGraphics
                g.DrawImage(GBuffers.BufferBitmapPianta, 0, 0)
            End Using
        End If


    End Sub

    ''' <summary>
    ''' Penna and BrushGen are updated in place. ESpess, EClr and ETl return the resolved thickness,
    ''' colour index and line type, and idLine returns the index into the line table, with 0 meaning
    ''' a solid line. NumLine is how many line-table entries are searched.
    ''' </summary>
    Public Sub MakePenBrush(ByRef Penna As Pen, ByRef BrushGen As SolidBrush, ByVal EntCAD As Disegno, ByVal NumLine As Short, ByRef idLine As Short, ByRef ESpess As Short, ByRef EClr As Short, ByRef ETl As Short)
        Dim adoc As CubeDocument = getActiveDocument()
        Dim lay As CubeLayers = adoc.GetLayers()
        Dim elt As CubeLineTable = adoc.GetLineTable()

        Dim LayD As Layer = lay.LayerByIndex(EntCAD.Layer)
        ' When screen thicknesses are off, the pen width is not changed here and ESpess is
        ' reported as 1.
        If rito.SpessoriVideo Then
            If EntCAD.Spessore = -1 Then
                Penna.Width = LayD.Spessore
                ESpess = LayD.Spessore
            Else
                Penna.Width = EntCAD.Spessore
                ESpess = EntCAD.Spessore
            End If
        Else
            ESpess = 1
        End If


        ' A pen of width zero is raised to one pixel.
        If Penna.Width = 0 Then
            Penna.Width = 1
        End If

        If EntCAD.Colore = -1 Then
            Penna.Color = AppShared.GlobalColorTable.ColorTable(LayD.Colore)
            If EntCAD.EntityType = EntityTypeEnum.CP_ENT_MARKER Then
                ' Markers keep their fill opacity in the Y of their first vertex. For example, 128
                ' gives a half-transparent fill, while -5 or 300 fall outside 0–255 and become
                ' fully opaque 255.
                Dim al As Short = Convert.ToInt16(EntCAD.VertexCoords(0).y)

                If al < 0 Or al > 255 Then
                    al = 255
                End If

                BrushGen.Color = Color.FromArgb(al, AppShared.GlobalColorTable.ColorTable(LayD.Colore).R, AppShared.GlobalColorTable.ColorTable(LayD.Colore).G, AppShared.GlobalColorTable.ColorTable(LayD.Colore).B)
                ' -2 tells the caller that the fill colour carries its own alpha and is not a
                ' plain colour-table index.
                EClr = -2
            Else
                BrushGen.Color = AppShared.GlobalColorTable.ColorTable(LayD.Colore)
                EClr = LayD.Colore
            End If
        Else
            Penna.Color = AppShared.GlobalColorTable.ColorTable(EntCAD.Colore)
            If EntCAD.EntityType = EntityTypeEnum.CP_ENT_MARKER Then
                Dim al As Short = Convert.ToInt16(EntCAD.VertexCoords(0).y)

                If al < 0 Or al > 255 Then
                    al = 255
                End If

                BrushGen.Color = Color.FromArgb(al, AppShared.GlobalColorTable.ColorTable(EntCAD.Colore).R, AppShared.GlobalColorTable.ColorTable(EntCAD.Colore).G, AppShared.GlobalColorTable.ColorTable(EntCAD.Colore).B)
                EClr = -2
            Else
                BrushGen.Color = AppShared.GlobalColorTable.ColorTable(EntCAD.Colore)
                EClr = EntCAD.Colore
            End If
        End If
        ' The index stays 0 when the entity is a nameplate, when no table entry has the wanted
        ' type, or when the match is entry 0. In all three cases the pen is made solid below.
        idLine = 0

        If EntCAD.EntityType <> EntityTypeEnum.CP_ENT_NAMEPLATE Then

            If EntCAD.TipoLin = -1 Then
                ' Linear search: the first entry whose Tipo equals the layer's line type wins.
                For j As Short = 0 To NumLine - 1
                    If elt.LineTypeByIndex(j).Tipo = LayD.Tipo_linea Then
                        idLine = j
                        Exit For
                    End If
                Next
                ETl = LayD.Tipo_linea
            Else
                For j As Short = 0 To NumLine - 1
                    If elt.LineTypeByIndex(j).Tipo = EntCAD.TipoLin Then
                        idLine = j
                        Exit For
                    End If
                Next
                ETl = EntCAD.TipoLin
            End If
        End If
        If idLine = 0 Then
            Penna.DashStyle = Drawing2D.DashStyle.Solid
            Penna.EndCap = Drawing2D.LineCap.Flat
            Penna.StartCap = Drawing2D.LineCap.Flat
            Exit Sub
        End If
        Dim Tl As CubeDoc.Types.TipoLinea = elt.LineTypeByIndex(idLine)
        ' Only single-cap line types become a GDI+ dash pattern. Multi-cap types keep a solid pen,
        ' and their motif is drawn separately by DisegnaLineeConMotivo.
        If Not Tl.MultiCaps Then
            Dim DashV(Tl.Pattern.GetUpperBound(0)) As Single
            For i As Short = 0 To CType(Tl.Pattern.GetUpperBound(0), Short)
                ' Each pattern length is scaled by the screen factor and the layer's line-type
                ' scale. For example, pattern {2, 1} with FattScreen 3 and scale 0.5 gives {3,
                ' 1.5}. GDI+ then also multiplies these by the pen width.
                DashV(i) = Tl.Pattern(i) * R2S2D.FattScreen * LayD.LineTypeScale
            Next
            ' If the pen rejects the computed pattern, the catch falls back to a solid pen rather
            ' than failing the whole draw.
            Try
                Penna.DashStyle = Drawing2D.DashStyle.Custom
                Penna.DashCap = Drawing2D.DashCap.Flat
                Penna.DashPattern = DashV
                Penna.EndCap = Drawing2D.LineCap.Flat
                Penna.StartCap = Drawing2D.LineCap.Flat
            Catch ex As Exception
                Penna.DashStyle = Drawing2D.DashStyle.Solid
                Penna.EndCap = Drawing2D.LineCap.Flat
                Penna.StartCap = Drawing2D.LineCap.Flat
            End Try
        Else
            Penna.DashStyle = Drawing2D.DashStyle.Solid
            Penna.EndCap = Drawing2D.LineCap.Flat
            Penna.StartCap = Drawing2D.LineCap.Flat
        End If
    End Sub

    ''' <summary>
    ''' Draws one copy of the line type's motif with its origin at ptoLin. All segments are gathered
    ''' into a single path, so the motif is drawn in one call.
    ''' </summary>
    Public Sub DisegnaMotivoLinea(ByVal ptoLin As co2d, ByVal idLine As Short, ByVal ScalaTL As Single, ByVal az As Double, ByVal gr As ExtendedGraphics, ByVal Penna As Pen, Optional ByVal HFinc As Short = 0)
        Dim elt As CubeLineTable = getActiveDocument().GetLineTable()
        Dim gp As New Drawing2D.GraphicsPath
        ThpCAD.AzimutToDirez(az)
        Dim Tl As CubeDoc.Types.TipoLinea = elt.LineTypeByIndex(idLine)
        ' The pattern is read four values at a time as one segment (u1, v1, u2, v2), so its length
        ' is expected to be a multiple of four. The v axis runs along direction az and the u axis
        ' runs across it. With az = 0, (u=0, v=1) maps to one unit further along the line and
        ' (u=1, v=0) to one unit sideways, each multiplied by ScalaTL.
        For i As Short = 0 To CType(Tl.Pattern.GetUpperBound(0), Short) Step 4
            Dim x1 As Single = R2S2D.RealToScreenX(ptoLin.x + Tl.Pattern(i) * Math.Cos(az) * ScalaTL + Tl.Pattern(i + 1) * Math.Sin(az) * ScalaTL)
            Dim y1 As Single = R2S2D.RealToScreenY(ptoLin.y - Tl.Pattern(i) * Math.Sin(az) * ScalaTL + Tl.Pattern(i + 1) * Math.Cos(az) * ScalaTL)
            Dim x2 As Single = R2S2D.RealToScreenX(ptoLin.x + Tl.Pattern(i + 2) * Math.Cos(az) * ScalaTL + Tl.Pattern(i + 3) * Math.Sin(az) * ScalaTL)
            Dim y2 As Single = R2S2D.RealToScreenY(ptoLin.y - Tl.Pattern(i + 2) * Math.Sin(az) * ScalaTL + Tl.Pattern(i + 3) * Math.Cos(az) * ScalaTL)
            gp.AddLine(x1, y1, x2, y2)
            ' Each segment is closed as its own figure, so the segments are not joined to each
            ' other.
            gp.CloseFigure()
        Next
        gr.DrawPath(Penna, gp)
        gp.Dispose()
    End Sub


    ''' <summary>
    ''' xy holds a real-space segment as x1, y1, x2, y2. It is overwritten with screen coordinates
    ''' before clipping, so the caller's array is in screen space afterwards whatever ClipLine
    ''' returns. The result is the clipper's answer.
    ''' </summary>
    Friend Function RealToScreenClippedLine(ByVal clipper As Clipper2D, ByRef xy As Double()) As Boolean
        Dim ax As Double = Me.R2S2D.RealToScreenX(xy(0))
        Dim ay As Double = Me.R2S2D.RealToScreenY(xy(1))
        Dim bx As Double = Me.R2S2D.RealToScreenX(xy(2))
        Dim by As Double = Me.R2S2D.RealToScreenY(xy(3))

        'effettua il clipping della linea
        xy(0) = ax
        xy(1) = ay
        xy(2) = bx
        xy(3) = by
        Return clipper.ClipLine(xy(0), xy(1), xy(2), xy(3))

    End Function


    ''' <summary>
    ''' TipoLin chooses the end-mark style drawn at VertexCoords(1) and VertexCoords(2), and
    ''' VertexCoords(0).z gives the mark size. Values 1, 3 and 5 draw arrows, 2 filled dots, 4
    ''' hollow circles and 6 oblique ticks. Any other value draws nothing.
    ''' </summary>
    Friend Sub DisegnaTerminazioniQuotatura(ByVal EntCAD As Disegno, ByVal BrushGen As SolidBrush, ByVal Penna As Pen, ByVal BufferGraphic As ExtendedGraphics)
        Select Case EntCAD.TipoLin
            Case 1, 3, 5 'Freccia
                Dim PTriang(2) As Point
                PTriang(0).X = CInt(R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x))
                PTriang(0).Y = CInt(R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y))
                Dim dx As Double = EntCAD.VertexCoords(2).x - EntCAD.VertexCoords(1).x
                Dim dy As Double = EntCAD.VertexCoords(2).y - EntCAD.VertexCoords(1).y
                Dim az As Double
                ThpCAD.Azimut(dx, dy, az)
                ' The two base corners lie one size-length back from the tip, at a fixed angle on
                ' either side of the direction from the first point towards the second.
                PTriang(1).X = CInt(R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x + EntCAD.VertexCoords(0).z * Math.Sin(az - 0.26166701316833496)))
                PTriang(1).Y = CInt(R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y + EntCAD.VertexCoords(0).z * Math.Cos(az - 0.26166701316833496)))
                PTriang(2).X = CInt(R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x + EntCAD.VertexCoords(0).z * Math.Sin(az + 0.26166701316833496)))
                PTriang(2).Y = CInt(R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y + EntCAD.VertexCoords(0).z * Math.Cos(az + 0.26166701316833496)))
                ' 1 fills the triangle, 3 outlines it, and 5 draws only the two sides from the
                ' tip, leaving an open arrow.
                If EntCAD.TipoLin = 1 Then
                    BufferGraphic.FillPolygon(BrushGen, PTriang)
                ElseIf EntCAD.TipoLin = 3 Then
                    BufferGraphic.DrawPolygon(Penna, PTriang)
                Else
                    BufferGraphic.DrawLine(Penna, PTriang(0), PTriang(1))
                    BufferGraphic.DrawLine(Penna, PTriang(0), PTriang(2))
                End If

                ' The second arrow points the opposite way, so the azimuth is turned by π and
                ' brought back into the 0–2π range. The ±offsets are swapped so the corners keep
                ' the same order.
                az += Math.PI
                If az > Math.PI * 2 Then
                    az -= Math.PI * 2
                End If
                PTriang(0).X = CInt(R2S2D.RealToScreenX(EntCAD.VertexCoords(2).x))
                PTriang(0).Y = CInt(R2S2D.RealToScreenY(EntCAD.VertexCoords(2).y))
                PTriang(1).X = CInt(R2S2D.RealToScreenX(EntCAD.VertexCoords(2).x + EntCAD.VertexCoords(0).z * Math.Sin(az + 0.26166701316833496)))
                PTriang(1).Y = CInt(R2S2D.RealToScreenY(EntCAD.VertexCoords(2).y + EntCAD.VertexCoords(0).z * Math.Cos(az + 0.26166701316833496)))
                PTriang(2).X = CInt(R2S2D.RealToScreenX(EntCAD.VertexCoords(2).x + EntCAD.VertexCoords(0).z * Math.Sin(az - 0.26166701316833496)))
                PTriang(2).Y = CInt(R2S2D.RealToScreenY(EntCAD.VertexCoords(2).y + EntCAD.VertexCoords(0).z * Math.Cos(az - 0.26166701316833496)))
                If EntCAD.TipoLin = 1 Then
                    BufferGraphic.FillPolygon(BrushGen, PTriang)
                ElseIf EntCAD.TipoLin = 3 Then
                    BufferGraphic.DrawPolygon(Penna, PTriang)
                Else
                    BufferGraphic.DrawLine(Penna, PTriang(0), PTriang(1))
                    BufferGraphic.DrawLine(Penna, PTriang(0), PTriang(2))
                End If
            Case 2
                ' The ellipse corner is moved by half the size on both axes around the end point.
                ' Its width and height are the size multiplied by FattScreen, so it turns into
                ' screen pixels.
                BufferGraphic.FillEllipse(BrushGen, R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x - EntCAD.VertexCoords(0).z / 2), R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y + EntCAD.VertexCoords(0).z / 2), CSng(EntCAD.VertexCoords(0).z * R2S2D.FattScreen), CSng(EntCAD.VertexCoords(0).z * R2S2D.FattScreen))
                BufferGraphic.FillEllipse(BrushGen, R2S2D.RealToScreenX(EntCAD.VertexCoords(2).x - EntCAD.VertexCoords(0).z / 2), R2S2D.RealToScreenY(EntCAD.VertexCoords(2).y + EntCAD.VertexCoords(0).z / 2), CSng(EntCAD.VertexCoords(0).z * R2S2D.FattScreen), CSng(EntCAD.VertexCoords(0).z * R2S2D.FattScreen))
            Case 4
                BufferGraphic.DrawEllipse(Penna, R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x - EntCAD.VertexCoords(0).z / 2), R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y + EntCAD.VertexCoords(0).z / 2), CSng(EntCAD.VertexCoords(0).z * R2S2D.FattScreen), CSng(EntCAD.VertexCoords(0).z * R2S2D.FattScreen))
                BufferGraphic.DrawEllipse(Penna, R2S2D.RealToScreenX(EntCAD.VertexCoords(2).x - EntCAD.VertexCoords(0).z / 2), R2S2D.RealToScreenY(EntCAD.VertexCoords(2).y + EntCAD.VertexCoords(0).z / 2), CSng(EntCAD.VertexCoords(0).z * R2S2D.FattScreen), CSng(EntCAD.VertexCoords(0).z * R2S2D.FattScreen))
            Case 6
                Dim PTick(1) As Point
                Dim dx As Double = EntCAD.VertexCoords(2).x - EntCAD.VertexCoords(1).x
                Dim dy As Double = EntCAD.VertexCoords(2).y - EntCAD.VertexCoords(1).y
                Dim az As Double
                ThpCAD.Azimut(dx, dy, az)
                ' Each tick has the mark size as its length and is centred on the end point. It is
                ' tilted π/4 from the dimension direction, and both ends get the same tilt.
                PTick(0).X = CInt(R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x + EntCAD.VertexCoords(0).z / 2 * Math.Sin(az - Math.PI / 4)))
                PTick(0).Y = CInt(R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y + EntCAD.VertexCoords(0).z / 2 * Math.Cos(az - Math.PI / 4)))
                PTick(1).X = CInt(R2S2D.RealToScreenX(EntCAD.VertexCoords(1).x - EntCAD.VertexCoords(0).z / 2 * Math.Sin(az - Math.PI / 4)))
                PTick(1).Y = CInt(R2S2D.RealToScreenY(EntCAD.VertexCoords(1).y - EntCAD.VertexCoords(0).z / 2 * Math.Cos(az - Math.PI / 4)))
                BufferGraphic.DrawLine(Penna, PTick(0), PTick(1))
                PTick(0).X = CInt(R2S2D.RealToScreenX(EntCAD.VertexCoords(2).x + EntCAD.VertexCoords(0).z / 2 * Math.Sin(az - Math.PI / 4)))
                PTick(0).Y = CInt(R2S2D.RealToScreenY(EntCAD.VertexCoords(2).y + EntCAD.VertexCoords(0).z / 2 * Math.Cos(az - Math.PI / 4)))
                PTick(1).X = CInt(R2S2D.RealToScreenX(EntCAD.VertexCoords(2).x - EntCAD.VertexCoords(0).z / 2 * Math.Sin(az - Math.PI / 4)))
                PTick(1).Y = CInt(R2S2D.RealToScreenY(EntCAD.VertexCoords(2).y - EntCAD.VertexCoords(0).z / 2 * Math.Cos(az - Math.PI / 4)))
                BufferGraphic.DrawLine(Penna, PTick(0), PTick(1))
        End Select
    End Sub

    ''' <summary>
    ''' The entity's vertices run from index 1 to Num. Each pair of neighbouring vertices is one
    ''' segment, and the line type's motif is repeated along it every LineTypeScale.
    ''' </summary>
    Friend Sub DisegnaLineeConMotivo(ByVal BufferGraphic As ExtendedGraphics, ByVal EntCad As Disegno, ByVal Penna As Pen, ByVal idLine As Short)

        ' 20110506 abbassamento di livello delle operazioni sul document
        Dim adoc As CubeDocument = getActiveDocument()
        Dim lay As CubeLayers = adoc.GetLayers()
        Dim elt As CubeLineTable = adoc.GetLineTable()

        Dim LayD As Layer = lay.LayerByIndex(EntCad.Layer)

        Dim Tl As CubeDoc.Types.TipoLinea = elt.LineTypeByIndex(idLine)
        'Funzione che viene utilizzata per disegnare le linee con uno stile...
        For i As Integer = 1 To EntCad.Num - 1
            Dim dx As Double = EntCad.VertexCoords(i + 1).x - EntCad.VertexCoords(i).x
            Dim dy As Double = EntCad.VertexCoords(i + 1).y - EntCad.VertexCoords(i).y
            Dim az As Double
            ThpCAD.Azimut(dx, dy, az)
            Dim LineLen As Double = Math.Sqrt(dx * dx + dy * dy)
            Dim k As Double
            ' When the loop ends, k holds the first position past the last motif. With LineLen 10
            ' and scale 3, motifs start at 0, 3 and 6 and k ends at 9, leaving 1. A segment
            ' shorter than one scale gets no motif, and k stays 0.
            For k = 0 To LineLen - LayD.LineTypeScale Step LayD.LineTypeScale
                Dim p2 As co2d
                p2.x = EntCad.VertexCoords(i).x + k * Math.Sin(az)
                p2.y = EntCad.VertexCoords(i).y + k * Math.Cos(az)
                DisegnaMotivoLinea(p2, idLine, LayD.LineTypeScale, az, BufferGraphic, Penna, 1)
            Next
            ' TipoRacc decides what to do with the leftover LineLen - k. Leftovers no larger than
            ' Teta are ignored, and style 0 always ignores them.
            Select Case Tl.TipoRacc
                Case 0
                Case 1 'tronca
                    If LineLen - k > var_global.Teta Then
                        Dim p2 As co2d
                        ' One more motif is placed so it ends exactly at the segment end,
                        ' overlapping the previous one.
                        p2.x = EntCad.VertexCoords(i).x + (LineLen - LayD.LineTypeScale) * Math.Sin(az)
                        p2.y = EntCad.VertexCoords(i).y + (LineLen - LayD.LineTypeScale) * Math.Cos(az)
                        DisegnaMotivoLinea(p2, idLine, LayD.LineTypeScale, az, BufferGraphic, Penna, 1)
                    End If
                Case 2 'Copri
                    If LineLen - k > var_global.Teta Then
                        ' The leftover is filled with a plain straight line from k to the segment
                        ' end.
                        BufferGraphic.DrawLine(Penna, R2S2D.RealToScreenX(EntCad.VertexCoords(i).x + k * Math.Sin(az)), R2S2D.RealToScreenY(EntCad.VertexCoords(i).y + k * Math.Cos(az)), R2S2D.RealToScreenX(EntCad.VertexCoords(i).x + LineLen * Math.Sin(az)), R2S2D.RealToScreenY(EntCad.VertexCoords(i).y + LineLen * Math.Cos(az)))
                    End If
                Case 3 'Adatta
                    If LineLen - k > var_global.Teta Then
                        Dim p2 As co2d
                        ' One more motif is started at the segment end itself, so it runs past the
                        ' end vertex.
                        p2.x = EntCad.VertexCoords(i).x + LineLen * Math.Sin(az)
                        p2.y = EntCad.VertexCoords(i).y + LineLen * Math.Cos(az)
                        DisegnaMotivoLinea(p2, idLine, LayD.LineTypeScale, az, BufferGraphic, Penna, 1)
                    End If
            End Select
        Next

    End Sub


#Region "buffer punti topografici"

    ''' <summary>
    ''' Aggiorna l'indice del punto topografico specificato, all'interno della mappa di selezione
    ''' </summary>
    ''' <param name="idxP">indice del punto topografico</param>
    ''' <remarks></remarks>
    Public Sub UpgradeBufferPuntoTopo2D(ByVal idxP As Integer)
        ' The picture box's background colour and the current label size and survey-mode settings
        ' are passed through, and the work is done on the shared plan buffer.
        GrafPianta.UpgradeBufferPuntoTopo2D(GBuffers.BufferGraphicPianta, idxP, PicCADPianta.BackColor, rito.PtDimEtic, rito.PtModoRil)
    End Sub

    ''' <summary>
    ''' Aggiorna l'indice del contorno specificato, all'interno della mappa di selezione
    ''' </summary>
    ''' <param name="idxC">indice del contorno</param>
    ''' <remarks></remarks>
    Public Sub UpgradeBufferContorno2D(ByVal idxC As Integer)
        ' Writes into the same plan buffer graphics as the topographic points, so the change only
        ' appears on screen after UpgradeWindowsBitmap.
        GrafPianta.UpgradeBufferContorno2D(GBuffers.BufferGraphicPianta, idxC)
    End Sub

#End Region

End Class

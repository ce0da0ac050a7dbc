' Selects drawing entities, survey points and contours that fall inside a rectangular window given
' by CmdExternalData.P1Click and P2Click, and provides the grip drawing, grip editing,
' screen-limit tests and label-rectangle geometry used for survey points in the 2D plan view.
' SelezioneConFinestra only sets Sel flags on objects of the active document and then calls
' RigeneraGrafica to redraw. ModificaByGripsPuntoTopo writes an undo record before it changes the
' point, according to rito.TipoGrips, and resets that value afterwards. All world-to-screen
' conversions go through Me.R2S2D, so its scale FattScreen must be current before any of these
' members run.
Imports System
Imports System.IO
Imports System.Math
Imports CubeOfficeAppCore.CmdInputState
Imports AppShared
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeOfficeAppCore

Partial Public Class frm_CAD2D
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Window selection: every visible, unlocked and not yet selected object is tested against the
    ''' window, and an object whose checked points all lie inside it gets Sel set. When Intersez is
    ''' True, an object is also selected if one of its segments crosses one of the four window
    ''' sides, or, for circles and ellipses, if a side meets the circle. The tests read P1Click as
    ''' the minimum corner and P2Click as the maximum corner; with the corners the other way round
    ''' no point passes the inside test. Objects are only ever selected here, never deselected.
    ''' </summary>
    Private Sub SelezioneConFinestra(ByVal entGrafiche As CubeEntDisPianta, _
                                     ByVal Intersez As Boolean)
        Dim ar As Integer
        Dim ints, inti As Integer
        Dim int2 As Short
        Dim X, Y, PX, PY As Double

        Dim ActiveDoc As CubeDocument = var_global.getActiveDocument
        Dim Layers As CubeLayers = ActiveDoc.GetLayers
        Dim PuntiTopo As CubePuntiTopo = ActiveDoc.GetPuntiTopo
        Dim Contorni As CubeContorni = ActiveDoc.GetContorni

        Dim CmdIS As CmdInputStateHolder = rito.CmdIS

        ' The wait cursor is set by hand and put back to Cursors.Default after the redraw at the
        ' end of the method.
        Cursor.Current = Cursors.WaitCursor
        'Disegno
        ar = entGrafiche.GetCount
        For ints = 1 To ar
            Dim DisCur As Disegno = entGrafiche.EntDisPiantaByIndex(ints)
            Dim Lay As Layer = Layers.LayerByIndex(DisCur.Layer)
            ' Entities already selected are skipped, so the block propagation further down runs
            ' only for entities selected during this call.
            If Lay.Visibile And Not Lay.Bloccato And Not DisCur.Sel And DisCur.Tipo > EntityTypeEnum.Nullo Then
                Select Case DisCur.Tipo
                    Case EntityTypeEnum.Retta, EntityTypeEnum.PLine, EntityTypeEnum.Spline, EntityTypeEnum.Polilinea, EntityTypeEnum.Polygon, EntityTypeEnum.DimensioneIP, EntityTypeEnum.DimensioneVL, EntityTypeEnum.Solido
                        ' Exit For at the first vertex outside the window leaves inti at or below
                        ' Num, so inti > Num afterwards means every vertex was inside. For
                        ' example, with Num = 3 and all vertices inside, the loop ends with inti =
                        ' 4. With Num = 0 the body never runs, inti stays 1 and the entity counts
                        ' as inside.
                        For inti = 1 To DisCur.Num
                            If Not (DisCur.VertexCoords(inti).x <= CmdExternalData.P2Click.x And DisCur.VertexCoords(inti).x >= CmdExternalData.P1Click.x And DisCur.VertexCoords(inti).y <= CmdExternalData.P2Click.y And DisCur.VertexCoords(inti).y >= CmdExternalData.P1Click.y) Then
                                Exit For
                            End If
                        Next
                        If inti > DisCur.Num Then
                            DisCur.Sel = True
                        End If
                        If Intersez Then
                            ' Each segment from vertex inti to inti + 1 is tested against the
                            ' window sides in the order left (P1.x from P1.y to P2.y), top (P2.y),
                            ' right (P2.x) and bottom (P1.y). The first crossing selects the
                            ' entity and ends the loop; PX and PY only receive the crossing point.
                            For inti = 1 To DisCur.Num - 1
                                'PX, PY = coordinate intersezione
                                If fCAD.real_intersection(DisCur.VertexCoords(inti).x, DisCur.VertexCoords(inti).y, DisCur.VertexCoords(inti + 1).x, DisCur.VertexCoords(inti + 1).y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, PX, PY) Then
                                    DisCur.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DisCur.VertexCoords(inti).x, DisCur.VertexCoords(inti).y, DisCur.VertexCoords(inti + 1).x, DisCur.VertexCoords(inti + 1).y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, PX, PY) Then
                                    DisCur.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DisCur.VertexCoords(inti).x, DisCur.VertexCoords(inti).y, DisCur.VertexCoords(inti + 1).x, DisCur.VertexCoords(inti + 1).y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, PX, PY) Then
                                    DisCur.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DisCur.VertexCoords(inti).x, DisCur.VertexCoords(inti).y, DisCur.VertexCoords(inti + 1).x, DisCur.VertexCoords(inti + 1).y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, PX, PY) Then
                                    DisCur.Sel = True
                                    Exit For
                                End If
                            Next
                        End If
                    ' Rectangles are tested on vertices 1 to 3 only, both for containment and for
                    ' crossing.
                    Case EntityTypeEnum.Rettangolo
                        For inti = 1 To 3
                            If Not (DisCur.VertexCoords(inti).x <= CmdExternalData.P2Click.x And DisCur.VertexCoords(inti).x >= CmdExternalData.P1Click.x And DisCur.VertexCoords(inti).y <= CmdExternalData.P2Click.y And DisCur.VertexCoords(inti).y >= CmdExternalData.P1Click.y) Then
                                Exit For
                            End If
                        Next
                        If inti > 3 Then
                            DisCur.Sel = True
                        End If
                        If Intersez Then
                            For inti = 1 To 3
                                ' int2 wraps from 4 back to 1, so the edges tested are 1-2, 2-3
                                ' and 3-1.
                                int2 = inti + 1
                                If int2 = 4 Then int2 = 1
                                'PX, PY = coordinate intersezione()
                                If fCAD.real_intersection(DisCur.VertexCoords(inti).x, DisCur.VertexCoords(inti).y, DisCur.VertexCoords(int2).x, DisCur.VertexCoords(int2).y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, PX, PY) Then
                                    DisCur.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DisCur.VertexCoords(inti).x, DisCur.VertexCoords(inti).y, DisCur.VertexCoords(int2).x, DisCur.VertexCoords(int2).y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, PX, PY) Then
                                    DisCur.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DisCur.VertexCoords(inti).x, DisCur.VertexCoords(inti).y, DisCur.VertexCoords(int2).x, DisCur.VertexCoords(int2).y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, PX, PY) Then
                                    DisCur.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DisCur.VertexCoords(inti).x, DisCur.VertexCoords(inti).y, DisCur.VertexCoords(int2).x, DisCur.VertexCoords(int2).y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, PX, PY) Then
                                    DisCur.Sel = True
                                    Exit For
                                End If
                            Next
                        End If
                    Case EntityTypeEnum.Cerchio, EntityTypeEnum.Ellisse
                        'cerchio
                        If DisCur.VertexCoords(1).x - DisCur.VertexCoords(2).x >= CmdExternalData.P1Click.x And DisCur.VertexCoords(1).x + DisCur.VertexCoords(2).x <= CmdExternalData.P2Click.x And DisCur.VertexCoords(1).y - DisCur.VertexCoords(2).x >= CmdExternalData.P1Click.y And DisCur.VertexCoords(1).y + DisCur.VertexCoords(2).x <= CmdExternalData.P2Click.y Then
                            DisCur.Sel = True
                        End If
                        'rettangolo circ. inscritto
                        If Intersez Then
                            'PX, PY = coordinate intersezione
                            If fCAD.RealIntersectionLineCircle(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, DisCur.VertexCoords(1).x, DisCur.VertexCoords(1).y, DisCur.VertexCoords(2).x, PX, PY, X, Y) = -1 Then
                                DisCur.Sel = True
                            End If
                            If fCAD.RealIntersectionLineCircle(CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, DisCur.VertexCoords(1).x, DisCur.VertexCoords(1).y, DisCur.VertexCoords(2).x, PX, PY, X, Y) = -1 Then
                                DisCur.Sel = True
                            End If
                            If fCAD.RealIntersectionLineCircle(CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, DisCur.VertexCoords(1).x, DisCur.VertexCoords(1).y, DisCur.VertexCoords(2).x, PX, PY, X, Y) = -1 Then
                                DisCur.Sel = True
                            End If
                            If fCAD.RealIntersectionLineCircle(CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, DisCur.VertexCoords(1).x, DisCur.VertexCoords(1).y, DisCur.VertexCoords(2).x, PX, PY, X, Y) = -1 Then
                                DisCur.Sel = True
                            End If
                        End If
                    Case EntityTypeEnum.Arco, EntityTypeEnum.Ellisse_Arco
                        ' Arcs are judged by VertexCoords(1) alone, and no crossing test is made
                        ' for them.
                        If DisCur.VertexCoords(1).x >= CmdExternalData.P1Click.x And DisCur.VertexCoords(1).x <= CmdExternalData.P2Click.x And DisCur.VertexCoords(1).y >= CmdExternalData.P1Click.y And DisCur.VertexCoords(1).y <= CmdExternalData.P2Click.y Then
                            DisCur.Sel = True
                        End If
                    Case EntityTypeEnum.Arco_dxf
                        ' Arco_dxf entities are checked on nine stored points, with the same Exit
                        ' For idiom as above, so inti > 9 means all nine points are inside.
                        For inti = 1 To 9
                            If Not (DisCur.VertexCoords(inti).x <= CmdExternalData.P2Click.x And DisCur.VertexCoords(inti).x >= CmdExternalData.P1Click.x And DisCur.VertexCoords(inti).y <= CmdExternalData.P2Click.y And DisCur.VertexCoords(inti).y >= CmdExternalData.P1Click.y) Then
                                Exit For
                            End If
                        Next
                        If inti > 9 Then
                            DisCur.Sel = True
                        End If
                        If Intersez Then
                            ' Step 2 pairs the points as segments (1,2), (3,4) and (5,6).
                            For inti = 1 To 6 Step 2
                                'PX, PY = coordinate intersezione
                                If fCAD.real_intersection(DisCur.VertexCoords(inti).x, DisCur.VertexCoords(inti).y, DisCur.VertexCoords(inti + 1).x, DisCur.VertexCoords(inti + 1).y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, PX, PY) Then
                                    DisCur.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DisCur.VertexCoords(inti).x, DisCur.VertexCoords(inti).y, DisCur.VertexCoords(inti + 1).x, DisCur.VertexCoords(inti + 1).y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, PX, PY) Then
                                    DisCur.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DisCur.VertexCoords(inti).x, DisCur.VertexCoords(inti).y, DisCur.VertexCoords(inti + 1).x, DisCur.VertexCoords(inti + 1).y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, PX, PY) Then
                                    DisCur.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DisCur.VertexCoords(inti).x, DisCur.VertexCoords(inti).y, DisCur.VertexCoords(inti + 1).x, DisCur.VertexCoords(inti + 1).y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, PX, PY) Then
                                    DisCur.Sel = True
                                    Exit For
                                End If
                            Next
                        End If
                End Select
                'Se Selezione "di finestra"
                If DisCur.Sel AndAlso DisCur.NumBlocco > 0 Then
                    ' A newly selected entity that belongs to a block (NumBlocco > 0) passes its
                    ' block number to rito.SelezionaBlocco together with the whole entity list.
                    rito.SelezionaBlocco(entGrafiche, DisCur.NumBlocco)
                End If
            End If
        Next
        'Punti Topografici
        Dim ar1 As Integer = PuntiTopo.GetCount
        For inti = 1 To ar1
            Dim pt As CubePuntoTopo = PuntiTopo.PointByIndex(inti)
            Dim Lay As Layer = Layers.LayerByIndex(pt.Layer)
            ' Survey points are selected only by position. Pos must lie inside the window, and
            ' Intersez has no effect on them.
            If Lay.Visibile And Not Lay.Bloccato And Not pt.Sel Then
                'punto topo e simbolo punto
                If pt.Nome <> "" AndAlso pt.Nome <> "" Then
                    If pt.Pos.x >= CmdExternalData.P1Click.x And pt.Pos.x <= CmdExternalData.P2Click.x And pt.Pos.y >= CmdExternalData.P1Click.y And pt.Pos.y <= CmdExternalData.P2Click.y Then
                        pt.Sel = True
                    End If
                End If
            End If
        Next
        'Contorni
        If CmdIS.VarCmdP = MsgLoader.GetMsg(1046) Or CmdIS.VarCmdP = MsgLoader.GetMsg(1043) _
        Or CmdIS.VarCmdP = MsgLoader.GetMsg(1116) Or CmdIS.VarCmdP = MsgLoader.GetMsg(2711) Then
            ' Contours are considered only while the current command text equals one of four
            ' messages from MsgLoader. Under any other command, contours are never
            ' window-selected.
            Dim ar2 As Integer = Contorni.GetCount
            For inti = 1 To ar2
                Dim con As Contorno = Contorni.ContornoByIndex(inti)
                Dim Lay As Layer = Layers.LayerByIndex(con.layer)
                If Lay.Visibile And Not Lay.Bloccato And Not con.Sel Then
                    ' Only contours whose Tipo is above zero are tested. ints is reused here as
                    ' the vertex index, with the same Exit For idiom as for drawing entities.
                    If con.Tipo > 0 Then
                        For ints = 1 To con.NumV
                            If Not (con.vertex(ints).x <= CmdExternalData.P2Click.x And con.vertex(ints).x >= CmdExternalData.P1Click.x And con.vertex(ints).y <= CmdExternalData.P2Click.y And con.vertex(ints).y >= CmdExternalData.P1Click.y) Then
                                Exit For
                            End If
                        Next
                        If ints > con.NumV Then
                            con.Sel = True
                        End If
                        If Intersez Then
                            ' Consecutive vertices 1 to NumV form the segments. No segment joins
                            ' the last vertex back to the first.
                            For ints = 1 To con.NumV - 1
                                'PX, PY = coordinate intersezione()
                                If fCAD.real_intersection(con.vertex(ints).x, con.vertex(ints).y, con.vertex(ints + 1).x, con.vertex(ints + 1).y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, PX, PY) Then
                                    con.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(con.vertex(ints).x, con.vertex(ints).y, con.vertex(ints + 1).x, con.vertex(ints + 1).y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, _
                                                              CmdExternalData.P2Click.y, PX, PY) Then
                                    con.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(con.vertex(ints).x, con.vertex(ints).y, con.vertex(ints + 1).x, con.vertex(ints + 1).y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, PX, PY) Then
                                    con.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(con.vertex(ints).x, con.vertex(ints).y, con.vertex(ints + 1).x, con.vertex(ints + 1).y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, PX, PY) Then
                                    con.Sel = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If

        ' A single redraw after all Sel flags are set shows the whole selection at once.
        RigeneraGrafica(False)
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Converts a world position to screen coordinates and reports True when either coordinate lies
    ''' beyond ±9,999,999 pixels. For example, a screen x of 12,000,000 returns True.
    ''' </summary>
    Private Function OutOfLimit2D(ByVal PosX As Double, ByVal PosY As Double) As Boolean

        Dim P As Types.co2d
        P.x = Me.R2S2D.RealToScreenX(PosX)
        P.y = Me.R2S2D.RealToScreenY(PosY)

        If P.x < -9999999.0 Or _
            P.x > 9999999.0 Or _
            P.y < -9999999.0 Or _
            P.y > 9999999.0 Then

            OutOfLimit2D = True
        Else
            OutOfLimit2D = False
        End If
    End Function

    ''' <summary>
    ''' Survey-point overload: returns True first for a position whose IsValidXY is False, then
    ''' applies the same ±9,999,999 screen limit.
    ''' </summary>
    Private Function OutOfLimit2D(ByVal P As CubeDoc.CubePuntoTopo) As Boolean
        'controlla se il punto è in un invervallo calcolabile in 2D Screen
        If (P.Pos.IsValidXY() = False) Then Return True

        ' Any exception raised during the conversion is treated as out of range, so callers get
        ' True instead of an exception.
        Try
            Dim PP As types.co2d
            PP.x = Me.R2S2D.RealToScreenX(P.Pos.x)
            PP.y = Me.R2S2D.RealToScreenY(P.Pos.y)
            If PP.x < -9999999.0 Or _
                PP.x > 9999999.0 Or _
                PP.y < -9999999.0 Or _
                PP.y > 9999999.0 Then

                OutOfLimit2D = True
            Else
                OutOfLimit2D = False
            End If
        Catch ex As Exception
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Draws 8×8 pixel grip squares for the survey point at index Snap_i into BufferGr, falling
    ''' back to the plan buffer when none is passed. There is always one square on the point and one
    ''' on the symbol handle, plus one on the label offset when rito.PtModoRil is False.
    ''' </summary>
    Friend Sub PuntiNotevoliPuntoTopo(ByVal Snap_i As Integer, ByVal BufferGr As ExtendedGraphics)
        Dim gx, gy As Single

        If IsNothing(BufferGr) Then BufferGr = GBuffers.BufferGraphicPianta

        Dim pt As CubePuntoTopo
        Dim ActiveDoc As CubeDocument = var_global.getActiveDocument
        Dim layers As CubeLayers = ActiveDoc.GetLayers
        Dim PuntiTopo As CubePuntiTopo = ActiveDoc.GetPuntiTopo

        Dim Brush1 As New SolidBrush(System.Drawing.Color.FromArgb(255, 0, 0, 128))
        Dim Pen2 As New Pen(System.Drawing.Color.Gray)

        Pen2.DashStyle = Drawing2D.DashStyle.Solid

        'Punto
        pt = PuntiTopo.PointByIndex(Snap_i)
        ' Subtracting 4 from both screen coordinates centres the 8-pixel square on the point.
        gx = Me.R2S2D.RealToScreenX(pt.Pos.x) - 4
        gy = Me.R2S2D.RealToScreenY(pt.Pos.y) - 4
        BufferGr.FillRectangle(Brush1, gx, gy, 8, 8)
        BufferGr.DrawRectangle(Pen2, gx, gy, 8, 8)
        'Offset
        If rito.PtModoRil = False Then
            ' The label offset grip sits at Pos plus OffsetX and OffsetY in world units. It is
            ' drawn only outside survey-point mode, the same condition under which
            ' RettangoloTestoPuntoTopo2D places the label at this offset.
            gx = Me.R2S2D.RealToScreenX(pt.Pos.x + pt.OffsetX) - 4
            gy = Me.R2S2D.RealToScreenY(pt.Pos.y + pt.OffsetY) - 4
            BufferGr.FillRectangle(Brush1, gx, gy, 8, 8)
            BufferGr.DrawRectangle(Pen2, gx, gy, 8, 8)
        End If
        'Simbolo
        gx = Me.R2S2D.RealToScreenX(pt.Pos.x + pt.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + pt.RotSimb)) - 4
        gy = Me.R2S2D.RealToScreenY(pt.Pos.y + pt.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + pt.RotSimb)) - 4
        ' The symbol grip square filled here sits at Pos + DimSimb·0.70710677·(sin, cos)(π/4 +
        ' RotSimb). For example, with DimSimb = 2 and RotSimb = 0, both components are about 2 ×
        ' 0.7071 × 0.7071 ≈ 1.0, so the grip lies one unit up and to the right of the point.
        BufferGr.FillRectangle(Brush1, gx, gy, 8, 8)
        BufferGr.DrawRectangle(Pen2, gx, gy, 8, 8)

        ' The brush and pen are created on each call and disposed here, after the last drawing
        ' call.
        Brush1.Dispose()
        Pen2.Dispose()


    End Sub

    ''' <summary>
    ''' Applies a grip edit to Punto using the coordinates typed or picked in StriCmd.
    ''' rito.TipoGrips selects the edit: 101 moves the point, 102 sets the label offset and 103 sets
    ''' the symbol rotation. If EstraiCoordinate fails, nothing is changed and TipoGrips keeps its
    ''' value.
    ''' </summary>
    Friend Sub ModificaByGripsPuntoTopo(ByVal StriCmd As String, ByRef Punto As CubePuntoTopo, ByVal From3D As Boolean)
        Dim modo As AppWindowIDs.ActiveWindowEnum = rito.getActiveWindow()
        Dim Co As Types.co3d
        Dim ModoXY As Short
        Dim Fi As Double
        Dim Ret As Boolean
        Dim a1 As Double, a2 As Double
        Dim fi0 As Double = 0
        Dim Cod As String = ""

        Ret = rito.EstraiCoordinate(StriCmd, Co, ModoXY, fi0, Cod)
        If Ret = True Then
            ' When ModoXY is zero, ControlloDirezione is called with P1Click as the base point and
            ' Co before Co is used below.
            If ModoXY = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, Co.x, Co.y, Co.z, 0)

            Select Case rito.TipoGrips
                Case 101
                    ' The undo record is written before any change, so it holds the point's
                    ' previous state. It contains two Short values (35 and the active window),
                    ' then a 4-byte slot skipped with Seek, then the data written by
                    ' MemorizzaDatiUndoPuntiTopo.
                    var_global.ReindirFileUndo()
                    var_global.MemUndo.Write(35S)
                    var_global.MemUndo.Write(CShort(modo))
                    var_global.MemUndo.Seek(4, System.IO.SeekOrigin.Current)
                    Dim poi As Integer = 0
                    rito.MemorizzaDatiUndoPuntiTopo(poi, Punto, rito.MemIdSel)
                    ' After the data is written, Seek jumps to absolute offset 4, which is the
                    ' slot skipped earlier when the record starts at the stream's beginning (the
                    ' two Shorts take bytes 0 to 3). The count returned in poi is written there,
                    ' and the stream is closed before the point is modified.
                    var_global.MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
                    var_global.MemUndo.Write(poi)

                    var_global.MemUndo.Close()

                    ' The old position is read before AddFixedCoords changes it, so that the
                    ' lookup for CAD entities below uses the old position.
                    Dim PosOriginal As CubeDoc.Types.co3d = Punto.Pos

                    ' In 2D, a typed z that differs from rito.Elevazione is applied in full.
                    ' Otherwise only the new XY is applied and the point keeps its own z. Edits
                    ' from 3D always apply all three coordinates.
                    If From3D = False Then
                        If Co.z <> rito.Elevazione Then
                            Punto.AddFixedCoords(False, Co)
                        Else
                            Punto.AddFixedCoords(False, Co.as_co2d, Punto.Pos.z)
                        End If
                    Else
                        Punto.AddFixedCoords(False, Co)
                    End If

                    ' If CAD entities lie on the old position, the user is asked whether to move
                    ' them. Only a Yes answer calls ModificaCADonPuntiTopo with the old and new
                    ' positions.
                    If rito.EntCadOnPuntoTopo(PosOriginal) = True Then
                        If MessageBox.Show(MsgLoader.GetMsg(1362), MsgLoader.GetMsg(1363), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            rito.ModificaCADonPuntiTopo(PosOriginal, Punto.Pos)
                        End If
                    End If

                    ' All contours are processed again after the move, whatever the user answered.
                    rito.ElaboraTuttiContorni()

                Case 102   'OFFSET
                    'UndoRedo
                    var_global.ReindirFileUndo()
                    var_global.MemUndo.Write(35S)
                    var_global.MemUndo.Write(CShort(modo))
                    var_global.MemUndo.Seek(4, System.IO.SeekOrigin.Current)

                    Dim poi As Integer = 0
                    rito.MemorizzaDatiUndoPuntiTopo(poi, Punto, rito.MemIdSel)
                    var_global.MemUndo.Seek(4, System.IO.SeekOrigin.Begin)      'lunghezza memorizzata su 4 byte

                    var_global.MemUndo.Write(poi)

                    var_global.MemUndo.Close()


                    ' The offset is stored relative to the point, as a Single. For example, Pos.x
                    ' = 100 and a pick at x = 103.5 give OffsetX = 3.5.
                    Punto.OffsetX = CSng(Co.x - Punto.Pos.x)
                    Punto.OffsetY = CSng(Co.y - Punto.Pos.y)
                Case 103
                    'UndoRedo
                    var_global.ReindirFileUndo()
                    var_global.MemUndo.Write(35S)
                    var_global.MemUndo.Write(CShort(modo))
                    var_global.MemUndo.Seek(4, System.IO.SeekOrigin.Current)

                    Dim poi As Integer = 0
                    rito.MemorizzaDatiUndoPuntiTopo(poi, Punto, rito.MemIdSel)
                    var_global.MemUndo.Seek(4, System.IO.SeekOrigin.Begin)      'lunghezza memorizzata su 4 byte
                    var_global.MemUndo.Write(poi)

                    var_global.MemUndo.Close()

                    ' The rotation comes from the vector between P1Click and the new pick.
                    ' ThpCAD.Azimut returns its angle in Fi, which is stored in RotSimb.
                    a1 = Co.x - CmdExternalData.P1Click.x
                    a2 = Co.y - CmdExternalData.P1Click.y
                    ThpCAD.Azimut(a1, a2, Fi)
                    Punto.RotSimb = CSng(Fi)
            End Select

            ' TipoGrips is cleared after every successful parse, including when its value matches
            ' none of the three cases, and the view is then redrawn.
            Me.rito.TipoGrips = 0

            RigeneraGrafica(False)

        End If


    End Sub

    ''' <summary>
    ''' Fills VertRett(1) to VertRett(4) with the world-space rectangle around the point's label
    ''' text: 1 is the anchor, 2 lies to its right, 3 is diagonally opposite at lower y, and 4 lies
    ''' below the anchor. Index 0 is never written, so the caller's array must reach index 4.
    ''' Returns False and leaves the array untouched when there is no font height, no label, no text
    ''' pieces or an unusable font size.
    ''' </summary>
    Friend Function RettangoloTestoPuntoTopo2D(ByVal Punto As CubePuntoTopo, ByRef VertRett() As co2d) As Boolean
        Dim DimEtic As Single

        Dim ff As Font
        Dim SizeText As SizeF = New System.Drawing.SizeF()

        If Punto.HFont = 0 Then
            RettangoloTestoPuntoTopo2D = False
            Exit Function
        ElseIf Punto.Etichetta = "" Then
            RettangoloTestoPuntoTopo2D = False
            Exit Function
        End If

        Dim n1 As Integer
        ' StringUtils.estrai splits the label on vbCrLf and returns the number of pieces. The
        ' first piece, StringUtils.StrEstr(0), is then used as the font family name.
        n1 = StringUtils.estrai(vbCrLf, Punto.Etichetta)
        If n1 < 1 Then
            RettangoloTestoPuntoTopo2D = False

            Exit Function
        End If

        If rito.PtModoRil = False Then

            ' The font size in screen units is HFont/1000 × CharFact × FattScreen. For example,
            ' HFont = 2500, CharFact = 1 and FattScreen = 4 give a size of 10.
            DimEtic = CSng(Punto.HFont / 1000 * var_global.CharFact * Me.R2S2D.FattScreen)

            ' Sizes outside the range 0.1 to 3000 produce no font and return False.
            If DimEtic > 0.1 And DimEtic < 3000 Then
                ff = New Font(StringUtils.StrEstr(0), DimEtic, FontStyle.Regular)
                ' The measured text is Punto.Nome in that font. Its pixel size is divided by
                ' FattScreen to turn it into world units. For example, a 40 pixel width at
                ' FattScreen 4 spans 10 units.
                SizeText = GBuffers.BufferGraphicPianta.MeasureString(Punto.Nome, ff)
                ff.Dispose()
                ' In normal mode the rectangle is anchored at the label offset from Pos and
                ' extends right by the text width and toward lower y by the text height.
                VertRett(1).x = Punto.Pos.x + Punto.OffsetX
                VertRett(1).y = Punto.Pos.y + Punto.OffsetY
                VertRett(2).x = Punto.Pos.x + Punto.OffsetX + SizeText.Width / Me.R2S2D.FattScreen
                VertRett(2).y = Punto.Pos.y + Punto.OffsetY
                VertRett(3).x = Punto.Pos.x + Punto.OffsetX + SizeText.Width / Me.R2S2D.FattScreen
                VertRett(3).y = Punto.Pos.y + Punto.OffsetY - SizeText.Height / Me.R2S2D.FattScreen
                VertRett(4).x = Punto.Pos.x + Punto.OffsetX
                VertRett(4).y = Punto.Pos.y + Punto.OffsetY - SizeText.Height / Me.R2S2D.FattScreen
            Else
                RettangoloTestoPuntoTopo2D = False
                Exit Function
            End If

        Else    ' Punti rilievo
            ' In survey-point mode the label uses Arial at rito.PtDimEtic and ignores the stored
            ' offset and font data.
            ff = New Font("Arial", CSng(rito.PtDimEtic), FontStyle.Regular)
            SizeText = GBuffers.BufferGraphicPianta.MeasureString(Punto.Nome, ff)
            ff.Dispose()
            ' The anchor is moved 3 screen pixels right and 3 pixels toward lower y, converted to
            ' world units by dividing by FattScreen.
            VertRett(1).x = Punto.Pos.x + 3 / Me.R2S2D.FattScreen
            VertRett(1).y = Punto.Pos.y - 3 / Me.R2S2D.FattScreen
            VertRett(2).x = Punto.Pos.x + 3 / Me.R2S2D.FattScreen + SizeText.Width / Me.R2S2D.FattScreen
            VertRett(2).y = Punto.Pos.y - 3 / Me.R2S2D.FattScreen
            VertRett(3).x = Punto.Pos.x + 3 / Me.R2S2D.FattScreen + SizeText.Width / Me.R2S2D.FattScreen
            VertRett(3).y = Punto.Pos.y - 3 / Me.R2S2D.FattScreen - SizeText.Height / Me.R2S2D.FattScreen
            VertRett(4).x = Punto.Pos.x + 3 / Me.R2S2D.FattScreen
            VertRett(4).y = Punto.Pos.y - 3 / Me.R2S2D.FattScreen - SizeText.Height / Me.R2S2D.FattScreen


        End If
        ' True is reached only on the two paths that fill all four vertices.
        RettangoloTestoPuntoTopo2D = True

    End Function
End Class

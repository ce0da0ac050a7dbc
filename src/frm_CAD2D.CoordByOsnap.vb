' Finds the object-snap point for the cursor in the 2D CAD form. The screen position is first
' converted to world coordinates. Each enabled osnap mode then adds zero or more candidate points,
' and the candidate nearest the cursor in XY wins. Candidates are collected in three parallel
' arrays (coordinates, entity or point index, snap type) that grow together from index 1. Modes
' share the picked entity through the ByRef entityOnSnapIndex and Snap_Sub_i: the first mode that
' needs an entity calls SelezioneCAD, and later modes reuse that pick unless one of them zeroes
' it. Projection, tangent, parallel, extension and cloud modes build their point from
' CmdExternalData.P1Click, and each of them runs only when rito.OsnapAttivo() is true.
Imports CubeOfficeAppCore

Partial Class frm_CAD2D
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds one snap point for screen pixel CurPos. On entry, a nonzero entityOnSnapIndex with its
    ''' Snap_Sub_i is an entity already picked, and it is used before any new pick. On exit, CSnap,
    ''' ValTipoSnap and entityOnSnapIndex describe the winning candidate, and Snap_Sub_i holds
    ''' whatever the last pick left. With no candidate, ValTipoSnap is noSnap and CSnap is left as
    ''' it came in.
    ''' </summary>
    Friend Sub CoordByOsnap(ByRef entityOnSnapIndex As Integer, ByRef Snap_Sub_i As Integer, ByRef CSnap As CubeDoc.Types.co3d, ByRef ValTipoSnap As Short, ByVal SnapNuvola As Boolean, ByVal CurPos As System.Drawing.Point)

        ' DmpVer, DmpVer1 and DmpVer2 are scratch values whose meaning changes from mode to mode:
        ' angles, vector components, distances and grid loop counters.
        Dim DmpVer As Double
        Dim DmpVer1 As Double
        Dim DmpVer2 As Double
        ' PianoA, PianoB and PianoC receive the plane from Piano3Pti in the cloud mode; PianoA and
        ' PianoB are reused as current and best distance in the final selection.
        Dim PianoA As Double
        Dim PianoB As Double
        Dim PianoC As Double
        ' P1, p2 and D carry coordinates back from the helper calls in the intersection,
        ' projection and tangent modes.
        Dim P1 As Double
        Dim p2 As Double
        Dim D As Double
        Dim IndPuntoTopo As Integer
        ' DmpInd1 is the winning quadrant slot in one mode and the first entity's index in the
        ' intersection mode; DmpInd2 keeps that first entity's sub-index.
        Dim DmpInd1 As Integer
        Dim DmpInd2 As Integer
        Dim TipoEnt1 As CubeDoc.Types.EntityTypeEnum
        Dim TipoEnt2 As CubeDoc.Types.EntityTypeEnum
        Dim j As Short

        ' Read once; only the topographic-point mode checks it, so that mode works only while the
        ' 2D CAD window is active.
        Dim ActiveWindow As AppWindowIDs.ActiveWindowEnum = rito.getActiveWindow()
        Dim oCubeDoc As CubeDoc.CubeDocument = var_global.getActiveDocument()

        ' Layer of topographic points; the topographic mode reads the found point's Pos from it by
        ' the index RicercaPuntiTopo2D returns.
        Dim PuntiTopoLayer As CubeDoc.CubePuntiTopo = oCubeDoc.GetPuntiTopo()
        Dim ImgBackGround As CubeDoc.CubeEntRaster = oCubeDoc.GetEntRaster()
        ' Entity store indexed by entityOnSnapIndex; every entity-based mode reads the picked
        ' entity's type and VertexCoords from it.
        Dim EntDisPianta As CubeDoc.CubeEntDisPianta = oCubeDoc.GetEntDisPianta()

        Dim i5 As Short
        Dim iPSnapPT As Short

        ' Scratch points, slots 0 to 10. Slot 1 holds the cursor in world coordinates for the
        ' whole call, and the final choice measures against it, so no mode may overwrite it. Slots
        ' 2 to 10 are reused by each mode with its own meaning, often with only x holding a
        ' distance.
        Dim Vertici(10) As CubeDoc.Types.co2d

        ' Convert the pixel position to drawing coordinates so every distance below is in world
        ' units.
        Vertici(1).x = R2S2D.ScreenToRealX(CurPos.X)
        Vertici(1).y = R2S2D.ScreenToRealY(CurPos.Y)

        ' iPSnapPT counts the candidates. The three arrays always have the same length and index 0
        ' is never written, so candidate k lives at index k in all three.
        iPSnapPT = 0
        Dim vSnap() As CubeDoc.Types.co3d
        ReDim vSnap(0)
        Dim vSnapEntIndex() As Integer
        ReDim vSnapEntIndex(0)
        Dim vSnapTipo() As Short
        ReDim vSnapTipo(0)

        ' Default result; it is overwritten only in the final selection, and only when at least
        ' one candidate exists.
        ValTipoSnap = CubeDoc.Types.SnapTypeEnum.noSnap

        ''***************************************************************************************************
        'osnap=Punto piu vicino
        If rito.Osnap(CubeDoc.Types.OsnapEnum.oSnapPuntoPiuVicino) = True Then
            ' A text entity with sub-index 0 is not usable, so it is dropped and SelezioneCAD is
            ' asked for a fresh pick. The check is repeated after the pick to reject the same case
            ' coming back from it. The same three-line pattern guards most modes below.
            If entityOnSnapIndex > 0 AndAlso EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex).EntityType = CubeDoc.Types.EntityTypeEnum.TextEntType And Snap_Sub_i = 0 Then entityOnSnapIndex = 0
            ' A new pick happens only when no entity is held, so an entity passed in by the
            ' caller, or picked by an earlier mode, is reused.
            If entityOnSnapIndex = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, entityOnSnapIndex, Snap_Sub_i, 0)
            If entityOnSnapIndex > 0 AndAlso EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex).EntityType = CubeDoc.Types.EntityTypeEnum.TextEntType And Snap_Sub_i = 0 Then entityOnSnapIndex = 0

            'Salvo i Dati del Punto
            If entityOnSnapIndex > 0 Then
                ' Every nearest-point branch returns an existing vertex or arc end, never a point
                ' along the segment.
                Dim disEdited As CubeDoc.Types.Disegno = EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex)

                Select Case disEdited.EntityType
                    Case CubeDoc.Types.EntityTypeEnum.LineEntType, CubeDoc.Types.EntityTypeEnum.TraceLineEntType
                        ' For a line, both endpoints are compared by distance to the cursor and
                        ' the closer one becomes the candidate; on a tie VertexCoords(2) wins
                        ' because the test is >=.
                        Vertici(2).x = Math.Sqrt((Vertici(1).x - disEdited.VertexCoords(1).x) ^ 2 + (Vertici(1).y - disEdited.VertexCoords(1).y) ^ 2)
                        Vertici(3).x = Math.Sqrt((Vertici(1).x - disEdited.VertexCoords(2).x) ^ 2 + (Vertici(1).y - disEdited.VertexCoords(2).y) ^ 2)
                        If Vertici(2).x >= Vertici(3).x Then
                            iPSnapPT = iPSnapPT + 1
                            ReDim Preserve vSnap(iPSnapPT)
                            ReDim Preserve vSnapEntIndex(iPSnapPT)
                            ReDim Preserve vSnapTipo(iPSnapPT)
                            vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.PuntoPiuVicino
                            vSnap(iPSnapPT) = disEdited.VertexCoords(2)
                            vSnapEntIndex(iPSnapPT) = entityOnSnapIndex
                        Else
                            iPSnapPT = iPSnapPT + 1
                            ReDim Preserve vSnap(iPSnapPT)
                            ReDim Preserve vSnapEntIndex(iPSnapPT)
                            ReDim Preserve vSnapTipo(iPSnapPT)
                            vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.PuntoPiuVicino
                            vSnap(iPSnapPT) = disEdited.VertexCoords(1)
                            vSnapEntIndex(iPSnapPT) = entityOnSnapIndex
                        End If

                    Case CubeDoc.Types.EntityTypeEnum.Arc

                        ' For an arc, VertexCoords(1) is read as the centre, VertexCoords(2).x as
                        ' radius, .y as start angle and .z as the angle swept. Each end is placed
                        ' at centre + radius*(Sin, Cos) of its angle plus pi/2, so angles here
                        ' count from the +y axis towards +x.
                        Vertici(2).x = disEdited.VertexCoords(1).x + disEdited.VertexCoords(2).x * Math.Sin(disEdited.VertexCoords(2).y + Math.PI / 2)
                        Vertici(2).y = disEdited.VertexCoords(1).y + disEdited.VertexCoords(2).x * Math.Cos(disEdited.VertexCoords(2).y + Math.PI / 2)
                        Vertici(3).x = disEdited.VertexCoords(1).x + disEdited.VertexCoords(2).x * Math.Sin(disEdited.VertexCoords(2).y + disEdited.VertexCoords(2).z + Math.PI / 2)
                        Vertici(3).y = disEdited.VertexCoords(1).y + disEdited.VertexCoords(2).x * Math.Cos(disEdited.VertexCoords(2).y + disEdited.VertexCoords(2).z + Math.PI / 2)

                        ' Vertici(4).x and Vertici(5).x are the cursor distances to the start and
                        ' end points; the closer end wins, and its z comes from the centre vertex.
                        Vertici(4).x = Math.Sqrt((Vertici(1).x - Vertici(2).x) ^ 2 + (Vertici(1).y - Vertici(2).y) ^ 2)
                        Vertici(5).x = Math.Sqrt((Vertici(1).x - Vertici(3).x) ^ 2 + (Vertici(1).y - Vertici(3).y) ^ 2)
                        If Vertici(4).x >= Vertici(5).x Then
                            iPSnapPT = iPSnapPT + 1
                            ReDim Preserve vSnap(iPSnapPT)
                            ReDim Preserve vSnapEntIndex(iPSnapPT)
                            ReDim Preserve vSnapTipo(iPSnapPT)
                            vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.PuntoPiuVicino
                            vSnap(iPSnapPT).x = Vertici(3).x
                            vSnap(iPSnapPT).y = Vertici(3).y
                            vSnap(iPSnapPT).z = disEdited.VertexCoords(1).z
                            vSnapEntIndex(iPSnapPT) = entityOnSnapIndex
                        Else
                            iPSnapPT = iPSnapPT + 1
                            ReDim Preserve vSnap(iPSnapPT)
                            ReDim Preserve vSnapEntIndex(iPSnapPT)
                            ReDim Preserve vSnapTipo(iPSnapPT)
                            vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.PuntoPiuVicino
                            vSnap(iPSnapPT).x = Vertici(2).x
                            vSnap(iPSnapPT).y = Vertici(2).y
                            vSnap(iPSnapPT).z = disEdited.VertexCoords(1).z
                            vSnapEntIndex(iPSnapPT) = entityOnSnapIndex
                        End If

                    ' A point entity has one vertex, so it is added without any comparison.
                    Case CubeDoc.Types.EntityTypeEnum.PointEntType
                        iPSnapPT = iPSnapPT + 1
                        ReDim Preserve vSnap(iPSnapPT)
                        ReDim Preserve vSnapEntIndex(iPSnapPT)
                        ReDim Preserve vSnapTipo(iPSnapPT)
                        vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.PuntoPiuVicino
                        vSnap(iPSnapPT) = disEdited.VertexCoords(1)
                        vSnapEntIndex(iPSnapPT) = entityOnSnapIndex

                    Case CubeDoc.Types.EntityTypeEnum.TextEntType
                        ' For text, the edge runs from vertex Snap_Sub_i to i5, the next vertex,
                        ' with 4 wrapping back to 1. For example, Snap_Sub_i = 2 gives i5 = 3, and
                        ' Snap_Sub_i = 3 gives i5 = 1. The closer of the two ends becomes the
                        ' candidate.
                        i5 = CShort(Snap_Sub_i + 1)
                        If i5 = 4 Then i5 = 1
                        Vertici(2).x = Math.Sqrt((Vertici(1).x - disEdited.VertexCoords(Snap_Sub_i).x) ^ 2 + (Vertici(1).y - disEdited.VertexCoords(Snap_Sub_i).y) ^ 2)
                        Vertici(3).x = Math.Sqrt((Vertici(1).x - disEdited.VertexCoords(i5).x) ^ 2 + (Vertici(1).y - disEdited.VertexCoords(i5).y) ^ 2)
                        If Vertici(2).x >= Vertici(3).x Then
                            iPSnapPT = iPSnapPT + 1
                            ReDim Preserve vSnap(iPSnapPT)
                            ReDim Preserve vSnapEntIndex(iPSnapPT)
                            ReDim Preserve vSnapTipo(iPSnapPT)
                            vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.PuntoPiuVicino
                            vSnap(iPSnapPT) = disEdited.VertexCoords(i5)
                            vSnapEntIndex(iPSnapPT) = entityOnSnapIndex
                        Else
                            iPSnapPT = iPSnapPT + 1
                            ReDim Preserve vSnap(iPSnapPT)
                            ReDim Preserve vSnapEntIndex(iPSnapPT)
                            ReDim Preserve vSnapTipo(iPSnapPT)
                            vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.PuntoPiuVicino
                            vSnap(iPSnapPT) = disEdited.VertexCoords(Snap_Sub_i)
                            vSnapEntIndex(iPSnapPT) = entityOnSnapIndex
                        End If

                    Case CubeDoc.Types.EntityTypeEnum.PoliLineEntType, CubeDoc.Types.EntityTypeEnum.AreaEntType, CubeDoc.Types.EntityTypeEnum.PoliPropertyType, CubeDoc.Types.EntityTypeEnum.parcelArea, CubeDoc.Types.EntityTypeEnum.RettLineEntType, CubeDoc.Types.EntityTypeEnum.NuvolaEntType, CubeDoc.Types.EntityTypeEnum.SplineEntType

                        ' For these multi-vertex types, Snap_Sub_i selects the segment from vertex
                        ' Snap_Sub_i to Snap_Sub_i + 1, so Snap_Sub_i must be below the entity's
                        ' last vertex index. The closer end becomes the candidate, with
                        ' VertexCoords(Snap_Sub_i + 1) winning ties.
                        Vertici(2).x = Math.Sqrt((Vertici(1).x - disEdited.VertexCoords(Snap_Sub_i).x) ^ 2 + (Vertici(1).y - disEdited.VertexCoords(Snap_Sub_i).y) ^ 2)
                        Vertici(3).x = Math.Sqrt((Vertici(1).x - disEdited.VertexCoords(Snap_Sub_i + 1).x) ^ 2 + (Vertici(1).y - disEdited.VertexCoords(Snap_Sub_i + 1).y) ^ 2)
                        If Vertici(2).x >= Vertici(3).x Then
                            iPSnapPT = iPSnapPT + 1
                            ReDim Preserve vSnap(iPSnapPT)
                            ReDim Preserve vSnapEntIndex(iPSnapPT)
                            ReDim Preserve vSnapTipo(iPSnapPT)
                            vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.PuntoPiuVicino
                            vSnap(iPSnapPT) = disEdited.VertexCoords(Snap_Sub_i + 1)
                            vSnapEntIndex(iPSnapPT) = entityOnSnapIndex
                        Else
                            iPSnapPT = iPSnapPT + 1
                            ReDim Preserve vSnap(iPSnapPT)
                            ReDim Preserve vSnapEntIndex(iPSnapPT)
                            ReDim Preserve vSnapTipo(iPSnapPT)
                            vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.PuntoPiuVicino
                            vSnap(iPSnapPT) = disEdited.VertexCoords(Snap_Sub_i)
                            vSnapEntIndex(iPSnapPT) = entityOnSnapIndex
                        End If
                End Select

            End If
        End If
        ''***************************************************************************************************
        'osnap=Punto topografico
        If rito.Osnap(CubeDoc.Types.OsnapEnum.oSnapPuntoTopo) = True AndAlso ActiveWindow = AppWindowIDs.ActiveWindowEnum.CAD2DWindow Then
            ' RicercaPuntiTopo2D is given the pixel position and leaves IndPuntoTopo above 0 when
            ' it reports a point; as a local, IndPuntoTopo starts at 0 on every call.
            RicercaPuntiTopo2D(CurPos.X, CurPos.Y, IndPuntoTopo)
            If IndPuntoTopo > 0 Then
                iPSnapPT = iPSnapPT + 1
                ReDim Preserve vSnap(iPSnapPT)
                ReDim Preserve vSnapEntIndex(iPSnapPT)
                ReDim Preserve vSnapTipo(iPSnapPT)
                vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.PuntoTopografico
                ' The topographic candidate keeps the point's full 3D position, z included.
                With PuntiTopoLayer.PointByIndex(IndPuntoTopo)
                    vSnap(iPSnapPT).x = .Pos.x
                    vSnap(iPSnapPT).y = .Pos.y
                    vSnap(iPSnapPT).z = .Pos.z
                End With
                ' The stored index is the topographic point's index, not an entity index; if this
                ' candidate wins, the final selection still copies it into entityOnSnapIndex.
                vSnapEntIndex(iPSnapPT) = IndPuntoTopo
            End If
        End If
        ''***************************************************************************************************
        'osnap=Fine linea
        If rito.Osnap(CubeDoc.Types.OsnapEnum.oSnapFineLinea) = True Then
            ' Same text guard and pick as in the nearest-point mode; if that mode already holds an
            ' entity, no new pick is made.
            If entityOnSnapIndex > 0 AndAlso EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex).EntityType = CubeDoc.Types.EntityTypeEnum.TextEntType And Snap_Sub_i = 0 Then entityOnSnapIndex = 0
            If entityOnSnapIndex = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, entityOnSnapIndex, Snap_Sub_i, 0)
            If entityOnSnapIndex > 0 AndAlso EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex).EntityType = CubeDoc.Types.EntityTypeEnum.TextEntType And Snap_Sub_i = 0 Then entityOnSnapIndex = 0
            If entityOnSnapIndex > 0 Then
                Dim disEdited As CubeDoc.Types.Disegno = EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex)
                Select Case disEdited.EntityType
                    Case CubeDoc.Types.EntityTypeEnum.LineEntType, CubeDoc.Types.EntityTypeEnum.TraceLineEntType
                        iPSnapPT = iPSnapPT + 1
                        ReDim Preserve vSnap(iPSnapPT)
                        ReDim Preserve vSnapEntIndex(iPSnapPT)
                        ReDim Preserve vSnapTipo(iPSnapPT)
                        vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.FineLinea
                        ' For a line, the candidate is the midpoint of its two vertices in x, y
                        ' and z. For example, (0,0,0) and (4,2,6) give (2,1,3).
                        vSnap(iPSnapPT).x = (disEdited.VertexCoords(1).x + disEdited.VertexCoords(2).x) / 2
                        vSnap(iPSnapPT).y = (disEdited.VertexCoords(1).y + disEdited.VertexCoords(2).y) / 2
                        vSnap(iPSnapPT).z = (disEdited.VertexCoords(1).z + disEdited.VertexCoords(2).z) / 2
                        vSnapEntIndex(iPSnapPT) = entityOnSnapIndex

                    ' Same midpoint rule on the segment Snap_Sub_i to Snap_Sub_i + 1;
                    ' NuvolaEntType and PoliPropertyType, handled by the nearest-point mode, get
                    ' no candidate here.
                    Case CubeDoc.Types.EntityTypeEnum.PoliLineEntType, CubeDoc.Types.EntityTypeEnum.AreaEntType, CubeDoc.Types.EntityTypeEnum.parcelArea, CubeDoc.Types.EntityTypeEnum.RettLineEntType, CubeDoc.Types.EntityTypeEnum.SplineEntType
                        iPSnapPT = iPSnapPT + 1
                        ReDim Preserve vSnap(iPSnapPT)
                        ReDim Preserve vSnapEntIndex(iPSnapPT)
                        ReDim Preserve vSnapTipo(iPSnapPT)
                        vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.FineLinea
                        vSnap(iPSnapPT).x = (disEdited.VertexCoords(Snap_Sub_i).x + disEdited.VertexCoords(Snap_Sub_i + 1).x) / 2
                        vSnap(iPSnapPT).y = (disEdited.VertexCoords(Snap_Sub_i).y + disEdited.VertexCoords(Snap_Sub_i + 1).y) / 2
                        vSnap(iPSnapPT).z = (disEdited.VertexCoords(Snap_Sub_i).z + disEdited.VertexCoords(Snap_Sub_i + 1).z) / 2
                        vSnapEntIndex(iPSnapPT) = entityOnSnapIndex

                    Case CubeDoc.Types.EntityTypeEnum.TextEntType
                        ' Text uses the same wrapped edge as above, with 3 pairing with 1, and
                        ' adds the edge midpoint.
                        i5 = CShort(Snap_Sub_i + 1)
                        If i5 = 4 Then i5 = 1
                        iPSnapPT = iPSnapPT + 1
                        ReDim Preserve vSnap(iPSnapPT)
                        ReDim Preserve vSnapEntIndex(iPSnapPT)
                        ReDim Preserve vSnapTipo(iPSnapPT)
                        vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.FineLinea
                        vSnap(iPSnapPT).x = (disEdited.VertexCoords(Snap_Sub_i).x + disEdited.VertexCoords(i5).x) / 2
                        vSnap(iPSnapPT).y = (disEdited.VertexCoords(Snap_Sub_i).y + disEdited.VertexCoords(i5).y) / 2
                        vSnap(iPSnapPT).z = (disEdited.VertexCoords(Snap_Sub_i).z + disEdited.VertexCoords(i5).z) / 2
                        vSnapEntIndex(iPSnapPT) = entityOnSnapIndex

                End Select
            End If
        End If
        ''***************************************************************************************************
        'osnap=Centro di Arco/Cerchio
        If rito.Osnap(CubeDoc.Types.OsnapEnum.oSnapCentro) = True Then
            ' Unlike the modes around it, this one has no text check, so a held text entity is
            ' kept and simply yields no candidate.
            If entityOnSnapIndex = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, entityOnSnapIndex, Snap_Sub_i, 0)
            If entityOnSnapIndex > 0 Then
                Dim disEdited As CubeDoc.Types.Disegno = EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex)
                Select Case disEdited.EntityType
                    Case CubeDoc.Types.EntityTypeEnum.CircleEntType, CubeDoc.Types.EntityTypeEnum.Arc
                        iPSnapPT = iPSnapPT + 1
                        ReDim Preserve vSnap(iPSnapPT)
                        ReDim Preserve vSnapEntIndex(iPSnapPT)
                        ReDim Preserve vSnapTipo(iPSnapPT)
                        vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.Centro
                        ' The candidate is VertexCoords(1), the vertex the arc formulas treat as
                        ' the centre, with its stored z.
                        vSnap(iPSnapPT) = disEdited.VertexCoords(1)
                        vSnapEntIndex(iPSnapPT) = entityOnSnapIndex
                End Select
            End If
        End If
        ''***************************************************************************************************
        'osnap=Quadrante
        If rito.Osnap(CubeDoc.Types.OsnapEnum.oSnapQuadrante) = True Then
            If entityOnSnapIndex = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, entityOnSnapIndex, Snap_Sub_i, 0)
            If entityOnSnapIndex > 0 Then
                Dim disEdited As CubeDoc.Types.Disegno = EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex)
                ' Circles and arcs both go through the same four points, taken on the full circle
                ' whatever an arc's start and sweep.
                If disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.CircleEntType Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.Arc Then
                    DmpVer = 0
                    ' DmpVer steps through 0, pi/2, pi and 3pi/2, so in this Sin-for-x, Cos-for-y
                    ' form Vertici(2..5) are the top, right, bottom and left points.
                    For j = 2 To 5
                        Vertici(j).x = disEdited.VertexCoords(1).x + disEdited.VertexCoords(2).x * Math.Sin(DmpVer)
                        Vertici(j).y = disEdited.VertexCoords(1).y + disEdited.VertexCoords(2).x * Math.Cos(DmpVer)
                        DmpVer = DmpVer + Math.PI / 2
                    Next j
                    ' Vertici(6..9).x hold the cursor distance to Vertici(2..5) in the same order,
                    ' so subtracting 4 maps a distance slot back to its point.
                    Vertici(6).x = Math.Sqrt((Vertici(1).x - Vertici(2).x) ^ 2 + (Vertici(1).y - Vertici(2).y) ^ 2)
                    Vertici(7).x = Math.Sqrt((Vertici(1).x - Vertici(3).x) ^ 2 + (Vertici(1).y - Vertici(3).y) ^ 2)
                    Vertici(8).x = Math.Sqrt((Vertici(1).x - Vertici(4).x) ^ 2 + (Vertici(1).y - Vertici(4).y) ^ 2)
                    Vertici(9).x = Math.Sqrt((Vertici(1).x - Vertici(5).x) ^ 2 + (Vertici(1).y - Vertici(5).y) ^ 2)
                    ' Running minimum in Vertici(10).x with its slot in DmpInd1; the strict <
                    ' keeps the earlier point on ties. Example: centre (0,0), radius 1, cursor
                    ' (0.9,0.1) gives distances of about 1.27, 0.14, 1.42 and 1.90. The minimum is
                    ' slot 7, and 7 - 4 = 3 selects (1,0).
                    Vertici(10).x = Vertici(6).x
                    DmpInd1 = 6
                    For j = 7 To 9
                        If Vertici(j).x < Vertici(10).x Then
                            DmpInd1 = j
                            Vertici(10).x = Vertici(j).x
                        End If
                    Next j
                    iPSnapPT = iPSnapPT + 1
                    ReDim Preserve vSnap(iPSnapPT)
                    ReDim Preserve vSnapEntIndex(iPSnapPT)
                    ReDim Preserve vSnapTipo(iPSnapPT)
                    vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.Quadrante
                    vSnap(iPSnapPT).x = Vertici(DmpInd1 - 4).x
                    vSnap(iPSnapPT).y = Vertici(DmpInd1 - 4).y
                    vSnap(iPSnapPT).z = disEdited.VertexCoords(1).z
                    vSnapEntIndex(iPSnapPT) = entityOnSnapIndex
                End If
            End If
        End If
        ''***************************************************************************************************
        'osnap=Intersezione
        If rito.Osnap(CubeDoc.Types.OsnapEnum.oSnapIntersezioni) = True Then
            ' Intersection needs two entities: the held or picked one is the first, and a second
            ' pick is made at the same pixel.
            If entityOnSnapIndex > 0 AndAlso EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex).EntityType = CubeDoc.Types.EntityTypeEnum.TextEntType And Snap_Sub_i = 0 Then entityOnSnapIndex = 0
            If entityOnSnapIndex = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, entityOnSnapIndex, Snap_Sub_i, 0)
            If entityOnSnapIndex > 0 AndAlso EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex).EntityType = CubeDoc.Types.EntityTypeEnum.TextEntType And Snap_Sub_i = 0 Then entityOnSnapIndex = 0
            If entityOnSnapIndex > 0 Then
                'Salvo i Dati del Punto
                DmpInd1 = entityOnSnapIndex
                ' DmpInd1 and DmpInd2 keep the first entity's index and sub-index, because the
                ' second SelezioneCAD call overwrites entityOnSnapIndex and Snap_Sub_i.
                DmpInd2 = Snap_Sub_i
                'carico per utilizzare la funzione
                entityOnSnapIndex = 0

                Dim disEdited As CubeDoc.Types.Disegno = EntDisPianta.EntDisPiantaByIndex(DmpInd1)
                TipoEnt1 = disEdited.EntityType
                ' The first entity's type reads Invalid on disEdited while the second pick runs.
                ' Every branch below sets it back to TipoEnt1, so any new exit from this block
                ' must restore it as well.
                disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.Invalid

                ' entityOnSnapIndex was zeroed above, so this is a real second pick; a text entity
                ' with sub-index 0 is rejected as in the other modes.
                SelezioneCAD(CurPos.X, CurPos.Y, entityOnSnapIndex, Snap_Sub_i, 0)
                If entityOnSnapIndex > 0 AndAlso EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex).EntityType = CubeDoc.Types.EntityTypeEnum.TextEntType And Snap_Sub_i = 0 Then entityOnSnapIndex = 0

                If entityOnSnapIndex > 0 Then

                    ' The second entity's type is passed to the intersection helper alongside the
                    ' first entity's saved type.
                    TipoEnt2 = EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex).EntityType

                    ' IntersezionePerOSNAP receives both entity types, both indices and
                    ' sub-indices, and the Vertici array. When it returns True, P1, p2 and D
                    ' become the x, y and z of the candidate.
                    If rito.IntersezionePerOSNAP(P1, p2, D, EntDisPianta, Vertici, CShort(TipoEnt1), CShort(TipoEnt2), entityOnSnapIndex, Snap_Sub_i, DmpInd2, DmpInd1) = True Then

                        disEdited.EntityType = TipoEnt1
                        iPSnapPT = iPSnapPT + 1
                        ReDim Preserve vSnap(iPSnapPT)
                        ReDim Preserve vSnapEntIndex(iPSnapPT)
                        ReDim Preserve vSnapTipo(iPSnapPT)
                        vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.Intersezione
                        vSnap(iPSnapPT).x = P1
                        vSnap(iPSnapPT).y = p2
                        vSnap(iPSnapPT).z = D
                        ' The candidate records the second entity, so if it wins,
                        ' entityOnSnapIndex points at that one rather than the first.
                        vSnapEntIndex(iPSnapPT) = entityOnSnapIndex

                    Else
                        ' Zeroing the held entity here makes every later mode that needs an entity
                        ' do its own pick.
                        entityOnSnapIndex = 0
                        disEdited.EntityType = TipoEnt1
                    End If

                Else
                    entityOnSnapIndex = 0
                    disEdited.EntityType = TipoEnt1
                End If
            End If
        End If
        ''***************************************************************************************************
        'osnap=Perpendicolare
        If rito.Osnap(CubeDoc.Types.OsnapEnum.oSnapPerpendicolare) = True Then
            ' Same text guard and conditional pick as the earlier modes.
            If entityOnSnapIndex > 0 AndAlso EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex).EntityType = CubeDoc.Types.EntityTypeEnum.TextEntType And Snap_Sub_i = 0 Then entityOnSnapIndex = 0
            If entityOnSnapIndex = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, entityOnSnapIndex, Snap_Sub_i, 0)
            If entityOnSnapIndex > 0 AndAlso EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex).EntityType = CubeDoc.Types.EntityTypeEnum.TextEntType And Snap_Sub_i = 0 Then entityOnSnapIndex = 0
            If entityOnSnapIndex > 0 Then
                Dim disEdited As CubeDoc.Types.Disegno = EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex)
                If disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.LineEntType Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.TraceLineEntType Then

                    ' Line direction: Vertici(2).x is the line length, and DmpVer is the angle
                    ' from ThpCAD.Azimut, used below in the same Sin-for-x, Cos-for-y form as
                    ' elsewhere.
                    DmpVer1 = disEdited.VertexCoords(2).x - disEdited.VertexCoords(1).x
                    DmpVer2 = disEdited.VertexCoords(2).y - disEdited.VertexCoords(1).y
                    Vertici(2).x = Math.Sqrt(DmpVer1 * DmpVer1 + DmpVer2 * DmpVer2)
                    ThpCAD.Azimut(DmpVer1, DmpVer2, DmpVer)

                    DmpVer1 = Vertici(1).x - disEdited.VertexCoords(1).x
                    DmpVer2 = Vertici(1).y - disEdited.VertexCoords(1).y
                    ' Vertici(2).y is the cursor's distance from vertex 1.
                    Vertici(2).y = Math.Sqrt(DmpVer1 * DmpVer1 + DmpVer2 * DmpVer2)

                    iPSnapPT = iPSnapPT + 1
                    ReDim Preserve vSnap(iPSnapPT)
                    ReDim Preserve vSnapEntIndex(iPSnapPT)
                    ReDim Preserve vSnapTipo(iPSnapPT)
                    vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.Perpendicolare
                    ' The candidate is placed along the line's direction from vertex 1 at that
                    ' same distance, so its distance from vertex 1 equals the cursor's.
                    vSnap(iPSnapPT).x = disEdited.VertexCoords(1).x + Vertici(2).y * Math.Sin(DmpVer)
                    vSnap(iPSnapPT).y = disEdited.VertexCoords(1).y + Vertici(2).y * Math.Cos(DmpVer)
                    ' z is interpolated by the ratio of that distance to the line length. For a
                    ' length of 10, a distance of 5 and z going from 10 to 20, this gives 15. When
                    ' the length is not above var_global.Teta, the division is skipped and vertex
                    ' 1's z is used.
                    If Math.Abs(Vertici(2).x) > var_global.Teta Then
                        vSnap(iPSnapPT).z = disEdited.VertexCoords(1).z + (disEdited.VertexCoords(2).z - disEdited.VertexCoords(1).z) * Vertici(2).y / Vertici(2).x
                    Else
                        vSnap(iPSnapPT).z = disEdited.VertexCoords(1).z
                    End If
                    vSnapEntIndex(iPSnapPT) = entityOnSnapIndex

                ElseIf disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.Arc Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.CircleEntType Then

                    DmpVer1 = Vertici(1).x - disEdited.VertexCoords(1).x
                    DmpVer2 = Vertici(1).y - disEdited.VertexCoords(1).y
                    ' For an arc or circle, the angle is taken from the centre towards the cursor.
                    ThpCAD.Azimut(DmpVer1, DmpVer2, DmpVer)

                    iPSnapPT = iPSnapPT + 1
                    ReDim Preserve vSnap(iPSnapPT)
                    ReDim Preserve vSnapEntIndex(iPSnapPT)
                    ReDim Preserve vSnapTipo(iPSnapPT)
                    vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.Perpendicolare
                    ' The candidate lies at that angle at radius VertexCoords(2).x from the
                    ' centre, with the centre's z.
                    vSnap(iPSnapPT).x = disEdited.VertexCoords(1).x + disEdited.VertexCoords(2).x * Math.Sin(DmpVer)
                    vSnap(iPSnapPT).y = disEdited.VertexCoords(1).y + disEdited.VertexCoords(2).x * Math.Cos(DmpVer)
                    vSnap(iPSnapPT).z = disEdited.VertexCoords(1).z
                    vSnapEntIndex(iPSnapPT) = entityOnSnapIndex

                ElseIf disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.AreaEntType Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.PoliLineEntType Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.parcelArea Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.RettLineEntType Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.SplineEntType Then

                    ' Same construction as for a line, on the segment Snap_Sub_i to Snap_Sub_i +
                    ' 1, with the same Teta guard on the z interpolation.
                    DmpVer1 = disEdited.VertexCoords(Snap_Sub_i + 1).x - disEdited.VertexCoords(Snap_Sub_i).x
                    DmpVer2 = disEdited.VertexCoords(Snap_Sub_i + 1).y - disEdited.VertexCoords(Snap_Sub_i).y
                    Vertici(2).x = Math.Sqrt(DmpVer1 * DmpVer1 + DmpVer2 * DmpVer2)
                    ThpCAD.Azimut(DmpVer1, DmpVer2, DmpVer)

                    DmpVer1 = Vertici(1).x - disEdited.VertexCoords(Snap_Sub_i).x
                    DmpVer2 = Vertici(1).y - disEdited.VertexCoords(Snap_Sub_i).y
                    Vertici(2).y = Math.Sqrt(DmpVer1 * DmpVer1 + DmpVer2 * DmpVer2)

                    iPSnapPT = iPSnapPT + 1
                    ReDim Preserve vSnap(iPSnapPT)
                    ReDim Preserve vSnapEntIndex(iPSnapPT)
                    ReDim Preserve vSnapTipo(iPSnapPT)
                    vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.Perpendicolare
                    vSnap(iPSnapPT).x = disEdited.VertexCoords(Snap_Sub_i).x + Vertici(2).y * Math.Sin(DmpVer)
                    vSnap(iPSnapPT).y = disEdited.VertexCoords(Snap_Sub_i).y + Vertici(2).y * Math.Cos(DmpVer)
                    If Math.Abs(Vertici(2).x) > var_global.Teta Then
                        vSnap(iPSnapPT).z = disEdited.VertexCoords(Snap_Sub_i).z + (disEdited.VertexCoords(Snap_Sub_i + 1).z - disEdited.VertexCoords(Snap_Sub_i).z) * Vertici(2).y / Vertici(2).x
                    Else
                        vSnap(iPSnapPT).z = disEdited.VertexCoords(Snap_Sub_i).z
                    End If
                    vSnapEntIndex(iPSnapPT) = entityOnSnapIndex

                ElseIf disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.TextEntType Then

                    ' Text edge with the same 4-to-1 wrap; the rest matches the line case.
                    i5 = CShort(Snap_Sub_i + 1)
                    If i5 = 4 Then i5 = 1

                    DmpVer1 = disEdited.VertexCoords(i5).x - disEdited.VertexCoords(Snap_Sub_i).x
                    DmpVer2 = disEdited.VertexCoords(i5).y - disEdited.VertexCoords(Snap_Sub_i).y
                    Vertici(2).x = Math.Sqrt(DmpVer1 * DmpVer1 + DmpVer2 * DmpVer2)
                    ThpCAD.Azimut(DmpVer1, DmpVer2, DmpVer)

                    DmpVer1 = Vertici(1).x - disEdited.VertexCoords(Snap_Sub_i).x
                    DmpVer2 = Vertici(1).y - disEdited.VertexCoords(Snap_Sub_i).y
                    Vertici(2).y = Math.Sqrt(DmpVer1 * DmpVer1 + DmpVer2 * DmpVer2)

                    iPSnapPT = iPSnapPT + 1
                    ReDim Preserve vSnap(iPSnapPT)
                    ReDim Preserve vSnapEntIndex(iPSnapPT)
                    ReDim Preserve vSnapTipo(iPSnapPT)
                    vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.Perpendicolare
                    vSnap(iPSnapPT).x = disEdited.VertexCoords(Snap_Sub_i).x + Vertici(2).y * Math.Sin(DmpVer)
                    vSnap(iPSnapPT).y = disEdited.VertexCoords(Snap_Sub_i).y + Vertici(2).y * Math.Cos(DmpVer)
                    If Math.Abs(Vertici(2).x) > var_global.Teta Then
                        vSnap(iPSnapPT).z = disEdited.VertexCoords(Snap_Sub_i).z + (disEdited.VertexCoords(i5).z - disEdited.VertexCoords(Snap_Sub_i).z) * Vertici(2).y / Vertici(2).x
                    Else
                        vSnap(iPSnapPT).z = disEdited.VertexCoords(Snap_Sub_i).z
                    End If

                    vSnapEntIndex(iPSnapPT) = entityOnSnapIndex

                End If

            End If
        End If
        ''***************************************************************************************************
        'osnap=Proiezione
        ''***************************************************************************************************
        If rito.Osnap(CubeDoc.Types.OsnapEnum.oSnapProiezione) = True Then


            ' When this is False, the mode adds nothing, and the Else branch clears the held
            ' entity.
            If rito.OsnapAttivo() = True Then


                If entityOnSnapIndex > 0 AndAlso EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex).EntityType = CubeDoc.Types.EntityTypeEnum.TextEntType And Snap_Sub_i = 0 Then entityOnSnapIndex = 0
                If entityOnSnapIndex = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, entityOnSnapIndex, Snap_Sub_i, 0)
                If entityOnSnapIndex > 0 AndAlso EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex).EntityType = CubeDoc.Types.EntityTypeEnum.TextEntType And Snap_Sub_i = 0 Then entityOnSnapIndex = 0
                If entityOnSnapIndex > 0 Then
                    Dim disEdited As CubeDoc.Types.Disegno = EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex)
                    If disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.LineEntType Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.TraceLineEntType Then


                        ' fCAD.ProiectionPointOnLine is given the line's two vertices and the
                        ' stored click P1Click; its outputs P1 and p2 become the candidate's x and
                        ' y.
                        fCAD.ProiectionPointOnLine(disEdited.VertexCoords(1).x, disEdited.VertexCoords(1).y, disEdited.VertexCoords(2).x, disEdited.VertexCoords(2).y, _
                        CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, P1, p2)

                        iPSnapPT = iPSnapPT + 1
                        ReDim Preserve vSnap(iPSnapPT)
                        ReDim Preserve vSnapEntIndex(iPSnapPT)
                        ReDim Preserve vSnapTipo(iPSnapPT)
                        vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.Proiezione
                        vSnap(iPSnapPT).x = P1
                        vSnap(iPSnapPT).y = p2
                        ' z is copied from P1Click, not taken from the line.
                        vSnap(iPSnapPT).z = CmdExternalData.P1Click.z
                        vSnapEntIndex(iPSnapPT) = entityOnSnapIndex

                    ElseIf disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.AreaEntType Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.PoliLineEntType Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.parcelArea Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.RettLineEntType Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.SplineEntType Then

                        ' Segment Snap_Sub_i to Snap_Sub_i + 1 of a multi-vertex entity, with the
                        ' same P1Click input.
                        fCAD.ProiectionPointOnLine(disEdited.VertexCoords(Snap_Sub_i).x, disEdited.VertexCoords(Snap_Sub_i).y, disEdited.VertexCoords(Snap_Sub_i + 1).x, disEdited.VertexCoords(Snap_Sub_i + 1).y, _
                        CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, P1, p2)

                        iPSnapPT = iPSnapPT + 1
                        ReDim Preserve vSnap(iPSnapPT)
                        ReDim Preserve vSnapEntIndex(iPSnapPT)
                        ReDim Preserve vSnapTipo(iPSnapPT)
                        vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.Proiezione
                        vSnap(iPSnapPT).x = P1
                        vSnap(iPSnapPT).y = p2
                        vSnap(iPSnapPT).z = CmdExternalData.P1Click.z
                        vSnapEntIndex(iPSnapPT) = entityOnSnapIndex

                    ElseIf disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.TextEntType Then

                        ' Text edge with the 4-to-1 wrap, projected the same way.
                        i5 = CShort(Snap_Sub_i + 1)
                        If i5 = 4 Then i5 = 1
                        fCAD.ProiectionPointOnLine(disEdited.VertexCoords(Snap_Sub_i).x, disEdited.VertexCoords(Snap_Sub_i).y, disEdited.VertexCoords(i5).x, disEdited.VertexCoords(i5).y, _
                        CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, P1, p2)

                        iPSnapPT = iPSnapPT + 1
                        ReDim Preserve vSnap(iPSnapPT)
                        ReDim Preserve vSnapEntIndex(iPSnapPT)
                        ReDim Preserve vSnapTipo(iPSnapPT)
                        vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.Proiezione
                        vSnap(iPSnapPT).x = P1
                        vSnap(iPSnapPT).y = p2
                        vSnap(iPSnapPT).z = CmdExternalData.P1Click.z
                        vSnapEntIndex(iPSnapPT) = entityOnSnapIndex

                    End If


                End If

            Else
                ' Zeroing entityOnSnapIndex discards any held pick, so the later modes that need
                ' an entity pick again.
                P1 = 0
                p2 = 0
                entityOnSnapIndex = 0


            End If
        End If
        ''***************************************************************************************************
        'osnap=tangente ad arco o cerchio
        If rito.Osnap(CubeDoc.Types.OsnapEnum.oSnapTangente) = True Then
            If rito.OsnapAttivo() = True Then
                ' A held entity is reused here without the text check; only arcs and circles
                ' produce a tangent candidate.
                If entityOnSnapIndex = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, entityOnSnapIndex, Snap_Sub_i, 0)
                If entityOnSnapIndex > 0 Then
                    Dim disEdited As CubeDoc.Types.Disegno = EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex)
                    If disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.Arc Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.CircleEntType Then

                        'Calcolo Dimensione e angolo 1 parte
                        DmpVer1 = disEdited.VertexCoords(1).x - CmdExternalData.P1Click.x
                        ' DmpVer is the angle of the vector from P1Click to the centre, and
                        ' Vertici(2).x below is that vector's length d.
                        DmpVer2 = disEdited.VertexCoords(1).y - CmdExternalData.P1Click.y
                        ThpCAD.Azimut(DmpVer1, DmpVer2, DmpVer)

                        'Calcolo Dimensione e angolo 2 parte
                        Vertici(2).x = Math.Sqrt(DmpVer1 * DmpVer1 + DmpVer2 * DmpVer2)
                        ' Vertici(2).y is first d squared minus radius squared. It is positive
                        ' only when P1Click lies outside the circle; otherwise no tangent
                        ' candidate is added.
                        Vertici(2).y = Math.Pow(Vertici(2).x, 2) - Math.Pow(disEdited.VertexCoords(2).x, 2)
                        If Vertici(2).y > 0 Then
                            ' After the root it is the tangent length t. The two tangent points
                            ' lie at distance t from P1Click, turned by plus and minus atan(radius
                            ' / t) from the direction to the centre. Example: d = 5 and radius 3
                            ' give t = 4 and a turn of about 0.6435 radians.
                            Vertici(2).y = Math.Sqrt(Vertici(2).y)
                            Vertici(3).x = CmdExternalData.P1Click.x + Vertici(2).y * Math.Sin(DmpVer - Math.Atan(disEdited.VertexCoords(2).x / Vertici(2).y))
                            Vertici(3).y = CmdExternalData.P1Click.y + Vertici(2).y * Math.Cos(DmpVer - Math.Atan(disEdited.VertexCoords(2).x / Vertici(2).y))
                            Vertici(4).x = CmdExternalData.P1Click.x + Vertici(2).y * Math.Sin(DmpVer + Math.Atan(disEdited.VertexCoords(2).x / Vertici(2).y))
                            Vertici(4).y = CmdExternalData.P1Click.y + Vertici(2).y * Math.Cos(DmpVer + Math.Atan(disEdited.VertexCoords(2).x / Vertici(2).y))
                            ' The tangent point nearer the cursor is kept; on a tie Vertici(3)
                            ' wins because the test is <=.
                            DmpVer1 = Math.Sqrt((Vertici(3).x - Vertici(1).x) ^ 2 + (Vertici(3).y - Vertici(1).y) ^ 2)
                            DmpVer2 = Math.Sqrt((Vertici(4).x - Vertici(1).x) ^ 2 + (Vertici(4).y - Vertici(1).y) ^ 2)
                            If DmpVer1 <= DmpVer2 Then
                                P1 = Vertici(3).x
                                p2 = Vertici(3).y
                            Else
                                P1 = Vertici(4).x
                                p2 = Vertici(4).y
                            End If
                            iPSnapPT = iPSnapPT + 1
                            ReDim Preserve vSnap(iPSnapPT)
                            ReDim Preserve vSnapEntIndex(iPSnapPT)
                            ReDim Preserve vSnapTipo(iPSnapPT)
                            vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.Tangente
                            vSnap(iPSnapPT).x = P1
                            vSnap(iPSnapPT).y = p2
                            ' The tangent candidate takes the centre's z.
                            vSnap(iPSnapPT).z = disEdited.VertexCoords(1).z
                            vSnapEntIndex(iPSnapPT) = entityOnSnapIndex
                        End If
                    End If
                End If
            Else
                ' As in the projection mode, an inactive osnap clears the held pick for the modes
                ' that follow.
                P1 = 0
                p2 = 0
                entityOnSnapIndex = 0
            End If
        End If
        ''***************************************************************************************************
        'osnap=Parallelo
        If rito.Osnap(CubeDoc.Types.OsnapEnum.oSnapParallelo) = True Then


            If rito.OsnapAttivo() = True Then
                If entityOnSnapIndex = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, entityOnSnapIndex, Snap_Sub_i, 0)

                'Carica Punto
                If entityOnSnapIndex > 0 Then
                    Dim disEdited As CubeDoc.Types.Disegno = EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex)
                    If disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.LineEntType Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.TraceLineEntType Then

                        ' Vertici(4) becomes the segment end nearer the cursor, with
                        ' VertexCoords(2) on a tie.
                        Vertici(2).x = Math.Sqrt((Vertici(1).x - disEdited.VertexCoords(1).x) ^ 2 + (Vertici(1).y - disEdited.VertexCoords(1).y) ^ 2)
                        Vertici(3).x = Math.Sqrt((Vertici(1).x - disEdited.VertexCoords(2).x) ^ 2 + (Vertici(1).y - disEdited.VertexCoords(2).y) ^ 2)
                        If Vertici(2).x >= Vertici(3).x Then
                            Vertici(4).x = disEdited.VertexCoords(2).x
                            Vertici(4).y = disEdited.VertexCoords(2).y
                        Else
                            Vertici(4).x = disEdited.VertexCoords(1).x
                            Vertici(4).y = disEdited.VertexCoords(1).y
                        End If

                        ' Vertici(5) receives the outputs of ProiectionPointOnLine for P1Click on
                        ' the line through the segment.
                        fCAD.ProiectionPointOnLine(disEdited.VertexCoords(1).x, disEdited.VertexCoords(1).y, disEdited.VertexCoords(2).x, disEdited.VertexCoords(2).y, _
                        CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, Vertici(5).x, Vertici(5).y)

                        iPSnapPT = iPSnapPT + 1
                        ReDim Preserve vSnap(iPSnapPT)
                        ReDim Preserve vSnapEntIndex(iPSnapPT)
                        ReDim Preserve vSnapTipo(iPSnapPT)
                        vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.Parallelo
                        ' The candidate is the nearer end shifted by the offset from Vertici(5) to
                        ' P1Click, so when Vertici(5) lies on the segment's line, the candidate
                        ' lies on the parallel through P1Click. Example: segment (0,0)-(10,0),
                        ' P1Click (3,2), Vertici(5) returned as (3,0), cursor nearer (10,0): the
                        ' candidate is (10,2).
                        vSnap(iPSnapPT).x = CmdExternalData.P1Click.x - Vertici(5).x + Vertici(4).x
                        vSnap(iPSnapPT).y = CmdExternalData.P1Click.y - Vertici(5).y + Vertici(4).y
                        ' z is taken from P1Click.
                        vSnap(iPSnapPT).z = CmdExternalData.P1Click.z
                        vSnapEntIndex(iPSnapPT) = entityOnSnapIndex
                    ElseIf disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.PoliLineEntType Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.AreaEntType Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.parcelArea Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.RettLineEntType Or disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.SplineEntType Then

                        ' Same construction on segment Snap_Sub_i to Snap_Sub_i + 1, with the
                        ' later vertex winning a distance tie.
                        Vertici(2).x = Math.Sqrt((Vertici(1).x - disEdited.VertexCoords(Snap_Sub_i).x) ^ 2 + (Vertici(1).y - disEdited.VertexCoords(Snap_Sub_i).y) ^ 2)
                        Vertici(3).x = Math.Sqrt((Vertici(1).x - disEdited.VertexCoords(Snap_Sub_i + 1).x) ^ 2 + (Vertici(1).y - disEdited.VertexCoords(Snap_Sub_i + 1).y) ^ 2)
                        If Vertici(2).x >= Vertici(3).x Then
                            Vertici(4).x = disEdited.VertexCoords(Snap_Sub_i + 1).x
                            Vertici(4).y = disEdited.VertexCoords(Snap_Sub_i + 1).y
                        Else
                            Vertici(4).x = disEdited.VertexCoords(Snap_Sub_i).x
                            Vertici(4).y = disEdited.VertexCoords(Snap_Sub_i).y
                        End If

                        fCAD.ProiectionPointOnLine(disEdited.VertexCoords(Snap_Sub_i).x, disEdited.VertexCoords(Snap_Sub_i).y, disEdited.VertexCoords(Snap_Sub_i + 1).x, disEdited.VertexCoords(Snap_Sub_i + 1).y, _
                        CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, Vertici(5).x, Vertici(5).y)

                        iPSnapPT = iPSnapPT + 1
                        ReDim Preserve vSnap(iPSnapPT)
                        ReDim Preserve vSnapEntIndex(iPSnapPT)
                        ReDim Preserve vSnapTipo(iPSnapPT)
                        vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.Parallelo
                        vSnap(iPSnapPT).x = CmdExternalData.P1Click.x - Vertici(5).x + Vertici(4).x
                        vSnap(iPSnapPT).y = CmdExternalData.P1Click.y - Vertici(5).y + Vertici(4).y
                        vSnap(iPSnapPT).z = CmdExternalData.P1Click.z
                        vSnapEntIndex(iPSnapPT) = entityOnSnapIndex

                    End If
                End If

            Else
                P1 = 0
                p2 = 0
                entityOnSnapIndex = 0
            End If
        End If
        ''***************************************************************************************************
        'osnap=Estensione
        If rito.Osnap(CubeDoc.Types.OsnapEnum.oSnapEstensione) = True AndAlso rito.OsnapAttivo() = True Then


            ' Reuses a held entity or picks one; there is no text guard because text falls into an
            ' empty case below.
            If entityOnSnapIndex = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, entityOnSnapIndex, Snap_Sub_i, 0)

            'Carica Punto
            If entityOnSnapIndex > 0 Then
                Dim disEdited As CubeDoc.Types.Disegno = EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex)
                ' parcelArea, text, cloud and image entities match empty cases and add no
                ' candidate.
                Select Case disEdited.EntityType
                    Case CubeDoc.Types.EntityTypeEnum.parcelArea
                    Case CubeDoc.Types.EntityTypeEnum.TextEntType
                    Case CubeDoc.Types.EntityTypeEnum.NuvolaEntType
                    Case CubeDoc.Types.EntityTypeEnum.imageBimEntType
                    Case CubeDoc.Types.EntityTypeEnum.LineEntType, CubeDoc.Types.EntityTypeEnum.TraceLineEntType
                        ' ThpCAD.intersection gets the line's two vertices, P1Click and the cursor
                        ' in Vertici(1), and its result is read from Vertici(2); z comes from
                        ' P1Click.
                        ThpCAD.intersection(disEdited.VertexCoords(1).x, disEdited.VertexCoords(1).y, disEdited.VertexCoords(2).x, disEdited.VertexCoords(2).y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, Vertici(1).x, Vertici(1).y, Vertici(2).x, Vertici(2).y)
                        iPSnapPT = iPSnapPT + 1
                        ReDim Preserve vSnap(iPSnapPT)
                        ReDim Preserve vSnapEntIndex(iPSnapPT)
                        ReDim Preserve vSnapTipo(iPSnapPT)
                        vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.Estensione
                        vSnap(iPSnapPT).x = Vertici(2).x
                        vSnap(iPSnapPT).y = Vertici(2).y
                        vSnap(iPSnapPT).z = CmdExternalData.P1Click.z
                        vSnapEntIndex(iPSnapPT) = entityOnSnapIndex
                    Case CubeDoc.Types.EntityTypeEnum.PoliLineEntType, CubeDoc.Types.EntityTypeEnum.AreaEntType, CubeDoc.Types.EntityTypeEnum.RettLineEntType, CubeDoc.Types.EntityTypeEnum.SplineEntType
                        ' Same call on segment Snap_Sub_i to Snap_Sub_i + 1 for the multi-vertex
                        ' types listed.
                        ThpCAD.intersection(disEdited.VertexCoords(Snap_Sub_i).x, disEdited.VertexCoords(Snap_Sub_i).y, disEdited.VertexCoords(Snap_Sub_i + 1).x, disEdited.VertexCoords(Snap_Sub_i + 1).y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, Vertici(1).x, Vertici(1).y, Vertici(2).x, Vertici(2).y)
                        iPSnapPT = iPSnapPT + 1
                        ReDim Preserve vSnap(iPSnapPT)
                        ReDim Preserve vSnapEntIndex(iPSnapPT)
                        ReDim Preserve vSnapTipo(iPSnapPT)
                        vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.Estensione
                        vSnap(iPSnapPT).x = Vertici(2).x
                        vSnap(iPSnapPT).y = Vertici(2).y
                        vSnap(iPSnapPT).z = CmdExternalData.P1Click.z
                        vSnapEntIndex(iPSnapPT) = entityOnSnapIndex
                End Select
            End If
        End If
        ''***************************************************************************************************
        'SNAP Nuvola
        If rito.Osnap(CubeDoc.Types.OsnapEnum.oSnapNuvola) = True AndAlso rito.OsnapAttivo() = True Then
            If entityOnSnapIndex = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, entityOnSnapIndex, Snap_Sub_i, 0)
            If entityOnSnapIndex > 0 Then
                Dim disEdited As CubeDoc.Types.Disegno = EntDisPianta.EntDisPiantaByIndex(entityOnSnapIndex)
                ' This mode acts only on an entity of type TextEntType; Piano3Pti takes its
                ' vertices 1 to 3 and fills PianoA, PianoB and PianoC.
                If disEdited.EntityType = CubeDoc.Types.EntityTypeEnum.TextEntType Then
                    Global.CubeOffice.rito.Piano3Pti(disEdited.VertexCoords(1), disEdited.VertexCoords(2), disEdited.VertexCoords(3), PianoA, PianoB, PianoC)
                    iPSnapPT = iPSnapPT + 1
                    ReDim Preserve vSnap(iPSnapPT)
                    ReDim Preserve vSnapEntIndex(iPSnapPT)
                    ReDim Preserve vSnapTipo(iPSnapPT)
                    vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.Nuvola
                    vSnapEntIndex(iPSnapPT) = entityOnSnapIndex
                    ' P1Click in 3D is passed with those three values, and the outputs go straight
                    ' into vSnap(iPSnapPT). The ReDim Preserve above must therefore come before
                    ' this call.
                    fCAD.ProiectionPointOnPlane(PianoA, PianoB, PianoC, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, vSnap(iPSnapPT).x, vSnap(iPSnapPT).y, vSnap(iPSnapPT).z)
                End If
            End If
        End If

        'Osnap=Punto griglia
        If rito.Osnap(CubeDoc.Types.OsnapEnum.oSnapPuntoGriglia) = True And var_global.ParamOnOff = True Then
            ''***************************************************************************************************
            If var_global.Parametratura = 4 Or var_global.Parametratura = 5 Then

                ' Grid nodes are multiples of ParamPassoX and ParamPassoY. CInt rounds each bound
                ' to the nearest step count, and for Parametratura 4 or 5 one extra step is added
                ' on each side. Example: ParamMinX 12, ParamMaxX 23, step 5: CInt(2.4) = 2 and
                ' CInt(4.6) = 5, so x runs from 5 to 30 here and from 10 to 25 in the other
                ' branch.
                For DmpVer1 = (CInt(var_global.ParamMinX / var_global.ParamPassoX) - 1) * var_global.ParamPassoX To (CInt(var_global.ParamMaxX / var_global.ParamPassoX) + 1) * var_global.ParamPassoX Step var_global.ParamPassoX

                    For DmpVer2 = (CInt(var_global.ParamMinY / var_global.ParamPassoY) - 1) * var_global.ParamPassoY To (CInt(var_global.ParamMaxY / var_global.ParamPassoY) + 1) * var_global.ParamPassoY Step var_global.ParamPassoY

                        ' rito.SiPuntoSel is given each node and the pixel position. Every node it
                        ' accepts is added, so several grid candidates can appear and the final
                        ' distance test picks among them.
                        If rito.SiPuntoSel(DmpVer1, DmpVer2, CurPos.X, CurPos.Y) Then
                            iPSnapPT = iPSnapPT + 1
                            ReDim Preserve vSnap(iPSnapPT)
                            ReDim Preserve vSnapEntIndex(iPSnapPT)
                            ReDim Preserve vSnapTipo(iPSnapPT)
                            vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.PuntoGriglia
                            vSnap(iPSnapPT).x = DmpVer1
                            vSnap(iPSnapPT).y = DmpVer2
                            ' Grid candidates have z = 0 and entity index 0, so a winning grid
                            ' point clears entityOnSnapIndex.
                            vSnap(iPSnapPT).z = 0
                            vSnapEntIndex(iPSnapPT) = 0
                        End If

                    Next DmpVer2

                Next DmpVer1
            Else
                ' Same walk over rounded bounds, without the extra step on each side.
                For DmpVer1 = CInt(var_global.ParamMinX / var_global.ParamPassoX) * var_global.ParamPassoX To CInt(var_global.ParamMaxX / var_global.ParamPassoX) * var_global.ParamPassoX Step var_global.ParamPassoX

                    For DmpVer2 = CInt(var_global.ParamMinY / var_global.ParamPassoY) * var_global.ParamPassoY To CInt(var_global.ParamMaxY / var_global.ParamPassoY) * var_global.ParamPassoY Step var_global.ParamPassoY

                        If rito.SiPuntoSel(DmpVer1, DmpVer2, CurPos.X, CurPos.Y) Then
                            iPSnapPT = iPSnapPT + 1
                            ReDim Preserve vSnap(iPSnapPT)
                            ReDim Preserve vSnapEntIndex(iPSnapPT)
                            ReDim Preserve vSnapTipo(iPSnapPT)
                            vSnapTipo(iPSnapPT) = CubeDoc.Types.SnapTypeEnum.PuntoGriglia
                            vSnap(iPSnapPT).x = DmpVer1
                            vSnap(iPSnapPT).y = DmpVer2
                            vSnap(iPSnapPT).z = 0
                            vSnapEntIndex(iPSnapPT) = 0
                        End If

                    Next DmpVer2

                Next DmpVer1

            End If
            ''***************************************************************************************************
        End If
        ''***************************************************************************************************
        If iPSnapPT = 0 Then
            ' With no candidate, CSnap keeps its incoming value, and entityOnSnapIndex keeps
            ' whatever the modes left, which may be a picked entity that produced no candidate.
            ValTipoSnap = CubeDoc.Types.SnapTypeEnum.noSnap
            Exit Sub
        ElseIf iPSnapPT = 1 Then
            ' A single candidate is taken as it is, without a distance test.
            CSnap = vSnap(iPSnapPT)
            entityOnSnapIndex = vSnapEntIndex(iPSnapPT)
            ValTipoSnap = vSnapTipo(iPSnapPT)
            'Parto dal primo snappato
            'Calcolo la distanza tra il primo snappato e il punto 1
        ElseIf iPSnapPT > 1 Then
            ' With several candidates, start from candidate 1 and keep the one with the smallest
            ' planar distance to the cursor in Vertici(1); z is ignored.
            CSnap = vSnap(1)
            entityOnSnapIndex = vSnapEntIndex(1)
            ValTipoSnap = vSnapTipo(1)
            DmpVer1 = Vertici(1).x - vSnap(1).x
            DmpVer2 = Vertici(1).y - vSnap(1).y
            PianoB = Math.Sqrt(DmpVer1 * DmpVer1 + DmpVer2 * DmpVer2)
            'Confronto se i punti snappati hanno le distanze inferiori rispetto
            'al punto snappato precedente
            For j = 2 To iPSnapPT
                DmpVer1 = Vertici(1).x - vSnap(j).x
                DmpVer2 = Vertici(1).y - vSnap(j).y
                PianoA = Math.Sqrt(DmpVer1 * DmpVer1 + DmpVer2 * DmpVer2)
                ' The strict < keeps the earlier candidate on ties, so the order of the mode
                ' blocks decides equal cases.
                If PianoA < PianoB Then
                    CSnap = vSnap(j)
                    entityOnSnapIndex = vSnapEntIndex(j)
                    ValTipoSnap = vSnapTipo(j)
                    PianoB = PianoA
                End If
            Next j
        End If

        'rilascio memoria
        vSnap = Nothing
        vSnapEntIndex = Nothing
        vSnapTipo = Nothing
    End Sub


End Class

Partial Class frm_CAD3D
    Inherits AppSharedCS.STX_ControlBehavior_Form

    ''' <summary>
    ''' Collects one candidate per enabled object snap, rito.Osnap(1) to (12), and returns the one
    ''' whose projection lies nearest the cursor. Snap_i and Snap_Sub_i are both input and output: a
    ''' positive Snap_i on entry is reused instead of picking again, and on return it holds the
    ''' winner's index. ValTipoSnap returns the number of the section that produced the winner, or 0
    ''' when none did. CSnap is written only when there is a winner.
    ''' </summary>
    Friend Sub CoordByOsnap3D(ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, ByRef CSnap As CubeDoc.Types.co3d, ByRef ValTipoSnap As Short, ByVal SnapNuvola As Boolean, ByVal CurPos As Drawing.Point)
        ' The sines and cosines of the two view angles are worked out once below and passed
        ' unchanged to every From3Dto2DX, From3Dto2DY and From2Dto3D call. The cursor and every
        ' candidate are therefore measured in one and the same view plane for the whole call.
        Dim Seno_AngOriz As Double
        Dim Coseno_AngOriz As Double
        Dim Seno_AngVert As Double
        Dim Coseno_AngVert As Double
        ' VPtFig holds eleven 2D slots, 0 to 10, and slot 0 is never touched. A slot's x and y may
        ' hold a projected point, a plan point or a bare distance, depending on the section, so
        ' its meaning lasts only within the section that wrote it. The array is also handed to
        ' IntersezionePerOSNAP.
        Dim VPtFig(10) As CubeDoc.Types.co2d
        ' i and j are scratch outputs. They receive perpendicular feet, the third output of
        ' From2Dto3D and a plane coefficient from Piano3Pti. In the closing loop i holds each
        ' candidate's screen-plane distance. Sections 8 to 10 also zero them when no command is
        ' active.
        Dim i As Double
        Dim j As Double
        ' K is the quadrant slot in the quadrant section and the candidate index in the closing
        ' loop. L only scans the distance slots 7 to 9 in the quadrant section.
        Dim K As Integer
        Dim L As Short
        ' N, par1, par2, par3 and TempResPrj change meaning from section to section. The same name
        ' may hold a vector component in one place and an azimuth, a coordinate or a distance in
        ' another, so read each one by the section that last wrote it.
        Dim N As Double
        Dim par1 As Double
        Dim par2 As Double
        Dim par3 As Double
        Dim TempResPrj As Double
        ' Only the intersection section uses these two. The first keeps the real type of the first
        ' entity while that entity is hidden, and the second is the type of the entity found
        ' behind it. Both are passed to IntersezionePerOSNAP.
        Dim TipoEntSnap1 As CubeDoc.Types.EntityTypeEnum
        Dim TipoEntSnap2 As CubeDoc.Types.EntityTypeEnum
        ' UltimoSubSnap counts the candidates gathered so far and is also the index of the newest
        ' one. PrimoSubSnap is the vertex that follows Snap_Sub_i on a polyline edge, after the
        ' wrap from 4 back to 1.
        Dim UltimoSubSnap As Short
        Dim PrimoSubSnap As Short
        ' The three arrays start undimensioned and are sized to the single unused slot 0 before
        ' any section runs. Each section grows all three with ReDim Preserve before it writes, so
        ' a write never lands past the current bound.
        Dim Valori3D() As CubeDoc.Types.co3d
        Dim IndiciEnt() As Integer
        Dim TipiSnap() As Short


        ' The active window is read once here, and only the topographic point section consults it.
        Dim AWActive As CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum

        AWActive = rito.getActiveWindow()
        Dim Documento As CubeDoc.CubeDocument
        ' Every entity lookup below goes through EntDis by Snap_i, and the topographic lookup goes
        ' through PtiTopo. Both come from the document that is active when the method is called.
        Documento = CubeOfficeAppCore.var_global.getActiveDocument()
        Documento.GetLayers()
        Dim PtiTopo As CubeDoc.CubePuntiTopo = Documento.GetPuntiTopo()
        Dim EntDis As CubeDoc.CubeEntDisPianta = Documento.GetEntDisPianta()


        ' Angles are in gon, 400 to a turn. AngOriz = 100 gives PI / 2 rad, with sine 1 and cosine
        ' 0.
        Seno_AngOriz = Math.Sin(R2S3D.AngOriz * Math.PI / 200.0#)
        Coseno_AngOriz = Math.Cos(R2S3D.AngOriz * Math.PI / 200.0#)
        Seno_AngVert = Math.Sin(R2S3D.AngVert * Math.PI / 200.0#)
        Coseno_AngVert = Math.Cos(R2S3D.AngVert * Math.PI / 200.0#)

        ' VPtFig(1) is the cursor in view-plane units, and the final nearest-candidate loop reads
        ' it again. The sections below may use slots 2 to 10 as scratch but must not leave
        ' anything else in slot 1.
        VPtFig(1).x = R2S3D.ScreenToRealX3D(CurPos.X)
        VPtFig(1).y = R2S3D.ScreenToRealY3D(CurPos.Y)
        ' The count starts at 0 on each call. The closing block tells apart zero, one and several
        ' candidates by this value alone.
        UltimoSubSnap = 0
        ' Candidate lists are 1-based with slot 0 unused, and UltimoSubSnap is the count. The
        ' three arrays always grow together, so index K in each describes the same candidate.
        ReDim Valori3D(0)
        ReDim IndiciEnt(0)
        ReDim TipiSnap(0)
        ' ValTipoSnap is cleared on entry, so a value passed in by the caller does not survive. It
        ' changes again only when a candidate wins.
        ValTipoSnap = 0

        ' Each numbered section runs only when its rito.Osnap flag is set, and the sections run in
        ' order from 1 to 12. Snap_i is shared ByRef, so an entity picked by one section is reused
        ' by later sections that read Snap_i, unless a section clears it. Section 1 offers the
        ' vertex of the entity under the cursor whose projection lies nearest the cursor.
        If rito.Osnap(1) Then
            If Snap_i > 0 Then
                ' A polyline hit with Snap_Sub_i = 0 names no edge, and the polyline code needs a
                ' vertex index of 1 to 3. Such a hit is dropped and picked again. The same test
                ' runs after the pick because the pick itself can return such a hit.
                If EntDis.EntDisPiantaByIndex(Snap_i).EntityType = CubeDoc.Types.EntityTypeEnum.FACCE3D And Snap_Sub_i = 0 Then
                    Snap_i = 0
                End If
            End If
            If Snap_i = 0 Then
                ' SelezioneCAD3D writes the entity under the cursor into Snap_i and its edge or
                ' vertex into Snap_Sub_i. When Snap_i comes back as 0, the tests below skip the
                ' rest of the section and no candidate is added.
                Call SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
            End If
            If Snap_i > 0 Then
                If EntDis.EntDisPiantaByIndex(Snap_i).EntityType = CubeDoc.Types.EntityTypeEnum.FACCE3D And Snap_Sub_i = 0 Then
                    Snap_i = 0
                End If
            End If
            If Snap_i > 0 Then
                ' The With block reads the entity at Snap_i. Entity types with no Case below,
                ' Circle among them, add no candidate in this section.
                With EntDis.EntDisPiantaByIndex(Snap_i)
                    Select Case .EntityType
                        ' Segments and QUOTE entities are handled alike, as two vertices held in
                        ' VertexCoords(1) and VertexCoords(2).
                        Case CubeDoc.Types.EntityTypeEnum.Segment, CubeDoc.Types.EntityTypeEnum.QUOTE
                            ' Distances are measured between projected positions in the view
                            ' plane, so the endpoint chosen is the one nearer on screen, not in
                            ' space.
                            VPtFig(2).x = Math.Sqrt(Math.Pow(VPtFig(1).x - From3Dto2DX(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(1).x - R2S3D.OrigineVista3D.x, .VertexCoords(1).y - R2S3D.OrigineVista3D.y, .VertexCoords(1).z - R2S3D.OrigineVista3D.z), 2) + Math.Pow(VPtFig(1).y - From3Dto2DY(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(1).x - R2S3D.OrigineVista3D.x, .VertexCoords(1).y - R2S3D.OrigineVista3D.y, .VertexCoords(1).z - R2S3D.OrigineVista3D.z), 2))
                            VPtFig(3).x = Math.Sqrt(Math.Pow(VPtFig(1).x - From3Dto2DX(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(2).x - R2S3D.OrigineVista3D.x, .VertexCoords(2).y - R2S3D.OrigineVista3D.y, .VertexCoords(2).z - R2S3D.OrigineVista3D.z), 2) + Math.Pow(VPtFig(1).y - From3Dto2DY(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(2).x - R2S3D.OrigineVista3D.x, .VertexCoords(2).y - R2S3D.OrigineVista3D.y, .VertexCoords(2).z - R2S3D.OrigineVista3D.z), 2))
                            ' On a tie vertex 2 wins.
                            If VPtFig(2).x >= VPtFig(3).x Then
                                UltimoSubSnap += 1
                                ReDim Preserve Valori3D(UltimoSubSnap)
                                ReDim Preserve IndiciEnt(UltimoSubSnap)
                                ReDim Preserve TipiSnap(UltimoSubSnap)
                                ' TipiSnap records the section number, here 1, which ValTipoSnap
                                ' reports if this candidate wins. IndiciEnt records Snap_i as it
                                ' stands after the checks, so it is the index Snap_i returns.
                                TipiSnap(UltimoSubSnap) = 1
                                Valori3D(UltimoSubSnap) = .VertexCoords(2)
                                IndiciEnt(UltimoSubSnap) = Snap_i
                            Else
                                UltimoSubSnap += 1
                                ReDim Preserve Valori3D(UltimoSubSnap)
                                ReDim Preserve IndiciEnt(UltimoSubSnap)
                                ReDim Preserve TipiSnap(UltimoSubSnap)
                                TipiSnap(UltimoSubSnap) = 1
                                ' Vertex 1 is offered only when it is strictly nearer on screen
                                ' than vertex 2.
                                Valori3D(UltimoSubSnap) = .VertexCoords(1)
                                IndiciEnt(UltimoSubSnap) = Snap_i
                            End If


                        Case CubeDoc.Types.EntityTypeEnum.Arc
                            ' VertexCoords(1) is the centre, and VertexCoords(2) packs the radius
                            ' in x and the end angles as y and y + z. Points use x = centre +
                            ' r·sin and y = centre + r·cos, and the stored angles are shifted here
                            ' by PI / 2.
                            VPtFig(2).x = From3Dto2DX(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(1).x + .VertexCoords(2).x * Math.Sin(.VertexCoords(2).y + Math.PI / 2) - R2S3D.OrigineVista3D.x, .VertexCoords(1).y + .VertexCoords(2).x * Math.Cos(.VertexCoords(2).y + Math.PI / 2) - R2S3D.OrigineVista3D.y, .VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                            VPtFig(2).y = From3Dto2DY(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(1).x + .VertexCoords(2).x * Math.Sin(.VertexCoords(2).y + Math.PI / 2) - R2S3D.OrigineVista3D.x, .VertexCoords(1).y + .VertexCoords(2).x * Math.Cos(.VertexCoords(2).y + Math.PI / 2) - R2S3D.OrigineVista3D.y, .VertexCoords(1).z - R2S3D.OrigineVista3D.z)

                            ' The end point uses angle y + z. Example: centre (0,0), radius 2, y =
                            ' 0 and z = PI / 2 put the start at angle PI / 2, the point (2,0), and
                            ' the end at angle PI, the point (0,-2).
                            VPtFig(3).x = From3Dto2DX(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(1).x + .VertexCoords(2).x * Math.Sin(.VertexCoords(2).y + .VertexCoords(2).z + Math.PI / 2) - R2S3D.OrigineVista3D.x, .VertexCoords(1).y + .VertexCoords(2).x * Math.Cos(.VertexCoords(2).y + .VertexCoords(2).z + Math.PI / 2) - R2S3D.OrigineVista3D.y, .VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                            VPtFig(3).y = From3Dto2DY(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(1).x + .VertexCoords(2).x * Math.Sin(.VertexCoords(2).y + .VertexCoords(2).z + Math.PI / 2) - R2S3D.OrigineVista3D.x, .VertexCoords(1).y + .VertexCoords(2).x * Math.Cos(.VertexCoords(2).y + .VertexCoords(2).z + Math.PI / 2) - R2S3D.OrigineVista3D.y, .VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                            ' VPtFig(4).x and VPtFig(5).x are the screen-plane distances from the
                            ' cursor to the projected start and end points computed just above.
                            VPtFig(4).x = Math.Sqrt(Math.Pow(VPtFig(1).x - VPtFig(2).x, 2) + Math.Pow(VPtFig(1).y - VPtFig(2).y, 2))
                            VPtFig(5).x = Math.Sqrt(Math.Pow(VPtFig(1).x - VPtFig(3).x, 2) + Math.Pow(VPtFig(1).y - VPtFig(3).y, 2))
                            ' On a tie the end at angle y + z is offered.
                            If VPtFig(4).x >= VPtFig(5).x Then
                                UltimoSubSnap += 1
                                ReDim Preserve Valori3D(UltimoSubSnap)
                                ReDim Preserve IndiciEnt(UltimoSubSnap)
                                ReDim Preserve TipiSnap(UltimoSubSnap)
                                TipiSnap(UltimoSubSnap) = 1
                                ' The candidate lies at the end angle y + z, the end nearer on
                                ' screen.
                                Valori3D(UltimoSubSnap).x = .VertexCoords(1).x + .VertexCoords(2).x * Math.Sin(.VertexCoords(2).y + .VertexCoords(2).z + Math.PI / 2)
                                Valori3D(UltimoSubSnap).y = .VertexCoords(1).y + .VertexCoords(2).x * Math.Cos(.VertexCoords(2).y + .VertexCoords(2).z + Math.PI / 2)
                                Valori3D(UltimoSubSnap).z = .VertexCoords(1).z
                                IndiciEnt(UltimoSubSnap) = Snap_i
                            Else
                                UltimoSubSnap += 1
                                ReDim Preserve Valori3D(UltimoSubSnap)
                                ReDim Preserve IndiciEnt(UltimoSubSnap)
                                ReDim Preserve TipiSnap(UltimoSubSnap)
                                TipiSnap(UltimoSubSnap) = 1
                                ' The start at angle y is offered only when it is strictly nearer
                                ' on screen. Its z, like the end's, is the centre's z, so both arc
                                ' ends lie on the horizontal plane through the centre.
                                Valori3D(UltimoSubSnap).x = .VertexCoords(1).x + .VertexCoords(2).x * Math.Sin(.VertexCoords(2).y + Math.PI / 2)
                                Valori3D(UltimoSubSnap).y = .VertexCoords(1).y + .VertexCoords(2).x * Math.Cos(.VertexCoords(2).y + Math.PI / 2)
                                Valori3D(UltimoSubSnap).z = .VertexCoords(1).z
                                IndiciEnt(UltimoSubSnap) = Snap_i
                            End If

                        ' Only the insertion point is offered.
                        Case CubeDoc.Types.EntityTypeEnum.Text
                            ' A single point needs no distance test, so the candidate is added at
                            ' once.
                            UltimoSubSnap += 1
                            ReDim Preserve Valori3D(UltimoSubSnap)
                            ReDim Preserve IndiciEnt(UltimoSubSnap)
                            ReDim Preserve TipiSnap(UltimoSubSnap)
                            TipiSnap(UltimoSubSnap) = 1
                            Valori3D(UltimoSubSnap) = .VertexCoords(1)
                            IndiciEnt(UltimoSubSnap) = Snap_i

                        ' Snap_Sub_i is not 0 here, because the tests above clear Snap_i for a
                        ' polyline hit without an edge.
                        Case CubeDoc.Types.EntityTypeEnum.FACCE3D

                            ' Polyline edges run over vertices 1 to 3 and close back. Snap_Sub_i =
                            ' 3 gives PrimoSubSnap = 4, which wraps to 1, so edge 3 joins vertex 3
                            ' to vertex 1.
                            PrimoSubSnap = Snap_Sub_i + 1
                            If PrimoSubSnap = 4 Then PrimoSubSnap = 1

                            ' VPtFig(2).x is the screen-plane distance to vertex Snap_Sub_i, and
                            ' VPtFig(3).x is the distance to vertex PrimoSubSnap. Example:
                            ' Snap_Sub_i = 2 compares vertices 2 and 3, and on a tie vertex 3 is
                            ' offered.
                            VPtFig(2).x = Math.Sqrt(Math.Pow(VPtFig(1).x - From3Dto2DX(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(Snap_Sub_i).x - R2S3D.OrigineVista3D.x, .VertexCoords(Snap_Sub_i).y - R2S3D.OrigineVista3D.y, .VertexCoords(Snap_Sub_i).z - R2S3D.OrigineVista3D.z), 2) + Math.Pow(VPtFig(1).y - From3Dto2DY(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(Snap_Sub_i).x - R2S3D.OrigineVista3D.x, .VertexCoords(Snap_Sub_i).y - R2S3D.OrigineVista3D.y, .VertexCoords(Snap_Sub_i).z - R2S3D.OrigineVista3D.z), 2))
                            VPtFig(3).x = Math.Sqrt(Math.Pow(VPtFig(1).x - From3Dto2DX(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(PrimoSubSnap).x - R2S3D.OrigineVista3D.x, .VertexCoords(PrimoSubSnap).y - R2S3D.OrigineVista3D.y, .VertexCoords(PrimoSubSnap).z - R2S3D.OrigineVista3D.z), 2) + Math.Pow(VPtFig(1).y - From3Dto2DY(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(PrimoSubSnap).x - R2S3D.OrigineVista3D.x, .VertexCoords(PrimoSubSnap).y - R2S3D.OrigineVista3D.y, .VertexCoords(PrimoSubSnap).z - R2S3D.OrigineVista3D.z), 2))
                            If VPtFig(2).x >= VPtFig(3).x Then
                                UltimoSubSnap += 1
                                ReDim Preserve Valori3D(UltimoSubSnap)
                                ReDim Preserve IndiciEnt(UltimoSubSnap)
                                ReDim Preserve TipiSnap(UltimoSubSnap)
                                TipiSnap(UltimoSubSnap) = 1
                                Valori3D(UltimoSubSnap) = .VertexCoords(PrimoSubSnap)
                                IndiciEnt(UltimoSubSnap) = Snap_i
                            Else
                                UltimoSubSnap += 1
                                ReDim Preserve Valori3D(UltimoSubSnap)
                                ReDim Preserve IndiciEnt(UltimoSubSnap)
                                ReDim Preserve TipiSnap(UltimoSubSnap)
                                TipiSnap(UltimoSubSnap) = 1
                                Valori3D(UltimoSubSnap) = .VertexCoords(Snap_Sub_i)
                                IndiciEnt(UltimoSubSnap) = Snap_i
                            End If


                        ' These types are open vertex chains. Snap_Sub_i selects the edge from
                        ' vertex Snap_Sub_i to Snap_Sub_i + 1, with no wrap as there is for the
                        ' polyline.
                        Case CubeDoc.Types.EntityTypeEnum.CoordinateTopo, CubeDoc.Types.EntityTypeEnum.ParagrafoTesto, CubeDoc.Types.EntityTypeEnum.BattutaTopo, CubeDoc.Types.EntityTypeEnum.SymbolAnnotation, CubeDoc.Types.EntityTypeEnum.Cella, CubeDoc.Types.EntityTypeEnum.CoordinataGPS, CubeDoc.Types.EntityTypeEnum.GraficoLineare
                            ' VertexCoords(Snap_Sub_i + 1) is read, so Snap_Sub_i must be below
                            ' the entity's last vertex index. Example: Snap_Sub_i = 4 compares
                            ' vertices 4 and 5, and on a tie vertex 5 is offered.
                            VPtFig(2).x = Math.Sqrt(Math.Pow(VPtFig(1).x - From3Dto2DX(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(Snap_Sub_i).x - R2S3D.OrigineVista3D.x, .VertexCoords(Snap_Sub_i).y - R2S3D.OrigineVista3D.y, .VertexCoords(Snap_Sub_i).z - R2S3D.OrigineVista3D.z), 2) + Math.Pow(VPtFig(1).y - From3Dto2DY(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(Snap_Sub_i).x - R2S3D.OrigineVista3D.x, .VertexCoords(Snap_Sub_i).y - R2S3D.OrigineVista3D.y, .VertexCoords(Snap_Sub_i).z - R2S3D.OrigineVista3D.z), 2))
                            VPtFig(3).x = Math.Sqrt(Math.Pow(VPtFig(1).x - From3Dto2DX(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(Snap_Sub_i + 1).x - R2S3D.OrigineVista3D.x, .VertexCoords(Snap_Sub_i + 1).y - R2S3D.OrigineVista3D.y, .VertexCoords(Snap_Sub_i + 1).z - R2S3D.OrigineVista3D.z), 2) + Math.Pow(VPtFig(1).y - From3Dto2DY(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(Snap_Sub_i + 1).x - R2S3D.OrigineVista3D.x, .VertexCoords(Snap_Sub_i + 1).y - R2S3D.OrigineVista3D.y, .VertexCoords(Snap_Sub_i + 1).z - R2S3D.OrigineVista3D.z), 2))
                            If VPtFig(2).x >= VPtFig(3).x Then
                                UltimoSubSnap += 1
                                ReDim Preserve Valori3D(UltimoSubSnap)
                                ReDim Preserve IndiciEnt(UltimoSubSnap)
                                ReDim Preserve TipiSnap(UltimoSubSnap)
                                TipiSnap(UltimoSubSnap) = 1
                                Valori3D(UltimoSubSnap) = .VertexCoords(Snap_Sub_i + 1)
                                IndiciEnt(UltimoSubSnap) = Snap_i
                            Else
                                UltimoSubSnap += 1
                                ReDim Preserve Valori3D(UltimoSubSnap)
                                ReDim Preserve IndiciEnt(UltimoSubSnap)
                                ReDim Preserve TipiSnap(UltimoSubSnap)
                                TipiSnap(UltimoSubSnap) = 1
                                Valori3D(UltimoSubSnap) = .VertexCoords(Snap_Sub_i)
                                IndiciEnt(UltimoSubSnap) = Snap_i
                            End If

                    End Select
                End With
            End If
        End If

        ' Topographic points neither use nor change Snap_i; their index is stored only in the
        ' candidate.
        If rito.Osnap(2) Then
            ' The topographic search runs only when getActiveWindow returned 1 or 3. Any other
            ' window adds nothing here.
            If AWActive = 1 Or AWActive = 3 Then
                Dim IPtopo As Integer
                ' RicercaPuntiTopo3D writes the index of the topographic point found at the cursor
                ' into IPtopo. IPtopo starts at 0, so if the search sets nothing, or a value of 0
                ' or less, no candidate is added.
                RicercaPuntiTopo3D(CurPos.X, CurPos.Y, IPtopo)
                If IPtopo > 0 Then
                    UltimoSubSnap += 1
                    ReDim Preserve Valori3D(UltimoSubSnap)
                    ReDim Preserve IndiciEnt(UltimoSubSnap)
                    ReDim Preserve TipiSnap(UltimoSubSnap)
                    TipiSnap(UltimoSubSnap) = 2
                    ' PointByIndex is reached only after the index test, so it is never called
                    ' with an index of 0 or less.
                    With PtiTopo.PointByIndex(IPtopo)
                        Valori3D(UltimoSubSnap).x = .Pos.x
                        Valori3D(UltimoSubSnap).y = .Pos.y
                        Valori3D(UltimoSubSnap).z = .Pos.z
                    End With
                    ' For this kind IndiciEnt holds a topographic point index, not an entity
                    ' index, so Snap_i on return means a topographic point when ValTipoSnap is 2.
                    IndiciEnt(UltimoSubSnap) = IPtopo
                End If
            End If
        End If

        ' Section 3 offers the midpoint of the entity or edge under the cursor. It runs the same
        ' polyline test and pick as section 1, so when section 1 has already found an entity, the
        ' same entity and edge are reused here without a new pick.
        If rito.Osnap(3) Then
            If Snap_i > 0 Then
                If EntDis.EntDisPiantaByIndex(Snap_i).EntityType = CubeDoc.Types.EntityTypeEnum.FACCE3D And Snap_Sub_i = 0 Then
                    Snap_i = 0
                End If
            End If
            If Snap_i = 0 Then
                Call SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
            End If
            If Snap_i > 0 Then
                If EntDis.EntDisPiantaByIndex(Snap_i).EntityType = CubeDoc.Types.EntityTypeEnum.FACCE3D And Snap_Sub_i = 0 Then
                    Snap_i = 0
                End If
            End If
            If Snap_i > 0 Then
                With EntDis.EntDisPiantaByIndex(Snap_i)
                    Select Case .EntityType
                        Case CubeDoc.Types.EntityTypeEnum.Segment, CubeDoc.Types.EntityTypeEnum.QUOTE
                            ' Example: vertices (0,0,0) and (10,4,2) give the midpoint (5,2,1).
                            UltimoSubSnap += 1
                            ReDim Preserve Valori3D(UltimoSubSnap)
                            ReDim Preserve IndiciEnt(UltimoSubSnap)
                            ReDim Preserve TipiSnap(UltimoSubSnap)
                            TipiSnap(UltimoSubSnap) = 3
                            ' The midpoint averages z too, so on a sloping segment it lies halfway
                            ' up.
                            Valori3D(UltimoSubSnap).x = (.VertexCoords(1).x + .VertexCoords(2).x) / 2
                            Valori3D(UltimoSubSnap).y = (.VertexCoords(1).y + .VertexCoords(2).y) / 2
                            Valori3D(UltimoSubSnap).z = (.VertexCoords(1).z + .VertexCoords(2).z) / 2
                            IndiciEnt(UltimoSubSnap) = Snap_i

                        ' For the open chains the midpoint is that of the edge from vertex
                        ' Snap_Sub_i to Snap_Sub_i + 1. CoordinateTopo and CoordinataGPS, which
                        ' section 1 accepts, have no Case here and give no midpoint.
                        Case CubeDoc.Types.EntityTypeEnum.ParagrafoTesto, CubeDoc.Types.EntityTypeEnum.BattutaTopo, CubeDoc.Types.EntityTypeEnum.SymbolAnnotation, CubeDoc.Types.EntityTypeEnum.Cella, CubeDoc.Types.EntityTypeEnum.GraficoLineare
                            UltimoSubSnap += 1
                            ReDim Preserve Valori3D(UltimoSubSnap)
                            ReDim Preserve IndiciEnt(UltimoSubSnap)
                            ReDim Preserve TipiSnap(UltimoSubSnap)
                            TipiSnap(UltimoSubSnap) = 3
                            Valori3D(UltimoSubSnap).x = (.VertexCoords(Snap_Sub_i).x + .VertexCoords(Snap_Sub_i + 1).x) / 2
                            Valori3D(UltimoSubSnap).y = (.VertexCoords(Snap_Sub_i).y + .VertexCoords(Snap_Sub_i + 1).y) / 2
                            Valori3D(UltimoSubSnap).z = (.VertexCoords(Snap_Sub_i).z + .VertexCoords(Snap_Sub_i + 1).z) / 2
                            IndiciEnt(UltimoSubSnap) = Snap_i

                        Case CubeDoc.Types.EntityTypeEnum.FACCE3D

                            ' The polyline edge wraps as in section 1. Example: Snap_Sub_i = 3
                            ' averages vertices 3 and 1.
                            PrimoSubSnap = Snap_Sub_i + 1
                            If PrimoSubSnap = 4 Then PrimoSubSnap = 1
                            UltimoSubSnap += 1
                            ReDim Preserve Valori3D(UltimoSubSnap)
                            ReDim Preserve IndiciEnt(UltimoSubSnap)
                            ReDim Preserve TipiSnap(UltimoSubSnap)
                            TipiSnap(UltimoSubSnap) = 3
                            Valori3D(UltimoSubSnap).x = (.VertexCoords(Snap_Sub_i).x + .VertexCoords(PrimoSubSnap).x) / 2
                            Valori3D(UltimoSubSnap).y = (.VertexCoords(Snap_Sub_i).y + .VertexCoords(PrimoSubSnap).y) / 2
                            Valori3D(UltimoSubSnap).z = (.VertexCoords(Snap_Sub_i).z + .VertexCoords(PrimoSubSnap).z) / 2
                            IndiciEnt(UltimoSubSnap) = Snap_i

                    End Select
                End With
            End If
        End If

        ' Arcs and circles store their centre in VertexCoords(1), which is offered as is.
        If rito.Osnap(4) Then
            ' Section 4 picks only when Snap_i is 0. A pick here also sets Snap_Sub_i, which later
            ' sections read.
            If Snap_i = 0 Then
                Call SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
            End If
            ' There is no polyline test here, so Snap_i may still hold the entity found by an
            ' earlier section.
            If Snap_i > 0 Then
                With EntDis.EntDisPiantaByIndex(Snap_i)
                    Select Case .EntityType
                        ' Only arcs and circles add a candidate. Every other type leaves the
                        ' Select with nothing added.
                        Case CubeDoc.Types.EntityTypeEnum.Circle, CubeDoc.Types.EntityTypeEnum.Arc
                            UltimoSubSnap += 1
                            ReDim Preserve Valori3D(UltimoSubSnap)
                            ReDim Preserve IndiciEnt(UltimoSubSnap)
                            ReDim Preserve TipiSnap(UltimoSubSnap)
                            TipiSnap(UltimoSubSnap) = 4
                            ' The centre is offered as stored, z included, so the candidate sits
                            ' at the centre's own height.
                            Valori3D(UltimoSubSnap) = .VertexCoords(1)
                            IndiciEnt(UltimoSubSnap) = Snap_i
                    End Select
                End With
            End If
        End If

        ' Section 5 offers the quadrant point whose projection lies nearest the cursor. Like
        ' section 4, it reuses any Snap_i already held and applies no polyline test.
        If rito.Osnap(5) Then
            If Snap_i = 0 Then
                Call SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
            End If
            If Snap_i > 0 Then
                With EntDis.EntDisPiantaByIndex(Snap_i)
                    ' For an arc the four quadrants are taken on the full circle of radius
                    ' VertexCoords(2).x. The arc's angles in y and z are not read here.
                    If .EntityType = CubeDoc.Types.EntityTypeEnum.Arc Or .EntityType = CubeDoc.Types.EntityTypeEnum.Circle Then
                        ' par1 is the running angle of the loop below. It must start at 0 so that
                        ' slot 2 holds the quadrant at angle 0.
                        par1 = 0.0#
                        ' Quadrant points sit at 0, PI / 2, PI and 3 PI / 2, with sin for x and
                        ' cos for y, so 0 points to +y and PI / 2 to +x. VPtFig(2) to (5) receive
                        ' their projections.
                        For K = 2 To 5
                            ' Each quadrant point is offset from the centre by the radius in plan
                            ' only and keeps the centre's z before it is projected.
                            VPtFig(K).x = From3Dto2DX(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(1).x + .VertexCoords(2).x * Math.Sin(par1) - R2S3D.OrigineVista3D.x, .VertexCoords(1).y + .VertexCoords(2).x * Math.Cos(par1) - R2S3D.OrigineVista3D.y, .VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                            VPtFig(K).y = From3Dto2DY(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(1).x + .VertexCoords(2).x * Math.Sin(par1) - R2S3D.OrigineVista3D.x, .VertexCoords(1).y + .VertexCoords(2).x * Math.Cos(par1) - R2S3D.OrigineVista3D.y, .VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                            par1 += Math.PI / 2
                        Next
                        ' VPtFig(6).x to VPtFig(9).x are the cursor's distances to the projected
                        ' quadrants in slots 2 to 5. Distance slot K + 4 therefore pairs with
                        ' quadrant slot K.
                        VPtFig(6).x = Math.Sqrt(Math.Pow(VPtFig(1).x - VPtFig(2).x, 2) + Math.Pow(VPtFig(1).y - VPtFig(2).y, 2))
                        VPtFig(7).x = Math.Sqrt(Math.Pow(VPtFig(1).x - VPtFig(3).x, 2) + Math.Pow(VPtFig(1).y - VPtFig(3).y, 2))
                        VPtFig(8).x = Math.Sqrt(Math.Pow(VPtFig(1).x - VPtFig(4).x, 2) + Math.Pow(VPtFig(1).y - VPtFig(4).y, 2))
                        VPtFig(9).x = Math.Sqrt(Math.Pow(VPtFig(1).x - VPtFig(5).x, 2) + Math.Pow(VPtFig(1).y - VPtFig(5).y, 2))
                        ' VPtFig(10).x holds the smallest distance so far and K its slot, 6 to 9.
                        ' Ties keep the lower slot.
                        VPtFig(10).x = VPtFig(6).x
                        K = 6
                        For L = 7 To 9
                            If VPtFig(L).x < VPtFig(10).x Then
                                K = L
                                VPtFig(10).x = VPtFig(L).x
                            End If
                        Next
                        UltimoSubSnap += 1
                        ReDim Preserve Valori3D(UltimoSubSnap)
                        ReDim Preserve IndiciEnt(UltimoSubSnap)
                        ReDim Preserve TipiSnap(UltimoSubSnap)
                        TipiSnap(UltimoSubSnap) = 5
                        ' The slot is turned back into an angle. Example: K = 8 gives par2 = PI,
                        ' the point (cx, cy - r).
                        par2 = (K - 6) * Math.PI / 2
                        Valori3D(UltimoSubSnap).x = .VertexCoords(1).x + .VertexCoords(2).x * Math.Sin(par2)
                        Valori3D(UltimoSubSnap).y = .VertexCoords(1).y + .VertexCoords(2).x * Math.Cos(par2)
                        ' The quadrant point takes the centre's z, as the projected points above
                        ' did.
                        Valori3D(UltimoSubSnap).z = .VertexCoords(1).z
                        IndiciEnt(UltimoSubSnap) = Snap_i
                    End If
                End With
            End If
        End If

        ' Section 6 offers the intersection of the entity under the cursor with a second entity,
        ' found under the cursor once the first is hidden. It begins with the same polyline test
        ' and pick as section 1.
        If rito.Osnap(6) Then
            If Snap_i > 0 Then
                If EntDis.EntDisPiantaByIndex(Snap_i).EntityType = CubeDoc.Types.EntityTypeEnum.FACCE3D And Snap_Sub_i = 0 Then
                    Snap_i = 0
                End If
            End If
            If Snap_i = 0 Then
                Call SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
            End If
            If Snap_i > 0 Then
                If EntDis.EntDisPiantaByIndex(Snap_i).EntityType = CubeDoc.Types.EntityTypeEnum.FACCE3D And Snap_Sub_i = 0 Then
                    Snap_i = 0
                End If
            End If
            If Snap_i > 0 Then
                Dim Snap_i_memo As Integer = Snap_i
                Dim Snap_Sub_i_memo As Integer = Snap_Sub_i
                ' Snap_i is zeroed before the second pick so the first entity's index cannot pass
                ' for a second hit. Both original indices are kept in the _memo copies for
                ' IntersezionePerOSNAP.
                Snap_i = 0
                With EntDis.EntDisPiantaByIndex(Snap_i_memo)
                    ' The first entity's real type is saved before it is overwritten, and every
                    ' path below writes it back from here.
                    TipoEntSnap1 = .EntityType
                    ' Hiding the first entity as pnone makes the second pick return a different
                    ' entity under the cursor. Every path below must restore TipoEntSnap1, and any
                    ' new exit added inside this block must too, or the entity stays typed pnone
                    ' in the document.
                    .EntityType = CubeDoc.Types.EntityTypeEnum.pnone
                    ' This pick overwrites Snap_Sub_i with the second entity's edge. The first
                    ' entity's edge survives only in Snap_Sub_i_memo.
                    SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
                    If Snap_i > 0 Then
                        If EntDis.EntDisPiantaByIndex(Snap_i).EntityType = CubeDoc.Types.EntityTypeEnum.FACCE3D And Snap_Sub_i = 0 Then
                            Snap_i = 0
                        End If
                    End If
                    If Snap_i > 0 Then
                        ' This is reached only when the second pick found an entity that also
                        ' passes the polyline test.
                        TipoEntSnap2 = EntDis.EntDisPiantaByIndex(Snap_i).EntityType
                        ' On success the intersection comes back in par1, par2 and TempResPrj as
                        ' x, y and z.
                        If rito.IntersezionePerOSNAP(par1, par2, TempResPrj, EntDis, VPtFig, TipoEntSnap1, TipoEntSnap2, Snap_i, Snap_Sub_i, Snap_Sub_i_memo, Snap_i_memo) Then
                            ' On success the type is written back before the candidate is
                            ' recorded.
                            .EntityType = TipoEntSnap1
                            UltimoSubSnap += 1
                            ReDim Preserve Valori3D(UltimoSubSnap)
                            ReDim Preserve IndiciEnt(UltimoSubSnap)
                            ReDim Preserve TipiSnap(UltimoSubSnap)
                            TipiSnap(UltimoSubSnap) = 6
                            Valori3D(UltimoSubSnap).x = par1
                            Valori3D(UltimoSubSnap).y = par2
                            Valori3D(UltimoSubSnap).z = TempResPrj
                            ' The candidate records the second entity, not the one in Snap_i_memo.
                            IndiciEnt(UltimoSubSnap) = Snap_i
                        Else
                            ' A failed intersection clears Snap_i, so later sections pick again
                            ' from the cursor.
                            Snap_i = 0
                            .EntityType = TipoEntSnap1
                        End If
                    Else
                        ' The second pick found nothing usable, or found a polyline without an
                        ' edge. Snap_i is cleared and the first entity's type is written back, so
                        ' no candidate is added.
                        Snap_i = 0
                        .EntityType = TipoEntSnap1
                    End If
                End With
            End If
        End If

        ' Section 7 offers the point on the entity nearest the cursor, worked out in plan. It
        ' begins with the same polyline test and pick as section 1.
        If rito.Osnap(7) Then
            If Snap_i > 0 Then
                If EntDis.EntDisPiantaByIndex(Snap_i).EntityType = CubeDoc.Types.EntityTypeEnum.FACCE3D And Snap_Sub_i = 0 Then
                    Snap_i = 0
                End If
            End If
            If Snap_i = 0 Then
                Call SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
            End If
            If Snap_i > 0 Then
                If EntDis.EntDisPiantaByIndex(Snap_i).EntityType = CubeDoc.Types.EntityTypeEnum.FACCE3D And Snap_Sub_i = 0 Then
                    Snap_i = 0
                End If
            End If
            If Snap_i > 0 Then
                With EntDis.EntDisPiantaByIndex(Snap_i)
                    If .EntityType = CubeDoc.Types.EntityTypeEnum.Segment Or .EntityType = CubeDoc.Types.EntityTypeEnum.QUOTE Then
                        ' par1 and par2 are the plan components from vertex 1 to vertex 2, and
                        ' VPtFig(2).x is the plan length. Example: (0,0) to (30,40) gives a length
                        ' of 50.
                        par1 = .VertexCoords(2).x - .VertexCoords(1).x
                        par2 = .VertexCoords(2).y - .VertexCoords(1).y
                        VPtFig(2).x = Math.Sqrt(par1 * par1 + par2 * par2)
                        ' TempResPrj is used below with Sin for x and Cos for y, so it gives the
                        ' segment's direction in the same north-based radians.
                        CubeOfficeAppCore.ThpCAD.Azimut(par1, par2, TempResPrj)
                        ' The cursor is carried onto the horizontal plane at the segment's mean z.
                        ' Only the plan x and y written to VPtFig(3) are used.
                        From2Dto3D(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, R2S3D.ScreenToRealX3D(CurPos.X), R2S3D.ScreenToRealY3D(CurPos.Y), ((.VertexCoords(1).z + .VertexCoords(2).z) / 2), VPtFig(3).x, VPtFig(3).y, i)

                        par1 = VPtFig(3).x - .VertexCoords(1).x
                        par2 = VPtFig(3).y - .VertexCoords(1).y
                        ' VPtFig(2).y is the plan distance from vertex 1 to the cursor point. The
                        ' candidate is laid off by that distance along the azimuth from vertex 1
                        ' toward vertex 2.
                        VPtFig(2).y = Math.Sqrt(par1 * par1 + par2 * par2)
                        ' Example: vertex 1 at (0,0), vertex 2 at (10,0) and the cursor point at
                        ' (3,4) give a distance of 5. The candidate is (5,0), because the azimuth
                        ' along +x has sine 1 and cosine 0.
                        UltimoSubSnap += 1
                        ReDim Preserve Valori3D(UltimoSubSnap)
                        ReDim Preserve IndiciEnt(UltimoSubSnap)
                        ReDim Preserve TipiSnap(UltimoSubSnap)
                        TipiSnap(UltimoSubSnap) = 7
                        Valori3D(UltimoSubSnap).x = .VertexCoords(1).x + VPtFig(2).y * Math.Sin(TempResPrj)
                        Valori3D(UltimoSubSnap).y = .VertexCoords(1).y + VPtFig(2).y * Math.Cos(TempResPrj)
                        ' z follows the segment's slope. Example: z1 = 10, z2 = 20, length 50 and
                        ' distance 10 give z = 12. Past vertex 2 the distance exceeds the length
                        ' and z is extrapolated. A length within Teta would divide by almost zero,
                        ' so vertex 1's z is used instead.
                        If Math.Abs(VPtFig(2).x) > CubeOfficeAppCore.var_global.Teta Then
                            Valori3D(UltimoSubSnap).z = .VertexCoords(1).z + ((.VertexCoords(2).z - .VertexCoords(1).z) * VPtFig(2).y / VPtFig(2).x)
                        Else
                            Valori3D(UltimoSubSnap).z = .VertexCoords(1).z
                        End If
                        IndiciEnt(UltimoSubSnap) = Snap_i

                    ' Example: centre (0,0), radius 2 and the cursor point at (3,4) give the
                    ' candidate (1.2,1.6), two units out from the centre toward the cursor.
                    ElseIf .EntityType = CubeDoc.Types.EntityTypeEnum.Arc Or .EntityType = CubeDoc.Types.EntityTypeEnum.Circle Then

                        ' For arcs and circles the candidate is the point on the circle in the
                        ' direction from the centre to the cursor, taken on the plane at the
                        ' centre's z.
                        From2Dto3D(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, R2S3D.ScreenToRealX3D(CurPos.X), R2S3D.ScreenToRealY3D(CurPos.Y), .VertexCoords(1).z, VPtFig(3).x, VPtFig(3).y, i)
                        ' par1 and par2 run from the centre to the cursor point, so the azimuth
                        ' points outward toward the cursor.
                        par1 = VPtFig(3).x - .VertexCoords(1).x
                        par2 = VPtFig(3).y - .VertexCoords(1).y
                        CubeOfficeAppCore.ThpCAD.Azimut(par1, par2, TempResPrj)
                        UltimoSubSnap += 1
                        ReDim Preserve Valori3D(UltimoSubSnap)
                        ReDim Preserve IndiciEnt(UltimoSubSnap)
                        ReDim Preserve TipiSnap(UltimoSubSnap)
                        TipiSnap(UltimoSubSnap) = 7
                        Valori3D(UltimoSubSnap).x = .VertexCoords(1).x + .VertexCoords(2).x * Math.Sin(TempResPrj)
                        ' The radius is read from VertexCoords(2).x, as for arcs and circles
                        ' elsewhere in the method.
                        Valori3D(UltimoSubSnap).y = .VertexCoords(1).y + .VertexCoords(2).x * Math.Cos(TempResPrj)
                        Valori3D(UltimoSubSnap).z = .VertexCoords(1).z
                        IndiciEnt(UltimoSubSnap) = Snap_i

                    ElseIf .EntityType = CubeDoc.Types.EntityTypeEnum.BattutaTopo Or .EntityType = CubeDoc.Types.EntityTypeEnum.ParagrafoTesto Or .EntityType = CubeDoc.Types.EntityTypeEnum.SymbolAnnotation Or .EntityType = CubeDoc.Types.EntityTypeEnum.Cella Or .EntityType = CubeDoc.Types.EntityTypeEnum.GraficoLineare Then
                        ' This is the same construction as for a segment, on the edge from vertex
                        ' Snap_Sub_i to Snap_Sub_i + 1.
                        par1 = .VertexCoords(Snap_Sub_i + 1).x - .VertexCoords(Snap_Sub_i).x
                        par2 = .VertexCoords(Snap_Sub_i + 1).y - .VertexCoords(Snap_Sub_i).y
                        ' Example: Snap_Sub_i = 2 uses the edge from vertex 2 to vertex 3, and the
                        ' z slope is taken from the heights of those two vertices.
                        VPtFig(2).x = Math.Sqrt(par1 * par1 + par2 * par2)
                        CubeOfficeAppCore.ThpCAD.Azimut(par1, par2, TempResPrj)
                        From2Dto3D(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, R2S3D.ScreenToRealX3D(CurPos.X), R2S3D.ScreenToRealY3D(CurPos.Y), (.VertexCoords(Snap_Sub_i).z + .VertexCoords(Snap_Sub_i + 1).z) / 2, VPtFig(3).x, VPtFig(3).y, i)
                        par1 = VPtFig(3).x - .VertexCoords(Snap_Sub_i).x
                        par2 = VPtFig(3).y - .VertexCoords(Snap_Sub_i).y
                        VPtFig(2).y = Math.Sqrt(par1 * par1 + par2 * par2)
                        UltimoSubSnap += 1
                        ReDim Preserve Valori3D(UltimoSubSnap)
                        ReDim Preserve IndiciEnt(UltimoSubSnap)
                        ReDim Preserve TipiSnap(UltimoSubSnap)
                        TipiSnap(UltimoSubSnap) = 7
                        Valori3D(UltimoSubSnap).x = .VertexCoords(Snap_Sub_i).x + VPtFig(2).y * Math.Sin(TempResPrj)
                        Valori3D(UltimoSubSnap).y = .VertexCoords(Snap_Sub_i).y + VPtFig(2).y * Math.Cos(TempResPrj)
                        ' As for segments, a plan edge length within Teta falls back to the start
                        ' vertex's z instead of dividing by it.
                        If Math.Abs(VPtFig(2).x) > CubeOfficeAppCore.var_global.Teta Then
                            Valori3D(UltimoSubSnap).z = .VertexCoords(Snap_Sub_i).z + ((.VertexCoords(Snap_Sub_i + 1).z - .VertexCoords(Snap_Sub_i).z) * VPtFig(2).y / VPtFig(2).x)
                        Else
                            Valori3D(UltimoSubSnap).z = .VertexCoords(Snap_Sub_i).z
                        End If
                        IndiciEnt(UltimoSubSnap) = Snap_i

                    ' This is the same construction on the polyline edge, with the wrap from
                    ' vertex 3 to vertex 1.
                    ElseIf .EntityType = CubeDoc.Types.EntityTypeEnum.FACCE3D Then
                        PrimoSubSnap = Snap_Sub_i + 1
                        If PrimoSubSnap = 4 Then PrimoSubSnap = 1
                        par1 = .VertexCoords(PrimoSubSnap).x - .VertexCoords(Snap_Sub_i).x
                        par2 = .VertexCoords(PrimoSubSnap).y - .VertexCoords(Snap_Sub_i).y
                        ' Example: Snap_Sub_i = 3 uses the edge from vertex 3 back to vertex 1.
                        VPtFig(2).x = Math.Sqrt(par1 * par1 + par2 * par2)
                        CubeOfficeAppCore.ThpCAD.Azimut(par1, par2, TempResPrj)
                        From2Dto3D(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, R2S3D.ScreenToRealX3D(CurPos.X), R2S3D.ScreenToRealY3D(CurPos.Y), (.VertexCoords(Snap_Sub_i).z + .VertexCoords(PrimoSubSnap).z) / 2, VPtFig(3).x, VPtFig(3).y, i)
                        par1 = VPtFig(3).x - .VertexCoords(Snap_Sub_i).x
                        par2 = VPtFig(3).y - .VertexCoords(Snap_Sub_i).y
                        VPtFig(2).y = Math.Sqrt(par1 * par1 + par2 * par2)
                        UltimoSubSnap += 1
                        ReDim Preserve Valori3D(UltimoSubSnap)
                        ReDim Preserve IndiciEnt(UltimoSubSnap)
                        ReDim Preserve TipiSnap(UltimoSubSnap)
                        TipiSnap(UltimoSubSnap) = 7
                        Valori3D(UltimoSubSnap).x = .VertexCoords(Snap_Sub_i).x + VPtFig(2).y * Math.Sin(TempResPrj)
                        Valori3D(UltimoSubSnap).y = .VertexCoords(Snap_Sub_i).y + VPtFig(2).y * Math.Cos(TempResPrj)
                        If Math.Abs(VPtFig(2).x) > CubeOfficeAppCore.var_global.Teta Then
                            Valori3D(UltimoSubSnap).z = .VertexCoords(Snap_Sub_i).z + ((.VertexCoords(PrimoSubSnap).z - .VertexCoords(Snap_Sub_i).z) * VPtFig(2).y / VPtFig(2).x)
                        Else
                            Valori3D(UltimoSubSnap).z = .VertexCoords(Snap_Sub_i).z
                        End If
                        IndiciEnt(UltimoSubSnap) = Snap_i
                    End If
                End With
            End If
        End If

        ' Section 8 offers the foot of the perpendicular from the command's first point onto the
        ' line of the entity or edge under the cursor.
        If rito.Osnap(8) Then
            ' Sections 8 to 11 work from CmdExternalData.P1Click, the point already given in the
            ' running command, so they need OsnapAttivo.
            If rito.OsnapAttivo() Then
                ' Sections 8 to 12 pick only when Snap_i is 0. They apply no polyline test before
                ' using Snap_Sub_i.
                If Snap_i = 0 Then
                    Call SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
                End If

                If Snap_i > 0 Then
                    With EntDis.EntDisPiantaByIndex(Snap_i)
                        ' The segment test and the chain test are two separate If blocks. An
                        ' entity matches at most one of them, so at most one candidate is added.
                        If .EntityType = CubeDoc.Types.EntityTypeEnum.Segment Or .EntityType = CubeDoc.Types.EntityTypeEnum.QUOTE Then

                            ' This is the foot of the perpendicular from P1Click onto the
                            ' segment's line, in plan. Its z is taken from P1Click, not from the
                            ' entity.
                            fCAD.ProiectionPointOnLine(.VertexCoords(1).x, .VertexCoords(1).y, .VertexCoords(2).x, .VertexCoords(2).y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, i, j)

                            ' Example: line (0,0)-(10,0) and P1Click (3,2,5) give the candidate
                            ' (3,0,5).
                            UltimoSubSnap += 1
                            ReDim Preserve Valori3D(UltimoSubSnap)
                            ReDim Preserve IndiciEnt(UltimoSubSnap)
                            ReDim Preserve TipiSnap(UltimoSubSnap)
                            TipiSnap(UltimoSubSnap) = 8
                            Valori3D(UltimoSubSnap).x = i
                            Valori3D(UltimoSubSnap).y = j
                            Valori3D(UltimoSubSnap).z = CmdExternalData.P1Click.z
                            IndiciEnt(UltimoSubSnap) = Snap_i
                        End If
                        If .EntityType = CubeDoc.Types.EntityTypeEnum.BattutaTopo Or .EntityType = CubeDoc.Types.EntityTypeEnum.ParagrafoTesto Or .EntityType = CubeDoc.Types.EntityTypeEnum.SymbolAnnotation Or .EntityType = CubeDoc.Types.EntityTypeEnum.Cella Or .EntityType = CubeDoc.Types.EntityTypeEnum.GraficoLineare Then

                            ' For the chain types the line is the edge from vertex Snap_Sub_i to
                            ' Snap_Sub_i + 1.
                            fCAD.ProiectionPointOnLine(.VertexCoords(Snap_Sub_i).x, .VertexCoords(Snap_Sub_i).y, .VertexCoords(Snap_Sub_i + 1).x, .VertexCoords(Snap_Sub_i + 1).y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, i, j)

                            UltimoSubSnap += 1
                            ReDim Preserve Valori3D(UltimoSubSnap)
                            ReDim Preserve IndiciEnt(UltimoSubSnap)
                            ReDim Preserve TipiSnap(UltimoSubSnap)
                            TipiSnap(UltimoSubSnap) = 8
                            Valori3D(UltimoSubSnap).x = i
                            Valori3D(UltimoSubSnap).y = j
                            Valori3D(UltimoSubSnap).z = CmdExternalData.P1Click.z
                            IndiciEnt(UltimoSubSnap) = Snap_i
                        End If
                    End With
                End If
            Else
                ' Without an active command Snap_i is cleared, so later sections pick again from
                ' the cursor.
                i = 0.0#
                j = 0.0#
                Snap_i = 0
            End If
        End If

        ' Section 9 offers a tangent point on an arc or circle, seen from the command's first
        ' point.
        If rito.Osnap(9) Then
            If rito.OsnapAttivo() Then
                If Snap_i = 0 Then
                    Call SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
                End If

                If Snap_i > 0 Then
                    With EntDis.EntDisPiantaByIndex(Snap_i)
                        If .EntityType = CubeDoc.Types.EntityTypeEnum.Arc Or .EntityType = CubeDoc.Types.EntityTypeEnum.Circle Then
                            ' par1 and par2 run from P1Click to the centre. TempResPrj is the
                            ' azimuth of that direction, and VPtFig(2).x is the distance d.
                            par1 = .VertexCoords(1).x - CmdExternalData.P1Click.x
                            par2 = .VertexCoords(1).y - CmdExternalData.P1Click.y
                            CubeOfficeAppCore.ThpCAD.Azimut(par1, par2, TempResPrj)
                            VPtFig(2).x = Math.Sqrt((par1 * par1) + (par2 * par2))
                            VPtFig(2).y = Math.Pow(VPtFig(2).x, 2) - Math.Pow(.VertexCoords(2).x, 2) 'R
                            ' The tangent length t = sqrt(d² - r²) exists only when P1Click lies
                            ' outside the circle; on or inside it no candidate is added. Example:
                            ' d = 5 and r = 3 give t = 4.
                            If VPtFig(2).y > 0.0# Then
                                ' From here on VPtFig(2).y holds t itself, not t squared.
                                VPtFig(2).y = Math.Sqrt(VPtFig(2).y)
                                ' The two tangent points lie at distance t from P1Click, at the
                                ' azimuth to the centre plus or minus atan(r / t). With r = 3 and
                                ' t = 4 the offset is about 0.6435 rad.
                                VPtFig(3).x = CmdExternalData.P1Click.x + VPtFig(2).y * Math.Sin(TempResPrj - Math.Atan(.VertexCoords(2).x / VPtFig(2).y))
                                VPtFig(3).y = CmdExternalData.P1Click.y + VPtFig(2).y * Math.Cos(TempResPrj - Math.Atan(.VertexCoords(2).x / VPtFig(2).y))
                                VPtFig(4).x = CmdExternalData.P1Click.x + VPtFig(2).y * Math.Sin(TempResPrj + Math.Atan(.VertexCoords(2).x / VPtFig(2).y))
                                VPtFig(4).y = CmdExternalData.P1Click.y + VPtFig(2).y * Math.Cos(TempResPrj + Math.Atan(.VertexCoords(2).x / VPtFig(2).y))
                                par1 = Math.Sqrt(Math.Pow(VPtFig(3).x - VPtFig(1).x, 2) + Math.Pow(VPtFig(3).y - VPtFig(1).y, 2))
                                par2 = Math.Sqrt(Math.Pow(VPtFig(4).x - VPtFig(1).x, 2) + Math.Pow(VPtFig(4).y - VPtFig(1).y, 2))
                                ' The tangent point nearer VPtFig(1) is kept, and a tie keeps the
                                ' first.
                                If par1 <= par2 Then
                                    i = VPtFig(3).x
                                    j = VPtFig(3).y
                                Else
                                    i = VPtFig(4).x
                                    j = VPtFig(4).y
                                End If

                                UltimoSubSnap += 1
                                ReDim Preserve Valori3D(UltimoSubSnap)
                                ReDim Preserve IndiciEnt(UltimoSubSnap)
                                ReDim Preserve TipiSnap(UltimoSubSnap)
                                TipiSnap(UltimoSubSnap) = 9
                                Valori3D(UltimoSubSnap).x = i
                                Valori3D(UltimoSubSnap).y = j
                                ' Tangent points take the centre's z.
                                Valori3D(UltimoSubSnap).z = .VertexCoords(1).z
                                IndiciEnt(UltimoSubSnap) = Snap_i
                            End If
                        End If
                    End With
                End If
            Else
                ' Without an active command this section clears Snap_i, i and j, as section 8
                ' does, so later sections pick again.
                i = 0.0#
                j = 0.0#
                Snap_i = 0
            End If
        End If

        ' Section 10 offers a point on the line through P1Click that runs parallel to the entity
        ' or edge under the cursor.
        If rito.Osnap(10) Then
            If rito.OsnapAttivo() Then
                If Snap_i = 0 Then
                    Call SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
                End If

                If Snap_i > 0 Then
                    With EntDis.EntDisPiantaByIndex(Snap_i)

                        Select Case .EntityType
                            ' These types add no parallel candidate.
                            Case CubeDoc.Types.EntityTypeEnum.FACCE3D, CubeDoc.Types.EntityTypeEnum.DimensionManager, CubeDoc.Types.EntityTypeEnum.CoordinataGPS
                            ' Types with no Case here, Arc and Circle among them, add nothing,
                            ' just as the listed types above do.
                            Case CubeDoc.Types.EntityTypeEnum.Segment, CubeDoc.Types.EntityTypeEnum.QUOTE

                                VPtFig(2).x = Math.Sqrt(Math.Pow(VPtFig(1).x - From3Dto2DX(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(1).x - R2S3D.OrigineVista3D.x, .VertexCoords(1).y - R2S3D.OrigineVista3D.y, .VertexCoords(1).z - R2S3D.OrigineVista3D.z), 2) + Math.Pow(VPtFig(1).y - From3Dto2DY(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(1).x - R2S3D.OrigineVista3D.x, .VertexCoords(1).y - R2S3D.OrigineVista3D.y, .VertexCoords(1).z - R2S3D.OrigineVista3D.z), 2))
                                VPtFig(3).x = Math.Sqrt(Math.Pow(VPtFig(1).x - From3Dto2DX(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(2).x - R2S3D.OrigineVista3D.x, .VertexCoords(2).y - R2S3D.OrigineVista3D.y, .VertexCoords(2).z - R2S3D.OrigineVista3D.z), 2) + Math.Pow(VPtFig(1).y - From3Dto2DY(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(2).x - R2S3D.OrigineVista3D.x, .VertexCoords(2).y - R2S3D.OrigineVista3D.y, .VertexCoords(2).z - R2S3D.OrigineVista3D.z), 2))
                                ' The endpoint nearer the cursor on screen is chosen as in section
                                ' 1, with vertex 2 on a tie. Only its plan x and y are kept, in
                                ' VPtFig(4).
                                If VPtFig(2).x >= VPtFig(3).x Then
                                    VPtFig(4).x = .VertexCoords(2).x
                                    VPtFig(4).y = .VertexCoords(2).y
                                Else
                                    VPtFig(4).x = .VertexCoords(1).x
                                    VPtFig(4).y = .VertexCoords(1).y
                                End If

                                ' VPtFig(5) receives the plan foot of the perpendicular from
                                ' P1Click onto the segment's line.
                                fCAD.ProiectionPointOnLine(.VertexCoords(1).x, .VertexCoords(1).y, .VertexCoords(2).x, .VertexCoords(2).y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, VPtFig(5).x, VPtFig(5).y)
                                UltimoSubSnap += 1
                                ReDim Preserve Valori3D(UltimoSubSnap)
                                ReDim Preserve IndiciEnt(UltimoSubSnap)
                                ReDim Preserve TipiSnap(UltimoSubSnap)
                                TipiSnap(UltimoSubSnap) = 10
                                ' The nearer endpoint is shifted by the perpendicular offset from
                                ' the line to P1Click, giving a point on the parallel through
                                ' P1Click. Example: line (0,0)-(10,0) and P1Click (3,2) give foot
                                ' (3,0); the nearer endpoint (10,0) becomes (10,2).
                                Valori3D(UltimoSubSnap).x = CmdExternalData.P1Click.x - VPtFig(5).x + VPtFig(4).x
                                Valori3D(UltimoSubSnap).y = CmdExternalData.P1Click.y - VPtFig(5).y + VPtFig(4).y
                                ' The z is taken from P1Click, so the parallel stays at the height
                                ' of the first point.
                                Valori3D(UltimoSubSnap).z = CmdExternalData.P1Click.z
                                IndiciEnt(UltimoSubSnap) = Snap_i


                            ' This is the same construction on the edge from vertex Snap_Sub_i to
                            ' Snap_Sub_i + 1, with vertex Snap_Sub_i + 1 taken on a tie.
                            Case CubeDoc.Types.EntityTypeEnum.ParagrafoTesto, CubeDoc.Types.EntityTypeEnum.BattutaTopo, CubeDoc.Types.EntityTypeEnum.SymbolAnnotation, CubeDoc.Types.EntityTypeEnum.Cella, CubeDoc.Types.EntityTypeEnum.GraficoLineare

                                VPtFig(2).x = Math.Sqrt(Math.Pow(VPtFig(1).x - From3Dto2DX(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(Snap_Sub_i).x - R2S3D.OrigineVista3D.x, .VertexCoords(Snap_Sub_i).y - R2S3D.OrigineVista3D.y, .VertexCoords(Snap_Sub_i).z - R2S3D.OrigineVista3D.z), 2) + Math.Pow(VPtFig(1).y - From3Dto2DY(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(Snap_Sub_i).x - R2S3D.OrigineVista3D.x, .VertexCoords(Snap_Sub_i).y - R2S3D.OrigineVista3D.y, .VertexCoords(Snap_Sub_i).z - R2S3D.OrigineVista3D.z), 2))
                                VPtFig(3).x = Math.Sqrt(Math.Pow(VPtFig(1).x - From3Dto2DX(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(Snap_Sub_i + 1).x - R2S3D.OrigineVista3D.x, .VertexCoords(Snap_Sub_i + 1).y - R2S3D.OrigineVista3D.y, .VertexCoords(Snap_Sub_i + 1).z - R2S3D.OrigineVista3D.z), 2) + Math.Pow(VPtFig(1).y - From3Dto2DY(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, .VertexCoords(Snap_Sub_i + 1).x - R2S3D.OrigineVista3D.x, .VertexCoords(Snap_Sub_i + 1).y - R2S3D.OrigineVista3D.y, .VertexCoords(Snap_Sub_i + 1).z - R2S3D.OrigineVista3D.z), 2))
                                If VPtFig(2).x >= VPtFig(3).x Then
                                    VPtFig(4).x = .VertexCoords(Snap_Sub_i + 1).x
                                    VPtFig(4).y = .VertexCoords(Snap_Sub_i + 1).y
                                Else
                                    VPtFig(4).x = .VertexCoords(Snap_Sub_i).x
                                    VPtFig(4).y = .VertexCoords(Snap_Sub_i).y
                                End If

                                fCAD.ProiectionPointOnLine(.VertexCoords(Snap_Sub_i).x, .VertexCoords(Snap_Sub_i).y, .VertexCoords(Snap_Sub_i + 1).x, .VertexCoords(Snap_Sub_i + 1).y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, VPtFig(5).x, VPtFig(5).y)
                                UltimoSubSnap += 1
                                ReDim Preserve Valori3D(UltimoSubSnap)
                                ReDim Preserve IndiciEnt(UltimoSubSnap)
                                ReDim Preserve TipiSnap(UltimoSubSnap)
                                TipiSnap(UltimoSubSnap) = 10
                                Valori3D(UltimoSubSnap).x = CmdExternalData.P1Click.x - VPtFig(5).x + VPtFig(4).x
                                Valori3D(UltimoSubSnap).y = CmdExternalData.P1Click.y - VPtFig(5).y + VPtFig(4).y
                                Valori3D(UltimoSubSnap).z = CmdExternalData.P1Click.z
                                IndiciEnt(UltimoSubSnap) = Snap_i

                        End Select
                    End With
                End If
            Else
                i = 0.0#
                j = 0.0#
                Snap_i = 0
            End If
        End If

        ' Section 11 offers the point where the entity's line meets the line from P1Click through
        ' the cursor's plan position. Unlike sections 8 to 10 it has no Else, so with no active
        ' command Snap_i, i and j are left as they are.
        If rito.Osnap(11) Then
            If rito.OsnapAttivo() Then
                If Snap_i = 0 Then
                    Call SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
                End If

                If Snap_i > 0 Then
                    With EntDis.EntDisPiantaByIndex(Snap_i)

                        Select Case .EntityType
                            ' These types add no candidate. Unlike section 10, SymbolAnnotation is
                            ' among them.
                            Case CubeDoc.Types.EntityTypeEnum.FACCE3D, CubeDoc.Types.EntityTypeEnum.DimensionManager, CubeDoc.Types.EntityTypeEnum.SymbolAnnotation, CubeDoc.Types.EntityTypeEnum.CoordinataGPS

                            Case CubeDoc.Types.EntityTypeEnum.Segment, CubeDoc.Types.EntityTypeEnum.QUOTE

                                ' The candidate comes back in VPtFig(2), and its z is taken from
                                ' P1Click.
                                From2Dto3D(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, R2S3D.ScreenToRealX3D(CurPos.X), R2S3D.ScreenToRealY3D(CurPos.Y), CmdExternalData.P1Click.z, VPtFig(3).x, VPtFig(3).y, i)
                                CubeOfficeAppCore.ThpCAD.intersection(.VertexCoords(1).x, .VertexCoords(1).y, .VertexCoords(2).x, .VertexCoords(2).y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, VPtFig(3).x, VPtFig(3).y, VPtFig(2).x, VPtFig(2).y)
                                UltimoSubSnap += 1
                                ReDim Preserve Valori3D(UltimoSubSnap)
                                ReDim Preserve IndiciEnt(UltimoSubSnap)
                                ReDim Preserve TipiSnap(UltimoSubSnap)
                                TipiSnap(UltimoSubSnap) = 11
                                Valori3D(UltimoSubSnap).x = VPtFig(2).x
                                Valori3D(UltimoSubSnap).y = VPtFig(2).y
                                Valori3D(UltimoSubSnap).z = CmdExternalData.P1Click.z
                                IndiciEnt(UltimoSubSnap) = Snap_i

                            ' This is the same construction on the edge from vertex Snap_Sub_i to
                            ' Snap_Sub_i + 1.
                            Case CubeDoc.Types.EntityTypeEnum.ParagrafoTesto, CubeDoc.Types.EntityTypeEnum.BattutaTopo, CubeDoc.Types.EntityTypeEnum.Cella, CubeDoc.Types.EntityTypeEnum.GraficoLineare
                                From2Dto3D(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, R2S3D.ScreenToRealX3D(CurPos.X), R2S3D.ScreenToRealY3D(CurPos.Y), CmdExternalData.P1Click.z, VPtFig(3).x, VPtFig(3).y, i)
                                CubeOfficeAppCore.ThpCAD.intersection(.VertexCoords(Snap_Sub_i).x, .VertexCoords(Snap_Sub_i).y, .VertexCoords(Snap_Sub_i + 1).x, .VertexCoords(Snap_Sub_i + 1).y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, VPtFig(3).x, VPtFig(3).y, VPtFig(2).x, VPtFig(2).y)
                                UltimoSubSnap += 1
                                ReDim Preserve Valori3D(UltimoSubSnap)
                                ReDim Preserve IndiciEnt(UltimoSubSnap)
                                ReDim Preserve TipiSnap(UltimoSubSnap)
                                TipiSnap(UltimoSubSnap) = 11
                                Valori3D(UltimoSubSnap).x = VPtFig(2).x
                                Valori3D(UltimoSubSnap).y = VPtFig(2).y
                                Valori3D(UltimoSubSnap).z = CmdExternalData.P1Click.z
                                IndiciEnt(UltimoSubSnap) = Snap_i

                        End Select
                    End With
                End If
            End If
        End If


        ' Section 12 offers the projection of P1Click onto the plane of the polyline under the
        ' cursor.
        If rito.Osnap(12) Then
            If rito.OsnapAttivo() Then
                If Snap_i = 0 Then Call SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
                If Snap_i > 0 Then
                    With EntDis.EntDisPiantaByIndex(Snap_i)
                        ' The plane uses vertices 1, 2 and 3 whatever Snap_Sub_i holds, so a
                        ' polyline picked without an edge is still used here. Other types add
                        ' nothing.
                        If .EntityType = CubeDoc.Types.EntityTypeEnum.FACCE3D Then

                            ' The plane through polyline vertices 1, 2 and 3 comes back in i, N
                            ' and par3, which only feed ProiectionPointOnPlane. N is reused later
                            ' as the best distance.
                            CubeOffice.rito.Piano3Pti(.VertexCoords(1), .VertexCoords(2), .VertexCoords(3), i, N, par3)
                            UltimoSubSnap += 1
                            ReDim Preserve Valori3D(UltimoSubSnap)
                            ReDim Preserve IndiciEnt(UltimoSubSnap)
                            ReDim Preserve TipiSnap(UltimoSubSnap)
                            TipiSnap(UltimoSubSnap) = 12
                            ' The section number and the entity index are filled in first, and the
                            ' projection call fills in the coordinates.
                            IndiciEnt(UltimoSubSnap) = Snap_i
                            ' The slot is grown before this call because the projection writes
                            ' straight into Valori3D(UltimoSubSnap).
                            fCAD.ProiectionPointOnPlane(i, N, par3, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, Valori3D(UltimoSubSnap).x, Valori3D(UltimoSubSnap).y, Valori3D(UltimoSubSnap).z)

                        End If
                    End With
                End If
            End If
        End If

        If rito.Osnap(13) Then

        End If

        ' With no candidate CSnap is left as the caller passed it, and Snap_i keeps whatever the
        ' sections left in it, so ValTipoSnap = 0 is the only sign of no snap.
        If UltimoSubSnap = 0 Then
            ValTipoSnap = 0
        ElseIf UltimoSubSnap = 1 Then
            ' A single candidate wins without any distance test.
            CSnap = Valori3D(UltimoSubSnap)
            Snap_i = IndiciEnt(UltimoSubSnap)
            ValTipoSnap = TipiSnap(UltimoSubSnap)
        ElseIf UltimoSubSnap > 1 Then

            ' The first candidate is the starting best, and N is its screen-plane distance from
            ' the cursor.
            CSnap = Valori3D(1)
            Snap_i = IndiciEnt(1)
            ValTipoSnap = TipiSnap(1)

            ' par1 and par2 are the screen-plane offsets from the cursor to the first candidate's
            ' projection, which is shifted by OrigineVista3D as everywhere else.
            par1 = VPtFig(1).x - From3Dto2DX(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, Valori3D(1).x - R2S3D.OrigineVista3D.x, Valori3D(1).y - R2S3D.OrigineVista3D.y, Valori3D(1).z - R2S3D.OrigineVista3D.z)
            par2 = VPtFig(1).y - From3Dto2DY(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, Valori3D(1).x - R2S3D.OrigineVista3D.x, Valori3D(1).y - R2S3D.OrigineVista3D.y, Valori3D(1).z - R2S3D.OrigineVista3D.z)
            N = Math.Sqrt(par1 * par1 + par2 * par2)

            ' Example: distances 3, 1.5 and 2 for candidates 1, 2 and 3 leave candidate 2 as the
            ' winner, with N = 1.5.
            For K = 2 To UltimoSubSnap
                par1 = VPtFig(1).x - From3Dto2DX(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, Valori3D(K).x - R2S3D.OrigineVista3D.x, Valori3D(K).y - R2S3D.OrigineVista3D.y, Valori3D(K).z - R2S3D.OrigineVista3D.z)
                par2 = VPtFig(1).y - From3Dto2DY(R2S3D.DistPtoVis, Seno_AngOriz, Seno_AngVert, Coseno_AngOriz, Coseno_AngVert, Valori3D(K).x - R2S3D.OrigineVista3D.x, Valori3D(K).y - R2S3D.OrigineVista3D.y, Valori3D(K).z - R2S3D.OrigineVista3D.z)
                ' i now holds candidate K's distance. Its earlier use as a scratch output no
                ' longer matters at this point.
                i = Math.Sqrt(par1 * par1 + par2 * par2)
                ' Strict less-than keeps the earlier candidate on a tie, so the lower-numbered
                ' snap section wins.
                If i < N Then
                    CSnap = Valori3D(K)
                    Snap_i = IndiciEnt(K)
                    ValTipoSnap = TipiSnap(K)
                    N = i
                End If
            Next
        End If
        ' The three local lists are released once the winner has been assigned to the ByRef
        ' outputs.
        Valori3D = Nothing
        IndiciEnt = Nothing
        TipiSnap = Nothing

    End Sub


End Class

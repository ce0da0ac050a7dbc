' Hit-tests a mouse position in the 3D view against the drawing entities of the active document
' and reports the first one found through the ByRef outputs Snap_i (1-based entity index) and
' Snap_Sub_i (segment or edge index), both left at 0 when nothing is hit. Every vertex is shifted
' by R2S3D.OrigineVista3D and projected to view-plane coordinates with From3Dto2DX/From3Dto2DY
' using the view angles, while R2S3D's ScreenToReal/RealToScreen conversions move between those
' coordinates and pixels. Depending on the entity type, the projected geometry is tested against a
' square tolerance box around the cursor, against sampled outline points through SiPuntoSel3D, or
' with a point-in-triangle test. Entities are scanned from the last index down, and the first hit
' jumps straight to the Fine label.
Imports System.Math
Imports System.Runtime.InteropServices
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeDoc.CubeGeomUtils
Imports CubeOfficeAppCore.var_global
Imports CubeOfficeAppCore.ThpCAD
Imports CubeOfficeAppCore.CAD_Def

Partial Public Class frm_CAD3D
    Inherits AppSharedCS.STX_ControlBehavior_Form


#Region "SELEZIONE CON MOUSE IN PSP .. FUNZ.: SELEZIONE OGGETTI"

    'SELEZIONE DEGLI OGGETTI
    Public Sub SelezioneCAD3D(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer,
                            ByRef Snap_Sub_i As Integer, Optional ByVal TipoSel As Short = 0)
        Dim bk As CubeDocument = getActiveDocument()
        Dim PCLay As CubeLayers = bk.GetLayers
        Dim PCEntDis As CubeEntDisPianta = bk.GetEntDisPianta
        ' ctx1/cty1 and ctx2/cty2 are segment end points in pixels, used only for the
        ' OutOfScreen3D visibility test; the intersection tests themselves work in projected real
        ' units.
        Dim ctx1!, cty1!, ctx2!, cty2!
        ' cxi3/cyi3 receive the crossing point from real_intersection; they are later reused, with
        ' cz3, as a 3D reference point (the point from rito.BaricPoliline or the centroid of a
        ' face).
        Dim cxi3#, cyi3#, cz3#
        Dim i, j As Integer
        Dim i1 As Integer
        Dim pt0, i2 As Short
        Dim PuntoNDC As Types.co2d
        Dim PuntoScreen(0 To 3) As Types.co2d
        Dim FuoriVisuale As Boolean
        ' Four corners of a square of half-side pt0 pixels around the cursor, converted to
        ' projected real units; corners 0/2 and 1/3 are opposite, so each pair forms one diagonal
        ' of the box.
        Dim Tol(0 To 3) As Types.co2d
        Dim ih As Integer
        ' Sines and cosines of the horizontal and vertical view angles, computed once and passed
        ' to every projection call below.
        Dim SnVt, CoVt, SnOr, CoOr As Double

        ' Angles are in gradians: multiplying by PI/200 gives radians, so AngOriz = 100 yields
        ' SnOr = 1 and CoOr = 0.
        SnOr = Sin(R2S3D.AngOriz * PI / 200)
        CoOr = Cos(R2S3D.AngOriz * PI / 200)
        SnVt = Sin(R2S3D.AngVert * PI / 200)
        CoVt = Cos(R2S3D.AngVert * PI / 200)

        ' Outputs are cleared first; every later assignment to them is followed directly by GoTo
        ' Fine, so any path that finds nothing returns 0/0.
        Snap_i = 0
        Snap_Sub_i = 0

        ' pt0 is the pick tolerance in pixels; (pt0*2 - 1)/FattScreen3D is the box width in real
        ' units, since FattScreen3D scales real lengths to pixels.
        pt0 = rito.dim_sa

        'ADEGUA TOLLERANZA SELEZ. IN BASE AGLI ZOOM EFFETTUATI
        '--------------------------------------------------
        If (pt0 * 2 - 1) / R2S3D.FattScreen3D < 0.005 Then pt0 = rito.dim_sa * 2
        ' Each test uses the pt0 set by the one before, and each new value is a multiple of
        ' rito.dim_sa. Example with dim_sa = 3 and FattScreen3D = 200000: 5/200000 = 0.000025
        ' gives 6, then 11/200000 = 0.000055 gives 36, and 71/200000 = 0.000355 passes the next
        ' test, so pt0 stays 36.
        If (pt0 * 2 - 1) / R2S3D.FattScreen3D < 0.0005 Then pt0 = rito.dim_sa * 12
        ' If even the largest step leaves the width under 0.00004 the sub exits with 0/0: with
        ' dim_sa = 3 and FattScreen3D = 1e7, pt0 climbs 6, 36, 96 and 191/1e7 = 0.0000191 is still
        ' below the limit.
        If (pt0 * 2 - 1) / R2S3D.FattScreen3D < 0.00005 Then pt0 = rito.dim_sa * 32
        '--------------------------------------------------

        If (pt0 * 2 - 1) / R2S3D.FattScreen3D < 0.00004 Then
            'TROPPO ZOOMMATO, NON PERMETTE DI FARE NULLA
            Snap_i = 0
            Snap_Sub_i = 0
            Exit Sub
        End If

        ' Entity indices run from 1 to j.
        j = PCEntDis.GetCount

        ' Pixel corners are (x-pt0, y+pt0), (x+pt0, y+pt0), (x+pt0, y-pt0), (x-pt0, y-pt0), each
        ' converted separately to real coordinates.
        Tol(0).x = R2S3D.ScreenToRealX3D(cdsx - CSng(pt0)) 'Punti con tolleranza all'interno dello schermo
        Tol(0).y = R2S3D.ScreenToRealY3D(cdsy + CSng(pt0))
        Tol(1).x = R2S3D.ScreenToRealX3D(cdsx + CSng(pt0))
        Tol(1).y = R2S3D.ScreenToRealY3D(cdsy + CSng(pt0))
        Tol(2).x = R2S3D.ScreenToRealX3D(cdsx + CSng(pt0))
        Tol(2).y = R2S3D.ScreenToRealY3D(cdsy - CSng(pt0))
        Tol(3).x = R2S3D.ScreenToRealX3D(cdsx - CSng(pt0))
        Tol(3).y = R2S3D.ScreenToRealY3D(cdsy - CSng(pt0))

        ' Scanning downward gives higher indices priority wherever shapes overlap under the
        ' cursor.
        For i = j To 1 Step -1
            Dim dcD As Types.Disegno = PCEntDis.EntDisPiantaByIndex(i)
            Dim dcL As Types.Layer = PCLay.LayerByIndex(dcD.Layer)

            ' Entities on hidden or locked layers and undefined entries are never pickable.
            If dcL.Visibile And Not dcL.Bloccato And dcD.Tipo <> EntityTypeEnum.NOTDEFINED_TYPE Then
                ' TipoSel 0 accepts every type; a positive value restricts the pick to entities
                ' whose Tipo equals it.
                If TipoSel = 0 Or (TipoSel > 0 And TipoSel = dcD.Tipo) Then

                    Select Case dcD.Tipo
                            ' Caso LINEA:
                        Case EntityTypeEnum.POLYLINE_TYPE, EntityTypeEnum.LINE_TYPE, EntityTypeEnum.POLYLINE2D_TYPE, EntityTypeEnum.POLYLINE3D_TYPE, EntityTypeEnum.DIVIDE_LINE_TYPE, EntityTypeEnum.MEASURE_LINE_TYPE, EntityTypeEnum.DIMENSION_MEASURES_TYPE, EntityTypeEnum.DIMENSION_LINES_INFOS_TYPE
                            ' FuoriVisuale becomes True once a segment was on screen but missed;
                            ' it gates the fallback point test after the loop.
                            FuoriVisuale = False
                            ' Segment i1 joins vertices i1 and i1+1, so Num vertices give Num-1
                            ' segments; with Num below 2 the loop does not run.
                            For i1 = 1 To dcD.Num - 1
                                ctx1 = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1).z - R2S3D.OrigineVista3D.z))
                                cty1 = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1).z - R2S3D.OrigineVista3D.z))
                                ctx2 = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1 + 1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1 + 1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1 + 1).z - R2S3D.OrigineVista3D.z))
                                cty2 = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1 + 1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1 + 1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1 + 1).z - R2S3D.OrigineVista3D.z))

                                ' When OutOfScreen3D reports the segment as outside the view it is
                                ' skipped and does not set FuoriVisuale.
                                If Not OutOfScreen3D(ctx1, cty1, ctx2, cty2, False) Then

                                    ' A segment counts as hit if it crosses either diagonal of the
                                    ' tolerance box: the 0–2 diagonal is tried first, and the 1–3
                                    ' diagonal only when that misses.
                                    If Not real_intersection(From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1).z - R2S3D.OrigineVista3D.z), From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1).z - R2S3D.OrigineVista3D.z), From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1 + 1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1 + 1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1 + 1).z - R2S3D.OrigineVista3D.z), From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1 + 1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1 + 1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1 + 1).z - R2S3D.OrigineVista3D.z), Tol(0).x, Tol(0).y, Tol(2).x, Tol(2).y, cxi3, cyi3) Then
                                        If real_intersection(From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1).z - R2S3D.OrigineVista3D.z), From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1).z - R2S3D.OrigineVista3D.z), From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1 + 1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1 + 1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1 + 1).z - R2S3D.OrigineVista3D.z), From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1 + 1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1 + 1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1 + 1).z - R2S3D.OrigineVista3D.z), Tol(1).x, Tol(1).y, Tol(3).x, Tol(3).y, cxi3, cyi3) Then

                                            ' Only these types report which segment was hit;
                                            ' POLYLINE_TYPE and DIVIDE_LINE_TYPE return segment 0
                                            ' even on a segment hit.
                                            If dcD.Tipo = EntityTypeEnum.POLYLINE3D_TYPE Or dcD.Tipo = EntityTypeEnum.POLYLINE2D_TYPE Or dcD.Tipo = EntityTypeEnum.LINE_TYPE Or dcD.Tipo = EntityTypeEnum.MEASURE_LINE_TYPE Or dcD.Tipo = EntityTypeEnum.DIMENSION_MEASURES_TYPE Or dcD.Tipo = EntityTypeEnum.DIMENSION_LINES_INFOS_TYPE Then
                                                Snap_Sub_i = i1
                                            Else
                                                Snap_Sub_i = 0
                                            End If

                                            Snap_i = i
                                            GoTo Fine
                                        End If
                                    Else
                                        ' Same segment-number rule as above, for a hit on the 0–2
                                        ' diagonal.
                                        If dcD.Tipo = EntityTypeEnum.POLYLINE3D_TYPE Or dcD.Tipo = EntityTypeEnum.POLYLINE2D_TYPE Or dcD.Tipo = EntityTypeEnum.LINE_TYPE Or dcD.Tipo = EntityTypeEnum.MEASURE_LINE_TYPE Or dcD.Tipo = EntityTypeEnum.DIMENSION_MEASURES_TYPE Or dcD.Tipo = EntityTypeEnum.DIMENSION_LINES_INFOS_TYPE Then
                                            Snap_Sub_i = i1
                                        Else
                                            Snap_Sub_i = 0
                                        End If

                                        Snap_i = i
                                        GoTo Fine
                                    End If
                                    ' Reached only when the segment was on screen and crossed
                                    ' neither diagonal.
                                    FuoriVisuale = True
                                End If
                            Next

                            ' Fallback point test: runs only if some segment was visible but
                            ' missed, the type is listed here (DIMENSION_MEASURES_TYPE,
                            ' POLYLINE_TYPE and DIVIDE_LINE_TYPE are not) and rito.CmdIS.VarCmdP
                            ' is an empty string.
                            If FuoriVisuale AndAlso ((dcD.Tipo = EntityTypeEnum.POLYLINE3D_TYPE Or dcD.Tipo = EntityTypeEnum.POLYLINE2D_TYPE Or dcD.Tipo = EntityTypeEnum.LINE_TYPE Or dcD.Tipo = EntityTypeEnum.MEASURE_LINE_TYPE Or dcD.Tipo = EntityTypeEnum.DIMENSION_LINES_INFOS_TYPE) And rito.CmdIS.VarCmdP = "") Then
                                ' rito.BaricPoliline fills cxi3, cyi3, cz3 with a 3D point of the
                                ' entity, replacing the crossing point left by real_intersection;
                                ' it is then projected like a vertex and compared with the cursor.
                                rito.BaricPoliline(dcD, cxi3, cyi3, cz3)
                                PuntoNDC.x = From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, cxi3 - R2S3D.OrigineVista3D.x, cyi3 - R2S3D.OrigineVista3D.y, cz3 - R2S3D.OrigineVista3D.z)
                                PuntoNDC.y = From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, cxi3 - R2S3D.OrigineVista3D.x, cyi3 - R2S3D.OrigineVista3D.y, cz3 - R2S3D.OrigineVista3D.z)
                                If SiPuntoSel3D(PuntoNDC.x, PuntoNDC.y, cdsx, cdsy) Then
                                    Snap_i = i
                                    Snap_Sub_i = 0
                                    GoTo Fine
                                End If
                            End If

                            ' Caso CASUALE:
                        Case EntityTypeEnum.MEASURE_POINT_TYPE
                            ' VertexCoords(1) is the centre and VertexCoords(2).x the radius; the
                            ' shape is only tested when the radius exceeds 2 pixels, so smaller
                            ' ones cannot be picked.
                            If dcD.VertexCoords(2).x * R2S3D.FattScreen3D > 2.0# Then
                                ctx1 = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                                cty1 = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                                ' Pixel bounding box of the circle against the screen range
                                ' 0..rito.FinX3D, 0..rito.FinY3D; when it lies fully outside, the
                                ' branch is left through Esci7.
                                If ctx1 + dcD.VertexCoords(2).x * R2S3D.FattScreen3D < 0.0# Or ctx1 - dcD.VertexCoords(2).x * R2S3D.FattScreen3D > rito.FinX3D Or cty1 + dcD.VertexCoords(2).x * R2S3D.FattScreen3D < 0.0# Or cty1 - dcD.VertexCoords(2).x * R2S3D.FattScreen3D > rito.FinY3D Then GoTo Esci7 'SE CADE FUORI DALLO SCHERMO: ESCI!
                                ' Number of samples so that they sit about pt0 pixels apart along
                                ' the circumference: radius 10 px and pt0 = 3 give 10*2π/3 + 1 =
                                ' 21.94, converted to 22.
                                ih = CType(dcD.VertexCoords(2).x * R2S3D.FattScreen3D * PI * 2.0# / pt0 + 1.0#, Integer)

                                ' i1 runs 0..ih, giving ih+1 points with the last repeating the
                                ' first; the circle lies parallel to the XY plane at the centre's
                                ' z, with Sin on x and Cos on y.
                                For i1 = 0 To ih
                                    PuntoNDC.x = From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(1).x - R2S3D.OrigineVista3D.x + dcD.VertexCoords(2).x * Sin(PI * 2.0# / ih * i1), dcD.VertexCoords(1).y - R2S3D.OrigineVista3D.y + dcD.VertexCoords(2).x * Cos(PI * 2.0# / ih * i1), dcD.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                                    PuntoNDC.y = From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(1).x - R2S3D.OrigineVista3D.x + dcD.VertexCoords(2).x * Sin(PI * 2.0# / ih * i1), dcD.VertexCoords(1).y - R2S3D.OrigineVista3D.y + dcD.VertexCoords(2).x * Cos(PI * 2.0# / ih * i1), dcD.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                                    If SiPuntoSel3D(PuntoNDC.x, PuntoNDC.y, cdsx, cdsy) Then
                                        Snap_i = i
                                        Snap_Sub_i = 0
                                        GoTo Fine
                                    End If
                                Next

                                ' When no outline sample is near the cursor, the centre itself is
                                ' tested.
                                PuntoNDC.x = From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                                PuntoNDC.y = From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                                If SiPuntoSel3D(PuntoNDC.x, PuntoNDC.y, cdsx, cdsy) Then
                                    Snap_i = i
                                    Snap_Sub_i = 0
                                    GoTo Fine
                                End If
                            End If
' Esci7 ends the MEASURE_POINT_TYPE branch; control continues after End Select with the next
' entity.
Esci7:

                            ' Case ARC:
                        Case EntityTypeEnum.ARC_TYPE
                            ' Same radius and pixel-size rule as the previous branch, but without
                            ' the off-screen pre-check.
                            If dcD.VertexCoords(2).x * R2S3D.FattScreen3D > 2.0# Then
                                ' ih depends on the radius only, so the sweep in VertexCoords(2).z
                                ' is split into as many steps as the full circle would get;
                                ' shorter arcs are sampled more densely.
                                ih = CInt(dcD.VertexCoords(2).x * R2S3D.FattScreen3D * PI * 2.0# / pt0 + 1.0#)

                                For i1 = 0 To ih
                                    ' With θ = VertexCoords(2).y + VertexCoords(2).z·i1/ih, the
                                    ' PI/2 shift turns Sin/Cos into an offset of (r·cos θ, −r·sin
                                    ' θ) from the centre.
                                    PuntoNDC.x = From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(1).x - R2S3D.OrigineVista3D.x + dcD.VertexCoords(2).x * Sin(dcD.VertexCoords(2).y + dcD.VertexCoords(2).z / ih * i1 + PI / 2), dcD.VertexCoords(1).y - R2S3D.OrigineVista3D.y + dcD.VertexCoords(2).x * Cos(dcD.VertexCoords(2).y + dcD.VertexCoords(2).z / ih * i1 + PI / 2), dcD.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                                    PuntoNDC.y = From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(1).x - R2S3D.OrigineVista3D.x + dcD.VertexCoords(2).x * Sin(dcD.VertexCoords(2).y + dcD.VertexCoords(2).z / ih * i1 + PI / 2), dcD.VertexCoords(1).y - R2S3D.OrigineVista3D.y + dcD.VertexCoords(2).x * Cos(dcD.VertexCoords(2).y + dcD.VertexCoords(2).z / ih * i1 + PI / 2), dcD.VertexCoords(1).z - R2S3D.OrigineVista3D.z)

                                    ' Snap_Sub_i is not set here and keeps the 0 assigned at
                                    ' entry.
                                    If SiPuntoSel3D(PuntoNDC.x, PuntoNDC.y, cdsx, cdsy) Then
                                        Snap_i = i
                                        GoTo Fine
                                    End If
                                Next i1

                                ' After the arc samples, the centre is tested as a point.
                                PuntoNDC.x = From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                                PuntoNDC.y = From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                                If SiPuntoSel3D(PuntoNDC.x, PuntoNDC.y, cdsx, cdsy) Then
                                    Snap_i = i
                                    Snap_Sub_i = 0
                                    GoTo Fine
                                End If
                            End If

                            ' Case CIRCLE:
                        Case EntityTypeEnum.CIRCLE_TYPE
                            ' Only the projected centre of a circle is compared with the cursor;
                            ' its outline is not sampled in this branch and Snap_Sub_i stays 0.
                            PuntoNDC.x = From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                            PuntoNDC.y = From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                            If SiPuntoSel3D(PuntoNDC.x, PuntoNDC.y, cdsx, cdsy) Then
                                Snap_i = i
                                GoTo Fine
                            End If

                            ' Caso FACCIA 3D:
                        Case EntityTypeEnum.FACE_TYPE
                            FuoriVisuale = False

                            ' Edges are 1→2, 2→3 and 3→1, with i2 wrapping to 1 on the last pass;
                            ' afterwards PuntoScreen(0..2) hold the three projected vertices used
                            ' by PointInsideTriangle and PuntoScreen(3) a copy of vertex 1.
                            For i1 = 1 To 3
                                i2 = CType(i1 + 1, Short)
                                If i1 = 3 Then i2 = 1
                                PuntoScreen(i1 - 1).x = From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1).z - R2S3D.OrigineVista3D.z)
                                PuntoScreen(i1 - 1).y = From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1).z - R2S3D.OrigineVista3D.z)
                                PuntoScreen(i1).x = From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i2).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i2).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i2).z - R2S3D.OrigineVista3D.z)
                                PuntoScreen(i1).y = From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i2).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i2).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i2).z - R2S3D.OrigineVista3D.z)
                                ' Pixel conversion used only for OutOfScreen3D; the intersection
                                ' tests use the PuntoScreen values in projected real units.
                                ctx1 = R2S3D.RealToScreenX3D(PuntoScreen(i1 - 1).x)
                                cty1 = R2S3D.RealToScreenY3D(PuntoScreen(i1 - 1).y)
                                ctx2 = R2S3D.RealToScreenX3D(PuntoScreen(i1).x)
                                cty2 = R2S3D.RealToScreenY3D(PuntoScreen(i1).y)

                                If Not OutOfScreen3D(ctx1, cty1, ctx2, cty2, False) Then

                                    ' An edge crossing either diagonal returns its edge number
                                    ' 1..3 as Snap_Sub_i.
                                    If Not real_intersection(PuntoScreen(i1 - 1).x, PuntoScreen(i1 - 1).y, PuntoScreen(i1).x, PuntoScreen(i1).y, Tol(0).x, Tol(0).y, Tol(2).x, Tol(2).y, cxi3, cyi3) Then
                                        If real_intersection(PuntoScreen(i1 - 1).x, PuntoScreen(i1 - 1).y, PuntoScreen(i1).x, PuntoScreen(i1).y, Tol(1).x, Tol(1).y, Tol(3).x, Tol(3).y, cxi3, cyi3) Then
                                            Snap_Sub_i = i1
                                            Snap_i = i
                                            GoTo Fine
                                        End If
                                    Else
                                        Snap_Sub_i = i1
                                        Snap_i = i
                                        GoTo Fine
                                    End If
                                    FuoriVisuale = True
                                End If
                            Next i1

                            ' Centroid of the three vertices, e.g. x = 0, 3, 6 gives 3; it is
                            ' tested as a point before the area test.
                            cxi3 = (dcD.VertexCoords(1).x + dcD.VertexCoords(2).x + dcD.VertexCoords(3).x) / 3.0#
                            cyi3 = (dcD.VertexCoords(1).y + dcD.VertexCoords(2).y + dcD.VertexCoords(3).y) / 3.0#
                            cz3 = (dcD.VertexCoords(1).z + dcD.VertexCoords(2).z + dcD.VertexCoords(3).z) / 3.0#

                            PuntoNDC.x = From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, cxi3 - R2S3D.OrigineVista3D.x, cyi3 - R2S3D.OrigineVista3D.y, cz3 - R2S3D.OrigineVista3D.z)
                            PuntoNDC.y = From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, cxi3 - R2S3D.OrigineVista3D.x, cyi3 - R2S3D.OrigineVista3D.y, cz3 - R2S3D.OrigineVista3D.z)
                            If SiPuntoSel3D(PuntoNDC.x, PuntoNDC.y, cdsx, cdsy) Then
                                Snap_i = i
                                Snap_Sub_i = 0
                                GoTo Fine
                            End If

                            ' Last check: the cursor, converted to projected real units, lying
                            ' inside the projected triangle selects the face even away from its
                            ' edges and centroid.
                            If PointInsideTriangle(PuntoScreen(0).x, PuntoScreen(0).y, PuntoScreen(1).x, PuntoScreen(1).y, PuntoScreen(2).x, PuntoScreen(2).y, R2S3D.ScreenToRealX3D(cdsx), R2S3D.ScreenToRealY3D(cdsy)) Then
                                Snap_i = i
                                Snap_Sub_i = 0
                                GoTo Fine
                            End If

                            ' Caso PUNTI 3D IN GRUPPO:
                        Case EntityTypeEnum.POINTS3D_TYPE
                            ' Vertices are read in pairs (1,2), (3,4), (5,6) as i1 steps 1, 3, 5,
                            ' so six vertices are used and Snap_Sub_i reports the first vertex of
                            ' the hit pair.
                            i1 = 1
                            Do
                                ctx1 = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1).z - R2S3D.OrigineVista3D.z))
                                cty1 = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1).z - R2S3D.OrigineVista3D.z))
                                ctx2 = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1 + 1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1 + 1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1 + 1).z - R2S3D.OrigineVista3D.z))
                                cty2 = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1 + 1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1 + 1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1 + 1).z - R2S3D.OrigineVista3D.z))
                                ' Same two-diagonal test as for lines, but with no fallback point
                                ' test afterwards.
                                If Not OutOfScreen3D(ctx1, cty1, ctx2, cty2, False) Then
                                    If Not real_intersection(From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1).z - R2S3D.OrigineVista3D.z), From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1).z - R2S3D.OrigineVista3D.z), From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1 + 1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1 + 1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1 + 1).z - R2S3D.OrigineVista3D.z), From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1 + 1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1 + 1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1 + 1).z - R2S3D.OrigineVista3D.z), Tol(0).x, Tol(0).y, Tol(2).x, Tol(2).y, cxi3, cyi3) Then
                                        If real_intersection(From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1).z - R2S3D.OrigineVista3D.z), From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1).z - R2S3D.OrigineVista3D.z), From3Dto2DX(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1 + 1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1 + 1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1 + 1).z - R2S3D.OrigineVista3D.z), From3Dto2DY(R2S3D.DistPtoVis, SnOr, SnVt, CoOr, CoVt, dcD.VertexCoords(i1 + 1).x - R2S3D.OrigineVista3D.x, dcD.VertexCoords(i1 + 1).y - R2S3D.OrigineVista3D.y, dcD.VertexCoords(i1 + 1).z - R2S3D.OrigineVista3D.z), Tol(1).x, Tol(1).y, Tol(3).x, Tol(3).y, cxi3, cyi3) Then
                                            Snap_Sub_i = i1
                                            Snap_i = i
                                            GoTo Fine
                                        End If
                                    Else
                                        Snap_Sub_i = i1
                                        Snap_i = i
                                        GoTo Fine
                                    End If
                                End If
                                i1 = i1 + 2
                            Loop While i1 <= 6
                    End Select
                End If
            End If
        Next

' Single exit for every hit; the outputs hold whatever was assigned just before the jump.
Fine:

    End Sub

#End Region


End Class

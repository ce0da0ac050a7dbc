' Computes an object-snap point near a cursor position given in drawing units. Each enabled Osnap
' flag, numbered 1 to 14, adds candidate points to three parallel 1-based arrays: the point, the
' index of what produced it, and a type code equal to the flag number. Entities are picked through
' mCAD2DWindow.SelezioneCAD at the cursor's screen position. The picked index in Snap_i is shared
' and reused from one snap kind to the next, so the order of the blocks decides which entity later
' kinds work on. At the end the candidate nearest the cursor in plan is returned through CSnap,
' Snap_i and ValTipoSnap, except point clouds, which return their first hit at once.
Imports CubeDoc
Imports CubeOfficeAppCore

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "SNAP"

    ''' <summary>
    ''' coordImpX and coordImpY are the cursor in world units. EntCAD is indexed by entity number,
    ''' and 0 in Snap_i means no entity. Snap_i and Snap_Sub_i are both an incoming pick hint and
    ''' outputs. Snap_Sub_i names an edge running from vertex Snap_Sub_i to vertex Snap_Sub_i + 1.
    ''' When no candidate is found, CSnap is left untouched and ValTipoSnap is 0, but Snap_i may
    ''' still have been changed by the picks made along the way.
    ''' </summary>
    Private Sub obsolete_CoordByOsnap(ByVal coordImpX As Double, ByVal coordImpY As Double, ByVal EntCAD() As Types.Disegno, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, ByRef CSnap As Types.co3d, ByRef ValTipoSnap As Short, ByVal SnapNuvola As Boolean)
        Dim lw As CubeDoc.CubeLayers
        ' coord(1) holds the cursor. Entries 2 to 10 are scratch, and their .x field is often
        ' reused to hold a plain distance, so every block overwrites them and no value survives
        ' from one block to the next.
        Dim coord(10) As Types.co2d
        ' r2s2d and yp are the cursor in screen units, computed once. Every SelezioneCAD pick and
        ' every SiPuntoSel test below uses this same pixel position.
        Dim r2s2d As Single
        Dim dist1 As Double
        Dim dist2 As Double
        Dim indPuti As Integer
        Dim indPuntoTopo As Integer

        Dim indI As Integer
        Dim Ang As Double

        ' TipoElemRif keeps the real type of the first picked entity while the intersection search
        ' writes etNessuna into its Tipo. TipoElemRif2 is the type of the second pick.
        Dim TipoElemRif As Short
        ' The three arrays run in parallel and are filled from index 1, so index 0 is never read.
        ' cont_ListSnap is both the candidate count and the last used index. It is a Short, so the
        ' list can hold at most 32767 entries.
        Dim coordListSnap() As Types.co3d
        Dim indListSnap() As Integer
        Dim tipoElemListSnap() As Short
        Dim cont_ListSnap As Short

        ' indElab is the end vertex of a Poly3D edge, after wrapping. In the intersection block it
        ' instead saves the edge index of the first picked entity.
        Dim indElab As Integer

        Dim Azim As Double
        Dim TetaSol As Double
        Dim ro As Double
        Dim Alfa As Double
        Dim beta As Double

        Dim vertX1 As Double
        Dim vertY1 As Double
        Dim vertX2 As Double
        Dim vertY2 As Double

        Dim aCoord As Double, bCoord As Double
        Dim TipoElemRif2 As Short
        Dim indelabr2 As Integer
        Dim indSnapr2 As Integer

        'entita che corrispondono alle primitive gestite dal commando
        Const etNessuna As Short = 0
        ' These values are compared with EntCAD(...).Tipo. etNessuna is also written into Tipo to
        ' mask the first entity during the intersection search.
        Const etSegmento As Short = 1
        Const etCerchio As Short = 3
        Const etArco As Short = 4
        Const etSimbolo As Short = 5
        Const etSpline As Short = 6
        Const etPolilinea As Short = 7
        Const etPoligono As Short = 8
        Const etPoly3D As Short = 9
        Const etTesto As Short = 10
        Const etLinea3D As Short = 11
        Const etQuotaSegm As Short = 12
        Const etQuotaOriz As Short = 13
        Const etTesto2 As Short = 14
        Const etQuotaAllin As Short = 15
        Dim ActiveWin As AppWindowIDs.ActiveWindowEnum
        Dim doc As CubeDoc.CubeDocument
        Dim ptopo As CubeDoc.CubePuntiTopo
        Dim rast As CubeDoc.CubeEntRaster
        Dim ptcloud As CubeDoc.CubePointClouds

        ' The document's layers are used for point-cloud layer visibility, rast for raster
        ' corners, ptopo for topographic points and ptcloud for clouds. All are fetched once for
        ' this call.
        ActiveWin = getActiveWindow()
        doc = var_global.getActiveDocument
        lw = doc.GetLayers()
        ptopo = doc.GetPuntiTopo()
        rast = doc.GetEntRaster()
        ptcloud = doc.GetPointClouds()

        Dim vertXCursore As Double
        Dim vertYCursore As Double

        ' coord(1) is the reference point for every distance comparison, including the final
        ' choice among candidates. It is only the x and y of the cursor, so all comparisons are in
        ' plan.
        coord(1).x = coordImpX
        coord(1).y = coordImpY

        r2s2d = mCAD2DWindow.R2S2D.RealToScreenX(coordImpX)
        Dim yp As Single = mCAD2DWindow.R2S2D.RealToScreenY(coordImpY)

        ' Resizing to 0 makes the first ReDim Preserve place the first candidate at index 1. Each
        ' later add grows all three arrays by one.
        cont_ListSnap = 0

        ReDim coordListSnap(0)
        ReDim indListSnap(0)
        ReDim tipoElemListSnap(0)

        ' Starts at 0 so the caller sees no snap unless the final block picks a candidate.
        ValTipoSnap = 0

        ' Endpoint snap: adds one candidate, the end of the picked entity (or of its picked edge)
        ' nearer to the cursor.
        If Osnap(1) Then 'END

            ' A Poly3D with sub index 0 has no edge identified, so the incoming hint is dropped
            ' and the entity is picked again. The same test is repeated after picking because the
            ' pick itself can return such a Poly3D.
            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = etPoly3D And Snap_Sub_i = 0 Then Snap_i = 0
            End If

            If Snap_i = 0 Then
                ' Snap_i and Snap_Sub_i are read after the call as the pick result. A value of 0
                ' in Snap_i means nothing was under the cursor.
                mCAD2DWindow.SelezioneCAD(r2s2d, yp, Snap_i, Snap_Sub_i, 0)
            End If

            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = etPoly3D And Snap_Sub_i = 0 Then Snap_i = 0
            End If

            If Snap_i > 0 Then

                ' Each handled case adds exactly one candidate. Circles, text and Case Else add
                ' nothing.
                Select Case EntCAD(Snap_i).Tipo
                    Case etSegmento, etLinea3D
                        ' coord(2).x and coord(3).x hold the plan distances to vertex 1 and vertex
                        ' 2. With >=, a tie goes to vertex 2. Example: cursor (2,0), v1 (0,0), v2
                        ' (10,0) gives 2 and 8, so vertex 1 is taken.
                        coord(2).x = Math.Sqrt((coord(1).x - EntCAD(Snap_i).get_VertexCoords(1).x) ^ 2 +
                                               (coord(1).y - EntCAD(Snap_i).get_VertexCoords(1).y) ^ 2)
                        coord(3).x = Math.Sqrt((coord(1).x - EntCAD(Snap_i).get_VertexCoords(2).x) ^ 2 +
                                               (coord(1).y - EntCAD(Snap_i).get_VertexCoords(2).y) ^ 2)
                        If coord(2).x >= coord(3).x Then
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 1
                            coordListSnap(cont_ListSnap) = EntCAD(Snap_i).get_VertexCoords(2)
                            indListSnap(cont_ListSnap) = Snap_i

                        Else
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 1
                            coordListSnap(cont_ListSnap) = EntCAD(Snap_i).get_VertexCoords(1)
                            indListSnap(cont_ListSnap) = Snap_i
                        End If

                    ' The arc record keeps its center in vertex 1. Vertex 2 holds the radius in x,
                    ' an angle in y and a span in z. coord(2) is the end at y + π/2 and coord(3)
                    ' is the end at y + z + π/2, with Sin giving the x offset and Cos the y
                    ' offset.
                    Case etArco
                        'da punto cursore
                        coord(2).x = EntCAD(Snap_i).get_VertexCoords(1).x +
                                     EntCAD(Snap_i).get_VertexCoords(2).x * Math.Sin(EntCAD(Snap_i).get_VertexCoords(2).y + Math.PI / 2)
                        coord(2).y = EntCAD(Snap_i).get_VertexCoords(1).y +
                                     EntCAD(Snap_i).get_VertexCoords(2).x * Math.Cos(EntCAD(Snap_i).get_VertexCoords(2).y + Math.PI / 2)
                        'vertici arco
                        coord(3).x = EntCAD(Snap_i).get_VertexCoords(1).x +
                                     EntCAD(Snap_i).get_VertexCoords(2).x * Math.Sin(EntCAD(Snap_i).get_VertexCoords(2).y + EntCAD(Snap_i).get_VertexCoords(2).z + Math.PI / 2)
                        coord(3).y = EntCAD(Snap_i).get_VertexCoords(1).y +
                                     EntCAD(Snap_i).get_VertexCoords(2).x * Math.Cos(EntCAD(Snap_i).get_VertexCoords(2).y + EntCAD(Snap_i).get_VertexCoords(2).z + Math.PI / 2)

                        'lunghezze segmento punto cursore su circonferenza e punto cursore su primo estremo arco
                        coord(4).x = Math.Sqrt((coord(1).x - coord(2).x) ^ 2 +
                                               (coord(1).y - coord(2).y) ^ 2)
                        coord(5).x = Math.Sqrt((coord(1).x - coord(3).x) ^ 2 +
                                               (coord(1).y - coord(3).y) ^ 2)
                        ' The arc end nearer to the cursor is added, with ties going to coord(3).
                        ' Its z is taken from the center, since the computed ends carry only x and
                        ' y.
                        If coord(4).x >= coord(5).x Then
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 1 ' primitiva
                            coordListSnap(cont_ListSnap).x = coord(3).x
                            coordListSnap(cont_ListSnap).y = coord(3).y
                            coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(1).z
                            indListSnap(cont_ListSnap) = Snap_i

                        Else
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 1 ' primitiva
                            coordListSnap(cont_ListSnap).x = coord(2).x
                            coordListSnap(cont_ListSnap).y = coord(2).y
                            coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(1).z
                            indListSnap(cont_ListSnap) = Snap_i
                        End If

                    ' A symbol snaps only to its insertion vertex 1, wherever the cursor lies on
                    ' it.
                    Case etSimbolo
                        'list snap
                        cont_ListSnap += 1
                        ReDim Preserve coordListSnap(cont_ListSnap)
                        ReDim Preserve indListSnap(cont_ListSnap)
                        ReDim Preserve tipoElemListSnap(cont_ListSnap)

                        tipoElemListSnap(cont_ListSnap) = 1 ' primitiva
                        coordListSnap(cont_ListSnap) = EntCAD(Snap_i).get_VertexCoords(1)
                        indListSnap(cont_ListSnap) = Snap_i

                    Case etPoly3D

                        ' A Poly3D is handled as three vertices. Edge 3 closes back to vertex 1,
                        ' so Snap_Sub_i 3 gives indElab 4, which becomes 1.
                        indElab = Snap_Sub_i + 1
                        If indElab = 4 Then indElab = 1

                        'lunghezze segmento punto cursore su primo estremo e punto cursore su secondo estremo
                        coord(2).x = Math.Sqrt((coord(1).x - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x) ^ 2 +
                                               (coord(1).y - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y) ^ 2)
                        coord(3).x = Math.Sqrt((coord(1).x - EntCAD(Snap_i).get_VertexCoords(indElab).x) ^ 2 +
                                               (coord(1).y - EntCAD(Snap_i).get_VertexCoords(indElab).y) ^ 2)
                        If coord(2).x >= coord(3).x Then
                            'list snap
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 1 ' primitiva
                            coordListSnap(cont_ListSnap) = EntCAD(Snap_i).get_VertexCoords(indElab)
                            indListSnap(cont_ListSnap) = Snap_i

                        Else
                            'list snap
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 1 ' primitiva
                            coordListSnap(cont_ListSnap) = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i)
                            indListSnap(cont_ListSnap) = Snap_i

                        End If

                    ' For multi-vertex entities, only the two ends of the picked edge are
                    ' compared. This relies on vertex Snap_Sub_i + 1 existing for the picked sub
                    ' index, since no wrap is applied here.
                    Case etSpline, etPolilinea, etPoligono, etQuotaSegm, etQuotaOriz, etTesto2, etQuotaAllin

                        'lunghezze segmento punto cursore su primo estremo e punto cursore su secondo estremo
                        coord(2).x = Math.Sqrt((coord(1).x - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x) ^ 2 + (coord(1).y - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y) ^ 2)
                        coord(3).x = Math.Sqrt((coord(1).x - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).x) ^ 2 +
                                               (coord(1).y - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).y) ^ 2)
                        If coord(2).x >= coord(3).x Then
                            'list snap
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 1 ' primitiva
                            coordListSnap(cont_ListSnap) = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1)
                            indListSnap(cont_ListSnap) = Snap_i

                        Else
                            'list snap
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 1 ' primitiva
                            coordListSnap(cont_ListSnap) = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i)
                            indListSnap(cont_ListSnap) = Snap_i
                        End If

                    Case Else

                End Select

            Else
                'raster
                Dim indRaster As Integer = mCAD2DWindow.IndiceImmagine(r2s2d, yp)

                ' Raster corners are only searched when no entity was picked. indRaster holds the
                ' raster index, and that index is also stored with the candidate.
                If indRaster > 0 Then
                    ' The four raster corners come from the origin plus the bitmap size in pixels
                    ' times the scale factors. Example: origin (100,200), 400 by 300 pixels,
                    ' scales 0.5 give (100,200), (300,200), (300,350) and (100,350) in coord(2) to
                    ' coord(5).
                    With rast.EntRasterByIndex(indRaster)
                        coord(2).x = .Origine.x
                        coord(2).y = .Origine.y
                        coord(3).x = .Origine.x + .Bmp.Width * .FattScalaX
                        coord(3).y = .Origine.y
                        coord(4).x = .Origine.x + .Bmp.Width * .FattScalaX
                        coord(4).y = .Origine.y + .Bmp.Height * .FattScalaY
                        coord(5).x = .Origine.x
                        coord(5).y = .Origine.y + .Bmp.Height * .FattScalaY
                    End With

                    ' Linear scan for the nearest corner. The strict < keeps the earliest corner
                    ' on a tie, and indPuti ends as a corner slot from 2 to 5.
                    dist1 = Math.Sqrt((coord(2).x - coord(1).x) ^ 2 + (coord(2).y - coord(1).y) ^ 2)
                    indPuti = 2
                    For indI = 3 To 5
                        dist2 = Math.Sqrt((coord(indI).x - coord(1).x) ^ 2 + (coord(indI).y - coord(1).y) ^ 2)
                        If dist2 < dist1 Then
                            dist1 = Math.Sqrt((coord(indI).x - coord(1).x) ^ 2 + (coord(indI).y - coord(1).y) ^ 2)
                            indPuti = indI
                        End If
                    Next indI

                    'get raster value
                    cont_ListSnap += 1
                    ReDim Preserve coordListSnap(cont_ListSnap)
                    ReDim Preserve indListSnap(cont_ListSnap)
                    ReDim Preserve tipoElemListSnap(cont_ListSnap)

                    tipoElemListSnap(cont_ListSnap) = 1 ' rast == primitiva
                    coordListSnap(cont_ListSnap).x = coord(indPuti).x
                    coordListSnap(cont_ListSnap).y = coord(indPuti).y
                    ' The raster corner carries no height, so z comes from Elevazione.
                    coordListSnap(cont_ListSnap).z = Elevazione
                    ' Type code 1 is shared with entity endpoints. After the final choice, Snap_i
                    ' can therefore hold a raster index under the same code as an entity index.
                    indListSnap(cont_ListSnap) = indRaster

                End If

            End If
        End If


        ' Topographic point snap runs only when the 2D window is active. It adds the point's full
        ' 3D position with type 2 and stores the topographic point index, not an entity index.
        If Osnap(2) Then 'MIDPTO TOP
            If ActiveWin = AppWindowIDs.ActiveWindowEnum.C2D Then
                mCAD2DWindow.RicercaPuntiTopo2D(r2s2d, yp, indPuntoTopo)
                If indPuntoTopo > 0 Then
                    'list snap  stage 2
                    cont_ListSnap += 1
                    ReDim Preserve coordListSnap(cont_ListSnap)
                    ReDim Preserve indListSnap(cont_ListSnap)
                    ReDim Preserve tipoElemListSnap(cont_ListSnap)

                    tipoElemListSnap(cont_ListSnap) = 2 ' punti Top
                    With ptopo.PointByIndex(indPuntoTopo)
                        coordListSnap(cont_ListSnap).x = .Pos.x
                        coordListSnap(cont_ListSnap).y = .Pos.y
                        coordListSnap(cont_ListSnap).z = .Pos.z
                    End With
                    indListSnap(cont_ListSnap) = indPuntoTopo
                End If
            End If
        End If

        ' Midpoint snap. Snap_i may already hold the entity picked by the endpoint block, in which
        ' case no new pick is made and the same entity is used.
        If Osnap(3) Then 'MIDPTO PRIM
            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = etPoly3D And Snap_Sub_i = 0 Then Snap_i = 0
            End If

            If Snap_i = 0 Then
                mCAD2DWindow.SelezioneCAD(r2s2d, yp, Snap_i, Snap_Sub_i, 0)
            End If

            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = etPoly3D And Snap_Sub_i = 0 Then Snap_i = 0
            End If

            If Snap_i > 0 Then
                Select Case EntCAD(Snap_i).Tipo

                    Case etSegmento, etLinea3D

                        'list snap  stage 2
                        cont_ListSnap += 1
                        ReDim Preserve coordListSnap(cont_ListSnap)
                        ReDim Preserve indListSnap(cont_ListSnap)
                        ReDim Preserve tipoElemListSnap(cont_ListSnap)

                        tipoElemListSnap(cont_ListSnap) = 3 ' punti prime
                        ' The midpoint of the whole segment, z included. Example: v1 (0,0,10) and
                        ' v2 (4,2,20) give (2,1,15).
                        coordListSnap(cont_ListSnap).x = 0.5 * (EntCAD(Snap_i).get_VertexCoords(1).x + EntCAD(Snap_i).get_VertexCoords(2).x)
                        coordListSnap(cont_ListSnap).y = 0.5 * (EntCAD(Snap_i).get_VertexCoords(1).y + EntCAD(Snap_i).get_VertexCoords(2).y)
                        coordListSnap(cont_ListSnap).z = 0.5 * (EntCAD(Snap_i).get_VertexCoords(1).z + EntCAD(Snap_i).get_VertexCoords(2).z)
                        indListSnap(cont_ListSnap) = Snap_i

                    ' Takes the midpoint of the picked edge only. Spline and etTesto2 are handled
                    ' by the endpoint block but are not listed here, so they add no midpoint.
                    Case etPolilinea, etPoligono, etQuotaSegm, etQuotaOriz, etQuotaAllin

                        'list snap  stage 2
                        cont_ListSnap += 1
                        ReDim Preserve coordListSnap(cont_ListSnap)
                        ReDim Preserve indListSnap(cont_ListSnap)
                        ReDim Preserve tipoElemListSnap(cont_ListSnap)

                        tipoElemListSnap(cont_ListSnap) = 3 ' punti prime
                        coordListSnap(cont_ListSnap).x = 0.5 * (EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x + EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).x)
                        coordListSnap(cont_ListSnap).y = 0.5 * (EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y + EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).y)
                        coordListSnap(cont_ListSnap).z = 0.5 * (EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).z + EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).z)
                        indListSnap(cont_ListSnap) = Snap_i

                    Case etPoly3D

                        ' Same wrap as the endpoint block: the midpoint of edge 3 is taken between
                        ' vertex 3 and vertex 1.
                        indElab = Snap_Sub_i + 1
                        If indElab = 4 Then indElab = 1
                        'list snap  stage 2
                        cont_ListSnap += 1
                        ReDim Preserve coordListSnap(cont_ListSnap)
                        ReDim Preserve indListSnap(cont_ListSnap)
                        ReDim Preserve tipoElemListSnap(cont_ListSnap)

                        tipoElemListSnap(cont_ListSnap) = 3 ' punti prime
                        coordListSnap(cont_ListSnap).x = 0.5 * (EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x +
                                                      EntCAD(Snap_i).get_VertexCoords(indElab).x)
                        coordListSnap(cont_ListSnap).y = 0.5 * (EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y +
                                                      EntCAD(Snap_i).get_VertexCoords(indElab).y)
                        coordListSnap(cont_ListSnap).z = 0.5 * (EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).z +
                                                      EntCAD(Snap_i).get_VertexCoords(indElab).z)
                        indListSnap(cont_ListSnap) = Snap_i

                    Case Else

                End Select
            End If
        End If

        ' Center snap adds vertex 1 of a circle or arc with type 4. Unlike most blocks, it does
        ' not recheck for a Poly3D with sub index 0, since that type adds nothing here.
        If Osnap(4) Then 'CENTER
            If Snap_i = 0 Then
                mCAD2DWindow.SelezioneCAD(r2s2d, yp, Snap_i, Snap_Sub_i, 0)
            End If

            If Snap_i > 0 Then
                Select Case EntCAD(Snap_i).Tipo
                    Case etCerchio, etArco

                        'list snap  stage 2
                        cont_ListSnap += 1
                        ReDim Preserve coordListSnap(cont_ListSnap)
                        ReDim Preserve indListSnap(cont_ListSnap)
                        ReDim Preserve tipoElemListSnap(cont_ListSnap)

                        tipoElemListSnap(cont_ListSnap) = 4 ' punti prime, coordinate centro
                        coordListSnap(cont_ListSnap) = EntCAD(Snap_i).get_VertexCoords(1)
                        indListSnap(cont_ListSnap) = Snap_i

                    Case Else
                End Select
            End If
        End If

        ' Quadrant snap: offers the one of the four compass points of a circle or arc nearest to
        ' the cursor.
        If Osnap(5) Then 'POINT
            If Snap_i = 0 Then
                mCAD2DWindow.SelezioneCAD(r2s2d, yp, Snap_i, Snap_Sub_i, 0)
            End If

            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = etCerchio Or EntCAD(Snap_i).Tipo = etArco Then
                    'vertici circonferenza
                    Ang = 0
                    For indI = 2 To 5
                        coord(indI).x = EntCAD(Snap_i).get_VertexCoords(1).x + EntCAD(Snap_i).get_VertexCoords(2).x * Math.Sin(Ang)
                        coord(indI).y = EntCAD(Snap_i).get_VertexCoords(1).y + EntCAD(Snap_i).get_VertexCoords(2).x * Math.Cos(Ang)
                        Ang += Math.PI / 2
                    Next indI
                    'lunghezze segmento punto cursore su vertici circonferenza
                    coord(6).x = Math.Sqrt((coord(1).x - coord(2).x) ^ 2 +
                                           (coord(1).y - coord(2).y) ^ 2)
                    coord(7).x = Math.Sqrt((coord(1).x - coord(3).x) ^ 2 +
                                           (coord(1).y - coord(3).y) ^ 2)
                    coord(8).x = Math.Sqrt((coord(1).x - coord(4).x) ^ 2 +
                                           (coord(1).y - coord(4).y) ^ 2)
                    coord(9).x = Math.Sqrt((coord(1).x - coord(5).x) ^ 2 +
                                           (coord(1).y - coord(5).y) ^ 2)
                    'cerca vertice piu vicino
                    coord(10).x = coord(6).x
                    indPuti = 6
                    For indI = 7 To 9
                        If coord(indI).x < coord(10).x Then
                            indPuti = indI
                            coord(10).x = coord(indI).x
                        End If
                    Next indI


                    'list snap
                    cont_ListSnap += 1
                    ReDim Preserve coordListSnap(cont_ListSnap)
                    ReDim Preserve indListSnap(cont_ListSnap)
                    ReDim Preserve tipoElemListSnap(cont_ListSnap)

                    tipoElemListSnap(cont_ListSnap) = 5 ' punti  quadranti
                    ' The distance slots 6 to 9 sit four places after the point slots 2 to 5, so
                    ' indPuti − 4 gives the matching point. For example, 7 maps to coord(3).
                    coordListSnap(cont_ListSnap).x = coord(indPuti - 4).x
                    coordListSnap(cont_ListSnap).y = coord(indPuti - 4).y
                    coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(1).z
                    indListSnap(cont_ListSnap) = Snap_i
                End If
            End If
        End If

        If Osnap(6) Then 'INTERS
            'ricerca terminata senza prendere cartografia
            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = etPoly3D And Snap_Sub_i = 0 Then Snap_i = 0
            End If

            If Snap_i = 0 Then
                mCAD2DWindow.SelezioneCAD(r2s2d, yp, Snap_i, Snap_Sub_i, 0)
            End If

            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = etPoly3D And Snap_Sub_i = 0 Then Snap_i = 0
            End If

            If Snap_i > 0 Then
                ' The first pick is saved in indPuti and indElab, and Snap_i is cleared. The first
                ' entity's Tipo is then set to etNessuna before picking again at the same pixel,
                ' so the second pick can return another entity.
                indPuti = Snap_i
                indElab = Snap_Sub_i
                'restou tutto nascosto tranne il prim trovato
                Snap_i = 0
                TipoElemRif = EntCAD(indPuti).Tipo
                ' Every branch below writes TipoElemRif back into this entity's Tipo on both
                ' success and failure. That includes the two final Else paths, so the drawing's
                ' type is restored on every normal path out of this block.
                EntCAD(indPuti).Tipo = etNessuna

                mCAD2DWindow.SelezioneCAD(r2s2d, yp, Snap_i, Snap_Sub_i, 0)

                If Snap_i > 0 Then
                    If EntCAD(Snap_i).Tipo = etPoly3D And Snap_Sub_i = 0 Then Snap_i = 0
                End If

                ' The branch is chosen by the ordered pair of types. Mirrored pairs have separate
                ' branches because the roles differ: which entity gives a full segment and which
                ' gives an edge, and which supplies z.
                If Snap_i > 0 Then
                    'second primitive
                    TipoElemRif2 = CShort(EntCAD(Snap_i).Tipo)

                    ' ThpCAD.intersection receives the endpoints of the two segments and returns
                    ' the crossing in vertX1 and vertY1. A result of exactly (0,0) is taken as no
                    ' crossing, so such a result adds nothing.
                    If (TipoElemRif = etSegmento Or TipoElemRif = etLinea3D) And (TipoElemRif2 = etSegmento Or TipoElemRif2 = etLinea3D) Then
                        ThpCAD.intersection(EntCAD(Snap_i).get_VertexCoords(1).x,
                                     EntCAD(Snap_i).get_VertexCoords(1).y,
                                     EntCAD(Snap_i).get_VertexCoords(2).x,
                                     EntCAD(Snap_i).get_VertexCoords(2).y,
                                     EntCAD(indPuti).get_VertexCoords(1).x,
                                     EntCAD(indPuti).get_VertexCoords(1).y,
                                     EntCAD(indPuti).get_VertexCoords(2).x,
                                     EntCAD(indPuti).get_VertexCoords(2).y,
                                     vertX1, vertY1)
                        If vertX1 = 0 And vertY1 = 0 Then 'non ci sono intersezioni
                            EntCAD(indPuti).Tipo = TipoElemRif
                            ' On failure Snap_i is cleared, so the later blocks that test Snap_i =
                            ' 0 make a fresh pick of their own.
                            Snap_i = 0
                        Else
                            'list snap
                            EntCAD(indPuti).Tipo = TipoElemRif
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 6 ' punti intersezione
                            coordListSnap(cont_ListSnap).x = vertX1
                            coordListSnap(cont_ListSnap).y = vertY1
                            ' The crossing's z is taken from vertex 1 of the second entity. The
                            ' stored index is also the second entity's, not the first's.
                            coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(1).z
                            indListSnap(cont_ListSnap) = Snap_i
                        End If
                    ElseIf (TipoElemRif = etSegmento Or TipoElemRif = etLinea3D) And (TipoElemRif2 = etCerchio Or TipoElemRif2 = etArco) Then
                        ' intersection_line_circle takes the segment's ends, the circle's center
                        ' and its radius. It returns False when there is no intersection,
                        ' otherwise it writes the two points into coord(2) and coord(3). The
                        ' radius is vertex 2 x, so arcs are treated as full circles here.
                        If Not fCAD.intersection_line_circle(EntCAD(indPuti).get_VertexCoords(1).x,
                                                         EntCAD(indPuti).get_VertexCoords(1).y,
                                                         EntCAD(indPuti).get_VertexCoords(2).x,
                                                         EntCAD(indPuti).get_VertexCoords(2).y,
                                                         EntCAD(Snap_i).get_VertexCoords(1).x,
                                                         EntCAD(Snap_i).get_VertexCoords(1).y,
                                                         EntCAD(Snap_i).get_VertexCoords(2).x,
                                                         coord(2).x,
                                                         coord(2).y,
                                                         coord(3).x,
                                                         coord(3).y) Then
                            EntCAD(indPuti).Tipo = TipoElemRif
                            Snap_i = 0
                        Else
                            'it calculate distance form point cursor to first intersection
                            aCoord = Math.Sqrt((coord(2).x - coord(1).x) ^ 2 +
                                                (coord(2).y - coord(1).y) ^ 2)
                            bCoord = Math.Sqrt((coord(3).x - coord(1).x) ^ 2 +
                                                (coord(3).y - coord(1).y) ^ 2)
                            'in coord(2) and coord(3) che can be one depend of remotion of point cursor respect circonf
                            If aCoord <= bCoord Then
                                vertX2 = coord(2).x
                                vertY2 = coord(2).y
                            Else
                                vertX2 = coord(3).x
                                vertY2 = coord(3).y
                            End If

                            'list snap
                            EntCAD(indPuti).Tipo = TipoElemRif

                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 6 ' punti intersezione
                            coordListSnap(cont_ListSnap).x = vertX2
                            coordListSnap(cont_ListSnap).y = vertY2
                            coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(1).z
                            indListSnap(cont_ListSnap) = Snap_i
                        End If
                    ElseIf (TipoElemRif2 = etSegmento Or TipoElemRif2 = etLinea3D) And (TipoElemRif = etCerchio Or TipoElemRif = etArco) Then
                        ' The mirror of the case above, with the circle picked first and the
                        ' segment second. The second entity still supplies z and the stored index.
                        If Not fCAD.intersection_line_circle(EntCAD(Snap_i).get_VertexCoords(1).x,
                                                         EntCAD(Snap_i).get_VertexCoords(1).y,
                                                         EntCAD(Snap_i).get_VertexCoords(2).x,
                                                         EntCAD(Snap_i).get_VertexCoords(2).y,
                                                         EntCAD(indPuti).get_VertexCoords(1).x,
                                                         EntCAD(indPuti).get_VertexCoords(1).y,
                                                         EntCAD(indPuti).get_VertexCoords(2).x,
                                                         coord(2).x,
                                                         coord(2).y,
                                                         coord(3).x,
                                                         coord(3).y) Then
                            EntCAD(indPuti).Tipo = TipoElemRif
                            Snap_i = 0
                        Else
                            'it calculate distance form point cursor to first intersection
                            aCoord = Math.Sqrt((coord(2).x - coord(1).x) ^ 2 +
                                               (coord(2).y - coord(1).y) ^ 2)
                            bCoord = Math.Sqrt((coord(3).x - coord(1).x) ^ 2 +
                                               (coord(3).y - coord(1).y) ^ 2)
                            'in coord(2) and coord(3) che can be one depend of remotion of point cursor respect circonf
                            If aCoord <= bCoord Then
                                vertX2 = coord(2).x
                                vertY2 = coord(2).y
                            Else
                                vertX2 = coord(3).x
                                vertY2 = coord(3).y
                            End If

                            'list snap
                            EntCAD(indPuti).Tipo = TipoElemRif
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 6 ' punti intersezione
                            coordListSnap(cont_ListSnap).x = vertX2
                            coordListSnap(cont_ListSnap).y = vertY2
                            coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(1).z
                            indListSnap(cont_ListSnap) = Snap_i

                        End If
                    ElseIf (TipoElemRif = etCerchio Or TipoElemRif = etArco) And (TipoElemRif2 = etCerchio Or TipoElemRif2 = etArco) Then
                        ' aCoord is the distance between the centers. If it is at least the sum of
                        ' the radii, or at most their difference, the circles are separate,
                        ' touching, nested or concentric, and no point is added. Example: d 5, r1
                        ' 3 (first entity), r2 4 (second) passes.
                        aCoord = Math.Sqrt((EntCAD(Snap_i).get_VertexCoords(1).x - EntCAD(indPuti).get_VertexCoords(1).x) ^ 2 +
                                           (EntCAD(Snap_i).get_VertexCoords(1).y - EntCAD(indPuti).get_VertexCoords(1).y) ^ 2)
                        If aCoord >= (EntCAD(Snap_i).get_VertexCoords(2).x + EntCAD(indPuti).get_VertexCoords(2).x) Or
                            aCoord <= Math.Abs(EntCAD(Snap_i).get_VertexCoords(2).x - EntCAD(indPuti).get_VertexCoords(2).x) Then
                            EntCAD(indPuti).Tipo = TipoElemRif
                            Snap_i = 0
                        Else
                            ' The triangle has sides d, r2 and r1. bCoord becomes its
                            ' semiperimeter and ro its area by Heron's formula. Since area =
                            ' d·r1·sin(Alfa)/2, Alfa is the angle at the first center. Likewise
                            ' beta is the angle at the second center and Ang the angle at the
                            ' intersection point.
                            bCoord = (aCoord + EntCAD(Snap_i).get_VertexCoords(2).x + EntCAD(indPuti).get_VertexCoords(2).x) / 2
                            ' Worked values for d 5, r1 3 and r2 4: s = 6, area = √(6·1·2·3) = 6,
                            ' Alfa = asin(12/15) ≈ 0.927, beta = asin(12/20) ≈ 0.644, Ang =
                            ' asin(1) = π/2. These sum to π, so no correction follows.
                            ro = Math.Sqrt(bCoord * (bCoord - aCoord) * (bCoord - EntCAD(Snap_i).get_VertexCoords(2).x) * (bCoord - EntCAD(indPuti).get_VertexCoords(2).x))
                            Alfa = 2 * ro / (aCoord * EntCAD(indPuti).get_VertexCoords(2).x)
                            Alfa = Math.Asin(Alfa)
                            beta = 2 * ro / (aCoord * EntCAD(Snap_i).get_VertexCoords(2).x)
                            beta = Math.Asin(beta)
                            Ang = 2 * ro / (EntCAD(indPuti).get_VertexCoords(2).x * EntCAD(Snap_i).get_VertexCoords(2).x)
                            Ang = Math.Asin(Ang)
                            'fix angoli in quadrante

                            If Math.Abs(Alfa + beta + Ang - Math.PI) > var_global.Teta Then
                                If aCoord > EntCAD(indPuti).get_VertexCoords(2).x And aCoord > EntCAD(Snap_i).get_VertexCoords(2).x Then
                                    Ang = Math.PI - Ang
                                End If
                                If EntCAD(Snap_i).get_VertexCoords(2).x > EntCAD(indPuti).get_VertexCoords(2).x And
                                   EntCAD(Snap_i).get_VertexCoords(2).x > aCoord Then
                                    Alfa = Math.PI - Alfa
                                End If
                                If EntCAD(indPuti).get_VertexCoords(2).x > aCoord And EntCAD(indPuti).get_VertexCoords(2).x > EntCAD(Snap_i).get_VertexCoords(2).x Then beta = Math.PI - beta
                            End If
                            'soluzione 1
                            aCoord = EntCAD(Snap_i).get_VertexCoords(1).x - EntCAD(indPuti).get_VertexCoords(1).x
                            bCoord = EntCAD(Snap_i).get_VertexCoords(1).y - EntCAD(indPuti).get_VertexCoords(1).y
                            ThpCAD.Azimut(aCoord, bCoord, Azim)
                            TetaSol = Azim - Alfa
                            If TetaSol < 0 Then TetaSol = 2 * Math.PI + TetaSol
                            coord(2).x = EntCAD(indPuti).get_VertexCoords(1).x + EntCAD(indPuti).get_VertexCoords(2).x * Math.Sin(TetaSol)
                            coord(2).y = EntCAD(indPuti).get_VertexCoords(1).y + EntCAD(indPuti).get_VertexCoords(2).x * Math.Cos(TetaSol)
                            'soluzione 2
                            TetaSol = Azim + Alfa
                            If TetaSol > 2 * Math.PI Then TetaSol = TetaSol - 2 * Math.PI
                            coord(3).x = EntCAD(indPuti).get_VertexCoords(1).x + EntCAD(indPuti).get_VertexCoords(2).x * Math.Sin(TetaSol)
                            coord(3).y = EntCAD(indPuti).get_VertexCoords(1).y + EntCAD(indPuti).get_VertexCoords(2).x * Math.Cos(TetaSol)
                            'end soluzioni
                            aCoord = Math.Sqrt((coord(2).x - coord(1).x) ^ 2 +
                                               (coord(2).y - coord(1).y) ^ 2)
                            bCoord = Math.Sqrt((coord(3).x - coord(1).x) ^ 2 +
                                               (coord(3).y - coord(1).y) ^ 2)
                            '1 e 2 che do nella lista inters possono essere 1 o 2 e dipende
                            'da come si ruota rispetto la circ1
                            If aCoord <= bCoord Then
                                vertX2 = coord(2).x
                                vertY2 = coord(2).y
                            Else
                                vertX2 = coord(3).x
                                vertY2 = coord(3).y
                            End If

                            'list snap
                            EntCAD(indPuti).Tipo = TipoElemRif

                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 6 ' punti intersezione
                            coordListSnap(cont_ListSnap).x = vertX2
                            coordListSnap(cont_ListSnap).y = vertY2
                            coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(1).z
                            indListSnap(cont_ListSnap) = Snap_i
                        End If
                    ElseIf (TipoElemRif = etPoligono Or TipoElemRif = etQuotaSegm Or TipoElemRif = etQuotaOriz Or TipoElemRif = etQuotaAllin) And
                          (TipoElemRif2 = etPoligono Or TipoElemRif2 = etQuotaSegm Or TipoElemRif2 = etQuotaOriz Or TipoElemRif2 = etQuotaAllin) Then
                        ThpCAD.intersection(EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x,
                                                 EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y,
                                                 EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).x,
                                                 EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).y,
                                                 EntCAD(indPuti).get_VertexCoords(indElab).x,
                                                 EntCAD(indPuti).get_VertexCoords(indElab).y,
                                                 EntCAD(indPuti).get_VertexCoords(indElab + 1).x,
                                                 EntCAD(indPuti).get_VertexCoords(indElab + 1).y,
                                                 vertX1,
                                                 vertY1)
                        If vertX1 = 0 And vertY1 = 0 Then 'non ci sono intersezioni
                            EntCAD(indPuti).Tipo = TipoElemRif
                            Snap_i = 0
                        Else

                            'list snap
                            EntCAD(indPuti).Tipo = TipoElemRif
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 6 ' punti intersezione
                            coordListSnap(cont_ListSnap).x = vertX1
                            coordListSnap(cont_ListSnap).y = vertY1
                            coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).z
                            indListSnap(cont_ListSnap) = Snap_i
                        End If
                    ElseIf TipoElemRif = etPoly3D And TipoElemRif2 = etPoly3D Then
                        indSnapr2 = Snap_Sub_i + 1
                        indelabr2 = indElab + 1
                        If indSnapr2 = 4 Then indSnapr2 = 1
                        If indelabr2 = 4 Then indelabr2 = 1
                        ThpCAD.intersection(EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x,
                                                 EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y,
                                                 EntCAD(Snap_i).get_VertexCoords(indSnapr2).x,
                                                 EntCAD(Snap_i).get_VertexCoords(indSnapr2).y,
                                                 EntCAD(indPuti).get_VertexCoords(indElab).x,
                                                 EntCAD(indPuti).get_VertexCoords(indElab).y,
                                                 EntCAD(indPuti).get_VertexCoords(indelabr2).x,
                                                 EntCAD(indPuti).get_VertexCoords(indelabr2).y,
                                                 vertX1,
                                                 vertY1)
                        If vertX1 = 0 And vertY1 = 0 Then 'non ci sono intersezioni
                            EntCAD(indPuti).Tipo = TipoElemRif
                            Snap_i = 0
                        Else

                            'list snap
                            EntCAD(indPuti).Tipo = TipoElemRif
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 6 ' punti intersezione
                            coordListSnap(cont_ListSnap).x = vertX1
                            coordListSnap(cont_ListSnap).y = vertY1
                            coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).z
                            indListSnap(cont_ListSnap) = Snap_i
                        End If
                    ElseIf (TipoElemRif = etSegmento Or TipoElemRif = etLinea3D) And TipoElemRif2 = etPoly3D Then
                        indSnapr2 = Snap_Sub_i + 1
                        If indSnapr2 = 4 Then indSnapr2 = 1
                        ThpCAD.intersection(EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x,
                                                 EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y,
                                                 EntCAD(Snap_i).get_VertexCoords(indSnapr2).x,
                                                 EntCAD(Snap_i).get_VertexCoords(indSnapr2).y,
                                                 EntCAD(indPuti).get_VertexCoords(1).x,
                                                 EntCAD(indPuti).get_VertexCoords(1).y,
                                                 EntCAD(indPuti).get_VertexCoords(2).x,
                                                 EntCAD(indPuti).get_VertexCoords(2).y,
                                                 vertX1,
                                                 vertY1)
                        If vertX1 = 0 And vertY1 = 0 Then 'non ci sono intersezioni
                            EntCAD(indPuti).Tipo = TipoElemRif
                            Snap_i = 0
                        Else

                            'list snap
                            EntCAD(indPuti).Tipo = TipoElemRif
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 6 ' punti intersezione
                            coordListSnap(cont_ListSnap).x = vertX1
                            coordListSnap(cont_ListSnap).y = vertY1
                            coordListSnap(cont_ListSnap).z = EntCAD(indPuti).get_VertexCoords(1).z
                            indListSnap(cont_ListSnap) = Snap_i
                        End If
                    ElseIf TipoElemRif = etPoly3D And (TipoElemRif2 = etSegmento Or TipoElemRif2 = etLinea3D) Then
                        indelabr2 = indElab + 1
                        If indelabr2 = 4 Then indelabr2 = 1
                        ThpCAD.intersection(EntCAD(Snap_i).get_VertexCoords(1).x,
                                                 EntCAD(Snap_i).get_VertexCoords(1).y,
                                                 EntCAD(Snap_i).get_VertexCoords(2).x,
                                                 EntCAD(Snap_i).get_VertexCoords(2).y,
                                                 EntCAD(indPuti).get_VertexCoords(indElab).x,
                                                 EntCAD(indPuti).get_VertexCoords(indElab).y,
                                                 EntCAD(indPuti).get_VertexCoords(indelabr2).x,
                                                 EntCAD(indPuti).get_VertexCoords(indelabr2).y,
                                                 vertX1,
                                                 vertY1)
                        If vertX1 = 0 And vertY1 = 0 Then 'non ci sono intersezioni
                            EntCAD(indPuti).Tipo = TipoElemRif
                            Snap_i = 0
                        Else

                            'list snap
                            EntCAD(indPuti).Tipo = TipoElemRif
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 6 ' punti intersezione
                            coordListSnap(cont_ListSnap).x = vertX1
                            coordListSnap(cont_ListSnap).y = vertY1
                            coordListSnap(cont_ListSnap).z = EntCAD(indPuti).get_VertexCoords(indElab).z
                            indListSnap(cont_ListSnap) = Snap_i
                        End If
                    ElseIf (TipoElemRif = etPoligono Or TipoElemRif = etQuotaOriz Or TipoElemRif = etQuotaAllin) And TipoElemRif2 = etPoly3D Then
                        indSnapr2 = Snap_Sub_i + 1
                        indelabr2 = indElab + 1
                        If indSnapr2 = 4 Then indSnapr2 = 1
                        ThpCAD.intersection(EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x,
                                                 EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y,
                                                 EntCAD(Snap_i).get_VertexCoords(indSnapr2).x,
                                                 EntCAD(Snap_i).get_VertexCoords(indSnapr2).y,
                                                 EntCAD(indPuti).get_VertexCoords(indElab).x,
                                                 EntCAD(indPuti).get_VertexCoords(indElab).y,
                                                 EntCAD(indPuti).get_VertexCoords(indelabr2).x,
                                                 EntCAD(indPuti).get_VertexCoords(indelabr2).y,
                                                 vertX1,
                                                 vertY1)
                        If vertX1 = 0 And vertY1 = 0 Then 'non ci sono intersezioni
                            EntCAD(indPuti).Tipo = TipoElemRif
                            Snap_i = 0
                        Else

                            'list snap
                            EntCAD(indPuti).Tipo = TipoElemRif
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 6 ' punti intersezione
                            coordListSnap(cont_ListSnap).x = vertX1
                            coordListSnap(cont_ListSnap).y = vertY1
                            coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).z
                            indListSnap(cont_ListSnap) = Snap_i
                        End If
                    ElseIf TipoElemRif = etPoly3D And (TipoElemRif2 = etPoligono Or TipoElemRif2 = etQuotaOriz Or TipoElemRif2 = etQuotaAllin) Then
                        indSnapr2 = Snap_Sub_i + 1
                        indelabr2 = indElab + 1
                        If indelabr2 = 4 Then indelabr2 = 1
                        ThpCAD.intersection(EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x,
                                                 EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y,
                                                 EntCAD(Snap_i).get_VertexCoords(indSnapr2).x,
                                                 EntCAD(Snap_i).get_VertexCoords(indSnapr2).y,
                                                 EntCAD(indPuti).get_VertexCoords(indElab).x,
                                                 EntCAD(indPuti).get_VertexCoords(indElab).y,
                                                 EntCAD(indPuti).get_VertexCoords(indelabr2).x,
                                                 EntCAD(indPuti).get_VertexCoords(indelabr2).y,
                                                 vertX1,
                                                 vertY1)
                        If vertX1 = 0 And vertY1 = 0 Then 'non ci sono intersezioni
                            EntCAD(indPuti).Tipo = TipoElemRif
                            Snap_i = 0
                        Else

                            'list snap
                            EntCAD(indPuti).Tipo = TipoElemRif
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 6 ' punti intersezione
                            coordListSnap(cont_ListSnap).x = vertX1
                            coordListSnap(cont_ListSnap).y = vertY1
                            coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).z
                            indListSnap(cont_ListSnap) = Snap_i
                        End If
                    ElseIf (TipoElemRif = etSegmento Or TipoElemRif = etLinea3D) And
                          (TipoElemRif2 = etPoligono Or TipoElemRif2 = etQuotaSegm Or TipoElemRif2 = etQuotaOriz Or TipoElemRif2 = etQuotaAllin) Then
                        ThpCAD.intersection(EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x,
                                                 EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y,
                                                 EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).x,
                                                 EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).y,
                                                 EntCAD(indPuti).get_VertexCoords(1).x,
                                                 EntCAD(indPuti).get_VertexCoords(1).y,
                                                 EntCAD(indPuti).get_VertexCoords(2).x,
                                                 EntCAD(indPuti).get_VertexCoords(2).y,
                                                 vertX1,
                                                 vertY1)
                        If vertX1 = 0 And vertY1 = 0 Then 'non ci sono intersezioni
                            EntCAD(indPuti).Tipo = TipoElemRif
                            Snap_i = 0
                        Else

                            'list snap
                            EntCAD(indPuti).Tipo = TipoElemRif
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 6 ' punti intersezione
                            coordListSnap(cont_ListSnap).x = vertX1
                            coordListSnap(cont_ListSnap).y = vertY1
                            coordListSnap(cont_ListSnap).z = EntCAD(indPuti).get_VertexCoords(1).z
                            indListSnap(cont_ListSnap) = Snap_i
                        End If
                    ElseIf (TipoElemRif2 = etSegmento Or TipoElemRif2 = etLinea3D) And
                          (TipoElemRif = etPoligono Or TipoElemRif = etQuotaSegm Or TipoElemRif = etQuotaOriz Or TipoElemRif = etQuotaAllin) Then
                        ThpCAD.intersection(EntCAD(Snap_i).get_VertexCoords(1).x,
                                         EntCAD(Snap_i).get_VertexCoords(1).y,
                                         EntCAD(Snap_i).get_VertexCoords(2).x,
                                         EntCAD(Snap_i).get_VertexCoords(2).y,
                                         EntCAD(indPuti).get_VertexCoords(indElab).x,
                                         EntCAD(indPuti).get_VertexCoords(indElab).y,
                                         EntCAD(indPuti).get_VertexCoords(indElab + 1).x,
                                         EntCAD(indPuti).get_VertexCoords(indElab + 1).y,
                                         vertX1,
                                         vertY1)
                        If vertX1 = 0 And vertY1 = 0 Then 'non ci sono intersezioni
                            EntCAD(indPuti).Tipo = TipoElemRif
                            Snap_i = 0
                        Else

                            'list snap
                            EntCAD(indPuti).Tipo = TipoElemRif
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 6 ' punti intersezione
                            coordListSnap(cont_ListSnap).x = vertX1
                            coordListSnap(cont_ListSnap).y = vertY1
                            coordListSnap(cont_ListSnap).z = EntCAD(indPuti).get_VertexCoords(indElab).z
                            indListSnap(cont_ListSnap) = Snap_i
                        End If
                    ElseIf (TipoElemRif = etPoligono Or TipoElemRif = etQuotaSegm Or TipoElemRif = etQuotaOriz Or TipoElemRif = etQuotaAllin) And
                            (TipoElemRif2 = etCerchio Or TipoElemRif2 = etArco) Then

                        If Not fCAD.intersection_line_circle(EntCAD(indPuti).get_VertexCoords(indElab).x,
                                                        EntCAD(indPuti).get_VertexCoords(indElab).y,
                                                        EntCAD(indPuti).get_VertexCoords(indElab + 1).x,
                                                        EntCAD(indPuti).get_VertexCoords(indElab + 1).y,
                                                        EntCAD(Snap_i).get_VertexCoords(1).x,
                                                        EntCAD(Snap_i).get_VertexCoords(1).y,
                                                        EntCAD(Snap_i).get_VertexCoords(2).x,
                                                        coord(2).x,
                                                        coord(2).y,
                                                        coord(3).x,
                                                        coord(3).y) Then
                            EntCAD(indPuti).Tipo = TipoElemRif
                            Snap_i = 0
                        Else
                            'it calculate distance form point cursor to first intersection
                            aCoord = Math.Sqrt((coord(2).x - coord(1).x) ^ 2 +
                                                (coord(2).y - coord(1).y) ^ 2)
                            bCoord = Math.Sqrt((coord(3).x - coord(1).x) ^ 2 +
                                                (coord(3).y - coord(1).y) ^ 2)
                            'in coord(2) and coord(3) che can be one depend of remotion of point cursor respect circonf
                            If aCoord <= bCoord Then
                                vertX2 = coord(2).x
                                vertY2 = coord(2).y
                            Else
                                vertX2 = coord(3).x
                                vertY2 = coord(3).y
                            End If

                            'list snap
                            EntCAD(indPuti).Tipo = TipoElemRif

                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 6 ' punti intersezione
                            coordListSnap(cont_ListSnap).x = vertX2
                            coordListSnap(cont_ListSnap).y = vertY2
                            coordListSnap(cont_ListSnap).z = EntCAD(indPuti).get_VertexCoords(indElab).z
                            indListSnap(cont_ListSnap) = Snap_i
                        End If
                    ElseIf (TipoElemRif2 = etPoligono Or TipoElemRif2 = etQuotaSegm Or TipoElemRif2 = etQuotaOriz Or TipoElemRif2 = etQuotaAllin) And
                            (TipoElemRif = etCerchio Or TipoElemRif = etArco) Then

                        If Not fCAD.intersection_line_circle(EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x,
                                                        EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y,
                                                        EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).x,
                                                        EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).y,
                                                        EntCAD(indPuti).get_VertexCoords(1).x,
                                                        EntCAD(indPuti).get_VertexCoords(1).y,
                                                        EntCAD(indPuti).get_VertexCoords(2).x,
                                                        coord(2).x,
                                                        coord(2).y,
                                                        coord(3).x,
                                                        coord(3).y) Then
                            EntCAD(indPuti).Tipo = TipoElemRif
                            Snap_i = 0
                        Else
                            'it calculate distance form point cursor to first intersection
                            aCoord = Math.Sqrt((coord(2).x - coord(1).x) ^ 2 +
                                               (coord(2).y - coord(1).y) ^ 2)
                            bCoord = Math.Sqrt((coord(3).x - coord(1).x) ^ 2 +
                                               (coord(3).y - coord(1).y) ^ 2)
                            'in coord(2) and coord(3) che can be one depend of remotion of point cursor respect circonf
                            If aCoord <= bCoord Then
                                vertX2 = coord(2).x
                                vertY2 = coord(2).y
                            Else
                                vertX2 = coord(3).x
                                vertY2 = coord(3).y
                            End If

                            'list snap
                            EntCAD(indPuti).Tipo = TipoElemRif

                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 6 ' punti intersezione
                            coordListSnap(cont_ListSnap).x = vertX2
                            coordListSnap(cont_ListSnap).y = vertY2
                            coordListSnap(cont_ListSnap).z = EntCAD(indPuti).get_VertexCoords(1).z
                            indListSnap(cont_ListSnap) = Snap_i
                        End If

                    Else
                        'nessuna intersezione possibile
                        Snap_i = 0
                        EntCAD(indPuti).Tipo = TipoElemRif
                    End If
                Else
                    'nessuna intersezione possibile
                    Snap_i = 0
                    EntCAD(indPuti).Tipo = TipoElemRif
                End If
            End If
        End If

        ' Despite its name, this block places a point on the picked line at the cursor's distance
        ' from the line's start. Example: v1 (0,0), v2 (10,0) and cursor (3,4) give distance 5
        ' from v1, so the point lies 5 units along the direction Azimut returns for v1 to v2.
        If Osnap(7) Then 'PERPENDICULAR

            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = etPoly3D And Snap_Sub_i = 0 Then Snap_i = 0
            End If
            If Snap_i = 0 Then
                mCAD2DWindow.SelezioneCAD(r2s2d, yp, Snap_i, Snap_Sub_i, 0)
            End If

            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = etPoly3D And Snap_Sub_i = 0 Then Snap_i = 0
            End If

            If Snap_i > 0 Then 'get
                If EntCAD(Snap_i).Tipo = etSegmento Or EntCAD(Snap_i).Tipo = etLinea3D Then
                    aCoord = EntCAD(Snap_i).get_VertexCoords(2).x - EntCAD(Snap_i).get_VertexCoords(1).x
                    bCoord = EntCAD(Snap_i).get_VertexCoords(2).y - EntCAD(Snap_i).get_VertexCoords(1).y
                    coord(2).x = Math.Sqrt(aCoord * aCoord + bCoord * bCoord)
                    ThpCAD.Azimut(aCoord, bCoord, Azim)
                    aCoord = coord(1).x - EntCAD(Snap_i).get_VertexCoords(1).x
                    bCoord = coord(1).y - EntCAD(Snap_i).get_VertexCoords(1).y
                    coord(2).y = Math.Sqrt(aCoord * aCoord + bCoord * bCoord)
                    cont_ListSnap += 1
                    ReDim Preserve coordListSnap(cont_ListSnap)
                    ReDim Preserve indListSnap(cont_ListSnap)
                    ReDim Preserve tipoElemListSnap(cont_ListSnap)

                    tipoElemListSnap(cont_ListSnap) = 7 ' primitiva
                    coordListSnap(cont_ListSnap).x = EntCAD(Snap_i).get_VertexCoords(1).x + coord(2).y * Math.Sin(Azim)
                    coordListSnap(cont_ListSnap).y = EntCAD(Snap_i).get_VertexCoords(1).y + coord(2).y * Math.Cos(Azim)
                    ' coord(2).x is the segment length and coord(2).y the distance along it, so z
                    ' is interpolated as z1 + (z2 − z1)·5/10 in the example. Lengths not above the
                    ' tolerance Teta skip the division and take z1.
                    If Math.Abs(coord(2).x) > var_global.Teta Then
                        coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(1).z + (EntCAD(Snap_i).get_VertexCoords(2).z - EntCAD(Snap_i).get_VertexCoords(1).z) * coord(2).y / coord(2).x
                    Else
                        coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(1).z
                    End If
                    indListSnap(cont_ListSnap) = Snap_i
                ElseIf EntCAD(Snap_i).Tipo = etCerchio Or EntCAD(Snap_i).Tipo = etArco Then
                    ' For circles and arcs, the point is on the circle in the direction from the
                    ' center toward the cursor, at the radius from vertex 2 x.
                    aCoord = coord(1).x - EntCAD(Snap_i).get_VertexCoords(1).x
                    bCoord = coord(1).y - EntCAD(Snap_i).get_VertexCoords(1).y
                    ThpCAD.Azimut(aCoord, bCoord, Azim)
                    cont_ListSnap += 1
                    ReDim Preserve coordListSnap(cont_ListSnap)
                    ReDim Preserve indListSnap(cont_ListSnap)
                    ReDim Preserve tipoElemListSnap(cont_ListSnap)

                    tipoElemListSnap(cont_ListSnap) = 7 ' primitiva
                    coordListSnap(cont_ListSnap).x = EntCAD(Snap_i).get_VertexCoords(1).x + EntCAD(Snap_i).get_VertexCoords(2).x * Math.Sin(Azim)
                    coordListSnap(cont_ListSnap).y = EntCAD(Snap_i).get_VertexCoords(1).y + EntCAD(Snap_i).get_VertexCoords(2).x * Math.Cos(Azim)
                    coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(1).z
                    indListSnap(cont_ListSnap) = Snap_i
                ElseIf EntCAD(Snap_i).Tipo = etPoligono Or EntCAD(Snap_i).Tipo = etPolilinea Or
                       EntCAD(Snap_i).Tipo = etQuotaSegm Or EntCAD(Snap_i).Tipo = etQuotaOriz Or EntCAD(Snap_i).Tipo = etQuotaAllin Then
                    aCoord = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).x - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x
                    bCoord = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).y - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y
                    coord(2).x = Math.Sqrt(aCoord * aCoord + bCoord * bCoord)
                    ThpCAD.Azimut(aCoord, bCoord, Azim)
                    aCoord = coord(1).x - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x
                    bCoord = coord(1).y - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y
                    coord(2).y = Math.Sqrt(aCoord * aCoord + bCoord * bCoord)
                    cont_ListSnap += 1
                    ReDim Preserve coordListSnap(cont_ListSnap)
                    ReDim Preserve indListSnap(cont_ListSnap)
                    ReDim Preserve tipoElemListSnap(cont_ListSnap)

                    tipoElemListSnap(cont_ListSnap) = 7 ' primitiva
                    coordListSnap(cont_ListSnap).x = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x + coord(2).y * Math.Sin(Azim)
                    coordListSnap(cont_ListSnap).y = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y + coord(2).y * Math.Cos(Azim)
                    If Math.Abs(coord(2).x) > var_global.Teta Then
                        coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).z + (EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).z - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).z) * coord(2).y / coord(2).x
                    Else
                        coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).z
                    End If
                    indListSnap(cont_ListSnap) = Snap_i
                ElseIf EntCAD(Snap_i).Tipo = etPoly3D Then
                    indElab = Snap_Sub_i + 1
                    If indElab = 4 Then indElab = 1
                    aCoord = EntCAD(Snap_i).get_VertexCoords(indElab).x - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x
                    bCoord = EntCAD(Snap_i).get_VertexCoords(indElab).y - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y
                    coord(2).x = Math.Sqrt(aCoord * aCoord + bCoord * bCoord)
                    ThpCAD.Azimut(aCoord, bCoord, Azim)
                    aCoord = coord(1).x - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x
                    bCoord = coord(1).y - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y
                    coord(2).y = Math.Sqrt(aCoord * aCoord + bCoord * bCoord)
                    cont_ListSnap += 1
                    ReDim Preserve coordListSnap(cont_ListSnap)
                    ReDim Preserve indListSnap(cont_ListSnap)
                    ReDim Preserve tipoElemListSnap(cont_ListSnap)

                    tipoElemListSnap(cont_ListSnap) = 7 ' primitiva
                    coordListSnap(cont_ListSnap).x = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x + coord(2).y * Math.Sin(Azim)
                    coordListSnap(cont_ListSnap).y = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y + coord(2).y * Math.Cos(Azim)
                    If Math.Abs(coord(2).x) > var_global.Teta Then
                        coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).z + (EntCAD(Snap_i).get_VertexCoords(indElab).z - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).z) * coord(2).y / coord(2).x
                    Else
                        coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).z
                    End If
                    indListSnap(cont_ListSnap) = Snap_i
                End If
            End If
        End If

        ' Normal snap projects CmdExternalData.P1Click, the earlier clicked point, onto the picked
        ' line or edge. It takes P1Click's z. It runs only while OsnapAttivo() is true.
        If Osnap(8) Then 'NORDMALE
            If OsnapAttivo() Then
                If Snap_i > 0 Then
                    If EntCAD(Snap_i).Tipo = etPoly3D And Snap_Sub_i = 0 Then Snap_i = 0
                End If

                If Snap_i = 0 Then
                    mCAD2DWindow.SelezioneCAD(r2s2d, yp, Snap_i, Snap_Sub_i, 0)
                End If

                If Snap_i > 0 Then
                    If EntCAD(Snap_i).Tipo = etPoly3D And Snap_Sub_i = 0 Then Snap_i = 0
                End If

                If Snap_i > 0 Then
                    'vertX1 e  vertY1 rappresentano 'NewCOORD
                    If EntCAD(Snap_i).Tipo = etSegmento Or EntCAD(Snap_i).Tipo = etLinea3D Then
                        ' ProiectionPointOnLine receives the line's two ends and the point. The
                        ' projected point comes back in vertX1 and vertY1, which the code stores
                        ' as the candidate.
                        fCAD.ProiectionPointOnLine(EntCAD(Snap_i).get_VertexCoords(1).x,
                                            EntCAD(Snap_i).get_VertexCoords(1).y,
                                            EntCAD(Snap_i).get_VertexCoords(2).x,
                                            EntCAD(Snap_i).get_VertexCoords(2).y,
                                            CmdExternalData.P1Click.x,
                                            CmdExternalData.P1Click.y,
                                            vertX1,
                                            vertY1)
                        'add coodinate a list punti snap
                        cont_ListSnap += 1
                        ReDim Preserve coordListSnap(cont_ListSnap)
                        ReDim Preserve indListSnap(cont_ListSnap)
                        ReDim Preserve tipoElemListSnap(cont_ListSnap)

                        tipoElemListSnap(cont_ListSnap) = 8 ' point nomrale
                        coordListSnap(cont_ListSnap).x = vertX1
                        coordListSnap(cont_ListSnap).y = vertY1
                        coordListSnap(cont_ListSnap).z = CmdExternalData.P1Click.z
                        indListSnap(cont_ListSnap) = Snap_i

                    ElseIf EntCAD(Snap_i).Tipo = etPoligono Or
                        EntCAD(Snap_i).Tipo = etPolilinea Or
                        EntCAD(Snap_i).Tipo = etQuotaSegm Or
                        EntCAD(Snap_i).Tipo = etQuotaOriz Or
                        EntCAD(Snap_i).Tipo = etQuotaAllin Then
                        fCAD.ProiectionPointOnLine(EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x,
                                            EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y,
                                            EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).x,
                                            EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).y,
                                            CmdExternalData.P1Click.x,
                                            CmdExternalData.P1Click.y,
                                            vertX1,
                                            vertY1)
                        'add coodinate a list punti snap
                        cont_ListSnap += 1
                        ReDim Preserve coordListSnap(cont_ListSnap)
                        ReDim Preserve indListSnap(cont_ListSnap)
                        ReDim Preserve tipoElemListSnap(cont_ListSnap)

                        tipoElemListSnap(cont_ListSnap) = 8 ' point nomrale
                        coordListSnap(cont_ListSnap).x = vertX1
                        coordListSnap(cont_ListSnap).y = vertY1
                        coordListSnap(cont_ListSnap).z = CmdExternalData.P1Click.z
                        indListSnap(cont_ListSnap) = Snap_i

                    ElseIf EntCAD(Snap_i).Tipo = etPoly3D Then
                        indElab = Snap_Sub_i + 1
                        If indElab = 4 Then indElab = 1
                        fCAD.ProiectionPointOnLine(EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x,
                                            EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y,
                                            EntCAD(Snap_i).get_VertexCoords(indElab).x,
                                            EntCAD(Snap_i).get_VertexCoords(indElab).y,
                                            CmdExternalData.P1Click.x,
                                            CmdExternalData.P1Click.y,
                                            vertX1,
                                            vertY1)
                        'add coodinate a list punti snap
                        cont_ListSnap += 1
                        ReDim Preserve coordListSnap(cont_ListSnap)
                        ReDim Preserve indListSnap(cont_ListSnap)
                        ReDim Preserve tipoElemListSnap(cont_ListSnap)

                        tipoElemListSnap(cont_ListSnap) = 8 ' point nomrale
                        coordListSnap(cont_ListSnap).x = vertX1
                        coordListSnap(cont_ListSnap).y = vertY1
                        coordListSnap(cont_ListSnap).z = CmdExternalData.P1Click.z
                        indListSnap(cont_ListSnap) = Snap_i

                    End If
                End If
            Else
                ' When OsnapAttivo() is false, the pick is cleared. Later blocks then start from
                ' Snap_i = 0 and pick again themselves.
                vertX1 = 0
                vertY1 = 0
                Snap_i = 0
            End If
        End If

        ' Tangent snap looks for the points where lines from P1Click touch the picked circle or
        ' arc. Arcs are treated as full circles of radius vertex 2 x.
        If Osnap(9) Then ' Tangent
            If OsnapAttivo() Then
                If Snap_i = 0 Then
                    mCAD2DWindow.SelezioneCAD(r2s2d, yp, Snap_i, Snap_Sub_i, 0)
                End If

                If Snap_i > 0 Then
                    If EntCAD(Snap_i).Tipo = etCerchio Or EntCAD(Snap_i).Tipo = etArco Then
                        aCoord = EntCAD(Snap_i).get_VertexCoords(1).x - CmdExternalData.P1Click.x
                        bCoord = EntCAD(Snap_i).get_VertexCoords(1).y - CmdExternalData.P1Click.y

                        ThpCAD.Azimut(aCoord, bCoord, Azim)
                        coord(2).x = Math.Sqrt(aCoord * aCoord + bCoord * bCoord)
                        ' coord(2).x is the distance d from P1Click to the center, and coord(2).y
                        ' becomes d² − r². When it is not positive, P1Click is on or inside the
                        ' circle and no tangent is added.
                        coord(2).y = (coord(2).x) ^ 2 - EntCAD(Snap_i).get_VertexCoords(2).x ^ 2
                        If Not coord(2).y <= 0 Then
                            coord(2).y = Math.Sqrt(coord(2).y)

                            ' The tangent length is t = √(d² − r²). The touch points lie t from
                            ' P1Click at Azim ∓ atan(r/t). Example: d 5 and r 3 give t 4 and an
                            ' offset of atan(0.75) ≈ 0.644.
                            coord(3).x = CmdExternalData.P1Click.x + coord(2).y * Math.Sin(Azim - Math.Atan(EntCAD(Snap_i).get_VertexCoords(2).x / coord(2).y))
                            coord(3).y = CmdExternalData.P1Click.y + coord(2).y * Math.Cos(Azim - Math.Atan(EntCAD(Snap_i).get_VertexCoords(2).x / coord(2).y))
                            coord(4).x = CmdExternalData.P1Click.x + coord(2).y * Math.Sin(Azim + Math.Atan(EntCAD(Snap_i).get_VertexCoords(2).x / coord(2).y))
                            coord(4).y = CmdExternalData.P1Click.y + coord(2).y * Math.Cos(Azim + Math.Atan(EntCAD(Snap_i).get_VertexCoords(2).x / coord(2).y))

                            aCoord = Math.Sqrt((coord(3).x - coord(1).x) ^ 2 + (coord(3).y - coord(1).y) ^ 2)
                            bCoord = Math.Sqrt((coord(4).x - coord(1).x) ^ 2 + (coord(4).y - coord(1).y) ^ 2)
                            ' Of the two touch points, the one nearer the cursor is kept, with
                            ' coord(3) winning ties.
                            If aCoord <= bCoord Then
                                vertX1 = coord(3).x
                                vertY1 = coord(3).y
                            Else
                                vertX1 = coord(4).x
                                vertY1 = coord(4).y
                            End If
                            'add coodinate a list punti snap
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 9 ' punto tangente
                            coordListSnap(cont_ListSnap).x = vertX1
                            coordListSnap(cont_ListSnap).y = vertY1
                            coordListSnap(cont_ListSnap).z = EntCAD(Snap_i).get_VertexCoords(1).z
                            indListSnap(cont_ListSnap) = Snap_i
                        End If
                    End If
                End If
            Else
                vertX1 = 0
                vertY1 = 0
                Snap_i = 0
            End If
        End If

        ' This snap finds the end of the line or edge nearer the cursor and projects P1Click onto
        ' that line. The result is P1Click shifted by the vector from its foot to that end.
        If Osnap(10) Then 'APPROS

            If OsnapAttivo() Then
                If Snap_i = 0 Then
                    mCAD2DWindow.SelezioneCAD(r2s2d, yp, Snap_i, Snap_Sub_i, 0)
                End If

                If Snap_i > 0 Then
                    Select Case EntCAD(Snap_i).Tipo
                        ' Poly3D and text types are listed with an empty body so that they add no
                        ' candidate.
                        Case etPoly3D, etTesto, etTesto2

                        Case etSegmento, etLinea3D
                            coord(2).x = Math.Sqrt((coord(1).x - EntCAD(Snap_i).get_VertexCoords(1).x) ^ 2 +
                                                   (coord(1).y - EntCAD(Snap_i).get_VertexCoords(1).y) ^ 2)
                            coord(3).x = Math.Sqrt((coord(1).x - EntCAD(Snap_i).get_VertexCoords(2).x) ^ 2 +
                                                   (coord(1).y - EntCAD(Snap_i).get_VertexCoords(2).y) ^ 2)
                            If coord(2).x >= coord(3).x Then
                                coord(4).x = EntCAD(Snap_i).get_VertexCoords(2).x
                                coord(4).y = EntCAD(Snap_i).get_VertexCoords(2).y
                            Else
                                coord(4).x = EntCAD(Snap_i).get_VertexCoords(1).x
                                coord(4).y = EntCAD(Snap_i).get_VertexCoords(1).y
                            End If
                            fCAD.ProiectionPointOnLine(EntCAD(Snap_i).get_VertexCoords(1).x,
                                            EntCAD(Snap_i).get_VertexCoords(1).y,
                                            EntCAD(Snap_i).get_VertexCoords(2).x,
                                            EntCAD(Snap_i).get_VertexCoords(2).y,
                                            CmdExternalData.P1Click.x,
                                            CmdExternalData.P1Click.y,
                                            coord(5).x,
                                            coord(5).y)
                            'add coodinate a list punti snap
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 10 ' punto appros
                            ' Example: line (0,0) to (10,0), cursor near (9,1) and P1Click (2,3).
                            ' The nearer end is (10,0) and the foot is (2,0), so the candidate is
                            ' (10,3) with P1Click's z.
                            coordListSnap(cont_ListSnap).x = CmdExternalData.P1Click.x - coord(5).x + coord(4).x
                            coordListSnap(cont_ListSnap).y = CmdExternalData.P1Click.y - coord(5).y + coord(4).y
                            coordListSnap(cont_ListSnap).z = CmdExternalData.P1Click.z
                            indListSnap(cont_ListSnap) = Snap_i

                        Case etPolilinea, etPoligono, etQuotaSegm, etQuotaOriz, etQuotaAllin

                            coord(2).x = Math.Sqrt((coord(1).x - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x) ^ 2 +
                                                   (coord(1).y - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y) ^ 2)
                            coord(3).x = Math.Sqrt((coord(1).x - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).x) ^ 2 +
                                                   (coord(1).y - EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).y) ^ 2)
                            If coord(2).x >= coord(3).x Then
                                coord(4).x = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).x
                                coord(4).y = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).y
                            Else
                                coord(4).x = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x
                                coord(4).y = EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y
                            End If
                            fCAD.ProiectionPointOnLine(EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x,
                                            EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y,
                                            EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).x,
                                            EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).y,
                                            CmdExternalData.P1Click.x,
                                            CmdExternalData.P1Click.y,
                                            coord(5).x,
                                            coord(5).y)
                            'add coodinate a list punti snap
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 10 ' punto appros
                            coordListSnap(cont_ListSnap).x = CmdExternalData.P1Click.x - coord(5).x + coord(4).x
                            coordListSnap(cont_ListSnap).y = CmdExternalData.P1Click.y - coord(5).y + coord(4).y
                            coordListSnap(cont_ListSnap).z = CmdExternalData.P1Click.z
                            indListSnap(cont_ListSnap) = Snap_i
                        Case Else

                    End Select
                End If
            Else
                vertX1 = 0
                vertY1 = 0
                Snap_i = 0
            End If
        End If

        ' Extended snap intersects the infinite line through the picked segment or edge with the
        ' line from P1Click through the cursor. It stores the result with P1Click's z.
        If Osnap(11) Then 'EXTENDED
            If OsnapAttivo() Then
                If Snap_i = 0 Then
                    mCAD2DWindow.SelezioneCAD(r2s2d, yp, Snap_i, Snap_Sub_i, 0)
                End If

                If Snap_i > 0 Then
                    Select Case EntCAD(Snap_i).Tipo
                        Case etPoly3D, etTesto, etQuotaSegm, etTesto2

                        Case etSegmento, etLinea3D
                            'get coordinates ext line in extended mode
                            ThpCAD.intersection(EntCAD(Snap_i).get_VertexCoords(1).x,
                                                 EntCAD(Snap_i).get_VertexCoords(1).y,
                                                 EntCAD(Snap_i).get_VertexCoords(2).x,
                                                 EntCAD(Snap_i).get_VertexCoords(2).y,
                                                 CmdExternalData.P1Click.x,
                                                 CmdExternalData.P1Click.y,
                                                 coord(1).x,
                                                 coord(1).y,
                                                 coord(2).x,
                                                 coord(2).y)
                            'add coodinate a list punti snap
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 11 ' extended line
                            coordListSnap(cont_ListSnap).x = coord(2).x
                            coordListSnap(cont_ListSnap).y = coord(2).y
                            coordListSnap(cont_ListSnap).z = CmdExternalData.P1Click.z
                            indListSnap(cont_ListSnap) = Snap_i

                        ' etQuotaSegm is excluded above, while etQuotaOriz and etQuotaAllin extend
                        ' along their picked edge here.
                        Case etPolilinea, etPoligono, etQuotaOriz, etQuotaAllin
                            ThpCAD.intersection(EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).x,
                                                 EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i).y,
                                                 EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).x,
                                                 EntCAD(Snap_i).get_VertexCoords(Snap_Sub_i + 1).y,
                                                 CmdExternalData.P1Click.x,
                                                 CmdExternalData.P1Click.y,
                                                 coord(1).x,
                                                 coord(1).y,
                                                 coord(2).x,
                                                 coord(2).y)
                            'add coodinate a list punti snap
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 11 ' extended line
                            coordListSnap(cont_ListSnap).x = coord(2).x
                            coordListSnap(cont_ListSnap).y = coord(2).y
                            coordListSnap(cont_ListSnap).z = CmdExternalData.P1Click.z
                            indListSnap(cont_ListSnap) = Snap_i

                        Case Else

                    End Select
                End If
            End If
        End If

        ' Normal-to-face snap for Poly3D only. Piano3Pti derives a plane from the three vertices
        ' into the reused variables Alfa, beta and Ang. ProiectionPointOnPlane then projects
        ' P1Click onto that plane, straight into the new candidate.
        If Osnap(12) Then 'SNAP NORMAL TO
            'add to system 10-4-06
            If OsnapAttivo() Then
                If Snap_i = 0 Then
                    mCAD2DWindow.SelezioneCAD(r2s2d, yp, Snap_i, Snap_Sub_i, 0)
                End If

                If Snap_i > 0 Then
                    Select Case EntCAD(Snap_i).Tipo
                        Case etPoly3D
                            Piano3Pti(EntCAD(Snap_i).get_VertexCoords(1), EntCAD(Snap_i).get_VertexCoords(2), EntCAD(Snap_i).get_VertexCoords(3), Alfa, beta, Ang)
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 12 ' punti snap 3D poli
                            indListSnap(cont_ListSnap) = Snap_i
                            fCAD.ProiectionPointOnPlane(Alfa, beta, Ang, CmdExternalData.P1Click.x,
                                                   CmdExternalData.P1Click.y, CmdExternalData.P1Click.z,
                                                   coordListSnap(cont_ListSnap).x,
                                                   coordListSnap(cont_ListSnap).y,
                                                   coordListSnap(cont_ListSnap).z)
                    End Select
                End If
            End If
        End If
        ' Grid snap tests every grid node in the parameter window with SiPuntoSel against the
        ' cursor's screen position. Every node within pick range is added with z 0 and index 0,
        ' and the cost grows with the number of nodes.
        If Osnap(13) And var_global.ParamOnOff Then 'SNAP PARAMETRI
            'snap to the grid
            If var_global.Parametratura = 4 Or var_global.Parametratura = 5 Then
                'snap limited in the tile window
                vertX1 = (CInt(var_global.ParamMinX / var_global.ParamPassoX) - 1) * var_global.ParamPassoX
                vertX2 = (CInt(var_global.ParamMaxX / var_global.ParamPassoX) + 1) * var_global.ParamPassoX
                ' This For loop uses a Double step, so its bounds are fixed on entry. The y bounds
                ' are recomputed on each x pass but are the same every time.
                For vertXCursore = vertX1 To vertX2 Step var_global.ParamPassoX
                    vertY1 = (CInt(var_global.ParamMinY / var_global.ParamPassoY) - 1) * var_global.ParamPassoY
                    vertY2 = (CInt(var_global.ParamMaxY / var_global.ParamPassoY) + 1) * var_global.ParamPassoY
                    For vertYCursore = vertY1 To vertY2 Step var_global.ParamPassoY
                        If SiPuntoSel(vertXCursore, vertYCursore, r2s2d, yp) Then
                            'add coodinate a list punti snap
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 13 ' punto parametric
                            coordListSnap(cont_ListSnap).x = vertXCursore
                            coordListSnap(cont_ListSnap).y = vertYCursore
                            coordListSnap(cont_ListSnap).z = 0
                            indListSnap(cont_ListSnap) = 0
                        End If
                    Next vertYCursore
                Next vertXCursore
            Else
                ' Other modes round the bounds to the nearest step multiple without widening. CInt
                ' rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4.
                vertX1 = CInt(var_global.ParamMinX / var_global.ParamPassoX) * var_global.ParamPassoX
                vertX2 = CInt(var_global.ParamMaxX / var_global.ParamPassoX) * var_global.ParamPassoX
                For vertXCursore = vertX1 To vertX2 Step var_global.ParamPassoX
                    vertY1 = CInt(var_global.ParamMinY / var_global.ParamPassoY) * var_global.ParamPassoY
                    vertY2 = CInt(var_global.ParamMaxY / var_global.ParamPassoY) * var_global.ParamPassoY
                    For vertYCursore = vertY1 To vertY2 Step var_global.ParamPassoY
                        If SiPuntoSel(vertXCursore, vertYCursore, r2s2d, yp) Then
                            'add coodinate a list punti snap
                            cont_ListSnap += 1
                            ReDim Preserve coordListSnap(cont_ListSnap)
                            ReDim Preserve indListSnap(cont_ListSnap)
                            ReDim Preserve tipoElemListSnap(cont_ListSnap)

                            tipoElemListSnap(cont_ListSnap) = 13 ' punto parametric
                            coordListSnap(cont_ListSnap).x = vertXCursore
                            coordListSnap(cont_ListSnap).y = vertYCursore
                            coordListSnap(cont_ListSnap).z = 0
                            indListSnap(cont_ListSnap) = 0
                        End If
                    Next vertYCursore
                Next vertXCursore
            End If
        End If
        ' Point-cloud snap runs only when the caller passes SnapNuvola. The cloud and point loops
        ' count with Int16 and Int32.
        If Osnap(14) And SnapNuvola Then
            Dim ncount As Int16
            Dim indice As Int16
            ncount = ptcloud.GetCount - 1
            For indice = 0 To ncount
                Dim prc As CubePointCloudBase = ptcloud.PointCloudByIndex_Base0(indice)
                ' Only clouds on a visible layer whose Caricata flag is set are scanned.
                If lw.LayerByIndex(prc.Layer).Visibile And prc.Caricata Then
                    Dim pelem As CubePointCloudBase.PtcPoint
                    Dim ncountp As Int32
                    Dim indp As Int32
                    ncountp = prc.GetNumP - 1
                    For indp = 0 To ncountp
                        ' GetPoint_Base0 fills pelem with the point at the 0-based index. Its plan
                        ' position is then tested against the cursor's pixel position.
                        prc.GetPoint_Base0(indp, pelem)
                        If SiPuntoSel(pelem.coords.x, pelem.coords.y, r2s2d, yp) Then
                            ' A cloud hit counts only when no other candidate exists. The first
                            ' point in pick range is returned at once, with Snap_i set to the
                            ' point's index inside its cloud, and its snap symbol is drawn here.
                            ' If earlier blocks found candidates, the loop still visits every
                            ' point but adds nothing.
                            If cont_ListSnap = 0 Then
                                CSnap.x = pelem.coords.x
                                CSnap.y = pelem.coords.y
                                CSnap.z = pelem.coords.z
                                Snap_i = indp
                                ValTipoSnap = 14
                                mCAD2DWindow.DisegnaSimboloSnap(13, CSnap.x, CSnap.y, Nothing)
                                Exit Sub 'uscita immediata, non si cercano punti piu vicini
                            End If
                        End If
                    Next indp
                End If
            Next indice
        End If

        ' With no candidates, the method leaves CSnap as it was and signals failure through
        ' ValTipoSnap 0.
        If cont_ListSnap = 0 Then
            'ricerca terminata senza trovare risultati
            ValTipoSnap = 0
            Exit Sub
        Else
            'ricerca terminata e cerco fra i risultati quello piu vicino al puntoImpCoord
            If cont_ListSnap = 1 Then
                CSnap = coordListSnap(cont_ListSnap)
                Snap_i = indListSnap(cont_ListSnap)
                ValTipoSnap = tipoElemListSnap(cont_ListSnap)
            ElseIf cont_ListSnap > 1 Then
                CSnap = coordListSnap(1)
                Snap_i = indListSnap(1)
                ValTipoSnap = tipoElemListSnap(1)
                'riferimento
                aCoord = coord(1).x - coordListSnap(1).x
                bCoord = coord(1).y - coordListSnap(1).y
                dist1 = Math.Sqrt(aCoord * aCoord + bCoord * bCoord)
                For indI = 2 To cont_ListSnap
                    aCoord = coord(1).x - coordListSnap(indI).x
                    bCoord = coord(1).y - coordListSnap(indI).y
                    dist2 = Math.Sqrt(aCoord * aCoord + bCoord * bCoord)
                    If dist2 < dist1 Then
                        CSnap = coordListSnap(indI)
                        Snap_i = indListSnap(indI)
                        ValTipoSnap = tipoElemListSnap(indI)
                        dist1 = dist2
                    End If
                Next indI
            End If
        End If

        ' The three arrays are released before returning. The early exits above return without
        ' reaching this point.
        Erase coordListSnap
        Erase indListSnap
        Erase tipoElemListSnap
    End Sub

#End Region

End Class

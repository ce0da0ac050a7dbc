' Selects drawing entities, topographic points and, for certain commands, contours that fall
' inside or cross a rectangle dragged in the 3D view, then draws line-type motifs and copies the
' 3D back buffer to the screen. Selection projects every 3D vertex with the shared
' From3Dto2DX/From3Dto2DY routines, using the view angles and origin held in R2S3D, and compares
' the result with the window corners in CmdExternalData. Results are written straight into the Sel
' flags of the document objects, and a full redraw through rito.RigeneraGrafica follows. The two
' buffer routines read GBuffers.BufferBitmap3D, which must already be drawn for them to show
' anything.
Imports CubeOfficeAppCore
Imports CubeDoc.Types
Imports AppShared

Partial Public Class frm_CAD3D
    Inherits AppSharedCS.STX_ControlBehavior_Form



    ''' <summary>
    ''' Window selection in 3D. An item is selected when every projected vertex lies inside the
    ''' window, or, when Intersez is True, when any tested segment crosses one of the four window
    ''' edges. Items on hidden or locked layers, items already selected and entities whose Tipo is
    ''' zero or less are never touched. Nothing is ever deselected, so repeated calls only add to
    ''' the selection.
    ''' </summary>
    Friend Sub SelezioneConFinestra3D(ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByVal Intersez As Boolean)
        Dim doc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim layers As CubeDoc.CubeLayers = doc.GetLayers()
        Dim PuntiTopo As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo()
        Dim Contorni As CubeDoc.CubeContorni = doc.GetContorni()
        ' CmdIS is read only at the end, to decide whether contours take part in the selection.
        Dim CmdIS = rito.CmdIS
        Dim i, j As Integer
        Dim k As Short
        Dim P1, P2 As co2d
        Dim xc, yc As Double
        Dim sinAO, cosAO, sinAV, cosAV As Double
        Dim vs As Double
        Dim SuA As Double
        Dim cstr1 As Double
        Dim DistanzaCentro As Double
        Dim TrasX As Double
        Dim TrasY As Double
        Dim TrasZ As Double
        Dim puntoTxt As String
        Dim R As Double
        Dim TLim1 As Double, TLim2 As Double


        ' View angles are stored in gradians and converted to radians with PI/200; for example,
        ' AngOriz = 100 gives PI/2, so sinAO = 1 and cosAO = 0.
        sinAO = Math.Sin(R2S3D.AngOriz * Math.PI / 200)
        cosAO = Math.Cos(R2S3D.AngOriz * Math.PI / 200)
        sinAV = Math.Sin(R2S3D.AngVert * Math.PI / 200)
        cosAV = Math.Cos(R2S3D.AngVert * Math.PI / 200)
        Dim l As Integer
        Dim ent As CubeDoc.Types.Disegno
        Dim layer As CubeDoc.Types.Layer

        ' The wait cursor stays on until the redraw at the end has finished.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Entities are indexed from 1 to GetCount.
        For l = 1 To entGrafiche.GetCount
            ent = entGrafiche.EntDisPiantaByIndex(l)
            layer = layers.LayerByIndex(ent.Layer)
            ' Tipo > 0 filters out entity slots whose type is zero or negative; layer visibility
            ' and lock status come from the entity's layer index.
            If layer.Visibile And Not layer.Bloccato And Not ent.Sel And ent.Tipo > 0 Then
                Select Case ent.Tipo
                    Case EntityTypeEnum.Linea, EntityTypeEnum.Quota, EntityTypeEnum.Quota_Altezza, EntityTypeEnum.Quota_Angolare, EntityTypeEnum.Testo, EntityTypeEnum.Leader, EntityTypeEnum.MText, EntityTypeEnum.MTextR
                        For i = 1 To ent.Num
                            ' Each vertex is moved relative to OrigineVista3D before projection,
                            ' so the projected point is in the same 2D system as the click
                            ' corners.
                            P2.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(i).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(i).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(i).z - R2S3D.OrigineVista3D.z)
                            P2.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(i).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(i).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(i).z - R2S3D.OrigineVista3D.z)
                            ' The containment test is inclusive and requires P1Click to hold the
                            ' smaller x and y and P2Click the larger ones; with swapped corners no
                            ' point can pass.
                            If Not (P2.x <= CmdExternalData.P2Click.x And P2.x >= CmdExternalData.P1Click.x And P2.y <= CmdExternalData.P2Click.y And P2.y >= CmdExternalData.P1Click.y) Then
                                ' The first vertex outside the window jumps past the assignment of
                                ' Sel, but execution still reaches the crossing test below.
                                GoTo proxvertice
                            End If
                        Next
                        ent.Sel = True
proxvertice:
                        ' This crossing test also runs for entities already selected by the window
                        ' test; it can only set Sel to True, never clear it.
                        If Intersez Then
                            ' The segments form an open chain from vertex 1 to vertex Num; no
                            ' closing segment from the last vertex back to the first is tested.
                            For i = 1 To ent.Num - 1
                                P1.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(i).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(i).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(i).z - R2S3D.OrigineVista3D.z)
                                P1.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(i).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(i).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(i).z - R2S3D.OrigineVista3D.z)
                                P2.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(i + 1).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(i + 1).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(i + 1).z - R2S3D.OrigineVista3D.z)
                                P2.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(i + 1).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(i + 1).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(i + 1).z - R2S3D.OrigineVista3D.z)
                                ' The four calls test the segment against the left, top, right and
                                ' bottom window edges in turn. xc and yc receive the crossing
                                ' point but are not used afterwards, and the first hit ends the
                                ' loop.
                                If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, xc, yc) Then
                                    ent.Sel = True
                                    Exit For
                                End If
                                If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, xc, yc) Then
                                    ent.Sel = True
                                    Exit For
                                End If
                                If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, xc, yc) Then
                                    ent.Sel = True
                                    Exit For
                                End If
                                If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, xc, yc) Then
                                    ent.Sel = True
                                    Exit For
                                End If
                            Next
                        End If
                    ' Polylines use the same all-vertices window test as lines, but a different
                    ' set of segments for the crossing test.
                    Case EntityTypeEnum.Poliline
                        For i = 1 To ent.Num
                            P2.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(i).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(i).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(i).z - R2S3D.OrigineVista3D.z)
                            P2.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(i).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(i).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(i).z - R2S3D.OrigineVista3D.z)
                            If Not (P2.x <= CmdExternalData.P2Click.x And P2.x >= CmdExternalData.P1Click.x And P2.y <= CmdExternalData.P2Click.y And P2.y >= CmdExternalData.P1Click.y) Then
                                GoTo proxPoliline1
                            End If
                        Next
                        ent.Sel = True
proxPoliline1:
                        If Intersez Then
                            ' Crossing is tested only on the closed triangle of vertices 1, 2 and
                            ' 3 (of 1 and 2 for a two-vertex polyline). k wraps back to 1 so that the
                            ' closing edge is included. The window test above still uses all Num vertices.
                            For i = 1 To Math.Min(3, ent.Num)
                                k = i + 1
                                ' Example: with Num = 5 the edges are 1-2, 2-3 and 3-1; with Num =
                                ' 2 the edges are 1-2 and then 2-1, the same segment twice.
                                If k = Math.Min(3, ent.Num) + 1 Then
                                    k = 1
                                End If
                                P1.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(i).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(i).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(i).z - R2S3D.OrigineVista3D.z)
                                P1.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(i).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(i).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(i).z - R2S3D.OrigineVista3D.z)
                                P2.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(k).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(k).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(k).z - R2S3D.OrigineVista3D.z)
                                P2.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(k).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(k).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(k).z - R2S3D.OrigineVista3D.z)
                                If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, xc, yc) Then
                                    ent.Sel = True
                                    Exit For
                                End If
                                If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, xc, yc) Then
                                    ent.Sel = True
                                    Exit For
                                End If
                                If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, xc, yc) Then
                                    ent.Sel = True
                                    Exit For
                                End If
                                If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, xc, yc) Then
                                    ent.Sel = True
                                    Exit For
                                End If
                            Next
                        End If
                    ' Circles and ellipses are sampled as a circle centred on vertex 1, with
                    ' radius VertexCoords(2).x, at constant z.
                    Case EntityTypeEnum.Circle, EntityTypeEnum.Ellipse
                        ' 201 samples at steps of PI/100 run from 0 to 2*PI, so the first and last
                        ' sample coincide and the whole outline is covered.
                        For i = 0 To 200
                            ' The offset is radius*sin on x and radius*cos on y. For radius 10, i
                            ' = 0 gives the offset (0, 10), and i = 50 (angle PI/2) gives the
                            ' offset (10, 0).
                            P2.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(1).x - R2S3D.OrigineVista3D.x + (ent.VertexCoords(2).x * Math.Sin((Math.PI / 100) * i)), ent.VertexCoords(1).y - R2S3D.OrigineVista3D.y + (ent.VertexCoords(2).x * Math.Cos((Math.PI / 100) * i)), ent.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                            P2.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(1).x - R2S3D.OrigineVista3D.x + (ent.VertexCoords(2).x * Math.Sin((Math.PI / 100) * i)), ent.VertexCoords(1).y - R2S3D.OrigineVista3D.y + (ent.VertexCoords(2).x * Math.Cos((Math.PI / 100) * i)), ent.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                            If Not (P2.x <= CmdExternalData.P2Click.x And P2.x >= CmdExternalData.P1Click.x And P2.y <= CmdExternalData.P2Click.y And P2.y >= CmdExternalData.P1Click.y) Then
                                GoTo proxCerchio
                            End If
                        Next
                        ent.Sel = True
proxCerchio:
                        If Intersez Then
                            ' 200 chords join consecutive samples i and i+1, which closes the
                            ' outline because sample 200 equals sample 0.
                            For i = 0 To 199
                                P1.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(1).x - R2S3D.OrigineVista3D.x + (ent.VertexCoords(2).x * Math.Sin((Math.PI / 100) * i)), ent.VertexCoords(1).y - R2S3D.OrigineVista3D.y + (ent.VertexCoords(2).x * Math.Cos((Math.PI / 100) * i)), ent.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                                P1.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(1).x - R2S3D.OrigineVista3D.x + (ent.VertexCoords(2).x * Math.Sin((Math.PI / 100) * i)), ent.VertexCoords(1).y - R2S3D.OrigineVista3D.y + (ent.VertexCoords(2).x * Math.Cos((Math.PI / 100) * i)), ent.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                                P2.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(1).x - R2S3D.OrigineVista3D.x + (ent.VertexCoords(2).x * Math.Sin((Math.PI / 100) * (i + 1))), ent.VertexCoords(1).y - R2S3D.OrigineVista3D.y + (ent.VertexCoords(2).x * Math.Cos((Math.PI / 100) * (i + 1))), ent.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                                P2.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(1).x - R2S3D.OrigineVista3D.x + (ent.VertexCoords(2).x * Math.Sin((Math.PI / 100) * (i + 1))), ent.VertexCoords(1).y - R2S3D.OrigineVista3D.y + (ent.VertexCoords(2).x * Math.Cos((Math.PI / 100) * (i + 1))), ent.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                                If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, xc, yc) Then
                                    ent.Sel = True
                                    Exit For
                                End If
                                If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, xc, yc) Then
                                    ent.Sel = True
                                    Exit For
                                End If
                                If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, xc, yc) Then
                                    ent.Sel = True
                                    Exit For
                                End If
                                If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, xc, yc) Then
                                    ent.Sel = True
                                    Exit For
                                End If
                            Next
                        End If
                    ' Rectangles and inserts are selected by vertex 1 alone being inside the
                    ' window; they have no crossing test, so Intersez has no effect on them.
                    Case EntityTypeEnum.Rettangolo, EntityTypeEnum.Inserto
                        P2.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(1).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(1).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                        P2.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(1).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(1).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                        If P2.x <= CmdExternalData.P2Click.x And P2.x >= CmdExternalData.P1Click.x And P2.y <= CmdExternalData.P2Click.y And P2.y >= CmdExternalData.P1Click.y Then
                            ent.Sel = True
                        End If
                    ' The window test always uses a fixed nine vertices, whatever the value of
                    ' Num.
                    Case EntityTypeEnum.SuPolilinea
                        For i = 1 To 9
                            P2.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(i).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(i).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(i).z - R2S3D.OrigineVista3D.z)
                            P2.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(i).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(i).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(i).z - R2S3D.OrigineVista3D.z)
                            If Not (P2.x <= CmdExternalData.P2Click.x And P2.x >= CmdExternalData.P1Click.x And P2.y <= CmdExternalData.P2Click.y And P2.y >= CmdExternalData.P1Click.y) Then
                                GoTo proxSpline
                            End If
                        Next
                        ent.Sel = True
proxSpline:
                        If Intersez Then
                            ' i takes the values 1, 3 and 5, so only the segments 1-2, 3-4 and 5-6
                            ' are tested for crossing; segments such as 2-3 are not.
                            For i = 1 To 6 Step 2
                                P1.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(i).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(i).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(i).z - R2S3D.OrigineVista3D.z)
                                P1.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(i).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(i).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(i).z - R2S3D.OrigineVista3D.z)
                                P2.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(i + 1).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(i + 1).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(i + 1).z - R2S3D.OrigineVista3D.z)
                                P2.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ent.VertexCoords(i + 1).x - R2S3D.OrigineVista3D.x, ent.VertexCoords(i + 1).y - R2S3D.OrigineVista3D.y, ent.VertexCoords(i + 1).z - R2S3D.OrigineVista3D.z)
                                If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, xc, yc) Then
                                    ent.Sel = True
                                    Exit For
                                End If
                                If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, xc, yc) Then
                                    ent.Sel = True
                                    Exit For
                                End If
                                If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, xc, yc) Then
                                    ent.Sel = True
                                    Exit For
                                End If
                                If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, xc, yc) Then
                                    ent.Sel = True
                                    Exit For
                                End If
                            Next
                        End If
                End Select
                ' When a selected entity belongs to a block (NumBlocco > 0), rito.SelezionaBlocco
                ' is handed the whole collection so the block's other members can be selected as
                ' well.
                If ent.Sel AndAlso ent.NumBlocco > 0 Then
                    rito.SelezionaBlocco(entGrafiche, ent.NumBlocco)
                End If
            End If
        Next
        Dim pt As CubeDoc.CubePuntoTopo
        ' Topographic points are selected by window containment of their projected position alone;
        ' Intersez plays no part here.
        For l = 1 To PuntiTopo.GetCount
            pt = PuntiTopo.PointByIndex(l)
            layer = layers.LayerByIndex(pt.Layer)
            ' Points whose Nome is empty are skipped, besides the same layer and already-selected
            ' checks used for entities.
            If layer.Visibile And Not layer.Bloccato And Not pt.Sel And pt.Nome <> "" AndAlso pt.Nome <> "" Then
                P2.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, pt.Pos.x - R2S3D.OrigineVista3D.x, pt.Pos.y - R2S3D.OrigineVista3D.y, pt.Pos.z - R2S3D.OrigineVista3D.z)
                P2.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, pt.Pos.x - R2S3D.OrigineVista3D.x, pt.Pos.y - R2S3D.OrigineVista3D.y, pt.Pos.z - R2S3D.OrigineVista3D.z)
                If P2.x <= CmdExternalData.P2Click.x And P2.x >= CmdExternalData.P1Click.x And P2.y <= CmdExternalData.P2Click.y And P2.y >= CmdExternalData.P1Click.y Then
                    pt.Sel = True
                End If
            End If
        Next

        ' Contours are considered only when the current command text in CmdIS.VarCmdP matches one
        ' of three messages loaded through MsgLoader; for any other command they are left
        ' untouched.
        If CmdIS.VarCmdP = MsgLoader.GetMsg(1046) Or CmdIS.VarCmdP = MsgLoader.GetMsg(1043) Or CmdIS.VarCmdP = MsgLoader.GetMsg(1116) Then
            Dim ctr As CubeDoc.Contorno
            For l = 1 To Contorni.GetCount
                ctr = Contorni.ContornoByIndex(l)
                layer = layers.LayerByIndex(ctr.layer)
                If layer.Visibile And Not layer.Bloccato And Not ctr.Sel And ctr.Tipo > 0 Then
                    ' Same rule as for entities: every vertex from 1 to NumV must be inside the
                    ' window, and the first vertex outside skips the assignment.
                    For j = 1 To ctr.NumV
                        P2.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ctr.vertex(j).x - R2S3D.OrigineVista3D.x, ctr.vertex(j).y - R2S3D.OrigineVista3D.y, ctr.vertex(j).z - R2S3D.OrigineVista3D.z)
                        P2.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ctr.vertex(j).x - R2S3D.OrigineVista3D.x, ctr.vertex(j).y - R2S3D.OrigineVista3D.y, ctr.vertex(j).z - R2S3D.OrigineVista3D.z)
                        If Not (P2.x <= CmdExternalData.P2Click.x And P2.x >= CmdExternalData.P1Click.x And P2.y <= CmdExternalData.P2Click.y And P2.y >= CmdExternalData.P1Click.y) Then
                            GoTo proxvertice2
                        End If
                    Next
                    ctr.Sel = True
proxvertice2:
                    If Intersez Then
                        ' Contour segments are tested as an open chain from vertex 1 to NumV,
                        ' without a closing segment.
                        For j = 1 To ctr.NumV - 1
                            P1.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ctr.vertex(j).x - R2S3D.OrigineVista3D.x, ctr.vertex(j).y - R2S3D.OrigineVista3D.y, ctr.vertex(j).z - R2S3D.OrigineVista3D.z)
                            P1.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ctr.vertex(j).x - R2S3D.OrigineVista3D.x, ctr.vertex(j).y - R2S3D.OrigineVista3D.y, ctr.vertex(j).z - R2S3D.OrigineVista3D.z)
                            P2.x = From3Dto2DX(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ctr.vertex(j + 1).x - R2S3D.OrigineVista3D.x, ctr.vertex(j + 1).y - R2S3D.OrigineVista3D.y, ctr.vertex(j + 1).z - R2S3D.OrigineVista3D.z)
                            P2.y = From3Dto2DY(R2S3D.DistPtoVis, sinAO, sinAV, cosAO, cosAV, ctr.vertex(j + 1).x - R2S3D.OrigineVista3D.x, ctr.vertex(j + 1).y - R2S3D.OrigineVista3D.y, ctr.vertex(j + 1).z - R2S3D.OrigineVista3D.z)
                            If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, xc, yc) Then
                                ctr.Sel = True
                                Exit For
                            End If
                            If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P1Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, xc, yc) Then
                                ctr.Sel = True
                                Exit For
                            End If
                            If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, xc, yc) Then
                                ctr.Sel = True
                                Exit For
                            End If
                            If ThpCAD.real_intersection(P1.x, P1.y, P2.x, P2.y, CmdExternalData.P2Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, xc, yc) Then
                                ctr.Sel = True
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
        End If
        ' A single redraw after all Sel flags have been set makes the new selection visible; the
        ' cursor is restored afterwards.
        rito.RigeneraGrafica(False)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Draws one repetition of a line-type pattern at ptoLin. The pattern is rotated by az, scaled
    ''' by ScalaTL and mapped to screen through the 3D real-to-screen conversions, and all segments
    ''' are stroked with Penna in one DrawPath call.
    ''' </summary>
    Public Sub DisegnaMotivoLinea(ByVal ptoLin As co2d, ByVal idLine As Short, ByVal ScalaTL As Single, ByVal az As Double, ByVal gr As ExtendedGraphics, Penna As System.Drawing.Pen, Optional ByVal HFinc As Short = 0)
        Dim xt1 As Single
        Dim yt1 As Single
        Dim xt2 As Single
        Dim yt2 As Single
        Dim punt1 As CubeDoc.Types.co2d
        Dim punt2 As CubeDoc.Types.co2d
        Dim numCoord As Short
        Dim i As Short
        Dim lt As CubeDoc.CubeLineTable = var_global.getActiveDocument().GetLineTable()
        Dim m As New Drawing2D.GraphicsPath

        ' az is passed through ThpCAD.AzimutToDirez before the sines and cosines below are taken
        ' from it.
        ThpCAD.AzimutToDirez(az)

        Dim tipoLinea As TipoLinea = lt.LineTypeByIndex(idLine)
        ' nc is the highest index of the pattern array; values are read four at a time as x1, y1,
        ' x2, y2 of one segment, so the array length must be a multiple of four or Pattern(i + 3)
        ' runs past the end.
        Dim nc As Short = tipoLinea.Pattern.GetUpperBound(0)

        i = 0
        ' Example: a pattern of 8 values gives nc = 7, so i takes 0 and 4, two segments are drawn,
        ' and the loop stops when i reaches 8.
        While (i <= nc)
            ' Pattern coordinates are rotated as x' = px*cos(az) + py*sin(az) and y' = -px*sin(az)
            ' + py*cos(az), then scaled; with az = 0 this reduces to ptoLin + (px, py)*ScalaTL.
            xt1 = R2S3D.RealToScreenX3D(ptoLin.x + (tipoLinea.Pattern(i) * Math.Cos(az) * ScalaTL) + (tipoLinea.Pattern(i + 1) * Math.Sin(az) * ScalaTL))
            yt1 = R2S3D.RealToScreenY3D(ptoLin.y - (tipoLinea.Pattern(i) * Math.Sin(az) * ScalaTL) + (tipoLinea.Pattern(i + 1) * Math.Cos(az) * ScalaTL))
            xt2 = R2S3D.RealToScreenX3D(ptoLin.x + (tipoLinea.Pattern(i + 2) * Math.Cos(az) * ScalaTL) + (tipoLinea.Pattern(i + 3) * Math.Sin(az) * ScalaTL))
            yt2 = R2S3D.RealToScreenY3D(ptoLin.y - (tipoLinea.Pattern(i + 2) * Math.Sin(az) * ScalaTL) + (tipoLinea.Pattern(i + 3) * Math.Cos(az) * ScalaTL))

            m.AddLine(xt1, yt1, xt2, yt2)
            ' Closing the figure after each segment starts a new figure, so consecutive pattern
            ' segments are not joined into one polyline.
            m.CloseFigure()
            i = i + 4
        End While
        ' The path is drawn once with the caller's pen and then disposed; the pen and the graphics
        ' object stay owned by the caller.
        gr.DrawPath(Penna, m)
        m.Dispose()
    End Sub

    ''' <summary>
    ''' Copies the 3D back buffer onto the PicCAD3D surface at its top-left corner, and does nothing
    ''' if the buffer bitmap has not been created yet. The temporary Graphics object is released by
    ''' the Using block.
    ''' </summary>
    Friend Sub UpgradeWindowsBitmap()
        If Not IsNothing(GBuffers.BufferBitmap3D) Then
            Using g As System.Drawing.Graphics = PicCAD3D.CreateGraphics()
                g.DrawImage(GBuffers.BufferBitmap3D, 0, 0)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Copies the 3D back buffer into GBuffers.BufferGraphicTemp. Any exception, including one
    ''' raised because a buffer does not exist yet, is swallowed and reported to the caller as False
    ''' instead of being thrown.
    ''' </summary>
    Friend Function RefreshScreen() As Boolean
        Try
            GBuffers.BufferGraphicTemp.DrawImage(GBuffers.BufferBitmap3D, 0, 0)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class

' Builds a triangulated surface inside a closed polyline the user picks, or hands a picked contour
' to CalcDTM.TriangolaPuntiInContorno. For a polyline, TriangolaPunti gathers several kinds of
' input into parallel 1-based coordinate and name arrays: the boundary vertices, the topographic
' points inside it, qualifying contours and inner polylines. It also builds an index list pq,
' whose runs are measured by i_estremeTin and i_istremeTin. ClassTri.TriangolaPunti turns these
' into flat triangle vertex arrays, and each triple becomes a 3D surface entity after an undo
' record is written. TrovaPuntoSuPolilinea names boundary vertices after coinciding topographic
' points, and ProgBarTri relays progress events from the live PerformTri instance to the form's
' progress bar.
Option Strict Off
Option Explicit On

Imports CubeOfficeAppCore.AppWindowIDs
Imports AppShared
Imports CubeDoc
Imports CubeOfficeAppCore.CmdInputState
Imports AppSharedCS
Imports CmdExternalData = CubeOffice.CmdExternalData
Imports CubeOfficeAppCore.Types
Imports CubeOfficeAppCore

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

#Region "Comando TRIANGOLA"
#End Region

    ''' <summary>
    ''' Runs only when CmdIS.VarCmdS is 1; in any other state it does nothing. A click on a contour
    ''' delegates the whole job. A click on a polyline must pass three checks (polyline type, Flags
    ''' 1, at least 3 vertices) before any array is built, and each failure shows a warning and ends
    ''' the command. Each of the three build stages sits in its own Try, so an exception reports
    ''' that stage's own message and exits before triangulation.
    ''' </summary>
    Friend Sub TriangolaPunti(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        ' Captured before any change, so the undo record written after a successful triangulation
        ' can store which window the new entities belong to.
        Dim ActiveWin As AppWindowIDs.ActiveWindowEnum = getActiveWindow()

        Dim inputCP As CubeDoc.Types.co3d
        Dim ok_select As Short
        Dim IdxE As Integer
        Dim cont_select As Integer

        Dim doc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim layers As CubeDoc.CubeLayers = doc.GetLayers()
        Dim puntitopo As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo()
        Dim contorni As CubeDoc.CubeContorni = doc.GetContorni()

        Dim i As Integer, j As Integer, k As Integer
        ' Vert holds the 2D boundary used for every PtoInside test below. It is filled once and
        ' never extended, and NumVerticiContorno is its vertex count.
        Dim Vert() As CubeDoc.Types.co2d
        ' PijXTin, PijYTin, PijZTin and StriPTin are parallel and 1-based: index k is one input
        ' point with its name, and slot 0 is unused. Points added by the final PUNTO stage get
        ' coordinates only, so StriPTin can end up shorter than the coordinate arrays.
        Dim PijXTin() As Double
        Dim PijYTin() As Double
        Dim PijZTin() As Double
        Dim StriPTin() As String
        Dim idx As Integer, idx_max As Integer
        Dim StriEstreme() As String
        Dim cont_istreme As Integer, cont_str As Integer
        ' i_estremeTin and i_istremeTin hold, from index 1, the length of each run appended to pq,
        ' in the order the runs were appended, so pq can be cut back into separate chains.
        Dim i_istremeTin() As Integer
        Dim i_estremeTin() As Integer
        Dim cont_estremeTin As Integer
        ' pq lists, in order, indices into the Pij arrays: first the boundary ring, then one run
        ' per accepted contour or inner polyline. idx tracks the last used slot of pq and idx_max
        ' the last used point index.
        Dim pq() As Integer
        Dim cont_tr As Integer
        Dim NumVerticiContorno As Integer

        If CmdIS.VarCmdS = 1 Then
            ' *-*-* primo punto di input *-*-*
            If SelezionaSingoloContorno(StriCmd, ok_select, cont_select, IdxE, inputCP) Then
                ' The picked point is kept in CmdExternalData for use outside this method.
                CmdExternalData.P1Click = inputCP
                If cont_select > 0 Then
                    ' A click on an existing contour needs none of the collection below; the
                    ' contour index is handed over as it is.
                    CubeOfficeAppCore.CalcDTM.TriangolaPuntiInContorno(cont_select, Nothing)
                    Exit Sub
                Else
                    ' * se il click non è su un contorno, potrebbe essere su un profilo *
                    SelezionaSingolaEntCAD(entGrafiche, StriCmd, ok_select, cont_select, IdxE, inputCP)
                    ' cont_select is reused here, now as an index into entGrafiche rather than
                    ' into contorni.
                    If cont_select > 0 Then
                        Dim EGraf As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(cont_select)
                        If EGraf.Tipo <> CubeDoc.Types.EntityTypeEnum.CUBE_POLILINEA Then
                            MessageBox.Show(CubeOfficeAppCore.MsgLoaderImp.GetMsg(1677), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        Else
                            ' Only polylines whose Flags are 1 are accepted as the boundary. The
                            ' same flag later separates the inner polylines that get a closing pq
                            ' entry (1) from those that do not (0).
                            If EGraf.Flags <> 1 Then
                                MessageBox.Show(CubeOfficeAppCore.MsgLoaderImp.GetMsg(1868), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Exit Sub
                            End If
                            If EGraf.Num < 3 Then
                                MessageBox.Show(CubeOfficeAppCore.MsgLoaderImp.GetMsg(1687), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Exit Sub
                            End If

                            Try

                                ' *-*-* punti in tin iniziali sono quelli del poligono *-*-*
                                idx = EGraf.Num - 1
                                ' Only vertices 1 to Num-1 are copied, so vertex Num is left out
                                ' of the boundary. Example: Num 5 gives boundary points 1 to 4,
                                ' pq(1..4) = 1..4, and idx = idx_max = 4.
                                idx_max = EGraf.Num - 1

                                ReDim Vert(idx_max)

                                ' Sized for the worst case, where every topographic point falls
                                ' inside; trimmed after the scan.
                                ReDim PijXTin(puntitopo.GetCount() + idx_max)
                                ReDim PijYTin(puntitopo.GetCount() + idx_max)
                                ReDim PijZTin(puntitopo.GetCount() + idx_max)
                                ReDim StriPTin(puntitopo.GetCount() + idx_max)

                                ReDim pq(idx)
                                For i = 1 To idx_max
                                    Vert(i).x = EGraf.VertexCoords(i).x
                                    Vert(i).y = EGraf.VertexCoords(i).y

                                    PijXTin(i) = EGraf.VertexCoords(i).x
                                    PijYTin(i) = EGraf.VertexCoords(i).y
                                    PijZTin(i) = EGraf.VertexCoords(i).z
                                    pq(i) = i
                                    ' Gives each boundary vertex a name, so contour point lists,
                                    ' which refer to points by name, can be matched against
                                    ' boundary vertices in the pq lookups below.
                                    TrovaPuntoSuPolilinea(i, EGraf.VertexCoords(i), StriPTin(i))
                                Next
                                ' Fixed here: later stages append points, but the boundary count
                                ' passed to PtoInside and to ClassTri stays this value.
                                NumVerticiContorno = idx_max

                                For i = 1 To puntitopo.GetCount()
                                    ' An accepted topographic point must be undeleted, on a
                                    ' visible layer and named, and PtoInside must return 4 for it
                                    ' against the boundary. Its name is kept so contour lists can
                                    ' refer to it.
                                    If Not puntitopo.PointByIndex(i).IsDeleted AndAlso layers.LayerByIndex(puntitopo.PointByIndex(i).Layer).Visibile And puntitopo.PointByIndex(i).Nome <> "" Then
                                        If CubeGeomUtils.PtoInside(Vert, NumVerticiContorno, puntitopo.PointByIndex(i).Pos.x, puntitopo.PointByIndex(i).Pos.y, var_global.Teta, False) = 4 Then
                                            idx_max = idx_max + 1
                                            StriPTin(idx_max) = puntitopo.PointByIndex(i).Nome
                                            PijXTin(idx_max) = puntitopo.PointByIndex(i).Pos.x
                                            PijYTin(idx_max) = puntitopo.PointByIndex(i).Pos.y
                                            PijZTin(idx_max) = puntitopo.PointByIndex(i).Pos.z
                                        End If
                                    End If
                                Next
                                ' Drops the spare slots, so the upper bound equals idx_max.
                                ReDim Preserve PijXTin(idx_max)
                                ReDim Preserve PijYTin(idx_max)
                                ReDim Preserve PijZTin(idx_max)
                                ReDim Preserve StriPTin(idx_max)

                                ' Stored so both polyline scans below can skip the boundary
                                ' polyline itself by its entity index.
                                CmdExternalData.LocalVarInteger(0) = cont_select ' *-*-* variabile che contiene l'indice del contorno sul cui bordo è stato fatto il primo click *-*-*

                                ' poichè qualunque punto è già stato considerato punto interno non deve più essere considerato nelle fasi successive

                                cont_select = 0

                            Catch ex As Exception
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(CubeOfficeAppCore.MsgLoaderImp.GetMsg(1959) & vbCrLf & ex.Message, MsgLoaderImp.GetMsg(460), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            End Try
                            Try

                                ' anzitutto cerco punti interni ai contorni puntuali (quota a prop. inver di curve) da poter associare ai contorni poligonali
                                ' per essere inseriti nelle stringhe da passare alla triangolazione
                                cont_estremeTin = 0
                                ' One slot more than the contour count is enough, because each
                                ' contour adds at most one run.
                                ReDim i_estremeTin(contorni.GetCount() + 1)

                                For i = 1 To contorni.GetCount()
                                    If i <> cont_select Then
                                        Dim cont As CubeDoc.Contorno = contorni.ContornoByIndex(i)
                                        If layers.LayerByIndex(cont.layer).Visibile Then
                                            Dim GenOK As Boolean = False
                                            ' In this stage, contours whose Tipo is 11 qualify;
                                            ' Tipo 10 contours are taken in the third stage.
                                            If cont.Tipo = 11 Then
                                                GenOK = True
                                            End If
                                            If cont.Tipo <> 11 Then
                                                For k = 1 To cont_str
                                                    If cont.Nome = StriEstreme(k - 1) Then
                                                        GenOK = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            If GenOK Then
                                                ' StriPunti is a "|"-separated list of point names.
                                                ' cont_punti is the splitter count minus one, and a
                                                ' contour needs at least 2 to form a chain.
                                                Dim contSplitter As New StringSplitter("|", cont.StriPunti)
                                                Dim cont_punti As Integer = contSplitter.count - 1
                                                If cont_punti >= 2 Then
                                                    ' ContornoValidoTri receives the names gathered so
                                                    ' far and decides whether the contour takes part. A
                                                    ' rejected contour adds nothing to pq or
                                                    ' i_estremeTin.
                                                    If CubeOfficeAppCore.CalcDTM.ContornoValidoTri(contSplitter, StriPTin, idx_max, cont_punti - 1) Then
                                                        cont_estremeTin = cont_estremeTin + 1
                                                        i_estremeTin(cont_estremeTin) = cont_punti
                                                        ' pq grows by cont_punti, and each new slot receives
                                                        ' the first point index whose name equals
                                                        ' StringUtils.StrEstr(j). A name with no match
                                                        ' leaves its slot at 0.
                                                        ReDim Preserve pq(idx + cont_punti)
                                                        For j = 0 To cont_punti - 1
                                                            For k = 1 To idx_max
                                                                If StriPTin(k) = StringUtils.StrEstr(j) Then
                                                                    pq(idx + j + 1) = k
                                                                    Exit For
                                                                End If
                                                            Next
                                                        Next
                                                        idx = idx + cont_punti
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                                ReDim Preserve i_estremeTin(cont_estremeTin)
                                ' Resynchronises idx with pq's real upper bound before polylines
                                ' are appended.
                                idx = pq.GetUpperBound(0)

                                For i = 1 To entGrafiche.GetCount()
                                    Dim Ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                                    Dim layer As CubeDoc.Types.Layer = layers.LayerByIndex(Ent.Layer)
                                    ' Candidate inner polylines are all visible polylines except
                                    ' the boundary one.
                                    If (i <> CmdExternalData.LocalVarInteger(0) And Ent.Tipo = CubeDoc.Types.EntityTypeEnum.CUBE_POLILINEA And layer.Visibile) Then
                                        ' vedi Contorni.Insert nella parte in cui decide di che tipo è il contorno che viene inserito
                                        Dim found As Boolean = True
                                        ' A polyline is kept only if every one of its vertices
                                        ' tests INSIDE the boundary; any other result for a single
                                        ' vertex drops the whole polyline.
                                        For j = 1 To Ent.Num
                                            If CubeGeomUtils.PtoInside(Vert, NumVerticiContorno, Ent.VertexCoords(j).x, Ent.VertexCoords(j).y, var_global.Teta, False) <> CubeGeomUtils.OUTTEST.INSIDE Then
                                                found = False
                                                Exit For
                                            End If
                                        Next
                                        If found Then
                                            ' Closed inner polylines add Num-1 new points and Num
                                            ' pq entries, the last pointing back to the first new
                                            ' point to close the ring. Example: idx_max 10, idx 7
                                            ' and Num 5 add points 11 to 14, with pq(8..11) =
                                            ' 11..14 and pq(12) = 11. Afterwards idx_max is 14,
                                            ' idx is 12, and the stored run length is 5.
                                            If Ent.Flags = 1 Then
                                                ReDim Preserve PijXTin(idx_max + Ent.Num - 1)
                                                ReDim Preserve PijYTin(idx_max + Ent.Num - 1)
                                                ReDim Preserve PijZTin(idx_max + Ent.Num - 1)
                                                ReDim Preserve StriPTin(idx_max + Ent.Num - 1)
                                                ReDim Preserve pq(idx + Ent.Num)
                                                For j = 1 To Ent.Num - 1
                                                    ' These vertices get a generated name, "~" followed
                                                    ' by the entity index and vertex number, rather than
                                                    ' a lookup among topographic points.
                                                    StriPTin(idx_max + j) = "~" & i.ToString.Trim & j.ToString.Trim
                                                    PijXTin(idx_max + j) = Ent.VertexCoords(j).x
                                                    PijYTin(idx_max + j) = Ent.VertexCoords(j).y
                                                    PijZTin(idx_max + j) = Ent.VertexCoords(j).z
                                                    pq(idx + j) = idx_max + j
                                                Next
                                                pq(idx + Ent.Num) = idx_max + 1
                                                idx_max = idx_max + Ent.Num - 1
                                                idx = idx + Ent.Num

                                                cont_estremeTin = cont_estremeTin + 1
                                                ' The array was trimmed to cont_estremeTin above, so
                                                ' each new run grows it by exactly one slot.
                                                ReDim Preserve i_estremeTin(cont_estremeTin)
                                                i_estremeTin(cont_estremeTin) = Ent.Num
                                            End If
                                        End If
                                    End If
                                Next i
                            Catch ex As Exception
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(CubeOfficeAppCore.MsgLoaderImp.GetMsg(1960) & vbCrLf & ex.Message, MsgLoaderImp.GetMsg(460), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            End Try

                            Try

                                cont_istreme = 0
                                ' Same layout as i_estremeTin, here for runs taken from Tipo 10
                                ' contours and open polylines.
                                ReDim i_istremeTin(contorni.GetCount() + 1)

                                For i = 1 To contorni.GetCount()
                                    If i <> cont_select Then
                                        Dim cont As CubeDoc.Contorno = contorni.ContornoByIndex(i)
                                        If layers.LayerByIndex(cont.layer).Visibile Then
                                            If cont.Tipo = 10 Then
                                                Dim contSplitter As New StringSplitter("|", cont.StriPunti)
                                                Dim cont_punti As Integer = contSplitter.count - 1
                                                If cont_punti >= 2 Then
                                                    If CubeOfficeAppCore.CalcDTM.ContornoValidoTri(contSplitter, StriPTin, idx_max, cont_punti - 1) Then
                                                        cont_istreme = cont_istreme + 1
                                                        i_istremeTin(cont_istreme) = cont_punti
                                                        ReDim Preserve pq(idx + cont_punti)
                                                        For j = 0 To cont_punti - 1
                                                            For k = 1 To idx_max
                                                                If StriPTin(k) = StringUtils.StrEstr(j) Then
                                                                    pq(idx + j + 1) = k
                                                                    Exit For
                                                                End If
                                                            Next
                                                        Next
                                                        idx = idx + cont_punti
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                                ReDim Preserve i_istremeTin(cont_istreme)
                                ' This already equals cont_istreme; taking it from the array bound
                                ' keeps later increments in step with the trimmed size.
                                cont_istreme = i_istremeTin.GetUpperBound(0)
                                idx = pq.GetUpperBound(0)

                                For i = 1 To entGrafiche.GetCount()
                                    Dim Ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                                    Dim layer As CubeDoc.Types.Layer = layers.LayerByIndex(Ent.Layer)
                                    If (i <> CmdExternalData.LocalVarInteger(0) And Ent.Tipo = CubeDoc.Types.EntityTypeEnum.CUBE_POLILINEA And layer.Visibile) Then
                                        ' vedi Contorni.Insert nella parte in cui decide di che tipo è il contorno che viene inserito
                                        Dim found As Boolean = True
                                        For j = 1 To Ent.Num
                                            If CubeGeomUtils.PtoInside(Vert, NumVerticiContorno, Ent.VertexCoords(j).x, Ent.VertexCoords(j).y, var_global.Teta, False) <> CubeGeomUtils.OUTTEST.INSIDE Then
                                                found = False
                                                Exit For
                                            End If
                                        Next
                                        If found Then
                                            ' Open polylines (Flags 0) add all Num vertices and
                                            ' exactly Num pq entries, with no closing entry.
                                            ' Example: idx_max 14, idx 12 and Num 3 add points 15
                                            ' to 17 and pq(13..15) = 15..17.
                                            If Ent.Flags = 0 Then
                                                ReDim Preserve PijXTin(idx_max + Ent.Num)
                                                ReDim Preserve PijYTin(idx_max + Ent.Num)
                                                ReDim Preserve PijZTin(idx_max + Ent.Num)
                                                ReDim Preserve StriPTin(idx_max + Ent.Num)
                                                ReDim Preserve pq(idx + Ent.Num)
                                                For j = 1 To Ent.Num
                                                    StriPTin(idx_max + j) = "~" & i.ToString.Trim & j.ToString.Trim
                                                    PijXTin(idx_max + j) = Ent.VertexCoords(j).x
                                                    PijYTin(idx_max + j) = Ent.VertexCoords(j).y
                                                    PijZTin(idx_max + j) = Ent.VertexCoords(j).z
                                                    pq(idx + j) = idx_max + j
                                                Next
                                                idx_max = idx_max + Ent.Num
                                                idx = idx + Ent.Num

                                                cont_istreme = cont_istreme + 1
                                                ReDim Preserve i_istremeTin(cont_istreme)
                                                i_istremeTin(cont_istreme) = Ent.Num
                                            End If
                                        End If
                                    End If
                                Next i
                                ' *-*-* ora devo continuare a prendere le sole entità PUNTO *-*-*
                                cont_tr = entGrafiche.GetCount()
                                ' Grown by the full entity count, as an upper bound for PUNTO
                                ' entities; trimmed after the loop.
                                ReDim Preserve PijXTin(idx_max + cont_tr)
                                ReDim Preserve PijYTin(idx_max + cont_tr)
                                ReDim Preserve PijZTin(idx_max + cont_tr)
                                For i = 1 To cont_tr
                                    Dim EntTr As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                                    Dim layer As CubeDoc.Types.Layer = layers.LayerByIndex(EntTr.Layer)
                                    If (EntTr.Tipo = CubeDoc.Types.EntityTypeEnum.CUBE_PUNTO) And layer.Visibile Then
                                        ' Only the first vertex of a PUNTO entity is tested and
                                        ' stored. These points get no name, are appended after
                                        ' every named point and are referenced by no pq run.
                                        If CubeGeomUtils.PtoInside(Vert, NumVerticiContorno, EntTr.VertexCoords(1).x, EntTr.VertexCoords(1).y, var_global.Teta, False) = 4 Then
                                            idx_max = idx_max + 1
                                            PijXTin(idx_max) = EntTr.VertexCoords(1).x
                                            PijYTin(idx_max) = EntTr.VertexCoords(1).y
                                            PijZTin(idx_max) = EntTr.VertexCoords(1).z
                                        End If
                                    End If
                                Next
                                ReDim Preserve PijXTin(idx_max)
                                ReDim Preserve PijYTin(idx_max)
                                ReDim Preserve PijZTin(idx_max)
                            Catch ex As Exception
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(CubeOfficeAppCore.MsgLoaderImp.GetMsg(1961) & vbCrLf & ex.Message, MsgLoaderImp.GetMsg(460), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            End Try

                            ' The wait cursor is set only now, after all input has been gathered.
                            Cursor.Current = Cursors.WaitCursor

                            ' PerformTri is the instance whose ProgBar event ProgBarTri handles,
                            ' so it must be assigned before the call for progress to reach the
                            ' bar.
                            PerformTri = New ClassTri
                            ProgBar.Value = 0
                            ProgBar.Visible = True

                            Dim TinX() As Double, TinY() As Double, TinZ() As Double

                            ' These start at upper bound 0 and are filled by reference, three
                            ' consecutive entries per triangle.
                            ReDim TinX(0)
                            ReDim TinY(0)
                            ReDim TinZ(0)

                            ' ErroreTri is cleared before the call, so a true value afterwards
                            ' comes from this run and triggers showing this log file.
                            PerformTri.FileLog = mStrTempFolder & "trilog.dat"
                            PerformTri.ErroreTri = False

                            ' Entities are created only when this returns True; on False the
                            ' method just hides the progress bar and releases its arrays.
                            If PerformTri.TriangolaPunti(PijXTin, PijYTin, PijZTin, pq, NumVerticiContorno, i_estremeTin, i_istremeTin, TinX, TinY, TinZ, 0) Then
                                Dim numEntCAD As Integer = entGrafiche.GetCount

                                ' The undo record is written before any triangle is added. It
                                ' stores the create-drawing undo id, the active window and the
                                ' entity count taken at that moment, then closes the undo stream.
                                CubeOfficeAppCore.var_global.ReindirFileUndo()
                                CubeOfficeAppCore.var_global.MemUndo.Write(CType(CubeOfficeAppCore.UndoIds.UndoCreaNuovoDisegno, Short))
                                CubeOfficeAppCore.var_global.MemUndo.Write(CType(ActiveWin, Short))
                                CubeOfficeAppCore.var_global.MemUndo.Write(numEntCAD)
                                CubeOfficeAppCore.var_global.MemUndo.Close()
                                ' Triangle c uses entries 3c-2, 3c-1 and 3c, with slot 0 unused.
                                ' Example: an upper bound of 6 gives 2 triangles, built from
                                ' entries 1 to 3 and 4 to 6.
                                For cont_tr = 1 To CInt(TinX.GetUpperBound(0) / 3)
                                    Dim EntTr As CubeDoc.Types.Disegno = entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.CUBE_SUPERFICIE3D)
                                    ' Each triangle becomes a 3D surface entity with three
                                    ' vertices, drawn with the current ImpostDis colour, line type
                                    ' and thickness.
                                    EntTr.SetVertexCount(3, True)
                                    EntTr.Colore = var_global.ImpostDis(1)
                                    EntTr.TipoLin = var_global.ImpostDis(2)
                                    EntTr.Spessore = var_global.ImpostDis(3)
                                    EntTr.SetVertexCoords(1, TinX(cont_tr * 3 - 2), TinY(cont_tr * 3 - 2), TinZ(cont_tr * 3 - 2))
                                    EntTr.SetVertexCoords(2, TinX(cont_tr * 3 - 1), TinY(cont_tr * 3 - 1), TinZ(cont_tr * 3 - 1))
                                    EntTr.SetVertexCoords(3, TinX(cont_tr * 3), TinY(cont_tr * 3), TinZ(cont_tr * 3))
                                Next

                                ' Redraws once after all triangles are added, not once per entity.
                                RigeneraGrafica(False)

                                Cursor.Current = Cursors.Default

                                ' The log is opened non-modally, so the drawing stays usable while
                                ' it is read. Nothing is shown if the file does not exist.
                                If PerformTri.ErroreTri Then
                                    If System.IO.File.Exists(mStrTempFolder & "trilog.dat") Then
                                        Using editor As New ThEditor.ShowEditor
                                            Dim params As New ThEditor.ShowEditor.VisualizzaEditorParams
                                            params.Filename = mStrTempFolder & "trilog.dat"
                                            params.Tipo = 1
                                            params.NotModal = True
                                            params.LanguageID = LanguageSettings.GetActiveLanguageID
                                            editor.VisualizzaEditor(params)
                                        End Using
                                    End If
                                End If
                            End If

                            ' Reached after either result of the triangulation call, so the bar is
                            ' hidden at the end in both cases.
                            ProgBar.Value = 0
                            ProgBar.Visible = False

                            ' Releases the large arrays and the ClassTri instance; once PerformTri
                            ' is Nothing, ProgBarTri receives no more events.
                            TinX = Nothing
                            TinY = Nothing
                            TinZ = Nothing
                            i_estremeTin = Nothing
                            StriPTin = Nothing
                            pq = Nothing
                            i_istremeTin = Nothing
                            Vert = Nothing
                            PerformTri = Nothing
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns in NomePto the name of the first undeleted, visible topographic point lying within
    ''' Teta of Pos in both x and y. The comparisons are strict, so the tolerance is a square, and z
    ''' is ignored.
    ''' </summary>
    Private Sub TrovaPuntoSuPolilinea(ByVal idxPoli As Integer, ByVal Pos As CubeDoc.Types.co3d, ByRef NomePto As String)
        Dim doc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim layers As CubeDoc.CubeLayers = doc.GetLayers()
        Dim puntitopo As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo()

        For i As Integer = 1 To puntitopo.GetCount()
            Dim pt As CubeDoc.CubePuntoTopo = puntitopo.PointByIndex(i)

            If Not pt.IsDeleted AndAlso layers.LayerByIndex(pt.Layer).Visibile Then
                If Math.Abs(Pos.x - pt.Pos.x) < var_global.Teta And Math.Abs(Pos.y - pt.Pos.y) < var_global.Teta Then
                    NomePto = pt.Nome
                    Exit Sub
                End If
            End If
        Next
        ' Reached only when no point matched, so every boundary vertex still gets a name string,
        ' for example "~3" for the third vertex.
        NomePto = "~" & idxPoli.ToString.Trim
    End Sub

    ''' <summary>
    ''' Handles the ProgBar event raised by the current PerformTri and copies its value straight to
    ''' the form's progress bar, so the value must lie within the bar's range.
    ''' </summary>
    Private Sub ProgBarTri(ByVal BarValue As Short) Handles PerformTri.ProgBar
        ProgBar.Value = BarValue
    End Sub
End Class

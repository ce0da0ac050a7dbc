' Handles mouse clicks in the plan view. A click either moves a grip that is already active, or
' selects or deselects the object under the cursor. Topographic points are tried first, then
' drawing entities (found by SelezioneCAD), then contours; a click that hits none of them starts a
' window selection. Selection state and the active grip are shared across clicks through
' rito.TipoGrips, rito.MemIdSel and rito.MemIdSub_i. A first click on an already selected object
' picks one of its grips, and the next click moves that grip. Small helpers draw a cursor cross,
' copy the plan bitmap into the temporary buffer, and redraw one entity into a buffer.
Imports CubeOfficeAppCore.ThpCAD
Imports CubeOfficeAppCore.GrafPianta
Imports System.Math
Imports CubeOfficeAppCore
Imports CubeDoc.Types
Imports CubeDoc
Imports CubeCustomComponents
Imports CubeOfficeAppCore.AppWindowIDs

Partial Public Class frm_CAD2D
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Called for a click in the drawing area. While a grip is active (TipoGrips &gt; 0) the click
    ''' becomes the grip's new position. Otherwise the click toggles the selection of whatever is
    ''' under the cursor. Shift held means deselect. Only paths that do not leave early reach the
    ''' line that marks the document as unsaved.
    ''' </summary>
    Private Sub GestioneGrips(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Filled by reference by the search routines: Snap_i is the 1-based index of the object
        ' hit, or 0 for no hit. Snap_Sub_i is the vertex or segment index inside that object.
        Dim Snap_i As Integer, Snap_Sub_i As Integer

        Dim aw = rito.getActiveWindow()
        Dim tDwg As CubeDocument = getActiveDocument()
        Dim Layer = tDwg.GetLayers()
        Dim PtTopo = tDwg.GetPuntiTopo()
        Dim EntPianta = tDwg.GetEntDisPianta()
        Dim Cont = tDwg.GetContorni()
        Dim coord As New co3d

        ' The click position is turned from pixels into drawing units, and the current working
        ' elevation is used as Z.
        coord.x = R2S2D.ScreenToRealX(e.X)
        coord.y = R2S2D.ScreenToRealY(e.Y)
        coord.z = rito.Elevazione

        ' Nothing happens unless the plan window is the active one.
        If aw = ActiveWindowEnum.WinPianta Then

            ' Builds the target as the text "x,y". Any comma in each number is turned into a dot
            ' first, so a comma decimal separator cannot be confused with the separator between
            ' the two values. For example, 12,5 and 3,25 become "12.5,3.25".
            Dim NewPt As String = coord.x.ToString.Replace(",", ".") & "," & coord.y.ToString.Replace(",", ".")

            ' Grip codes 1 to 100 belong to drawing entities, and rito.MemIdSel holds the entity
            ' index stored on the earlier click. Codes above 100 belong to topographic points, and
            ' the same field then holds the point index.
            If rito.TipoGrips > 0 And rito.TipoGrips <= 100 Then
                rito.ModificaByGrips(NewPt, rito.MemIdSel, False)
            ElseIf rito.TipoGrips > 100 Then
                Dim PT = PtTopo.PointByIndex(rito.MemIdSel)

                ModificaByGripsPuntoTopo(NewPt, PT, False)

            Else

#Region " Punti topo "

                ' Topographic points take priority: if one is hit, drawing entities and contours
                ' are not searched on this click.
                RicercaPuntiTopo2D(e.X, e.Y, Snap_i)

                If Snap_i > 0 Then
                    Dim nPT As CubePuntoTopo = PtTopo.PointByIndex(Snap_i)
                    ' Without Shift, a click on an unselected point selects it, and a click on a
                    ' selected point looks for one of its grips.
                    If Not rito.ShiftPress Then
                        If nPT.Sel Then
                            ' Grips are only searched when no grip is already active.
                            If rito.TipoGrips = 0 Then


                                ' Ricerca dei punti notevoli attivi
                                CercaPuntiNotevoliPuntiTopo(Snap_i, P1Click.x, P1Click.y, P1Click.z, rito.TipoGrips, e.X, e.Y, rito.PtModoRil)

                                ' A nonzero TipoGrips after the search means a grip was hit. The
                                ' point index is stored so the next click goes through the
                                ' grip-moving branch above.
                                If rito.TipoGrips > 0 Then
                                    rito.MemIdSel = Snap_i
                                End If

                            End If
                            ' Leaving here skips setting the unsaved flag, because selecting a
                            ' grip does not change the drawing.
                            Exit Sub
                        Else
                            nPT.Sel = True

                            rito.EvidenziaPuntoTopo(Snap_i)

                            ' The point's grips are drawn only when no command is waiting for
                            ' input, so grip markers do not clutter an active command.
                            If rito.CmdIS.VarCmdP = "" Then
                                PuntiNotevoliPuntoTopo(Snap_i, GBuffers.BufferGraphicPianta)
                            End If



                            If rito.CmdIS.VarCmdP = "" Then
                                ' The same grips are also drawn in the 3D window if it is open.
                                If Not IsNothing(rito.mCAD3DWindow) Then

                                    rito.mCAD3DWindow.PuntiNotevoliPuntoTopo3D(Snap_i, rito.mCAD3DWindow.GBuffers.BufferGraphic3D)

                                    ' The 3D back buffer is copied onto the 3D picture box at
                                    ' once, so the grips show up without waiting for a full
                                    ' repaint.
                                    If Not IsNothing(rito.mCAD3DWindow.GBuffers.BufferBitmap3D) Then
                                        Using g3D As System.Drawing.Graphics = rito.mCAD3DWindow.PicCAD3D.CreateGraphics()
                                            g3D.DrawImage(rito.mCAD3DWindow.GBuffers.BufferBitmap3D, 0, 0)
                                        End Using

                                    End If

                                End If
                            End If

                        End If
                    Else
                        ' A Shift-click deselects the point, cancels any pending grip and redraws
                        ' everything, which removes the highlight.
                        nPT.Sel = False
                        rito.TipoGrips = 0
                        RigeneraGrafica(False)
                    End If


                Else
#End Region


#Region " Disegni "


                    ' TipoSel 0 makes the search accept any entity type.
                    SelezioneCAD(e.X, e.Y, Snap_i, Snap_Sub_i, 0)

                    If Snap_i > 0 Then

                        Dim ED As Disegno = EntPianta.EntDisPiantaByIndex(Snap_i)

                        If Not rito.ShiftPress Then
                            If ED.Sel Then
                                ' Same two-step pattern as for points: the first click selects the
                                ' entity, and a later click on the selected entity picks a grip.
                                If rito.TipoGrips = 0 Then

                                    ' Ricerca dei punti notevoli attivi
                                    CercaPuntiNotevoliEnt(Snap_i, Snap_Sub_i, rito.TipoGrips, P1Click.x, P1Click.y, P1Click.z, P2Click.x, P2Click.y, P2Click.z, e.X, e.Y, rito.CtrlPress)

                                    ' Both the entity index and the vertex or segment index are
                                    ' stored, so the next click can move exactly the grip that was
                                    ' picked.
                                    If rito.TipoGrips > 0 Then
                                        rito.MemIdSel = Snap_i
                                        rito.MemIdSub_i = Snap_Sub_i
                                        Exit Sub
                                    End If

                                End If
                                ' A click on an entity that is already selected leaves here,
                                ' whether or not a grip was found.
                                Exit Sub
                            Else
                                ED.Sel = True

                                ' An entity that is part of a block brings every other member of
                                ' that block into the selection.
                                If ED.NumBlocco > 0 Then
                                    rito.SelezionaBlocco(EntPianta, ED.NumBlocco)
                                End If


                                ' Redraws the highlight for the whole current selection, not only
                                ' for this entity.
                                EvidenziaSelezione.Evidenzia(rito.DimFontTB, rito.CmdIS)
                            End If
                        Else
                            ' A Shift-click deselects the entity and the rest of its block, then
                            ' redraws everything to remove the highlight.
                            ED.Sel = False
                            rito.TipoGrips = 0
                            If ED.NumBlocco > 0 Then
                                rito.ToglieSelezioneBlocco(EntPianta, ED.NumBlocco)
                            End If
                            RigeneraGrafica(False)

                        End If
                    End If

                    ' Contours are searched only when no drawing entity was hit.
                    If Snap_i = 0 Then
                        SelezionaContorno(e.X, e.Y, Snap_i, Snap_Sub_i)

                        If Snap_i > 0 Then
                            Dim ctr = Cont.ContornoByIndex(Snap_i)
                            ctr.Sel = True
                            EvidenziaContorno2D(Snap_i, Me.GBuffers.BufferGraphicPianta)

                            ' With Shift held the contour is deselected again and the graphics are
                            ' rebuilt. The highlight drawn just above is therefore wiped out at
                            ' once.
                            If rito.ShiftPress Then
                                ctr.Sel = False
                                RigeneraGrafica(False)
                            End If


                        End If
                    End If

                    ' Nothing was hit. The click becomes the first corner of a window selection,
                    ' and any pending grip is cancelled.
                    If Snap_i = 0 Then
                        P1Click = coord
                        rito.SelFin = True
                        rito.TipoGrips = 0
                    End If

#End Region

                End If

                ' Reached after any selection change or grip move, so the document is flagged as
                ' modified.
                var_global.Salvato = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Draws a magenta cross at a point given in drawing units: a horizontal and a vertical line,
    ''' each 8 pixels long. When gr is Nothing, the cross goes into the plan back buffer.
    ''' </summary>
    Public Sub DisegnaCrocetta(posX As Double, posY As Double, gr As ExtendedGraphics)

        If IsNothing(gr) Then
            gr = GBuffers.BufferGraphicPianta
        End If
        Dim CPen As New System.Drawing.Pen(System.Drawing.Brushes.Magenta)
        CPen.DashStyle = Drawing2D.DashStyle.Solid
        CPen.Width = 1
        gr.DrawLine(CPen, R2S2D.RealToScreenX(posX) - 4, R2S2D.RealToScreenY(posY), R2S2D.RealToScreenX(posX) + 4, R2S2D.RealToScreenY(posY))
        gr.DrawLine(CPen, R2S2D.RealToScreenX(posX), R2S2D.RealToScreenY(posY) - 4, R2S2D.RealToScreenX(posX), R2S2D.RealToScreenY(posY) + 4)
        ' The pen is created on every call and disposed here, so no GDI handle stays open.
        CPen.Dispose()

    End Sub

    ''' <summary>
    ''' Copies the finished plan bitmap into the temporary buffer, which can then be drawn over
    ''' without touching the plan bitmap. Any exception during the copy is swallowed, and the method
    ''' returns False.
    ''' </summary>
    Public Function RefreshScreen() As Boolean

        Try
            GBuffers.BufferGraphicTemp.DrawImage(GBuffers.BufferBitmapPianta, 0, 0)
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Redraws one entity into a buffer by passing the call to the GrafPianta module. It supplies
    ''' the display line-width setting, the plan background colour and the triangle-fill flag. When
    ''' BufferGr is Nothing, the plan back buffer is used.
    ''' </summary>
    Public Sub UpgradeBuffer2D(ED As Disegno, BufferGr As ExtendedGraphics)
        If IsNothing(BufferGr) Then
            BufferGr = GBuffers.BufferGraphicPianta
        End If
        GrafPianta.UpgradeBuffer2D(ED, BufferGr, rito.SpessoriVideo, PicCADPianta.BackColor, rito.TriangleFill)
    End Sub


    ''' <summary>
    ''' Ricerca in Pianta l'entità disegno più vicina al punto selezionato (Snap_i=Indice Entità, Snap_Sub_i=Indice Vertice)
    ''' </summary>
    ''' <param name="cdsx">Coordinata X schermo globale</param>
    ''' <param name="cdsy">Coordinata Y schermo globale</param>
    ''' <param name="Snap_i">Indice dell'entità disegno</param>
    ''' <param name="Snap_Sub_i">Indice del vertice</param>
    ''' <param name="TipoSel">Tipo dell'entità da Selezionare (0=qualsiasi)</param>
    Public Sub SelezioneCAD(cdsx As Single, cdsy As Single, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, Optional TipoSel As Int16 = 0)
        ' Hit test: builds a square aperture around the cursor and walks the entities from last to
        ' first, so the most recently added entity wins when entities overlap. Each type has its
        ' own test: its segments crossing the aperture diagonals, or its grip and label points
        ' lying near the cursor. The method returns on the first hit and leaves both outputs at 0
        ' if nothing is found.
        Dim tDwg As CubeDocument = getActiveDocument()

        Dim Layer = tDwg.GetLayers()
        Dim EntPianta = tDwg.GetEntDisPianta()

        Dim cdrx As Double, cdry As Double
        Dim cdsX0 As Single, cdsY0 As Single ' Coordinate schermo

        Dim cdsX1 As Single, cdsY1 As Single ' Coordinate schermo
        ' Half the side of the aperture square, in pixels.
        Dim bTestoSale As Int16
        Dim m_TastoSelVxTest As Int16

        ' The four corners of a text's bounding rectangle, filled by rito.RettangoloTesto.
        Dim TestoKeySel(4) As co2d ' Perimetro della selezione
        ' Becomes True once any segment of the current entity is at least partly on screen. The
        ' extra grip and label checks run only then.
        Dim Primo_Test As Boolean

        ' Corners of the aperture square in drawing units. co(0) and co(2) are opposite corners,
        ' and so are co(1) and co(3), so the two pairs form the square's diagonals.
        Dim co(3) As co2d
        Dim rapD As Double
        Dim Azim As Double



        ' Both outputs are cleared first, so every early exit that finds nothing reports "no hit".
        Snap_i = 0

        Snap_Sub_i = 0

        ' Dividing by FattScreen (pixels per drawing unit) turns pixels into drawing units. When
        ' zoomed far out, the aperture is widened in steps, each test using the size set by the
        ' test before it. For example, with dim_sa 3 and FattScreen 2000: (6-1)/2000 = 0.0025 is
        ' below 0.005, so the half-size becomes 6; (12-1)/2000 = 0.0055 then passes the next test,
        ' so 6 is kept.
        bTestoSale = rito.dim_sa

        If ((bTestoSale * 2) - 1) / R2S2D.FattScreen < 0.005 Then
            bTestoSale = rito.dim_sa * 2
        End If


        If ((bTestoSale * 2) - 1) / R2S2D.FattScreen < 0.0005 Then
            bTestoSale = rito.dim_sa * 8
        End If

        If ((bTestoSale * 2) - 1) / R2S2D.FattScreen < 0.00005 Then
            bTestoSale = rito.dim_sa * 16
        End If


        ' Non trovato
        If ((bTestoSale * 2) - 1) / R2S2D.FattScreen < 0.00004 Then
            Snap_i = 0
            Snap_Sub_i = 0
            Exit Sub
        End If

        Dim NVSelEnt As Integer = EntPianta.GetCount

        ' The pixel square cdsx±b, cdsy±b is converted corner by corner into drawing units.
        co(0).x = R2S2D.ScreenToRealX(cdsx - Convert.ToSingle(bTestoSale))
        co(0).y = R2S2D.ScreenToRealY(cdsy + Convert.ToSingle(bTestoSale))

        co(1).x = R2S2D.ScreenToRealX(cdsx + Convert.ToSingle(bTestoSale))
        co(1).y = R2S2D.ScreenToRealY(cdsy + Convert.ToSingle(bTestoSale))

        co(2).x = R2S2D.ScreenToRealX(cdsx + Convert.ToSingle(bTestoSale))
        co(2).y = R2S2D.ScreenToRealY(cdsy - Convert.ToSingle(bTestoSale))

        co(3).x = R2S2D.ScreenToRealX(cdsx - Convert.ToSingle(bTestoSale))
        co(3).y = R2S2D.ScreenToRealY(cdsy - Convert.ToSingle(bTestoSale))

        ' Reverse order: entities later in the list are tested first.
        For i = NVSelEnt To 1 Step -1

            Dim ed = EntPianta.EntDisPiantaByIndex(i)

            Dim L = Layer.LayerByIndex(ed.Layer)

            ' Entities on hidden or locked layers can never be picked.
            If L.Visibile And Not L.Bloccato Then

                ' When TipoSel is nonzero, only entities of exactly that type are considered.
                If TipoSel = 0 Or (TipoSel > 0 And TipoSel = ed.Tipo) Then

                    Select Case ed.Tipo

                        ' Open chains of vertices. Each consecutive pair of vertices, from 1 to
                        ' Num, forms a segment. Index 0 is not a segment point; further down it
                        ' holds an offset for a label position.
                        Case EntityTypeEnum.Linea, EntityTypeEnum.Quota, EntityTypeEnum.Scala_Easy,
                            EntityTypeEnum.Profilo_Scala, EntityTypeEnum.Curva, EntityTypeEnum.Polilinea,
                            EntityTypeEnum.Polilinea3D, EntityTypeEnum.Linea3D

                            Primo_Test = False

                            For j = 1 To ed.Num - 1

                                cdsX0 = R2S2D.RealToScreenX(ed.VertexCoords(j).x)
                                cdsY0 = R2S2D.RealToScreenY(ed.VertexCoords(j).y)
                                cdsX1 = R2S2D.RealToScreenX(ed.VertexCoords(j + 1).x)
                                cdsY1 = R2S2D.RealToScreenY(ed.VertexCoords(j + 1).y)

                                ' Segments that lie completely off screen are skipped and do not
                                ' set Primo_Test.
                                If Not rito.OutOfScreen(cdsX0, cdsY0, cdsX1, cdsY1, False) Then

                                    ' A segment counts as hit when it crosses either diagonal of
                                    ' the aperture square. The second diagonal is tested only when
                                    ' the first one is missed. Both branches report the hit the
                                    ' same way.
                                    If Not real_intersection(ed.VertexCoords(j + 1).x, ed.VertexCoords(j + 1).y,
                                                        ed.VertexCoords(j).x, ed.VertexCoords(j).y,
                                                        co(0).x, co(0).y, co(2).x, co(2).y, cdrx, cdry) Then
                                        If real_intersection(ed.VertexCoords(j + 1).x, ed.VertexCoords(j + 1).y,
                                                       ed.VertexCoords(j).x, ed.VertexCoords(j).y,
                                                       co(1).x, co(1).y, co(3).x, co(3).y, cdrx, cdry) Then

                                            ' Multi-vertex types report which segment was hit.
                                            ' Plain lines and dimensions report 0.
                                            If (ed.Tipo = EntityTypeEnum.Polilinea) Or
                                            (ed.Tipo = EntityTypeEnum.Polilinea3D) Or
                                            (ed.Tipo = EntityTypeEnum.Linea3D) Or
                                            (ed.Tipo = EntityTypeEnum.Scala_Easy) Or
                                            (ed.Tipo = EntityTypeEnum.Profilo_Scala) Or
                                            (ed.Tipo = EntityTypeEnum.Curva) Then

                                                Snap_Sub_i = j

                                            Else

                                                Snap_Sub_i = 0

                                            End If

                                            Snap_i = i

                                            Exit Sub


                                        End If

                                    Else

                                        If (ed.Tipo = EntityTypeEnum.Polilinea) Or
                                        (ed.Tipo = EntityTypeEnum.Polilinea3D) Or
                                        (ed.Tipo = EntityTypeEnum.Linea3D) Or
                                        (ed.Tipo = EntityTypeEnum.Scala_Easy) Or
                                        (ed.Tipo = EntityTypeEnum.Profilo_Scala) Or
                                        (ed.Tipo = EntityTypeEnum.Curva) Then

                                            Snap_Sub_i = j

                                        Else

                                            Snap_Sub_i = 0

                                        End If

                                        Snap_i = i

                                        Exit Sub

                                    End If
                                    Primo_Test = True
                                End If

                            Next

                            ' After the segment tests fail, extra handle points are checked. These
                            ' are the points listed below, near the cursor, using
                            ' rito.SiPuntoSel's own tolerance.
                            If Primo_Test = True Then

                                If ((ed.Tipo = EntityTypeEnum.Polilinea) Or
                                    (ed.Tipo = EntityTypeEnum.Polilinea3D) Or
                                    (ed.Tipo = EntityTypeEnum.Linea3D) Or
                                    (ed.Tipo = EntityTypeEnum.Profilo_Scala) Or
                                    (ed.Tipo = EntityTypeEnum.Curva)) And
                            rito.CmdIS.VarCmdP = "" Then


                                    ' BaricPoliline returns a point of the chain in cdrx, cdry.
                                    ' That point is offered as a handle only when no command is
                                    ' pending.
                                    rito.BaricPoliline(ed, cdrx, cdry, 0)

                                    If rito.SiPuntoSel(cdrx, cdry, cdsx, cdsy) Then
                                        Snap_i = i
                                        Snap_Sub_i = 0
                                        Exit Sub
                                    End If
                                End If

                                ' Dimension: vertex 1 and vertex 2 are the measured ends, and
                                ' vertex 0 holds an offset for the text. The side the text sits on
                                ' depends on the direction of the dimension line.
                                If ed.Tipo = EntityTypeEnum.Quota Then

                                    cdrx = ed.VertexCoords(2).x - ed.VertexCoords(1).x
                                    cdry = ed.VertexCoords(2).y - ed.VertexCoords(1).y
                                    Azimut(cdrx, cdry, Azim)

                                    ' Azim is the direction from vertex 1 to vertex 2. For Azim in
                                    ' [0, PaiG) the text handle is vertex 2 plus the offset;
                                    ' otherwise it is vertex 1 minus the offset.
                                    If Azim >= 0 And Azim < PaiG Then

                                        cdrx = ed.VertexCoords(2).x + ed.VertexCoords(0).x
                                        cdry = ed.VertexCoords(2).y + ed.VertexCoords(0).y

                                        If rito.SiPuntoSel(cdrx, cdry, cdsx, cdsy) Then
                                            Snap_i = i
                                            Snap_Sub_i = 0
                                            Exit Sub
                                        End If
                                    Else
                                        cdrx = ed.VertexCoords(1).x - ed.VertexCoords(0).x
                                        cdry = ed.VertexCoords(1).y - ed.VertexCoords(0).y

                                        If rito.SiPuntoSel(cdrx, cdry, cdsx, cdsy) Then
                                            Snap_i = i
                                            Snap_Sub_i = 0
                                            Exit Sub
                                        End If
                                    End If

                                    cdrx = ed.VertexCoords(2).x - ed.VertexCoords(1).x
                                    cdry = ed.VertexCoords(2).y - ed.VertexCoords(1).y
                                    Azimut(cdrx, cdry, Azim)

                                    ' 15 / FattScreen turns 15 pixels into drawing units, so the
                                    ' handle stays 15 pixels beyond the start of the line at any
                                    ' zoom. X uses Sin and Y uses Cos, matching the way Azimut
                                    ' measures its angle. A hit here reports sub-index 1.
                                    cdrx = ed.VertexCoords(1).x - (15 / R2S2D.FattScreen) * Sin(Azim)
                                    cdry = ed.VertexCoords(1).y - (15 / R2S2D.FattScreen) * Cos(Azim)

                                    If rito.SiPuntoSel(cdrx, cdry, cdsx, cdsy) Then
                                        Snap_i = i
                                        Snap_Sub_i = 1
                                        Exit Sub
                                    End If

                                    ' The matching handle 15 pixels beyond vertex 2 reports
                                    ' sub-index 2, so the caller knows which end was picked.
                                    cdrx = ed.VertexCoords(2).x + (15 / R2S2D.FattScreen) * Sin(Azim)
                                    cdry = ed.VertexCoords(2).y + (15 / R2S2D.FattScreen) * Cos(Azim)

                                    If rito.SiPuntoSel(cdrx, cdry, cdsx, cdsy) Then
                                        Snap_i = i
                                        Snap_Sub_i = 2
                                        Exit Sub
                                    End If

                                End If

                                ' 3D polyline: the same text-handle rule as for dimensions, but
                                ' based on the direction of the last segment.
                                If ed.Tipo = EntityTypeEnum.Polilinea3D Then

                                    cdrx = ed.VertexCoords(ed.Num).x - ed.VertexCoords(ed.Num - 1).x
                                    cdry = ed.VertexCoords(ed.Num).y - ed.VertexCoords(ed.Num - 1).y
                                    Azimut(cdrx, cdry, Azim)

                                    If Azim >= 0 And Azim < PaiG Then

                                        cdrx = ed.VertexCoords(ed.Num).x + ed.VertexCoords(0).x
                                        cdry = ed.VertexCoords(ed.Num).y + ed.VertexCoords(0).y

                                        If rito.SiPuntoSel(cdrx, cdry, cdsx, cdsy) Then
                                            Snap_i = i
                                            Snap_Sub_i = 0
                                            Exit Sub
                                        End If
                                    Else
                                        cdrx = ed.VertexCoords(1).x - ed.VertexCoords(0).x
                                        cdry = ed.VertexCoords(1).y - ed.VertexCoords(0).y

                                        If rito.SiPuntoSel(cdrx, cdry, cdsx, cdsy) Then
                                            Snap_i = i
                                            Snap_Sub_i = 0
                                            Exit Sub
                                        End If
                                    End If
                                End If

                                ' Vertices 2 and 7 of this stair type are extra pick points for
                                ' the whole entity.
                                If ed.Tipo = EntityTypeEnum.Scala_Easy Then

                                    If rito.SiPuntoSel(ed.VertexCoords(2).x, ed.VertexCoords(2).y, cdsx, cdsy) Then
                                        Snap_i = i
                                        Snap_Sub_i = 0
                                        Exit Sub
                                    End If

                                    If rito.SiPuntoSel(ed.VertexCoords(7).x, ed.VertexCoords(7).y, cdsx, cdsy) Then
                                        Snap_i = i
                                        Snap_Sub_i = 0
                                        Exit Sub
                                    End If
                                End If

                                ' The pick point is vertex 1 shifted by the offset stored in
                                ' vertex 0.
                                If ed.Tipo = EntityTypeEnum.Profilo_Scala Then

                                    cdrx = ed.VertexCoords(1).x + ed.VertexCoords(0).x
                                    cdry = ed.VertexCoords(1).y + ed.VertexCoords(0).y

                                    If rito.SiPuntoSel(cdrx, cdry, cdsx, cdsy) Then
                                        Snap_i = i
                                        Snap_Sub_i = 0
                                        Exit Sub
                                    End If
                                End If

                                ' For open 2D polylines (Flags 0), 3D polylines and stair
                                ' profiles, there are handles 15 pixels before the first vertex
                                ' and 15 pixels after the last one. Both handles report sub-index
                                ' 1.
                                If ((ed.Tipo = EntityTypeEnum.Polilinea AndAlso ed.Flags = 0) OrElse
                                    (ed.Tipo = EntityTypeEnum.Polilinea3D) OrElse
                                    (ed.Tipo = EntityTypeEnum.Profilo_Scala)) Then

                                    cdrx = ed.VertexCoords(2).x - ed.VertexCoords(1).x
                                    cdry = ed.VertexCoords(2).y - ed.VertexCoords(1).y
                                    Azimut(cdrx, cdry, Azim)

                                    cdrx = ed.VertexCoords(1).x - (15 / R2S2D.FattScreen) * Sin(Azim)
                                    cdry = ed.VertexCoords(1).y - (15 / R2S2D.FattScreen) * Cos(Azim)

                                    If rito.SiPuntoSel(cdrx, cdry, cdsx, cdsy) Then
                                        Snap_i = i
                                        Snap_Sub_i = 1
                                        Exit Sub
                                    End If

                                    cdrx = ed.VertexCoords(ed.Num).x - ed.VertexCoords(ed.Num - 1).x
                                    cdry = ed.VertexCoords(ed.Num).y - ed.VertexCoords(ed.Num - 1).y
                                    Azimut(cdrx, cdry, Azim)

                                    cdrx = ed.VertexCoords(ed.Num).x + (15 / R2S2D.FattScreen) * Sin(Azim)
                                    cdry = ed.VertexCoords(ed.Num).y + (15 / R2S2D.FattScreen) * Cos(Azim)

                                    If rito.SiPuntoSel(cdrx, cdry, cdsx, cdsy) Then
                                        Snap_i = i
                                        Snap_Sub_i = 1
                                        Exit Sub
                                    End If


                                End If
                            End If

                        ' Circle: vertex 1 is the centre and vertex 2's X is the radius. Circles
                        ' drawn smaller than one pixel, or whose bounding box lies completely
                        ' outside the viewport, are skipped.
                        Case EntityTypeEnum.Cerchio

                            If ed.VertexCoords(2).x * R2S2D.FattScreen > 1 Then

                                cdsX0 = R2S2D.RealToScreenX(ed.VertexCoords(1).x)
                                cdsY0 = R2S2D.RealToScreenY(ed.VertexCoords(1).y)

                                If Not (cdsX0 + ed.VertexCoords(2).x * R2S2D.FattScreen < 0 Or
                                    cdsX0 - ed.VertexCoords(2).x * R2S2D.FattScreen > R2S2D.vwpFinX Or
                                    cdsY0 + ed.VertexCoords(2).x * R2S2D.FattScreen < 0 Or
                                    cdsY0 - ed.VertexCoords(2).x * R2S2D.FattScreen > R2S2D.vwpFinY) Then


                                    ' rapD is first the circumference divided by the aperture
                                    ' width, meaning the number of samples needed. It is then
                                    ' turned into an angle step, so the samples along the circle
                                    ' are about one aperture apart. For example, radius 10 and
                                    ' aperture width 0.5 give 40·PaiG samples and a step of
                                    ' 2·PaiG/(40·PaiG) = 0.05. At radius 10 that is 0.5 units of
                                    ' arc per step.
                                    rapD = (Convert.ToDouble(PaiG * 2) * Convert.ToDouble(ed.VertexCoords(2).x)) / (bTestoSale * 2 / R2S2D.FattScreen)


                                    ' Guards the division: a zero ratio falls back to a step of
                                    ' 1.0.
                                    If rapD <> 0 Then
                                        rapD = (2 * PaiG) / rapD
                                    Else
                                        rapD = 1.0
                                    End If


                                    For Azim = 0 To 2 * PaiG Step rapD
                                        cdrx = ed.VertexCoords(1).x + ed.VertexCoords(2).x * Cos(Azim)
                                        cdry = ed.VertexCoords(1).y + ed.VertexCoords(2).x * Sin(Azim)

                                        ' A sample is a hit when it lies inside the aperture's
                                        ' bounding box. co(0) acts as the minimum corner, co(1).x
                                        ' as the maximum X and co(2).y as the maximum Y.
                                        If cdry <= co(2).y And cdry >= co(0).y And cdrx <= co(1).x And cdrx >= co(0).x Then
                                            Snap_i = i
                                            Snap_Sub_i = 0
                                            Exit Sub
                                        End If
                                    Next


                                    ' The centre is also a pick point.
                                    If rito.SiPuntoSel(ed.VertexCoords(1).x, ed.VertexCoords(1).y, cdsx, cdsy) Then
                                        Snap_i = i
                                        Snap_Sub_i = 0
                                        Exit Sub
                                    End If
                                End If
                            End If
                        ' Arc: vertex 1 is the centre. Vertex 2 holds the radius in X, the start
                        ' angle in Y and the sweep in Z. The same size and viewport tests as for
                        ' the circle apply.
                        Case EntityTypeEnum.Arco_Da_3_Punti
                            If ed.VertexCoords(2).x * R2S2D.FattScreen > 1 Then

                                cdsX0 = R2S2D.RealToScreenX(ed.VertexCoords(1).x)
                                cdsY0 = R2S2D.RealToScreenY(ed.VertexCoords(1).y)

                                If Not (cdsX0 + ed.VertexCoords(2).x * R2S2D.FattScreen < 0 Or
                                    cdsX0 - ed.VertexCoords(2).x * R2S2D.FattScreen > R2S2D.vwpFinX Or
                                    cdsY0 + ed.VertexCoords(2).x * R2S2D.FattScreen < 0 Or
                                    cdsY0 - ed.VertexCoords(2).x * R2S2D.FattScreen > R2S2D.vwpFinY) Then

                                    ' Angolo base


                                    If R2S2D.FattScreen <> 0 AndAlso ed.VertexCoords(2).x > 0 Then
                                        ' An angle step of aperture width divided by radius keeps
                                        ' consecutive samples about one aperture apart along the
                                        ' arc. The branch guards against a zero scale or radius,
                                        ' using a fixed small step instead.
                                        rapD = ((bTestoSale * 2) / R2S2D.FattScreen) / ed.VertexCoords(2).x

                                    Else
                                        rapD = PaiG / 400
                                    End If

                                    For Azim = ed.VertexCoords(2).y To ed.VertexCoords(2).y + ed.VertexCoords(2).z Step rapD

                                        ' The point at an angle is found with Sin for X and Cos
                                        ' for Y, each taken at the angle plus PaiG/2.
                                        cdrx = ed.VertexCoords(1).x + ed.VertexCoords(2).x * Sin(Azim + PaiG / 2)
                                        cdry = ed.VertexCoords(1).y + ed.VertexCoords(2).x * Cos(Azim + PaiG / 2)

                                        If cdry <= co(2).y And cdry >= co(0).y And cdrx <= co(1).x And cdrx >= co(0).x Then
                                            Snap_i = i
                                            Snap_Sub_i = 0
                                            Exit Sub
                                        End If

                                    Next

                                    If rito.SiPuntoSel(ed.VertexCoords(1).x, ed.VertexCoords(1).y, cdsx, cdsy) Then
                                        Snap_i = i
                                        Snap_Sub_i = 0
                                        Exit Sub
                                    End If

                                    ' The end of the arc, at start angle plus sweep, is the last
                                    ' pick point.
                                    cdrx = ed.VertexCoords(1).x +
                                    ed.VertexCoords(2).x * Sin(ed.VertexCoords(2).y + ed.VertexCoords(2).z + PaiG / 2)
                                    cdry = ed.VertexCoords(1).y +
                                    ed.VertexCoords(2).x * Cos(ed.VertexCoords(2).y + ed.VertexCoords(2).z + PaiG / 2)

                                    If rito.SiPuntoSel(cdrx, cdry, cdsx, cdsy) Then
                                        Snap_i = i
                                        Snap_Sub_i = 0
                                        Exit Sub
                                    End If

                                End If
                            End If
                        ' A 3D point is hit only when its own position is near the cursor.
                        Case EntityTypeEnum.Point_3D
                            If rito.SiPuntoSel(ed.VertexCoords(1).x, ed.VertexCoords(1).y, cdsx, cdsy) Then
                                Snap_i = i
                                Snap_Sub_i = 0
                                Exit Sub
                            End If

                        ' Triangle face made of vertices 1 to 3. m_TastoSelVxTest wraps back to
                        ' vertex 1 for the third edge, so the edges tested are 1-2, 2-3 and 3-1. A
                        ' hit edge reports its number.
                        Case EntityTypeEnum.Superficie
                            Primo_Test = False

                            For j = 1 To 3

                                m_TastoSelVxTest = j + 1

                                If j = 3 Then
                                    m_TastoSelVxTest = 1
                                End If

                                cdsX0 = R2S2D.RealToScreenX(ed.VertexCoords(j).x)
                                cdsY0 = R2S2D.RealToScreenY(ed.VertexCoords(j).y)
                                cdsX1 = R2S2D.RealToScreenX(ed.VertexCoords(m_TastoSelVxTest).x)
                                cdsY1 = R2S2D.RealToScreenY(ed.VertexCoords(m_TastoSelVxTest).y)

                                If Not rito.OutOfScreen(cdsX0, cdsY0, cdsX1, cdsY1, False) Then

                                    If Not real_intersection(ed.VertexCoords(j).x, ed.VertexCoords(j).y,
                                                ed.VertexCoords(m_TastoSelVxTest).x, ed.VertexCoords(m_TastoSelVxTest).y,
                                                co(0).x, co(0).y, co(2).x, co(2).y, cdrx, cdry) Then
                                        If real_intersection(ed.VertexCoords(j).x, ed.VertexCoords(j).y,
                                               ed.VertexCoords(m_TastoSelVxTest).x, ed.VertexCoords(m_TastoSelVxTest).y,
                                               co(1).x, co(1).y, co(3).x, co(3).y, cdrx, cdry) Then

                                            Snap_Sub_i = j

                                            Snap_i = i

                                            Exit Sub

                                        End If
                                    Else
                                        Snap_Sub_i = j

                                        Snap_i = i

                                        Exit Sub
                                    End If

                                    Primo_Test = True

                                End If

                            Next

                            If Primo_Test = True Then

                                ' When no edge is hit, the face can still be picked near its
                                ' centroid, or by clicking anywhere inside the triangle.
                                Dim npx As Double = (ed.VertexCoords(1).x + ed.VertexCoords(2).x + ed.VertexCoords(3).x) / 3
                                Dim npy As Double = (ed.VertexCoords(1).y + ed.VertexCoords(2).y + ed.VertexCoords(3).y) / 3

                                If rito.SiPuntoSel(npx, npy, cdsx, cdsy) Then
                                    Snap_i = i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If

                                If CubeGeomUtils.PointInsideTriangle(ed.VertexCoords(1).x, ed.VertexCoords(1).y,
                                               ed.VertexCoords(2).x, ed.VertexCoords(2).y,
                                               ed.VertexCoords(3).x, ed.VertexCoords(3).y,
                                               R2S2D.ScreenToRealX(cdsx), R2S2D.ScreenToRealY(cdsy)) Then
                                    Snap_i = i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If
                            End If
                        ' Text: the click is a hit when PtoInside returns 4 for the text's
                        ' four-corner rectangle, rotated by var_global.Teta. The insertion point,
                        ' vertex 1, is a second pick point.
                        Case EntityTypeEnum.Multitesto
                            rito.RettangoloTesto(ed, TestoKeySel)

                            If CubeGeomUtils.PtoInside(TestoKeySel, 4, R2S2D.ScreenToRealX(cdsx), R2S2D.ScreenToRealY(cdsy), var_global.Teta, False) = 4 Then

                                Snap_i = i
                                Snap_Sub_i = 0
                                Exit Sub

                            End If

                            If rito.SiPuntoSel(ed.VertexCoords(1).x, ed.VertexCoords(1).y, cdsx, cdsy) Then
                                Snap_i = i
                                Snap_Sub_i = 0
                                Exit Sub
                            End If


                        ' This type is drawn as three separate segments: vertices 1-2, 3-4 and
                        ' 5-6. A hit segment reports its first vertex index (1, 3 or 5) as
                        ' sub-index.
                        Case EntityTypeEnum.Bussola_Quadrotte

                            Primo_Test = False

                            For j = 1 To 6 Step 2

                                cdsX0 = R2S2D.RealToScreenX(ed.VertexCoords(j).x)
                                cdsY0 = R2S2D.RealToScreenY(ed.VertexCoords(j).y)
                                cdsX1 = R2S2D.RealToScreenX(ed.VertexCoords(j + 1).x)
                                cdsY1 = R2S2D.RealToScreenY(ed.VertexCoords(j + 1).y)

                                If Not rito.OutOfScreen(cdsX0, cdsY0, cdsX1, cdsY1, False) Then

                                    If Not real_intersection(ed.VertexCoords(j + 1).x, ed.VertexCoords(j + 1).y,
                                                        ed.VertexCoords(j).x, ed.VertexCoords(j).y,
                                                        co(0).x, co(0).y, co(2).x, co(2).y, cdrx, cdry) Then
                                        If real_intersection(ed.VertexCoords(j + 1).x, ed.VertexCoords(j + 1).y,
                                                       ed.VertexCoords(j).x, ed.VertexCoords(j).y,
                                                       co(1).x, co(1).y, co(3).x, co(3).y, cdrx, cdry) Then

                                            Snap_Sub_i = j

                                            Snap_i = i

                                            Exit Sub

                                        End If
                                    Else

                                        Snap_Sub_i = j

                                        Snap_i = i

                                        Exit Sub

                                    End If
                                    Primo_Test = True
                                End If

                            Next

                            ' Vertices 9, 7 and 8 are extra pick points, and all three report
                            ' sub-index 4.
                            If Primo_Test = True Then

                                If rito.SiPuntoSel(ed.VertexCoords(9).x, ed.VertexCoords(9).y, cdsx, cdsy) Then
                                    Snap_i = i
                                    Snap_Sub_i = 4
                                    Exit Sub
                                End If


                                If rito.SiPuntoSel(ed.VertexCoords(7).x, ed.VertexCoords(7).y, cdsx, cdsy) Then
                                    Snap_i = i
                                    Snap_Sub_i = 4
                                    Exit Sub
                                End If

                                If rito.SiPuntoSel(ed.VertexCoords(8).x, ed.VertexCoords(8).y, cdsx, cdsy) Then
                                    Snap_i = i
                                    Snap_Sub_i = 4
                                    Exit Sub
                                End If
                            End If
                    End Select


                End If
            End If

        Next

    End Sub

End Class

' Handles mouse clicks in the 3D CAD view, for selection and grip editing, and redraws single
' items into the 3D back buffer. GestioneGrips3D turns a click into a world point. If a grip edit
' is pending in rito.TipoGrips, it applies it. Otherwise it asks RicercaPuntiTopo3D for a
' topographic point, then SelezioneCAD3D for a drawing entity, and Shift decides whether the hit
' is selected or deselected. Every other method projects through the view state in R2S3D (origin,
' angles in gradians, viewing distance, scale), and several build a new Graf3D from it on each
' call. Selection flags live on the document objects, while grip mode, the selected index and the
' modifier keys live on rito and carry over from one click to the next.
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeOfficeAppCore
Imports CubePCLCoreInterop


Partial Public Class frm_CAD3D
    Inherits AppSharedCS.STX_ControlBehavior_Form

#Region "Variabili a livello di Form"

#End Region

#Region "Gestione Grips 3D"


    ''' <summary>
    ''' Runs one click in the 3D view. A pending grip edit takes priority, then a topographic point
    ''' under the cursor, then a drawing entity; an empty click starts a window selection.
    ''' </summary>
    Private Sub GestioneGrips3D(ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim SnapN As Integer
        Dim STR As String
        Dim Pw As co3d
        Dim G3D As Graf3D

        Dim N_Ent As Integer

        Dim doc As CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument()

        Dim Ly As CubeLayers = doc.GetLayers
        Dim PT As CubePuntiTopo = doc.GetPuntiTopo()
        Dim ED As CubeEntDisPianta = doc.GetEntDisPianta()

        ' The view angles are in gradians, since π/200 converts them to radians: AngOriz = 100
        ' gives s1 = 1 and c1 = 0.
        Dim s1 As Double = Math.Sin(CDbl(R2S3D.AngOriz) * Math.PI / 200.0#)
        Dim c1 As Double = Math.Cos(CDbl(R2S3D.AngOriz) * Math.PI / 200.0#)
        Dim s2 As Double = Math.Sin(CDbl(R2S3D.AngVert) * Math.PI / 200.0#)
        Dim c2 As Double = Math.Cos(CDbl(R2S3D.AngVert) * Math.PI / 200.0#)

        ' Back-projects the cursor onto the plane at rito.Elevazione and writes the world
        ' coordinates into Pw.
        From2Dto3D(R2S3D.DistPtoVis, s1, s2, c1, c2, R2S3D.ScreenToRealX3D(e.X), R2S3D.ScreenToRealY3D(e.Y), rito.Elevazione, Pw.x, Pw.y, Pw.z)

        ' Builds an "x,y" string with dot decimals whatever the culture: for example, 12,5 and
        ' 3,25 become "12.5,3.25".
        STR = CStr(Pw.x).Replace(",", ".") & "," & CStr(Pw.y).Replace(",", ".")

        ' Values 1 to 100 mean an entity grip chosen on an earlier click, whose index was stored
        ' in MemIdSel, so this click drops that grip at the new position.
        If rito.TipoGrips > 0 And rito.TipoGrips <= 100 Then

            '  Modifica diretta del grips selezionato sulla CAD window'
            rito.ModificaByGrips(STR, rito.MemIdSel, True)
            Exit Sub

        ElseIf rito.TipoGrips > 100 Then

            ' Values above 100 mean a topographic-point grip, which is edited through the 2D
            ' window using the point stored in MemIdSel.
            Dim PIndexed As CubePuntoTopo
            PIndexed = PT.PointByIndex(rito.MemIdSel)
            '  Modifica diretta del grips selezionato sulla CAD window'
            rito.mCAD2DWindow.ModificaByGripsPuntoTopo(STR, PIndexed, True)
            Exit Sub

        Else

            ' Ricerca del puntoTopo nei dintorni del cursore'
            RicercaPuntiTopo3D(e.X, e.Y, SnapN)

            ' Built only for this branch, from the current view parameters, to search grips on the
            ' hit item.
            G3D = New Graf3D(R2S3D.OrigineVista3D.x, R2S3D.OrigineVista3D.y, R2S3D.OrigineVista3D.z, _
            R2S3D.AngOriz, R2S3D.AngVert, R2S3D.DistPtoVis, R2S3D.FattScreen3D, rito.FinX3D, rito.FinY3D, _
            R2S3D.MinX3D, R2S3D.MinY3D)


            ' Points are tested before entities, so a point covering an entity wins.
            If SnapN > 0 Then

                Dim P1 As CubePuntoTopo
                P1 = PT.PointByIndex(SnapN)

                If Not rito.ShiftPress Then
                    'se esiste vai agli eventuali grips'

                    If P1.Sel Then

                        ' A click on an already-selected point looks for a grip near the cursor.
                        ' If one is found, the index is kept so that the next click goes through
                        ' the grip-edit branches above.
                        If rito.TipoGrips = 0 Then

                            G3D.CercaPuntiNotevoliPuntiTopo(SnapN, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, rito.TipoGrips, e.X, e.Y, rito.PtModoRil)
                            If rito.TipoGrips > 0 Then
                                rito.MemIdSel = SnapN
                                G3D = Nothing
                                Exit Sub
                            End If

                        End If

                        G3D = Nothing
                        Exit Sub

                    Else

                        ' First click on an unselected point: it is selected and highlighted.
                        P1.Sel = True

                        rito.EvidenziaPuntoTopo(SnapN)

                        ' An empty VarCmdP means no command is waiting for input, and only then
                        ' are the point's notable points drawn.
                        If rito.CmdIS.VarCmdP = "" Then PuntiNotevoliPuntoTopo3D(SnapN, GBuffers.BufferGraphic3D)

                        If rito.CmdIS.VarCmdP = "" And Not IsNothing(rito.mCAD2DWindow) Then

                            rito.mCAD2DWindow.PuntiNotevoliPuntoTopo(SnapN, Nothing)

                            ' Copies the 2D back buffer onto its picture box, so the 2D view shows
                            ' the same notable points at once.
                            If Not IsNothing(rito.mCAD2DWindow.GBuffers.BufferBitmapPianta) Then
                                Using gPianta As System.Drawing.Graphics = rito.mCAD2DWindow.PicCADPianta.CreateGraphics
                                    gPianta.DrawImage(rito.mCAD2DWindow.GBuffers.BufferBitmapPianta, 0, 0)
                                End Using
                            End If

                        End If

                    End If

                Else

                    ' Shift-click deselects and cancels any grip mode, then redraws everything.
                    P1.Sel = False
                    rito.TipoGrips = 0
                    rito.RigeneraGrafica(False)

                End If

            Else


                ' Searches entities at the cursor and returns the entity index in SnapN and a
                ' sub-element index in N_Ent.
                SelezioneCAD3D(e.X, e.Y, SnapN, N_Ent, 0)

                If SnapN > 0 Then

                    Dim ED1 As Disegno

                    ED1 = ED.EntDisPiantaByIndex(SnapN)

                    If Not rito.ShiftPress Then

                        '  Selezione della entita'
                        If ED1.Sel Then

                            If rito.TipoGrips = 0 Then
                                G3D.CercaPuntiNotevoliEnt(SnapN, N_Ent, rito.TipoGrips, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P2Click.z, _
                                        e.X, e.Y, rito.CtrlPress)

                                If rito.TipoGrips > 0 Then
                                    ' The sub-element is stored as well, so the later grip edit
                                    ' knows which part of the entity to move.
                                    rito.MemIdSel = SnapN
                                    rito.MemIdSub_i = N_Ent
                                    G3D = Nothing
                                    Exit Sub
                                End If

                            End If

                            G3D = Nothing
                            Exit Sub

                        Else

                            ED1.Sel = True

                            ' An entity belonging to a block pulls the whole block into the
                            ' selection.
                            If ED1.NumBlocco > 0 Then

                                rito.SelezionaBlocco(ED, ED1.NumBlocco)

                            End If

                            EvidenziaSelezione.Evidenzia(rito.DimFontTB, rito.CmdIS)

                        End If

                    Else

                        ED1.Sel = False

                        ' Deselection also clears the rest of the block.
                        If ED1.NumBlocco > 0 Then

                            rito.ToglieSelezioneBlocco(ED, ED1.NumBlocco)

                        End If

                        rito.RigeneraGrafica(False)

                    End If

                Else

                    ' No hit: the click point becomes the first corner of a window selection, and
                    ' SelFin marks it as started.
                    CmdExternalData.P1Click.x = R2S3D.ScreenToRealX3D(e.X)
                    CmdExternalData.P1Click.y = R2S3D.ScreenToRealY3D(e.Y)

                    rito.SelFin = True
                    rito.TipoGrips = 0

                End If

            End If

            G3D = Nothing

        End If

        ' Reached only by the paths that did not exit early: a new point selection, a Shift
        ' deselection, an entity selection or an empty click.
        var_global.Salvato = False

    End Sub

#End Region

    'Routine di ricerca Punti Topo in Windows CAD3D'
    Friend Sub RicercaPuntiTopo3D(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer)

        ' No point search is made in this window mode, so the result is always 0.
        If rito.getActiveWindow() = AppWindowIDs.ActiveWindowEnum.CADSpace_3DObject Then

            Snap_i = 0
            Exit Sub

        End If

        Dim doc As CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument()

        Dim L As CubeLayers = doc.GetLayers()
        Dim PT As CubePuntiTopo = doc.GetPuntiTopo()

        Dim i As Integer
        Dim AP(4) As co2d
        Dim Pw As co2d

        Dim s1 As Double = Math.Sin(CDbl(R2S3D.AngOriz) * Math.PI / 200.0#)
        Dim c1 As Double = Math.Cos(CDbl(R2S3D.AngOriz) * Math.PI / 200.0#)
        Dim s2 As Double = Math.Sin(CDbl(R2S3D.AngVert) * Math.PI / 200.0#)
        Dim c2 As Double = Math.Cos(CDbl(R2S3D.AngVert) * Math.PI / 200.0#)

        '***********************************************'
        ' Inizializzazione Snap a zero.
        Snap_i = 0

        ' Ricerca Multi Punti Topo'
        For i = 1 To PT.GetCount

            Dim P As CubePuntoTopo

            ' Points are addressed from 1 to GetCount, and 0 is kept to mean "nothing found".
            P = PT.PointByIndex(i)

            If Not P.IsDeleted Then

                '***********************************************'
                ' Controllo se il PT appartiene ad un layer spento o congelato
                ' o bloccato, in tal caso lo scarto.
                Dim lay As Types.Layer
                lay = L.LayerByIndex(P.Layer)

                ' Unnamed points, points on hidden layers and points on locked layers are not
                ' pickable.
                If P.Nome <> "" And lay.Visibile And Not lay.Bloccato Then

                    '***********************************************'
                    ' Ricerco il PT sulla vista 3D
                    Pw.x = From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, P.Pos.x - R2S3D.OrigineVista3D.x, P.Pos.y - R2S3D.OrigineVista3D.y, P.Pos.z - R2S3D.OrigineVista3D.z)
                    ' Both coordinates come from the point's offset to OrigineVista3D, the same
                    ' projection used when the view is drawn.
                    Pw.y = From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, P.Pos.x - R2S3D.OrigineVista3D.x, P.Pos.y - R2S3D.OrigineVista3D.y, P.Pos.z - R2S3D.OrigineVista3D.z)

                    ' The first point whose marker is hit ends the search, so with overlapping
                    ' points the lowest index wins.
                    If SiPuntoSel3D(Pw.x, Pw.y, cdsx, cdsy) Then

                        '  Punto Topo Rilevato al Cursore
                        Snap_i = i
                        Exit Sub

                    ElseIf Not lay.NomiOFF Then

                        ' When the marker misses and the layer shows names, the label's outline
                        ' can still catch the click; it is built into AP in real coordinates.
                        If rito.RettangoloTestoPuntoTopo(P, AP, True) Then

                            ' The cursor is turned into real coordinates to match AP, and only a
                            ' result of 4 counts as a hit.
                            If CubeGeomUtils.PtoInside(AP, 4, R2S3D.ScreenToRealX3D(cdsx), R2S3D.ScreenToRealY3D(cdsy), var_global.Teta, False) = 4 Then
                                '  Punto Topo Rilevato al Cursore
                                Snap_i = i
                                Exit Sub
                            End If

                        End If

                    End If

                End If

            End If

        Next

    End Sub

#Region "Aggiornamento Singola Entita su 3D"

    Friend Sub UpgradeBuffer3D(ByVal ED As Disegno, ByVal BufferGr As ExtendedGraphics)

        Dim G3D As Graf3D
        ' A Nothing buffer means drawing into the form's own 3D buffer.
        If IsNothing(BufferGr) Then BufferGr = GBuffers.BufferGraphic3D

        G3D = New Graf3D(R2S3D.OrigineVista3D.x, R2S3D.OrigineVista3D.y, R2S3D.OrigineVista3D.z, _
                R2S3D.AngOriz, R2S3D.AngVert, R2S3D.DistPtoVis, R2S3D.FattScreen3D, rito.FinX3D, rito.FinY3D, _
                R2S3D.MinX3D, R2S3D.MinY3D)

        ' Draws one entity with the picture box's back colour, the screen line weights and the
        ' triangle fill setting.
        G3D.UpgradeBuffer3D(ED, BufferGr, Me.PicCAD3D.BackColor, rito.SpessoriVideo, rito.TriangleFill)

        G3D = Nothing

    End Sub

#End Region

    Friend Sub UpgradeBufferPuntoTopo3D(ByVal idxP As Integer)

        Dim G3D As Graf3D

        G3D = New Graf3D(R2S3D.OrigineVista3D.x, R2S3D.OrigineVista3D.y, R2S3D.OrigineVista3D.z, _
        R2S3D.AngOriz, R2S3D.AngVert, R2S3D.DistPtoVis, R2S3D.FattScreen3D, rito.FinX3D, rito.FinY3D, _
        R2S3D.MinX3D, R2S3D.MinY3D)

        ' Draws a single point by index, using the current label size and survey mode.
        G3D.UpgradeBufferPuntoTopo3D(GBuffers.BufferGraphic3D, idxP, Me.PicCAD3D.BackColor, _
                                     rito.PtDimEtic, rito.PtModoRil)

        G3D = Nothing

    End Sub

    Friend Sub UpgradeBufferContorno3D(ByVal idxC As Integer)

        Dim G3D As Graf3D

        G3D = New Graf3D(R2S3D.OrigineVista3D.x, R2S3D.OrigineVista3D.y, R2S3D.OrigineVista3D.z, _
                         R2S3D.AngOriz, R2S3D.AngVert, R2S3D.DistPtoVis, R2S3D.FattScreen3D, rito.FinX3D, rito.FinY3D, _
                         R2S3D.MinX3D, R2S3D.MinY3D)

        ' Draws a single contour by index into the form's 3D buffer.
        G3D.UpgradeBufferContorno3D(GBuffers.BufferGraphic3D, idxC)

        G3D = Nothing

    End Sub

#Region "DrawFieldbookSchemaLines"

    ''' <summary>
    ''' Draws each schema line as a straight segment between its projected start and end points. s1,
    ''' s2, c1 and c2 must be the sines and cosines of the current view angles, as computed in the
    ''' methods above.
    ''' </summary>
    Friend Sub DrawFieldbookSchemaLines3D(ByVal G As ExtendedGraphics,
                                                 ByVal s1 As Double, ByVal s2 As Double,
                                                 ByVal c1 As Double, ByVal c2 As Double,
                                                 ByVal list As List(Of LineaSchemaLib))

        Dim A1 As New System.Drawing.Pen(Color.Black)
        Dim AP(3) As Double
        Dim a1x As Single
        Dim a1y As Single
        Dim b1x As Single
        Dim b1y As Single

        '   Se IsLine=True  Disegnare la linea di collegamento tra il punto
        '                   sorgente e quello di destinazione. Es TOTAL STATION
        '                   GPS, EDM
        '                   POLILINEE ESISTENTI
        '   Se IsLine=False Disegnare la freccia di collegamento dalla Sorgente
        '                   alla Destinazione
        A1.DashStyle = Drawing.Drawing2D.DashStyle.Solid

        For i As Integer = 0 To list.Count - 1

            ' Each end is offset by the view origin, projected to real 2D, then converted to
            ' screen pixels.
            a1x = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, list(i).StartL.x - R2S3D.OrigineVista3D.x, list(i).StartL.y - R2S3D.OrigineVista3D.y, list(i).StartL.z - R2S3D.OrigineVista3D.z))
            a1y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, list(i).StartL.x - R2S3D.OrigineVista3D.x, list(i).StartL.y - R2S3D.OrigineVista3D.y, list(i).StartL.z - R2S3D.OrigineVista3D.z))
            b1x = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, s1, s2, c1, c2, list(i).EndL.x - R2S3D.OrigineVista3D.x, list(i).EndL.y - R2S3D.OrigineVista3D.y, list(i).EndL.z - R2S3D.OrigineVista3D.z))
            b1y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, s1, s2, c1, c2, list(i).EndL.x - R2S3D.OrigineVista3D.x, list(i).EndL.y - R2S3D.OrigineVista3D.y, list(i).EndL.z - R2S3D.OrigineVista3D.z))

            ' The single pen takes on each line's colour from the global colour table before it
            ' draws.
            A1.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(list(i).Colore)
            G.DrawLine(A1, a1x, a1y, b1x, b1y)

        Next

        ' The pen is released after the loop, and this also happens when the list is empty.
        A1.Dispose()

    End Sub

#End Region

End Class

' Implements CAD-menu commands on the main ribbon form. Most are interactive handlers that read
' CmdIS.VarCmdS to know which stage of a multi-step command they are in, consume StriCmd, then
' move to the next stage and update LblIstruz. Before changing the document, a handler writes an
' undo record through ReindirFileUndo, MemUndo writes and MemUndo.Close. Afterwards it refreshes
' the layer list or regenerates the graphics. Values gathered across calls live in CmdExternalData
' (P1Click, P2Click and the LocalVar arrays), so a later stage depends on the earlier ones having
' run in order.
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeOfficeAppCore

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

    'Layer da entità
    Friend Sub LayerDaEntita(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        ' Only stage 1 does anything. Each fallback selector runs only when the previous selector
        ' returned True but gave a non-positive index: topo point first, then CAD entity, then
        ' contour, then a raster image. If SelezionaSingoloPuntoTopo returns False, nothing else
        ' is tried.
        Dim w As AppWindowIDs.ActiveWindowEnum = Me.getActiveWindow
        Dim d As CubeDocument = getActiveDocument()
        Dim l As CubeLayers = d.GetLayers
        Dim TopoPoints As CubePuntiTopo = d.GetPuntiTopo
        Dim Contorni As CubeContorni = d.GetContorni
        Dim gRaster As CubeEntRaster = d.GetEntRaster

        Dim k As Integer
        Dim i As Integer

        Dim ptTmp3D As co3d
        Dim noz As Short
        Dim kTmp As Integer, iTmp As Integer
        Dim xSchermo As Single, ySchermo As Single
        Dim iii As Short
        If Me.CmdIS.VarCmdS = 1 Then
            'siamo entrati nella selezione
            If Me.SelezionaSingoloPuntoTopo(StriCmd, ptTmp3D, noz, kTmp) Then
                If kTmp > 0 Then
                    ' Undo record layout is three Shorts: the DefaultLayer element type, the
                    ' window id, and the active layer index before the change. It is written and
                    ' closed before SetActiveLayerIndex, so undo can restore the previous layer.
                    ReindirFileUndo()
                    MemUndo.Write(CShort(UndoStack.ElementType.DefaultLayer))
                    MemUndo.Write(CShort(w))
                    Dim lActive As Short = d.GetActiveLayerIndex
                    MemUndo.Write(lActive)
                    MemUndo.Close()

                    d.SetActiveLayerIndex(TopoPoints.PointByIndex(kTmp).Layer)
                    ' Refreshes the layer list so the UI shows the newly active layer.
                    Me.PopolaListaLayer()


                ElseIf Me.SelezionaSingolaEntCAD(entGrafiche, StriCmd, noz, kTmp, iTmp, ptTmp3D) Then
                    If kTmp > 0 Then
                        ReindirFileUndo()
                        MemUndo.Write(CShort(UndoStack.ElementType.DefaultLayer))
                        MemUndo.Write(CShort(w))
                        Dim lActive As Short = d.GetActiveLayerIndex
                        MemUndo.Write(lActive)
                        MemUndo.Close()

                        Dim entPlanCAD As Disegno = entGrafiche.EntDisPiantaByIndex(kTmp)
                        d.SetActiveLayerIndex(entPlanCAD.Layer)
                        Me.PopolaListaLayer()


                    ElseIf Me.SelezionaSingoloContorno(StriCmd, noz, kTmp, iTmp, ptTmp3D) Then
                        If kTmp > 0 Then
                            ReindirFileUndo()
                            MemUndo.Write(CShort(UndoStack.ElementType.DefaultLayer))
                            MemUndo.Write(CShort(w))
                            Dim lActive As Short = d.GetActiveLayerIndex
                            MemUndo.Write(lActive)
                            MemUndo.Close()

                            Dim mCont As Contorno = Contorni.ContornoByIndex(kTmp)
                            d.SetActiveLayerIndex(mCont.layer)
                            Me.PopolaListaLayer()


                        Else
                            ' Raster images are looked up only in the 2D CAD window. The picked
                            ' real coordinates are converted to screen coordinates, and
                            ' IndiceImmagine returns -1 when no image lies under that point.
                            If w = AppWindowIDs.ActiveWindowEnum.CAD_Window Then


                                xSchermo = mCAD2DWindow.R2S2D.RealToScreenX(ptTmp3D.x)
                                ySchermo = mCAD2DWindow.R2S2D.RealToScreenY(ptTmp3D.y)

                                iii = mCAD2DWindow.IndiceImmagine(xSchermo, ySchermo)

                                If iii <> -1 Then
                                    ReindirFileUndo()
                                    MemUndo.Write(CShort(UndoStack.ElementType.DefaultLayer))
                                    MemUndo.Write(CShort(w))
                                    Dim lActive As Short = d.GetActiveLayerIndex
                                    MemUndo.Write(lActive)
                                    MemUndo.Close()

                                    Dim ImgRaster As RasterImage = gRaster.EntRasterByIndex(iii)
                                    d.SetActiveLayerIndex(ImgRaster.Layer)
                                    Me.PopolaListaLayer()

                                End If

                            End If

                        End If

                    End If

                End If
            End If
        End If

    End Sub

    'attiva tutti i layer
    Friend Sub AttivaTuttiLayer()
        ' MemUndoPropLayer is called before SetAllVisible, so the undo data holds the layer
        ' properties as they were before every layer was made visible.
        Dim l As CubeLayers = getActiveDocument.GetLayers

        MemUndoPropLayer()

        l.SetAllVisible(True)

        Me.PopolaListaLayer()

        RigeneraGrafica(False)

    End Sub

    ''' <summary>
    ''' Mirrors AttivaTuttiLayer: layer properties are stored for undo, all layers are unlocked,
    ''' then the layer list and the graphics are refreshed.
    ''' </summary>
    Friend Sub SbloccaTuttiLayer()
        Dim l As CubeLayers = getActiveDocument.GetLayers

        MemUndoPropLayer()

        l.SetAllLocked(False)

        Me.PopolaListaLayer()

        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' Appends one entity record to the already-open undo stream and increments kk. Callers later
    ''' write kk into the record-count slot they reserved in the header. Record order: index ii,
    ''' entity type as Short, colour, flags, layer, Num, block number, thickness, line type, the two
    ''' strings, the vertex count, then the coordinates.
    ''' </summary>
    Public Sub MemorizzaDatiUndoCAD(ByRef kk As Integer, ByVal EntCAD As Disegno, ByVal ii As Integer)
        Dim j As Integer

        kk = kk + 1
        MemUndo.Write(ii)
        MemUndo.Write(CShort(EntCAD.EntityType))
        MemUndo.Write(EntCAD.Colore)
        MemUndo.Write(EntCAD.Flags)
        MemUndo.Write(EntCAD.Layer)
        MemUndo.Write(EntCAD.Num)
        MemUndo.Write(EntCAD.NumBlocco)
        MemUndo.Write(EntCAD.Spessore)
        MemUndo.Write(EntCAD.TipoLin)

        ' A Nothing string is written as an empty string, so the record always holds a string at
        ' this position.
        If IsNothing(EntCAD.Stri) Then
            MemUndo.Write("")
        Else
            MemUndo.Write(EntCAD.Stri)
        End If
        If IsNothing(EntCAD.StriNomi) Then
            MemUndo.Write("")
        Else
            MemUndo.Write(EntCAD.StriNomi)
        End If


        Dim vertici As Integer = EntCAD.GetVertexCount
        MemUndo.Write(vertici)
        ' The loop runs from 0 to vertici inclusive, so it writes vertici + 1 coordinate triples
        ' after the count. For example, a count of 3 writes 4 x/y/z triples, and any reader must
        ' consume the same number.
        For j = 0 To vertici
            MemUndo.Write(EntCAD.get_VertexCoords(j).x)
            MemUndo.Write(EntCAD.get_VertexCoords(j).y)
            MemUndo.Write(EntCAD.get_VertexCoords(j).z)
        Next

    End Sub


    ''' <summary>
    ''' Resolves a line type name to its index in the active document's line table.
    ''' </summary>
    Private Function TipolinByName(ByVal NomeTipoLin As String) As Short
        Return getActiveDocument.GetLineTable.LineTypeIndexByName(NomeTipoLin)
    End Function

    'imposta caposaldo
    Friend Sub ImpostaCaposaldo(ByVal StriCmd As String)
        ' Stages work as follows. Stage 1 selects topo points. Stage 2 runs on OK and needs an
        ' active point selection. Stage 3 picks the benchmark point. Stage 4 reads its elevation
        ' and shifts every selected point by the same amount.
        Dim w As AppWindowIDs.ActiveWindowEnum = Me.getActiveWindow
        Dim d As CubeDocument = getActiveDocument()
        Dim l As CubeLayers = d.GetLayers
        Dim TopoPoints As CubePuntiTopo = d.GetPuntiTopo
        Dim pts As CubePuntoTopo

        Dim k As Integer
        Dim i As Integer

        Dim ptTmp3D As co3d
        Dim dTmp As Double
        Dim noz As Short
        Dim kTmp As Integer
        Dim fErr As Boolean


        If Me.CmdIS.VarCmdS = 1 Then
            'siamo entrati nella selezione
            Me.SelezionePuntiTopo(StriCmd)
        ElseIf Me.CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then

            If Not Me.SelezioneAttiva(2) Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1396), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Dropping back to stage 1 lets the user keep selecting points instead of aborting
                ' the command.
                Me.CmdIS.VarCmdS -= 1
                Exit Sub
            Else
                Me.LblIstruz.Text = MsgLoaderImp.GetMsg(1802)
                Me.CmdIS.VarCmdS = 3
                Me.CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(1070) 'new point

            End If

        ElseIf Me.CmdIS.VarCmdS = 3 Then
            'acquisizione numero punto come caposaldo
            If Me.SelezionaSingoloPuntoTopo(StriCmd, ptTmp3D, noz, kTmp) Then
                If kTmp > 0 Then
                    Me.CmdIS.VarCmdS = 4
                    Me.CmdIS.VarCmdOpDef = ""
                    'salvo il punto caposaldo nella variabile globale della prima coordinata del comando
                    CmdExternalData.LocalVarInteger(0) = kTmp
                    ' The benchmark index stored at stage 3 is reused here to show its name, and
                    ' again at stage 4 to read its current elevation.
                    Me.LblIstruz.Text = MsgLoaderImp.GetMsg(1803) & " (" & TopoPoints.PointByIndex(CmdExternalData.LocalVarInteger(0)).Nome & ")"
                End If
            End If

        ElseIf Me.CmdIS.VarCmdS = 4 Then
            'acquisizione di valore di quota caposaldo

            If EstraiCoordinate(StriCmd, ptTmp3D, noz, dTmp, "") Then

                ' Turns the typed elevation into an offset from the benchmark's current z. For
                ' example, a typed 105.0 against a benchmark z of 102.5 gives 2.5, which is then
                ' added to every selected point.
                dTmp = dTmp - TopoPoints.PointByIndex(CmdExternalData.LocalVarInteger(0)).Pos.z

                ReindirFileUndo()
                MemUndo.Write(CShort(UndoStack.ElementType.TopoPointsZModifyAll))
                MemUndo.Write(CShort(w))
                ' The header is two Shorts, which occupy bytes 0 to 3. Skipping 4 bytes reserves
                ' room for the Integer record count at byte 4, which is filled in after the loop.
                MemUndo.Seek(4, IO.SeekOrigin.Current)

                i = 0
                fErr = False
                For k = 1 To TopoPoints.GetCount
                    pts = TopoPoints.PointByIndex(k)
                    If pts.Sel Then
                        MemorizzaDatiUndoPuntiTopo(i, pts, k)
                        ' The new coordinates take avgPos for x and y, but z is Pos.z plus the
                        ' offset. Each point is stored with AddFixedCoords and then deselected.
                        Dim pNew3D As co3d = pts.avgPos
                        pNew3D.z = pts.Pos.z + dTmp
                        pts.AddFixedCoords(False, pNew3D)
                        pts.Sel = False
                    End If
                Next

                MemUndo.Seek(4, IO.SeekOrigin.Begin)
                MemUndo.Write(i)
                MemUndo.Close()

                ' Contours are reprocessed after the point elevations have changed.
                ElaboraTuttiContorni()

                If fErr Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1801), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                ' Returns to stage 1 with OK as the default, ready for a new selection.
                Me.LblIstruz.Text = MsgLoaderImp.GetMsg(1255)
                Me.CmdIS.VarCmdS = 1
                Me.CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601) 'ok

                Cursor.Current = Cursors.Default

                RigeneraGrafica(False)

            End If
        End If
    End Sub

    'crea serie rettangolare
    Friend Sub CreaSerieRettangolareCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        ' Stage 1 selects CAD entities and stage 2 confirms the selection. Stage 3 takes the base
        ' point and stage 4 the second point. Stages 5 and 6 take the column and row spacing,
        ' stage 7 the row count, and stage 8 the column count, after which the copies are made.
        Dim w As AppWindowIDs.ActiveWindowEnum = Me.getActiveWindow
        Dim d As CubeDocument = getActiveDocument()
        Dim l As CubeLayers = d.GetLayers
        Dim TopoPoints As CubePuntiTopo = d.GetPuntiTopo

        Dim k As Integer
        Dim i As Integer

        Dim ptTmp3D As co3d
        Dim noz As Short

        Dim x As Double, y As Double, z As Double

        If Me.CmdIS.VarCmdS = 1 Then
            'siamo entrati nella selezione
            Me.SelezionaSoloCAD(StriCmd, entGrafiche, 0)

        ElseIf Me.CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then 'ok

            If Not Me.SelezioneAttiva(1) Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1430), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) 'nessuna entità selezionata
                Me.CmdIS.VarCmdS -= 1
                Exit Sub
            Else
                Me.CmdIS.VarCmdS = 3
                Me.LblIstruz.Text = MsgLoaderImp.GetMsg(1524)
                Me.CmdIS.VarCmdOpDef = ""
            End If


        ElseIf Me.CmdIS.VarCmdS = 3 Then 'acquisizione guida X2 / direzione

            Dim dTmp As Double = 0

            If EstraiCoordinate(StriCmd, ptTmp3D, noz, dTmp, "") Then
                CmdExternalData.P1Click = ptTmp3D
                LblIstruz.Text = MsgLoaderImp.GetMsg(1526)
                Me.CmdIS.VarCmdS = 4
                CmdIS.VarCmdOpDef = ""
            End If

        ElseIf Me.CmdIS.VarCmdS = 4 Then 'acquisizione puntamento
            Cursor.Current = Cursors.WaitCursor
            Dim dTmp As Double = 0

            If EstraiCoordinate(StriCmd, ptTmp3D, noz, dTmp, "") Then
                If noz = 0 Then
                    mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, ptTmp3D.x, ptTmp3D.y, ptTmp3D.z, 0)
                End If
                ' P2Click holds the vector from the base point to the second point, not an
                ' absolute position. For example, base (10,10) and second point (15,10) give
                ' (5,0), which is the displacement of the first copy.
                CmdExternalData.P2Click.x = ptTmp3D.x - CmdExternalData.P1Click.x
                CmdExternalData.P2Click.y = ptTmp3D.y - CmdExternalData.P1Click.y
                CmdExternalData.P2Click.z = ptTmp3D.z - CmdExternalData.P1Click.z
                LblIstruz.Text = MsgLoaderImp.GetMsg(1817)
                Me.CmdIS.VarCmdS = 5
                CmdIS.VarCmdOpDef = ""
            End If

        ElseIf Me.CmdIS.VarCmdS = 5 Then 'acquisizione della distanza tra le colonne (passo in X)
            If EstraiCoordinate(StriCmd, ptTmp3D, noz, CmdExternalData.LocalVarDouble(0), "") Then
                ' The spacing is kept in LocalVarSingle because LocalVarDouble(0) is reused as the
                ' input buffer by every later stage.
                CmdExternalData.LocalVarSingle(0) = CmdExternalData.LocalVarDouble(0)
                LblIstruz.Text = MsgLoaderImp.GetMsg(1818)
                Me.CmdIS.VarCmdS = 6
                CmdIS.VarCmdOpDef = ""
            End If

        ElseIf Me.CmdIS.VarCmdS = 6 Then 'acquisizione della distanza tra le righe (passo in Y)
            If EstraiCoordinate(StriCmd, ptTmp3D, noz, CmdExternalData.LocalVarDouble(0), "") Then
                CmdExternalData.LocalVarSingle(1) = CmdExternalData.LocalVarDouble(0)
                LblIstruz.Text = MsgLoaderImp.GetMsg(1819)
                Me.CmdIS.VarCmdS = 7
                CmdIS.VarCmdOpDef = ""
            End If

        ElseIf Me.CmdIS.VarCmdS = 7 Then 'acquisizione del numero di righe
            ' Only counts from 1 to 32500 are accepted; any other value leaves the stage at 7 for
            ' re-entry. Assigning the Double to an Integer rounds it, so 2.5 becomes 2 and 3.6
            ' becomes 4.
            If EstraiCoordinate(StriCmd, ptTmp3D, noz, CmdExternalData.LocalVarDouble(0), "") AndAlso Not (Val(CmdExternalData.LocalVarDouble(0)) < 1 Or Val(CmdExternalData.LocalVarDouble(0)) > 32500) Then
                CmdExternalData.LocalVarInteger(0) = CmdExternalData.LocalVarDouble(0)
                LblIstruz.Text = MsgLoaderImp.GetMsg(1820)
                Me.CmdIS.VarCmdS = 8
                CmdIS.VarCmdOpDef = ""
            End If

        ElseIf Me.CmdIS.VarCmdS = 8 Then 'acquisizione del numero di colonne

            If EstraiCoordinate(StriCmd, ptTmp3D, noz, CmdExternalData.LocalVarDouble(0), "") AndAlso Not (Val(CmdExternalData.LocalVarDouble(0)) < 1 Or Val(CmdExternalData.LocalVarDouble(0)) > 32500) Then

                CmdExternalData.LocalVarInteger(1) = CmdExternalData.LocalVarDouble(0)

                Cursor.Current = Cursors.WaitCursor

                Dim dCount As Integer = entGrafiche.GetCount
                Dim s As Integer = 0
                ' The CADCopy undo record stores the entity count from before any copy is added.
                ' The record is closed before copying starts.
                ReindirFileUndo()
                MemUndo.Write(CShort(UndoStack.ElementType.CADCopy))
                MemUndo.Write(CShort(w))
                MemUndo.Write(dCount)
                MemUndo.Close()

                For k = 1 To dCount
                    If entGrafiche.EntDisPiantaByIndex(k).Sel Then
                        s += 1
                    End If
                Next

                ' If no CAD entity is selected, nothing is copied and the command stays at stage
                ' 8.
                If s <> 0 Then
                    x = CmdExternalData.P2Click.x
                    y = CmdExternalData.P2Click.y
                    z = 0

                    ' Rows are the outer loop and columns the inner one. x restarts at P2Click.x
                    ' for each row and grows by the column spacing, while y grows by the row
                    ' spacing once per row, and z stays 0. For example, offset (5,0), spacings 10
                    ' and 20, and 2 rows by 3 columns give x values 5, 15, 25 and y values 0, 20,
                    ' for six copies. The originals stay where they are.
                    For i = 1 To CmdExternalData.LocalVarInteger(0)
                        x = CmdExternalData.P2Click.x
                        For j As Integer = 1 To CmdExternalData.LocalVarInteger(1)
                            ' The count is re-read on every pass, so the list includes earlier
                            ' copies. Those copies were deselected as they were created, so only
                            ' the still-selected originals are copied again.
                            dCount = entGrafiche.GetCount
                            Dim rBase() As Short = New Short() {0}
                            Dim rCurr() As Short = New Short() {0}
                            ' Fresh rBase and rCurr arrays are filled by MemoryBlock for each copy
                            ' pass. They are passed to NewBlockNumber, which gives copied entities
                            ' that have a nonzero block number a new block number.
                            MemoryBlock(entGrafiche, rBase, rCurr)
                            s = 0
                            For k = 1 To dCount
                                Dim ent As Disegno = entGrafiche.EntDisPiantaByIndex(k)
                                If ent.Sel Then
                                    s += 1
                                    Dim EntCopiaCAD As Disegno = CreaCopiaEntCAD(ent, ent.EntityType, True)
                                    EntCopiaCAD.TranslateVertices(x, y, z)
                                    If EntCopiaCAD.NumBlocco <> 0 Then
                                        EntCopiaCAD.NumBlocco = NewBlockNumber(EntCopiaCAD.NumBlocco, rBase, rCurr)
                                    End If
                                    EntCopiaCAD.Sel = False
                                End If
                            Next
                            x = x + CmdExternalData.LocalVarSingle(0)
                        Next
                        y = y + CmdExternalData.LocalVarSingle(1)
                    Next

                    ' Topo points take no part in the array. If any are selected, a warning is
                    ' shown and their selection is cleared.
                    If Me.SelezioneAttiva(2) Then

                        MessageBox.Show(MsgLoaderImp.GetMsg(1821), MsgLoaderImp.GetMsg(1816), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        TopoPoints.UnselectAll()
                    End If

                    'toglie la selezione alle entità selezionate
                    Dim dd As Integer = entGrafiche.GetCount
                    For k = 1 To dd
                        entGrafiche.EntDisPiantaByIndex(k).Sel = False
                    Next

                    Me.LblIstruz.Text = MsgLoaderImp.GetMsg(1208)
                    Me.CmdIS.VarCmdS = 1
                    Me.CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601) 'ok

                    Windows.Forms.Cursor.Current = Cursors.Default

                    RigeneraGrafica(False)
                End If

            End If

        End If


    End Sub

    ''' <summary>
    ''' AddToEntityList chooses between CloneEx and CloneExNoAddToEntityList. The rectangular array
    ''' passes True, so its copies join the entity list and are counted by later GetCount calls.
    ''' </summary>
    Public Shared Function CreaCopiaEntCAD(ByVal EntORIG As Disegno, ByVal NewEntType As EntityTypeEnum, ByVal AddToEntityList As Boolean) As Disegno
        If AddToEntityList Then
            Return EntORIG.CloneEx(NewEntType)
        Else
            Return EntORIG.CloneExNoAddToEntityList(NewEntType)
        End If
    End Function

    Public Shared Function CreaCopiaEntCADNoAddToEntityList(ByVal EntORIG As Disegno, ByVal NewEntType As EntityTypeEnum) As Disegno
        Return EntORIG.CloneExNoAddToEntityList(NewEntType)
    End Function

    'aggiorna quotature
    Friend Sub AggiornaQuotature(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        ' Stage 1 selects CAD entities. Stage 2, on OK, needs a selection for SelezioneAttiva(7)
        ' or steps back. It then rebuilds each selected dimension from the current dimension
        ' settings and reapplies the current style to altimetric symbols. Other selected entities
        ' are only deselected.
        Dim w As AppWindowIDs.ActiveWindowEnum = Me.getActiveWindow

        Dim k As Integer
        Dim i As Integer

        If Me.CmdIS.VarCmdS = 1 Then
            'siamo entrati nella selezione
            Me.SelezionaSoloCAD(StriCmd, entGrafiche, 0)
        ElseIf Me.CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then 'ok

            If Not Me.SelezioneAttiva(7) Then
                MessageBox.Show(MsgLoaderImp.GetMsg(2714), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) 'nessuna quotatura selezionata
                Me.CmdIS.VarCmdS -= 1
            Else
                ReindirFileUndo()
                MemUndo.Write(CShort(UndoStack.ElementType.DimensionsSet))
                MemUndo.Write(CShort(w))
                ' As in ImpostaCaposaldo, bytes 4 to 7 are reserved for the record count, which is
                ' written once every entity has been processed.
                MemUndo.Seek(4, IO.SeekOrigin.Current)

                i = 0
                For k = 1 To entGrafiche.GetCount
                    Dim lEnt As Disegno = entGrafiche.EntDisPiantaByIndex(k)
                    If lEnt.Sel Then
                        If lEnt.Tipo = EntityTypeEnum.Dimension Then
                            ' The undo data is stored before MemorizzaVariabiliQuotatura and
                            ' CostruisciQuotatura change the entity, so it keeps the old geometry.
                            ' Each call also increments i.
                            MemorizzaDatiUndoCAD(i, lEnt, k)
                            MemorizzaVariabiliQuotatura(lEnt)
                            CostruisciQuotatura(lEnt)
                        ElseIf lEnt.Tipo = EntityTypeEnum.AltimetricSymbol Then
                            MemorizzaDatiUndoCAD(i, lEnt, k)
                            lEnt.TipoLin = Me.DMTpSimbQt
                            ' For altimetric symbols, the text height is kept in vertex 0's x
                            ' divided by 1000, so a DMHText of 250 is stored as 0.25. Vertex 0's y
                            ' holds the symbol type.
                            lEnt.SetVertexX(0, Me.DMHText / 1000)
                            lEnt.SetVertexY(0, Me.DMSimbQt)
                            lEnt.StriNomi = Me.DMFont
                            CostruisciQuotaturaAltim(lEnt, lEnt.Stri)

                        End If
                        lEnt.Sel = False
                    End If
                Next

                MemUndo.Seek(4, IO.SeekOrigin.Begin)
                MemUndo.Write(i)
                MemUndo.Close()

                RigeneraGrafica(False)

                LblIstruz.Text = MsgLoaderImp.GetMsg(1211)
                Me.CmdIS.VarCmdS = 1
                Me.CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601) 'ok

            End If

        End If
    End Sub

End Class

' Holds command handlers and helpers of the main ribbon form for listing entity data, editing
' polylines and 3D faces, building a terrain model and reading elevations. The interactive
' commands are state machines: each call reads the step in Me.CmdIS.VarCmdS, consumes one input
' string, and either advances the step or resets it to 1. Data that must survive between calls is
' parked in CmdExternalData, such as the first picked point or the index of the first picked face.
' Commands that change the drawing finish with RigeneraGrafica(False) so the views show the
' result. The private helpers work on a single entity or point: the hover info lists, the polyline
' loop removal, the face areas and the elevation lookups.
Imports CubeOfficeAppCore.var_global
Imports CubeOfficeAppCore.AppWindowIDs
Imports CubeDoc.Types
Imports CubeDoc
Imports CubeOfficeAppCore.MsgLoaderImp
Imports CubeOfficeAppCore.ThpCAD
Imports CubeOfficeAppCore.CmdInputState
Imports CubeOfficeAppCore.RhinHelpers

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef


#Region "Quote"

#End Region 'Quote

#Region "ListaEntita"

    ''' <summary>
    ''' Two-step command that writes a text report of every selected plan entity and topographic
    ''' point to listaent.txt in the temp folder and opens it in the editor.
    ''' </summary>
    Friend Sub ListaEntita(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim ActWin As ActiveWindowEnum = getActiveWindow()
        Dim doc As CubeDocument = getActiveDocument()
        Dim Layers As CubeLayers = doc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = doc.GetPuntiTopo()

        Dim i As Integer
        Dim strLista As String
        Dim NumPunti, NumEnt As Integer

        ' Step 1 is the selection phase; SelezioneGenerale handles the pick and this call ends
        ' there.
        If Me.CmdIS.VarCmdS = 1 Then
            Me.SelezioneGenerale(StriCmd, 1, 0)
            Exit Sub
        End If
        ' Step 2 only acts when the input equals localized message 601, the same text restored as
        ' the default option at the end, so any other input in step 2 does nothing.
        If Me.CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then
            ' With nothing selected, the step is dropped back by one so the user returns to
            ' selecting; the warning text differs between the 3D CAD window and the others.
            If Not SelezioneAttiva(3) Then
                If ActWin = ActiveWindowEnum.DocumentoCAD3D Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1430), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.CmdIS.VarCmdS -= 1
                    Exit Sub
                End If
                MessageBox.Show(MsgLoaderImp.GetMsg(1416), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.CmdIS.VarCmdS -= 1
                Exit Sub
            End If
            ' Any earlier report is removed so the file holds only this run's listing.
            If System.IO.File.Exists(mStrTempFolder & "listaent.txt") Then
                System.IO.File.Delete(mStrTempFolder & "listaent.txt")
            End If
            ' Encoding.Default writes with the system ANSI code page, not UTF-8.
            Dim FileLista As New System.IO.StreamWriter(mStrTempFolder & "listaent.txt", False, System.Text.Encoding.Default)
            strLista = MsgLoaderImp.GetMsg(2808)
            FileLista.WriteLine(strLista)
            FileLista.WriteLine("")
            NumEnt = entGrafiche.GetCount()
            ' Entities are indexed from 1 to GetCount().
            For i = 1 To NumEnt
                Dim EntCad As Disegno = entGrafiche.EntDisPiantaByIndex(i)
                ' Each listed entity is deselected as it is written, so the selection is used up
                ' by the report.
                If EntCad.Sel Then
                    EntCad.Sel = False
                    ' Kind 2 asks StringaListEntPianta for a plan entity description; only a
                    ' non-empty strLista is written, followed by a blank separator line.
                    Me.StringaListEntPianta(strLista, 2, i)          'Entita' di piano
                    If strLista <> "" Then
                        FileLista.WriteLine(strLista)
                        FileLista.WriteLine("")
                    End If
                End If
            Next i
            ' Topographic points come after the entities in the report and use kind 1.
            NumPunti = PuntiTopo.GetCount()
            For i = 1 To NumPunti
                Dim PuntoTopo As CubePuntoTopo = PuntiTopo.PointByIndex(i)
                If PuntoTopo.Sel Then
                    PuntoTopo.Sel = False
                    Me.StringaListEntPianta(strLista, 1, i)          'Punto Topografico
                    If strLista <> "" Then
                        FileLista.WriteLine(strLista)
                        FileLista.WriteLine("")
                    End If
                End If
            Next i
            ' The writer is closed before the editor opens the same path, so all text is flushed
            ' to disk first.
            FileLista.Close()
            FileLista.Dispose()
            ' The editor runs inside Using so it is disposed once VisualizzaEditor returns.
            Using Editor As New ThEditor.ShowEditor
                Dim Params As New ThEditor.ShowEditor.VisualizzaEditorParams
                Params.Filename = mStrTempFolder & "listaent.txt"
                Params.Tipo = 4
                Editor.VisualizzaEditor(Params)
            End Using
            ' Redrawing clears the selection highlights removed in the loops above.
            RigeneraGrafica(False)
            ' Resetting to step 1 with message 601 as the default lets the command run again
            ' straight away.
            Me.CmdIS.VarCmdS = 1
            Me.CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)
        End If
    End Sub

#End Region 'ListaEntita

    ''' <summary>
    ''' Shows a hover info list for whatever lies under the mouse in the 2D plan view, testing in
    ''' priority order: topographic point (kind 1), plan entity (kind 2), contour (kind 3), image
    ''' (kind 4).
    ''' </summary>
    Private Sub IntelliListCAD2D()
        Dim doc As CubeDocument = getActiveDocument()
        Dim Layers As CubeLayers = doc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = doc.GetPuntiTopo()

        Dim Indice, IndiceList As Integer
        ' Cursor.Position is in screen coordinates; PointToClient makes it relative to the plan
        ' picture box, so negative values mean the cursor is left of or above it.
        Dim Punto As System.Drawing.Point = Me.mCAD2DWindow.PicCADPianta.PointToClient(Cursor.Position)
        Dim strLista As String = ""

        ' Nothing is shown when the cursor is outside the top-left bounds of the picture.
        If Punto.X >= 0 And Punto.Y >= 0 Then
            ' Indice starts at 0 and is set above 0 only on a hit, so each later test runs only
            ' when the earlier ones found nothing.
            Me.mCAD2DWindow.RicercaPuntiTopo2D(Punto.X, Punto.Y, Indice)
            If Indice > 0 Then
                Me.StringaListEntPianta(strLista, 1, Indice)            'Punto Topografico
                If strLista <> "" Then
                    Dim Punto2 As CubePuntoTopo = PuntiTopo.PointByIndex(Indice)
                    ' A point with a non-empty Risorsa passes it along with the text; every other
                    ' case passes an empty string.
                    If Punto2.Risorsa <> "" Then
                        PosizionaFormIntelliList(strLista, Punto2.Risorsa)
                    Else
                        PosizionaFormIntelliList(strLista, "")
                    End If
                End If
            Else
                ' The final 0 argument and IndiceList are passed to SelezioneCAD exactly as in
                ' QuotaDaFaccia3D; only Indice is used here.
                Me.mCAD2DWindow.SelezioneCAD(Punto.X, Punto.Y, Indice, IndiceList, 0)
                If Indice > 0 Then
                    Me.StringaListEntPianta(strLista, 2, Indice)        'Entita' di piano
                    If strLista <> "" Then
                        PosizionaFormIntelliList(strLista, "")
                    End If
                Else
                    ' Contours are tried only when neither a point nor an entity is under the
                    ' cursor.
                    Me.mCAD2DWindow.SelezionaContorno(Punto.X, Punto.Y, Indice, IndiceList)
                    If Indice > 0 Then
                        Me.StringaListEntPianta(strLista, 3, Indice)    'Contorno
                        If strLista <> "" Then
                            PosizionaFormIntelliList(strLista, "")
                        End If
                    Else
                        ' IndiceImmagine returns the image index directly rather than through a
                        ' ByRef argument; 0 means no image.
                        Indice = Me.mCAD2DWindow.IndiceImmagine(Punto.X, Punto.Y)
                        If Indice > 0 Then
                            Me.StringaListEntPianta(strLista, 4, Indice)    'Immagine
                            If strLista <> "" Then
                                PosizionaFormIntelliList(strLista, "")
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Same lookup as IntelliListCAD2D for the 3D view, using its picture box and 3D search
    ''' methods; it stops after contours and has no image step.
    ''' </summary>
    Private Sub IntelliListCAD3D()
        Dim doc As CubeDocument = getActiveDocument()
        Dim Layers As CubeLayers = doc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = doc.GetPuntiTopo()

        Dim Indice, IndiceList As Integer
        Dim Punto As System.Drawing.Point = Me.mCAD3DWindow.PicCAD3D.PointToClient(Cursor.Position)
        Dim strLista As String = ""

        If Punto.X >= 0 And Punto.Y >= 0 Then
            ' A topographic point hit wins over everything else; the Return statements stop the
            ' search after the first match.
            Me.mCAD3DWindow.RicercaPuntiTopo3D(Punto.X, Punto.Y, Indice)
            If Indice > 0 Then
                Me.StringaListEntPianta(strLista, 1, Indice)            'Punto Topografico
                If strLista <> "" Then
                    Dim Punto2 As CubePuntoTopo = PuntiTopo.PointByIndex(Indice)
                    If Punto2.Risorsa <> "" Then
                        PosizionaFormIntelliList(strLista, Punto2.Risorsa)
                    Else
                        PosizionaFormIntelliList(strLista, "")
                    End If
                End If
                ' Returning here also skips the entity and contour tests when the point yields no
                ' text.
                Return
            Else
                ' Reached only when no topographic point is under the cursor.
                Me.mCAD3DWindow.SelezioneCAD3D(Punto.X, Punto.Y, Indice, IndiceList, 0)
                If Indice > 0 Then
                    Me.StringaListEntPianta(strLista, 2, Indice)        'Entita' di piano
                    If strLista <> "" Then
                        PosizionaFormIntelliList(strLista, "")
                    End If
                    Return
                Else
                    ' Contours are the last candidate; no hit means nothing is shown.
                    Me.mCAD3DWindow.SelezionaContorno3D(Punto.X, Punto.Y, Indice, IndiceList)
                    If Indice > 0 Then
                        Me.StringaListEntPianta(strLista, 3, Indice)    'Contorno
                        If strLista <> "" Then
                            PosizionaFormIntelliList(strLista, "")
                        End If
                        Return
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes loops from a polyline: where two non-adjacent segments cross, the vertex after the
    ''' first segment moves to the crossing and the vertices of the loop between are deleted.
    ''' </summary>
    Private Sub EliminaFioccoPoli(ByRef PoliLine As CubeDoc.Types.Disegno)
        ' Fewer than 4 vertices give at most 2 segments, which are adjacent, so no loop can exist.
        If PoliLine.Num < 4 Then Exit Sub
        ' Short counters limit this routine to vertex counts up to 32767.
        Dim i, j, k As Short
        Dim RitornoDati As Boolean = False
        Dim xR, yR As Double
        ' Zeroed(k) marks vertices already cut out by an earlier loop so no later test uses them;
        ' the array covers indexes 0 to Num.
        Dim Zeroed(PoliLine.Num) As Boolean
        ' Segment i runs from vertex i to i+1; Num - 3 is the last start that still leaves a
        ' non-adjacent segment after it.
        For i = 1 To PoliLine.Num - 3
            If Zeroed(i) Or Zeroed(i + 1) Then Continue For
            ' Starting at i + 2 skips the neighbouring segment, which always shares a vertex with
            ' segment i.
            For j = i + 2 To PoliLine.Num - 1
                If Zeroed(j) Or Zeroed(j + 1) Then Continue For
                ' When real_intersection reports a crossing, xR and yR hold the crossing point
                ' used below.
                If real_intersection(PoliLine.VertexCoords(i).x, PoliLine.VertexCoords(i).y, PoliLine.VertexCoords(i + 1).x, PoliLine.VertexCoords(i + 1).y, PoliLine.VertexCoords(j).x, PoliLine.VertexCoords(j).y, PoliLine.VertexCoords(j + 1).x, PoliLine.VertexCoords(j + 1).y, xR, yR) = True Then
                    ' On a closed polyline (Flags = 1) the first and last segments meet at the
                    ' closing vertex, so that pair is not a loop and is skipped.
                    If PoliLine.Flags = 1 AndAlso i = 1 And j + 1 = PoliLine.Num Then Exit For
                    ' Example with Num = 6 where segment 1-2 crosses segment 4-5: vertex 2 moves
                    ' to the crossing, vertices 3 and 4 are zeroed, and compaction leaves the
                    ' vertices 1, crossing, 5, 6.
                    PoliLine.SetVertexX(i + 1, xR)
                    PoliLine.SetVertexY(i + 1, yR)
                    Dim ZInterp As Double = 0.0#
                    Dim Con2 As Short = 0
                    ' The new vertex takes the mean z of the vertices from i+1 to j that are not
                    ' at the origin; if all of them are at the origin, the z of vertex i+1 is left
                    ' as it was.
                    For k = i + 1 To j
                        If PoliLine.VertexCoords(k).x <> 0.0# Or PoliLine.VertexCoords(k).y <> 0.0# Or PoliLine.VertexCoords(k).z <> 0.0# Then
                            Con2 += 1
                            ZInterp = ZInterp + PoliLine.VertexCoords(k).z
                        End If
                    Next k
                    If Con2 > 0 Then PoliLine.SetVertexZ(i + 1, ZInterp / Con2)
                    ' Vertices strictly inside the loop are set to 0,0,0, which is the marker that
                    ' the compaction pass below removes.
                    For k = i + 2 To j
                        PoliLine.SetVertexCoords(k, 0, 0, 0)
                        Zeroed(k) = True
                    Next k
                    RitornoDati = True
                End If
            Next j
        Next i
        ' Compaction runs only if at least one loop was cut.
        If RitornoDati = True Then
L1:
            ' Any vertex exactly at 0,0,0 is removed, whether it was zeroed above or not. After
            ' each shift the scan restarts from vertex 1 via L1 because the indexes and Num have
            ' changed.
            For i = 1 To PoliLine.Num
                With PoliLine.VertexCoords(i)
                    If .x = 0 And .y = 0 And .z = 0 Then
                        If i = PoliLine.Num Then
                            PoliLine.SetVertexCount(PoliLine.Num - 1, True)
                        Else
                            ' Shifts the Num - i vertices after position i down by one place to
                            ' close the gap.
                            PoliLine.ShiftVertices(i + 1, i, PoliLine.Num - i)
                            PoliLine.SetVertexCount(PoliLine.Num - 1, True)
                            GoTo L1
                        End If
                    End If
                End With
            Next i
        End If

    End Sub


#Region "DTMdaSRTM3"

    ''' <summary>
    ''' Two-click command that takes two opposite corners of a rectangle and asks CalcDTM to build a
    ''' terrain model from SRTM3 data over that area.
    ''' </summary>
    Friend Sub DTMdaSRTM3(ByVal StriCmd As String)
        Dim ptin As CubeDoc.Types.co3d
        Dim tip As Short
        ' Step 1 stores the first corner in CmdExternalData.P1Click so it is still there when the
        ' next call handles step 2.
        If Me.CmdIS.VarCmdS = 1 Then
            ' Input that EstraiCoordinate cannot parse leaves the step unchanged, so the prompt
            ' simply repeats.
            If EstraiCoordinate(StriCmd, ptin, tip, 0.0#, "") = True Then
                CmdExternalData.P1Click = ptin
                Me.CmdIS.VarCmdS = 2
                Me.LblIstruz.Text = MsgLoaderImp.GetMsg(431)
                Me.CmdIS.VarCmdOpDef = ""
            End If
        ElseIf Me.CmdIS.VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, ptin, tip, 0.0#, "") = True Then
                ' ControlloDirezione is applied only when EstraiCoordinate reports tip 0.
                If tip = 0 Then
                    Me.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, ptin.x, ptin.y, ptin.z, 0)
                End If
                ' Coincident corners would give a zero-size area; the command stays in step 2 and
                ' waits for another second point.
                If PuntiCoincidenti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, ptin.x, ptin.y) = True Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(490), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                Dim Xmin, Xmax, Ymin, Ymax As Double
                ' The corners are sorted into a min/max box so the click order does not matter: P1
                ' = (100,50) and P2 = (40,80) give X 40..100 and Y 50..80.
                If ptin.x < CmdExternalData.P1Click.x Then
                    Xmin = ptin.x
                    Xmax = CmdExternalData.P1Click.x
                Else
                    Xmax = ptin.x
                    Xmin = CmdExternalData.P1Click.x
                End If
                If ptin.y < CmdExternalData.P1Click.y Then
                    Ymin = ptin.y
                    Ymax = CmdExternalData.P1Click.y
                Else
                    Ymax = ptin.y
                    Ymin = CmdExternalData.P1Click.y
                End If
                ' The last argument passed to DTMdaSRTM3 is False.
                Dim CalcoloDTM As New CubeOfficeAppCore.CalcDTM
                CalcoloDTM.DTMdaSRTM3(Xmin, Ymin, Xmax, Ymax, False)
                Me.RigeneraGrafica(False)
                ' Returning to step 1 with prompt 438 lets the user pick another area without
                ' restarting the command.
                Me.CmdIS.VarCmdS = 1
                Me.LblIstruz.Text = MsgLoaderImp.GetMsg(438)
                Me.CmdIS.VarCmdOpDef = ""
            End If
        End If
    End Sub

#End Region 'DTMdaSRTM3

#Region "Trasporta"

    ''' <summary>
    ''' Two-step command on two 3D faces that share an edge: it replaces the shared edge with the
    ''' other diagonal of the quadrilateral they form and rewrites both faces with an undo record.
    ''' </summary>
    Friend Sub InvertiFacce3D(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim PTX As CubeDoc.Types.co3d
        Dim Tip As Short
        Dim ind, indlist As Integer
        Dim Cnt1 As Short
        Dim Xreal, Yreal As Double
        Dim ActWin As ActiveWindowEnum = getActiveWindow()
        ' Step 1 accepts only a FACCE3D entity; its index is kept in
        ' CmdExternalData.LocalVarInteger(0) and it stays selected and highlighted while the
        ' second face is picked.
        If Me.CmdIS.VarCmdS = 1 Then
            If Me.SelezionaSingolaEntCAD(entGrafiche, StriCmd, Cnt1, ind, indlist, PTX) = True Then
                If ind > 0 Then
                    Dim Facciasacap As Disegno = entGrafiche.EntDisPiantaByIndex(ind)
                    If Facciasacap.Tipo <> EntityTypeEnum.FACCE3D Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1962), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    CmdExternalData.LocalVarInteger(0) = ind
                    Facciasacap.Sel = True
                    EvidenziaSelezione.Evidenzia(Me.DimFontTB, Me.CmdIS)
                    Me.CmdIS.VarCmdS = 2
                    Me.LblIstruz.Text = MsgLoaderImp.GetMsg(1963)
                End If
            End If
        ElseIf Me.CmdIS.VarCmdS = 2 Then
            ' Step 2 rejects picking the first face again or a non-face entity, without leaving
            ' step 2.
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, Cnt1, ind, indlist, PTX) = True Then
                If ind > 0 Then
                    If CmdExternalData.LocalVarInteger(0) = ind Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1964), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    Dim Facciares As Disegno = entGrafiche.EntDisPiantaByIndex(ind)
                    If Facciares.Tipo <> EntityTypeEnum.FACCE3D Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1962), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    ' ControCoin pairs coincident vertices: slots 1 and 2 hold the index in the
                    ' second face and in the first face for the first match, slots 3 and 4 for the
                    ' second match, and slots 5 and 6 the remaining vertex of each face.
                    Dim ControCoin(6) As Short
                    Dim CntPV As Short
                    Dim vert1 As Integer
                    Dim num3Dface As Disegno = entGrafiche.EntDisPiantaByIndex(CmdExternalData.LocalVarInteger(0))

                    ' Each of the nine vertex pairings is compared in plan only, with tolerance
                    ' var_global.Teta; z is ignored. CntPV rises by 2 per match, so 4 means
                    ' exactly two shared vertices.
                    If (System.Math.Abs(Facciares.VertexCoords(1).x - num3Dface.VertexCoords(1).x) < var_global.Teta And System.Math.Abs(Facciares.VertexCoords(1).y - num3Dface.VertexCoords(1).y) < var_global.Teta) Then
                        CntPV = CntPV + 2
                        ' A third matching pair (CntPV = 6) means the faces share more than one
                        ' edge, and the command stops with message 1965 while staying in step 2.
                        If CntPV > 4 Then
                            MessageBox.Show(MsgLoaderImp.GetMsg(1965), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                        ControCoin(CntPV - 1) = 1
                        ControCoin(CntPV) = 1
                    End If

                    If (System.Math.Abs(Facciares.VertexCoords(2).x - num3Dface.VertexCoords(2).x) < var_global.Teta And System.Math.Abs(Facciares.VertexCoords(2).y - num3Dface.VertexCoords(2).y) < var_global.Teta) Then
                        CntPV = CntPV + 2
                        If CntPV > 4 Then
                            MessageBox.Show(MsgLoaderImp.GetMsg(1965), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                        ControCoin(CntPV - 1) = 2
                        ControCoin(CntPV) = 2
                    End If

                    If (System.Math.Abs(Facciares.VertexCoords(3).x - num3Dface.VertexCoords(3).x) < var_global.Teta And System.Math.Abs(Facciares.VertexCoords(3).y - num3Dface.VertexCoords(3).y) < var_global.Teta) Then
                        CntPV = CntPV + 2
                        If CntPV > 4 Then
                            MessageBox.Show(MsgLoaderImp.GetMsg(1965), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                        ControCoin(CntPV - 1) = 3
                        ControCoin(CntPV) = 3
                    End If

                    If (System.Math.Abs(Facciares.VertexCoords(1).x - num3Dface.VertexCoords(2).x) < var_global.Teta And System.Math.Abs(Facciares.VertexCoords(1).y - num3Dface.VertexCoords(2).y) < var_global.Teta) Then
                        CntPV = CntPV + 2
                        If CntPV > 4 Then
                            MessageBox.Show(MsgLoaderImp.GetMsg(1965), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                        ControCoin(CntPV - 1) = 1
                        ControCoin(CntPV) = 2
                    End If

                    If (System.Math.Abs(Facciares.VertexCoords(2).x - num3Dface.VertexCoords(1).x) < var_global.Teta And System.Math.Abs(Facciares.VertexCoords(2).y - num3Dface.VertexCoords(1).y) < var_global.Teta) Then
                        CntPV = CntPV + 2
                        If CntPV > 4 Then
                            MessageBox.Show(MsgLoaderImp.GetMsg(1965), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                        ControCoin(CntPV - 1) = 2
                        ControCoin(CntPV) = 1
                    End If

                    If (System.Math.Abs(Facciares.VertexCoords(1).x - num3Dface.VertexCoords(3).x) < var_global.Teta And System.Math.Abs(Facciares.VertexCoords(1).y - num3Dface.VertexCoords(3).y) < var_global.Teta) Then
                        CntPV = CntPV + 2
                        If CntPV > 4 Then
                            MessageBox.Show(MsgLoaderImp.GetMsg(1965), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                        ControCoin(CntPV - 1) = 1
                        ControCoin(CntPV) = 3
                    End If

                    If (System.Math.Abs(Facciares.VertexCoords(3).x - num3Dface.VertexCoords(1).x) < var_global.Teta And System.Math.Abs(Facciares.VertexCoords(3).y - num3Dface.VertexCoords(1).y) < var_global.Teta) Then
                        CntPV = CntPV + 2
                        If CntPV > 4 Then
                            MessageBox.Show(MsgLoaderImp.GetMsg(1965), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                        ControCoin(CntPV - 1) = 3
                        ControCoin(CntPV) = 1
                    End If

                    If (System.Math.Abs(Facciares.VertexCoords(2).x - num3Dface.VertexCoords(3).x) < var_global.Teta And System.Math.Abs(Facciares.VertexCoords(2).y - num3Dface.VertexCoords(3).y) < var_global.Teta) Then
                        CntPV = CntPV + 2
                        If CntPV > 4 Then
                            MessageBox.Show(MsgLoaderImp.GetMsg(1965), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                        ControCoin(CntPV - 1) = 2
                        ControCoin(CntPV) = 3
                    End If

                    If (System.Math.Abs(Facciares.VertexCoords(3).x - num3Dface.VertexCoords(2).x) < var_global.Teta And System.Math.Abs(Facciares.VertexCoords(3).y - num3Dface.VertexCoords(2).y) < var_global.Teta) Then
                        CntPV = CntPV + 2
                        If CntPV > 4 Then
                            MessageBox.Show(MsgLoaderImp.GetMsg(1965), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                        ControCoin(CntPV - 1) = 3
                        ControCoin(CntPV) = 2
                    End If

                    ' Fewer than two shared vertices means no common edge; the first face is
                    ' deselected and the command restarts at step 1.
                    If CntPV < 4 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1966), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.CmdIS.VarCmdS = 1
                        num3Dface.Sel = False
                        Me.LblIstruz.Text = MsgLoaderImp.GetMsg(1287)
                        Exit Sub
                    End If
                    ' The two shared indexes in the second face sum with the third to 1+2+3, so,
                    ' for example, shared vertices 1 and 3 leave vertex 2 as the opposite one in
                    ' ControCoin(5).
                    If (ControCoin(1) = 1 And ControCoin(3) = 2) Or (ControCoin(1) = 2 And ControCoin(3) = 1) Then
                        ControCoin(5) = 3
                    End If
                    If (ControCoin(1) = 2 And ControCoin(3) = 3) Or (ControCoin(1) = 3 And ControCoin(3) = 2) Then
                        ControCoin(5) = 1
                    End If
                    If (ControCoin(1) = 1 And ControCoin(3) = 3) Or (ControCoin(1) = 3 And ControCoin(3) = 1) Then
                        ControCoin(5) = 2
                    End If

                    ' Same deduction for the first face, giving its opposite vertex in
                    ' ControCoin(6).
                    If (ControCoin(2) = 1 And ControCoin(4) = 2) Or (ControCoin(2) = 2 And ControCoin(4) = 1) Then
                        ControCoin(6) = 3
                    End If
                    If (ControCoin(2) = 2 And ControCoin(4) = 3) Or (ControCoin(2) = 3 And ControCoin(4) = 2) Then
                        ControCoin(6) = 1
                    End If
                    If (ControCoin(2) = 1 And ControCoin(4) = 3) Or (ControCoin(2) = 3 And ControCoin(4) = 1) Then
                        ControCoin(6) = 2
                    End If

                    ' The flip goes ahead only if the shared edge and the segment joining the two
                    ' opposite vertices intersect in plan, that is, when the two faces form a
                    ' convex quadrilateral; otherwise the command resets as above.
                    If Not (real_intersection(Facciares.VertexCoords(ControCoin(1)).x, Facciares.VertexCoords(ControCoin(1)).y, Facciares.VertexCoords(ControCoin(3)).x, Facciares.VertexCoords(ControCoin(3)).y, Facciares.VertexCoords(ControCoin(5)).x, Facciares.VertexCoords(ControCoin(5)).y, num3Dface.VertexCoords(ControCoin(6)).x, num3Dface.VertexCoords(ControCoin(6)).y, Xreal, Yreal)) Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1966), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.CmdIS.VarCmdS = 1
                        num3Dface.Sel = False
                        Me.LblIstruz.Text = MsgLoaderImp.GetMsg(1287)
                        Exit Sub
                    End If
                    ' The undo record is written before any vertex changes so that it captures
                    ' both faces as they were.
                    ReindirFileUndo()
                    MemUndo.Write(CShort(48))
                    MemUndo.Write(CShort(ActWin))
                    ' Four bytes are reserved after the two Short fields (offset 4) for the vertex
                    ' total, which is only known after both faces are stored. MemorizzaDatiUndoCAD
                    ' accumulates it in vert1.
                    MemUndo.Seek(4, System.IO.SeekOrigin.Current)
                    vert1 = 0
                    MemorizzaDatiUndoCAD(vert1, Facciares, ind)
                    MemorizzaDatiUndoCAD(vert1, num3Dface, CmdExternalData.LocalVarInteger(0))
                    ' The total is then written back into the reserved slot at offset 4.
                    MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
                    MemUndo.Write(vert1)
                    MemUndo.Close()

                    ' Copies are taken because both faces are overwritten below while their old
                    ' coordinates are still needed; the copies are not added to the entity list.
                    Dim FacciasacapCopy As Disegno = CreaCopiaEntCADNoAddToEntityList(Facciares, Facciares.EntityType)
                    FacciasacapCopy.StriNomi = ""
                    FacciasacapCopy.Stri = ""
                    Dim num3DfaceCopy As Disegno = CreaCopiaEntCADNoAddToEntityList(num3Dface, num3Dface.EntityType)
                    num3DfaceCopy.StriNomi = ""
                    num3DfaceCopy.Stri = ""

                    ' The second face picked becomes shared vertex 1, its own opposite vertex and
                    ' the first face's opposite vertex. The new diagonal joins the two opposite
                    ' vertices.
                    Facciares.SetVertexCoords(1, FacciasacapCopy.VertexCoords(ControCoin(1)))
                    Facciares.SetVertexCoords(2, FacciasacapCopy.VertexCoords(ControCoin(5)))
                    Facciares.SetVertexCoords(3, num3DfaceCopy.VertexCoords(ControCoin(6)))
                    Cmd_3dface.Faccia3DInSensoOrario(Facciares)

                    ' The first face becomes shared vertex 2 and the two opposite vertices, so
                    ' together the faces cover the same quadrilateral. Each face is then passed to
                    ' Cmd_3dface.Faccia3DInSensoOrario.
                    num3Dface.SetVertexCoords(1, FacciasacapCopy.VertexCoords(ControCoin(3)))
                    num3Dface.SetVertexCoords(2, num3DfaceCopy.VertexCoords(ControCoin(6)))
                    num3Dface.SetVertexCoords(3, FacciasacapCopy.VertexCoords(ControCoin(5)))
                    Cmd_3dface.Faccia3DInSensoOrario(num3Dface)
                    num3Dface.Sel = False
                    FacciasacapCopy = Nothing
                    num3DfaceCopy = Nothing

                    RigeneraGrafica(False)

                    Me.CmdIS.VarCmdS = 1
                    Me.LblIstruz.Text = MsgLoaderImp.GetMsg(1287)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the plan-projected area and the true 3D area of the triangle formed by the first
    ''' three vertices of a face.
    ''' </summary>
    Private Sub AreaFaccia3D(ByVal EntCAd As Disegno, ByRef AreaProiez As Double, ByRef AreaReal As Double)
        AreaProiez = 0
        Dim i, j As Short
        ' Shoelace sum over the edges 1-2, 2-3, 3-1, with j wrapping from 4 back to 1. The result
        ' is signed: (0,0),(1,0),(0,1) gives 0 - 0.5 + 0 = -0.5.
        For i = 1 To 3
            j = i + 1
            If j = 4 Then j = 1
            AreaProiez = AreaProiez + ((EntCAd.VertexCoords(j).y + EntCAd.VertexCoords(i).y) * (EntCAd.VertexCoords(j).x - EntCAd.VertexCoords(i).x)) / 2.0#
        Next i
        ' The edge lengths include z, so AreaReal measures the sloped surface rather than its plan
        ' shadow.
        Dim lato1 As Double = System.Math.Sqrt((EntCAd.VertexCoords(2).x - EntCAd.VertexCoords(1).x) ^ 2 + (EntCAd.VertexCoords(2).y - EntCAd.VertexCoords(1).y) ^ 2 + (EntCAd.VertexCoords(2).z - EntCAd.VertexCoords(1).z) ^ 2)
        Dim lato2 As Double = System.Math.Sqrt((EntCAd.VertexCoords(3).x - EntCAd.VertexCoords(2).x) ^ 2 + (EntCAd.VertexCoords(3).y - EntCAd.VertexCoords(2).y) ^ 2 + (EntCAd.VertexCoords(3).z - EntCAd.VertexCoords(2).z) ^ 2)
        Dim lato3 As Double = System.Math.Sqrt((EntCAd.VertexCoords(1).x - EntCAd.VertexCoords(3).x) ^ 2 + (EntCAd.VertexCoords(1).y - EntCAd.VertexCoords(3).y) ^ 2 + (EntCAd.VertexCoords(1).z - EntCAd.VertexCoords(3).z) ^ 2)
        Dim PerimetroMezzi As Double = (lato1 + lato2 + lato3) / 2.0#
        ' Heron's formula on the semiperimeter: edges 3, 4 and 5 give s = 6 and sqrt(6*3*2*1) = 6.
        AreaReal = System.Math.Sqrt((PerimetroMezzi * (PerimetroMezzi - lato1) * (PerimetroMezzi - lato2) * (PerimetroMezzi - lato3)))
    End Sub

#End Region 'Trasporta

#Region "Quota"
    ''' <summary>
    ''' Fills the elevation of Pto3D from the active DEM through CubeDEMs.QuotaDaDEMAttivo, which
    ''' may also set TipoQt.
    ''' </summary>
    Private Sub QuotaDaDEMAttivo(ByRef Pto3D As CubeDoc.Types.co3d, ByRef TipoQt As Short)
        ' Only the 2D CAD window is handled; elsewhere Pto3D and TipoQt are returned untouched, as
        ' in the two routines below.
        If (getActiveWindow() <> ActiveWindowEnum.DocumentoCAD2D) Then Exit Sub
        Dim DEMs As CubeDEMs = getActiveDocument().GetDEMs()
        DEMs.QuotaDaDEMAttivo(Pto3D, TipoQt)
    End Sub

    ''' <summary>
    ''' Gives Pto3D the elevation of the 3D face found under its plan position and sets TipoQt to 1;
    ''' if no face is found, both are left unchanged.
    ''' </summary>
    Private Sub QuotaDaFaccia3D(ByRef Pto3D As CubeDoc.Types.co3d, ByRef TipoQt As Short)
        If (getActiveWindow() <> ActiveWindowEnum.DocumentoCAD2D) Then Exit Sub
        Dim EntGrafiche As CubeDoc.CubeEntDisPianta = getActiveDocument().GetEntDisPianta()
        Dim Ind, IndList As Integer
        ' The point is converted from real to screen coordinates through R2S2D because
        ' SelezioneCAD hit-tests in screen space.
        Me.mCAD2DWindow.SelezioneCAD(Me.mCAD2DWindow.R2S2D.RealToScreenX(Pto3D.x), Me.mCAD2DWindow.R2S2D.RealToScreenY(Pto3D.y), Ind, IndList, 0)
        If Ind > 0 Then
            Dim EntCad As Disegno = EntGrafiche.EntDisPiantaByIndex(Ind)
            If EntCad.Tipo = EntityTypeEnum.FACCE3D Then
                Dim A, B, C As Double
                ' Piano3Pti yields A, B and C for the plane z = A*x + B*y + C through the three
                ' face vertices, which is evaluated at the point's x and y.
                Piano3Pti(EntCad.VertexCoords(1), EntCad.VertexCoords(2), EntCad.VertexCoords(3), A, B, C)
                Pto3D.z = Pto3D.x * A + Pto3D.y * B + C
                TipoQt = 1
            End If
        End If
    End Sub


    ''' <summary>
    ''' Same gating as QuotaDaDEMAttivo, but it uses the calculation planes of the document passed
    ''' in and CubePianiCalcolo.QuotaDaPianoAttivo.
    ''' </summary>
    Private Sub QuotaDaPianoAttivo(ByVal doc As CubeDocument, ByRef Pto3D As CubeDoc.Types.co3d, ByRef TipoQt As Short)
        If (getActiveWindow() <> ActiveWindowEnum.DocumentoCAD2D) Then Exit Sub
        Dim Piani As CubePianiCalcolo = doc.GetPianiDiCalcolo()
        Piani.QuotaDaPianoAttivo(Pto3D, TipoQt)
    End Sub

#End Region 'Quota


End Class

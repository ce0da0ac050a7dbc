' Implements interactive plan-view editing commands on polylines, splines and lines: insert a
' vertex, delete a vertex, join touching lines into one polyline, turn selected polylines into
' contours through the survey points at their vertices, fillet a vertex, and orthogonalize a
' polyline. Each method is called once per user input (StriCmd) and acts as a state machine on
' CmdIS.VarCmdS, doing one step per call. Values picked in an earlier step travel to later calls
' through CmdExternalData (P1Click, LocalVarInteger, LocalVarDouble), while LblIstruz shows the
' next prompt and CmdIS.VarCmdOpDef holds the default reply. Most edits first write an undo record
' through var_global.MemUndo, then change the entity, then call RigeneraGrafica.
Option Strict Off
Option Explicit On

Imports CubeDoc
Imports CubeDoc.Types
Imports CubeOfficeAppCore

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "CAD"

    ''' <summary>
    ''' Two-step command: step 1 takes the new point, step 2 takes the polyline or spline that
    ''' receives it, then the command loops back to step 1.
    ''' </summary>
    Friend Sub InserisciVerticePolilinea(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim windowActive As AppWindowIDs.ActiveWindowEnum = getActiveWindow()
        Dim P2 As co3d, PipeSide As Short, IndexEntSelezionata As Integer
        Dim IndexVertSelezionato As Integer, g As Disegno
        Dim Pos As Integer, Diff As Integer = 0

        ' The point is read before the entity, so it is kept in CmdExternalData.P1Click for the
        ' next call, when StriCmd carries the entity pick instead.
        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, P2, PipeSide, 0, "") Then
                CmdExternalData.P1Click = P2
                ' -------------------------------------------------------------------
                ' Disegno crocetta
                ' -------------------------------------------------------------------
                mCAD2DWindow.DisegnaCrocetta(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                ' -------------------------------------------------------------------
                LblIstruz.Text = MsgLoaderImp.GetMsg(1825)
                CmdIS.VarCmdS = 2
                CmdIS.VarCmdOpDef = ""
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            ' Any other entity type shows a warning and returns with VarCmdS still 2, so the next
            ' pick is tried again against the same stored point.
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, PipeSide, IndexEntSelezionata, IndexVertSelezionato, P2) Then
                If IndexEntSelezionata > 0 Then
                    g = entGrafiche.EntDisPiantaByIndex(IndexEntSelezionata)
                    If g.Tipo <> EntityTypeEnum.CubePline And g.Tipo <> EntityTypeEnum.CubeSpline Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1826), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If

                    ' Undo record layout: Int16 event code, Int16 window id, then 4 bytes reserved
                    ' for an Integer. Diff goes to MemorizzaDatiUndoCAD first, and only its final
                    ' value is written into that slot.
                    var_global.ReindirFileUndo()
                    var_global.MemUndo.Write(Convert.ToInt16(UndoEvents.urModPoly))
                    var_global.MemUndo.Write(CShort(windowActive))
                    var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
                    Diff = 0
                    MemorizzaDatiUndoCAD(Diff, g, IndexEntSelezionata)
                    ' The two Int16 values take 4 bytes, so offset 4 from the start is the
                    ' reserved slot when the record begins at the start of the stream.
                    var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                    var_global.MemUndo.Write(Diff)
                    var_global.MemUndo.Close()

                    ' Grows the vertex list by one, moves the Pos - IndexVertSelezionato vertices
                    ' after position IndexVertSelezionato up one slot, and writes the point into
                    ' the gap. Example: Num 4 and IndexVertSelezionato 2 give count 5, vertices
                    ' 3..4 moved to 4..5, and the point placed at 3.
                    Pos = g.Num
                    g.SetVertexCount(Pos + 1, True)
                    g.ShiftVertices(IndexVertSelezionato + 1, IndexVertSelezionato + 2, Pos - IndexVertSelezionato)
                    g.set_VertexCoords(IndexVertSelezionato + 1, CmdExternalData.P1Click)
                    RigeneraGrafica(False)
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1190)
                    ' Returning to step 1 keeps the command active, so further vertices can be
                    ' inserted without restarting it.
                    CmdIS.VarCmdS = 1
                    CmdIS.VarCmdOpDef = ""
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Two-step command: step 1 picks a polyline or spline and stores its index, and step 2 removes
    ''' the vertex nearest the clicked point.
    ''' </summary>
    Friend Sub CancellaVerticePolilinea(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim windowActive As AppWindowIDs.ActiveWindowEnum = getActiveWindow()
        Dim P2 As co3d, PipeSide As Short, IndexEntSelezionata As Integer
        Dim IndexVertSelezionato As Integer, g As Disegno
        Dim i As Integer, Diff As Integer = 0

        If CmdIS.VarCmdS = 1 Then
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, PipeSide, IndexEntSelezionata, IndexVertSelezionato, P2) Then
                If IndexEntSelezionata > 0 Then
                    g = entGrafiche.EntDisPiantaByIndex(IndexEntSelezionata)

                    If g.Tipo <> EntityTypeEnum.CubePline And g.Tipo <> EntityTypeEnum.CubeSpline Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1826), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If

                    ' An open entity must keep at least 2 vertices, so one with 2 or fewer is
                    ' refused before any vertex is picked.
                    If g.Flags = 0 And g.Num <= 2 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1827), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If

                    ' A closed polyline (Flags 1) needs at least 4 vertices before one can be
                    ' removed. Splines skip this check.
                    If g.Tipo = EntityTypeEnum.CubePline AndAlso (g.Flags = 1 And g.Num < 4) Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1828), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If

                    ' Step 2 reads the entity back through LocalVarInteger(0). LocalVarInteger(1)
                    ' is stored here but step 2 searches the vertex again from the click.
                    CmdExternalData.LocalVarInteger(0) = IndexEntSelezionata
                    CmdExternalData.LocalVarInteger(1) = IndexVertSelezionato

                    g.Sel = True
                    EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)

                    LblIstruz.Text = MsgLoaderImp.GetMsg(1829)
                    CmdIS.VarCmdS = 2
                    CmdIS.VarCmdOpDef = ""
                End If
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            ' The entity stays marked Sel between the two calls, and the highlight comes from that
            ' flag.
            If EstraiCoordinate(StriCmd, P2, PipeSide, 0, "") Then
                CmdExternalData.P1Click = P2
                g = entGrafiche.EntDisPiantaByIndex(CmdExternalData.LocalVarInteger(0))
                With g
                    For i = 1 To .Num
                        ' Vertices are tested in order from 1 and the first one that SiPuntoSel
                        ' accepts is removed. The click is converted by R2S2D before the test.
                        If SiPuntoSel(.get_VertexCoords(i).x, .get_VertexCoords(i).y, mCAD2DWindow.R2S2D.RealToScreenX(CmdExternalData.P1Click.x), mCAD2DWindow.R2S2D.RealToScreenY(CmdExternalData.P1Click.y)) Then
                            var_global.ReindirFileUndo()
                            var_global.MemUndo.Write(Convert.ToInt16(UndoEvents.urModPoly))
                            var_global.MemUndo.Write(CShort(windowActive))
                            var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
                            Diff = 0
                            MemorizzaDatiUndoCAD(Diff, g, CmdExternalData.LocalVarInteger(0))
                            var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                            var_global.MemUndo.Write(Diff)
                            var_global.MemUndo.Close()

                            ' Removing the last vertex only shrinks the count; otherwise vertices
                            ' i+1..Num move down one slot first. The following Flags test runs
                            ' after the shrink, so g.Num + 1 is the old count: with Num 5 and i 5
                            ' the new Num is 4, and i = 4 + 1 opens the polyline.
                            If i = .Num Then
                                .SetVertexCount(.Num - 1, True)
                            Else
                                .ShiftVertices(i + 1, i, .Num - i)
                                .SetVertexCount(.Num - 1, True)
                            End If
                            ' Se è una polilinea chiusa e l'utente ha cancellato il 1° o l'ultimo
                            ' vertice lo rendo una polilinea aperta
                            If g.Flags = 1 AndAlso (i = 1 Or i = g.Num + 1) Then g.Flags = 0
                            ' Deseleziono l'entità
                            g.Sel = False
                            RigeneraGrafica(False)
                            LblIstruz.Text = MsgLoaderImp.GetMsg(1193)
                            CmdIS.VarCmdS = 1
                            CmdIS.VarCmdOpDef = ""
                            Return
                        End If
                    Next
                End With
                ' No vertex matched the click: a warning is shown and the command stays in step 2
                ' with the same entity still selected.
                MessageBox.Show(MsgLoaderImp.GetMsg(1830), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Single-step command: from one picked line it grows a chain of end-to-end touching lines and
    ''' creates a new polyline through the chain points. The source lines are not removed and keep
    ''' Sel = True.
    ''' </summary>
    Friend Sub UnisciSequenzaLinee(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim P2 As co3d, PipeSide As Short, IndexEntSelezionata As Integer, IndexVertSelezionato As Integer
        Dim z As CubeDoc.Types.Disegno, dArray() As co3d, i As Integer, Nv As Integer, NumPunti As Integer
        Dim layD As CubeLayers, Layer1 As CubeDoc.Types.Layer
        Dim PropEntN As Disegno
        Dim windowActive As AppWindowIDs.ActiveWindowEnum = getActiveWindow()

        Dim cdoc As CubeDoc.CubeBaseDocument = CType(var_global.getActiveDocument, CubeBaseDocument)
        layD = cdoc.GetLayers

        If CmdIS.VarCmdS = 1 Then
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, PipeSide, IndexEntSelezionata, IndexVertSelezionato, P2) Then
                CmdExternalData.P1Click = P2
                If IndexEntSelezionata > 0 Then
                    z = entGrafiche.EntDisPiantaByIndex(IndexEntSelezionata)
                    ' Only CubeLine entities can start a chain.
                    If z.Tipo <> CubeDoc.Types.EntityTypeEnum.CubeLine Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1831), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                    With z
                        .Sel = True
                        ' dArray is used from index 1 up to NumPunti, and slot 0 is never read.
                        NumPunti = 2
                        ReDim dArray(NumPunti)
                        dArray(1) = .get_VertexCoords(1)
                        dArray(2) = .get_VertexCoords(2)
                    End With
' After every match the scan restarts from entity 1, because a newly added end may touch a line
' that was already passed. Each match sets Sel on one more line, so the number of restarts is
' bounded by the number of lines.
RestartLoop:
                    Nv = entGrafiche.GetCount
                    For i = 1 To Nv
                        PropEntN = entGrafiche.EntDisPiantaByIndex(i)
                        Layer1 = layD.LayerByIndex(PropEntN.Layer)
                        ' Only unselected lines on visible layers are taken. The Sel flag is what
                        ' stops a line from being added twice.
                        If PropEntN.Tipo = CubeDoc.Types.EntityTypeEnum.CubeLine And Layer1.Visibile And Not PropEntN.Sel Then
                            ' Two points match when both |dx| and |dy| are below var_global.Teta,
                            ' a square tolerance box. The first two branches extend the chain at
                            ' its start, the last two at its end, each adding the line's far
                            ' endpoint.
                            If Math.Abs(dArray(1).x - PropEntN.get_VertexCoords(1).x) < var_global.Teta And Math.Abs(dArray(1).y - PropEntN.get_VertexCoords(1).y) < var_global.Teta Then
                                NumPunti += 1
                                ReDim Preserve dArray(NumPunti)
                                ' After ReDim the upper bound equals NumPunti, so NumPunti - 1
                                ' points move from 1.. to 2.., and Array.Copy handles the overlap.
                                ' Example: [A,B] becomes [A,A,B], then slot 1 takes the new point,
                                ' giving [C,A,B].
                                Array.Copy(dArray, 1, dArray, 2, dArray.GetUpperBound(0) - 1)
                                dArray(1) = PropEntN.get_VertexCoords(2)
                                PropEntN.Sel = True
                                GoTo RestartLoop
                            ElseIf Math.Abs(dArray(1).x - PropEntN.get_VertexCoords(2).x) < var_global.Teta And Math.Abs(dArray(1).y - PropEntN.get_VertexCoords(2).y) < var_global.Teta Then
                                NumPunti += 1
                                ReDim Preserve dArray(NumPunti)
                                Array.Copy(dArray, 1, dArray, 2, dArray.GetUpperBound(0) - 1)
                                dArray(1) = PropEntN.get_VertexCoords(1)
                                PropEntN.Sel = True
                                GoTo RestartLoop
                            ElseIf Math.Abs(dArray(NumPunti).x - PropEntN.get_VertexCoords(1).x) < var_global.Teta And Math.Abs(dArray(NumPunti).y - PropEntN.get_VertexCoords(1).y) < var_global.Teta Then
                                NumPunti += 1
                                ReDim Preserve dArray(NumPunti)
                                dArray(NumPunti) = PropEntN.get_VertexCoords(2)
                                PropEntN.Sel = True
                                GoTo RestartLoop
                            ElseIf Math.Abs(dArray(NumPunti).x - PropEntN.get_VertexCoords(2).x) < var_global.Teta And Math.Abs(dArray(NumPunti).y - PropEntN.get_VertexCoords(2).y) < var_global.Teta Then
                                NumPunti += 1
                                ReDim Preserve dArray(NumPunti)
                                dArray(NumPunti) = PropEntN.get_VertexCoords(1)
                                PropEntN.Sel = True
                                GoTo RestartLoop
                            End If

                        End If
                    Next
                    ' NumPunti still 2 means no other line touched either end of the picked line.
                    If NumPunti = 2 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1832), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    Else
                        ' The undo record stores the entity count taken before the new polyline is
                        ' added.
                        Nv = entGrafiche.GetCount
                        var_global.ReindirFileUndo()
                        var_global.MemUndo.Write(Convert.ToInt16(UndoEvents.urDelPoly))
                        var_global.MemUndo.Write(CShort(windowActive))
                        var_global.MemUndo.Write(Nv)
                        var_global.MemUndo.Close()
                        Nv += 1
                        ' Colour, line type and thickness of the new polyline come from
                        ' var_global.ImpostDis(1..3), not from the source lines.
                        PropEntN = entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.CubePline)
                        PropEntN.SetVertexCount(NumPunti, False)
                        PropEntN.Colore = var_global.ImpostDis(1)
                        PropEntN.TipoLin = var_global.ImpostDis(2)
                        PropEntN.Spessore = var_global.ImpostDis(3)
                        With PropEntN
                            For i = 1 To NumPunti
                                .set_VertexCoords(i, dArray(i))
                            Next
                            ' If the chain ends where it started (within Teta), the polyline is
                            ' marked closed. Its first and last stored vertices then coincide.
                            If Math.Abs(dArray(1).x - dArray(NumPunti).x) < var_global.Teta And Math.Abs(dArray(1).y - dArray(NumPunti).y) < var_global.Teta Then
                                .Flags = 1
                            Else
                                .Flags = 0
                            End If
                        End With
                        EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)
                        ' ResettaComandi ends the command here, unlike the other methods that loop
                        ' back to step 1.
                        ResettaComandi()
                    End If
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Step 1 collects a selection through SelezionaSoloCAD. Step 2 turns each selected polyline
    ''' into a contour whose vertices are the survey points found at its vertices.
    ''' </summary>
    Friend Sub PolilineeToVincolo(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim windowActive As AppWindowIDs.ActiveWindowEnum = getActiveWindow()
        Dim j As Integer, Nv As Integer, s2 As String
        Dim K As Integer, i As Integer

        Dim cdoc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim layD As CubeDoc.CubeLayers = CType(cdoc, CubeDoc.CubeBaseDocument).GetLayers
        Dim ptops As CubeDoc.CubePuntiTopo = CType(cdoc, CubeDoc.CubeBaseDocument).GetPuntiTopo
        Dim cntrns As CubeDoc.CubeContorni = CType(cdoc, CubeDoc.CubeBaseDocument).GetContorni
        If CmdIS.VarCmdS = 1 Then
            SelezionaSoloCAD(StriCmd, entGrafiche, 8)
        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then

            ' Step 2 acts only when StriCmd equals text 601, and any other input at this step does
            ' nothing. The undo record stores the contour count taken before any contour is added.
            Nv = cntrns.GetCount
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(Convert.ToInt16(UndoEvents.urDelCnt))
            var_global.MemUndo.Write(CShort(windowActive))
            var_global.MemUndo.Write(Nv)
            var_global.MemUndo.Close()
            With entGrafiche
                Dim ProprieObj As CubeDoc.Types.Disegno, rc As CubeDoc.Contorno
                For j = 1 To .GetCount
                    ProprieObj = .EntDisPiantaByIndex(j)
                    ' Polylines with fewer than 2 vertices are skipped and keep their selection.
                    If ProprieObj.Tipo = CubeDoc.Types.EntityTypeEnum.CubePline And ProprieObj.Sel And ProprieObj.Num >= 2 Then
                        s2 = ""
                        K = 0
                        ' Every visible, non-deleted survey point within Teta of a vertex adds its
                        ' name and a "|" to s2 and increments K, so one vertex can contribute
                        ' several points or none. Example: 3 vertices with points P1 at vertex 1
                        ' and P2 at vertex 3 give s2 = "P1|P2|" and K = 2.
                        For i = 1 To ProprieObj.Num
                            For z As Integer = 1 To ptops.GetCount
                                Dim pt As CubePuntoTopo = ptops.PointByIndex(z)
                                If Not pt.IsDeleted AndAlso layD.LayerByIndex(pt.Layer).Visibile Then
                                    If Math.Abs(pt.Pos.x - ProprieObj.get_VertexCoords(i).x) < var_global.Teta And Math.Abs(pt.Pos.y - ProprieObj.get_VertexCoords(i).y) < var_global.Teta Then
                                        s2 = s2 & pt.Nome & "|"
                                        K += 1
                                    End If
                                End If
                            Next
                        Next i
                        ' At least two matched points are needed; otherwise no contour is made but
                        ' the polyline is still deselected below.
                        If K >= 2 Then
                            Nv += 1
                            rc = cntrns.AddNewContorno_AutoUID
                            With rc
                                .Nome = MsgLoaderImp.GetMsg(575)
                                .Tipo = 10
                                .Qualita = ""
                                .NumV = K
                                .StriPunti = s2
                                ' vertex and ColTl are sized 0..K, and only ColTl(1..K) is filled,
                                ' each with 10.
                                ReDim .vertex(K)
                                ReDim .ColTl(K)
                                For i = 1 To K
                                    .ColTl(i) = 10
                                Next i
                            End With
                        End If
                        ProprieObj.Sel = False
                    End If
                Next j
            End With
            ' Contours are processed once after all polylines, not per contour.
            ElaboraTuttiContorni()

            RigeneraGrafica(False)
            AggiornaAutoGestioneProgetto()
            LblIstruz.Text = MsgLoaderImp.GetMsg(1198)
            CmdIS.VarCmdS = 1
            ' The default reply is set to the same text step 2 expects, and VarCmdS returns to 1.
            CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601) '"Vertici poligono"
        End If
    End Sub

    ''' <summary>
    ''' Four-step command: pick a polyline or spline, pick the vertex, enter a value that must be
    ''' positive, then enter a count in 3..32000. TipoR picks circular (1) or parabolic (2)
    ''' filleting; any other value runs no fillet but still redraws and resets.
    ''' </summary>
    Friend Sub RaccordaVerticePoli(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByVal TipoR As Short)
        Dim P2 As co3d, PipeSide As Short, IndexEntSelezionata As Integer, IndexVertSelezionato As Integer
        Dim R As Single, i As Short, k As Integer
        Dim z As CubeDoc.Types.Disegno, ProprieObj As CubeDoc.Types.Disegno

        If CmdIS.VarCmdS = 1 Then
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, PipeSide, IndexEntSelezionata, IndexVertSelezionato, P2) Then
                If IndexEntSelezionata > 0 Then
                    z = entGrafiche.EntDisPiantaByIndex(IndexEntSelezionata)
                    If z.Tipo <> CubeDoc.Types.EntityTypeEnum.CubePline And z.Tipo <> CubeDoc.Types.EntityTypeEnum.CubeSpline Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1826), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                    ' Same vertex-count limits as vertex deletion, with a different warning text
                    ' for the open case.
                    If z.Flags = 0 And z.Num <= 2 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1833), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                    If z.Tipo = CubeDoc.Types.EntityTypeEnum.CubePline AndAlso (z.Flags = 1 And z.Num < 4) Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1828), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                    ' Only the entity index is stored here; the vertex index is set in step 2.
                    CmdExternalData.LocalVarInteger(0) = IndexEntSelezionata
                    z.Sel = True
                    EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)

                    LblIstruz.Text = MsgLoaderImp.GetMsg(1834)
                    CmdIS.VarCmdS = 2
                    CmdIS.VarCmdOpDef = ""
                End If
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            ' As with deletion, the first vertex accepted by SiPuntoSel wins; no match leaves the
            ' command in step 2.
            If EstraiCoordinate(StriCmd, P2, PipeSide, 0, "") Then
                CmdExternalData.P1Click = P2
                ProprieObj = entGrafiche.EntDisPiantaByIndex(CmdExternalData.LocalVarInteger(0))
                With ProprieObj
                    For k = 1 To .Num
                        If SiPuntoSel(.get_VertexCoords(k).x, .get_VertexCoords(k).y, mCAD2DWindow.R2S2D.RealToScreenX(CmdExternalData.P1Click.x), mCAD2DWindow.R2S2D.RealToScreenY(CmdExternalData.P1Click.y)) Then
                            CmdExternalData.LocalVarInteger(1) = k
                            ' And binds tighter than Or, so this reads (open polyline) or
                            ' (spline), AndAlso the end vertex. The first or last vertex of an
                            ' open polyline or of any spline has no two neighbouring segments to
                            ' fillet.
                            If (ProprieObj.Tipo = CubeDoc.Types.EntityTypeEnum.CubePline And ProprieObj.Flags = 0 Or ProprieObj.Tipo = CubeDoc.Types.EntityTypeEnum.CubeSpline) AndAlso (k = 1 Or k = ProprieObj.Num) Then
                                MessageBox.Show(MsgLoaderImp.GetMsg(1835), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Return
                            Else
                                ' For a closed polyline the list is rotated down one slot so the
                                ' picked end becomes an interior vertex. Example: A,B,C,D,A with k
                                ' = 1 becomes B,C,D,A,A, then the last slot copies the new first,
                                ' giving B,C,D,A,B with the fillet index set to 4 (A).
                                If ProprieObj.Tipo = CubeDoc.Types.EntityTypeEnum.CubePline AndAlso ProprieObj.Flags = 1 Then
                                    If k = 1 Or k = ProprieObj.Num Then
                                        ProprieObj.ShiftVertices(2, 1, ProprieObj.Num - 1)
                                        ProprieObj.set_VertexCoords(ProprieObj.Num, ProprieObj.get_VertexCoords(1))
                                        CmdExternalData.LocalVarInteger(1) = ProprieObj.Num - 1
                                    End If
                                End If
                            End If
                            LblIstruz.Text = MsgLoaderImp.GetMsg(1836)
                            CmdIS.VarCmdS = 3
                            CmdIS.VarCmdOpDef = ""
                            Return
                        End If
                    Next
                End With
                MessageBox.Show(MsgLoaderImp.GetMsg(1830), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            ' The result of EstraiCoordinate is not checked; the value is judged only from
            ' LocalVarDouble(0).
            EstraiCoordinate(StriCmd, P2, PipeSide, CmdExternalData.LocalVarDouble(0), "")
            If CmdExternalData.LocalVarDouble(0) <= 0 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1837), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            Else
                LblIstruz.Text = MsgLoaderImp.GetMsg(1838)
                CmdIS.VarCmdS = 4
                CmdIS.VarCmdOpDef = ""
            End If
        ElseIf CmdIS.VarCmdS = 4 Then
            ' The step 3 value is copied to R (Single, narrowed) before the same slot is
            ' overwritten by the count.
            R = CmdExternalData.LocalVarDouble(0)
            EstraiCoordinate(StriCmd, P2, PipeSide, CmdExternalData.LocalVarDouble(0), "")
            ' Val(Double) works through Option Strict Off. Counts of 2 or less, or above 32000,
            ' are refused.
            If Val(CmdExternalData.LocalVarDouble(0)) <= 2 Or Val(CmdExternalData.LocalVarDouble(0)) > 32000 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1839), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            Else
                ' The count plus one is passed as a Short; 32000 + 1 still fits. Convert.ToInt16
                ' rounds a fractional entry to the nearest integer, with halves going to the even
                ' one. Example: 10 gives i = 11.
                i = Convert.ToInt16(CmdExternalData.LocalVarDouble(0)) + 1
                ' -------------------------------------------------------------------
                ' Esegue l'operazione
                ' -------------------------------------------------------------------
                Dim Racc As New CubeOfficeAppCore.cls_raccordi
                If TipoR = 1 Then
                    Racc.RaccordoCircolarePlanim(CmdExternalData.LocalVarInteger(0), CmdExternalData.LocalVarInteger(1), R, i)
                ElseIf TipoR = 2 Then
                    Racc.RaccordoParabolicoVerticalePlanim(CmdExternalData.LocalVarInteger(0), CmdExternalData.LocalVarInteger(1), R, i)
                End If
                ' No undo record is written in this command, and VarCmdS goes back to 1 after the
                ' fillet.
                Racc = Nothing
                RigeneraGrafica(False)
                LblIstruz.Text = MsgLoaderImp.GetMsg(1201)
                CmdIS.VarCmdS = 1
                CmdIS.VarCmdOpDef = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Two-step command: pick a polyline, then enter a positive tolerance;
    ''' fCAD.OrtogonalizzaVertici adjusts the vertex X/Y values.
    ''' </summary>
    Friend Sub OrtogonalizzaPolilinea(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim windowActive As AppWindowIDs.ActiveWindowEnum = getActiveWindow()
        Dim P2 As co3d, PipeSide As Short, IndexEntSelezionata As Integer
        Dim IndexVertSelezionato As Integer, g As Disegno
        Dim i As Integer
        Dim xArray() As Double, yArray() As Double, Diff As Integer = 0

        If CmdIS.VarCmdS = 1 Then
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, PipeSide, IndexEntSelezionata, IndexVertSelezionato, P2) Then
                If IndexEntSelezionata > 0 Then
                    g = entGrafiche.EntDisPiantaByIndex(IndexEntSelezionata)
                    ' Only CubePline is accepted here; splines are refused.
                    If g.Tipo <> EntityTypeEnum.CubePline Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1677), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                    CmdExternalData.LocalVarInteger(0) = IndexEntSelezionata
                    g.Sel = True
                    EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)

                    ' The default reply 0.0001 matches the first choice shown in the prompt.
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1840) + " ({0.0001} / [0.001] / [0.01] / [0.1])"
                    CmdIS.VarCmdS = 2
                    CmdIS.VarCmdOpDef = "0.0001"
                End If
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, P2, PipeSide, CmdExternalData.LocalVarDouble(0), "") Then
                ' Zero or negative tolerance is refused and the command stays in step 2.
                If CmdExternalData.LocalVarDouble(0) <= 0 Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1841), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If

                g = entGrafiche.EntDisPiantaByIndex(CmdExternalData.LocalVarInteger(0))

                ' The undo record is written before the attempt, whether or not orthogonalization
                ' then succeeds.
                var_global.ReindirFileUndo()
                var_global.MemUndo.Write(Convert.ToInt16(UndoEvents.urModPoly))
                var_global.MemUndo.Write(CShort(windowActive))
                var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
                Diff = 0
                MemorizzaDatiUndoCAD(Diff, g, CmdExternalData.LocalVarInteger(0))
                var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                var_global.MemUndo.Write(Diff)
                var_global.MemUndo.Close()

                ' The arrays are used from index 1 to Num, matching vertex numbering; slot 0 is
                ' unused.
                ReDim xArray(g.Num)
                ReDim yArray(g.Num)
                For i = 1 To g.Num
                    xArray(i) = g.get_VertexCoords(i).x
                    yArray(i) = g.get_VertexCoords(i).y
                Next
                g.Sel = False
                ' Flags tells the routine whether the polyline is closed. Only X and Y are written
                ' back on success, so vertex Z values are left as they were.
                If fCAD.OrtogonalizzaVertici(xArray, yArray, g.Flags, CSng(CmdExternalData.LocalVarDouble(0))) Then
                    For i = 1 To g.Num
                        g.SetVertexX(i, xArray(i))
                        g.SetVertexY(i, yArray(i))
                    Next
                    RigeneraGrafica(False)
                Else
                    MessageBox.Show(MsgLoaderImp.GetMsg(1842), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                ' Both success and failure return to step 1. The prompt shown is text 1825, the
                ' same text InserisciVerticePolilinea shows in its step 2.
                CmdIS.VarCmdS = 1
                LblIstruz.Text = MsgLoaderImp.GetMsg(1825)
                CmdIS.VarCmdOpDef = ""
            End If
        End If
    End Sub

#End Region

End Class

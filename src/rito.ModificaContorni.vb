' Implements the contour-editing commands of the main form: reading the current contour selection,
' inserting or removing a topographic point in a contour, adding a run of points to either end of
' an open contour, and splitting an open contour in two. Each editing command is a step machine:
' it is called again with each user command string and branches on CmdIS.VarCmdS. Between calls,
' values are kept in CmdExternalData.LocalVarInteger and in the form fields NumVC, VettCoord,
' VettPuntiCont and VettColTl. Every edit writes an undo record before it touches the contour,
' then rebuilds StriPunti as "|"-terminated vertex names and calls CalcDTM.ElaboraContorno,
' RigeneraGrafica and AggiornaAutoGestioneProgetto in that order.
Imports CubeDoc
Imports CubeDoc.Types
Imports AppShared
Imports CubeOfficeAppCore

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

    ''' <summary>
    ''' Summarises the selected, non-deleted contours into the ByRef outputs. The first selected
    ''' contour fills every output. Each further selected contour increments NumSel and replaces any
    ''' differing numeric field with -10 or any differing text with "[xxx]", so the caller can show
    ''' a mixed value. With no selection, no output is written and the caller's values stay as they
    ''' were.
    ''' </summary>
    Private Sub AnalizzaSelezioneContorni(ByRef NumSel As Integer, ByRef idSel As Integer, ByRef TipoCont As Short, ByRef Layer As Short, _
                                          ByRef NomeCont As String, ByRef Qualita As String, ByRef Classe As Short, _
                                          ByRef SupCens As Single, ByRef RA As Single, ByRef RD As Single, ByRef Ditta As Short, _
                                          ByRef Madre As String, ByRef idLibretto As Short, ByRef areainclinata As Double, ByRef perimetro As Double, ByRef perimetroinclinato As Double, _
                                          ByRef proprietario As String, ByRef località As String, ByRef nota1 As String, ByRef nota2 As String)


        Dim objContorni As CubeContorni = var_global.getActiveDocument().GetContorni()

        Dim idG As Integer
        Dim idG1 As Integer
        Dim idLast As Integer
        Dim TotCont As Integer
        idLast = 0
        TotCont = objContorni.GetCount()
        ' Contour indexes run from 1 to GetCount, so index 0 is never read.
        For idG = 1 To TotCont
            Dim amLineaEntry As Contorno
            amLineaEntry = objContorni.ContornoByIndex(idG)
            If (Not amLineaEntry.IsDeleted) Then
                If amLineaEntry.Sel Then
                    NumSel = 1
                    Layer = amLineaEntry.layer
                    TipoCont = amLineaEntry.Tipo
                    ' Nome, Qualita and Madre become "" when Nothing, so these three outputs
                    ' always hold a string after a selection is found.
                    If Not IsNothing(amLineaEntry.Nome) Then
                        NomeCont = amLineaEntry.Nome
                    Else
                        NomeCont = ""
                    End If
                    If Not IsNothing(amLineaEntry.Qualita) Then
                        Qualita = amLineaEntry.Qualita
                    Else
                        Qualita = ""
                    End If
                    If Not IsNothing(amLineaEntry.Madre) Then
                        Madre = amLineaEntry.Madre
                    Else
                        Madre = ""
                    End If

                    Classe = amLineaEntry.Classe
                    SupCens = amLineaEntry.SupCens
                    RA = amLineaEntry.RA
                    RD = amLineaEntry.RD
                    Ditta = amLineaEntry.Ditta
                    idLibretto = amLineaEntry.idLibretto
                    ' The outputs from here to nota2 come from the first selected contour only,
                    ' because the second loop does not compare them.
                    areainclinata = amLineaEntry.SupCensEsposta
                    perimetro = amLineaEntry.Perimetro
                    perimetroinclinato = amLineaEntry.PerimetroInclinato
                    proprietario = amLineaEntry.Proprietario
                    località = amLineaEntry.Località
                    nota1 = amLineaEntry.Nota1
                    nota2 = amLineaEntry.Nota2
                    idSel = idG
                    ' idLast marks where the first match was found. It lets the second loop resume
                    ' just after it and tells the code below whether any contour was selected.
                    idLast = idG

                    Exit For
                End If
            End If
        Next idG
        ' The second loop runs only when a first selected contour exists. Starting at idLast + 1
        ' avoids counting that contour twice.
        If idLast <> 0 Then
            idG1 = idLast + 1
            For idG = idG1 To objContorni.GetCount
                Dim amLineaEntry As Contorno
                amLineaEntry = objContorni.ContornoByIndex(idG)
                If (Not amLineaEntry.IsDeleted) Then
                    If amLineaEntry.Sel Then
                        NumSel += 1
                        ' For example, two selected contours on layers 3 and 5 give NumSel = 2 and
                        ' Layer = -10. Once a field is -10, every later mismatch just sets it to
                        ' -10 again.
                        If Layer <> amLineaEntry.layer Then Layer = -10
                        If TipoCont <> amLineaEntry.Tipo Then TipoCont = -10
                        ' A later contour whose name is Nothing does not mark the name as mixed.
                        ' It is skipped, not compared with "".
                        If Not IsNothing(amLineaEntry.Nome) AndAlso NomeCont <> amLineaEntry.Nome Then NomeCont = "[xxx]"
                        If Not IsNothing(amLineaEntry.Qualita) AndAlso Qualita <> amLineaEntry.Qualita Then Qualita = "[xxx]"
                        If Not IsNothing(amLineaEntry.Madre) AndAlso Madre <> amLineaEntry.Madre Then Madre = "[xxx]"
                        If Classe <> amLineaEntry.Classe Then Classe = -10
                        If SupCens <> amLineaEntry.SupCens Then SupCens = -10
                        If RA <> amLineaEntry.RA Then RA = -10
                        If RD <> amLineaEntry.RD Then RD = -10
                        If Ditta <> amLineaEntry.Ditta Then Ditta = -10
                        If idLibretto <> amLineaEntry.idLibretto Then idLibretto = -10
                    End If
                End If
            Next idG
        End If

    End Sub

    ''' <summary>
    ''' Inserts a chosen topographic point into a contour, in two calls. In step 1 the user picks
    ''' the point. In step 2 the user picks a contour vertex, and the point's name is placed right
    ''' after that vertex in StriPunti.
    ''' </summary>
    Friend Sub InserisciPuntoCont(ByVal StriCmd As String)

        Dim ActiveWindow As AppWindowIDs.ActiveWindowEnum = getActiveWindow()

        Dim CadDoc As CubeDocument = var_global.getActiveDocument()

        Dim Layers As CubeLayers = CadDoc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = CadDoc.GetPuntiTopo()
        Dim Contorni As CubeContorni = CadDoc.GetContorni()

        Dim co3dpt As co3d
        Dim colore As Short
        Dim ptKey, contKey As Integer

        ' Step 1 moves on to step 2 only for a valid point (ptKey > 0). Otherwise the command
        ' stays in step 1.
        If CmdIS.VarCmdS = 1 Then
            If (SelezionaSingoloPuntoTopo(StriCmd, co3dpt, colore, ptKey)) Then
                If ptKey > 0 Then

                    Dim PtTopo As CubePuntoTopo = PuntiTopo.PointByIndex(ptKey)
                    LblIstruz.Text = MsgLoaderImp.GetMsg(2553)


                    CmdIS.VarCmdS = 2
                    CmdIS.VarCmdOpDef = ""

                    ' The point index is kept in LocalVarInteger(0) until step 2. P1Click is set
                    ' to the point's position so the next pick starts from it.
                    CmdExternalData.LocalVarInteger(0) = ptKey
                    CmdExternalData.P1Click = PtTopo.Pos


                End If
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            ' Here ptKey returns the contour index and contKey returns the picked vertex position
            ' within it.
            If (SelezionaSingoloContorno(StriCmd, colore, ptKey, contKey, co3dpt)) Then
                If ptKey > 0 Then
                    Dim PtTopo As CubePuntoTopo = PuntiTopo.PointByIndex(CmdExternalData.LocalVarInteger(0))
                    Dim CurrContorno = Contorni.ContornoByIndex(ptKey)
                    Dim nvp As Integer
                    Dim NomeVert As Short
                    Dim StriCoordFinale As String
                    ' nvp is estrai's result minus one. The loop below reads the vertex names from
                    ' StrEstr using zero-based indexes 0 to nvp - 1.
                    nvp = StringUtils.estrai("|", CurrContorno.StriPunti) - 1
                    ' The edit needs at least two vertices and a picked vertex before the last
                    ' one, so the point is never added after the final vertex. Otherwise nothing
                    ' changes and the command stays in step 2.
                    If nvp > 1 And contKey < nvp Then
                        ' The undo record starts with operation code 44 and the active window,
                        ' each a 2-byte Short. It then reserves 4 bytes for TipoOp, which is
                        ' filled in only after MemorizzaDatiUndoContorno has written the contour's
                        ' current state.
                        var_global.ReindirFileUndo()
                        var_global.MemUndo.Write(CShort(44))
                        var_global.MemUndo.Write(CShort(ActiveWindow))
                        var_global.MemUndo.Seek(4, IO.SeekOrigin.Current) 'faccio spazio xche poi andro' a scrivere l'indirizzo di inizio dei dati contorni
                        Dim TipoOp As Integer = 0
                        var_global.MemorizzaDatiUndoContorno(TipoOp, CurrContorno, ptKey)
                        'Scrivo l'indirizzo di dove e' la struttura di Locale.Contorni.
                        var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                        ' Offset 4 is exactly the 4 bytes skipped above, after the two 2-byte
                        ' Shorts. Writing here fills the reserved slot without disturbing the
                        ' contour data that follows it.
                        var_global.MemUndo.Write(TipoOp)
                        var_global.MemUndo.Close()

                        StriCoordFinale = ""
                        ' The vertex names are copied in order, and the point's name is added
                        ' after vertex contKey. For example, vertices A, B, C with contKey = 2 and
                        ' point P give "A|B|P|C|".
                        For NomeVert = 1 To nvp
                            StriCoordFinale = StriCoordFinale & StringUtils.StrEstr(NomeVert - 1) & "|"
                            If NomeVert = contKey Then
                                StriCoordFinale = StriCoordFinale & PtTopo.Nome & "|"
                            End If
                        Next
                        CurrContorno.StriPunti = StriCoordFinale
                        ' One name was added, so the vertex count grows by exactly one.
                        CurrContorno.NumV = nvp + 1

                        ' The contour is reprocessed before the graphics are rebuilt, so the
                        ' redraw reflects the new vertex list.
                        CalcDTM.ElaboraContorno(ptKey)

                        RigeneraGrafica(False)

                        AggiornaAutoGestioneProgetto()

                        LblIstruz.Text = MsgLoaderImp.GetMsg(2554) '"Selezionare punto topografico da inserire nel contorno (ESC per terminare)..."

                        ' Resets to step 1 with message 1070 as the default option, and clears the
                        ' stored point so the next insertion starts fresh.
                        CmdIS.VarCmdS = 1
                        CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(1070)

                        CmdExternalData.LocalVarInteger(0) = 0
                    End If

                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Removes a topographic point from a contour, in two calls. In step 1 the user picks the
    ''' point. In step 2 the user picks the contour, and every vertex whose name matches the point
    ''' is dropped from it.
    ''' </summary>
    Friend Sub RimuoviPuntoCont(ByVal StriCmd As String)

        Dim ActiveWindow As AppWindowIDs.ActiveWindowEnum = getActiveWindow()

        Dim CadDoc As CubeDocument = var_global.getActiveDocument()

        Dim Layers As CubeLayers = CadDoc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = CadDoc.GetPuntiTopo()
        Dim Contorni As CubeContorni = CadDoc.GetContorni()

        Dim co3dpt As co3d
        Dim colore As Short
        Dim ptKey, contKey As Integer

        If CmdIS.VarCmdS = 1 Then
            If (SelezionaSingoloPuntoTopo(StriCmd, co3dpt, colore, ptKey)) Then
                If ptKey > 0 Then

                    LblIstruz.Text = MsgLoaderImp.GetMsg(2555)  '"Specificare vertice contorno di inserimento (ESC per terminare)..."

                    CmdIS.VarCmdS = 2
                    CmdIS.VarCmdOpDef = ""

                    ' The picked point index waits in LocalVarInteger(0) for step 2.
                    CmdExternalData.LocalVarInteger(0) = ptKey

                End If
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            If (SelezionaSingoloContorno(StriCmd, colore, ptKey, contKey, co3dpt)) Then
                If ptKey > 0 Then
                    Dim CurrContorno = Contorni.ContornoByIndex(ptKey)
                    ' A two-vertex contour is refused with a warning. The command stays in step 2
                    ' and no undo record is written.
                    If CurrContorno.NumV = 2 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(2556), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    Dim nvp As Integer
                    Dim NomeVert As Short
                    Dim StriCoordFinale As String
                    nvp = StringUtils.estrai("|", CurrContorno.StriPunti) - 1
                    ' contKey is used only in this guard. The vertex actually removed is chosen by
                    ' name, not by the picked position.
                    If nvp > 1 And contKey < nvp Then
                        var_global.ReindirFileUndo()
                        ' Same undo layout as the insertion, but with operation code 45.
                        var_global.MemUndo.Write(CShort(45))
                        var_global.MemUndo.Write(CShort(ActiveWindow))
                        var_global.MemUndo.Seek(4, IO.SeekOrigin.Current) 'faccio spazio xche poi andro' a scrivere l'indirizzo di inizio dei dati contorni
                        Dim TipoOp As Integer = 0

                        var_global.MemorizzaDatiUndoContorno(TipoOp, CurrContorno, ptKey)

                        'Scrivo l'indirizzo di dove e' la struttura di Locale.Contorni.
                        var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                        var_global.MemUndo.Write(TipoOp)
                        var_global.MemUndo.Close()

                        StriCoordFinale = ""
                        Dim nvFin As Integer = 0
                        Dim PtTopo As CubePuntoTopo = PuntiTopo.PointByIndex(CmdExternalData.LocalVarInteger(0))
                        ' Keeps only names that differ from the point's name, ignoring case, so
                        ' every occurrence of the point is removed. For example, "A|P|B|P|" with
                        ' point p becomes "A|B|" and NumV becomes 2. If the point is not in the
                        ' contour, the list comes out unchanged but the undo record is still
                        ' written.
                        For NomeVert = 1 To nvp
                            If String.Compare(PtTopo.Nome, StringUtils.StrEstr(NomeVert - 1), True) <> 0 Then
                                StriCoordFinale = StriCoordFinale & StringUtils.StrEstr(NomeVert - 1) & "|"
                                nvFin += 1
                            End If
                        Next
                        CurrContorno.StriPunti = StriCoordFinale
                        ' NumV is set to the number of names actually kept, not to nvp - 1.
                        CurrContorno.NumV = nvFin

                        CalcDTM.ElaboraContorno(ptKey)

                        RigeneraGrafica(False)

                        AggiornaAutoGestioneProgetto()

                        LblIstruz.Text = MsgLoaderImp.GetMsg(2557)

                        ' Returns to step 1 with no default option and clears the stored point.
                        CmdIS.VarCmdS = 1
                        CmdIS.VarCmdOpDef = ""

                        CmdExternalData.LocalVarInteger(0) = 0

                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Collects a run of topographic points and joins them to one end of an open contour. Step 1
    ''' gathers the points. Step 2 ends the gathering. Step 3 picks the contour. Step 4 chooses
    ''' whether the points go after the last vertex or before the first one.
    ''' </summary>
    Friend Sub AggiungiPuntiContorno(ByVal StriCmd As String)

        Dim ActiveWindow As AppWindowIDs.ActiveWindowEnum = getActiveWindow()

        Dim CadDoc As CubeDocument = var_global.getActiveDocument()

        Dim Layers As CubeLayers = CadDoc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = CadDoc.GetPuntiTopo()
        Dim Contorni As CubeContorni = CadDoc.GetContorni()


        Dim colore As Short
        Dim co3dpt As co3d
        Dim ptKey, contKey As Integer

        Dim i As Integer
        Dim NomeVert As Short
        Dim StriCoordFinale As String

        ' Step 1 never changes VarCmdS, so each pick adds one more point to the run.
        If CmdIS.VarCmdS = 1 Then
            If (SelezionaSingoloPuntoTopo(StriCmd, co3dpt, colore, ptKey)) Then
                If ptKey > 0 Then
                    Dim PtTopo As CubePuntoTopo = PuntiTopo.PointByIndex(ptKey)

                    NumVC += 1

                    ' The point arrays are used from index 1 upward, and NumVC is both the count
                    ' and the highest index. ReDim Preserve grows them by one slot and keeps the
                    ' earlier picks.
                    ReDim Preserve VettCoord(NumVC)
                    ReDim Preserve VettPuntiCont(NumVC)
                    ReDim Preserve VettColTl(NumVC)
                    VettCoord(NumVC) = PtTopo.Pos
                    VettPuntiCont(NumVC) = PtTopo.Nome
                    ' The value stored in LocalVarInteger(0), which the line-style menu handlers
                    ' below write, goes into the slot before the new point. For the first pick,
                    ' that is VettColTl(0).
                    VettColTl(NumVC - 1) = CmdExternalData.LocalVarInteger(0)

                    CmdExternalData.P1Click = PtTopo.Pos

                End If
            End If
        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then
            ' When the command text equals message 601, collection ends. An empty run gives a
            ' warning and returns to step 1.
            If NumVC = 0 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(2558), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CmdIS.VarCmdS = 1
                Exit Sub
            End If
            LblIstruz.Text = MsgLoaderImp.GetMsg(2555)
            ' Step 3 waits for the target contour and offers no default option.
            CmdIS.VarCmdS = 3
            CmdIS.VarCmdOpDef = ""

        ElseIf CmdIS.VarCmdS = 3 Then

            If (SelezionaSingoloContorno(StriCmd, colore, ptKey, contKey, co3dpt)) Then
                If ptKey > 0 Then

                    ' Closed contours are refused, because the run can only be joined to a free
                    ' end.
                    If CalcDTM.ContornoChiuso(ptKey) Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(2559), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    Dim Contorno = Contorni.ContornoByIndex(ptKey)
                    ' The contour index is kept in LocalVarInteger(1) for step 4. Message 825
                    ' becomes the default option, so confirming without typing chooses the append
                    ' branch.
                    CmdExternalData.LocalVarInteger(1) = ptKey
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1072)   '"Specificare posizione di accodamento dei vertici (Prima/Dopo/ESC per terminare)..."
                    CmdIS.VarCmdS = 4
                    CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(825)

                End If
            End If
        ElseIf CmdIS.VarCmdS = 4 Then
            ' Only StriCmd is lowercased, so message 825 must be lowercase to match. This branch
            ' appends the run after the contour's last vertex.
            If StriCmd.ToLower = MsgLoaderImp.GetMsg(825) Then
                var_global.ReindirFileUndo()
                var_global.MemUndo.Write(CShort(45))
                var_global.MemUndo.Write(CShort(ActiveWindow))
                var_global.MemUndo.Seek(4, IO.SeekOrigin.Current) 'faccio spazio xche poi andro' a scrivere l'indirizzo di inizio dei dati contorni
                Dim TipoOp As Integer = 0

                Dim currContorno As Contorno = Contorni.ContornoByIndex(CmdExternalData.LocalVarInteger(1))
                var_global.MemorizzaDatiUndoContorno(TipoOp, currContorno, CmdExternalData.LocalVarInteger(1))

                'Scrivo l'indirizzo di dove e' la struttura di Locale.Contorni.
                var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                var_global.MemUndo.Write(TipoOp)
                var_global.MemUndo.Close()

                StriCoordFinale = ""
                ' The names are appended in pick order. For example, points P1 and P2 added to
                ' "A|B|" give "A|B|P1|P2|".
                For NomeVert = 1 To NumVC
                    StriCoordFinale = StriCoordFinale & VettPuntiCont(NomeVert) & "|"
                Next

                currContorno.StriPunti = currContorno.StriPunti & StriCoordFinale

                CalcDTM.ElaboraContorno(CmdExternalData.LocalVarInteger(1))

                RigeneraGrafica(False)

                AggiornaAutoGestioneProgetto()

                LblIstruz.Text = MsgLoaderImp.GetMsg(2560)  '"Selezionare punto topografico da inserire nel contorno (ESC per terminare)..."

                CmdIS.VarCmdS = 1

                ' The run is cleared and the command goes back to step 1 with message 601 as the
                ' default option, so a new run can start at once.
                NumVC = 0
                VettCoord = Nothing
                VettPuntiCont = Nothing
                VettColTl = Nothing
                CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)
            ElseIf StriCmd.ToLower = MsgLoaderImp.GetMsg(1067) Then
                ' The branch for message 1067 puts the run in front of the contour's first vertex,
                ' using the same undo record as the append branch.
                var_global.ReindirFileUndo()
                var_global.MemUndo.Write(CShort(45))
                var_global.MemUndo.Write(CShort(ActiveWindow))
                var_global.MemUndo.Seek(4, IO.SeekOrigin.Current) 'faccio spazio xche poi andro' a scrivere l'indirizzo di inizio dei dati contorni
                Dim TipoOp As Integer = 0

                Dim currContorno As Contorno = Contorni.ContornoByIndex(CmdExternalData.LocalVarInteger(1))
                var_global.MemorizzaDatiUndoContorno(TipoOp, currContorno, CmdExternalData.LocalVarInteger(1))

                'Scrivo l'indirizzo di dove e' la struttura di Locale.Contorni.
                var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                var_global.MemUndo.Write(TipoOp)
                var_global.MemUndo.Close()

                StriCoordFinale = ""
                ' The run is added in reverse order, so the first pick ends up next to the old
                ' first vertex. For example, P1, P2, P3 added to "A|B|" give "P3|P2|P1|A|B|".
                For NomeVert = NumVC To 1 Step -1
                    StriCoordFinale = StriCoordFinale & VettPuntiCont(NomeVert) & "|"
                Next

                currContorno.StriPunti = StriCoordFinale & currContorno.StriPunti

                ' ColTl grows by NumVC entries so that it stays aligned with the vertices now
                ' shifted forward.
                ReDim Preserve currContorno.ColTl(currContorno.ColTl.Length - 1 + NumVC)
                ' Entries are moved from the top down so that no value is overwritten before it
                ' has been copied. For example, length 4 and NumVC = 2 copy index 3 to 5, 2 to 4
                ' and 1 to 3. Index 0 is left in place.
                For i = currContorno.ColTl.Length - 1 - NumVC To 1 Step -1
                    currContorno.ColTl(i + NumVC) = currContorno.ColTl(i)
                Next
                ' The new leading vertices get the value 1 in ColTl.
                For i = 1 To NumVC
                    currContorno.ColTl(i) = 1
                Next

                CalcDTM.ElaboraContorno(CmdExternalData.LocalVarInteger(1))

                RigeneraGrafica(False)

                AggiornaAutoGestioneProgetto()

                LblIstruz.Text = MsgLoaderImp.GetMsg(2560)  '"Selezionare punto topografico da inserire nel contorno (ESC per terminare)..."

                CmdIS.VarCmdS = 1

                NumVC = 0
                VettCoord = Nothing
                VettPuntiCont = Nothing
                VettColTl = Nothing
                CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)
            Else
                ' Any other answer only gives a warning. The command stays in step 4 with its run
                ' and contour kept.
                MessageBox.Show(MsgLoaderImp.GetMsg(2561), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Splits an open contour at a picked vertex, in a single call. The original keeps the vertices
    ''' up to that vertex, and a new contour gets the rest along with most of the original's
    ''' attributes.
    ''' </summary>
    Friend Sub SpezzaContorno(ByVal StriCmd As String)
        Dim ActiveWindow As AppWindowIDs.ActiveWindowEnum = getActiveWindow()


        Dim Contorni As CubeContorni = var_global.getActiveDocument().GetContorni()

        Dim colore As Short
        Dim co3dpt As co3d
        Dim ptKey, contKey As Integer

        If CmdIS.VarCmdS = 1 Then

            If (SelezionaSingoloContorno(StriCmd, colore, ptKey, contKey, co3dpt)) Then
                If ptKey > 0 Then

                    Dim CurrContorno As Contorno = Contorni.ContornoByIndex(ptKey)
                    ' A closed contour is refused before any undo data is written.
                    If CalcDTM.ContornoChiuso(ptKey) Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(2562), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    Dim nvp As Integer
                    Dim NomeVert As Short
                    Dim StriCoordFinale As String
                    nvp = StringUtils.estrai("|", CurrContorno.StriPunti) - 1
                    If nvp > 1 And contKey < nvp Then
                        ' The split vertex must leave at least two vertices on the first side and
                        ' at least two on the second. For example, with nvp = 6, only contKey
                        ' values 2 to 4 are accepted, and the others give a warning.
                        If contKey > 1 And contKey < nvp - 1 Then
                            var_global.ReindirFileUndo()
                            ' The undo record uses operation code 135 and has one extra trailing
                            ' field, written below.
                            var_global.MemUndo.Write(CShort(135))
                            var_global.MemUndo.Write(CShort(ActiveWindow))
                            var_global.MemUndo.Seek(4, IO.SeekOrigin.Current) 'faccio spazio xche poi andro' a scrivere l'indirizzo di inizio dei dati contorni
                            Dim TipoOp As Integer = 0

                            var_global.MemorizzaDatiUndoContorno(TipoOp, CurrContorno, ptKey)
                            'Scrivo l'indirizzo di dove e' la struttura di Locale.Contorni.
                            var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                            var_global.MemUndo.Write(TipoOp)
                            ' After the reserved slot is filled, the stream is moved back to its
                            ' end so that the contour count before the new contour is added goes
                            ' after the saved contour data.
                            var_global.MemUndo.Seek(0, System.IO.SeekOrigin.End)
                            Dim nuovoindex As Integer = Contorni.GetCount()
                            var_global.MemUndo.Write(nuovoindex)
                            var_global.MemUndo.Close()

                            StriCoordFinale = ""
                            With CurrContorno
                                ' The original keeps vertices 1 to contKey. For example, with A to
                                ' F and contKey = 3, it keeps "A|B|C|" and NumV becomes 3.
                                For NomeVert = 1 To contKey
                                    StriCoordFinale = StriCoordFinale & StringUtils.StrEstr(NomeVert - 1) & "|"
                                Next
                                .StriPunti = StriCoordFinale
                                .NumV = contKey
                            End With

                            ' ListaSize is taken before the new contour is added. It is the index
                            ' later passed to ElaboraContorno for the new contour.
                            Dim ListaSize As Integer = Contorni.GetCount + 1
                            Dim newCont As Contorno = Contorni.AddNewContorno_AutoUID()
                            With newCont
                                ' The new contour copies the naming, ownership, class, layer,
                                ' quality, RA, RD, SupCens and type of the original. Its name gets
                                ' the suffix "_bis".
                                .Nome = CurrContorno.Nome & "_bis"
                                .Ditta = CurrContorno.Ditta
                                .Classe = CurrContorno.Classe
                                .idLibretto = CurrContorno.idLibretto
                                .layer = CurrContorno.layer
                                .Qualita = CurrContorno.Qualita
                                .Ditta = CurrContorno.Ditta
                                .RA = CurrContorno.RA
                                .RD = CurrContorno.RD
                                .SupCens = CurrContorno.SupCens

                                .Tipo = CurrContorno.Tipo
                            End With
                            ' The new contour holds vertices contKey + 1 to nvp, so the two parts
                            ' share no vertex. For example, with nvp = 6 and contKey = 3, it gets
                            ' "D|E|F|" with NumV = 3.
                            newCont.NumV = CShort(nvp - contKey)
                            ReDim newCont.ColTl(nvp - contKey)
                            StriCoordFinale = ""
                            For NomeVert = (contKey + 1) To nvp
                                StriCoordFinale = StriCoordFinale & StringUtils.StrEstr(NomeVert - 1) & "|"
                                ' ColTl values move with their vertices. Original index contKey +
                                ' k becomes index k in the new contour.
                                newCont.ColTl(NomeVert - contKey) = CurrContorno.ColTl(NomeVert)
                            Next
                            newCont.StriPunti = StriCoordFinale

                            ' Both contours are reprocessed before the redraw, the truncated one
                            ' by ptKey and the new one by ListaSize.
                            CalcDTM.ElaboraContorno(ptKey)
                            CalcDTM.ElaboraContorno(ListaSize)

                            RigeneraGrafica(False)

                            AggiornaAutoGestioneProgetto()


                        Else
                            MessageBox.Show(MsgLoaderImp.GetMsg(2563), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Each line-style menu item stores its own code, from 1 to 9, in LocalVarInteger(0). The style
    ''' change runs at once only while the prompt for message 2578 is active. Otherwise the code is
    ''' just stored for later readers, such as step 1 of AggiungiPuntiContorno.
    ''' </summary>
    Private Sub LineaNeraContinuaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineaNeraContinuaToolStripMenuItem.Click
        CmdExternalData.LocalVarInteger(0) = 1
        If CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2578) Then '"Specificare colore di rappresentazione tratto e tipo di tratteggio del contorno da modificare..."
            EseguiModificaTrattoContorno()
        End If
    End Sub

    Private Sub LineaRossaContinuaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineaRossaContinuaToolStripMenuItem.Click
        CmdExternalData.LocalVarInteger(0) = 2
        If CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2578) Then '"Specificare colore di rappresentazione tratto e tipo di tratteggio del contorno da modificare..."
            EseguiModificaTrattoContorno()
        End If
    End Sub

    Private Sub LineaVerdeContinuaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineaVerdeContinuaToolStripMenuItem.Click
        CmdExternalData.LocalVarInteger(0) = 3
        If CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2578) Then '"Specificare colore di rappresentazione tratto e tipo di tratteggio del contorno da modificare..."
            EseguiModificaTrattoContorno()
        End If
    End Sub

    Private Sub LineaNeraTratteggiataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineaNeraTratteggiataToolStripMenuItem.Click
        CmdExternalData.LocalVarInteger(0) = 4
        If CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2578) Then '"Specificare colore di rappresentazione tratto e tipo di tratteggio del contorno da modificare..."
            EseguiModificaTrattoContorno()
        End If
    End Sub

    Private Sub LineaRossaTratteggiataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineaRossaTratteggiataToolStripMenuItem.Click
        CmdExternalData.LocalVarInteger(0) = 5
        If CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2578) Then '"Specificare colore di rappresentazione tratto e tipo di tratteggio del contorno da modificare..."
            EseguiModificaTrattoContorno()
        End If
    End Sub

    Private Sub LineaVerdeTratteggiataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineaVerdeTratteggiataToolStripMenuItem.Click
        CmdExternalData.LocalVarInteger(0) = 6
        If CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2578) Then '"Specificare colore di rappresentazione tratto e tipo di tratteggio del contorno da modificare..."
            EseguiModificaTrattoContorno()
        End If
    End Sub

    Private Sub LineaNeraPunteggiataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineaNeraPunteggiataToolStripMenuItem.Click
        CmdExternalData.LocalVarInteger(0) = 7
        If CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2578) Then '"Specificare colore di rappresentazione tratto e tipo di tratteggio del contorno da modificare..."
            EseguiModificaTrattoContorno()
        End If
    End Sub

    Private Sub LineaRossaPunteggiataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineaRossaPunteggiataToolStripMenuItem.Click
        CmdExternalData.LocalVarInteger(0) = 8
        If CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2578) Then '"Specificare colore di rappresentazione tratto e tipo di tratteggio del contorno da modificare..."
            EseguiModificaTrattoContorno()
        End If
    End Sub

    Private Sub LineaVerdePunteggiataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineaVerdePunteggiataToolStripMenuItem.Click
        CmdExternalData.LocalVarInteger(0) = 9
        If CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2578) Then '"Specificare colore di rappresentazione tratto e tipo di tratteggio del contorno da modificare..."
            EseguiModificaTrattoContorno()
        End If
    End Sub

    ''' <summary>
    ''' Drops the last point picked in AggiungiPuntiContorno by shrinking all three arrays to the
    ''' new count. It does nothing when the run is empty.
    ''' </summary>
    Private Sub AnnullaUltimoPuntoSelezionatoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Click
        If NumVC > 0 Then
            NumVC -= 1
            ReDim Preserve VettColTl(NumVC)
            ReDim Preserve VettCoord(NumVC)
            ReDim Preserve VettPuntiCont(NumVC)
            ' P1Click goes back to the previous point, so the next pick continues from there.
            CmdExternalData.P1Click = VettCoord(NumVC)
        End If
    End Sub

    ''' <summary>
    ''' Sends the "intpti" command, which starts a new run of points.
    ''' </summary>
    Private Sub SequenzaPuntiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SequenzaPuntiToolStripMenuItem.Click
        InviaComando("intpti", True)
    End Sub

    ''' <summary>
    ''' Sends message 825, the same text that step 4 of AggiungiPuntiContorno accepts for appending.
    ''' </summary>
    Private Sub FineTracciamentoContornoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FineTracciamentoContornoToolStripMenuItem.Click
        InviaComando(MsgLoaderImp.GetMsg(825), True) '"F" per fine sequenza punti...
    End Sub
End Class

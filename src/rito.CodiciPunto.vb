' Gathers the ribbon form's commands that act on topographic points: marking a point as vertex or
' direction and clearing that mark, tying blocks, images and nearby texts to points, renaming a
' selection in sequence, creating characteristic points, and dragging CAD vertices that sit on a
' point. The interactive commands are step machines driven by CmdIS.VarCmdS: step 1 collects a
' selection, step 2 runs when the confirm word (message 601) arrives, and a later step may take
' typed input. Edits go into an undo stream laid out the same way each time: a Short record kind
' (124 or 134), a Short window id, then a 4-byte count slot that is skipped and backpatched at
' offset 4 once the entities have been saved. The point code lists are loaded from a
' pipe-separated resource file and reloaded after the code editor closes.
Imports CubeOfficeAppCore.AppWindowIDs
Imports CubeOfficeAppCore.CmdBase
Imports AppShared.GeoLib3Domain
Imports CubeDoc.Types
Imports CubeOfficeAppCore
Imports CubeCustomComponents.ArchPunti
Imports CubeOfficeAppCore.AppDialogs
Imports CubeOfficeAppCore.GraphicUtilsLib
Imports CubeOfficeAppCore.AppCmdInputs
Imports CubeOfficeAppCore.CmdInputState
Imports CubeOfficeAppCore.Dialogs.ThMessageBox
Imports CubeOfficeAppCore.ModalitaProgetto
Imports AppShared.TraduzioneOggetti


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Commands..."

#Region "Punti topografici..."

    ''' <summary>
    ''' Marks the single picked point as a vertex by adding 100 to its Tipo. A point that is already
    ''' a vertex or a direction gets a warning and is left unchanged, so the two roles never stack.
    ''' Example: a point of Tipo 3 becomes 103, and AnnullaPVoPD takes it back to 3.
    ''' </summary>
    Friend Sub ImpostaPuntoVertice(ByVal StriCmd As String)

        Dim apwnd As AppWindowIDs.ActiveWindowEnum = getActiveWindow()
        Dim thDoc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim thLayer As CubeDoc.CubeLayers = thDoc.GetLayers()
        Dim thPTopo As CubeDoc.CubePuntiTopo = thDoc.GetPuntiTopo()
        Dim NumE As Integer
        Dim CoordP As co3d
        Dim PuntoGeneratore As Boolean
        Dim NumBlocco As Short
        ' Runs only at step 1. The selection helper returns the picked point's index in NumE, and
        ' an index of 0 means no point was hit.
        If CmdIS.VarCmdS = 1 Then
            If SelezionaSingoloPuntoTopo(StriCmd, CoordP, NumBlocco, NumE) = True Then
                If NumE > 0 Then
                    Dim ThPto1 As CubeDoc.CubePuntoTopo = thPTopo.PointByIndex(NumE)
                    Dim n As Integer
                    Dim flagPunto1 As Boolean = ThPto1.IsPregeoVertexPt
                    Dim flagPunto2 As Boolean = ThPto1.IsPregeoDirectionPt()

                    ' The vertex check comes first here, so a point that is both gets the "already
                    ' a vertex" message. ImpostaPuntoDirezione checks in the reverse order.
                    If flagPunto1 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1903), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ElseIf flagPunto2 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1904), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ElseIf Not (flagPunto1 Or flagPunto2)

                        ' The undo record is written before Tipo changes so it holds the old
                        ' value. The two Shorts take 4 bytes, so Seek(4, Begin) lands on the count
                        ' slot reserved by the Seek(4, Current) just above.
                        var_global.ReindirFileUndo()
                        var_global.MemUndo.Write(CType(124, Short))
                        var_global.MemUndo.Write(CType(apwnd, Short))
                        var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
                        n = 0
                        ' n starts at zero and is passed to the saver. Whatever value it holds
                        ' afterwards is what gets patched into the count slot.
                        MemorizzaDatiUndoPuntiTopo(n, ThPto1, NumE)
                        var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                        var_global.MemUndo.Write(n)
                        var_global.MemUndo.Close()


                        'si ri-definisce il punto topografico
                        ThPto1.Tipo += 100

                        RigeneraGrafica(False)


                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow as ImpostaPuntoVertice, except the direction role is encoded as +200 on Tipo.
    ''' Example: Tipo 3 becomes 203.
    ''' </summary>
    Friend Sub ImpostaPuntoDirezione(ByVal StriCmd As String)

        Dim apwnd As AppWindowIDs.ActiveWindowEnum = getActiveWindow()
        Dim thDoc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim thLayer As CubeDoc.CubeLayers = thDoc.GetLayers()
        Dim thPTopo As CubeDoc.CubePuntiTopo = thDoc.GetPuntiTopo()
        Dim NumE As Integer
        Dim CoordP As co3d
        Dim PuntoGeneratore As Boolean
        Dim NumBlocco As Short
        If CmdIS.VarCmdS = 1 Then
            If SelezionaSingoloPuntoTopo(StriCmd, CoordP, NumBlocco, NumE) = True Then
                If NumE > 0 Then
                    Dim ThPto1 As CubeDoc.CubePuntoTopo = thPTopo.PointByIndex(NumE)
                    Dim n As Integer
                    Dim flagPunto1 As Boolean = ThPto1.IsPregeoVertexPt
                    Dim flagPunto2 As Boolean = ThPto1.IsPregeoDirectionPt()

                    ' The direction check comes first, so a point carrying both flags reports
                    ' message 1905.
                    If flagPunto2 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1905), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ElseIf flagPunto1 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1906), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ElseIf Not (flagPunto2 Or flagPunto1)

                        var_global.ReindirFileUndo()
                        var_global.MemUndo.Write(CType(124, Short))
                        var_global.MemUndo.Write(CType(apwnd, Short))
                        var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
                        n = 0
                        MemorizzaDatiUndoPuntiTopo(n, ThPto1, NumE)
                        var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                        var_global.MemUndo.Write(n)
                        var_global.MemUndo.Close()

                        'si ri-definisce il punto topografico
                        ThPto1.Tipo += 200

                        RigeneraGrafica(False)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clears either mark by subtracting the amount that set it. A point with neither mark only
    ''' gets a warning, and the undo record is written before the change so the old Tipo can be
    ''' restored.
    ''' </summary>
    Friend Sub AnnullaPVoPD(ByVal StriCmd As String)

        Dim apwnd As AppWindowIDs.ActiveWindowEnum = getActiveWindow()
        Dim thDoc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim thLayer As CubeDoc.CubeLayers = thDoc.GetLayers()
        Dim thPTopo As CubeDoc.CubePuntiTopo = thDoc.GetPuntiTopo()
        Dim NumE As Integer
        Dim CoordP As co3d
        Dim PuntoGeneratore As Boolean
        Dim NumBlocco As Short
        If CmdIS.VarCmdS = 1 Then
            If SelezionaSingoloPuntoTopo(StriCmd, CoordP, NumBlocco, NumE) = True Then
                If NumE > 0 Then
                    Dim ThPto1 As CubeDoc.CubePuntoTopo = thPTopo.PointByIndex(NumE)
                    Dim n As Integer
                    Dim flagPunto1 As Boolean = ThPto1.IsPregeoVertexPt
                    Dim flagPunto2 As Boolean = ThPto1.IsPregeoDirectionPt()

                    If Not (flagPunto1 Or flagPunto2) Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1907), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ElseIf (flagPunto1 Or flagPunto2) Then

                        var_global.ReindirFileUndo()
                        var_global.MemUndo.Write(CType(124, Short))
                        var_global.MemUndo.Write(CType(apwnd, Short))
                        var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
                        n = 0
                        MemorizzaDatiUndoPuntiTopo(n, ThPto1, NumE)
                        var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                        var_global.MemUndo.Write(n)
                        var_global.MemUndo.Close()


                        'si ri-definisce il punto topografico
                        If flagPunto1 Then
                            ThPto1.Tipo -= 100
                        ElseIf flagPunto2 Then
                            ThPto1.Tipo -= 200
                        End If

                        RigeneraGrafica(False)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' At step 1 this only starts the point selection and returns. At step 2 it needs the confirm
    ''' word and an active selection, otherwise it steps back to 1 with a warning.
    ''' </summary>
    Friend Sub AssociaBloccoPunto(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)

        If CmdIS.VarCmdS = 1 Then

            SelezionePuntiTopo(StriCmd)
            Return

        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then

            If SelezioneAttiva(2) = False Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1396), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CmdIS.VarCmdS -= 1
                Return
            Else
                Dim myPtoTopo As PtiTopo = New PtiTopo
                myPtoTopo.AssociaBloccoPunto()
            End If
        End If

        ' This is reached after a block association, and also at step 2 when the typed word is not
        ' the confirm word. Either way the graphics are redrawn and the command is rearmed at step
        ' 1 with the confirm word as default operand, so it can repeat.
        RigeneraGrafica(False)
        PopolaListaLayer()
        LblIstruz.Text = MsgLoaderImp.GetMsg(1251)
        CmdIS.VarCmdS = 1
        CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Fills the two side lists from the active code file. Example: with CodificaAttiva 2 the file
    ''' read is "thcodep2.dat" in the resources folder. If that file is not ready, the lists keep
    ''' their previous contents, because the clearing happens inside the check.
    ''' </summary>
    Private Sub CaricaListeCodici()
        Dim NomeFileCodice As String = mStrResFolder + "thcodep" +
                                           My.Settings.CodificaAttiva.ToString.Trim + ".dat"
        If AppShared.FileUtils.FileReady(NomeFileCodice, True) Then

            Dim RigaPar As String
            Dim nomeper As String
            Dim codice As String
            Dim NumPar As Integer

            ListCodici.Items.Clear()
            ListDescrizioni.Items.Clear()
            ' Encoding.Default reads the file in the system's ANSI code page.
            Using sr = New IO.StreamReader(NomeFileCodice, System.Text.Encoding.Default)
                While Not sr.EndOfStream
                    RigaPar = sr.ReadLine
                    ' estrai splits the line on "|", returns the field count and leaves the fields
                    ' in StrEstr. Lines with fewer than 7 fields are skipped whole.
                    NumPar = AppShared.StringUtils.estrai("|", RigaPar)
                    If NumPar > 6 Then
                        nomeper = AppShared.StringUtils.StrEstr(1)
                        codice = AppShared.StringUtils.StrEstr(0)
                        'Inserimento in tendina codici
                        Select Case nomeper
                            Case "Stazione" : AppShared.StringUtils.StrEstr(1) = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1557)
                            Case "Punto fiduciale" : AppShared.StringUtils.StrEstr(1) = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1558)
                            Case "Spigolo fabbricato" : AppShared.StringUtils.StrEstr(1) = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1559)
                            Case "Chiodo" : AppShared.StringUtils.StrEstr(1) = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1560)
                            Case "Picchetto" : AppShared.StringUtils.StrEstr(1) = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1561)
                            Case "Cippo" : AppShared.StringUtils.StrEstr(1) = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1562)
                            Case "Dividente" : AppShared.StringUtils.StrEstr(1) = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1563)
                        End Select
                        ' Description and code are added together, so the same index pairs them in
                        ' the two lists.
                        ListDescrizioni.Items.Add(AppShared.StringUtils.StrEstr(1))
                        ListCodici.Items.Add(AppShared.StringUtils.StrEstr(0))
                    End If
                End While
                sr.Close()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Picking a description makes it the default operand and echoes it in the prompt. Example:
    ''' "Chiodo" gives the prompt message 1897 followed by " {Chiodo}". An empty pick clears the
    ''' default operand.
    ''' </summary>
    Private Sub ListDescrizioni_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListDescrizioni.SelectedIndexChanged
        If ListDescrizioni.Text.Trim = "" Then
            LblIstruz.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1897)
            CmdIS.VarCmdOpDef = ""
        Else
            LblIstruz.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1897) + " {" + ListDescrizioni.Text.Trim + "}"
            CmdIS.VarCmdOpDef = ListDescrizioni.Text.Trim
        End If
        LblListDescr.Visible = True
        ListDescrizioni.Visible = True
        LblListCode.Visible = True
        ListCodici.Visible = True
    End Sub

    ''' <summary>
    ''' Same as the description handler, but it offers the code text as the default operand, under
    ''' prompt message 1899.
    ''' </summary>
    Private Sub ListCodici_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListCodici.SelectedIndexChanged
        If ListCodici.Text.Trim = "" Then
            LblIstruz.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1899)
            CmdIS.VarCmdOpDef = ""
        Else
            LblIstruz.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1899) + " {" + ListCodici.Text.Trim + "}"
            CmdIS.VarCmdOpDef = ListCodici.Text.Trim
        End If
        LblListDescr.Visible = True
        ListDescrizioni.Visible = True
        LblListCode.Visible = True
        ListCodici.Visible = True
    End Sub

    ''' <summary>
    ''' Runs the code editor modally, then re-reads the file so the lists show any edits made in it.
    ''' </summary>
    Friend Sub CodiciPuntoGestione()

        Dim myFrm = New frm_CodiciPto
        myFrm.ShowDialog()
        myFrm.Dispose()
        'ricarica delle liste
        CaricaListeCodici()
    End Sub

    ''' <summary>
    ''' Refuses to start on a document with no topographic points. Graphics and the layer list are
    ''' refreshed only when the options dialog (mode 5) reports that it ran.
    ''' </summary>
    Friend Sub ElaboraCodiciPunto()

        Dim apwnd As AppWindowIDs.ActiveWindowEnum = getActiveWindow()
        Dim thDoc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim thLayer As CubeDoc.CubeLayers = thDoc.GetLayers()
        Dim thPTopo As CubeDoc.CubePuntiTopo = thDoc.GetPuntiTopo()
        If thPTopo.GetCount = 0 Then
            MessageBox.Show(MsgLoaderImp.GetMsg(1908), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim mFormDemp = New frm_Elaborazioni(apwnd)
        If var_global.OpzioniDiElaborazione(mFormDemp, 5, _
            MsgLoaderImp.GetMsg(1909), _
            MsgLoaderImp.GetMsg(1910) + vbCrLf + _
            MsgLoaderImp.GetMsg(1911), 0) Then
            RigeneraGrafica(False)
            PopolaListaLayer()
        End If
        mFormDemp.Dispose()
    End Sub

    ''' <summary>
    ''' Reports whether any vertex of a visible, typed drawing entity coincides with CoordP.
    ''' Hatches, elevation dimensions and entities inside a block (NumBlocco other than 0) are
    ''' ignored.
    ''' </summary>
    Public Function EntCadOnPuntoTopo(ByVal CoordP As co3d) As Boolean

        Dim thDoc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim thLayer As CubeDoc.CubeLayers = thDoc.GetLayers()
        Dim thDis As CubeDoc.CubeEntDisPianta = thDoc.GetEntDisPianta()
        Dim i As Integer
        Dim n As Integer
        For i = 1 To thDis.GetCount()
            Dim thEnt As Disegno = thDis.EntDisPiantaByIndex(i)
            If thLayer.LayerByIndex(thEnt.Layer).Visibile And thEnt.Tipo > 0 And thEnt.Tipo <> EntityTypeEnum.CubeHatch And thEnt.Tipo <> EntityTypeEnum.CubeDQuotaElev And thEnt.NumBlocco = 0 Then
                For n = 1 To thEnt.Num
                    ' The match tolerance applies to each axis on its own, so the test is a box of
                    ' half-side Teta. Example: with Teta 0.001, the vertex (10.0005, 5, 0) matches
                    ' the point (10, 5, 0). The method returns on the first hit.
                    If Math.Abs(thEnt.VertexCoords(n).x - CoordP.x) < var_global.Teta And _
                        Math.Abs(thEnt.VertexCoords(n).y - CoordP.y) < var_global.Teta And _
                        Math.Abs(thEnt.VertexCoords(n).z - CoordP.z) < var_global.Teta Then
                        Return True
                    End If
                Next
            End If
        Next i
        Return False

    End Function

    ''' <summary>
    ''' Moves every CAD vertex lying on coordP to NewPos and saves each touched entity to undo
    ''' first. Unlike EntCadOnPuntoTopo, the filter here also admits hatches and block members.
    ''' </summary>
    Friend Sub ModificaCADonPuntiTopo(ByVal coordP As co3d, ByVal NewPos As co3d)

        Dim apwnd As AppWindowIDs.ActiveWindowEnum = getActiveWindow()
        Dim thDoc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim thLayer As CubeDoc.CubeLayers = thDoc.GetLayers()
        Dim thDis As CubeDoc.CubeEntDisPianta = thDoc.GetEntDisPianta()
        Dim i As Integer
        Dim n As Integer
        'Modifica EntCAD in Undo
        var_global.ReindirFileUndo()
        var_global.MemUndo.Write(CType(124, Short))
        var_global.MemUndo.Write(CType(apwnd, Short))
        var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
        Dim numdatisalvati As Integer = 0
        For i = 1 To thDis.GetCount()
            Dim thEnt As Disegno = thDis.EntDisPiantaByIndex(i)
            If thLayer.LayerByIndex(thEnt.Layer).Visibile And thEnt.Tipo > 0 Then
                For n = 1 To thEnt.Num
                    If Math.Abs(thEnt.VertexCoords(n).x - coordP.x) < var_global.Teta And _
                        Math.Abs(thEnt.VertexCoords(n).y - coordP.y) < var_global.Teta And _
                        Math.Abs(thEnt.VertexCoords(n).z - coordP.z) < var_global.Teta Then
                        'salvataggio entità in UNDO
                        MemorizzaDatiUndoCAD(numdatisalvati, thEnt, i)
                        'modifica
                        Select Case thEnt.Tipo
                            Case EntityTypeEnum.CubeLine, EntityTypeEnum.CubeDQuotaRareOld, EntityTypeEnum.CubeSymbol10, EntityTypeEnum.CubeSymbol100, EntityTypeEnum.CubeSymbol1000, _
                                EntityTypeEnum.CubeDQuotaRare, EntityTypeEnum.CubeDQuotaFitt
                                thEnt.VertexCoords(n) = NewPos
                            Case EntityTypeEnum.CubeText, EntityTypeEnum.CubeDTxtQuotaOld, EntityTypeEnum.CubeDTxtQuota, _
                                EntityTypeEnum.CubeDTxtSup
                                ' Text-like entities are moved by their anchor, vertex 1,
                                ' whichever of their vertices matched.
                                thEnt.VertexCoords(1) = NewPos
                            Case EntityTypeEnum.CubeHatch
                                thEnt.VertexCoords(n) = NewPos
                                ' A hatch's fill is rebuilt after its boundary vertex moves, so
                                ' the fill follows the new outline.
                                GeneraCampitura(thEnt)
                        End Select
                    End If
                Next
            End If
        Next i

        var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
        var_global.MemUndo.Write(numdatisalvati)
        var_global.MemUndo.Close()

    End Sub

    ''' <summary>The image the user picks for the point; "" when none is chosen.</summary>
    Private Sub LinkImagetoPoint(ByRef NomeImmagine As String)
        ' The dialog is disposed when the Using block ends, whether the user picked a file or
        ' cancelled.
        Using dlg As New OpenFileDialog With {.Filter = "Immagini|*.jpg;*.jpeg;*.png;*.bmp;*.gif;*.tif;*.tiff"}
            NomeImmagine = If(dlg.ShowDialog() = DialogResult.OK, dlg.FileName, "")
        End Using
    End Sub

    ''' <summary>
    ''' The image becomes a TIFF named after the point in the job's folder, with its world file centred
    ''' on the point at one drawing unit per pixel (a photo carries no scale of its own); NomeImmagine
    ''' then names the TIFF.
    ''' </summary>
    Private Sub TransformInGeoTIFF(ByVal pto As CubePuntoTopo, ByRef NomeImmagine As String)
        ' The output goes to the open job's folder when a job file is open; otherwise it goes next
        ' to the source image.
        Dim cartella = IO.Path.GetDirectoryName(If(FileThpAperto <> "", FileThpAperto, NomeImmagine))
        Dim tif = IO.Path.Combine(cartella, pto.Nome & ".tif")
        Using img As New Bitmap(NomeImmagine)
            ' The save is skipped when the source already is the target TIFF, since a Bitmap keeps
            ' its source file open while loaded.
            If Not String.Equals(IO.Path.GetFullPath(NomeImmagine), IO.Path.GetFullPath(tif), StringComparison.OrdinalIgnoreCase) Then img.Save(tif, Imaging.ImageFormat.Tiff)
            ' World file lines are: pixel width, two rotations, negative pixel height, then the
            ' top-left pixel's x and y. Example: a point at (1000, 2000) with a 400×300 image
            ' gives 800 and 2150. With / the halves are Doubles, so a width of 401 gives an offset
            ' of 200.5.
            IO.File.WriteAllLines(IO.Path.ChangeExtension(tif, "tfw"), {"1", "0", "0", "-1",
                (pto.Pos.x - img.Width / 2).ToString(Globalization.CultureInfo.InvariantCulture),
                (pto.Pos.y + img.Height / 2).ToString(Globalization.CultureInfo.InvariantCulture)})
        End Using
        NomeImmagine = tif
    End Sub

    ''' <summary>
    ''' Step 1 selects. Step 2 with the confirm word links one chosen image to the selected point.
    ''' With no selection it silently steps back to 1.
    ''' </summary>
    Friend Sub AssociaImmaginePunto(ByVal StriCmd As String)

        Dim thDoc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim thLayer As CubeDoc.CubeLayers = thDoc.GetLayers()
        Dim thPTopo As CubeDoc.CubePuntiTopo = thDoc.GetPuntiTopo()
        If CmdIS.VarCmdS = 1 Then

            SelezioneGenerale(StriCmd, 1, 0)


        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then
            'sblocco entità associate all'elemento selezionato in caso di richiesta di modifica
            If SelezioneAttiva(2) = False Then
                CmdIS.VarCmdS -= 1
            Else
                ' When more than one point is selected nothing is done, and the command state is
                ' left where it is.
                If thPTopo.CountSelected <= 1 Then
                    Dim pto As CubePuntoTopo = thPTopo.GetFirstSelected.Value
                    Dim thisImage As String = ""
                    LinkImagetoPoint(thisImage)
                    If thisImage <> "" Then
                        TransformInGeoTIFF(pto, thisImage)
                        ' Risorsa keeps a pipe-separated list of resources. Example: "a.tif"
                        ' becomes "a.tif|b.tif" when a second image is linked.
                        If pto.Risorsa <> "" Then
                            pto.Risorsa &= "|"
                        End If
                        pto.Risorsa &= thisImage
                    End If
                    thPTopo.UnselectAll()
                    ResettaComandi()
                    AggiornaAutoGestioneProgetto()
                End If

            End If

        End If

    End Sub


    ''' <summary>
    ''' Picks a seed name by Tipo: 1 and 2 read the last measured and last auxiliary names from
    ''' settings, 3 and 4 take LocalVarString(0), and any other value seeds with an empty string.
    ''' The result is whatever FindUniqueName makes of the seed.
    ''' </summary>
    Friend Function NomePuntoProposto(ByVal Tipo As Short, Optional ByRef idPto As Integer = 0) As String
        Dim thPtiTopo As CubePuntiTopo


        thPtiTopo = getActiveDocument.GetPuntiTopo()
        Dim nomeProposto As String = ""
        Select Case Tipo
            Case 1
                nomeProposto = My.Settings.LastPtoMis
            Case 2
                nomeProposto = My.Settings.LastPtoAux
            Case 3
                nomeProposto = LocalVarString(0)
            Case 4
                nomeProposto = LocalVarString(0)
        End Select

        Return thPtiTopo.FindUniqueName(nomeProposto)


    End Function


    ''' <summary>
    ''' Step 2 needs a selection checked with mode 3. After the points are updated from nearby
    ''' texts, the command rearms at step 1 with the confirm word as default operand, so another
    ''' round can follow.
    ''' </summary>
    Friend Sub PropPuntoDaTestoVicino(ByVal StriCmd As String)

        If CmdIS.VarCmdS = 1 Then

            SelezioneGenerale(StriCmd, 1, 0)

        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then

            If SelezioneAttiva(3) = False Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1914), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CmdIS.VarCmdS -= 1
            Else
                Dim myPtoTopo As PtiTopo = New PtiTopo()
                myPtoTopo.ModifPtoByNearTxt()
                RigeneraGrafica(False)
                AggiornaAutoGestioneProgetto()
                LblIstruz.Text = MsgLoaderImp.GetMsg(1257)
                CmdIS.VarCmdS = 1
                CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)
                Cursor.Current = Cursors.Default

            End If

        End If
    End Sub

    ''' <summary>
    ''' Has three steps: select, confirm, then type the starting name. The prompt at step 2 differs
    ''' for one point (30130) and for several (30129).
    ''' </summary>
    Friend Sub RinominaSequenzaPunti(ByVal StriCmd As String)

        Dim apwnd As AppWindowIDs.ActiveWindowEnum = getActiveWindow()
        Dim thDoc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim thLayer As CubeDoc.CubeLayers = thDoc.GetLayers()
        Dim thPTopo As CubeDoc.CubePuntiTopo = thDoc.GetPuntiTopo()
        Dim n As Integer

        If CmdIS.VarCmdS = 1 Then

            SelezioneGenerale(StriCmd, 1, 0)

        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then

            If SelezioneAttiva(2) = False Then
                MessageBox.Show(MsgLoaderImp.GetMsg(30104), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CmdIS.VarCmdS -= 1


            Else
                If thPTopo.CountSelected > 1 Then
                    LblIstruz.Text = MsgLoaderImp.GetMsg(30129)
                Else
                    LblIstruz.Text = MsgLoaderImp.GetMsg(30130)
                End If
                ' Step 3 takes free text, so the default operand is cleared to stop the confirm
                ' word from being supplied as the name.
                CmdIS.VarCmdS = 3
                CmdIS.VarCmdOpDef = ""
            End If
            Return

        ElseIf CmdIS.VarCmdS = 3 Then

            var_global.ReindirFileUndo()
            ' Rename records use kind 134 rather than 124. The count slot is patched at offset 4
            ' as in the other commands.
            var_global.MemUndo.Write(CType(134, Short))
            var_global.MemUndo.Write(CType(apwnd, Short))
            var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
            Dim numdatisalvati As Integer = 0
            Dim actName As String

            Dim nodoCorrente As LinkedListNode(Of CubePuntoTopo)
            Dim newName = StriCmd.Trim
            nodoCorrente = thPTopo.GetFirstSelected
            While Not IsNothing(nodoCorrente)
                Dim pto As CubePuntoTopo = nodoCorrente.Value
                ' The index is looked up by the current name, before the rename, because the undo
                ' saver is given the index alongside the point.
                Dim numPto As Integer = thPTopo.IndexByName(pto.Nome)
                'salvataggio entità in UNDO
                MemorizzaDatiUndoPuntiTopo(numdatisalvati, pto, numPto)
                'modifica del nome
                newName = thPTopo.FindUniqueNameForPoint(newName, pto)
                pto.Nome = newName

                nodoCorrente = thPTopo.GetNextSelected(nodoCorrente)
            End While

            var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
            var_global.MemUndo.Write(numdatisalvati)
            var_global.MemUndo.Close()

            ' Selection and command state are reset, so the next command starts fresh at step 1.
            ResetSelezione()
            ResettaComandi()
            RigeneraGrafica(False)
            AggiornaAutoGestioneProgetto()
            Return


        End If
    End Sub


    ''' <summary>
    ''' Step 1 selects CAD entities only. Step 2, with the confirm word and a selection, opens
    ''' calculation options (mode 19) and creates the chosen kinds of characteristic points.
    ''' </summary>
    Friend Sub NuoviPuntiCaratteristici(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)

        If CmdIS.VarCmdS = 1 Then

            SelezionaSoloCAD(StriCmd, entGrafiche, 0)

        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then

            If SelezioneAttiva(1) = False Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1430), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CmdIS.VarCmdS -= 1
            Else
                Dim mFormDemp = New frm_OpCalc()
                If OpzioniDiCalcolo.OpzioniDiCalcolo(mFormDemp, 19, _
                    MsgLoaderImp.GetMsg(1350), _
                    MsgLoaderImp.GetMsg(1351) + vbCrLf + MsgLoaderImp.GetMsg(1352), 0, Nothing) Then
                    Cursor.Current = Cursors.WaitCursor
                    ' The target layer is resolved from the name shown in the dialog. The two
                    ' False arguments are passed through to LayerByName as written.
                    Dim LayerPto As Short = LayerByName(mFormDemp.LblLayerPtiCar.Text, False, False)
                    Dim thStartNameP As String = mFormDemp.TxtStartPtiCar.Text
                    ' The start name is stepped back by one before creation and handed to
                    ' CreaPuntiCaratteristici in that state.
                    var_globalGPS.IncrementaNomePq(thStartNameP, -1)
                    Dim myPtoTopo As PtiTopo = New PtiTopo()
                    ' Each checkbox enables one kind of characteristic point. The last flag
                    ' controls duplicate points.
                    myPtoTopo.CreaPuntiCaratteristici(thStartNameP, LayerPto, _
                            mFormDemp.OpPtiCacPC.Checked, mFormDemp.OpPtiCarEL.Checked, mFormDemp.OpPtiCarML.Checked, _
                            mFormDemp.OpPtiCarVP.Checked, mFormDemp.OpPtiCarVC.Checked, mFormDemp.OpPtiCarVF.Checked, _
                            mFormDemp.OpPtiCarCC.Checked, mFormDemp.OpPtiCarCA.Checked, mFormDemp.OpPtiCarIT.Checked, _
                            mFormDemp.OpPtiCarNoDoppi.Checked)
                    mFormDemp.Close()
                    mFormDemp.Dispose()
                    RigeneraGrafica(False)
                    AggiornaAutoGestioneProgetto()
                    Cursor.Current = Cursors.Default
                End If
            End If

        End If


    End Sub

    ''' <summary>
    ''' Hands the editor the data, resource and temp folders before showing it, since it works from
    ''' those paths. The form is disposed once it closes.
    ''' </summary>
    Friend Sub EditaSimboli()

        Dim mFormEditsmb = New ThEditor.FrmEdSimb()
        mFormEditsmb.ThpDataDir = mStrDataFolder
        mFormEditsmb.ThpResDir = mStrResFolder
        mFormEditsmb.ThpTempDir = mStrTempFolder
        mFormEditsmb.ShowDialog()
        mFormEditsmb.Dispose()

    End Sub

#End Region

#End Region

End Class

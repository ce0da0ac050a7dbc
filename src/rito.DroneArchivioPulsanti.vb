' Runs the drone-mission commands and several other ribbon, menu and startup actions of the rito
' form. The mission commands are state machines driven by CmdIS.VarCmdS: each input event calls
' the handler again with the command string, one step runs, and the step counter advances. Values
' that must outlive a single call are kept in LocalVarInteger(0) and P1Click. Selection uses
' SelezionaSingolaEntCAD and checks that a polyline was picked, then the work is handed to
' ClsDrone or frm_drone, and the graphics are regenerated. The rest covers writing text records to
' a stream, the help manual and about box, importing points from the archive with an undo record,
' file previews, the one-shot activation timer, language switching and ribbon buttons that forward
' localized command names to InviaComando.
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeDoc.CubeEntDisPiantaPDF
Imports AppShared
Imports AppSharedCS
Imports CubeOfficeAppCore
Imports ActivationCube
Imports ActivationCube.globalVariables_ActivationCube

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef



#Region "GESTIONE MISSIONE DRONE"

    ''' <summary>
    ''' Three-step command, one step per call. Step 1 accepts only a closed polyline and highlights
    ''' it. Step 2 stores the first clicked point and marks it with a cross. Step 3 takes the second
    ''' point, builds the flight mission from the two points and the polyline index, deselects the
    ''' polyline and returns to step 1. Each time the step changes, VarCmdOpDef is cleared.
    ''' </summary>
    Friend Sub MissioneDrone(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta) Implements RitoInterfaceDef.MissioneDrone


        Dim activeWindow = getActiveWindow()

        Dim MyellebaseP1 As co3d
        Dim MyEllePunto As Short
        Dim RilevatoSHP As Integer
        Dim IdxSHP As Integer

        ' If step 1 has no valid selection, VarCmdS stays at 1, so the next input retries the
        ' selection.
        If CmdIS.VarCmdS = 1 Then

            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, MyEllePunto, RilevatoSHP, IdxSHP, MyellebaseP1) Then
                If RilevatoSHP > 0 Then

                    Dim MyEnt As Disegno = entGrafiche.EntDisPiantaByIndex(RilevatoSHP)
                    ' A non-polyline or an open polyline gets a warning and leaves the step at 1.
                    If MyEnt.Tipo <> EntityTypeEnum.Polyline Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1677), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    If Not CType(MyEnt, PolylineEntity).IsClosed() Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(2017), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If

                    ' The polyline index must be stored here because the locals are reset on every
                    ' call and step 3 needs this index.
                    LocalVarInteger(0) = RilevatoSHP

                    MyEnt.Sel = True
                    EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)

                    LblIstruz.Text = MsgLoaderImp.GetMsg(2018)
                    CmdIS.VarCmdS = 2
                    CmdIS.VarCmdOpDef = ""
                    Exit Sub
                End If
            End If

            Exit Sub

        End If

        If CmdIS.VarCmdS = 2 Then

            ' If no coordinate can be extracted, the step stays at 2 and waits for another input.
            If EstraiCoordinate(StriCmd, MyellebaseP1, MyEllePunto) Then
                ' P1Click keeps the first point until step 3, which pairs it with the second
                ' point.
                P1Click = MyellebaseP1

                mCAD2DWindow.DisegnaCrocetta(P1Click.x, P1Click.y, mCAD2DWindow.GBuffers.BufferGraphicPianta)

                LblIstruz.Text = MsgLoaderImp.GetMsg(2019)
                CmdIS.VarCmdS = 3
                CmdIS.VarCmdOpDef = ""
                Exit Sub
            End If

        End If

        If CmdIS.VarCmdS = 3 Then
            If EstraiCoordinate(StriCmd, MyellebaseP1, MyEllePunto) Then

                Dim drone = New ClsDrone(activeWindow)

                drone.CreaMissioneVolo(P1Click.x, P1Click.y, MyellebaseP1.x, MyellebaseP1.y, LocalVarInteger(0))

                ' Deselects through the stored index, because RilevatoSHP is filled only during
                ' step 1.
                entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0)).Sel = False


                RigeneraGrafica(False)

                LblIstruz.Text = MsgLoaderImp.GetMsg(2020)
                ' Returns to step 1 so the same command can start another mission straight away.
                CmdIS.VarCmdS = 1
                CmdIS.VarCmdOpDef = ""
            End If
        End If

    End Sub


    ''' <summary>
    ''' Processo che permette di creare la missione seguendo il percorso della singola polilinea fino al suo completamento
    ''' </summary>
    Friend Sub MissioneDroneSuPolilinea(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)

        ' Single-step command and the reverse of MissioneDrone: it accepts only an open polyline.
        ' It writes an undo record of that polyline and then lets ClsDrone build the mission along
        ' its path. VarCmdS is never changed here.
        Dim activeWindow = getActiveWindow()
        Dim MyellebaseP1 As co3d
        Dim MyEllePunto As Short
        Dim RilevatoSHP As Integer
        Dim IdxSHP As Integer

        If CmdIS.VarCmdS = 1 Then
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, MyEllePunto, RilevatoSHP, IdxSHP, MyellebaseP1) Then
                If RilevatoSHP > 0 Then

                    ' The index is stored before validation, so after a rejected pick it holds a
                    ' polyline that is not used.
                    LocalVarInteger(0) = RilevatoSHP

                    Dim MyEnt As Disegno = entGrafiche.EntDisPiantaByIndex(RilevatoSHP)
                    If MyEnt.Tipo <> EntityTypeEnum.Polyline Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1677), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    If CType(MyEnt, PolylineEntity).IsClosed Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1843), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    MyEnt.Sel = True

                    EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)
                    ' Undo record layout: an Int16 code 210, an Int16 window ID, a 4-byte count
                    ' slot, then the entity data. The record is written before ClsDrone runs, so
                    ' it holds the polyline as it was before the mission.
                    ReindirFileUndo()
                    MemUndo.Write(Convert.ToInt16(210))
                    MemUndo.Write(CShort(activeWindow))

                    ' Skips over 4 bytes to reserve the Int32 count. The count is known only after
                    ' MemorizzaDatiUndoCAD has written the entity data.
                    MemUndo.Seek(4, System.IO.SeekOrigin.Current)
                    Dim NumAttivita As Integer = 0
                    MemorizzaDatiUndoCAD(NumAttivita, MyEnt, RilevatoSHP)
                    ' Offset 4 is the end of the two Int16 values (2 + 2 bytes), so the count
                    ' lands in the reserved slot. For example, if NumAttivita comes back as 1,
                    ' bytes 4 to 7 hold 1.
                    MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
                    MemUndo.Write(NumAttivita)
                    MemUndo.Close()

                    Dim drone = New ClsDrone(activeWindow)
                    drone.MissioneSuPolilinea(RilevatoSHP)

                    ' Here LocalVarInteger(0) equals RilevatoSHP, so this clears the selection
                    ' made above.
                    entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0)).Sel = False

                    RigeneraGrafica(False)

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the flight-simulation form for an open polyline. It does nothing when the active
    ''' document's fieldbook has no surveys. The closed test compares the Flags field for equality
    ''' with closedPolyline instead of calling IsClosed. A zero in any one coordinate of the first
    ''' vertex is enough to reject the polyline.
    ''' </summary>
    Friend Sub SimulaMissioneVolo(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim activeWindow = getActiveWindow()

        If getActiveDocument().GetFieldbook.GetSurveyCount = 0 Then
            Exit Sub
        End If

        Dim MyellebaseP1 As co3d
        Dim MyEllePunto As Short
        Dim RilevatoSHP As Integer
        Dim IdxSHP As Integer

        If CmdIS.VarCmdS = 1 Then

            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, MyEllePunto, RilevatoSHP, IdxSHP, MyellebaseP1) Then
                If RilevatoSHP > 0 Then

                    Dim MyEnt As Disegno = entGrafiche.EntDisPiantaByIndex(RilevatoSHP)
                    If MyEnt.Tipo <> EntityTypeEnum.Polyline Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1677), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    If MyEnt.Flags = EntFlagsEnum.closedPolyline Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1843), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    'Se il punto ha coordinate 0, allora non è nessun vertice
                    If MyEnt.VertexCoords(0).x = 0 Or MyEnt.VertexCoords(0).y = 0 Or MyEnt.VertexCoords(0).z = 0 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(2021), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If

                    ' The form gets the polyline index as idxP and a fixed idxL of 1.
                    Dim FrmDrone As New CubeOfficeAppCore.frm_drone(activeWindow)
                    FrmDrone.idxP = RilevatoSHP
                    FrmDrone.idxL = 1
                    ' The form's top-left corner is placed on the top-left of the drawing canvas,
                    ' in screen coordinates, for the 2D or 3D window. In any other window the form
                    ' is never shown but is still disposed.
                    If activeWindow = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD2D Then
                        FrmDrone.Location = mCAD2DWindow.PicCADPianta.PointToScreen(New Point(0, 0))
                        FrmDrone.ShowDialog(Me)
                    ElseIf activeWindow = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D Then
                        FrmDrone.Location = mCAD3DWindow.PicCAD3D.PointToScreen(New Point(0, 0))
                        FrmDrone.ShowDialog(Me)
                    End If

                    FrmDrone.Dispose()


                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same selection checks as SimulaMissioneVolo, then asks ClsDrone to check the
    ''' mission photos for the chosen polyline.
    ''' </summary>
    Friend Sub VerificaFotoMissioneDRone(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim activeWindow = getActiveWindow()

        Dim MyellebaseP1 As co3d
        Dim MyEllePunto As Short
        Dim RilevatoSHP As Integer
        Dim IdxSHP As Integer

        If CmdIS.VarCmdS = 1 Then

            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, MyEllePunto, RilevatoSHP, IdxSHP, MyellebaseP1) Then
                If RilevatoSHP > 0 Then
                    Dim MyEnt As Disegno = entGrafiche.EntDisPiantaByIndex(RilevatoSHP)
                    If MyEnt.Tipo <> EntityTypeEnum.Polyline Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1677), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    If MyEnt.Flags = EntFlagsEnum.closedPolyline Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1843), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    'Se il punto ha coordinate 0, allora non è nessun vertice
                    If MyEnt.VertexCoords(0).x = 0 Or MyEnt.VertexCoords(0).y = 0 Or MyEnt.VertexCoords(0).z = 0 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(2021), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If

                    LblIstruz.Text = MsgLoaderImp.GetMsg(2022)

                    Dim drone = New ClsDrone(activeWindow)
                    drone.VerificaFotoMissione(RilevatoSHP)

                    ' After the check, the project management data, the layer list and the
                    ' graphics are refreshed in that order, and then the completion message is
                    ' shown.
                    AggiornaAutoGestioneProgetto()
                    PopolaListaLayer()
                    RigeneraGrafica(False)


                    LblIstruz.Text = MsgLoaderImp.GetMsg(2023)
                    ' Stays at step 1, so every valid pick runs a new check.
                    CmdIS.VarCmdS = 1
                End If
            End If

        End If

    End Sub

#End Region


#Region "COSTANTI SIMBOLI FORMATTED"

    ''' <summary>
    ''' Writes one ADDTEXT record of ten lines: text, font name, size, foreground colour, background
    ''' colour, bold, italic and underline flags, and an alignment code. The size is written
    ''' multiplied by 20, so a DimFont of 12 becomes "240". Allin values 0 to 3 map to "dx", "sx",
    ''' "ce" and "gi". Any other value writes no alignment line, and the record is then one line
    ''' shorter.
    ''' </summary>
    Private Sub FormattedText(ByVal MyStreamW As IO.StreamWriter, ByVal MyText As String, ByVal MyFont As String, ByVal DimFont As Short, _
                              ByVal FontColor As String, ByVal FontBackColor As String, ByVal Bold As Short, ByVal Italic As Short, ByVal Underline As Short, ByVal Allin As Short)

        MyStreamW.WriteLine("ADDTEXT")
        MyStreamW.WriteLine(MyText)
        MyStreamW.WriteLine(MyFont)
        MyStreamW.WriteLine((DimFont * 20).ToString.Trim)
        MyStreamW.WriteLine(FontColor)
        MyStreamW.WriteLine(FontBackColor)
        MyStreamW.WriteLine(Bold.ToString.Trim)
        MyStreamW.WriteLine(Italic.ToString.Trim)
        MyStreamW.WriteLine(Underline.ToString.Trim)
        Select Case Allin
            Case 0
                MyStreamW.WriteLine("dx")
            Case 1
                MyStreamW.WriteLine("sx")
            Case 2
                MyStreamW.WriteLine("ce")
            Case 3
                MyStreamW.WriteLine("gi")
        End Select

    End Sub

    ''' <summary>
    ''' Writes an ADDTEXT record with the same layout as FormattedText to produce a blank line: a
    ''' single space in Arial, both colours "&amp;HFFFFFFFF", all style flags 0 and "sx" alignment.
    ''' The height is DimRow times 20, so 10 gives "200".
    ''' </summary>
    Private Sub EmptyRow(ByVal MyStreamW As IO.StreamWriter, ByVal DimRow As Short)

        MyStreamW.WriteLine("ADDTEXT")
        MyStreamW.WriteLine(" ")
        MyStreamW.WriteLine("Arial")
        MyStreamW.WriteLine((DimRow * 20).ToString.Trim)
        MyStreamW.WriteLine("&HFFFFFFFF")
        MyStreamW.WriteLine("&HFFFFFFFF")
        MyStreamW.WriteLine("0")
        MyStreamW.WriteLine("0")
        MyStreamW.WriteLine("0")
        MyStreamW.WriteLine("sx")

    End Sub

#End Region


    ''' <summary>
    ''' Reuses the default splash form instance as an about box. allowClose lets the user dismiss
    ''' it, the revision and version labels are shown, and TopMost is turned off so the modal dialog
    ''' does not stay above other windows.
    ''' </summary>
    Friend Sub InformazioniSu()


        My.Forms.frm_splash.allowClose = True
        My.Forms.frm_splash.lbl_rev.Visible = True
        My.Forms.frm_splash.lbl_ver.Visible = True
        My.Forms.frm_splash.TopMost = False
        My.Forms.frm_splash.ShowDialog()

    End Sub

    ''' <summary>
    ''' Picks the manual file from the application ID and the active language. When a language has
    ''' no file of its own, the English manual is used. For any other application ID the name stays
    ''' empty, the path is just the data folder, File.Exists returns False for it, and the
    ''' missing-file warning is shown.
    ''' </summary>
    Friend Sub AvviaGuida()
        Dim myPdfFile As String = ""

        Select Case appID
            Case appIDEnum.CubeLink
                Select Case LanguageSettings.GetActiveLanguageID
                    Case AppShared.LanguageIDs.LanguageID.ita : myPdfFile = "Cube-link_Manuale_Utente.pdf"
                    Case AppShared.LanguageIDs.LanguageID.eng : myPdfFile = "Cube-link_User_Manual.pdf"
                    Case AppShared.LanguageIDs.LanguageID.fre : myPdfFile = "Cube-link_Manuel_Utilisateur.pdf"
                    Case AppShared.LanguageIDs.LanguageID.por : myPdfFile = ""
                    Case Else : myPdfFile = ""
                End Select
                If myPdfFile = "" Then myPdfFile = "Cube-link_User_Manual.pdf"
            Case appIDEnum.CubeManager
                Select Case LanguageSettings.GetActiveLanguageID
                    Case AppShared.LanguageIDs.LanguageID.ita : myPdfFile = "Cube-manager_Manuale_Utente.pdf"
                    Case AppShared.LanguageIDs.LanguageID.eng : myPdfFile = "Cube-manager_User_Manual.pdf"
                    Case AppShared.LanguageIDs.LanguageID.por : myPdfFile = ""
                    Case Else : myPdfFile = ""
                End Select
                If myPdfFile = "" Then myPdfFile = "Cube-manager_User_Manual.pdf"

        End Select

        myPdfFile = mStrDataFolder & myPdfFile

        If IO.File.Exists(myPdfFile) Then
            ' Process.Start with a document path opens the PDF in whatever program the shell has
            ' associated with it.
            Process.Start(myPdfFile)
        Else
            MessageBox.Show(MsgLoaderImp.GetMsg(1337), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Sub


#Region "ARCHIVIO PUNTI"


    ''' <summary>
    ''' Opens the point archive in mode 1. If the dialog leaves an export file in FileEsp, all
    ''' existing survey points are saved to an undo record, each line of the file is added as a raw
    ''' point, the project is refreshed, and the file is deleted. If the dialog produces no file,
    ''' FileEsp stays empty, File.Exists is False, and nothing changes.
    ''' </summary>
    Friend Sub ArchivioPunti()

        Dim activeWindow = getActiveWindow()
        Dim CurrentDoc As CubeDoc.CubeDocument = getActiveDocument()
        Dim MyLayers As CubeLayers = CurrentDoc.GetLayers
        Dim MyPuntiTopo As CubeDoc.CubePuntiTopo = CurrentDoc.GetPuntiTopo

        Dim FormArch As New ArchPunti.frm_arch
        FormArch.ThpResDir = mStrResFolder
        FormArch.ThpTempDir = mStrTempFolder
        FormArch.FileEsp = ""
        FormArch.Flag = 1
        FormArch.TabletMode = CubeOfficeAppCore.var_global.TabletMode
        FormArch.ShowDialog()

        If IO.File.Exists(FormArch.FileEsp) Then
            Dim CharVideo As String

            Dim EllePuntoNomeIdx As String = Chr(1)
            Dim NumeroLinee As Integer

            NumeroLinee = MyPuntiTopo.GetCount
            'salvataggio undo
            ReindirFileUndo()
            ' The short literal 30S writes a 2-byte record code, matching the Int16 window ID that
            ' follows.
            MemUndo.Write(30S)
            MemUndo.Write(CShort(activeWindow))


            ' The count written is the number of points before the import, and points are indexed
            ' from 1 to that count. An undo therefore restores only the points that existed before
            ' the import.
            MemUndo.Write(NumeroLinee)
            For EllePunto = 1 To NumeroLinee
                MyPuntiTopo.PointByIndex(EllePunto).WriteCoordsOriginDataToUndoStream(MemUndo)
            Next
            MemUndo.Close()
            AppShared.Disposable.setTempFilesRepository(mStrTempFolder)
            Using MyStreamIn As New IO.StreamReader(FormArch.FileEsp, System.Text.Encoding.Default)

                Dim IdMask As Integer = 0

                Do While Not MyStreamIn.EndOfStream

                    CharVideo = MyStreamIn.ReadLine
                    ' Each line is split on Chr(1) into StrEstr: 0 name, 1 to 3 X/Y/Z, 4
                    ' description. For example, "P1" Chr(1) "100.5" Chr(1) "200" Chr(1) "10"
                    ' Chr(1) "wall" gives point P1 at (100.5, 200, 10). Val always parses a dot as
                    ' the decimal separator and returns 0 for non-numeric text.
                    estrai(EllePuntoNomeIdx, CharVideo)
                    NumeroLinee = NumeroLinee + 1
                    IdMask = IdMask + 1
                    ' Points are added through AddNewPointWithUniqueName, so a name already in the
                    ' document does not overwrite an existing point. Every imported point then
                    ' gets the default values, the type Grezzo and the code "NN".
                    Dim MyPuntoTopo As CubePuntoTopo = MyPuntiTopo.AddNewPointWithUniqueName(StrEstr(0), False)
                    ValoriDefaultPuntiTopo(MyPuntoTopo)
                    MyPuntoTopo.Tipo = PuntoTopoTypeEnum.Grezzo

                    Dim myCoords As co3d

                    myCoords.x = Val(StrEstr(1))
                    myCoords.y = Val(StrEstr(2))
                    myCoords.z = Val(StrEstr(3))
                    MyPuntoTopo.Descrizione = StrEstr(4)
                    MyPuntoTopo.Code = "NN"
                    MyPuntoTopo.AddFixedCoords(False, myCoords)

                Loop
                MyStreamIn.Close()


                AggiornaAutoGestioneProgetto()

            End Using

            ' The temporary export file is deleted only after the Using block has closed its
            ' reader.
            System.IO.File.Delete(FormArch.FileEsp)

        End If
        FormArch.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the archive in the given mode to look up NomeP. The chosen point comes back in cpX,
    ''' cpY and cpZ, which are zeroed first. A result of all zeros counts as no selection, so the
    ''' function returns False and leaves CoordP unchanged. Any non-zero component copies all three
    ''' values and returns True.
    ''' </summary>
    Private Function CoordinateDaArchivioPunti(ByVal NomeP As String, ByRef CoordP As co3d, ByVal Flag As Short) As Boolean
        Dim FormArch As New ArchPunti.frm_arch
        FormArch.ThpResDir = mStrResFolder
        FormArch.ThpTempDir = mStrTempFolder
        FormArch.FileEsp = ""
        FormArch.Flag = Flag
        FormArch.cpX = 0
        FormArch.cpY = 0
        FormArch.cpZ = 0
        FormArch.NomePuntoCerca = NomeP
        FormArch.ShowDialog()

        If FormArch.cpX <> 0 Or FormArch.cpY <> 0 Or FormArch.cpZ <> 0 Then
            CoordP.x = FormArch.cpX
            CoordP.y = FormArch.cpY
            CoordP.z = FormArch.cpZ
            FormArch.Dispose()
            CoordinateDaArchivioPunti = True
            Exit Function

        End If


        FormArch.Dispose()
        CoordinateDaArchivioPunti = False

    End Function

#End Region


#Region "PIN TOPMOST ?"

    ''' <summary>
    ''' Shows a preview of a THP file near the mouse cursor. The first line must be "[preview]", and
    ''' the second line must split on Chr(1) into exactly two fields, the second of which
    ''' BitmapPreview turns into the image. A missing file returns at once, and any exception during
    ''' reading is caught and ignored.
    ''' </summary>
    Private Sub MostraAnteprima(ByVal FileTHP As String, ByVal TopMost As Boolean)

        If Not IO.File.Exists(FileTHP) Then Exit Sub
        Dim blocco As String
        Dim IdxMask As Integer


        Using MyStream As New IO.StreamReader(FileTHP, System.Text.Encoding.Default)

            Dim MyBitmap As New System.Drawing.Bitmap(10, 10)
            Dim MyCalcRaster As New CalcRaster


            Try

                blocco = MyStream.ReadLine

                Select Case blocco

                    Case "[preview]"

                        blocco = MyStream.ReadLine

                        IdxMask = estrai(Chr(1), blocco)
                        If IdxMask = 2 Then
                            If MyCalcRaster.BitmapPreview(MyBitmap, StrEstr(1)) Then

                                Dim MyFrmAnte As New frm_anteTHP

                                MyFrmAnte.Sfondo = MyBitmap

                                ' The form is 2 pixels wider than the bitmap and 3 pixels taller
                                ' than the bitmap plus both labels. The file path is shortened
                                ' with a path ellipsis to fit the name label.
                                MyFrmAnte.Width = MyBitmap.Width + 2
                                MyFrmAnte.Height = MyBitmap.Height + MyFrmAnte.LblAnte.Height + MyFrmAnte.LblNomeFile.Height + 3

                                MyFrmAnte.LblNomeFile.Text = AppSharedCS.StringUtils.Compactstring(FileTHP, MyFrmAnte.LblNomeFile.Width - 10, MyFrmAnte.LblNomeFile.Font, TextFormatFlags.PathEllipsis)
                                MyFrmAnte.Location = New Point(Cursor.Position.X - 15, Cursor.Position.Y - 15 - MyFrmAnte.LblAnte.Height)
                                MyFrmAnte.TopMost = TopMost
                                MyFrmAnte.ShowDialog(Me)


                                ' ClickForm is read before the form is disposed, because the value
                                ' is no longer available afterwards.
                                Dim ClickForm As Boolean = MyFrmAnte.ClickForm

                                MyFrmAnte.Sfondo.Dispose()
                                MyFrmAnte.Dispose()

                                ' Clicking the preview closes the recent-files dropdown and the
                                ' orb menu first, then opens the file.
                                If ClickForm Then
                                    RibbonOrbMenuItemRecenti.CloseDropDown()

                                    Ribbon1.OrbDropDown.Close()

                                    ApriFileRecente(FileTHP)
                                End If


                            End If

                        End If

                End Select

            Catch ex As Exception

            End Try


            MyCalcRaster = Nothing
            MyBitmap.Dispose()

        End Using


    End Sub

#End Region

    ''' <summary>
    ''' Sends the same localized command as RibbonButtonImportaCubeA, with the second argument True.
    ''' </summary>
    Private Sub RibbonButtonCubeA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCubeA.Click
        InviaComando(MsgLoaderImp.GetMsg(1078), True)

    End Sub

    ''' <summary>
    ''' Runs once, because the timer disables itself on the first tick and is disposed at the end.
    ''' When ModuleAppID.isCubeLink is true, the first line of a registration file is compared with
    ''' the StrR value returned by ComponeDomanda. A missing file or a mismatch makes activation
    ''' mandatory. An empty StrQ closes the form.
    ''' </summary>
    Private Sub TimerAttivazione_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAttivazione.Tick
        TimerAttivazione.Enabled = False

        If ModuleAppID.isCubeLink Then

            Dim FileRegWin As String

            FileRegWin = mStrDataFolder

            ' The registration file name depends on the process bitness: WCubeNumeri.cub for
            ' 64-bit and WCubeNumeri32.cub for 32-bit.
            If System.Environment.Is64BitProcess Then
                FileRegWin += "WCubeNumeri.cub"
            Else
                FileRegWin += "WCubeNumeri32.cub"
            End If

            Dim AttivazioneMandatory As Boolean = False

            If IO.File.Exists(FileRegWin) Then
                Dim myStreamIn As New IO.StreamReader(FileRegWin, System.Text.Encoding.Default)

                Dim EllePunto As String = myStreamIn.ReadLine()

                myStreamIn.Close()
                myStreamIn.Dispose()
                myStreamIn = Nothing

                Dim StrQ As String = ""
                Dim StrR As String = ""

                ComponeDomanda(StrQ, StrR)

                If StrQ = "" Then

                    Me.Close()
                    Me.Dispose()
                    Exit Sub

                End If

                If StrR = EllePunto Then
                    AttivazioneMandatory = False
                Else
                    AttivazioneMandatory = True
                End If

            Else
                AttivazioneMandatory = True
            End If

            ' Brings the main window to the front before any modal activation dialog is shown.
            WinAPI.SetForegroundWindow(MyBase.Handle)

            If AttivazioneMandatory = True Then
                If AppStartup.GetRegistrationIsMandatory Then
                    Dim FormAtt As New FrmAttivazioneLink
                    FormAtt.ShowDialog()

                    ' Cancelling the activation form, when registration is mandatory, closes the
                    ' main form and skips the update check.
                    If FormAtt.Annulla = True Then
                        TimerAttivazione.Dispose()
                        Me.Close()
                        Me.Dispose()
                        Exit Sub
                    End If
                End If
            End If
        End If
        'AGGIORNAMENTO AUTOMATICO - CONTROLLA SE SERVE CONTROLLARE LA PRESENZA DI AGGIORNAMENTI
        If My.Settings.AggWebAuto Then
            ' The update check runs only when the AggWebAuto setting is on, and it is given the
            ' major version number.
            Dim updater As ProgramUpdater = New ProgramUpdater(CubeOfficeAppCore.VersionCheck.getVersionMajor)
            updater.CheckForUpdates(True)
        End If


        TimerAttivazione.Dispose()
    End Sub

#Region "Import - Export"

    ''' <summary>
    ''' The import buttons come in pairs that send the same message text (1078, 1081, 1082), so both
    ''' buttons of a pair run the same command.
    ''' </summary>
    Private Sub RibbonButtonImportaCubeA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImportaCubeA.Click
        InviaComando(MsgLoaderImp.GetMsg(1078), True)
    End Sub

    Private Sub RibbonButtonImportaRW5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImportaRW5.Click
        InviaComando(MsgLoaderImp.GetMsg(1081), True)
    End Sub

    Private Sub RibbonButtonRW5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRW5.Click
        InviaComando(MsgLoaderImp.GetMsg(1081), True)
    End Sub

    Private Sub RibbonButtonGeoGis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonGeoGis.Click
        InviaComando(MsgLoaderImp.GetMsg(1082), True)
    End Sub

    Private Sub RibbonButtonImportaGeoGis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImportaGeoGis.Click
        InviaComando(MsgLoaderImp.GetMsg(1082), True)
    End Sub

#End Region

    ''' <summary>
    ''' The language is selected first so that ApplicaMessaggi and ApplicaCambioLingua read the new
    ''' strings. The choice is then saved to the language file, and the modules are refreshed before
    ''' the confirmation message. The Italian and Portuguese handlers follow the same order.
    ''' </summary>
    Private Sub RibbonButtonInglese_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonInglese.Click
        Me.Cursor = Cursors.WaitCursor
        Call MsgLoaderImp.SelectLanguage(AppShared.LanguageIDs.LanguageID.eng)
        ApplicaMessaggi()
        ApplicaCambioLingua()
        LanguageSettings.writeOnFileLang(AppShared.LanguageIDs.LanguageID.eng)
        Italiano_Altro()
        Me.Cursor = Cursors.Default
        aggiornaModuli()
        MessageBox.Show(MsgLoaderImp.GetMsg(2027))
    End Sub

    Private Sub RibbonButtonItaliano_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonItaliano.Click
        Me.Cursor = Cursors.WaitCursor
        Call MsgLoaderImp.SelectLanguage(AppShared.LanguageIDs.LanguageID.ita)
        ApplicaMessaggi()
        ApplicaCambioLingua()
        LanguageSettings.writeOnFileLang(AppShared.LanguageIDs.LanguageID.ita)
        Italiano_Altro()
        Me.Cursor = Cursors.Default
        aggiornaModuli()
        MessageBox.Show(MsgLoaderImp.GetMsg(2027))
    End Sub

    Private Sub RibbonButtonPortuguese_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPortuguese.Click
        Me.Cursor = Cursors.WaitCursor
        Call MsgLoaderImp.SelectLanguage(AppShared.LanguageIDs.LanguageID.por)
        ApplicaMessaggi()
        ApplicaCambioLingua()
        LanguageSettings.writeOnFileLang(AppShared.LanguageIDs.LanguageID.por)
        Italiano_Altro()
        Me.Cursor = Cursors.Default
        aggiornaModuli()
        MessageBox.Show(MsgLoaderImp.GetMsg(2027))
    End Sub


#Region "Export"

    ''' <summary>
    ''' Export commands pass False as the second argument, while the import buttons pass True.
    ''' </summary>
    Private Sub RibbonButtonExpCube_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonExpCube.Click
        InviaComando(MsgLoaderImp.GetMsg(2024), True)
    End Sub

    Private Sub RibbonButtonExpRW5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonExpRW5.Click
        InviaComando(MsgLoaderImp.GetMsg(2025), False)
    End Sub

    Private Sub RibbonButtonExpGeoGis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonExpGeoGis.Click
        InviaComando(MsgLoaderImp.GetMsg(2026), False)
    End Sub

#End Region

    ''' <summary>
    ''' Runs SistemaLayoutFin at most once per pending request. The flag is cleared before the call,
    ''' so a request raised during the layout stays set for the next tick.
    ''' </summary>
    Private Sub imp_Rito_TimerGraphicsRedraw_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)


        If mSistemaLayoutFinPending Then
            mSistemaLayoutFinPending = False
            SistemaLayoutFin()
        End If

    End Sub

    Private Sub Ribbon1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ribbon1.Click

    End Sub

#Region "ALTRI FORMATI"

    Private Sub RibbonButtonExpPregeo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonExpPregeo.Click
        ' This command name is a fixed string, while the other buttons use localized message text.
        InviaComando("PregeoExp", False)
    End Sub


    Private Sub RibbonButtonExpGoogle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonExpGoogle.Click
        InviaComando(MsgLoaderImp.GetMsg(2028), False)
    End Sub

#End Region

    ''' <summary>
    ''' When the window handle is created, both object snaps are turned on. The toolbar buttons and
    ''' menu items are synced to the two flags before AttivaDisattivaSnapOggetto applies them.
    ''' </summary>
    Private Sub rito_HandleCreated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.HandleCreated

        Osnap(1) = True
        Osnap(2) = True
        btnOsnap1.CheckState = If(Osnap(1), CheckState.Checked, CheckState.Unchecked)
        BtnOsnap2.CheckState = If(Osnap(2), CheckState.Checked, CheckState.Unchecked)
        OpOsnap1.Checked = Osnap(1)
        OpOsnap2.Checked = Osnap(2)

        AttivaDisattivaSnapOggetto()

    End Sub

End Class

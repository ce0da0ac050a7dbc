' Implements the main form's map, export and ribbon actions: placing a georeferenced web-map image
' at a grid point, opening map, shapefile and KML export dialogs, picking GPS surveys for
' fieldbook formation, dumping topographic points to a temp file, and exporting coordinates into
' surveys. The document routines fetch the active document from var_global and its collections
' (rasters, topo points, fieldbook). They gather choices through a modal form, then act on the
' document. InsertMappaWWW converts the picked grid point to latitude/longitude and lets frm_mappe
' produce an image file. It then adds that image as a raster centred on the point, writes a world
' file beside it and records an undo entry. Most ribbon handlers pass a localized message text to
' InviaComando, so buttons that share a message run the same command.
Option Strict Off
Option Explicit On
Imports CubeDoc
Imports CubeOfficeAppCore
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

    ''' <summary>
    ''' Works only when CmdIS.VarCmdS is 1. StriCmd is parsed into a grid point, which is converted
    ''' to geodetic coordinates and handed to frm_mappe as the map centre. The image file that the
    ''' form returns becomes a new raster whose centre sits on the original grid point. Any parse,
    ''' input or file failure ends the routine quietly or with a warning, and the document is left
    ''' unchanged.
    ''' </summary>
    Friend Sub InsertMappaWWW(ByVal StriCmd As String)
        Dim PuntoCoord As CubeDoc.Types.co3d
        Dim nt As Short
        Dim Stato As Short
        Dim CentroImage As Boolean
        Dim PuntoCoord2 As CubeDoc.Types.co3d
        Dim GeodicCoord As CubeDoc.Types.co3g
        Dim ActiveWindow As CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum
        ActiveWindow = getActiveWindow()
        Dim doc As CubeDoc.CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument()
        Dim obj As CubeDoc.CubeEntRaster = doc.GetEntRaster()
        Dim ref As CubeDoc.CubeRefSys = doc.GetRefSys()
        Dim blocco As CubeDoc.CubeFieldbook = doc.GetFieldbook()
        Dim x1 As Double
        Dim y1 As Double
        Dim Nord_1 As String
        ' Loads the reference-system parameters before ConvertGridToGPSLLH below uses them.
        ref.GetRefSysParams(True)

        If CmdIS.VarCmdS = 1 Then
            Dim arg As String = StriCmd
            Dim x As Double
            Dim y As Double
            Dim SelectCentroImage As Boolean = False
            Dim ndec As Double
            ' If StriCmd cannot be parsed into a coordinate, the command ends with no message and
            ' nothing is added.
            If EstraiCoordinate(arg, PuntoCoord, Stato, ndec, "") Then
                x = PuntoCoord.x
                y = PuntoCoord.y
                SelectCentroImage = True
            Else
                Exit Sub
            End If
            PuntoCoord2.setxyz(x, y, 180.888)
            ' Converts the grid point to latitude/longitude. x1 and y1 take Lat and Lon, which are
            ' then handled as degrees when the text is built below.
            ref.ConvertGridToGPSLLH(PuntoCoord2, GeodicCoord, False)
            x1 = GeodicCoord.Lat
            y1 = GeodicCoord.Lon
            CmdIS.CmdTrasp = False
            SelectCentroImage = False
            Dim ChiediCoordinate As Integer = 0
            If SelectCentroImage = True Then
                Nord_1 = InputBox(MsgLoaderImp.GetMsg(1592), MsgLoaderImp.GetMsg(1593))
            Else
                ' Val only reads a period as the decimal separator, so commas that a comma-decimal
                ' culture puts into ToString are replaced. For example, "45,5 9,2" becomes "45.5
                ' 9.2".
                Nord_1 = x1.ToString.Replace(",", ".") & " " & y1.ToString.Replace(",", ".")
            End If

            ' When this prompt runs, an empty reply asks whether to use the external coordinate
            ' tool (CentroImage = True). Answering No cancels the command.
            If ChiediCoordinate <> 0 Then
                Nord_1 = InputBox(MsgLoaderImp.GetMsg(1592) & " " & MsgLoaderImp.GetMsg(2477), MsgLoaderImp.GetMsg(1593))
                If Nord_1.Trim = "" Then
                    If MessageBox.Show(MsgLoaderImp.GetMsg(1594), MsgLoaderImp.GetMsg(541), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                        CentroImage = True
                    Else
                        Return
                    End If
                End If
            End If

            If CentroImage = False Then
                ' StrEstr(0) and StrEstr(1) are read only when estrai returns 2. Any other result
                ' warns and exits. The two values are taken as degrees and turned into radians, so
                ' "45.5 9.2" gives about 0.7941 and 0.1606.
                If AppShared.StringUtils.estrai(" ", Nord_1) = 2 Then
                    x1 = Val(AppShared.StringUtils.StrEstr(0).Replace(",", ".")) * Math.PI / 180
                    y1 = Val(AppShared.StringUtils.StrEstr(1).Replace(",", ".")) * Math.PI / 180
                Else
                    MessageBox.Show(MsgLoaderImp.GetMsg(1595), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            End If

            ' Runs the external executable with "~"-separated arguments and blocks until it exits.
            ' It then reads latitude and longitude from the first two lines of coordge.tmp in the
            ' temp folder. If that file is missing, the command stops without a message.
            If CentroImage = True Then    'Coordinate grafo
                Try
                    Dim p As New System.Diagnostics.Process
                    p.StartInfo.FileName = "ge_exe.exe"
                    p.StartInfo.UseShellExecute = True
                    p.StartInfo.Arguments = " 1~" & mStrResFolder & "Grigliati\grid_it.e08~" & mStrTempFolder & "coordge.tmp"

                    p.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                    p.Start()

                    p.WaitForExit()
                    p.Dispose()
                    If System.IO.File.Exists(mStrTempFolder & "coordge.tmp") Then
                        Using sr As New System.IO.StreamReader(mStrTempFolder & "coordge.tmp", System.Text.Encoding.Default)
                            x1 = Val(sr.ReadLine())
                            y1 = Val(sr.ReadLine())
                            sr.Close()
                        End Using
                    Else
                        Exit Sub
                    End If


                Catch ex As Exception
                    MessageBox.Show(MsgLoaderImp.GetMsg(1596) & vbCrLf & ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End Try
                Try
                    ' Brings the main window back to the front after the external process. A
                    ' failure here is ignored because the coordinates are already read.
                    AppActivate(Me.Text)
                Catch ex As Exception

                End Try
            End If

            Dim docForm As New MappeInternet.frm_mappe
            ' Stores the grid point in P1Click. The raster origin below is computed from it, so
            ' the image is centred on the point the user gave.
            CmdExternalData.P1Click.x = x : CmdExternalData.P1Click.y = y
            Dim FattX As Double
            Dim FattY As Double
            ' Turns the radians back into degrees for the map form. For example, 0.7941 becomes
            ' about 45.5.
            x1 = x1 * 180 / Math.PI
            y1 = y1 * 180 / Math.PI
            Dim name As String = ""
            docForm.ThoposTempDir = mStrTempFolder
            docForm.CenterLat = x1
            docForm.CenterLong = y1
            ' FileRas is cleared before the dialog opens, so a value from an earlier use cannot be
            ' read back as this run's image.
            docForm.FileRas = ""
            docForm.ShowDialog()
            name = docForm.FileRas
            FattX = docForm.FactImgX
            FattY = docForm.FactImgY
            docForm.Dispose()
            Dim filetmp As String
            ' Goes on only when FileReady accepts the returned path. Otherwise the routine ends
            ' without adding a raster or redrawing.
            If AppShared.FileUtils.FileReady(name, True) Then
                Try
                    Cursor.Current = Cursors.WaitCursor
                    Dim cbb As CubeDoc.Types.RasterImage
                    cbb = obj.AddNewEntRaster()
                    ' nt is the raster count after the add. The undo record and the failure
                    ' cleanup below both use it.
                    nt = obj.GetCount()
                    ' The bitmap is loaded from a temp copy so that the user's file is not the one
                    ' GDI+ keeps open. The copy's name is prefixed with the length of the full
                    ' path, so "C:\m\a.tif" (10 characters) is copied as "10a.tif".
                    filetmp = mStrTempFolder & name.Length.ToString.Trim & System.IO.Path.GetFileName(name)
                    System.IO.File.Copy(name, filetmp, True)
                    cbb.Bmp = New Bitmap(filetmp, True)
                    cbb.FileRaster = name
                    cbb.PaletteByLayer = False
                    cbb.TraspON = False
                    cbb.TraspColor = Color.White
                    cbb.FattScalaX = FattX
                    cbb.FattScalaY = FattY
                    ' Shifts the origin by half the image size in drawing units so the image
                    ' centre lands on P1Click. For example, an 800-pixel-wide image at FattX 0.5
                    ' gives an origin x of P1Click.x − 200.
                    cbb.Origine.x = CmdExternalData.P1Click.x - (cbb.Bmp.Width / 2) * cbb.FattScalaX
                    cbb.Origine.y = CmdExternalData.P1Click.y - (cbb.Bmp.Height / 2) * cbb.FattScalaY

                    'it generates the tfw file parameters, this params are about upper left corner
                    Dim tfwfile As String = ""
                    ' Builds the world-file name by replacing the extension's last letters.
                    ' "a.tif" becomes "a.tfw" and "a.png" becomes "a.pgw". ".exif" drops four
                    ' letters, giving "a.exw". For any other extension tfwfile stays empty,
                    ' StreamWriter throws, and the catch below removes the new raster.
                    If System.IO.Path.GetExtension(name.ToLower) = ".tif" Then
                        tfwfile = name.Substring(0, name.Length - 3) & "tfw"
                    End If

                    If System.IO.Path.GetExtension(name.ToLower) = ".bmp" Then
                        tfwfile = name.Substring(0, name.Length - 3) & "bpw"
                    End If
                    If System.IO.Path.GetExtension(name.ToLower) = ".jpg" Then
                        tfwfile = name.Substring(0, name.Length - 3) & "jgw"
                    End If
                    If System.IO.Path.GetExtension(name.ToLower) = ".gif" Then
                        tfwfile = name.Substring(0, name.Length - 3) & "gfw"
                    End If
                    If System.IO.Path.GetExtension(name.ToLower) = ".png" Then
                        tfwfile = name.Substring(0, name.Length - 3) & "pgw"
                    End If
                    If System.IO.Path.GetExtension(name.ToLower) = ".exif" Then
                        tfwfile = name.Substring(0, name.Length - 4) & "exw"
                    End If
                    ' Writes the six world-file lines in order: X pixel size, two zero rotation
                    ' terms, negative Y pixel size, and the X and Y of the upper-left corner.
                    Dim strwtfw As New IO.StreamWriter(tfwfile, False)
                    strwtfw.WriteLine(FattX.ToString.Replace(",", "."))
                    strwtfw.WriteLine("0")
                    strwtfw.WriteLine("0")
                    FattY = -FattY
                    strwtfw.WriteLine(FattY.ToString.Replace(",", "."))
                    strwtfw.WriteLine(cbb.Origine.x.ToString.Replace(",", "."))
                    ' FattY was negated just before, so -FattY is the original positive scale.
                    ' Origine.y is the lower edge. For example, origin y 1000, scale 0.5 and
                    ' height 600 give an upper-left Y of 1300.
                    FattY = cbb.Origine.y + -FattY * (cbb.Bmp.Height)
                    strwtfw.WriteLine(FattY.ToString.Replace(",", "."))
                    strwtfw.Close()
                    strwtfw.Dispose()

                    ' The undo stream is prepared before three Short values are written: the
                    ' record code, the active window and the raster count. The raster count tells
                    ' undo which raster to remove.
                    CubeOfficeAppCore.var_global.ReindirFileUndo()

                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(12, Short))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(ActiveWindow, Short))
                    CubeOfficeAppCore.var_global.MemUndo.Write(nt)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                    Cursor.Current = Cursors.Default
                Catch ex As Exception
                    MessageBox.Show(MsgLoaderImp.GetMsg(1597) & vbCrLf & ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Deletes the rasters after index nt − 1. This drops the one added by this
                    ' call, so a half-built raster does not stay in the document.
                    nt -= &H1
                    obj.DeleteAllEntRasterAfterIndex(nt)
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End Try
                ' Redraws and refreshes project state only after the raster and the undo entry are
                ' both written.
                RigeneraGrafica(False)
                AggiornaAutoGestioneProgetto()
                Rito_ResettaComandi.ResettaComandi()
            End If
        End If

    End Sub

    Friend Sub DisegnaRilievoSuMappa(ByVal Tipo As Short)
        ' If the fieldbook has no surveys, a warning is shown and frm_MappeOut is never opened.
        Dim blocco As CubeDoc.CubeFieldbook = CubeOfficeAppCore.var_global.getActiveDocument.GetFieldbook
        Dim LibCount As Short
        LibCount = blocco.GetSurveyCount
        If LibCount = 0 Then
            MessageBox.Show(MsgLoaderImp.GetMsg(1995), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Dim frmMappe As New frm_MappeOut
        frmMappe.tipo = Tipo
        ' Tipo 1 and 2 each pick a title message and append the program name. That name is read
        ' from the registry section "generale", key "nomeprg", and falls back to NomeProdotto. Any
        ' other Tipo keeps the form's own title.
        If Tipo = 1 Then
            frmMappe.Text = MsgLoaderImp.GetMsg(1996) & " " & GetSetting(AppReferences.AppStartup.ChiaveRegistroN, "generale", "nomeprg", AppReferences.AppStartup.NomeProdotto)
        ElseIf Tipo = 2 Then
            frmMappe.Text = MsgLoaderImp.GetMsg(1997) & " " & GetSetting(AppReferences.AppStartup.ChiaveRegistroN, "generale", "nomeprg", AppReferences.AppStartup.NomeProdotto)
        End If
        frmMappe.ShowDialog()
        frmMappe.Dispose()
    End Sub

    Friend Sub CreaSHAPE()
        ' Opens the shapefile export dialog modally. All export work happens inside that form.
        Dim frm As New CubeOfficeAppCore.frmExpShape2
        frm.ShowDialog()
        frm.Close()
        frm.Dispose()
    End Sub
    ''' <summary>
    ''' Asks frmExpGoogle for a target path and content options, then runs CreaFileKML on the .kml
    ''' path. If that succeeds, it offers to open the .kmz path through the shell's file
    ''' association.
    ''' </summary>
    Friend Sub CreaKMLGoogle()
        Dim KMLAbsoluteFilePath As String = ""
        Dim KMZAbsoluteFilePath As String = ""
        Dim KMZCreationOK As Boolean
        Dim RilieviGPS As Boolean = True
        Dim Database As Boolean = True
        Dim Fotografie As Boolean = True
        Dim PuntoDIR As Boolean = False
        Dim Frm As New CubeOfficeAppCore.frmExpGoogle()
        Dim result As DialogResult = Frm.ShowDialog()

        If result = DialogResult.OK Then
            ' Both paths share the base name typed by the user. "C:\out\site.txt" gives
            ' "C:\out\site.kmz" and "C:\out\site.kml".
            KMZAbsoluteFilePath = System.IO.Path.ChangeExtension(Frm.txt_file.Text, ".kmz")
            KMLAbsoluteFilePath = System.IO.Path.ChangeExtension(KMZAbsoluteFilePath, ".kml")
            ' The checkbox states are copied before Dispose, because the form's controls cannot be
            ' read afterwards. The defaults set above are kept only when the dialog is cancelled,
            ' and then nothing is exported.
            RilieviGPS = Frm.CheckBoxGPS.Checked
            Database = Frm.CheckBoxDB.Checked
            Fotografie = Frm.CheckBoxFotografie.Checked
            PuntoDIR = Frm.CheckBoxCAD.Checked
        Else
            'Cancel Button was clicked

        End If
        'Close the form
        Frm.Close()
        'Release the memory.
        Frm.Dispose()
        If result = DialogResult.OK Then
            KMZCreationOK = CubeOfficeAppCore.KMLExport.CreaFileKML(KMLAbsoluteFilePath, RilieviGPS, Database, Fotografie, PuntoDIR, "FF", "2", 1, False, False)
            If KMZCreationOK = True Then
                Select Case MessageBox.Show(MsgLoaderImp.GetMsg(15112), MsgLoaderImp.GetMsg(15113), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    Case Windows.Forms.DialogResult.Yes
                        System.Diagnostics.Process.Start(KMZAbsoluteFilePath)
                End Select
            End If
        End If
    End Sub
    ' set a subroutine to find the GPS Surveys list for creating the PREGEO Parts
    Public Sub RicercaLibrettoMisure(ByVal calledFromDATPregeo As Boolean) Implements CubeOfficeAppCore.RitoInterfaceDef.RicercaLibrettoMisure
        ' Lists only the surveys whose TipoTrasfGPS is GPS. Each list entry keeps its 1-based
        ' fieldbook index, so the selection form can point back to the survey. The
        ' calledFromDATPregeo flag is passed to FormazioneLibrettoMisure.
        Dim Blocco As CubeDoc.CubeFieldbook = CubeOfficeAppCore.var_global.getActiveDocument.GetFieldbook
        Dim LibCount As Short = Blocco.GetSurveyCount()
        Dim tmpsurv As CubeDoc.CubeSurvey
        Dim Count As Integer = 0
        Dim TmpStr As String, IsActive As Boolean
        Dim FrmSeleLib As New CubeOfficeAppCore.frm_selezionaLibretto
        FrmSeleLib.ListBoxLibretti.Items.Clear()
        For i As Integer = 1 To LibCount
            tmpsurv = Blocco.SurveyByIndex(i)
            TmpStr = tmpsurv.Titolo
            'ricerca se è gps
            If tmpsurv.TipoTrasfGPS = CubeDoc.CubeSurvey.TipoTrasfGPSEnum.GPS Then
                Count += 1
                IsActive = tmpsurv.daRielaborare
                ' A survey flagged daRielaborare gets a suffix message appended to its title in
                ' the list.
                If IsActive Then
                    TmpStr = TmpStr & " " & CubeOfficeAppCore.MsgLoaderImp.GetMsg(2367)
                End If
                FrmSeleLib.ListBoxLibretti.Items.Add(New CubeOfficeAppCore.frm_selezionaLibretto.ListElement(TmpStr, i))
            End If
        Next
        If Count > 0 Then
            FrmSeleLib.ListBoxLibretti.SelectedIndex = 0
        End If
        ' With no GPS survey, a warning is shown. With exactly one, Procede runs at once and the
        ' dialog is skipped. With several, the user chooses, and the global Annulla flag set by
        ' the form stops the run before the fieldbook is built.
        If Count = 0 Then
            FrmSeleLib.Close()
            FrmSeleLib.Dispose()
            MessageBox.Show(MsgLoaderImp.GetMsg(1614), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        ElseIf Count = 1 Then
            FrmSeleLib.Procede()
            FrmSeleLib.Close()
            FrmSeleLib.Dispose()
        Else
            FrmSeleLib.ShowDialog()
            If CubeOfficeAppCore.var_global.Annulla Then
                FrmSeleLib.Close()
                FrmSeleLib.Dispose()
                Exit Sub
            Else
                FrmSeleLib.Close()
                FrmSeleLib.Dispose()
            End If
        End If
        If (calledFromDATPregeo) Then
            FormazLibrettoMisure.FormazioneLibrettoMisure("fromfieldbook", True)
        Else
            FormazLibrettoMisure.FormazioneLibrettoMisure("fromfieldbook", False)
        End If

    End Sub

    'ROUTINE PER SALVARE PUNTI TOPO
    Public Sub SalvaTopoPoint()
        ' Writes each topographic point that is not deleted and has Tipo above −1 to
        ' TopoPointJob.tmp in the temp folder, replacing any earlier file. Each line is the name,
        ' x, y and z separated by Chr(1), with period decimals, for example "P1", Chr(1), "100.5",
        ' Chr(1), "200", Chr(1), "3.2". Points are read with 1-based indices.
        Dim ActDoc As CubeDoc.CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument()
        Dim lay As CubeDoc.CubeLayers = ActDoc.GetLayers()
        Dim ptt As CubeDoc.CubePuntiTopo = ActDoc.GetPuntiTopo()
        Dim nfile As String
        Dim stw As IO.StreamWriter = Nothing
        nfile = mStrTempFolder & "TopoPointJob.tmp"
        ' The writer is opened outside the Try, so a failure to create the file reaches the
        ' caller.
        stw = New IO.StreamWriter(nfile, False, System.Text.Encoding.Default)
        Me.Cursor = Cursors.WaitCursor
        Try
            With ptt
                Dim np As Integer = .GetCount()
                Dim i As Integer

                ' Errors while writing are caught and ignored. The lines already written are still
                ' flushed when the writer is closed below.
                For i = 1 To np
                    Dim ptm As CubeDoc.CubePuntoTopo = .PointByIndex(i)
                    lay.LayerByIndex(ptm.Layer)
                    If (Not ptm.IsDeleted()) And (ptm.Tipo > -1) Then
                        stw.WriteLine(ptm.Nome & Chr(1) & ptm.Pos.x.ToString.Replace(",", ".") & Chr(1) & ptm.Pos.y.ToString.Replace(",", ".") & Chr(1) & ptm.Pos.z.ToString.Replace(",", "."))

                    End If
                Next
            End With
        Catch ex As Exception
        End Try


        Me.Cursor = Cursors.Default
        stw.Close()
        stw.Dispose()
    End Sub

    ''********* ESPORTA COORDINATE IN LIBRETTO - INTERACTIVE METHOD
    Friend Sub EsportaCoordinateInLibretto(ByVal TipoOperazione As String)

        ' Stops with a warning if the document has no topographic points. Otherwise
        ' frm_SelezionaPuntiTopo sets which points are selected, and the export form opens only
        ' when at least one point is selected. Both forms are disposed whatever the dialog result.
        Dim doc As CubeDoc.CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument()
        Dim ptt As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo()
        Dim blocco As CubeDoc.CubeFieldbook = doc.GetFieldbook()
        Dim NrLibrettiExp As Short

        If ptt.GetCount = 0 Then
            MessageBox.Show(MsgLoaderImp.GetMsg(2429), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        NrLibrettiExp = blocco.GetSurveyCount

        Dim frmEsportaCoordLib As New Frm_EsportaCoordinateLibretto
        Dim FrmSelPt As New frm_SelezionaPuntiTopo

        Select Case FrmSelPt.ShowDialog
            Case DialogResult.OK
                ' "All points" selects every point. "Only selected" keeps the current selection as
                ' it is. "From survey" adds all points of each survey whose grid row is checked.
                If FrmSelPt.RadioBtnTuttiPt.Checked = True Then
                    ptt.SelectAll()
                ElseIf FrmSelPt.RadioBtnSoloSelezionati.Checked = True Then
                ElseIf FrmSelPt.RadioBtnDaLibretto.Checked = True Then
                    For i As Integer = 1 To blocco.GetSurveyCount()
                        ' Row i − 1 of the grid is read as survey i, so the grid rows must list
                        ' the surveys in fieldbook order, one row each.
                        If FrmSelPt.DataGridViewLibretti.Rows(i - 1).Cells(0).Value = True Then
                            blocco.SurveyByIndex(i).SelectAllPoints()
                        End If
                    Next
                End If
                If Not ptt.IsAnyPointSelected Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(30098), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    frmEsportaCoordLib.TipoOperazione = TipoOperazione
                    frmEsportaCoordLib.ShowDialog()
                End If
        End Select

        FrmSelPt.Dispose()
        frmEsportaCoordLib.Dispose()

    End Sub
    '###### GESTIONE DEL RIBBON FORM E TOOLSTRIP

#Region " ########## GESTIONE DEL RIBBON FORM E TOOLSTRIP "


    ''' <summary>
    ''' Most handlers in this region send a localized command text to InviaComando. Buttons that use
    ''' the same message run the same command: New appears in both ribbon and orb, ImpTHP shares
    ''' Open's message, and NewLib shares ImpASCII's.
    ''' </summary>
    Private Sub RibbonButtonUndo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonUndo.Click
        InviaComando(MsgLoaderImp.GetMsg(1998), True)
    End Sub
    Private Sub RibbonButtonUndo_ToolTipPopUp(ByVal sender As Object, ByVal e As System.Windows.Forms.RibbonElementPopupEventArgs) Handles RibbonButtonUndo.ToolTipPopUp
        Dim cmdAnnulla As New CubeOfficeAppCore.ClsCmd
        RibbonButtonUndo.ToolTipTitle = MsgLoaderImp.GetMsg(213)
        ' The tooltip is rebuilt each time it pops up, so it names whatever operation would be
        ' undone at that moment.
        RibbonButtonUndo.ToolTip = MsgLoaderImp.GetMsg(811) & " " & cmdAnnulla.StringaAnnulla()
        cmdAnnulla = Nothing
    End Sub
    Private Sub RibbonButtonNuovo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonNuovo.Click
        InviaComando(MsgLoaderImp.GetMsg(494), True)
    End Sub
    Private Sub RibbonButtonApri_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonApri.Click
        InviaComando(MsgLoaderImp.GetMsg(493), True)
    End Sub
    Private Sub RibbonButtonSalva_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonSalva.Click
        InviaComando(MsgLoaderImp.GetMsg(1079), True)
    End Sub
    Private Sub RibbonButtonStampa_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonStampa.Click
        InviaComando(MsgLoaderImp.GetMsg(9), True)
    End Sub
    Private Sub RibbonButtonHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonHelp.Click
        InviaComando(MsgLoaderImp.GetMsg(15), True)
    End Sub
    Private Sub RibbonButtonVideo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonVideo.Click
        ' Opens the web page in the shell's default browser.
        Process.Start("http://www.obsato.example")
    End Sub


    Private Sub RibbonOrbMenuItemNuovo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemNuovo.Click
        InviaComando(MsgLoaderImp.GetMsg(494), True)
    End Sub

    Private Sub RibbonOrbMenuItemApri_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemApri.Click
        InviaComando(MsgLoaderImp.GetMsg(493), True)
    End Sub

    Private Sub RibbonOrbMenuItemSalva_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemSalva.Click
        InviaComando(MsgLoaderImp.GetMsg(1079), True)

    End Sub

    Private Sub RibbonOrbOptionButtonChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonOrbOptionButtonChiudi.Click
        InviaComando(MsgLoaderImp.GetMsg(4), True)
    End Sub

    Private Sub RibbonOrbOptionButtonConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonOrbOptionButtonConfig.Click
        InviaComando(MsgLoaderImp.GetMsg(5), True)
    End Sub

    Private Sub Ribbon1_OrbClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ribbon1.OrbClicked
        ' The recent-files menu is rebuilt each time the orb is clicked, so it reflects the
        ' current list.
        CostruisciMenuRecenti()
    End Sub

    Private Sub RibbonOrbMenuItemSalvaNome_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemSalvaNome.Click
        InviaComando(MsgLoaderImp.GetMsg(1999), True)
    End Sub

    Private Sub RibbonOrbMenuItemSalvaCopia_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemSalvaCopia.Click
        InviaComando(MsgLoaderImp.GetMsg(2000), True)
    End Sub

    Private Sub RibbonButtonImpTHP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonImpTHP.Click
        InviaComando(MsgLoaderImp.GetMsg(493), True)
    End Sub

    Private Sub RibbonButtonImpDXF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonImpDXF.Click
        InviaComando(MsgLoaderImp.GetMsg(1086), True)
    End Sub

    Private Sub RibbonButtonImpPregeo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonImpPregeo.Click
        InviaComando(MsgLoaderImp.GetMsg(945), True)
    End Sub

    Private Sub RibbonButtonImpEMP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonImpEMP.Click
        ImportaEMP()
    End Sub

    Private Sub RibbonButtonImpASCII_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonImpASCII.Click
        InviaComando(MsgLoaderImp.GetMsg(1083), True)
    End Sub

    Private Sub RibbonButtonExpDXF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonExpDXF.Click
        InviaComando(MsgLoaderImp.GetMsg(1087), True)
    End Sub

    Private Sub RibbonButtonMappaWWW_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonMappaWWW.Click
        InviaComando(MsgLoaderImp.GetMsg(1084), True)
    End Sub

    Private Sub RibbonOrbMenuItemImpostazioni_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemImpostazioni.Click
        InviaComando(MsgLoaderImp.GetMsg(14), True)
    End Sub

    Private Sub RibbonOrbOptionButtonGuida_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonOrbOptionButtonGuida.Click
        InviaComando(MsgLoaderImp.GetMsg(15), True)
    End Sub


    Private Sub RibbonButtonExpASCII_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonExpASCII.Click

        Dim doc As CubeDoc.CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument()
        Dim PtTopo As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo()

        ' The ASCII export command is sent only when the document has topographic points.
        ' Otherwise the same warning as the coordinate export is shown.
        If PtTopo.GetCount() > 0 Then
            InviaComando(MsgLoaderImp.GetMsg(1178), True)
        Else
            MessageBox.Show(MsgLoaderImp.GetMsg(2429), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub RibbonButtonExpBMP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonExpBMP.Click
        InviaComando(MsgLoaderImp.GetMsg(2001), True)
    End Sub

    Private Sub RibbonButtonImpGIS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonImpGIS.Click
        InviaComando(MsgLoaderImp.GetMsg(2002), True)
    End Sub

    Private Sub RibbonButtonImpShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonImpShape.Click
        InviaComando(MsgLoaderImp.GetMsg(2003), True)
    End Sub

    Private Sub RibbonButtonImpCXF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonImpCXF.Click
        InviaComando(MsgLoaderImp.GetMsg(2004), True)
    End Sub


    Private Sub RibbonButtonEditTipoLinea_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonEditTipoLinea.Click
        InviaComando(MsgLoaderImp.GetMsg(2005), True)
    End Sub

    Private Sub RibbonButtonEditCampit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonEditCampit.Click
        InviaComando(MsgLoaderImp.GetMsg(2006), True)
    End Sub

    Private Sub RibbonButtonEditSimbPto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonEditSimbPto.Click
        InviaComando(MsgLoaderImp.GetMsg(2007), True)
    End Sub

    Private Sub RibbonButtonStileStampa_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonStileStampa.Click
        InviaComando(MsgLoaderImp.GetMsg(2008), True)
    End Sub

    Private Sub RibbonButtonStileQuote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonStileQuote.Click
        InviaComando(MsgLoaderImp.GetMsg(10), True)
    End Sub

    Private Sub RibbonButtonNewLib_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonNewLib.Click
        InviaComando(MsgLoaderImp.GetMsg(1083), True)
    End Sub


    Private Sub RibbonButtonImpPtCloud_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonImpPtCloud.Click
        ' Sends the point-cloud import command through the same InviaComando path as the other
        ' imports.
        InviaComando(MsgLoaderImp.GetMsg(108100), True)
    End Sub


    Private Sub RibbonButtonImpPregeo1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonImpPregeo1.Click

    End Sub

    Private Sub RibbonButtonInsMappaWWW_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonInsMappaWWW.Click
        InviaComando(MsgLoaderImp.GetMsg(1084), True)
    End Sub

    Private Sub RibbonButtonToAutoCAD_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonToAutoCAD.Click
        InviaComando(MsgLoaderImp.GetMsg(1085), True)
    End Sub


    Private Sub RibbonButtonDXFIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonDXFIn.Click
        InviaComando(MsgLoaderImp.GetMsg(1086), True)
    End Sub

    Private Sub RibbonButtonDxfOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonDxfOut.Click
        InviaComando(MsgLoaderImp.GetMsg(1087), True)
    End Sub

    Private Sub RibbonButtonStampa1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonStampa1.Click
        InviaComando(MsgLoaderImp.GetMsg(9), True)
    End Sub
    '+++++ ZOOM

    Private Sub RibbonButtonZoomLim_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonZoomLim.Click
        ' The zoom buttons each send their own command text. The view change is carried out by the
        ' command handler, not here.
        InviaComando(MsgLoaderImp.GetMsg(1088), True)
    End Sub
    Private Sub RibbonButtonZoomFin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonZoomFin.Click
        InviaComando(MsgLoaderImp.GetMsg(1089), True)
    End Sub

    Private Sub RibbonButtonZoomPto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonZoomPto.Click
        InviaComando(MsgLoaderImp.GetMsg(1090), True)
    End Sub

    Private Sub RibbonButtonVistaFinZoom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonVistaFinZoom.Click
        InviaComando(MsgLoaderImp.GetMsg(1091), True)
    End Sub

    Private Sub RibbonButtonZoomPiu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonZoomPiu.Click
        InviaComando(MsgLoaderImp.GetMsg(1092), True)
    End Sub

    Private Sub RibbonButtonZoomMeno_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonZoomMeno.Click
        InviaComando(MsgLoaderImp.GetMsg(1094), True)
    End Sub

    Private Sub RibbonButtonZoomPan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonZoomPan.Click
        InviaComando(MsgLoaderImp.GetMsg(1095), True)
    End Sub

#End Region

End Class

' Builds delimited export text from survey points and GPS solutions, imports a shapefile into the
' project, saves the active 2D or 3D view as an image file, and writes an automatic backup of the
' current work. WriteDataToExport adds the field or fields for one export item each time it is
' called, by appending to a string passed ByRef. EsportaBitMap temporarily swaps the window's
' off-screen bitmap and graphics for larger ones at a width the user picks, redraws into them and
' saves the result. ReleaseBuffer disposes the replaced buffers, and the view is restored to
' screen size whether or not saving worked.
Imports System.IO
Imports System.Math
Imports System.Xml.XPath
Imports System.IO.Compression
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports CubeDoc
Imports CubeDoc.CubePuntoTopo
Imports AppShared.ModUniMeasure
Imports AppSharedCS.NumFormat
Imports AppSharedCS.UtilsStringsCS
Imports CubeDoc.Types
Imports CubeDoc.CubeGPSStation
Imports CubeDoc.CubeGPSBaseline
Imports CubeDoc.CubeMathUtils
Imports RefSystemDatum.ModGeoStrings
Imports RefSystemDatum.Geodesia
Imports ArchPunti.ModEpsgCodeStrings
Imports CubeOfficeAppCore

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

    ''' <summary>
    ''' Appends to stri the text for the single export column chosen by ASCIIItem.description, each
    ''' value followed by Sep. Point name, coordinates, description and code come from P and are
    ''' always written. All GPS columns depend on esegue. When esegue is True, isGPSStation picks
    ''' whether values are read from gpsStn or gpsBs. An item that neither Select Case matches
    ''' leaves stri unchanged.
    ''' </summary>
    Private Sub WriteDataToExport(ByVal P As CubePuntoTopo, ByVal esegue As Boolean, ByVal isGPSStation As Boolean, ByVal RadioButtonSessaGChecked As Boolean, ByVal gpsGeoDeg As co3g, ByVal gpsStn As CubeGPSStation, ByVal gpsBs As CubeGPSBaseline, ByVal iGpsSource As Integer, ByVal ASCIIItem As CubeOfficeAppCore.frm_OpCalc.ASCII_Items, ByRef stri As String, ByVal Sep As String)

        ' Point fields do not depend on esegue, so a point with no GPS solution still gets its
        ' name, local coordinates, description and code. Coordinates are stored in meters and
        ' converted to the local unit with var_global.dec_coord decimals.
        Select Case ASCIIItem.description
            Case frm_OpCalc.ASCII_ItemsName.nomeDelPunto
                '1. Nome del punto
                stri = stri & P.Nome & Sep
            Case frm_OpCalc.ASCII_ItemsName.coordToNWE
                stri = stri & ValueFromMeterToLocalUnit(P.Pos.x, var_global.dec_coord, UniMisLocale) & Sep
            Case frm_OpCalc.ASCII_ItemsName.coordToNNS
                stri = stri & ValueFromMeterToLocalUnit(P.Pos.y, var_global.dec_coord, UniMisLocale) & Sep
            Case frm_OpCalc.ASCII_ItemsName.coordToNZ
                stri = stri & ValueFromMeterToLocalUnit(P.Pos.z, var_global.dec_coord, UniMisLocale) & Sep
            Case frm_OpCalc.ASCII_ItemsName.descrizioneDelPunto
                stri = stri & P.Descrizione & Sep
            Case frm_OpCalc.ASCII_ItemsName.codiceDelPunto
                stri = stri & P.Code & Sep
        End Select

        ' Each GPS column writes only Sep when esegue is False, leaving an empty field in its
        ' place. In the baseline branch several items (CenterPhaseZ, centerPhaseZ_of_baselines,
        ' nomeBaseStation) still read gpsStn, so gpsStn must be set for baselines as well as for
        ' stations.
        Select Case ASCIIItem.description
            Case frm_OpCalc.ASCII_ItemsName.Latitudine
                If esegue Then
                    If RadioButtonSessaGChecked Then
                        Dim gradi As String = ""
                        Dim min As String = ""
                        ' One call fills both strings, gradi from the latitude and min from the
                        ' longitude. This column keeps gradi and discards min.
                        EstraeStringheLatLong(gpsGeoDeg.Lat, gradi, gpsGeoDeg.Lon, min)
                        stri = stri & gradi & Sep
                    Else
                        stri = stri & MyOutFormat(gpsGeoDeg.Lat, 12, 0) & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.Longitudine
                If esegue Then
                    If RadioButtonSessaGChecked Then
                        Dim gradi As String = ""
                        Dim min As String = ""
                        ' Same call as for Latitudine, but this column keeps min, the string built
                        ' from the longitude.
                        EstraeStringheLatLong(gpsGeoDeg.Lat, gradi, gpsGeoDeg.Lon, min)
                        stri = stri & min & Sep
                    Else
                        stri = stri & MyOutFormat(gpsGeoDeg.Lon, 12, 0) & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.Quota
                '7. Quota
                If esegue Then
                    ' Ellipsoidal height is converted from meters to the local unit here, while
                    ' CenterPhaseZ below is formatted without any unit conversion.
                    stri = stri & ValueFromMeterToLocalUnit(gpsGeoDeg.Alt, var_global.dec_quota, UniMisLocale) & Sep
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.CenterPhaseZ
                If esegue Then
                    If isGPSStation Then
                        ' Station phase-center height is ground height plus antenna height, e.g.
                        ' Alt 100.000 + antenna 1.800 gives 101.800.
                        stri = stri & MyOutFormat(gpsGeoDeg.Alt + gpsStn.GetAntennaHeight, var_global.dec_quota, 0) & Sep
                    Else
                        ' Baseline phase-center height also adds the base station's
                        ' centerPhaseZ_of_baselines, e.g. 100.000 + 1.800 + 0.050 gives 101.850.
                        stri = stri & MyOutFormat(gpsGeoDeg.Alt + gpsBs.antennaHeight + gpsStn.centerPhaseZ_of_baselines, var_global.dec_quota, 0) & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.AntennaHeight
                If esegue Then
                    If isGPSStation Then
                        stri = stri & MyOutFormat(gpsStn.GetAntennaHeight, var_global.dec_quota, 0) & Sep

                    Else
                        stri = stri & MyOutFormat(gpsBs.antennaHeight, var_global.dec_quota, 0) & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.FixStatus
                If esegue Then
                    If isGPSStation Then
                        stri = stri & gpsStn.solutionStatus & Sep

                    Else
                        stri = stri & gpsBs.solutionStatus & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            ' All five DOP values (PDOP, HDOP, VDOP, GDOP, TDOP) use the fixed pattern "0.0", so
            ' 1.46 is written as one decimal, independent of the project decimal settings.
            Case frm_OpCalc.ASCII_ItemsName.PDOP
                If esegue Then
                    If isGPSStation Then
                        stri = stri & MyOutFormat(gpsStn.PDOP, "0.0", 0) & Sep

                    Else
                        stri = stri & MyOutFormat(gpsBs.PDOP, "0.0", 0) & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.HDOP
                If esegue Then
                    If isGPSStation Then
                        stri = stri & MyOutFormat(gpsStn.HDOP, "0.0", 0) & Sep

                    Else
                        stri = stri & MyOutFormat(gpsBs.HDOP, "0.0", 0) & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.VDOP
                If esegue Then
                    If isGPSStation Then
                        stri = stri & MyOutFormat(gpsStn.VDOP, "0.0", 0) & Sep

                    Else
                        stri = stri & MyOutFormat(gpsBs.VDOP, "0.0", 0) & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.GDOP
                If esegue Then
                    If isGPSStation Then
                        stri = stri & MyOutFormat(gpsStn.GDOP, "0.0", 0) & Sep

                    Else
                        stri = stri & MyOutFormat(gpsBs.GDOP, "0.0", 0) & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.TDOP
                If esegue Then
                    If isGPSStation Then
                        stri = stri & MyOutFormat(gpsStn.TDOP, "0.0", 0) & Sep

                    Else
                        stri = stri & MyOutFormat(gpsBs.TDOP, "0.0", 0) & Sep
                    End If

                Else
                    stri = stri & Sep
                End If
            ' MinSigZ, MajSigZ and VertSigZ write GpsErr.x, .y and .z respectively, with
            ' coordinate decimals; SigmaH and SigmaV further down use dec_scarti instead.
            Case frm_OpCalc.ASCII_ItemsName.MinSigZ
                If esegue Then
                    If isGPSStation Then
                        stri = stri & MyOutFormat(gpsStn.GpsErr.x, var_global.dec_coord, 0) & Sep

                    Else
                        stri = stri & MyOutFormat(gpsBs.GpsErr.x, var_global.dec_coord, 0) & Sep

                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.MajSigZ
                If esegue Then
                    If isGPSStation Then
                        stri = stri & MyOutFormat(gpsStn.GpsErr.y, var_global.dec_coord, 0) & Sep

                    Else
                        stri = stri & MyOutFormat(gpsBs.GpsErr.y, var_global.dec_coord, 0) & Sep

                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.VertSigZ
                If esegue Then
                    If isGPSStation Then
                        stri = stri & MyOutFormat(gpsStn.GpsErr.z, var_global.dec_coord, 0) & Sep

                    Else
                        stri = stri & MyOutFormat(gpsBs.GpsErr.z, var_global.dec_coord, 0) & Sep

                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.NumeroSatelliti
                If esegue Then
                    If isGPSStation Then
                        ' The average locked-satellite count is written with ToString, so it
                        ' follows the current culture and has no fixed decimals.
                        stri = stri & gpsStn.satLockedCount.avgCount.ToString & Sep

                    Else
                        stri = stri & gpsBs.satLockedCount.avgCount.ToString & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.Epoche
                If esegue Then
                    If isGPSStation Then
                        stri = stri & gpsStn.gpsEpoche.ToString & Sep

                    Else
                        stri = stri & gpsBs.gpsEpoche.ToString & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.strutturaDati
                If esegue Then
                    Dim Str As String
                    If isGPSStation Then
                        ' gpsMat is a comma-separated list; replacing every comma with Sep turns
                        ' each element into its own export field.
                        Str = Replace(gpsStn.gpsMat, ",", Sep)
                        stri = stri & Str & Sep
                    Else
                        Str = Replace(gpsBs.gpsMat, ",", Sep)
                        ' Baselines computed by Intersection or OffsetBy2Point get six zero fields
                        ' instead of their matrix, e.g. with Sep ";" the text becomes
                        ' "0;0;0;0;0;0".
                        If gpsBs.gpsMat.StartsWith("Intersection") _
                            Or gpsBs.gpsMat.StartsWith("OffsetBy2Point") Then
                            Str = Replace("0,0,0,0,0,0", ",", Sep)
                        End If
                        stri = stri & Str & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.startWeek
                If esegue Then
                    If isGPSStation Then
                        stri = stri & gpsStn.startWeek.ToString & Sep
                    Else
                        stri = stri & gpsBs.startWeek.ToString & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.startSeconds
                If esegue Then
                    If isGPSStation Then
                        stri = stri & MyOutFormat(gpsStn.startSeconds, "0.000", 0) & Sep
                    Else
                        stri = stri & MyOutFormat(gpsBs.startSeconds, "0.000", 0) & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.endWeek
                If esegue Then
                    If isGPSStation Then
                        stri = stri & gpsStn.endWeek.ToString & Sep
                    Else
                        stri = stri & gpsBs.endWeek.ToString & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.endSeconds
                If esegue Then
                    If isGPSStation Then
                        stri = stri & MyOutFormat(gpsStn.endSeconds, "0.000", 0) & Sep
                    Else
                        stri = stri & MyOutFormat(gpsBs.endSeconds, "0.000", 0) & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.oraInizioGPS
                'GMT Time YYYY/MM/DD hh:mm:ss
                If esegue Then
                    If isGPSStation Then
                        ' Station start time is its UTC start date as YYYY/MM/DD, a space, then
                        ' oraInizio, all in one field.
                        stri = stri & gpsStn.GetFormattedStartDateUTC(AppShared.DateTimeUtils.DateFormatEnum.YYYYMMDD, "/"c) & " " & gpsStn.oraInizio & Sep
                    Else
                        ' For baselines the stored localTime_DDMMYYYY_HHMMSS text is written as it
                        ' is, so this column's layout differs between stations and baselines.
                        stri = stri & gpsBs.localTime_DDMMYYYY_HHMMSS & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.tiltDeltas
                If esegue Then
                    If isGPSStation Then
                        ' This item adds three fields (x, y, z) when esegue is True, but one empty
                        ' field when it is False.
                        stri = stri & MyOutFormat(gpsStn.tiltDeltas.x, var_global.dec_coord, 0) & Sep
                        stri = stri & MyOutFormat(gpsStn.tiltDeltas.y, var_global.dec_coord, 0) & Sep
                        stri = stri & MyOutFormat(gpsStn.tiltDeltas.z, var_global.dec_coord, 0) & Sep
                    Else
                        stri = stri & MyOutFormat(gpsBs.tiltDeltas.x, var_global.dec_coord, 0) & Sep
                        stri = stri & MyOutFormat(gpsBs.tiltDeltas.y, var_global.dec_coord, 0) & Sep
                        stri = stri & MyOutFormat(gpsBs.tiltDeltas.z, var_global.dec_coord, 0) & Sep

                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.centerPhaseZ_of_baselines
                If esegue Then
                    If isGPSStation Then
                        ' A station has no baseline phase-center offset, so a formatted zero is
                        ' written.
                        stri = stri & MyOutFormat(0, var_global.dec_coord, 0) & Sep
                    Else
                        stri = stri & MyOutFormat(gpsStn.centerPhaseZ_of_baselines, var_global.dec_coord, 0) & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.TitoloSurvey
                If esegue Then
                    ' The source survey is looked up by iGpsSource; if none is found the field is
                    ' left empty.
                    Dim thissurvey As CubeSurvey = P.GetSrcSurvey(iGpsSource)
                    If Not IsNothing(thissurvey) Then
                        stri = stri & thissurvey.Titolo & Sep
                    Else
                        stri = stri & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.nomeBaseStation
                If esegue Then
                    ' Base station name only applies to baselines; for a station the field is
                    ' empty, for a baseline it is gpsStn.name.
                    If isGPSStation Then
                        stri = stri & Sep
                    Else
                        stri = stri & gpsStn.name & Sep
                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.CenterPhaseECEF
                If esegue Then
                    ' Starts from a new co3d; the station returns its ECEF point, while the
                    ' baseline fills pointEcef through its argument. Three fields (X, Y, Z) are
                    ' then written.
                    Dim pointEcef As New co3d
                    If isGPSStation Then
                        pointEcef = gpsStn.GetECEFAtGround
                    Else
                        gpsBs.GetECEFAtGround(pointEcef)
                    End If
                    stri = stri & MyOutFormat(pointEcef.x, var_global.dec_coord, 0) & Sep
                    stri = stri & MyOutFormat(pointEcef.y, var_global.dec_coord, 0) & Sep
                    stri = stri & MyOutFormat(pointEcef.z, var_global.dec_coord, 0) & Sep
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.SigmaH
                If esegue Then
                    If isGPSStation Then
                        ' Horizontal sigma is the root of the sum of squares of GpsErr.x and .y,
                        ' e.g. 0.003 and 0.004 give 0.005, formatted with dec_scarti decimals.
                        stri = stri & MyOutFormat(Math.Sqrt(gpsStn.GpsErr.y * gpsStn.GpsErr.y + gpsStn.GpsErr.x * gpsStn.GpsErr.x), var_global.dec_scarti, 0) & Sep

                    Else
                        stri = stri & MyOutFormat(Math.Sqrt(gpsBs.GpsErr.y * gpsBs.GpsErr.y + gpsBs.GpsErr.x * gpsBs.GpsErr.x), var_global.dec_scarti, 0) & Sep

                    End If
                Else
                    stri = stri & Sep
                End If
            Case frm_OpCalc.ASCII_ItemsName.SigmaV
                If esegue Then
                    If isGPSStation Then
                        ' Same GpsErr.z value as VertSigZ, formatted with dec_scarti decimals
                        ' instead of dec_coord.
                        stri = stri & MyOutFormat(gpsStn.GpsErr.z, var_global.dec_scarti, 0) & Sep

                    Else
                        stri = stri & MyOutFormat(gpsBs.GpsErr.z, var_global.dec_scarti, 0) & Sep

                    End If
                Else
                    stri = stri & Sep
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Runs the shapefile import and, only when it reports success, rebuilds the UI state that
    ''' depends on the loaded data.
    ''' </summary>
    Friend Sub ImportaFileShape()

        If CubeOfficeAppCore.InOutData.ImportaFileShape() Then
            'INIZIO LETTURA FILE.....
            Cursor.Current = Cursors.WaitCursor
            ' Graphics are regenerated before the layer list and project panel are refreshed.
            ' Commands are then reset and message 1088 is sent to the command line; the wait
            ' cursor covers all of these steps.
            RigeneraGrafica(False)
            PopolaListaLayer()
            AggiornaGestioneProgetto()
            Rito_ResettaComandi.ResettaComandi()
            InviaComando(MsgLoaderImp.GetMsg(1088), True)
            Cursor.Current = Cursors.Default

        End If
    End Sub


    ''' <summary>
    ''' Exports the active 2D plan or 3D view as an image at a width in pixels that the user enters,
    ''' keeping the view's aspect ratio. Any other active window does nothing.
    ''' </summary>
    Friend Sub EsportaBitMap()
        Dim Scartamento As Single
        Dim NewX2DValue As Integer
        Dim CurrentWindows As CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum
        Dim SelectedFile As String

        CurrentWindows = GetActiveWindow()

        If CurrentWindows = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.PIANTA2D Then
            If Not IsNothing(mCAD2DWindow) Then

                With mCAD2DWindow.R2S2D
                    ' A zero viewport width would make the aspect ratio below divide by zero, so
                    ' nothing is done.
                    If .vwpFinX = 0 Then Exit Sub
                    ' The prompt defaults to the current width. Val returns 0 for a cancelled
                    ' prompt or non-numeric text, and the result is converted to Integer.
                    NewX2DValue = Val(InputBox(MsgLoaderImp.GetMsg(1401),
                                                              MsgLoaderImp.GetMsg(1402),
                                                              .vwpFinX.ToString.Trim))
                    ' Zero, whether from cancel or bad input, ends silently. Values outside
                    ' 100..32000 pixels are rejected with a warning.
                    If NewX2DValue = 0 Then Exit Sub
                    'il minimo valore che puo' assumere la x e' 100 pixel e il massimo e' pari a 32000
                    If NewX2DValue < 100 Or NewX2DValue > 32000 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1403),
                                        MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK,
                                        MessageBoxIcon.Warning)
                        Exit Sub
                    End If

                    ' Aspect ratio is height over width, e.g. an 800x600 viewport gives 0.75, so a
                    ' new width of 2000 gives height 1500.
                    Scartamento = .vwpFinY / .vwpFinX
                    .vwpFinX = NewX2DValue
                    .vwpFinY = .vwpFinX * Scartamento
                    ' Recomputes the pixel scale for the enlarged viewport, so the drawing fills
                    ' the new bitmap rather than the on-screen size.
                    mCAD2DWindow.R2S2D.FattoreScalaPixel(.vwpFinX, .vwpFinY, True)
                    Try
                        ' The current buffers are kept so they can be disposed only after the new
                        ' ones are in place; the window never holds disposed objects.
                        Dim oldBitmap2D As Object = mCAD2DWindow.GBuffers.BufferBitmapPianta
                        Dim oldGraphic2D As Object = mCAD2DWindow.GBuffers.BufferGraphicPianta
                        Using screenGraphics As Graphics = mCAD2DWindow.PicCADPianta.CreateGraphics
                            ' The bitmap is created from the picture box's screen graphics, which
                            ' are disposed right after by Using.
                            mCAD2DWindow.GBuffers.BufferBitmapPianta = New Bitmap(.vwpFinX, .vwpFinY, screenGraphics)
                        End Using
                        mCAD2DWindow.GBuffers.BufferGraphicPianta =
                        ExtendedGraphics.FromImage(mCAD2DWindow.GBuffers.BufferBitmapPianta, ExtendedGraphics.RenderModes.MODE2D, My.Settings.RasterQuality)
                        ' Graphics is released before the bitmap it draws on.
                        ReleaseBuffer(oldGraphic2D)
                        ReleaseBuffer(oldBitmap2D)

                        ' The buffer is cleared to the window background, then the whole plan is
                        ' drawn into the off-screen bitmap, which is what gets saved.
                        mCAD2DWindow.GBuffers.BufferGraphicPianta.Clear(mCAD2DWindow.PicCADPianta.BackColor)
                        mCAD2DWindow.DisegnaGrafica(mCAD2DWindow.GBuffers.BufferGraphicPianta, False, True)
                        Using FileSave As New SaveFileDialog
                            FileSave.FileName = ""
                            FileSave.Filter = MsgLoaderImp.GetMsg(1404) & " (*.bmp)|*.bmp|" &
                                              MsgLoaderImp.GetMsg(1405) & " (*.gif)|*.gif|" &
                                              MsgLoaderImp.GetMsg(1406) & " (*.exif)|*.exif|" &
                                              MsgLoaderImp.GetMsg(1407) & " (*.jpg)|*.jpg|" &
                                              MsgLoaderImp.GetMsg(1408) & " (*.png)|*.png|" &
                                              MsgLoaderImp.GetMsg(1409) & " (*.tif)|*.tif"
                            ' SaveFileDialog filter indexes start at 1, so the Select below tests
                            ' 1 to 6 in the order of the filter list.
                            FileSave.FilterIndex = 0
                            If FileSave.ShowDialog = Windows.Forms.DialogResult.OK Then
                                SelectedFile = FileSave.FileName
                                ' The extension is appended only when the chosen name lacks it,
                                ' compared case-insensitively, e.g. "pianta" becomes "pianta.png"
                                ' with filter 5, while "PIANTA.PNG" is kept as is.
                                Select Case FileSave.FilterIndex
                                    Case 1
                                        If Not SelectedFile.ToLower.EndsWith(".bmp") Then
                                            SelectedFile = SelectedFile & ".bmp"
                                        End If
                                        mCAD2DWindow.GBuffers.BufferBitmapPianta.Save(SelectedFile, Drawing.Imaging.ImageFormat.Bmp)
                                    Case 2
                                        If Not SelectedFile.ToLower.EndsWith(".gif") Then
                                            SelectedFile = SelectedFile & ".gif"
                                        End If
                                        mCAD2DWindow.GBuffers.BufferBitmapPianta.Save(SelectedFile, Drawing.Imaging.ImageFormat.Gif)
                                    Case 3
                                        If Not SelectedFile.ToLower.EndsWith(".exif") Then
                                            SelectedFile = SelectedFile & ".exif"
                                        End If
                                        ' The .exif choice is saved with the JPEG encoder, same as
                                        ' the .jpg choice.
                                        mCAD2DWindow.GBuffers.BufferBitmapPianta.Save(SelectedFile, Drawing.Imaging.ImageFormat.Jpeg)
                                    Case 4
                                        If Not SelectedFile.ToLower.EndsWith(".jpg") Then
                                            SelectedFile = SelectedFile & ".jpg"
                                        End If
                                        mCAD2DWindow.GBuffers.BufferBitmapPianta.Save(SelectedFile, Drawing.Imaging.ImageFormat.Jpeg)
                                    Case 5
                                        If Not SelectedFile.ToLower.EndsWith(".png") Then
                                            SelectedFile = SelectedFile & ".png"
                                        End If
                                        mCAD2DWindow.GBuffers.BufferBitmapPianta.Save(SelectedFile, Drawing.Imaging.ImageFormat.Png)
                                    Case 6
                                        If Not SelectedFile.ToLower.EndsWith(".tif") Then
                                            SelectedFile = SelectedFile & ".tif"
                                        End If

                                        mCAD2DWindow.GBuffers.BufferBitmapPianta.Save(SelectedFile, Drawing.Imaging.ImageFormat.Tiff)
                                End Select
                            End If
                        End Using

                    Catch e As System.Exception
                        ' Errors in buffer creation, drawing or saving are shown with the
                        ' exception text; the view is still restored in Finally.
                        MessageBox.Show(MsgLoaderImp.GetMsg(1410) & vbCrLf &
                                        e.Message, MsgLoaderImp.GetMsg(1411), MessageBoxButtons.OK,
                                        MessageBoxIcon.Warning)
                    Finally
                        ' Runs after save, cancel or error: the 2D pixel scale is recomputed, the
                        ' view reinitialised and graphics regenerated at screen size.
                        FattoreScalaPixel2D(True)
                        InizializzaVista(0)
                        RigeneraGrafica(False)
                    End Try
                End With
            End If
        ElseIf CurrentWindows = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD3D Then
            ' 3D branch repeats the 2D steps with FinX3D and FinY3D as the viewport size; a zero
            ' width again ends the export.
            If FinX3D = 0 Then Exit Sub

            NewX2DValue = Val(InputBox(MsgLoaderImp.GetMsg(1401),
                                       MsgLoaderImp.GetMsg(1402),
                                       FinX3D.ToString.Trim))
            If NewX2DValue = 0 Then Exit Sub
            If NewX2DValue < 100 Or NewX2DValue > 32000 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1403),
                                MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK,
                                MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Same aspect ratio rule as in 2D, e.g. 1000x500 gives 0.5, so a new width of 3000
            ' gives height 1500.
            Scartamento = FinY3D / FinX3D
            FinX3D = NewX2DValue
            FinY3D = FinX3D * Scartamento
            mCAD3DWindow.R2S3D.FattoreScalaPixel(FinX3D, FinY3D)
            Try
                'Rieseguo la funzione PicCAD_ClientSizeChanged del frm_CAD3D
                Dim oldBitmap3D As Object = mCAD3DWindow.GBuffers.BufferBitmap3D
                ' The old 3D buffers are kept for disposal after the replacement, in the same
                ' order as the 2D branch.
                Dim oldGraphic3D As Object = mCAD3DWindow.GBuffers.BufferGraphic3D
                Using screenGraphics As Graphics = mCAD3DWindow.PicCAD3D.CreateGraphics
                    mCAD3DWindow.GBuffers.BufferBitmap3D = New Bitmap(FinX3D, FinY3D, screenGraphics)
                End Using
                mCAD3DWindow.GBuffers.BufferGraphic3D =
                    ExtendedGraphics.FromImage(mCAD3DWindow.GBuffers.BufferBitmap3D, ExtendedGraphics.RenderModes.MODE2D, My.Settings.RasterQuality)
                ReleaseBuffer(oldGraphic3D)
                ReleaseBuffer(oldBitmap3D)
                mCAD3DWindow.GBuffers.BufferGraphic3D.Clear(mCAD3DWindow.PicCAD3D.BackColor)
                mCAD3DWindow.DisegnaGrafica3D(mCAD3DWindow.GBuffers.BufferGraphic3D, False, True)
                'fine rieseguo funzione PicCAD_ClientSizeChanged del frm_CAD3D
                Using FileSave As New SaveFileDialog
                    FileSave.FileName = ""
                    FileSave.Filter = MsgLoaderImp.GetMsg(1404) & " (*.bmp)|*.bmp|" &
                                      MsgLoaderImp.GetMsg(1405) & " (*.gif)|*.gif|" &
                                      MsgLoaderImp.GetMsg(1406) & " (*.exif)|*.exif|" &
                                      MsgLoaderImp.GetMsg(1407) & " (*.jpg)|*.jpg|" &
                                      MsgLoaderImp.GetMsg(1408) & " (*.png)|*.png|" &
                                      MsgLoaderImp.GetMsg(1409) & " (*.tif)|*.tif"
                    FileSave.FilterIndex = 0
                    If FileSave.ShowDialog = Windows.Forms.DialogResult.OK Then
                        SelectedFile = FileSave.FileName
                        Select Case FileSave.FilterIndex
                            Case 1
                                If Not SelectedFile.ToLower.EndsWith(".bmp") Then
                                    SelectedFile = SelectedFile & ".bmp"
                                End If
                                mCAD3DWindow.GBuffers.BufferBitmap3D.Save(SelectedFile, Drawing.Imaging.ImageFormat.Bmp)
                            Case 2
                                If Not SelectedFile.ToLower.EndsWith(".gif") Then
                                    SelectedFile = SelectedFile & ".gif"
                                End If
                                mCAD3DWindow.GBuffers.BufferBitmap3D.Save(SelectedFile, Drawing.Imaging.ImageFormat.Gif)
                            Case 3
                                If Not SelectedFile.ToLower.EndsWith(".exif") Then
                                    SelectedFile = SelectedFile & ".exif"
                                End If
                                mCAD3DWindow.GBuffers.BufferBitmap3D.Save(SelectedFile, Drawing.Imaging.ImageFormat.Jpeg)
                            Case 4
                                If Not SelectedFile.ToLower.EndsWith(".jpg") Then
                                    SelectedFile = SelectedFile & ".jpg"
                                End If
                                mCAD3DWindow.GBuffers.BufferBitmap3D.Save(SelectedFile, Drawing.Imaging.ImageFormat.Jpeg)
                            Case 5
                                If Not SelectedFile.ToLower.EndsWith(".png") Then
                                    SelectedFile = SelectedFile & ".png"
                                End If
                                mCAD3DWindow.GBuffers.BufferBitmap3D.Save(SelectedFile, Drawing.Imaging.ImageFormat.Png)
                            Case 6
                                If Not SelectedFile.ToLower.EndsWith(".tif") Then
                                    SelectedFile = SelectedFile & ".tif"
                                End If

                                mCAD3DWindow.GBuffers.BufferBitmap3D.Save(SelectedFile, Drawing.Imaging.ImageFormat.Tiff)
                        End Select
                    End If

                End Using


            Catch e As System.Exception
                MessageBox.Show(MsgLoaderImp.GetMsg(1410) & vbCrLf &
                                e.Message, MsgLoaderImp.GetMsg(1411), MessageBoxButtons.OK,
                                MessageBoxIcon.Warning)
            Finally
                ' The 3D viewport is reset from the picture box's actual size and the pixel scale
                ' recomputed before the view is redrawn.
                FinX3D = mCAD3DWindow.PicCAD3D.Width
                FinY3D = mCAD3DWindow.PicCAD3D.Height
                mCAD3DWindow.R2S3D.FattoreScalaPixel(FinX3D, FinY3D)
                InizializzaVista(0)
                RigeneraGrafica(False)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Disposes a buffer held as Object when it implements IDisposable; Nothing or a non-disposable
    ''' object is ignored.
    ''' </summary>
    Private Shared Sub ReleaseBuffer(ByVal buffer As Object)
        Dim disposable As IDisposable = TryCast(buffer, IDisposable)
        If disposable IsNot Nothing Then disposable.Dispose()
    End Sub


    ''' <summary>
    ''' Writes an automatic backup via SalvaLavoro to a path chosen from the currently open project
    ''' file.
    ''' </summary>
    Private Sub SalvaLavoroAuto()
        Dim strSalva As String

        ' With no open project file, or a name shorter than 4 characters, the backup goes to the
        ' resource folder as "backup." plus the backup extension.
        If (var_global.FileThpAperto = "") Or (var_global.FileThpAperto.Length < 4) Then
            strSalva = mStrResFolder & "backup." & AppReferences.AppStartup.backupExtens
        Else
            ' Otherwise the backup sits beside the project with only the extension changed, e.g.
            ' "rilievo.thp" becomes "rilievo" plus the backup extension.
            strSalva = Path.ChangeExtension(var_global.FileThpAperto, AppReferences.AppStartup.backupExtens)
        End If

        SalvaLavoro(strSalva, True, 1, Nothing)
    End Sub

End Class

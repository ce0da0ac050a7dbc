' Raster image commands for the 2D CAD window: export with a world file, delete, crop, resize,
' rotate, move, edit properties, import and reorder. Each command method that takes StriCmd is
' called again for every user input and advances through steps kept in CmdIS.VarCmdS, so one
' command spans several calls. Step 1 of each of them picks an image by converting the parsed
' point to screen coordinates and hit-testing it with IndiceImmagine. The picked index is kept in
' CmdExternalData.LocalVarInteger(0) and clicked points in P1Click and P2Click, where later steps
' read them back. Most edits store an undo record through MemorizzaDatiUndoRaster before changing
' the RasterImage, then redraw with RigeneraGrafica.
Imports CubeOfficeAppCore
Imports CubeDoc
Imports CubeDoc.Types
Imports CubePCLCoreInterop
Imports CubeNativeUtilsInterop
Imports CubeAMInterop
Imports AppShared
Imports AppSharedCS

Imports CaratteristichePuntiGPS
Imports ConversioneCoordinate
Imports System.IO

Partial Public Class rito
    Inherits RibbonForm
    Implements RitoInterfaceDef
#Region " Variables "
    '

#Region " CAD 2D windows "

#End Region

#Region " Raster gis "

    ''' <summary>
    ''' Single-step command: a click picks the raster under the cursor, a save dialog chooses the
    ''' file and format, and the bitmap is written with a six-line world file beside it. The step
    ''' counter is never changed here, so each further click exports another image.
    ''' </summary>
    Friend Sub RasterEsporta(ByVal StriCmd As String)
        Dim DocCAD As CubeBaseDocument
        Dim activerasterImage As CubeEntRaster

        ' GetEntRaster gives the raster collection of the active document; its images are
        ' addressed by the same index that IndiceImmagine returns.
        DocCAD = var_global.getActiveDocument()
        activerasterImage = DocCAD.GetEntRaster

        Dim PuntoSelezionato As co3d, TipoPuntoSelezionato As Short, DistanzaDaOrigine As Double, PuntoDiRiferimento As String
        Dim xScreen As Single, yScreen As Single
        ' This command has only step 1; any other step value makes the call do nothing.
        If CmdIS.VarCmdS = 1 Then
            '** punto **
            '
            DistanzaDaOrigine = 0
            PuntoDiRiferimento = ""
            With mCAD2DWindow
                ' EstraiCoordinate parses StriCmd into a point; when it fails nothing is done and
                ' the step stays unchanged for the next input.
                If EstraiCoordinate(StriCmd, PuntoSelezionato, TipoPuntoSelezionato, DistanzaDaOrigine, PuntoDiRiferimento) Then
                    ' IndiceImmagine hit-tests in screen pixels, so the world point is converted
                    ' through R2S2D first; it returns -1 when no image lies under the point.
                    xScreen = .R2S2D.RealToScreenX(PuntoSelezionato.x)
                    yScreen = .R2S2D.RealToScreenY(PuntoSelezionato.y)
                    Dim ImmSelezionata As Short = .IndiceImmagine(xScreen, yScreen)
                    If ImmSelezionata <> -1 Then
                        ' The chosen image is highlighted in the plan buffer before the dialog
                        ' opens, so the user sees which one will be saved.
                        .EvidenziaRaster(ImmSelezionata, .GBuffers.BufferGraphicPianta)
                        ' save immagine
                        Dim dlgSave As SaveFileDialog
                        dlgSave = New SaveFileDialog
                        dlgSave.FileName = ""
                        ' FilterIndex counts these six entries from 1, and each maps to the Case
                        ' with the same number below, so the order here and there must stay in
                        ' step.
                        dlgSave.Filter = MsgLoaderImp.GetMsg(1404) + " (*.bmp)|*.bmp|" & _
                                         MsgLoaderImp.GetMsg(1405) + " (*.gif)|*.gif|" & _
                                         MsgLoaderImp.GetMsg(1406) + " (*.exif)|*.exif|" & _
                                         MsgLoaderImp.GetMsg(1407) + " (*.jpg)|*.jpg|" & _
                                         MsgLoaderImp.GetMsg(1408) + " (*.png)|*.png|" & _
                                         MsgLoaderImp.GetMsg(1409) + " (*.tif)|*.tif"
                        dlgSave.FilterIndex = 0
                        ' Cancelling the dialog writes nothing and leaves only the highlight.
                        If dlgSave.ShowDialog = DialogResult.OK Then
                            Dim strFile As String = dlgSave.FileName
                            Dim strWorldFile As String = ""
                            '
                            With activerasterImage.EntRasterByIndex(ImmSelezionata)
                                Try
                                    ' Each branch appends the extension when it is missing, then
                                    ' forms the world-file name by cutting the extension letters:
                                    ' "plan.png" keeps "plan." with Length-3 and becomes
                                    ' "plan.pgw"; the four-letter exif extension needs Length-4,
                                    ' giving "plan.exw".
                                    Select Case dlgSave.FilterIndex
                                        Case 1
                                            If strFile.ToLower.EndsWith(".bmp") = False Then strFile += ".bmp"
                                            ' Bmp.Save picks the encoder from the ImageFormat
                                            ' argument, not from the file name, so the exif choice
                                            ' is written with the JPEG encoder.
                                            .Bmp.Save(strFile, System.Drawing.Imaging.ImageFormat.Bmp)
                                            strWorldFile = strFile.Substring(0, strFile.Length - 3) + "bmw"
                                        Case 2
                                            If strFile.ToLower.EndsWith(".gif") = False Then strFile += ".gif"
                                            .Bmp.Save(strFile, System.Drawing.Imaging.ImageFormat.Gif)
                                            strWorldFile = strFile.Substring(0, strFile.Length - 3) + "giw"
                                        Case 3
                                            If strFile.ToLower.EndsWith(".exif") = False Then strFile += ".exif"
                                            .Bmp.Save(strFile, System.Drawing.Imaging.ImageFormat.Jpeg)
                                            strWorldFile = strFile.Substring(0, strFile.Length - 4) + "exw"
                                        Case 4
                                            If strFile.ToLower.EndsWith(".jpg") = False Then strFile += ".jpg"
                                            .Bmp.Save(strFile, System.Drawing.Imaging.ImageFormat.Jpeg)
                                            strWorldFile = strFile.Substring(0, strFile.Length - 3) + "jgw"
                                        Case 5
                                            If strFile.ToLower.EndsWith(".png") = False Then strFile += ".png"
                                            .Bmp.Save(strFile, System.Drawing.Imaging.ImageFormat.Png)
                                            strWorldFile = strFile.Substring(0, strFile.Length - 3) + "pgw"
                                        Case 6
                                            If strFile.ToLower.EndsWith(".tif") = False Then strFile += ".tif"
                                            .Bmp.Save(strFile, System.Drawing.Imaging.ImageFormat.Tiff)
                                            strWorldFile = strFile.Substring(0, strFile.Length - 3) + "tfw"
                                    End Select
                                    '
                                    ' world file
                                    Dim sWriter As System.IO.StreamWriter = New StreamWriter(strWorldFile)
                                    ' World file layout: x pixel size, two rotation terms fixed at
                                    ' zero, a negative y pixel size, then the x and y of the
                                    ' image's top-left corner. Example: FattScalaX and FattScalaY
                                    ' 0.5, bitmap height 200, Origine (1000, 2000) gives 0.5, 0,
                                    ' 0, -0.5, 1000, 2100.
                                    sWriter.WriteLine(NumFormat.MyOutFormat(.FattScalaX, "0.0000000000", 0))
                                    sWriter.WriteLine("0.0000000000")
                                    sWriter.WriteLine("0.0000000000")
                                    Dim tmpDouble As Single = .FattScalaY
                                    ' The y size is made negative only when positive, because
                                    ' image rows run downward while world y runs upward; an
                                    ' already negative factor keeps its sign.
                                    If tmpDouble > 0 Then tmpDouble *= -1
                                    sWriter.WriteLine(NumFormat.MyOutFormat(tmpDouble, "0.0000000000", 0))
                                    sWriter.WriteLine(NumFormat.MyOutFormat(.Origine.x, "0.0000000000", 0))
                                    ' Origine is the lower-left corner, so adding the height in
                                    ' world units (pixels times FattScalaY) gives the top edge
                                    ' that the world file expects.
                                    sWriter.WriteLine(NumFormat.MyOutFormat(.Origine.y + (.Bmp.Height * .FattScalaY), "0.0000000000", 0))
                                    sWriter.Close()
                                    sWriter.Dispose()
                                Catch ex As Exception
                                    ' Any error while saving the image or writing the world file
                                    ' is only shown as a message; a file already written before
                                    ' the error stays on disk.
                                    MessageBox.Show(ex.Message)
                                End Try
                            End With
                        End If
                        ' The dialog is released whether or not the user saved.
                        dlgSave.Dispose()
                    End If
                End If
            End With

        End If
    End Sub

    ''' <summary>
    ''' Single-step delete: the clicked raster is highlighted and, on confirmation, its undo data is
    ''' stored, its Layer set to 0, its bitmap released and its temporary copy removed before the
    ''' view is redrawn.
    ''' </summary>
    Friend Sub RasterElimina(ByVal StriCmd As String)
        Dim DocCAD As CubeBaseDocument
        Dim activerasterImage As CubeEntRaster

        DocCAD = var_global.getActiveDocument()
        activerasterImage = DocCAD.GetEntRaster

        Dim PuntoSelezionato As co3d, TipoPuntoSelezionato As Short, DistanzaDaOrigine As Double, PuntoDiRiferimento As String
        Dim xScreen As Single, yScreen As Single
        If CmdIS.VarCmdS = 1 Then
            '** punto **
            '
            DistanzaDaOrigine = 0
            PuntoDiRiferimento = ""
            With mCAD2DWindow
                If EstraiCoordinate(StriCmd, PuntoSelezionato, TipoPuntoSelezionato, DistanzaDaOrigine, PuntoDiRiferimento) Then
                    xScreen = .R2S2D.RealToScreenX(PuntoSelezionato.x)
                    yScreen = .R2S2D.RealToScreenY(PuntoSelezionato.y)
                    Dim ImmSelezionata As Short = .IndiceImmagine(xScreen, yScreen)
                    If ImmSelezionata <> -1 Then
                        '
                        ' elimina
                        Dim rImage As RasterImage
                        ' The RasterImage is fetched before the dialog, so the object edited after
                        ' confirmation is the one the user saw highlighted.
                        rImage = activerasterImage.EntRasterByIndex(ImmSelezionata)
                        '
                        ' salva su pila corretta
                        CmdExternalData.LocalVarInteger(0) = ImmSelezionata
                        ' The index was placed in the shared LocalVarInteger(0) slot just above,
                        ' and MemorizzaDatiUndoRaster reads it back from there below.
                        .EvidenziaRaster(ImmSelezionata, .GBuffers.BufferGraphicPianta)
                        '
                        If MessageBox.Show(MsgLoaderImp.GetMsg(1739), MsgLoaderImp.GetMsg(458), _
                                              MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.No Then
                            '
                            ' mostra cursore clessidra
                            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                            '
                            MemorizzaDatiUndoRaster(CmdExternalData.LocalVarInteger(0), True, 15)
                            '
                            rImage.Layer = 0
                            ' Reached on any dialog answer other than No, and only after
                            ' MemorizzaDatiUndoRaster has captured the image, so releasing the
                            ' bitmap here comes after the undo state is taken.
                            rImage.Bmp.Dispose()
                            '
                            ' cancella file temp
                            Dim tempFile As String = mStrTempFolder & rImage.FileRaster.Length.ToString.Trim & System.IO.Path.GetFileName(rImage.FileRaster)
                            ' The temp copy name joins mStrTempFolder, the length of the
                            ' FileRaster path and its file name: "C:\maps\a.png" has 13 characters
                            ' and gives the temp folder followed by "13a.png". The delete runs
                            ' only when FileUtils.FileReady reports that file.
                            If FileUtils.FileReady(tempFile, True) Then
                                System.IO.File.Delete(tempFile)
                            End If
                            '
                            RigeneraGrafica(False)
                            '
                            ' auto gestione
                            AggiornaAutoGestioneProgetto()
                            '
                            ' ripristina cursore
                            System.Windows.Forms.Cursor.Current = Cursors.Default
                            '
                            ' reset istruzione
                            Me.LblIstruz.Text = MsgLoaderImp.GetMsg(1268)
                            ' Step 1 and an empty default input are restored so the next click
                            ' deletes another raster.
                            CmdIS.VarCmdS = 1
                            CmdIS.VarCmdOpDef = ""
                        End If
                    End If
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Three-step crop: step 1 picks the raster, steps 2 and 3 take two opposite corners, each
    ''' checked against the image's world extent. The corners are then ordered, turned into pixel
    ''' coordinates and passed to RitagliaImmagine, and Origine is moved to the lower-left corner of
    ''' the kept area.
    ''' </summary>
    Friend Sub RasterRitaglia(ByVal StriCmd As String)
        Dim DocCAD As CubeBaseDocument
        Dim activerasterImage As CubeEntRaster

        DocCAD = var_global.getActiveDocument()
        activerasterImage = DocCAD.GetEntRaster
        '
        Dim PuntoSelezionato As co3d, TipoPuntoSelezionato As Short, DistanzaDaOrigine As Double, PuntoDiRiferimento As String
        Dim xScreen As Single, yScreen As Single

        If CmdIS.VarCmdS = 1 Then
            '** punto **
            '
            DistanzaDaOrigine = 0
            PuntoDiRiferimento = ""
            ' Step 1 is the same selection as in the other commands; nothing advances unless a
            ' point parses and hits an image.
            If EstraiCoordinate(StriCmd, PuntoSelezionato, TipoPuntoSelezionato, DistanzaDaOrigine, PuntoDiRiferimento) Then
                xScreen = mCAD2DWindow.R2S2D.RealToScreenX(PuntoSelezionato.x)
                yScreen = mCAD2DWindow.R2S2D.RealToScreenY(PuntoSelezionato.y)
                Dim ImmSelezionata As Short = mCAD2DWindow.IndiceImmagine(xScreen, yScreen)
                If ImmSelezionata <> -1 Then
                    '
                    ' salva currente selected
                    CmdExternalData.LocalVarInteger(0) = ImmSelezionata
                    '
                    ' evidenzia
                    mCAD2DWindow.EvidenziaRaster(ImmSelezionata, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                    '
                    ' per punto selezionato
                    LblIstruz.Text = MsgLoaderImp.GetMsg(435)
                    ' The step moves to 2 only on a hit, so a click on empty space leaves the
                    ' command waiting for a raster.
                    CmdIS.VarCmdS = 2
                End If
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            '** punto **
            '
            DistanzaDaOrigine = 0
            PuntoDiRiferimento = ""
            If EstraiCoordinate(StriCmd, PuntoSelezionato, TipoPuntoSelezionato, DistanzaDaOrigine, PuntoDiRiferimento) Then
                '
                ' salva P1
                CmdExternalData.P1Click = PuntoSelezionato
                '
                ' verifica punto appartenga interamente a rect living
                Dim rImage As RasterImage
                ' The index saved in step 1 is reused; the image covers Origine.x to Origine.x
                ' plus width times FattScalaX, and Origine.y to Origine.y plus height times
                ' FattScalaY.
                rImage = activerasterImage.EntRasterByIndex(CmdExternalData.LocalVarInteger(0))
                If CmdExternalData.P1Click.x < rImage.Origine.x Or CmdExternalData.P1Click.x > (rImage.Origine.x + (rImage.Bmp.Width * rImage.FattScalaX)) _
                    Or CmdExternalData.P1Click.y < rImage.Origine.y Or CmdExternalData.P1Click.y > (rImage.Origine.y + (rImage.Bmp.Height * rImage.FattScalaY)) Then
                    '
                    ' errore out of range
                    MessageBox.Show(MsgLoaderImp.GetMsg(1740), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' A corner outside that extent exits with the step still at 2, so the next
                    ' click retries the first corner.
                    Exit Sub
                End If
                '
                ' per punto 2
                Me.LblIstruz.Text = MsgLoaderImp.GetMsg(834)
                CmdIS.VarCmdS = 3
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            '** punto **
            '
            DistanzaDaOrigine = 0
            PuntoDiRiferimento = ""
            If EstraiCoordinate(StriCmd, PuntoSelezionato, TipoPuntoSelezionato, DistanzaDaOrigine, PuntoDiRiferimento) Then
                '
                ' salva P2
                CmdExternalData.P2Click = PuntoSelezionato
                '
                ' verifica punti siano distinti
                If Math.Abs(CmdExternalData.P1Click.x - CmdExternalData.P2Click.x) < var_global.Teta _
                    Or Math.Abs(CmdExternalData.P1Click.y - CmdExternalData.P2Click.y) < var_global.Teta Then
                    '
                    ' errore
                    MessageBox.Show(MsgLoaderImp.GetMsg(1741), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' Rejected when either the x or the y distance between the corners is below
                    ' var_global.Teta, so the rectangle must have both width and height; the step
                    ' stays at 3 for another try.
                    Exit Sub
                End If
                '
                ' verifica punto appartenga interamente a rect living
                Dim rImage As RasterImage
                ' The second corner gets the same extent check as the first.
                rImage = activerasterImage.EntRasterByIndex(CmdExternalData.LocalVarInteger(0))
                If CmdExternalData.P2Click.x < rImage.Origine.x Or CmdExternalData.P2Click.x > (rImage.Origine.x + (rImage.Bmp.Width * rImage.FattScalaX)) _
                    Or CmdExternalData.P2Click.y < rImage.Origine.y Or CmdExternalData.P2Click.y > (rImage.Origine.y + (rImage.Bmp.Height * rImage.FattScalaY)) Then
                    '
                    ' errore out of range
                    MessageBox.Show(MsgLoaderImp.GetMsg(1740), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                '
                ' ok punto2
                ' verifica punto 1 < punto 2
                If CmdExternalData.P1Click.x > CmdExternalData.P2Click.x Then
                    ' The swaps make P1 the left, upper corner and P2 the right, lower one: clicks
                    ' (50, 10) then (20, 40) become P1 (20, 40) and P2 (50, 10).
                    Dim tmpDouble As Double = CmdExternalData.P1Click.x
                    CmdExternalData.P1Click.x = CmdExternalData.P2Click.x
                    CmdExternalData.P2Click.x = tmpDouble
                End If
                If CmdExternalData.P1Click.y < CmdExternalData.P2Click.y Then
                    Dim tmpDouble As Double = CmdExternalData.P1Click.y
                    CmdExternalData.P1Click.y = CmdExternalData.P2Click.y
                    CmdExternalData.P2Click.y = tmpDouble
                End If
                Dim rimage_pt1 As System.Drawing.Point, rimage_pt2 As System.Drawing.Point
                ' World to pixel: the column counts FattScalaX steps from Origine.x, and the row
                ' is taken from the bottom because bitmap rows grow downward. With Origine (100,
                ' 200), both factors 0.5 and height 400, P1 (110, 300) gives column 20 and row 400
                ' - 200 = 200; CInt rounds to the nearest integer.
                rimage_pt1.X = CInt((CmdExternalData.P1Click.x - rImage.Origine.x) / rImage.FattScalaX)
                rimage_pt1.Y = CInt(rImage.Bmp.Height - ((CmdExternalData.P1Click.y - rImage.Origine.y) / rImage.FattScalaY))
                rimage_pt2.X = CInt((CmdExternalData.P2Click.x - rImage.Origine.x) / rImage.FattScalaX)
                rimage_pt2.Y = CInt(rImage.Bmp.Height - ((CmdExternalData.P2Click.y - rImage.Origine.y) / rImage.FattScalaY))
                '
                ' ritaglia
                '
                ' mostra cursore clessidra
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                '
                ' salva su pila corretta
                MemorizzaDatiUndoRaster(CmdExternalData.LocalVarInteger(0), True, 15)
                '
                Dim rpCalc As New CalcRaster
                ' togli alpha channels
                If rImage.TraspON Then
                    ' The transparency flag is cleared and the alpha channel removed before the
                    ' crop, so the image leaves this command without transparency whatever the
                    ' crop result.
                    rImage.TraspON = False
                    rpCalc.RemoveAlphaChannel(rImage.Bmp, rImage.TraspColor)
                End If
                ' The plan's background colour is handed to RitagliaImmagine, and IsModified
                ' records whether it reported success.
                If rpCalc.RitagliaImmagine(rImage.Bmp, rimage_pt1, rimage_pt2, mCAD2DWindow.PicCADPianta.BackColor) Then
                    rImage.IsModified = True
                Else
                    rImage.IsModified = False
                End If
                rpCalc = Nothing
                '
                rImage.Origine.x = CmdExternalData.P1Click.x
                rImage.Origine.y = CmdExternalData.P2Click.y
                '
                ' auto gestione
                AggiornaAutoGestioneProgetto()
                '
                RigeneraGrafica(False)
                '
                ' ripristina cursore
                System.Windows.Forms.Cursor.Current = Cursors.Default
                '
                ' ripete comando
                Me.LblIstruz.Text = MsgLoaderImp.GetMsg(1266)
                ' The step returns to 1 so the command repeats on another raster.
                CmdIS.VarCmdS = 1
                CmdIS.VarCmdOpDef = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Two-step resample: pick a raster, then enter a percentage. The bitmap is passed to
    ''' RidimensionaImmagine with the fraction and both scale factors are divided by it; Origine is
    ''' left unchanged, so the lower-left corner stays in place.
    ''' </summary>
    Friend Sub RasterRidimensiona(ByVal StriCmd As String)
        Dim DocCAD As CubeBaseDocument
        Dim activerasterImage As CubeEntRaster

        DocCAD = var_global.getActiveDocument()
        activerasterImage = DocCAD.GetEntRaster
        '
        Dim PuntoSelezionato As co3d, TipoPuntoSelezionato As Short, DistanzaDaOrigine As Double, PuntoDiRiferimento As String
        Dim xScreen As Single, yScreen As Single

        If CmdIS.VarCmdS = 1 Then
            '** punto **
            '
            DistanzaDaOrigine = 0
            PuntoDiRiferimento = ""
            ' Selection works as in the other commands; the index saved here is what step 2
            ' resizes.
            If EstraiCoordinate(StriCmd, PuntoSelezionato, TipoPuntoSelezionato, DistanzaDaOrigine, PuntoDiRiferimento) Then
                xScreen = mCAD2DWindow.R2S2D.RealToScreenX(PuntoSelezionato.x)
                yScreen = mCAD2DWindow.R2S2D.RealToScreenY(PuntoSelezionato.y)
                Dim ImmSelezionata As Short = mCAD2DWindow.IndiceImmagine(xScreen, yScreen)
                If ImmSelezionata <> -1 Then
                    '
                    ' salva currente selected
                    CmdExternalData.LocalVarInteger(0) = ImmSelezionata
                    '
                    ' evidenzia
                    mCAD2DWindow.EvidenziaRaster(ImmSelezionata, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                    '
                    ' per punto selezionato
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1742) & " {50}% / [75]% / [25]%"
                    CmdIS.VarCmdS = 2
                    CmdIS.VarCmdOpDef = "50"
                End If
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            ' fattore scala %
            Dim scaleFact As Double
            PuntoDiRiferimento = ""
            ' The percentage comes back through the distance argument of EstraiCoordinate, whose
            ' result is not checked; scaleFact starts at zero, so input that leaves it unset fails
            ' the check below. A typed 75 becomes 0.75.
            EstraiCoordinate(StriCmd, PuntoSelezionato, TipoPuntoSelezionato, scaleFact, PuntoDiRiferimento)
            scaleFact = scaleFact / 100
            ' A zero or negative factor is refused with the step left at 2, before any undo record
            ' or bitmap change.
            If scaleFact <= 0 Then
                ' errore
                MessageBox.Show(MsgLoaderImp.GetMsg(1743), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            '
            ' mostra cursore clessidra
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            '
            ' salva su pila corretta
            MemorizzaDatiUndoRaster(CmdExternalData.LocalVarInteger(0), True, 15)
            '
            Dim objRaster As RasterImage = activerasterImage.EntRasterByIndex(CmdExternalData.LocalVarInteger(0))
            ' As in the crop, transparency is switched off and the alpha channel removed before
            ' the bitmap is resampled.
            Dim rpCalc As New CalcRaster
            ' togli alpha channels
            If objRaster.TraspON Then
                objRaster.TraspON = False
                rpCalc.RemoveAlphaChannel(objRaster.Bmp, objRaster.TraspColor)
            End If
            ' IsModified follows the result of RidimensionaImmagine, while the scale factors below
            ' are divided in either case.
            If rpCalc.RidimensionaImmagine(objRaster.Bmp, scaleFact, mCAD2DWindow.PicCADPianta.BackColor) Then
                objRaster.IsModified = True
            Else
                objRaster.IsModified = False
            End If
            rpCalc = Nothing
            ' For 50%, a factor of 0.2 becomes 0.4; when the bitmap has half as many pixels, width
            ' times factor stays the same world length.
            objRaster.FattScalaX /= scaleFact
            objRaster.FattScalaY /= scaleFact
            '
            ' auto gestione
            AggiornaAutoGestioneProgetto()
            '
            RigeneraGrafica(False)
            '
            ' ripristina cursore
            System.Windows.Forms.Cursor.Current = Cursors.Default
            '
            ' ripete comando
            Me.LblIstruz.Text = MsgLoaderImp.GetMsg(1267)
            ' Step 1 and an empty default are restored so the command repeats.
            CmdIS.VarCmdS = 1
            CmdIS.VarCmdOpDef = ""
        End If
    End Sub

    ''' <summary>
    ''' Three-step rotation: pick a raster, pick a base point, then give an angle as a number or as
    ''' a direction from the base point. The bitmap is turned by RuotaImmagine, and Origine is
    ''' rotated about the base point by the same angle and then shifted by the pixel offsets that
    ''' RuotaImmagine returns.
    ''' </summary>
    Friend Sub RasterRuota(ByVal StriCmd As String)
        Dim DocCAD As CubeBaseDocument
        Dim activerasterImage As CubeEntRaster

        DocCAD = var_global.getActiveDocument()
        activerasterImage = DocCAD.GetEntRaster
        '
        Dim PuntoSelezionato As co3d, TipoPuntoSelezionato As Short, DistanzaDaOrigine As Double, PuntoDiRiferimento As String
        Dim xScreen As Single, yScreen As Single

        If CmdIS.VarCmdS = 1 Then
            '** punto **
            '
            DistanzaDaOrigine = 0
            PuntoDiRiferimento = ""
            If EstraiCoordinate(StriCmd, PuntoSelezionato, TipoPuntoSelezionato, DistanzaDaOrigine, PuntoDiRiferimento) Then
                xScreen = mCAD2DWindow.R2S2D.RealToScreenX(PuntoSelezionato.x)
                yScreen = mCAD2DWindow.R2S2D.RealToScreenY(PuntoSelezionato.y)
                Dim ImmSelezionata As Short = mCAD2DWindow.IndiceImmagine(xScreen, yScreen)
                If ImmSelezionata <> -1 Then
                    ' Because of OrElse, the confirmation appears only when FattScalaX and
                    ' FattScalaY differ; any answer but No continues, and No leaves the step at 1.
                    Dim objRaster As RasterImage = activerasterImage.EntRasterByIndex(ImmSelezionata)
                    ' verifica scale x/y
                    If objRaster.FattScalaX = objRaster.FattScalaY OrElse MessageBox.Show(MsgLoaderImp.GetMsg(1744), MsgLoaderImp.GetMsg(458), _
                                                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.No Then
                        ' salva currente selected
                        CmdExternalData.LocalVarInteger(0) = ImmSelezionata
                        '
                        ' evidenzia
                        mCAD2DWindow.EvidenziaRaster(ImmSelezionata, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                        '
                        ' per punto selezionato
                        LblIstruz.Text = MsgLoaderImp.GetMsg(1745)
                        ' The default input is cleared so no value is offered when the base point
                        ' is asked for.
                        CmdIS.VarCmdOpDef = ""
                        CmdIS.VarCmdS = 2
                    End If
                End If
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            '** punto **
            '
            DistanzaDaOrigine = 0
            PuntoDiRiferimento = ""
            If EstraiCoordinate(StriCmd, PuntoSelezionato, TipoPuntoSelezionato, DistanzaDaOrigine, PuntoDiRiferimento) Then
                '
                ' per punto di basesalva P1
                CmdExternalData.P1Click = PuntoSelezionato
                '
                ' per angolo rotaz
                LblIstruz.Text = MsgLoaderImp.GetMsg(1746)
                ' The default is cleared again before the angle is asked for.
                CmdIS.VarCmdOpDef = ""
                CmdIS.VarCmdS = 3
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            ' angolo
            Dim tmpAngle As Double, dX As Double, dY As Double, astartAlfa As Double, xDist As Double
            PuntoDiRiferimento = ""
            ' The angle arrives through the distance argument; when it comes back zero, the
            ' direction from P1 to PuntoSelezionato is used instead.
            EstraiCoordinate(StriCmd, PuntoSelezionato, TipoPuntoSelezionato, tmpAngle, PuntoDiRiferimento)
            ' For TipoPuntoSelezionato 0 the picked point is first handed to ControlloDirezione
            ' together with P1.
            If TipoPuntoSelezionato = 0 Then mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PuntoSelezionato.x, PuntoSelezionato.y, PuntoSelezionato.z, 0)
            ' angolo
            If tmpAngle = 0 Then
                ' valuta angolo allineamento
                dX = PuntoSelezionato.x - CmdExternalData.P1Click.x
                dY = PuntoSelezionato.y - CmdExternalData.P1Click.y
                ' Both offsets below var_global.Teta means the point sits on the base, so no
                ' direction exists; the step stays at 3.
                If Math.Abs(dX) < var_global.Teta And Math.Abs(dY) < var_global.Teta Then
                    ' errore
                    MessageBox.Show(MsgLoaderImp.GetMsg(1747), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                Else
                    ' ThpCAD.Azimut writes the direction of dX, dY into tmpAngle.
                    ThpCAD.Azimut(dX, dY, tmpAngle)
                End If
            Else
                ' A typed angle is in the user's angle unit and is converted by UAngToRad to
                ' radians, the unit used by Sin, Cos and the 2π wrap below.
                tmpAngle = var_global.UAngToRad(tmpAngle)
            End If
            ' dist da base
            '
            ' mostra cursore clessidra
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            '
            ' salva su pila corretta()
            MemorizzaDatiUndoRaster(CmdExternalData.LocalVarInteger(0), True, 22)
            '
            Dim objRaster As RasterImage = activerasterImage.EntRasterByIndex(CmdExternalData.LocalVarInteger(0))
            ' Transparency is removed before rotating, as in the crop and resize commands.
            Dim rpCalc As New CalcRaster
            ' togli alpha channels
            If objRaster.TraspON Then
                objRaster.TraspON = False
                rpCalc.RemoveAlphaChannel(objRaster.Bmp, objRaster.TraspColor)
            End If
            ' RuotaImmagine fills dwOffsX and dwOffsY with a pixel offset, which is scaled to
            ' world units when the new origin is placed.
            Dim dwOffsX As Integer, dwOffsY As Integer
            If rpCalc.RuotaImmagine(objRaster.Bmp, tmpAngle, mCAD2DWindow.PicCADPianta.BackColor, dwOffsX, dwOffsY) Then
                objRaster.IsModified = True
            Else
                objRaster.IsModified = False
            End If
            rpCalc = Nothing
            ' sposta 
            dX = objRaster.Origine.x - CmdExternalData.P1Click.x
            dY = objRaster.Origine.y - CmdExternalData.P1Click.y
            ThpCAD.Azimut(dX, dY, astartAlfa)
            xDist = Math.Sqrt(dX * dX + dY * dY)
            astartAlfa += tmpAngle
            ' Sin and Cos repeat every 2π, so the wrap only keeps the stored angle within one turn
            ' and does not change the result.
            If astartAlfa > 2 * Math.PI Then astartAlfa -= 2 * Math.PI
            '
            objRaster.Origine.x = CmdExternalData.P1Click.x + xDist * Math.Sin(astartAlfa) - (dwOffsX * objRaster.FattScalaX)
            objRaster.Origine.y = CmdExternalData.P1Click.y + xDist * Math.Cos(astartAlfa) - (dwOffsY * objRaster.FattScalaY)
            '
            ' auto gestione
            AggiornaAutoGestioneProgetto()
            '
            RigeneraGrafica(False)
            '
            ' ripristina cursore
            System.Windows.Forms.Cursor.Current = Cursors.Default
            '
            ' ripete comando
            Me.LblIstruz.Text = MsgLoaderImp.GetMsg(1265)
            ' Step 1 and an empty default are restored so the command repeats.
            CmdIS.VarCmdS = 1
            CmdIS.VarCmdOpDef = ""
        End If
    End Sub

    ''' <summary>
    ''' Three-step move: pick a raster, a from-point and a to-point; Origine is shifted by their
    ''' difference and the bitmap is not touched, so the undo call here passes False where the
    ''' bitmap-changing commands pass True.
    ''' </summary>
    Friend Sub RasterSposta(ByVal StriCmd As String)
        Dim DocCAD As CubeBaseDocument
        Dim activerasterImage As CubeEntRaster

        DocCAD = var_global.getActiveDocument()
        activerasterImage = DocCAD.GetEntRaster

        Dim PuntoSelezionato As co3d, TipoPuntoSelezionato As Short, DistanzaDaOrigine As Double, PuntoDiRiferimento As String
        Dim xScreen As Single, yScreen As Single
        If CmdIS.VarCmdS = 1 Then
            '** punto **
            '
            DistanzaDaOrigine = 0
            PuntoDiRiferimento = ""
            If EstraiCoordinate(StriCmd, PuntoSelezionato, TipoPuntoSelezionato, DistanzaDaOrigine, PuntoDiRiferimento) Then
                xScreen = mCAD2DWindow.R2S2D.RealToScreenX(PuntoSelezionato.x)
                yScreen = mCAD2DWindow.R2S2D.RealToScreenY(PuntoSelezionato.y)
                Dim ImmSelezionata As Short = mCAD2DWindow.IndiceImmagine(xScreen, yScreen)
                If ImmSelezionata <> -1 Then
                    '
                    ' salva currente selected
                    CmdExternalData.LocalVarInteger(0) = ImmSelezionata
                    '
                    ' evidenzia
                    mCAD2DWindow.EvidenziaRaster(ImmSelezionata, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                    '
                    ' per punto selezionato
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1524)
                    CmdIS.VarCmdOpDef = ""
                    CmdIS.VarCmdS = 2
                End If
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            '** punto **
            '
            DistanzaDaOrigine = 0
            PuntoDiRiferimento = ""
            If EstraiCoordinate(StriCmd, PuntoSelezionato, TipoPuntoSelezionato, DistanzaDaOrigine, PuntoDiRiferimento) Then
                '
                ' salva P1
                CmdExternalData.P1Click = PuntoSelezionato
                '
                ' per punto selezionato
                LblIstruz.Text = MsgLoaderImp.GetMsg(1525)
                CmdIS.VarCmdOpDef = ""
                CmdIS.VarCmdS = 3
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            '** punto **
            '
            DistanzaDaOrigine = 0
            PuntoDiRiferimento = ""
            If EstraiCoordinate(StriCmd, PuntoSelezionato, TipoPuntoSelezionato, DistanzaDaOrigine, PuntoDiRiferimento) Then
                ' As in the rotation, for TipoPuntoSelezionato 0 the to-point is first handed to
                ' ControlloDirezione with P1.
                If TipoPuntoSelezionato = 0 Then mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, PuntoSelezionato.x, PuntoSelezionato.y, PuntoSelezionato.z, 0)
                '
                ' salva P2
                CmdExternalData.P2Click = PuntoSelezionato
                '
                ' sposta raster
                MemorizzaDatiUndoRaster(CmdExternalData.LocalVarInteger(0), False, 14)
                '
                Dim rImage As RasterImage
                rImage = activerasterImage.EntRasterByIndex(CmdExternalData.LocalVarInteger(0))
                ' Example: P1 (10, 10) and P2 (15, 30) move Origine (100, 200) to (105, 220).
                rImage.Origine.x = rImage.Origine.x + CmdExternalData.P2Click.x - CmdExternalData.P1Click.x
                rImage.Origine.y = rImage.Origine.y + CmdExternalData.P2Click.y - CmdExternalData.P1Click.y
                '
                RigeneraGrafica(False)

                ' ripete comando
                Me.LblIstruz.Text = MsgLoaderImp.GetMsg(1264)
                ' Step 1 and an empty default are restored so another raster can be moved.
                CmdIS.VarCmdS = 1
                CmdIS.VarCmdOpDef = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Single-step property edit: the clicked raster's index is put in var_global.PubInteger(0) for
    ''' the options form, the form opens through OpzioniDiCalcolo in mode 2, and on confirmation the
    ''' file, layer, origin and scale values are copied back from its fields. The step counter stays
    ''' 1, so the next click edits another raster.
    ''' </summary>
    Friend Sub RasterProprieta(ByVal StriCmd As String)
        Dim DocCAD As CubeBaseDocument
        Dim activerasterImage As CubeEntRaster

        DocCAD = var_global.getActiveDocument()
        activerasterImage = DocCAD.GetEntRaster
        '
        Dim PuntoSelezionato As co3d, TipoPuntoSelezionato As Short, DistanzaDaOrigine As Double, PuntoDiRiferimento As String
        Dim xScreen As Single, yScreen As Single
        If CmdIS.VarCmdS = 1 Then
            '** punto **
            '
            DistanzaDaOrigine = 0
            PuntoDiRiferimento = ""
            If EstraiCoordinate(StriCmd, PuntoSelezionato, TipoPuntoSelezionato, DistanzaDaOrigine, PuntoDiRiferimento) Then
                xScreen = mCAD2DWindow.R2S2D.RealToScreenX(PuntoSelezionato.x)
                yScreen = mCAD2DWindow.R2S2D.RealToScreenY(PuntoSelezionato.y)
                Dim ImmSelezionata As Short = mCAD2DWindow.IndiceImmagine(xScreen, yScreen)
                If ImmSelezionata <> -1 Then
                    ' salva indice raster
                    CmdExternalData.LocalVarInteger(0) = ImmSelezionata
                    '
                    ' evidenzia
                    mCAD2DWindow.EvidenziaRaster(ImmSelezionata, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                    '
                    ' trasferisce indice raster
                    var_global.PubInteger(0) = CmdExternalData.LocalVarInteger(0)
                    '
                    ' richiama opzioni di calcolo per raster
                    Dim FOC As New frm_OpCalc
                    ' A False result means the form was not confirmed, and it is then only
                    ' disposed.
                    If OpzioniDiCalcolo.OpzioniDiCalcolo(FOC, 2, MsgLoaderImp.GetMsg(1748), MsgLoaderImp.GetMsg(1749), 0, Nothing) Then
                        ' verifica scale > 0
                        If Val(FOC.txt_ras_scalaX.Text.Replace(",", ".")) <= 0 Or Val(FOC.txt_ras_scalaY.Text.Replace(",", ".")) <= 0 Then
                            ' Val reads only a period as decimal separator, so commas are replaced
                            ' first: "0,5" gives 0.5 instead of 0. A scale at or below zero ends
                            ' the command before any undo record is stored.
                            MessageBox.Show(MsgLoaderImp.GetMsg(1750), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            '
                            FOC.Close()
                            FOC.Dispose()
                            Exit Sub
                        End If
                        '
                        ' salva su pila corretta
                        MemorizzaDatiUndoRaster(CmdExternalData.LocalVarInteger(0), True, 53)
                        '
                        Dim rImage As RasterImage
                        rImage = activerasterImage.EntRasterByIndex(CmdExternalData.LocalVarInteger(0))
                        '
                        ' aggiorna raster
                        ' cursoe clessidra
                        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                        '
                        rImage.FileRaster = FOC.lbl_file_img.Text
                        ' The layer label chosen in the form is turned into a layer number by
                        ' InOutData.LayerByName.
                        rImage.Layer = InOutData.LayerByName(FOC.lbl_layer_ras.Text, False, False)
                        rImage.Origine.x = Val(FOC.txt_ras_orig_x.Text.Replace(",", "."))
                        rImage.Origine.y = Val(FOC.txt_ras_orig_y.Text.Replace(",", "."))
                        rImage.FattScalaX = Val(FOC.txt_ras_scalaX.Text.Replace(",", "."))
                        rImage.FattScalaY = Val(FOC.txt_ras_scalaY.Text.Replace(",", "."))
                        ' Transparency and palette-by-layer are switched off on every confirmed
                        ' edit, whatever they were before.
                        rImage.TraspON = False
                        rImage.PaletteByLayer = False
                        '
                        FOC.Close()
                        ' The form is closed and disposed only after all its fields have been
                        ' read.
                        FOC.Dispose()
                        '
                        RigeneraGrafica(False)
                        '
                        ' auto gestione
                        AggiornaAutoGestioneProgetto()
                        '
                        ' ripristina cursore
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                    Else
                        FOC.Dispose()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the raster import in InOutData and, only when it reports success, updates the project
    ''' bookkeeping and redraws the view.
    ''' </summary>
    Friend Sub ImportaRasterGIS()
        If InOutData.ImportaFileRasterGIS() Then
            '
            ' auto gestione
            AggiornaAutoGestioneProgetto()
            '
            RigeneraGrafica(False)
        End If
    End Sub

    ''' <summary>
    ''' Single-step reorder: the raster under the clicked point is passed with the caller's Ordine
    ''' value to CalcRaster.CambiaOrdineRaster, then the view is redrawn; the step counter stays at
    ''' 1 so the command can be repeated.
    ''' </summary>
    Friend Sub RasterCambiaOrdine(ByVal StriCmd As String, ByVal Ordine As Short)
        Dim PuntoSelezionato As co3d, TipoPuntoSelezionato As Short, DistanzaDaOrigine As Double, PuntoDiRiferimento As String
        Dim xScreen As Single, yScreen As Single
        If CmdIS.VarCmdS = 1 Then
            '** punto **
            '
            DistanzaDaOrigine = 0
            PuntoDiRiferimento = ""
            If EstraiCoordinate(StriCmd, PuntoSelezionato, TipoPuntoSelezionato, DistanzaDaOrigine, PuntoDiRiferimento) Then
                xScreen = mCAD2DWindow.R2S2D.RealToScreenX(PuntoSelezionato.x)
                yScreen = mCAD2DWindow.R2S2D.RealToScreenY(PuntoSelezionato.y)
                Dim ImmSelezionata As Short = mCAD2DWindow.IndiceImmagine(xScreen, yScreen)
                If ImmSelezionata <> -1 Then
                    Dim ObjCalc As New CalcRaster
                    ' Only the raster index and Ordine are passed; no undo record is stored and no
                    ' highlight is drawn before the change.
                    ObjCalc.CambiaOrdineRaster(ImmSelezionata, Ordine)
                    '
                    ' redraw
                    RigeneraGrafica(False)
                    '
                End If
            End If
        End If

    End Sub
#End Region

#End Region


End Class

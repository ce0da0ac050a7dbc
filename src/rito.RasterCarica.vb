' Adds raster-image commands to the main form of the CAD application, all working on the raster
' list of the active document. The commands load an image file and place it from its world file,
' paste the clipboard image as a new raster or into an existing one, acquire an image from a
' device, copy a raster to the clipboard, and rescale a raster from a measured distance.
' Multi-click commands keep their step in CmdIS.VarCmdS, and each call advances or resets it. They
' show the next prompt in LblIstruz and offer a default answer in CmdIS.VarCmdOpDef, while picked
' points, indices and distances wait between calls in CmdExternalData. New rasters are appended
' with AddNewEntRaster, their bitmap is loaded from a copy in mStrTempFolder, and an undo record
' of type 12 is written. If loading fails, the appended entry is removed again with
' DeleteAllEntRasterAfterIndex.
Imports System.Drawing.Imaging

Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.var_global
Imports CubeOfficeAppCore.MsgLoaderImp
Imports CubeDoc
Imports CubeDoc.Types
Imports AppShared.StringUtils
Imports System.Math
Imports AppSharedCS
Imports AppSharedCS.NumFormat


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

#Region "wrapping Rito per command Handlers"

#End Region

#Region "WrapPippo4"

#End Region

#Region "WrapPippo4"
#End Region

#Region "wrapPropCad1"

#End Region

#Region "WrapPippo4"


#End Region

#Region "WrapRitoPippo4"
#End Region


#Region "CadNEW"

#End Region

#Region "CadNEW"


#End Region

#Region "CadNEW"


#End Region
#Region "CadNEW"

#End Region


#Region "WrapPippo4"

#End Region
#Region "WrapPippo4"

#End Region
#Region "WrapPippo4"

#End Region
#Region "WrapPippo4"

#End Region
#Region "WrapPippo4"

#End Region
#Region "WrapPippo4"

#End Region
#Region "WrapPippo4"

#End Region
#Region "WrapPippo4"

#End Region
#Region "WrapPippo4"

#End Region
#Region "WrapPippo4"

#End Region

#Region "WrapPippo4"


#End Region
#Region "WrapPippo4"


#End Region
#Region "WrapPippo4"



#End Region
#Region "WrapPippo4"
#End Region

#Region "TuttoSposta"

#End Region
#Region "TuttoSposta"
#End Region

#Region "TuttoSposta"
#End Region

#Region "TuttoSposta"


#End Region

#Region "WrapPippo4"

#End Region

#Region "CaratCad"
#End Region

#Region "CaratCad"


#End Region

#Region "CaratCad"


#End Region

#Region "testtesto"
#End Region

#Region "testtesto"
#End Region

#Region "testtesto"

#End Region

#Region "testtesto"

#End Region

#Region "CubeDoc_Layers"

#End Region

#Region "TestiCad"


#End Region

#Region "PloggaDesk"

#End Region

#Region "PloggaDesk"


#End Region

#Region "PloggaDesk"


#End Region

#Region "Raster_Cad"
#End Region


#Region "RasterCalBin"
#End Region

#Region "RasterCalBin"
#End Region


#Region "deskFolderSync"
#End Region

#Region "deskFolderSync"

#End Region

#Region "deskFolderSync"
#End Region

#Region "deskFolderSync"
#End Region

#Region "deskFolderSync"

#End Region

#Region "deskFolderSync"

#End Region


#Region "DeskTop"

#End Region

#Region "DeskTop"

#End Region

#Region "DeskTop"

#End Region

#Region "DeskTop"

#End Region

#Region "DeskTop"

#End Region

#Region "DeskTop"

#End Region


#Region "DeskTop"

#End Region

#Region "Cu3Param"
#End Region

#Region "iPadBT"
#End Region

#Region "iPadBT"

#End Region

#Region "iPadBT"

#End Region

#Region "RastagResponse"

#End Region

#Region "RDTAPE"

#End Region

#Region "RDTAPE"

#End Region

#Region "RDTAPE"

#End Region

#Region "RasterGeoTiff"


#End Region

#Region "NightMode"

#End Region

#Region "NightMode"

#End Region

#Region "NightMode"

#End Region

#Region "BlockDraw"
#End Region

#Region "BlockDraw"

#End Region

#Region "BlockDraw"

#End Region

#Region "BlockDraw"

#End Region

#Region "BlockDraw"

#End Region

#Region "BlockDraw"

#End Region

#Region "BlockDraw"

#End Region

#Region "BlockDraw"


#End Region


#Region "TUTTOROTA"
#End Region

#Region "Layers"
#End Region


#Region "TeamPathRecover"
#End Region

#Region "TeamPathRecover"

#End Region

#Region "PLOGGA_CUBE"

#End Region

#Region "PLOGGA_CUBE"

#End Region

#Region "Export_excel_misure"

#End Region

#Region "Export_excel_misure"

#End Region

#Region "Export_excel_misure"

#End Region

#Region "Export_excel_misure"

#End Region


#Region "Export_excel_misure"
#End Region

#Region "Export_excel_misure"

#End Region

#Region "Export_excel_misure"

#End Region

#Region "Export_excel_misure"


#End Region

#Region "Standard_Tempeste"
#End Region

#Region "Standard_Tempeste"

#End Region

#Region "Standard_Tempeste"

#End Region

#Region "Standard_Tempeste"

#End Region

#Region "Standard_Tempeste"

#End Region

#Region "CommandFreePC"

#End Region

#Region "CommandFreePC"

#End Region

#Region "CommandFreePC"

#End Region

#Region "CommandFreePC"

#End Region

#Region "CommandFreePC"

#End Region

#Region "CommandFreePC"

#End Region


#Region "CommandFreePC"

#End Region

#Region "CommandFreePC"


#End Region


#Region "Cad_Zoom"
#End Region

#Region "Cad_Zoom"
#End Region

#Region "Cad_Zoom"

#End Region

#Region "Cad_Pan"

#End Region

#Region "Cad_Pan"

#End Region

#Region "Cad_Pan"

#End Region

#Region "Cad_Pan"


#End Region

#Region "GestDocCAD"
#End Region

#Region "GestDocCAD"

#End Region

#Region "GestDocCAD"

#End Region

#Region "Cu_zoom"
#End Region

#Region "Cu_zoom"


#End Region

#Region "PrintingCu3"

#End Region

#Region "PrintingCu3"


#End Region

#Region "WrapPippo4"

#End Region


#Region "menucad02"

#End Region


#Region "menucad02"

#End Region

#Region "Cu3DPrintCommand"

#End Region

#Region "BordaggioSistema"
#End Region

#Region "VerificaAdempimenti"
#End Region

#Region "VerificaAdempimenti"

#End Region


#Region "Comandi_2tei"
#End Region

#Region "Comandi_2tei"

#End Region

#Region "RuotaGlobale"
#End Region

#Region "RuotaGlobale"

#End Region


#Region "MenuTools"
#End Region

#Region "MenuTools"
#End Region

#Region "MenuTools"
#End Region

#Region "MenuTools"
#End Region

#Region "MenuTools"
#End Region

#Region "MenuTools"
#End Region

#Region "MenuTools"
#End Region

#Region "MenuTools"
#End Region

#Region "MenuTools"

#End Region

#Region "menucad01"
#End Region

#Region "menucad01"
#End Region


#Region "menucad01"

#End Region

#Region "TabCommands"
#End Region


#Region "RasterCadSpec"
    ''' <summary>
    ''' Loads an image chosen in a file dialog as a new raster, then sets its scale and origin from
    ''' a world file read line by line. If no world file with the matching extension exists, it
    ''' first writes a default one.
    ''' </summary>
    Friend Sub RasterCarica(ByVal StriCmd As String)
        Dim VarIntWindow As AppWindowIDs.ActiveWindowEnum
        ' The active window id is read up front because every undo record written below stores it
        ' right after the record type.
        VarIntWindow = getActiveWindow()
        Dim doc_acad As CubeDoc.CubeDocument = getActiveDocument()

        CType(doc_acad, CubeDoc.CubeBaseDocument).GetLayers()

        Dim obj As CubeDoc.CubeEntRaster
        obj = CType(doc_acad, CubeDoc.CubeBaseDocument).GetEntRaster()
        Dim tempRaster As Types.RasterImage
        Dim Punto1 As CubeDoc.Types.co3d, StrTFW As String
        Dim StrSfondo As String, StrNewSfondo As String

        Dim Rasterindex As Short
        Dim SystemRef As Short, ParoleS As Short
        ' These receive values parsed from the world file. NegativeScaleY stays False unless the
        ' fourth value is negative, and that changes how the Y origin is placed at the end.
        Dim FattScalaX As Single, FattScalaY As Single, PCOord As CubeDoc.Types.co2d, NegativeScaleY As Boolean

        StrTFW = ""
        StrNewSfondo = ""


        Dim OfD1 As New OpenFileDialog

        OfD1.FileName = ""
        ' The first filter entry covers all supported extensions together, and each later entry
        ' covers one format.
        OfD1.Filter = GetMsg(1702) & "|*.bmp;*.gif;*.exif;*.jpg;*.png;*.tif;*.tiff|" & GetMsg(1404) & " (*.bmp)|*.bmp|" & GetMsg(1405) & " (*.gif)|*.gif|" & GetMsg(1406) & " (*.exif)|*.exif|" & GetMsg(1407) & " (*.jpg)|*.jpg|" & GetMsg(1408) & " (*.png)|*.png|" & GetMsg(1409) & " (*.tif)|*.tif"
        OfD1.FilterIndex = 0

        If OfD1.ShowDialog() = DialogResult.OK Then
            StrSfondo = OfD1.FileName
            ' The rest of the command runs only if the chosen path exists, so a cancelled or
            ' invalid choice leaves the document untouched.
            If System.IO.File.Exists(StrSfondo) Then

                Try
                    ' TIFF files are first passed to GeoTiff. The world-file step below still runs
                    ' for them afterwards and can overwrite the raster's scale and origin.
                    If IO.Path.GetExtension(StrSfondo.ToLower()) = ".tif" Or IO.Path.GetExtension(StrSfondo.ToLower()) = ".tiff" Then
                        Me.GeoTiff(StrSfondo)
                    End If

                    Windows.Forms.Cursor.Current = Cursors.WaitCursor

                    ' The new raster is appended at the end of the list, so its 1-based index
                    ' equals the count right after the append; that index goes into the undo
                    ' record and is used to look the raster up again later.
                    tempRaster = obj.AddNewEntRaster()
                    Rasterindex = obj.GetCount()

                    ' The temp copy is named temp folder + length of the full source path + file
                    ' name. For example, "C:\img\a.png" (12 characters) becomes mStrTempFolder &
                    ' "12a.png". Same-named files from folders with different path lengths
                    ' therefore get separate copies, and overwrite True replaces an earlier copy
                    ' with the same name.
                    StrNewSfondo = mStrTempFolder & StrSfondo.Length.ToString.Trim & System.IO.Path.GetFileName(StrSfondo)
                    System.IO.File.Copy(StrSfondo, StrNewSfondo, True)

                    ' The bitmap is opened from the temp copy, so GDI+ keeps that copy open
                    ' instead of the user's file. FileRaster still records the user's original
                    ' path.
                    tempRaster.Bmp = New Bitmap(StrNewSfondo, True)
                    tempRaster.FileRaster = StrSfondo

                    ' Scale 1 and the origin set here are only provisional: the world-file step
                    ' below replaces them when at least six lines are read.
                    tempRaster.FattScalaX = 1
                    tempRaster.FattScalaY = 1


                    tempRaster.Origine.x = Punto1.x
                    tempRaster.Origine.y = Punto1.y

                    'Parametri DRAW PLUS!
                    tempRaster.PaletteByLayer = False
                    tempRaster.TraspON = False
                    tempRaster.TraspColor = Color.White

                    ' Undo record type 12 holds the window id and the raster index, both as Int16.
                    ' The same layout is written by every command in this file that adds a raster.
                    ReindirFileUndo()
                    MemUndo.Write(Convert.ToInt16(12)) 'tipo 12= piazzamento raster
                    MemUndo.Write(CShort(VarIntWindow))
                    MemUndo.Write(Rasterindex)
                    MemUndo.Close()
                    Windows.Forms.Cursor.Current = Cursors.Default

                Catch ex As Exception
                    ' On failure the last entry is removed by deleting everything after index-1.
                    ' If the exception came before Rasterindex was assigned, its value is still 0,
                    ' so -1 is passed.
                    MessageBox.Show(GetMsg(1597) & " " + ex.Message, GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Rasterindex = Rasterindex - 1
                    obj.DeleteAllEntRasterAfterIndex(Rasterindex)

                    OfD1.Dispose()
                    Windows.Forms.Cursor.Current = Cursors.Default
                    Exit Sub
                End Try

                OfD1.Dispose()

                StrTFW = ""

                ' The world-file name comes from the image extension: tif/tiff→tfw, bmp→bpw,
                ' jpg→jgw, gif→gfw, png→pgw, exif→exw. For example, "Map.TIFF" loses its last four
                ' characters and becomes "Map.tfw". The comparisons are lowercase, but the base
                ' name keeps its original case. Other extensions, such as .jpeg, leave StrTFW
                ' empty.
                If IO.Path.GetExtension(StrSfondo.ToLower()) = ".tif" Then
                    StrTFW = StrSfondo.Substring(0, StrSfondo.Length - 3) & "tfw"
                End If
                If IO.Path.GetExtension(StrSfondo.ToLower()) = ".tiff" Then
                    StrTFW = StrSfondo.Substring(0, StrSfondo.Length - 4) & "tfw"
                End If
                If IO.Path.GetExtension(StrSfondo.ToLower()) = ".bmp" Then
                    StrTFW = StrSfondo.Substring(0, StrSfondo.Length - 3) & "bpw"
                End If
                If IO.Path.GetExtension(StrSfondo.ToLower()) = ".jpg" Then
                    StrTFW = StrSfondo.Substring(0, StrSfondo.Length - 3) & "jgw"
                End If
                If IO.Path.GetExtension(StrSfondo.ToLower()) = ".gif" Then
                    StrTFW = StrSfondo.Substring(0, StrSfondo.Length - 3) & "gfw"
                End If
                If IO.Path.GetExtension(StrSfondo.ToLower()) = ".png" Then
                    StrTFW = StrSfondo.Substring(0, StrSfondo.Length - 3) & "pgw"
                End If
                If IO.Path.GetExtension(StrSfondo.ToLower()) = ".exif" Then
                    StrTFW = StrSfondo.Substring(0, StrSfondo.Length - 4) & "exw"
                End If

                ' If the matching world file is missing, a default ".tfw" is written beside the
                ' image whatever its format, so "photo.jpg" without "photo.jgw" gets "photo.tfw".
                ' An existing file with that name is overwritten. The six values mean pixel size
                ' 1, no rotation, Y pixel size -1 and origin 0,0.
                If Not (StrTFW <> "" And System.IO.File.Exists(StrTFW)) Then
                    StrTFW = IO.Path.ChangeExtension(StrSfondo, "tfw")

                    Dim sw1 As IO.StreamWriter = Nothing
                    Try
                        sw1 = New IO.StreamWriter(StrTFW, False)
                        sw1.WriteLine("1")
                        sw1.WriteLine("0")
                        sw1.WriteLine("0")
                        sw1.WriteLine("-1")
                        sw1.WriteLine("0")
                        sw1.WriteLine("0")
                        sw1.Close()
                    Catch ex As Exception
                        ' If the default world file cannot be written, the command stops after a
                        ' warning. The raster added above stays in the document with scale 1 at
                        ' the provisional origin, and the undo record is already written.
                        If sw1 IsNot Nothing Then sw1.Dispose()
                        MessageBox.Show(GetMsg(1705) & vbCrLf & ex.Message, GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End Try
                    sw1.Dispose()
                End If

                Using sr1 As New IO.StreamReader(StrTFW, System.Text.Encoding.Default)
                    Dim FFStr2 As String
                    ParoleS = 0

                    Do Until sr1.EndOfStream
                        ParoleS = ParoleS + 1
                        FFStr2 = sr1.ReadLine
                        If FFStr2.IndexOf(vbLf) >= 0 Then
                            SystemRef = estrai(vbLf, FFStr2)
                            If SystemRef >= 6 Then
                                'Estrai restituisce array StrEstr()

                                FattScalaX = Val(StrEstr(0).Replace(",", "."))

                                FattScalaY = Math.Abs(Val(StrEstr(3).Replace(",", ".")))
                                If Val(StrEstr(3).Replace(",", ".")) < 0 Then NegativeScaleY = True
                                PCOord.x = Val(StrEstr(4).Replace(",", "."))
                                PCOord.y = Val(StrEstr(5).Replace(",", "."))
                                ParoleS = 6
                                Exit Do
                            Else
                                ParoleS = SystemRef
                            End If

                        End If
                        If ParoleS = 1 Then
                            ' Commas are replaced by dots because Val accepts only a dot as
                            ' decimal separator and stops at the first character it cannot read.
                            ' For example, "0,25" becomes "0.25" and gives 0.25, while "0,25"
                            ' unchanged would give 0.
                            FattScalaX = Val(FFStr2.Replace(",", "."))
                        End If
                        ' A negative fourth value, the usual case for north-up images, is kept as
                        ' a flag, and the stored scale is its absolute value.
                        If ParoleS = 4 Then
                            If Val(FFStr2.Replace(",", ".")) < 0 Then NegativeScaleY = True
                            FattScalaY = Math.Abs(Val(FFStr2.Replace(",", ".")))
                        End If
                        If ParoleS = 5 Then
                            PCOord.x = Val(FFStr2.Replace(",", "."))
                        End If
                        If ParoleS = 6 Then
                            PCOord.y = Val(FFStr2.Replace(",", "."))
                        End If

                    Loop

                    sr1.Close()


                End Using

                ' With fewer than six lines only a warning is shown. The raster is not removed and
                ' keeps scale 1 at the provisional origin.
                If ParoleS < 6 Then
                    MessageBox.Show(GetMsg(1705), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Else

                    'o aggiungi o leggi il raster corrente per aggiornare i dati
                    tempRaster = obj.EntRasterByIndex(Rasterindex)
                    ' The raster is fetched again by the index saved at insertion, then gets the
                    ' world-file scale and origin.
                    tempRaster.FattScalaX = FattScalaX
                    tempRaster.FattScalaY = FattScalaY
                    tempRaster.Origine.x = PCOord.x
                    ' With a negative Y scale, the world-file point is treated as the top edge, so
                    ' the origin is moved down by the image height in world units. For example,
                    ' reference Y 1000, height 500 px and scale 0.5 give origin Y 750. With the
                    ' default world file, a 400 px image gets origin Y -400.
                    If NegativeScaleY Then
                        tempRaster.Origine.y = PCOord.y - tempRaster.Bmp.Height * tempRaster.FattScalaY
                    Else
                        tempRaster.Origine.y = PCOord.y
                    End If


                    InviaComando(GetMsg(1088), True)
                    AggiornaAutoGestioneProgetto()

                End If

            End If

        End If


    End Sub

#End Region


#Region "CadNEW"
#End Region
#Region "RasterCadSpec"

#End Region


#Region "RasterCadSpec"
    ''' <summary>
    ''' Pastes the clipboard image as a raster. In step 1 it either saves the image to a user-chosen
    ''' file and adds it as a new raster at the clicked point, or switches to step 2. In step 2 the
    ''' clipboard image replaces the bitmap of the raster under the next click.
    ''' </summary>
    Friend Sub RasterIncollaAppunti(ByVal StriCmd As String)
        Dim VarIntWindow As AppWindowIDs.ActiveWindowEnum
        VarIntWindow = getActiveWindow()
        Dim doc_acad As CubeDoc.CubeDocument = getActiveDocument()

        Dim obj As CubeDoc.CubeEntRaster

        obj = CType(doc_acad, CubeDoc.CubeBaseDocument).GetEntRaster()

        Dim tempRaster As Types.RasterImage

        Dim Punto1 As CubeDoc.Types.co3d, Layer As Short, StrSfondo As String
        Dim Rasterindex As Short, StrFormato As Integer, StrFormato2 As Integer, StrNewSfondo As String
        Dim SalvaImm As Bitmap = Nothing

        ' Without a clipboard image the command stops at once and stays in step 1.
        If CmdIS.VarCmdS = 1 Then
            '### Copia Raster

            If Not Clipboard.ContainsImage() Then
                MessageBox.Show(GetMsg(1710), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If


            If obj.GetCount > 0 Then
                ' The replace-or-insert question is asked only when rasters already exist.
                ' Answering Yes moves to step 2 and returns, so the next click picks the raster to
                ' replace; answering No goes on to insert a new raster.
                If MessageBox.Show(GetMsg(1711), GetMsg(1712), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    LblIstruz.Text = GetMsg(1713)
                    CmdIS.VarCmdS = 2
                    CmdIS.VarCmdOpDef = ""
                    Exit Sub
                End If
            End If

            ' Nothing happens unless EstraiCoordinate returns True for StriCmd; in that case the
            ' command stays in step 1.
            If EstraiCoordinate(StriCmd, Punto1, Layer) Then

                CmdExternalData.P1Click = Punto1
                mCAD2DWindow.DisegnaCrocetta(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, mCAD2DWindow.GBuffers.BufferGraphicPianta)

                MessageBox.Show(GetMsg(1714), GetMsg(1715), MessageBoxButtons.OK, MessageBoxIcon.Information)

                StrFormato = 0
                StrSfondo = ""

                Dim OfD1 As New SaveFileDialog

                OfD1.FileName = ""

                ' This save dialog lists six formats and no combined entry. After the dialog,
                ' FilterIndex is 1-based and selects both the extension forced onto the name and
                ' the encoder used below.
                OfD1.Filter = GetMsg(1404) & " (*.bmp)|*.bmp|" & GetMsg(1405) & " (*.gif)|*.gif|" & GetMsg(1406) & " (*.exif)|*.exif|" & GetMsg(1407) & " (*.jpg)|*.jpg|" & GetMsg(1408) & " (*.png)|*.png|" & GetMsg(1409) & " (*.tif)|*.tif"
                OfD1.FilterIndex = 0

                If OfD1.ShowDialog() = DialogResult.OK Then
                    StrSfondo = OfD1.FileName


                    '###############################################
                    '#########
                    '######### Selezione folder e URL sorgente raster
                    StrFormato = OfD1.FilterIndex
                    StrFormato2 = StrFormato

                    ' The forced extension overrides whatever the user typed. For example,
                    ' "scan.png" saved with filter 4 becomes "scan.jpg".
                    If StrFormato2 = 1 Then
                        StrSfondo = IO.Path.ChangeExtension(StrSfondo, "bmp")
                    End If
                    If StrFormato2 = 2 Then
                        StrSfondo = IO.Path.ChangeExtension(StrSfondo, "gif")
                    End If
                    If StrFormato2 = 3 Then
                        StrSfondo = IO.Path.ChangeExtension(StrSfondo, "exif")
                    End If
                    If StrFormato2 = 4 Then
                        StrSfondo = IO.Path.ChangeExtension(StrSfondo, "jpg")
                    End If
                    If StrFormato2 = 5 Then
                        StrSfondo = IO.Path.ChangeExtension(StrSfondo, "png")
                    End If
                    If StrFormato2 = 6 Then
                        StrSfondo = IO.Path.ChangeExtension(StrSfondo, "tif")
                    End If

                    Windows.Forms.Cursor.Current = Cursors.WaitCursor

                    tempRaster = obj.AddNewEntRaster()
                    ' The new entry is the last one, so its index is GetCount() (rasters count from 1).
                    Rasterindex = obj.GetCount()

                    '###########################################
                    '#########
                    '#########      Salva dati per undo


                    'Creo una copia dell'immagine per poterla eliminare dagli appunti!
                    Try

                        ' A new Bitmap is built from the clipboard image, so the saved file does
                        ' not depend on the clipboard contents afterwards.
                        SalvaImm = New Bitmap(Clipboard.GetImage)

                        Select Case StrFormato2
                            Case 1
                                SalvaImm.Save(StrSfondo, ImageFormat.Bmp)
                            Case 2
                                SalvaImm.Save(StrSfondo, ImageFormat.Gif)
                            Case 3
                                ' Filter 3 (.exif) is saved with the JPEG encoder, the same as
                                ' filter 4.
                                SalvaImm.Save(StrSfondo, ImageFormat.Jpeg)
                            Case 4
                                SalvaImm.Save(StrSfondo, ImageFormat.Jpeg)
                            Case 5
                                SalvaImm.Save(StrSfondo, ImageFormat.Png)
                            Case 6
                                SalvaImm.Save(StrSfondo, ImageFormat.Tiff)
                        End Select


                        ' The saved file gets the same temp-copy naming as in RasterCarica, and
                        ' the raster bitmap is loaded from that copy.
                        StrNewSfondo = mStrTempFolder & StrSfondo.Length.ToString.Trim & System.IO.Path.GetFileName(StrSfondo)


                        System.IO.File.Copy(StrSfondo, StrNewSfondo, True)

                        tempRaster.Bmp = New Bitmap(StrNewSfondo, True)

                        tempRaster.FileRaster = StrSfondo


                        tempRaster.FattScalaX = 1
                        tempRaster.FattScalaY = 1

                        ' No world file is read here: the pasted raster keeps scale 1, with its
                        ' origin at the clicked point.
                        tempRaster.Origine.x = Punto1.x
                        tempRaster.Origine.y = Punto1.y


                        'Parametri DRAW PLUS!

                        tempRaster.PaletteByLayer = False
                        tempRaster.TraspON = False
                        tempRaster.TraspColor = Color.White



                        ' The new raster gets the same type 12 undo record as a loaded one.
                        ReindirFileUndo()

                        MemUndo.Write(Convert.ToInt16(12)) 'tipo 12= piazzamento raster
                        MemUndo.Write(CShort(VarIntWindow))  '##Num windows
                        MemUndo.Write(Rasterindex)

                        MemUndo.Close()

                        ' Both images and the dialog are disposed on this success path. The catch
                        ' block below also disposes SalvaImm if it was created.
                        SalvaImm.Dispose()

                        OfD1.Dispose()


                        AggiornaAutoGestioneProgetto()
                        RigeneraGrafica(False)

                        Windows.Forms.Cursor.Current = Cursors.Default

                    Catch ex As Exception
                        MessageBox.Show(GetMsg(1716) & vbCrLf & ex.Message, GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        If SalvaImm IsNot Nothing Then SalvaImm.Dispose()
                        ' As in RasterCarica, the appended entry is dropped by deleting everything
                        ' after index-1. The image file may already have been saved at StrSfondo
                        ' by this point.
                        Rasterindex = Rasterindex - 1
                        obj.DeleteAllEntRasterAfterIndex(Rasterindex)

                        OfD1.Dispose()

                        Windows.Forms.Cursor.Current = Cursors.Default
                        Exit Sub
                    End Try


                End If

            End If

        ElseIf CmdIS.VarCmdS = 2 Then


            ' Step 2 needs both a valid point and a clipboard image. If either is missing, the
            ' command stays in step 2.
            If EstraiCoordinate(StriCmd, Punto1, Layer) Then
                If Not Clipboard.ContainsImage() Then
                    MessageBox.Show(GetMsg(1710), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                ''''################################
                ''''############
                ''''########### Si vede se il click è selettivo su immagine
                Dim RastX As Single = mCAD2DWindow.R2S2D.RealToScreenX(Punto1.x)
                Dim RastY As Single = mCAD2DWindow.R2S2D.RealToScreenY(Punto1.y)

                Rasterindex = mCAD2DWindow.IndiceImmagine(RastX, RastY)
                If (Rasterindex <> -1) Then    ' "coordinate corrette" 

                    mCAD2DWindow.EvidenziaRaster(Rasterindex, mCAD2DWindow.GBuffers.BufferGraphicPianta)

                    tempRaster = obj.EntRasterByIndex(Rasterindex)

                    '###########################################
                    '#########
                    '#########      Salva dati per undo

                    Windows.Forms.Cursor.Current = Cursors.WaitCursor

                    ReindirFileUndo()

                    ' Undo record type 49 stores window id, raster index, origin X and Y, scale X
                    ' and Y, layer, palette flag, transparency flag, colour as ARGB and file path,
                    ' and SalvaRasterUndo adds its own data before Close. This write order is the
                    ' layout of the record.
                    MemUndo.Write(Convert.ToInt16(49))
                    MemUndo.Write(CShort(VarIntWindow))  '##Num windows
                    CmdExternalData.LocalVarInteger(0) = Rasterindex
                    MemUndo.Write(CmdExternalData.LocalVarInteger(0))
                    MemUndo.Write(tempRaster.Origine.x)
                    MemUndo.Write(tempRaster.Origine.y)
                    MemUndo.Write(tempRaster.FattScalaX)
                    MemUndo.Write(tempRaster.FattScalaY)
                    MemUndo.Write(tempRaster.Layer)
                    MemUndo.Write(tempRaster.PaletteByLayer)
                    MemUndo.Write(tempRaster.TraspON)
                    MemUndo.Write(tempRaster.TraspColor.ToArgb)
                    MemUndo.Write(tempRaster.FileRaster)
                    SalvaRasterUndo()
                    MemUndo.Close()


                    '###########################################################
                    '########## Dispose vecchia immagine e carica nuova!!

                    tempRaster.Bmp.Dispose()


                    'Creo una copia dell'immagine per poterla eliminare dagli appunti!
                    tempRaster.Bmp = New Bitmap(Clipboard.GetImage)


                    AggiornaAutoGestioneProgetto()

                    'MODIFICHE DI CONTORNO AGLI OGGETTI RASTER
                    RigeneraGrafica(False)

                    Windows.Forms.Cursor.Current = Cursors.Default

                    LblIstruz.Text = GetMsg(1260)

                    ' After a successful replacement the command returns to step 1, so the next
                    ' call starts a new paste.
                    CmdIS.VarCmdS = 1
                    CmdIS.VarCmdOpDef = ""
                End If

            End If

        End If


    End Sub


#End Region


#Region "SCANCAD"
#End Region

#Region "SCANCAD"
#End Region

#Region "CadNEW"

#End Region

#Region "SCANCAD"
#End Region

#Region "RasterCopiaAppunti"


#End Region


#Region "RasterCadSpec"
#End Region

#Region "RasterCadSpec"



    ''' <summary>
    ''' Acquires an image through WIAImgAcquire after the user clicks an insertion point, then adds
    ''' it as a new raster at that point, using the same temp-copy and undo steps as the other
    ''' insert commands.
    ''' </summary>
    Friend Sub RasterScan(ByVal StriCmd As String)
        Dim VarIntWindow As AppWindowIDs.ActiveWindowEnum
        VarIntWindow = getActiveWindow()
        Dim doc_acad As CubeDoc.CubeDocument = getActiveDocument()

        Dim obj As CubeDoc.CubeEntRaster
        obj = CType(doc_acad, CubeDoc.CubeBaseDocument).GetEntRaster()
        Dim Punto1 As CubeDoc.Types.co3d, Layer As Short
        Dim StrSfondo As String, StrNewSfondo As String

        Dim Rasterindex As Short
        Dim CalcRaster As New CalcRaster

        StrSfondo = ""
        StrNewSfondo = ""

        If CmdIS.VarCmdS = 1 Then

            If EstraiCoordinate(StriCmd, Punto1, Layer) Then

                CmdExternalData.P1Click = Punto1
                mCAD2DWindow.DisegnaCrocetta(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, mCAD2DWindow.GBuffers.BufferGraphicPianta)

                LblIstruz.Text = GetMsg(1717)

                ' ImmagineDaPeriferica fills StrSfondo with the acquired file's path. If it
                ' returns False, only the cursor and prompt are restored and no raster is added.
                If WIAImgAcquire.ImmagineDaPeriferica(StrSfondo) Then
                    If System.IO.File.Exists(StrSfondo) Then

                        Try

                            Windows.Forms.Cursor.Current = Cursors.WaitCursor

                            Dim tempRaster As Types.RasterImage

                            tempRaster = obj.AddNewEntRaster()

                            ' As in the other insert commands, the 1-based index of the appended
                            ' raster is the count after the append.
                            Rasterindex = obj.GetCount()


                            StrNewSfondo = mStrTempFolder & StrSfondo.Length.ToString.Trim & System.IO.Path.GetFileName(StrSfondo)

                            System.IO.File.Copy(StrSfondo, StrNewSfondo, True)

                            ' The bitmap comes from the temp copy, while FileRaster keeps the path
                            ' produced by the acquisition.
                            tempRaster.Bmp = New Bitmap(StrNewSfondo, True)

                            tempRaster.FileRaster = StrSfondo

                            tempRaster.FattScalaX = 1
                            tempRaster.FattScalaY = 1
                            tempRaster.Origine.x = Punto1.x
                            tempRaster.Origine.y = Punto1.y


                            tempRaster.PaletteByLayer = False
                            tempRaster.TraspON = False
                            tempRaster.TraspColor = Color.White

                            ' The type 12 undo record has the same layout as when a file is loaded
                            ' or pasted.
                            ReindirFileUndo()
                            MemUndo.Write(Convert.ToInt16(12)) 'tipo 12= piazzamento raster
                            MemUndo.Write(CShort(VarIntWindow))  '##Num windows
                            MemUndo.Write(Rasterindex)
                            MemUndo.Close()


                            Windows.Forms.Cursor.Current = Cursors.Default

                        Catch ex As Exception
                            MessageBox.Show(GetMsg(1597) + vbCrLf + ex.Message, GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Rasterindex = Rasterindex - 1
                            obj.DeleteAllEntRasterAfterIndex(Rasterindex)

                            Windows.Forms.Cursor.Current = Cursors.Default
                            LblIstruz.Text = GetMsg(1260)
                            Exit Sub
                        End Try

                        ' The redraw and the prompt reset come after the Try block, so they run
                        ' only when the raster was added without an exception.
                        RigeneraGrafica(False)


                        AggiornaAutoGestioneProgetto()
                        LblIstruz.Text = GetMsg(1260)

                    Else
                        ' If the returned path does not exist, an error is shown and no raster is
                        ' added.
                        MessageBox.Show(GetMsg(1707), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Windows.Forms.Cursor.Current = Cursors.Default
                        Windows.Forms.Cursor.Show()
                        LblIstruz.Text = GetMsg(1260)
                    End If



                Else

                    Windows.Forms.Cursor.Current = Cursors.Default
                    Windows.Forms.Cursor.Show()
                    LblIstruz.Text = GetMsg(1260)

                End If

            End If

        End If

    End Sub

#End Region


#Region "RasterCadSpec"

#End Region

#Region "RasterCadSpec"

    ''' <summary>
    ''' Puts the bitmap of the raster under the clicked point on the clipboard. The step stays 1, so
    ''' each later click copies again.
    ''' </summary>
    Friend Sub RasterCopiaAppunti(ByVal StriCmd As String)


        Dim obj As CubeDoc.CubeEntRaster
        obj = getActiveDocument().GetEntRaster

        Dim Punto1 As CubeDoc.Types.co3d, Layer As Short

        If CmdIS.VarCmdS = 1 Then
            '### Copia Raster

            If EstraiCoordinate(StriCmd, Punto1, Layer) Then
                ''''################################
                ''''############
                ''''########### Si vede se il click è selettivo su immagine
                Dim RastX As Single = mCAD2DWindow.R2S2D.RealToScreenX(Punto1.x)
                Dim RastY As Single = mCAD2DWindow.R2S2D.RealToScreenY(Punto1.y)

                Dim Rasterindex As Short
                Rasterindex = mCAD2DWindow.IndiceImmagine(RastX, RastY)
                ' -1 from IndiceImmagine means no raster is under the click, and then the
                ' clipboard is left untouched.
                If (Rasterindex <> -1) Then    ' "coordinate corrette" 

                    mCAD2DWindow.EvidenziaRaster(Rasterindex, mCAD2DWindow.GBuffers.BufferGraphicPianta)

                    ' The clipboard is cleared before the raster's own bitmap object is passed to
                    ' SetImage.
                    Clipboard.Clear()
                    Clipboard.SetImage(obj.EntRasterByIndex(Rasterindex).Bmp)

                    MessageBox.Show(GetMsg(1718), GetMsg(1719), MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

            End If

        End If

    End Sub


#End Region

#Region "RewriteRastercad"

    ''' <summary>
    ''' Rescales a raster in four steps: pick the raster, click two points, then type their real
    ''' distance. Both scale factors are multiplied by typed distance / measured distance, so the
    ''' aspect ratio is kept. For example, 200 units measured with 50 typed gives a factor of 0.25,
    ''' and scale 1 becomes 0.25.
    ''' </summary>
    Friend Sub RasterScalaDist(ByVal StriCmd As String)
        Dim obj As CubeDoc.CubeEntRaster
        obj = getActiveDocument().GetEntRaster

        Dim Punto1 As CubeDoc.Types.co3d, Layer As Short
        Dim Rasterindex As Short

        ''''ASpetta click +ESEGUI + conferma testo dimensioni
        If CmdIS.VarCmdS = 1 Then

            If EstraiCoordinate(StriCmd, Punto1, Layer) Then
                Dim RastX As Single = mCAD2DWindow.R2S2D.RealToScreenX(Punto1.x)
                Dim RastY As Single = mCAD2DWindow.R2S2D.RealToScreenY(Punto1.y)

                Rasterindex = mCAD2DWindow.IndiceImmagine(RastX, RastY)
                ''''################################
                ''''############
                ''''########### Si vede se il click è selettivo su immagine

                '########
                '########
                If (Rasterindex <> -1) Then    ' "coordinate corrette" 
                    ' The picked index is kept in LocalVarInteger(0) because steps 2 to 4 run in
                    ' later calls. If the click hits no raster, the command stays in step 1.
                    CmdExternalData.LocalVarInteger(0) = Rasterindex

                    mCAD2DWindow.EvidenziaRaster(Rasterindex, mCAD2DWindow.GBuffers.BufferGraphicPianta)


                    LblIstruz.Text = GetMsg(435)

                    CmdIS.VarCmdS = 2
                    CmdIS.VarCmdOpDef = ""

                End If


            End If
            '############################################################
            '############################ secondo click
        ElseIf CmdIS.VarCmdS = 2 Then

            If EstraiCoordinate(StriCmd, Punto1, Layer) Then
                ' The first reference point is stored in P1Click for the distance computed in step
                ' 3.
                CmdExternalData.P1Click = Punto1
                mCAD2DWindow.DisegnaCrocetta(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, mCAD2DWindow.GBuffers.BufferGraphicPianta)


                LblIstruz.Text = GetMsg(834)
                CmdIS.VarCmdS = 3
                CmdIS.VarCmdOpDef = ""

            End If

        ElseIf CmdIS.VarCmdS = 3 Then

            If EstraiCoordinate(StriCmd, Punto1, Layer) Then
                CmdExternalData.P2Click = Punto1
                mCAD2DWindow.DisegnaCrocetta(CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, mCAD2DWindow.GBuffers.BufferGraphicPianta)

                ' The measured distance is kept in LocalVarDouble(0). If both clicks fall on the
                ' same point it is 0, and the command returns while still in step 3, so another
                ' second point can be clicked. This also rules out a division by zero in step 4.
                CmdExternalData.LocalVarDouble(0) = Math.Sqrt((Math.Pow((CmdExternalData.P2Click.x - CmdExternalData.P1Click.x), 2)) + (Math.Pow((CmdExternalData.P2Click.y - CmdExternalData.P1Click.y), 2)))
                If CmdExternalData.LocalVarDouble(0) = 0 Then
                    Exit Sub
                End If
                ' The prompt shows the measured distance, which is also offered as the default
                ' answer. Accepting the default gives a ratio of 1, and the scale stays the same.
                LblIstruz.Text = GetMsg(1720) & " " & MyOutFormat(CmdExternalData.LocalVarDouble(0), var_global.dec_mis, 0) & ", " & GetMsg(1721) & " {" & MyOutFormat(CmdExternalData.LocalVarDouble(0), var_global.dec_mis, 0) & "}"
                CmdIS.VarCmdS = 4
                CmdIS.VarCmdOpDef = MyOutFormat(CmdExternalData.LocalVarDouble(0), var_global.dec_mis, 0)

            End If

        ElseIf CmdIS.VarCmdS = 4 Then

            '#####################################################################
            '############## evento finale
            '############## 



            Dim Density As Double


            ' The typed value arrives in Density through the fourth argument, and the return value
            ' is not checked. A zero or negative value is rejected, and the command stays in step
            ' 4 so a new value can be entered.
            EstraiCoordinate(StriCmd, Punto1, Layer, Density)
            If Density <= 0 Then
                MessageBox.Show(GetMsg(1722), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If


            ' Undo data for the picked raster is stored with code 13 before its scale is changed.
            MemorizzaDatiUndoRaster(CmdExternalData.LocalVarInteger(0), False, 13)

            Dim tempRaster2 As Types.RasterImage

            tempRaster2 = obj.EntRasterByIndex(CmdExternalData.LocalVarInteger(0))


            ' The ratio is computed in Double and converted back to Single, because the stored
            ' scale factors are Single.
            tempRaster2.FattScalaX = CSng(tempRaster2.FattScalaX * Density / CmdExternalData.LocalVarDouble(0))
            tempRaster2.FattScalaY = CSng(tempRaster2.FattScalaY * Density / CmdExternalData.LocalVarDouble(0))

            AggiornaAutoGestioneProgetto()

            'MODIFICHE DI CONTORNO AGLI OGGETTI RASTER
            RigeneraGrafica(False)

            LblIstruz.Text = GetMsg(1261)
            ' After rescaling, the command returns to step 1, ready to pick another raster.
            CmdIS.VarCmdS = 1
            CmdIS.VarCmdOpDef = ""

        End If


    End Sub

#End Region

#Region "RasterCadSpec"

#End Region

#Region "RasterCadSpec"
#End Region

End Class

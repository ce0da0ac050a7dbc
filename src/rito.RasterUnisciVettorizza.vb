' Implements the raster commands on the drawing form: mirroring an image, merging two images, and
' turning a 1-bit image into vector entities. Each command takes a picked point, converts it to
' screen coordinates and hit-tests it against the loaded images. CmdIS.VarCmdS holds the command
' step: step 1 picks an image, and the merge command moves to step 2 to pick a second one before
' resetting. LocalVarInteger(0) carries the picked index between steps and into the undo helpers.
' Before pixels change, MemorizzaDatiUndoRaster writes an undo record, with an optional PNG
' snapshot written by SalvaRasterUndo.
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Windows.Forms.PrintDialog
Imports System.IO
Imports System.Math
Imports System.Windows.Forms
Imports CubeOfficeAppCore
Imports CubeDoc
Imports CubeDoc.Types
Imports va = CubeOfficeAppCore.var_global


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

#Region "Variables"
    Public Enum AskToSaveJobOptions
        Yes = 0
        No = 1
    End Enum

  

    Public Enum PolarPointType
        Alignment = 0
        Polar = 1
    End Enum

#End Region




#Region "Comandi Raster"
    Private Delegate Sub DisposeDelegate()

    ''' <summary>
    ''' Works only at step 1. The picked index goes into LocalVarInteger(0) before the undo call,
    ''' because SalvaRasterUndo reads the index from there and not from its argument. Tipo 1 mirrors
    ''' left-to-right; Tipo 2 uses Rotate180FlipX, which gives the same result as a top-to-bottom
    ''' mirror. Any other Tipo leaves the pixels as they are, but the undo record is still written
    ''' and the view still redrawn.
    ''' </summary>
    Friend Sub RasterFlip(ByVal StriCmd As String, ByVal Tipo As Int16)
        Dim rasimg As CubeEntRaster
        Dim tmpImg As RasterImage
        Dim p As co3d
        Dim rast_idx As Int16
        Dim xs, ys As Single
        Dim act_w As AppWindowIDs.ActiveWindowEnum
        Dim tmp_flip As System.Drawing.RotateFlipType
        Dim r_color As Int32
        Dim idImg As Integer

        rasimg = DirectCast(va.getActiveDocument(), CubeBaseDocument).GetEntRaster
        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, p, 0, 0, "") Then
                xs = mCAD2DWindow.R2S2D.RealToScreenX(p.x)
                ys = mCAD2DWindow.R2S2D.RealToScreenY(p.y)
                rast_idx = mCAD2DWindow.IndiceImmagine(xs, ys)
                ' A result of -1 means the point hit no image, so nothing happens and the step
                ' stays at 1 for another pick.
                If rast_idx <> -1 Then
                    'Evidenzia immagine
                    LocalVarInteger(0) = rast_idx
                    Call mCAD2DWindow.EvidenziaRaster(rast_idx, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                    'Carica immagine
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    ' The undo snapshot must be taken before RotateFlip so the saved PNG holds the
                    ' pixels as they were before the mirror.
                    MemorizzaDatiUndoRaster(LocalVarInteger(0), True, 22)
                    tmpImg = rasimg.EntRasterByIndex(rast_idx)
                    Select Case Tipo
                        Case 1
                            tmpImg.Bmp.RotateFlip(System.Drawing.RotateFlipType.RotateNoneFlipX)
                            tmpImg.IsModified = True
                        Case 2
                            tmpImg.Bmp.RotateFlip(System.Drawing.RotateFlipType.Rotate180FlipX)
                            tmpImg.IsModified = True

                    End Select
                    Call RigeneraGrafica(False)
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Two-step command. Step 1 remembers the first image in LocalVarInteger(0) and prompts for the
    ''' second. Step 2 picks the second image and merges the pair. A miss at either step keeps the
    ''' current step, so the user can simply pick again.
    ''' </summary>
    Friend Sub RasterUnisci(ByVal StriCmd As String)
        Dim p As co3d
        Dim rast_idx1 As Int16
        Dim rast_idx2 As Int16
        Dim xs, ys As Single
        Dim act_w As AppWindowIDs.ActiveWindowEnum
        Dim tmp_flip As RectangleF

        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, p, 0, 0, "") Then
                xs = mCAD2DWindow.R2S2D.RealToScreenX(p.x)
                ys = mCAD2DWindow.R2S2D.RealToScreenY(p.y)
                rast_idx1 = mCAD2DWindow.IndiceImmagine(xs, ys)
                If rast_idx1 <> -1 Then
                    'Evidenzia immagine
                    LocalVarInteger(0) = rast_idx1
                    Call mCAD2DWindow.EvidenziaRaster(rast_idx1, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1751) '"immagine 2"
                    ' Moving to step 2 makes the next call to this method take the second-image
                    ' branch.
                    CmdIS.VarCmdS = 2

                End If
            End If
        ElseIf CmdIS.VarCmdS = 2 Then



            If EstraiCoordinate(StriCmd, p, 0, 0, "") Then
                xs = mCAD2DWindow.R2S2D.RealToScreenX(p.x)
                ys = mCAD2DWindow.R2S2D.RealToScreenY(p.y)
                rast_idx2 = mCAD2DWindow.IndiceImmagine(xs, ys)


                If rast_idx2 <> -1 Then
                    Call mCAD2DWindow.EvidenziaRaster(rast_idx2, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                    'Carica immagine
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    ' Only the first image, the one in LocalVarInteger(0), is recorded and
                    ' snapshotted for undo, under code 138.
                    MemorizzaDatiUndoRaster(LocalVarInteger(0), True, 138)
                    Dim calc As New CalcRaster
                    ' The window's background colour is passed to the merge together with both
                    ' indices.
                    calc.UnisciImmagini(CShort(LocalVarInteger(0)), rast_idx2, mCAD2DWindow.PicCADPianta.BackColor)
                    AggiornaAutoGestioneProgetto()
                    Call RigeneraGrafica(False)
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1280)
                    ' After a successful merge the command returns to step 1 and its default
                    ' operation is cleared.
                    CmdIS.VarCmdS = 1
                    CmdIS.VarCmdOpDef = ""
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Writes one undo record in this order: code, active window, index, origin x and y, scale x
    ''' and y, layer, palette flag, transparency flag, transparency ARGB, file path, then an Int16
    ''' flag. A flag of 1 is followed by a snapshot path; a flag of 0 ends the record. Whatever
    ''' replays the record must read the fields in this same order. Both callers pass
    ''' LocalVarInteger(0) as idImg, so the fields and the snapshot describe the same image.
    ''' </summary>
    Private Sub MemorizzaDatiUndoRaster(ByVal idImg As Integer, ByVal SiSalva As Boolean, ByVal CodeUndo As Int16)
        Dim act_w As AppWindowIDs.ActiveWindowEnum
        Dim rastImg As RasterImage
        Dim EntRaster As CubeEntRaster
        Dim r_flip As Int16

        act_w = getActiveWindow()
        EntRaster = DirectCast(va.getActiveDocument(), CubeBaseDocument).GetEntRaster
        rastImg = EntRaster.EntRasterByIndex(idImg)
        va.ReindirFileUndo()
        va.MemUndo.Write(System.Convert.ToInt16(CodeUndo))
        va.MemUndo.Write(CShort(act_w))
        va.MemUndo.Write(idImg)
        va.MemUndo.Write(rastImg.Origine.x)             'Origine rotazione
        va.MemUndo.Write(rastImg.Origine.y)
        va.MemUndo.Write(rastImg.FattScalaX)
        va.MemUndo.Write(rastImg.FattScalaY)
        va.MemUndo.Write(rastImg.Layer)
        va.MemUndo.Write(rastImg.PaletteByLayer)
        va.MemUndo.Write(rastImg.TraspON)
        va.MemUndo.Write(rastImg.TraspColor.ToArgb)
        va.MemUndo.Write(rastImg.FileRaster)
        If SiSalva = True Then
            ' This must run before Close, because it writes the flag and the bitmap path into the
            ' same open undo stream.
            Call SalvaRasterUndo()
        Else
            va.MemUndo.Write(System.Convert.ToInt16(0S))
        End If
        va.MemUndo.Close()

    End Sub

    ''' <summary>
    ''' Saves the current bitmap as pngtemp followed by the image index and a counter, with a .png
    ''' extension, using the first counter from 1 to 2000 whose file does not yet exist. For
    ''' example, with index 3 and pngtemp31.png and pngtemp32.png already present, it writes
    ''' pngtemp33.png, then writes flag 1 and that path.
    ''' </summary>
    Private Sub SalvaRasterUndo()
        Dim r2 As Int16
        Dim rastImg As RasterImage
        Dim EntRaster As CubeEntRaster

        EntRaster = DirectCast(va.getActiveDocument(), CubeBaseDocument).GetEntRaster

        Try
            'Salva la bitmap corrente con un nome opportuno
            rastImg = EntRaster.EntRasterByIndex(LocalVarInteger(0))
            For r2 = 1 To 2000
                If System.IO.File.Exists(Me.mStrTempFolder & "pngtemp" & LocalVarInteger(0).ToString.Trim & r2.ToString.Trim & ".png") = False Then
                    rastImg.Bmp.Save(Me.mStrTempFolder & "pngtemp" & LocalVarInteger(0).ToString.Trim & r2.ToString.Trim & ".png", System.Drawing.Imaging.ImageFormat.Png)
                    va.MemUndo.Write(System.Convert.ToInt16(1S))
                    va.MemUndo.Write(Me.mStrTempFolder & "pngtemp" & LocalVarInteger(0).ToString.Trim & r2.ToString.Trim & ".png")
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Writing flag 0 on failure makes the record end the same way as the no-snapshot case
            ' in MemorizzaDatiUndoRaster.
            va.MemUndo.Write(System.Convert.ToInt16(0S))
            MessageBox.Show(MsgLoaderImp.GetMsg(1752) + vbCrLf & ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Only images whose bitmap is 1 bit per pixel indexed are vectorized; any other image triggers
    ''' a warning and the method returns. The undo record, code 129, is written before the options
    ''' dialog appears, so it exists even if the dialog is cancelled.
    ''' </summary>
    Friend Sub VettorizzaRaster(ByVal StriCmd As String)
        Dim rasimg As CubeEntRaster
        Dim tmpImg As RasterImage
        Dim p As co3d
        Dim rast_idx As Int16
        Dim xs, ys As Single
        Dim act_w As AppWindowIDs.ActiveWindowEnum
        Dim r_flip As Int16
        Dim tmp_flip As RectangleF
        Dim r_color As Int32

        act_w = getActiveWindow()
        rasimg = DirectCast(va.getActiveDocument(), CubeBaseDocument).GetEntRaster
        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, p, 0, 0, "") Then
                xs = mCAD2DWindow.R2S2D.RealToScreenX(p.x)
                ys = mCAD2DWindow.R2S2D.RealToScreenY(p.y)
                rast_idx = mCAD2DWindow.IndiceImmagine(xs, ys)
                If rast_idx <> -1 Then
                    'Evidenzia immagine
                    Call mCAD2DWindow.EvidenziaRaster(rast_idx, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                    'Carica immagine
                    If rasimg.EntRasterByIndex(rast_idx).Bmp.PixelFormat = Imaging.PixelFormat.Format1bppIndexed Then
                        Dim rv As New ras_vect
                        va.ReindirFileUndo()
                        va.MemUndo.Write(System.Convert.ToInt16(129S))
                        va.MemUndo.Write(CShort(act_w))
                        va.MemUndo.Write(r_color)
                        va.MemUndo.Close()
                        Dim NewfrmOpCalc As New frm_OpCalc
                        Dim LayerN As Int16
                        Dim PoliAprox As Boolean
                        Dim ValoreAprox As Single
                        ' The dialog values are read only when OpzioniDiCalcolo returns True; they
                        ' are then used to choose the target layer, polyline mode and tolerance.
                        If OpzioniDiCalcolo.OpzioniDiCalcolo(NewfrmOpCalc, 14S, MsgLoaderImp.GetMsg(1753), MsgLoaderImp.GetMsg(1754) & vbCrLf & MsgLoaderImp.GetMsg(1755), 0, Nothing) Then
                            LayerN = InOutData.LayerByName(NewfrmOpCalc.lbl_layer_vettras.Text, False, False)
                            If NewfrmOpCalc.op_poli_rasvett.Checked = True Then
                                PoliAprox = True
                            Else
                                PoliAprox = False
                            End If
                            ' The text value is scaled down by ten, so "5" gives 0.5. Text that
                            ' Val cannot parse gives 0.
                            ValoreAprox = CSng(Val(NewfrmOpCalc.txt_aprox_rasvett.Text) / 10)
                            NewfrmOpCalc.Close()
                            NewfrmOpCalc.Dispose()
                            ' The new entities are created on the chosen layer at the form's
                            ' current elevation.
                            rv.VettorizzaImmagine(rast_idx, ValoreAprox, PoliAprox, LayerN, Me.Elevazione)
                        End If
                        rv = Nothing

                        ' The view is redrawn whether or not the options dialog was confirmed.
                        Call RigeneraGrafica(False)
                    Else
                        MessageBox.Show(MsgLoaderImp.GetMsg(1756), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub

                    End If
                End If
            End If
        End If
    End Sub

#End Region 'Comandi Raster


#Region "Disegno parallelo"

#End Region


End Class

' Implements interactive drawing commands of the main ribbon form, each handling one user input
' per call and driven by the step counter CmdIS.VarCmdS, which every command advances and resets
' itself. Three dimension commands collect two measured points and a placement point in
' CmdExternalData, write an undo record through MemUndo, then create and build a dimension entity.
' A raster command places an image at a clicked point and sizes it either from a world file beside
' the image or from X and Y factors typed in later steps. GeoTiff walks the directories of a TIFF
' file and, when it finds the scale and origin tags, writes a six-line .tfw world file next to it
' in the layout the raster command reads.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Net

Imports VB = Microsoft.VisualBasic

Imports AppSharedCS.geo
Imports AppSharedCS.NumFormat
Imports AppShared.StringUtils

Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.AppWindowIDs
Imports CubeOfficeAppCore.var_global
Imports CubeOfficeAppCore.MsgLoaderImp

Imports CubeDoc
Imports CubeDoc.OldEnums
Imports CubeDoc.Types


#Region "vecchie classi raccolte in partial class"

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

#Region " funzioni per il DRAW "


    ''' <summary>
    ''' Runs one step of a three-click dimension command: step 1 stores the first point, step 2 the
    ''' second, and step 3 takes the placement point and creates the entity with Flags 3. Points
    ''' persist between calls in CmdExternalData.P1Click and P2Click, and LblIstruz shows the prompt
    ''' for the next click.
    ''' </summary>
    Friend Sub DisegnaQuotaturaAllin(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim CoordMouse As Types.co3d
        Dim Perc As Double, NumDec As Short
        Dim DamasteG As Double
        Dim VarCadInt As Integer
        Dim AWin As ActiveWindowEnum

        AWin = getActiveWindow()

        ' The first point is kept only when EstraiCoordinate succeeds; on a failed parse the step
        ' stays at 1 so the next input retries.
        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, CoordMouse, NumDec, Perc, "") Then
                CmdExternalData.P1Click = CoordMouse
                CmdIS.VarCmdS = 2
                LblIstruz.Text = MsgLoaderImp.GetMsg(2806)
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            ' Here the parse result is not checked; the second point is accepted only if
            ' PuntiCoincidenti finds it distinct from the first in x and y, so a zero-length span
            ' never reaches step 3.
            EstraiCoordinate(StriCmd, CoordMouse, NumDec, DamasteG, "")
            If Not ThpCAD.PuntiCoincidenti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CoordMouse.x, CoordMouse.y) Then
                CmdExternalData.P2Click = CoordMouse
                CmdIS.VarCmdS = 3
                LblIstruz.Text = MsgLoaderImp.GetMsg(1690)
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            EstraiCoordinate(StriCmd, CoordMouse, NumDec, DamasteG, "")
            ' ControlloDirezione runs only when EstraiCoordinate left NumDec at 0, and receives
            ' the first point and the placement point.
            If NumDec = 0 Then
                Me.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, 0)
            End If

            ' The count is read before the entity is added, so the undo record stores the number
            ' of entities as it was before this dimension.
            VarCadInt = entGrafiche.GetCount()

            ' The undo record is a Short 1, the active window as a Short, then the Integer count,
            ' all written between ReindirFileUndo and MemUndo.Close.
            ReindirFileUndo()
            'scrittura su file
            MemUndo.Write(CShort(1))
            MemUndo.Write(CShort(AWin))
            MemUndo.Write(VarCadInt)
            MemUndo.Close()

            VarCadInt += 1

            'cubedoc
            Dim newQuota As CubeDoc.Types.Disegno
            newQuota = entGrafiche.AddNewEntityOfType_AutoUID(Types.EntityTypeEnum.Quota)

            ' Twelve vertex slots are reserved; this method fills slot 7 with the first point, 8
            ' with the second and 1 with the placement point, and sets no other slot.
            newQuota.SetVertexCount(12, False)
            newQuota.Colore = ImpostDis(1)
            newQuota.Spessore = ImpostDis(3)
            ' Flags is the only value that differs among the three dimension commands: 3 here, 2
            ' in DisegnaQuotaturaVert, 1 in DisegnaQuotaturaOriz.
            newQuota.Flags = 3
            newQuota.set_VertexCoords(7, CmdExternalData.P1Click)
            newQuota.set_VertexCoords(8, CmdExternalData.P2Click)
            newQuota.set_VertexCoords(1, CoordMouse)

            ' MemorizzaVariabiliQuotatura runs before CostruisciQuotatura; since the builder takes
            ' a DimensionEntity, the entity passes through tQuota and is read back into newQuota,
            ' conversions that Option Strict Off allows implicitly.
            MemorizzaVariabiliQuotatura(newQuota)
            Dim tQuota As DimensionEntity = newQuota
            CostruisciQuotatura(tQuota)
            newQuota = tQuota

            ' UpgradeBuffer gets the entity only after all vertices and settings are in place and
            ' the build has run.
            UpgradeBuffer(newQuota)

            ' Returning to step 1 keeps the command active, so the next click begins another
            ' dimension.
            CmdIS.VarCmdS = 1
            LblIstruz.Text = MsgLoaderImp.GetMsg(1691)
        End If
    End Sub

    ''' <summary>
    ''' Same three-click flow and undo record as DisegnaQuotaturaAllin; the only change is Flags = 2
    ''' on the created entity.
    ''' </summary>
    Friend Sub DisegnaQuotaturaVert(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim CoordMouse As Types.co3d
        Dim Perc As Double, NumDec As Short
        Dim DamasteG As Double
        Dim VarCadInt As Integer
        Dim AWin As ActiveWindowEnum

        AWin = getActiveWindow()

        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, CoordMouse, NumDec, Perc, "") Then
                CmdExternalData.P1Click = CoordMouse
                CmdIS.VarCmdS = 2
                LblIstruz.Text = MsgLoaderImp.GetMsg(2806)
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            EstraiCoordinate(StriCmd, CoordMouse, NumDec, DamasteG, "")
            If Not ThpCAD.PuntiCoincidenti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CoordMouse.x, CoordMouse.y) Then
                CmdExternalData.P2Click = CoordMouse
                CmdIS.VarCmdS = 3
                LblIstruz.Text = MsgLoaderImp.GetMsg(1690)
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            EstraiCoordinate(StriCmd, CoordMouse, NumDec, DamasteG, "")
            If NumDec = 0 Then
                Me.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, 0)
            End If

            VarCadInt = entGrafiche.GetCount()

            ReindirFileUndo()
            'scrittura su file
            MemUndo.Write(CShort(1))
            MemUndo.Write(CShort(AWin))
            MemUndo.Write(VarCadInt)
            MemUndo.Close()

            VarCadInt += 1

            'cubedoc
            Dim newQuota As CubeDoc.Types.Disegno
            newQuota = entGrafiche.AddNewEntityOfType_AutoUID(Types.EntityTypeEnum.Quota)

            newQuota.SetVertexCount(12, False)
            newQuota.Colore = ImpostDis(1)
            newQuota.Spessore = ImpostDis(3)
            newQuota.Flags = 2
            newQuota.set_VertexCoords(7, CmdExternalData.P1Click)
            newQuota.set_VertexCoords(8, CmdExternalData.P2Click)
            newQuota.set_VertexCoords(1, CoordMouse)

            MemorizzaVariabiliQuotatura(newQuota)
            Dim tQuota As DimensionEntity = newQuota
            CostruisciQuotatura(tQuota)
            newQuota = tQuota

            UpgradeBuffer(newQuota)

            CmdIS.VarCmdS = 1
            LblIstruz.Text = MsgLoaderImp.GetMsg(1691)
        End If
    End Sub

    ''' <summary>
    ''' Same three-click flow and undo record as DisegnaQuotaturaAllin, creating the entity with
    ''' Flags = 1.
    ''' </summary>
    Friend Sub DisegnaQuotaturaOriz(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim CoordMouse As Types.co3d
        Dim Perc As Double, NumDec As Short
        Dim DamasteG As Double
        Dim VarCadInt As Integer
        Dim AWin As ActiveWindowEnum

        AWin = getActiveWindow()

        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, CoordMouse, NumDec, Perc, "") Then
                CmdExternalData.P1Click = CoordMouse
                CmdIS.VarCmdS = 2
                LblIstruz.Text = MsgLoaderImp.GetMsg(2806)
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            EstraiCoordinate(StriCmd, CoordMouse, NumDec, DamasteG, "")
            If Not ThpCAD.PuntiCoincidenti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CoordMouse.x, CoordMouse.y) Then
                CmdExternalData.P2Click = CoordMouse
                CmdIS.VarCmdS = 3
                LblIstruz.Text = MsgLoaderImp.GetMsg(1690)
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            EstraiCoordinate(StriCmd, CoordMouse, NumDec, DamasteG, "")
            If NumDec = 0 Then
                Me.mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, CoordMouse.x, CoordMouse.y, CoordMouse.z, 0)
            End If


            VarCadInt = entGrafiche.GetCount()

            ReindirFileUndo()
            'scrittura su file
            MemUndo.Write(CShort(1))
            MemUndo.Write(CShort(AWin))
            MemUndo.Write(VarCadInt)
            MemUndo.Close()

            VarCadInt += 1

            'cubedoc
            Dim newQuota As CubeDoc.Types.Disegno
            newQuota = entGrafiche.AddNewEntityOfType_AutoUID(Types.EntityTypeEnum.Quota)

            newQuota.SetVertexCount(12, False)
            newQuota.Colore = ImpostDis(1)
            newQuota.Spessore = ImpostDis(3)
            newQuota.Flags = 1
            newQuota.set_VertexCoords(7, CmdExternalData.P1Click)
            newQuota.set_VertexCoords(8, CmdExternalData.P2Click)
            newQuota.set_VertexCoords(1, CoordMouse)

            MemorizzaVariabiliQuotatura(newQuota)
            Dim tQuota As DimensionEntity = newQuota
            CostruisciQuotatura(tQuota)
            newQuota = tQuota

            UpgradeBuffer(newQuota)

            CmdIS.VarCmdS = 1
            LblIstruz.Text = MsgLoaderImp.GetMsg(1691)
        End If
    End Sub

#End Region

#Region " funzioni per M160 "

#Region " funzioni per il RASTER - immagine "

    ''' <summary>
    ''' Loads a raster image as a multi-step command. Step 1 takes the insertion point, asks for an
    ''' image file, adds the raster entity and, if a world file sits beside the image and the user
    ''' accepts it, sets scale and origin from it and ends. Otherwise steps 2 and 3 take typed X and
    ''' Y scale factors. Those steps locate the image as the last raster,
    ''' EntRasterByIndex(GetCount()), so they rely on no raster being added between steps.
    ''' </summary>
    Friend Sub RasterCarica_1(ByVal StriCmd As String)
        Dim doc As CubeDocument
        Dim AWin As ActiveWindowEnum

        AWin = getActiveWindow()

        doc = getActiveDocument()

        'correzione bug mancata creazione layer
        doc.GetLayers()

        Dim entRas As CubeEntRaster
        entRas = doc.GetEntRaster()

        Dim CoordMouse As Types.co3d
        Dim ImmagineRaster As String, ImmagineRasterTIFW As String = "", ImmagineRasterTemp As String = ""
        Dim NumDec As Short, IndRast As Short, RicStr As Short, NumRigaTfw As Short, RotImmag As String, ScalaXImm As Single, CoordXYImm As Types.co2d, RotazioneImmagine As Boolean
        Dim Perc As Double

        Dim entPnt As frm_CAD2D = Me.mCAD2DWindow

        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, CoordMouse, NumDec, Perc, "") Then
                CmdExternalData.P1Click = CoordMouse
                ' A cross marks the clicked insertion point in the plan buffer before the file
                ' dialog opens.
                entPnt.DisegnaCrocetta(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, entPnt.GBuffers.BufferGraphicPianta)

                Dim DialogXRaster As OpenFileDialog

                DialogXRaster = New OpenFileDialog()
                DialogXRaster.FileName = ""
                ' The first filter entry combines all supported extensions and the rest list one
                ' format each, with labels taken from the message table.
                DialogXRaster.Filter = MsgLoaderImp.GetMsg(1702) & "|*.bmp;*.gif;*.exif;*.jpg;*.png;*.tif;*.tiff|" & MsgLoaderImp.GetMsg(1404) & " (*.bmp)|*.bmp|" & MsgLoaderImp.GetMsg(1405) & " (*.gif)|*.gif|" & MsgLoaderImp.GetMsg(1406) & " (*.exif)|*.exif|" & MsgLoaderImp.GetMsg(1407) & " (*.jpg)|*.jpg|" & MsgLoaderImp.GetMsg(1408) & " (*.png)|*.png|" & MsgLoaderImp.GetMsg(1409) & " (*.tif)|*.tif"
                DialogXRaster.FilterIndex = 0
                If DialogXRaster.ShowDialog() = DialogResult.OK Then
                    ImmagineRaster = DialogXRaster.FileName

                    If System.IO.File.Exists(ImmagineRaster) Then
                        Try
                            Cursor.Current = Cursors.WaitCursor
                            Dim newRasterEnt As Types.RasterImage
                            ' The entity is added before the file is read; IndRast is the count
                            ' after adding, the index later passed to EntRasterByIndex for this
                            ' image.
                            newRasterEnt = entRas.AddNewEntRaster()
                            IndRast = entRas.GetCount()

                            ' The temp copy's name is the temp folder, the length of the full
                            ' source path, then the file name: for C:\img\a.png (12 characters) it
                            ' is mStrTempFolder & "12a.png". The bitmap is built from this copy
                            ' while FileRaster keeps the original path.
                            ImmagineRasterTemp = mStrTempFolder & ImmagineRaster.Length.ToString.Trim & System.IO.Path.GetFileName(ImmagineRaster)
                            System.IO.File.Copy(ImmagineRaster, ImmagineRasterTemp, True)
                            newRasterEnt.Bmp = New System.Drawing.Bitmap(ImmagineRasterTemp, True)
                            newRasterEnt.FileRaster = ImmagineRaster
                            ' Until a world file or typed factors say otherwise, the image is
                            ' drawn at scale 1 with its origin at the clicked point and
                            ' transparency off.
                            newRasterEnt.FattScalaX = 1.0
                            newRasterEnt.FattScalaY = 1.0
                            newRasterEnt.Origine.x = CoordMouse.x
                            newRasterEnt.Origine.y = CoordMouse.y
                            newRasterEnt.PaletteByLayer = False
                            newRasterEnt.TraspON = False
                            newRasterEnt.TraspColor = Drawing.Color.White

                            ' The undo record uses code 12, the active window and the new raster's
                            ' index.
                            ReindirFileUndo()
                            'scrittura su file      
                            MemUndo.Write(CShort(12))
                            MemUndo.Write(CShort(AWin))
                            MemUndo.Write(IndRast)
                            MemUndo.Close()
                            Cursor.Current = Cursors.Default
                        Catch exc1 As Exception
                            MessageBox.Show(MsgLoaderImp.GetMsg(1597) & " " & exc1.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ' On any failure after IndRast is set, the raster just added is
                            ' removed: with 4 rasters before, IndRast is 5, becomes 4 here, and
                            ' every raster after index 4 is deleted. The step stays at 1.
                            IndRast -= 1
                            entRas.DeleteAllEntRasterAfterIndex(IndRast)

                            DialogXRaster.Dispose()
                            Cursor.Current = Cursors.Default
                            Exit Sub
                        End Try

                        DialogXRaster.Dispose()

                        ' ChangeExtension with Nothing strips the extension, so for plan.tif the
                        ' candidates are plan.tfw, plan.bpw, plan.jgw, plan.gfw and plan.pgw.
                        Dim NomeBaseRaster As String = System.IO.Path.ChangeExtension(ImmagineRaster, Nothing) & "."
                        If (System.IO.File.Exists(NomeBaseRaster & "tfw")) Or (System.IO.File.Exists(NomeBaseRaster & "bpw")) Or (System.IO.File.Exists(NomeBaseRaster & "jgw")) Or (System.IO.File.Exists(NomeBaseRaster & "gfw")) Or (System.IO.File.Exists(NomeBaseRaster & "pgw")) Then
                            If MessageBox.Show(MsgLoaderImp.GetMsg(1703), MsgLoaderImp.GetMsg(1704), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                ' The checks run in order and each file found overwrites the
                                ' previous choice, so when several exist the last in the order
                                ' tfw, bpw, jgw, gfw, pgw wins.
                                If System.IO.File.Exists(NomeBaseRaster & "tfw") Then
                                    ImmagineRasterTIFW = NomeBaseRaster & "tfw"
                                End If
                                If System.IO.File.Exists(NomeBaseRaster & "bpw") Then
                                    ImmagineRasterTIFW = NomeBaseRaster & "bpw"
                                End If
                                If System.IO.File.Exists(NomeBaseRaster & "jgw") Then
                                    ImmagineRasterTIFW = NomeBaseRaster & "jgw"
                                End If
                                If System.IO.File.Exists(NomeBaseRaster & "gfw") Then
                                    ImmagineRasterTIFW = NomeBaseRaster & "gfw"
                                End If
                                If System.IO.File.Exists(NomeBaseRaster & "pgw") Then
                                    ImmagineRasterTIFW = NomeBaseRaster & "pgw"
                                End If
                                'legge dati dal file per ricostruire la tabella matriciale x rototraslazione dell'immagine xrast - legge dati file TIFW
                                Dim ReadTif As StreamReader
                                ReadTif = New StreamReader(ImmagineRasterTIFW, System.Text.Encoding.Default)
                                Try
                                    NumRigaTfw = 0
                                    Do Until ReadTif.EndOfStream

                                        NumRigaTfw = NumRigaTfw + 1
                                        RotImmag = ReadTif.ReadLine
                                        If RotImmag.IndexOf(vbLf) >= 0 Then
                                            RicStr = estrai(vbLf, RotImmag)
                                            If RicStr >= 6 Then
                                                ScalaXImm = CSng(Val(StrEstr(0)))
                                                If Val(StrEstr(3)) < 0 Then
                                                    RotazioneImmagine = True
                                                End If
                                                CoordXYImm.x = Val(StrEstr(4))
                                                CoordXYImm.y = Val(StrEstr(5))
                                                NumRigaTfw = 6
                                                Exit Do
                                            Else
                                                NumRigaTfw = RicStr
                                            End If
                                        End If
                                        If NumRigaTfw = 1 Then
                                            ScalaXImm = CSng(Val(RotImmag))
                                        End If
                                        If NumRigaTfw = 4 And Val(RotImmag) < 0 Then
                                            RotazioneImmagine = True
                                        End If
                                        If NumRigaTfw = 5 Then
                                            CoordXYImm.x = Val(RotImmag)
                                        End If
                                        If NumRigaTfw = 6 Then
                                            CoordXYImm.y = Val(RotImmag)
                                        End If
                                    Loop
                                    ReadTif.Close()
                                Finally
                                    If ReadTif IsNot Nothing Then
                                        CType(ReadTif, IDisposable).Dispose()
                                    End If
                                End Try
                                ' Fewer than six lines warns and then falls through to the
                                ' typed-scale steps below, as does declining the world file or
                                ' having none.
                                If NumRigaTfw < 6 Then
                                    MessageBox.Show(MsgLoaderImp.GetMsg(1705), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Else
                                    Dim newRasterEnt As Types.RasterImage
                                    newRasterEnt = entRas.EntRasterByIndex(IndRast)
                                    newRasterEnt.FattScalaX = ScalaXImm
                                    newRasterEnt.FattScalaY = ScalaXImm
                                    newRasterEnt.Origine.x = CoordXYImm.x
                                    If RotazioneImmagine Then
                                        newRasterEnt.Origine.y = CoordXYImm.y - (newRasterEnt.Bmp.Height * newRasterEnt.FattScalaY) 'quadrante3
                                    Else
                                        newRasterEnt.Origine.y = CoordXYImm.y 'quadrante1
                                    End If

                                    'grafica
                                    InviaComando(MsgLoaderImp.GetMsg(1088), True)
                                    ' Having placed the image from the world file, the command
                                    ' finishes here back at step 1 with no default value, skipping
                                    ' steps 2 and 3.
                                    AggiornaAutoGestioneProgetto()
                                    LblIstruz.Text = MsgLoaderImp.GetMsg(1260)
                                    CmdIS.VarCmdS = 1
                                    CmdIS.VarCmdOpDef = ""
                                    Exit Sub
                                End If
                            End If
                        End If
                        ' No world file applied: the command moves to step 2 with "1" set in
                        ' VarCmdOpDef as the default X scale.
                        LblIstruz.Text = MsgLoaderImp.GetMsg(1706)
                        CmdIS.VarCmdS = 2
                        CmdIS.VarCmdOpDef = "1"
                    Else
                        ' A chosen path that does not exist ends this call without adding a
                        ' raster; the step stays at 1.
                        MessageBox.Show(MsgLoaderImp.GetMsg(1707), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        DialogXRaster.Dispose()
                        Cursor.Current = Cursors.Default
                        Cursor.Show()
                        Exit Sub
                    End If
                Else
                    ' Any dialog result other than OK leaves the step at 1 with nothing added.
                    DialogXRaster.Dispose()
                    Cursor.Current = Cursors.Default
                    Cursor.Show()
                    Exit Sub
                End If
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            Dim DbXRaster As Double
            EstraiCoordinate(StriCmd, CoordMouse, NumDec, DbXRaster, "")
            ' Step 2 takes the typed value in DbXRaster; zero or negative values are refused with
            ' a warning and the step stays at 2.
            If DbXRaster <= 0 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1708), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            IndRast = entRas.GetCount()

            Dim newRasterEnt As Types.RasterImage
            newRasterEnt = entRas.EntRasterByIndex(IndRast)
            ' Y gets the same value here, and step 3 then offers it in the prompt and in
            ' VarCmdOpDef, formatted with var_global.dec_coord decimals.
            newRasterEnt.FattScalaX = DbXRaster
            newRasterEnt.FattScalaY = DbXRaster

            LblIstruz.Text = MsgLoaderImp.GetMsg(1709) & " {" & MyOutFormat(DbXRaster, var_global.dec_coord, 0) & "}"
            CmdIS.VarCmdS = 3
            CmdIS.VarCmdOpDef = MyOutFormat(DbXRaster, var_global.dec_coord, 0)
        ElseIf CmdIS.VarCmdS = 3 Then
            Dim DbXRaster As Double
            EstraiCoordinate(StriCmd, CoordMouse, NumDec, DbXRaster, "")
            ' Same positive-value rule as step 2; this step changes only the Y factor.
            If DbXRaster <= 0 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1708), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            IndRast = entRas.GetCount()

            Dim newRasterEnt As Types.RasterImage
            newRasterEnt = entRas.EntRasterByIndex(IndRast)
            newRasterEnt.FattScalaY = DbXRaster

            InviaComando(MsgLoaderImp.GetMsg(1088), True)

            ' After the scale change the graphics are regenerated before the project state is
            ' updated and the command returns to step 1.
            RigeneraGrafica(False)

            AggiornaAutoGestioneProgetto()

            LblIstruz.Text = MsgLoaderImp.GetMsg(1260)
            CmdIS.VarCmdS = 1
            CmdIS.VarCmdOpDef = ""
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Reads a TIFF file's directories for two scale values and an origin, and writes them as a
    ''' .tfw world file when both were found. A parse error shows its text in a message box, any
    ''' other error is swallowed, and the function returns True in every case, so the result says
    ''' nothing about success.
    ''' </summary>
    Public Function GeoTiff(ByVal ImmagineRasterCompleta As String) As Boolean
        Dim fs As FileStream
        Dim bEnc As System.Text.Encoding
        Dim br As BinaryReader

        Dim ScalaVer As Boolean
        Dim ScalaOri As Boolean
        Dim XOrig As Double
        Dim YOrig As Double
        Dim LeadXaxis As Double
        Dim LeadYaxis As Double

        Try
            fs = New FileStream(ImmagineRasterCompleta, FileMode.Open, FileAccess.Read)
            bEnc = System.Text.Encoding.ASCII
            br = New BinaryReader(fs, bEnc)

            ScalaVer = False
            ScalaOri = False

            Dim Carattere As Char
            Dim TipoTif As String = ""
            Dim Lung As Integer
            Dim ValoreIFDX As UInt16
            Dim NumRecord As UInt32
            Dim I As Integer
            Dim Record1, Record2 As Long
            Dim Buffer(7) As Byte
            Dim Arr1Bytes(1) As Byte

            Dim NumPr As Integer
            Dim X1 As Long
            Dim NomeCampoTif As Integer
            ' Only the first occurrence of each tag is used, even across several directories,
            ' because these flags are never reset.
            Dim HasTag As Boolean = False
            Dim HasMDT As Boolean = False

            Try
                ' The header starts with the byte-order mark, read as two ASCII characters; "II"
                ' is read as little-endian and anything else as big-endian by every reader below.
                Carattere = br.ReadChar()
                TipoTif = TipoTif & Carattere
                Carattere = br.ReadChar()
                TipoTif = TipoTif & Carattere
                ' The next two bytes are skipped; the following four hold the offset of the first
                ' directory.
                br.ReadInt16()

                NumRecord = LeggiUInt32Tif(br, TipoTif)

nuovoTagIFD:
                ' Each directory starts with a 2-byte entry count followed by 12-byte entries:
                ' tag, type, count, then a value or offset.
                fs.Position = NumRecord

                Lung = LeggiUInt16Tif(br, TipoTif)

                For NumPr = 1 To Lung
                    ' The position is reset for every entry because reading a tag's data moves the
                    ' stream elsewhere; entry 3 of a directory at offset 8 starts at 8 + 2 + 24 =
                    ' 34.
                    fs.Position = NumRecord + 2 + ((NumPr - 1) * 12)

                    ' Big-endian values are assembled by storing the two bytes in reverse before
                    ' BitConverter reads them.
                    If TipoTif = "II" Then
                        Arr1Bytes(0) = br.ReadByte()
                        Arr1Bytes(1) = br.ReadByte()
                    Else
                        Arr1Bytes(1) = br.ReadByte()
                        Arr1Bytes(0) = br.ReadByte()
                    End If
                    NomeCampoTif = System.BitConverter.ToUInt16(Arr1Bytes, 0)
                    If TipoTif = "II" Then
                        Arr1Bytes(0) = br.ReadByte()
                        Arr1Bytes(1) = br.ReadByte()
                    Else
                        Arr1Bytes(1) = br.ReadByte()
                        Arr1Bytes(0) = br.ReadByte()
                    End If
                    ValoreIFDX = System.BitConverter.ToUInt16(Arr1Bytes, 0)
                    ' Record1 is the entry's count and Record2 its value or data offset.
                    If TipoTif = "II" Then
                        Record1 = br.ReadUInt32()
                        Record2 = br.ReadUInt32()
                    Else
                        Record1 = LeggiUInt32Tif(br, TipoTif)
                        Record2 = LeggiUInt32Tif(br, TipoTif)
                    End If
                    ' Entries are looked at only when type code times count exceeds 4, and then
                    ' Record2 is used as the offset of the data; type 12 with count 3 gives 36.
                    If ValoreIFDX * Record1 > 4 Then
                        Select Case NomeCampoTif
                            ' These two tags are passed over without reading their data.
                            Case 34735
                                GoTo prossimoTagIFD
                            Case 34737
                                GoTo prossimoTagIFD
                            ' Tag 33550: the first two doubles at the offset become the X and Y
                            ' scale; in little-endian files a third double is read and discarded.
                            Case 33550
                                If HasTag Then GoTo prossimoTagIFD
                                HasTag = True
                                fs.Position = Record2
                                If TipoTif = "II" Then
                                    LeadXaxis = br.ReadDouble()
                                    LeadYaxis = br.ReadDouble()
                                    br.ReadDouble()
                                Else
                                    ' Bytes are stored from index 7 down so a big-endian double
                                    ' lands in the order BitConverter expects on a little-endian
                                    ' machine.
                                    For I = 7 To 0 Step -1
                                        Buffer(I) = br.ReadByte()
                                    Next

                                    LeadXaxis = BitConverter.ToDouble(Buffer, 0)

                                    For I = 7 To 0 Step -1
                                        Buffer(I) = br.ReadByte()
                                    Next
                                    LeadYaxis = BitConverter.ToDouble(Buffer, 0)
                                End If
                                ScalaVer = True

                                GoTo prossimoTagIFD

                            ' Tag 33922: doubles are read in order up to the entry's count; the
                            ' 4th becomes XOrig, the 5th YOrig, and reading stops there. For 0, 0,
                            ' 0, 500000, 4500000, 0 the origin is (500000, 4500000); with fewer
                            ' than five values ScalaOri stays False and no file is written.
                            Case 33922
                                If HasMDT Then GoTo prossimoTagIFD
                                HasMDT = True
                                fs.Position = Record2
                                For X1 = 1 To Record1
                                    Dim ValoreTiePoint As Double
                                    If TipoTif = "II" Then
                                        ValoreTiePoint = br.ReadDouble()
                                    Else
                                        For I = 7 To 0 Step -1
                                            Buffer(I) = br.ReadByte()
                                        Next
                                        ValoreTiePoint = BitConverter.ToDouble(Buffer, 0)
                                    End If

                                    If X1 = 4 Then
                                        XOrig = ValoreTiePoint
                                    End If

                                    If X1 = 5 Then
                                        YOrig = ValoreTiePoint
                                        ScalaOri = True
                                        Exit For
                                    End If

                                Next
                        End Select

prossimoTagIFD:
                    End If
                Next

                ' After the last entry sits the 4-byte offset of the next directory: for a
                ' directory at 8 with 15 entries it is read at 8 + 2 + 180 = 190. A non-zero
                ' offset repeats the scan there; zero ends it.
                fs.Position = NumRecord + 2 + (Lung * 12)
                NumRecord = LeggiUInt32Tif(br, TipoTif)
                If NumRecord <> 0 Then GoTo nuovoTagIFD

            Catch exc As Exception
                ' After a parse error the streams are still closed below, and a world file is
                ' still written if both tags had already been read.
                System.Windows.Forms.MessageBox.Show(exc.ToString)
            End Try
            fs.Close()
            br.Close()

            ' Both the scale tag and an origin tag with at least five values must have been read.
            If ScalaOri And ScalaVer Then
                ' The output path is the input path with its extension changed to ".tfw", so it
                ' lands next to the image.
                Dim imggeow As String = System.IO.Path.ChangeExtension(ImmagineRasterCompleta, ".tfw")
                ' An existing world file of the same name is overwritten, not appended to.
                Dim WriteTif As New StreamWriter(imggeow, False, System.Text.Encoding.Default)

                Try
                    WriteTif.WriteLine(LeadXaxis.ToString.Replace(",", "."))
                    WriteTif.WriteLine("0")
                    WriteTif.WriteLine("0")
                    WriteTif.WriteLine((LeadYaxis * -1).ToString.Replace(",", "."))
                    WriteTif.WriteLine(XOrig.ToString.Replace(",", "."))
                    WriteTif.WriteLine(YOrig.ToString.Replace(",", "."))
                Catch exc As Exception
                End Try

                ' Write errors are ignored, and the writer is closed either way.
                WriteTif.Close()

            End If
        Catch exc As Exception
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Reads four bytes and reverses them unless the file is "II", then converts; bytes 00 00 00 08
    ''' in a big-endian file give 8.
    ''' </summary>
    Private Function LeggiUInt32Tif(ByVal br As BinaryReader, ByVal TipoTif As String) As UInt32
        Dim b() As Byte = br.ReadBytes(4)
        If TipoTif <> "II" Then Array.Reverse(b)
        Return BitConverter.ToUInt32(b, 0)
    End Function

    ''' <summary>
    ''' Two-byte counterpart of LeggiUInt32Tif with the same byte-order rule; bytes 00 0F in a
    ''' big-endian file give 15.
    ''' </summary>
    Private Function LeggiUInt16Tif(ByVal br As BinaryReader, ByVal TipoTif As String) As UInt16
        Dim b() As Byte = br.ReadBytes(2)
        If TipoTif <> "II" Then Array.Reverse(b)
        Return BitConverter.ToUInt16(b, 0)
    End Function

#End Region

End Class
#End Region

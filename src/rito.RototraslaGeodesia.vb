' Rotates and translates a surveyed drawing through a dialog, and lists geographic coordinates for
' points measured by GPS. rototrasla2d3d fills Frm_RotoTraslazione with the document's live points
' and writes undo snapshots to var_global.MemUndo. When the transform type is 3 or 4 it also lets
' the user pick rasters. It then transforms existing points, plan elements and contours, or adds
' transformed copies as new points, and widens the drawing bounds held by the CalcR2S2D object as
' it goes. Each undo snapshot is opened with ReindirFileUndo and closed only after its count slot
' is patched. ElementiGeodesia reads each point's last GPS coordinate source from the fieldbook
' and shows latitude, longitude and altitude in a grid.
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.AppWindowIDs
Imports CubeDoc.Types
Imports CubeDoc
Imports CubeOfficeAppCore.frm_ElementiGeodesia
Imports AppShared
Imports AppSharedCS

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

    ''' <summary>
    ''' Runs the whole roto-translation in order: a first undo snapshot while the dialog is filled,
    ''' the dialog, the raster checks, further undo snapshots, the chosen transformations, and then
    ''' the refresh of layers and graphics. Cancelling the dialog or a confirmation leaves the
    ''' document unchanged.
    ''' </summary>
    Public Sub rototrasla2d3d() Implements CubeOfficeAppCore.RitoInterfaceDef.rototrasla2d3d
        '
        ' Rototraslazione nel 3D
        '
        Dim active_app_win As CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum
        ' The active window id is written into every undo header below, so the undo can be tied to
        ' the window it came from.
        active_app_win = getActiveWindow()

        Dim is_3d As Boolean
        is_3d = True
        ' Passing True opens the dialog in 3D mode, so the z coordinate is listed and transformed
        ' along with x and y.
        Dim roto_frm As New CubeOfficeAppCore.Frm_RotoTraslazione(is_3d)
        Dim ro As Integer
        Dim doc As CubeDoc.CubeDocument
        Dim pt As CubeDoc.CubePuntoTopo
        Dim pts As CubeDoc.CubePuntiTopo
        Dim r2s2d As CubeOfficeAppCore.CalcR2S2D
        Dim nn As Integer
        Dim x As Integer

        ' nn counts only non-deleted points, so it indexes both the grid rows and the LetturaRoto
        ' array, which grow together.
        nn = 0
        Dim raster As CubeDoc.CubeEntRaster
        Dim ar As Integer
        Dim rotparams As CubeOfficeAppCore.Frm_RotoTraslazione.RotoParamsType
        Dim program_survey As CubeDoc.CubeSurvey

        doc = var_global.getActiveDocument()

        pts = doc.GetPuntiTopo()

        r2s2d = CubeOfficeAppCore.AppReferences.RitoIntf.GetR2S2D()

        ' Any exception while the first snapshot and the point list are written ends that work
        ' early; execution still reaches the dialog with the rows added so far.
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Each undo snapshot has a header of two Shorts (a record code and the window id),
            ' followed by 4 bytes reserved for the record count. Two Shorts take 4 bytes, so the
            ' reserved slot always starts at offset 4, which the Seek(4, Begin) after the loop
            ' relies on.
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(CType(54, Short))
            var_global.MemUndo.Write(CType(active_app_win, Short))
            var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
            ar = 0

            Me.Cursor = Cursors.WaitCursor
            roto_frm.noClick = True

            ' Every point, deleted or not, goes into the undo snapshot, but only live points are
            ' shown in the grid and copied into LetturaRoto.
            For ro = 1 To pts.GetCount
                pt = pts.PointByIndex(ro)
                MemorizzaDatiUndoPuntiTopo(ar, pt, ro)

                If Not pt.IsDeleted() Then
                    roto_frm.DataGridViewPunti.Rows.Add()
                    nn = nn + 1
                    roto_frm.DataGridViewPunti.Rows(nn - 1).Cells(0).Value = CBool(False)
                    roto_frm.DataGridViewPunti.Rows(nn - 1).Cells(1).Value = pt.Nome
                    ' The grid shows values converted by ValueFromMeterToLocalUnit with four
                    ' decimals, while LetturaRoto keeps the unconverted pt.Pos values used in the
                    ' computation.
                    roto_frm.DataGridViewPunti.Rows(nn - 1).Cells(2).Value = ModUniMeasure.ValueFromMeterToLocalUnit(pt.Pos.x, "0.0000", 0)
                    roto_frm.DataGridViewPunti.Rows(nn - 1).Cells(3).Value = ModUniMeasure.ValueFromMeterToLocalUnit(pt.Pos.y, "0.0000", 0)
                    roto_frm.DataGridViewPunti.Rows(nn - 1).Cells(4).Value = ModUniMeasure.ValueFromMeterToLocalUnit(pt.Pos.z, "0.0000", 0)
                    ReDim Preserve roto_frm.LetturaRoto(nn - 1)
                    roto_frm.LetturaRoto(nn - 1).Nome = pt.Nome
                    roto_frm.LetturaRoto(nn - 1).Coordinate.x = pt.Pos.x
                    roto_frm.LetturaRoto(nn - 1).Coordinate.y = pt.Pos.y
                    roto_frm.LetturaRoto(nn - 1).Coordinate.z = pt.Pos.z
                End If

            Next ro
            ' The value of ar reached after the loop fills the reserved count slot. Closing
            ' MemUndo ends this snapshot, so the later snapshots must reopen it with
            ' ReindirFileUndo.
            var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
            var_global.MemUndo.Write(ar)
            var_global.MemUndo.Close()

            roto_frm.CtRoto = nn
            Me.Cursor = Cursors.Default
        Catch ex As Exception

        End Try

        ' Clearing sourceSurvey means that, unless the dialog sets one, program_survey stays
        ' Nothing and every live point is transformed.
        roto_frm.sourceSurvey = Nothing
        roto_frm.CartellaLavoroAttuale = var_global.CartellaLavoroAttuale

        ' With at least one live point the origin defaults to all topographic points; otherwise it
        ' defaults to reading from a file.
        If nn > 0 Then
            roto_frm.rdb_o_tuttiTopo.Checked = True
        Else
            roto_frm.rdb_o_file.Checked = True
        End If
        roto_frm.rdb_d_file.Checked = True

        roto_frm.cmb_listaRoto.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(70000)
        roto_frm.TipoIn = ""

        raster = doc.GetEntRaster()
        x = raster.GetCount()
        ' An Integer used as a condition is True for any nonzero value, so any raster in the
        ' document switches the dialog to raster mode.
        If x Then
            roto_frm.TipoIn = "rotoraster"
            roto_frm.cmb_listaRoto.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(70001)
        End If

        If roto_frm.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            roto_frm.Close()
            roto_frm.Dispose()
            Return
        End If

        rotparams = roto_frm.rotoParams

        var_global.CartellaLavoroAttuale = roto_frm.CartellaLavoroAttuale
        program_survey = roto_frm.sourceSurvey
        var_global.FileThpAperto = ""

        ' When rasters exist and the transform type is neither 3 nor 4, the user must confirm
        ' before going on, and answering No closes the dialog form without any change.
        If (raster.GetCount > 0) Then
            If (rotparams.TipoRoto <> CType(3, Short) And rotparams.TipoRoto <> CType(4, Short)) Then
                If MessageBox.Show(CubeOfficeAppCore.MsgLoaderImp.GetMsg(70002), CubeOfficeAppCore.MsgLoaderImp.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    roto_frm.Close()
                    roto_frm.Dispose()
                    Return
                End If
            End If

            If rotparams.TipoRoto = 3 Or rotparams.TipoRoto = 4 Then
                Dim selezionaRasterForm As New frm_selezionaRaster(doc)
                Dim rasterimage As Types.RasterImage

                ' Each raster gets one row, and its index ro - 1 matches the row just added. A
                ' raster is ticked by default only when both scale factors are exactly 1.0; any
                ' other raster starts unticked and gets the other label.
                selezionaRasterForm.DataGridViewRaster.Rows.Clear()
                Dim message As String
                message = ""

                For ro = 1 To raster.GetCount
                    rasterimage = raster.EntRasterByIndex(ro)

                    selezionaRasterForm.DataGridViewRaster.Rows.Add()
                    selezionaRasterForm.DataGridViewRaster.Rows(ro - 1).Cells(1).Value = rasterimage.FileRaster
                    If rasterimage.FattScalaX = 1.0F And rasterimage.FattScalaY = 1.0F Then
                        selezionaRasterForm.DataGridViewRaster.Rows(ro - 1).Cells(0).Value = CBool(True)
                        selezionaRasterForm.DataGridViewRaster.Rows(ro - 1).Cells(2).Value = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1619).ToUpper
                    Else
                        selezionaRasterForm.DataGridViewRaster.Rows(ro - 1).Cells(0).Value = CBool(False)
                        selezionaRasterForm.DataGridViewRaster.Rows(ro - 1).Cells(2).Value = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1618).ToUpper
                    End If
                Next ro

                If x > 0 Then
                    ' The eight transform values ValR(0..7) are copied into the one-based
                    ' vtna(1..8), so ValR(k) lands in vtna(k + 1).
                    For ro = 1 To 8
                        selezionaRasterForm.vtna(ro) = rotparams.ValR(ro - 1)
                    Next ro

                    selezionaRasterForm.AlmenoUno = x
                    selezionaRasterForm.TipoRoto = rotparams.TipoRoto
                    selezionaRasterForm.ShowDialog()
                    ' The selection form reports cancellation through the global Annulla flag
                    ' rather than through its dialog result, so both forms are released and the
                    ' method exits before anything is written.
                    If CubeOfficeAppCore.var_global.Annulla Then
                        selezionaRasterForm.Close()
                        selezionaRasterForm.Dispose()
                        roto_frm.Close()
                        roto_frm.Dispose()
                        Exit Sub
                    End If
                    ' After the dialog, AlmenoUno holds the number of selected rasters. Zero
                    ' triggers a confirmation, and answering No jumps to L0, which skips every
                    ' transformation and the graphics refresh.
                    x = selezionaRasterForm.AlmenoUno
                    If x = 0 Then
                        message = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2648)
                    End If
                Else
                    message = CubeOfficeAppCore.MsgLoaderImp.GetMsg(2649)
                End If

                If x = 0 Then
                    message = message & " - " & CubeOfficeAppCore.MsgLoaderImp.GetMsg(2650)
                    If MessageBox.Show(message, CubeOfficeAppCore.MsgLoaderImp.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        selezionaRasterForm.Close()
                        selezionaRasterForm.Dispose()
                        roto_frm.Close()
                        roto_frm.Dispose()
                        GoTo L0
                    End If
                End If

                selezionaRasterForm.Close()
                selezionaRasterForm.Dispose()

            End If
        End If


        ' These two snapshots are taken before any coordinate changes, so they hold the state that
        ' undo restores. The plan-element snapshot is written first, and the points snapshot
        ' follows with its own record code.
        If roto_frm.RototraslaElementiCAD Or roto_frm.RototraslaPunti Then
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(CType(97, Short))
            var_global.MemUndo.Write(CType(active_app_win, Short))
            var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
            ar = 0

            Dim cads As CubeDoc.CubeEntDisPianta = doc.GetEntDisPianta()
            Dim cad As Disegno
            For ro = 1 To cads.GetCount()
                cad = cads.EntDisPiantaByIndex(ro)
                ' The element is stored for undo before its selection is changed. Every element,
                ' deleted or not, keeps its layer and is deselected.
                MemorizzaDatiUndoCAD(ar, cad, ro)
                cad.Sel = False
            Next ro

            var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
            var_global.MemUndo.Write(ar)
            var_global.MemUndo.Close()

            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(CType(98, Short))
            var_global.MemUndo.Write(CType(active_app_win, Short))
            var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
            ar = 0

            ' Unlike the first snapshot, this pass takes points only and shows nothing in the
            ' grid; it records every point again.
            For ro = 1 To pts.GetCount
                pt = pts.PointByIndex(ro)
                MemorizzaDatiUndoPuntiTopo(ar, pt, ro)
            Next ro

            var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
            var_global.MemUndo.Write(ar)
            var_global.MemUndo.Close()

        End If

        If roto_frm.RototraslaElementiCAD Then
            Dim boundsinitialized As Boolean
            Dim aggiustaquote As Boolean
            Dim x0 As Double
            Dim y0 As Double
            Dim z0 As Double
            Dim co3d As Types.co3d
            Dim contorni As CubeDoc.CubeContorni
            Dim ent As CubeDoc.CubeEntDisPianta
            Dim contorno As CubeDoc.Contorno
            Dim cad As Disegno
            Dim nc As Integer
            Dim nnc As Integer
            Dim iv As Integer
            Dim cont As Integer

            ' boundsinitialized = True means the bounds have not yet been reset. The first
            ' transformed coordinate replaces the old bounds with a zero-size box, and each later
            ' one only widens it. The flag carries over from the points to the plan elements, so
            ' the reset happens once in this branch.
            boundsinitialized = True
            aggiustaquote = roto_frm.Aggiustaquote

            For ro = 1 To pts.GetCount
                pt = pts.PointByIndex(ro)

                If Not pt.IsDeleted() Then
                    ' With no survey chosen every live point is moved; otherwise only points that
                    ' reference program_survey are moved.
                    If (IsNothing(program_survey) OrElse pt.DoesReferenceThisSurvey(program_survey)) Then
                        x0 = pt.Pos.x
                        y0 = pt.Pos.y
                        z0 = pt.Pos.z
                        ' rotparams.rototraslaPunto turns each original coordinate into its new
                        ' value; the aggiustaquote flag from the dialog is passed along with every
                        ' point.
                        co3d = rotparams.rototraslaPunto(x0, y0, z0, aggiustaquote)

                        pt.AddFixedCoords(False, co3d.x, co3d.y, co3d.z)
                        If boundsinitialized Then
                            r2s2d.SetDwgRealBounds(co3d.as_co2d(), co3d.as_co2d())
                            boundsinitialized = False
                        End If
                        r2s2d.IncludeInDwgBounds(co3d.x, co3d.y)
                    End If
                End If

            Next ro

            contorni = doc.GetContorni()

            ent = doc.GetEntDisPianta()
            doc.GetRefSys()
            nc = ent.GetCount()
            nnc = contorni.GetCount()

            ' Deleted elements and special vertices keep their coordinates; every other vertex is
            ' transformed and counts toward the drawing bounds.
            For iv = 1 To nc
                cad = ent.EntDisPiantaByIndex(iv)
                If Not cad.IsDeleted Then
                    For cont = 1 To cad.Num
                        If Not cad.IsSpecialVertex(cont) Then
                            x0 = cad.VertexCoords(cont).x
                            y0 = cad.VertexCoords(cont).y
                            z0 = cad.VertexCoords(cont).z
                            co3d = rotparams.rototraslaPunto(x0, y0, z0, aggiustaquote)
                            cad.SetVertexCoords(cont, co3d.x, co3d.y, co3d.z)
                            If boundsinitialized Then
                                r2s2d.SetDwgRealBounds(co3d.x, co3d.y, co3d.x, co3d.y)
                                boundsinitialized = False
                            Else
                                r2s2d.IncludeInDwgBounds(co3d.x, co3d.y)
                            End If
                        End If
                    Next cont
                End If
            Next iv

            ' Contour vertices are transformed the same way but are not added to the drawing
            ' bounds.
            For cont = 1 To nnc
                contorno = contorni.ContornoByIndex(cont)
                For iv = 1 To contorno.NumV
                    x0 = contorno.vertex(iv).x
                    y0 = contorno.vertex(iv).y
                    z0 = contorno.vertex(iv).z
                    co3d = rotparams.rototraslaPunto(x0, y0, z0, aggiustaquote)
                    contorno.vertex(iv) = co3d
                Next iv
            Next cont

        End If

        ' This branch adds transformed copies as new points and does not move the existing ones.
        ' Their style comes from the last point in the list at this moment, or from fixed defaults
        ' on the "NewPoint" layer when there are no points at all.
        If roto_frm.RototraslaPunti Then
            Dim lay As Short
            Dim label As String
            Dim dim_testo As Short
            Dim offsetX As Double
            Dim offsetY As Double
            Dim coloreSimb As Short
            Dim coloreTesto As Short
            Dim simbolo As Short
            Dim dimSimbolo As Double
            Dim boundsinitialized As Boolean
            Dim p As CubeDoc.CubePuntoTopo
            Dim pnt As CubeDoc.CubePuntoTopo

            boundsinitialized = True
            If pts.GetCount() = 0 Then
                lay = CubeOfficeAppCore.InOutData.LayerByName("NewPoint", True, False)
                label = "Arial"
                dim_testo = 4
                coloreSimb = CType(1, Short)
                coloreTesto = CType(7, Short)
                dimSimbolo = CDbl(2)
                offsetX = CType(1.1, Double)
                offsetY = CType(2 / 3, Double)
                simbolo = 1
            Else
                p = pts.PointByIndex(pts.GetCount)
                lay = p.Layer

                label = p.NomeFont
                dim_testo = CType(p.HFont, Short)
                offsetX = p.OffsetX
                offsetY = p.OffsetY
                coloreSimb = p.ColoreSimb
                coloreTesto = p.ColoreTxt
                dimSimbolo = p.DimSimb
                simbolo = p.Simbolo
                ' When points already exist, the current bounds are kept and only widened; a reset
                ' happens only when the new points are the first ones in the document.
                boundsinitialized = False
            End If

            ' Each of the CtRoto entries in LetturaRoto becomes a new point placed at its
            ' CoordinateNew. For example, the name "P12" with RpostNome "_r" asks for "P12_r", and
            ' the name is requested through AddNewPointWithUniqueName.
            For ro = 1 To roto_frm.CtRoto

                Dim sName As String = roto_frm.LetturaRoto(ro - 1).Nome & roto_frm.RpostNome
                pnt = pts.AddNewPointWithUniqueName(sName, True, -1)
                pnt.AddFixedCoords(False, roto_frm.LetturaRoto(ro - 1).CoordinateNew)

                pnt.Code = ""
                pnt.Descrizione = ""
                pnt.Tipo = CubeDoc.PuntoTopoTypeEnum.Generico

                pnt.Layer = lay
                pnt.Risorsa = ""
                pnt.NomeFont = label
                pnt.HFont = dim_testo
                pnt.OffsetX = CType(offsetX, Single)
                pnt.OffsetY = CType(offsetY, Single)
                pnt.ColoreTxt = coloreTesto
                pnt.ColoreSimb = coloreSimb
                pnt.DimSimb = CType(dimSimbolo, Single)
                pnt.RotSimb = CType(0, Single)

                pnt.Simbolo = simbolo
                pnt.sqmE = 0
                pnt.sqmN = 0
                pnt.sqmZ = 0
                pnt.Sel = False
                pnt.Etichetta = "[nome]"

                If boundsinitialized Then
                    r2s2d.SetDwgRealBounds(pnt.Pos.as_co2d(), pnt.Pos.as_co2d())
                    boundsinitialized = False
                End If
                ' Bounds are widened by the symbol size on both sides. For example, a point at
                ' (100, 50) with dimSimbolo 2 adds the corners (98, 48) and (102, 52).
                r2s2d.IncludeInDwgBounds(pnt.Pos.x - dimSimbolo, pnt.Pos.y - dimSimbolo)
                r2s2d.IncludeInDwgBounds(pnt.Pos.x + dimSimbolo, pnt.Pos.y + dimSimbolo)
            Next ro

            CubeOfficeAppCore.AppReferences.RitoIntf.FattoreScalaPixel2D(True)
        End If

        ' The layer list, project data and graphics are refreshed after all changes, and the
        ' completion command is sent last.
        PopolaListaLayer()

        AggiornaAutoGestioneProgetto()

        RigeneraGrafica(False)

        InviaComando(CubeOfficeAppCore.MsgLoaderImp.GetMsg(1088), True)

        roto_frm.Close()
        roto_frm.Dispose()

' The label is reached by falling through after a normal run, or by GoTo when the user declines to
' continue without a selected raster.
L0:
    End Sub

    ''' <summary>
    ''' Sends the localized command text to InviaComando with False as its second argument.
    ''' </summary>
    Private Sub imp_Rito_RibbonButtonDownloadLevel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InviaComando(CubeOfficeAppCore.MsgLoaderImp.GetMsg(2653), False)
    End Sub

    ''' <summary>
    ''' Forwards the localized command for this button to InviaComando, as the other ribbon handlers
    ''' do.
    ''' </summary>
    Private Sub RibbonButtonLivellazioneTrigonometrica_Click(sender As Object, e As EventArgs) Handles RibbonButtonLivellazioneTrigonometrica.Click
        InviaComando(CubeOfficeAppCore.MsgLoaderImp.GetMsg(2602), False)
    End Sub

    Private Sub RibbonButtonLivellazioneGeometrica_Click(sender As Object, e As EventArgs) Handles RibbonButtonLivellazioneGeometrica.Click
        InviaComando(CubeOfficeAppCore.MsgLoaderImp.GetMsg(2603), False)

    End Sub

    ''' <summary>
    ''' Lists each live point that has a GPS coordinate source, with a one-based row number, name,
    ''' latitude, longitude, altitude and code. The row counter LineeGrigliaGeografiche is reset
    ''' first and then increases with each row added.
    ''' </summary>
    Public Sub ElementiGeodesia()
        'visualizza le informazioni geografiche (lat. long. quota) dei punti rilevati con GPS
        Dim elemgeodesiaform As New CubeOfficeAppCore.frm_ElementiGeodesia

        Dim doc As CubeDoc.CubeDocument
        doc = var_global.getActiveDocument

        Dim layers As CubeDoc.CubeLayers = doc.GetLayers()

        Me.Cursor = Cursors.WaitCursor
        Dim pts As CubeDoc.CubePuntiTopo

        pts = doc.GetPuntiTopo

        elemgeodesiaform.DataGridViewGeografiche.Rows.Clear()
        elemgeodesiaform.LineeGrigliaGeografiche = 0

        Dim i As Integer
        Dim n As Integer

        n = pts.GetCount

        Dim fieldbook As CubeDoc.CubeFieldbook

        fieldbook = doc.GetFieldbook()

        Dim pt As CubeDoc.CubePuntoTopo
        Dim lastsgs As Integer

        Dim uid As Long

        Dim co_geo As Types.co3g

        For i = 1 To n
            pt = pts.PointByIndex(i)
            layers.LayerByIndex(pt.Layer)
            If Not pt.IsDeleted Then
                ' A point qualifies only when its Tipo is not below zero and a GPS coordinate
                ' source is found; a negative lastsgs means there is none.
                If pt.Tipo > -1 Then
                    lastsgs = pt.FindLastCoordSourceOfTypeGPS
                    If lastsgs >= 0 Then
                        uid = pt.GetCoordSourceUID(lastsgs)
                        ' The last GPS source is looked up by UID. A direct-point station source
                        ' reads from the fieldbook's GPS station, and any other GPS source reads
                        ' from the baseline; either way co_geo receives degrees at ground level.
                        If pt.GetCoordSourceType(lastsgs) = PointCoordSourceType.GPS_Station_coordinates_from_DirectPoint Then
                            Dim sgs As CubeDoc.CubeBaseGPSStation = fieldbook.GPSStationByUIDValue(uid)
                            sgs.GetGeogDegAtGround(co_geo)
                        Else
                            Dim sgb As CubeDoc.CubeGPSBaseline = fieldbook.GPSBaselineByUIDValue(uid)
                            Dim sgs As CubeDoc.CubeBaseGPSStation = sgb.GetGPSStation()
                            sgb.GetGeogDegAtGround(co_geo)
                        End If
                        Dim lat As String = ""
                        Dim lon As String = ""
                        ' Latitude and longitude are turned into display strings by
                        ' EstraeStringheLatLong, while the altitude is formatted with
                        ' var_global.dec_quota decimals.
                        RefSystemDatum.Geodesia.EstraeStringheLatLong(co_geo.Lat, lat, co_geo.Lon, lon)

                        elemgeodesiaform.DataGridViewGeografiche.Rows.Add()
                        elemgeodesiaform.LineeGrigliaGeografiche += 1
                        elemgeodesiaform.DataGridViewGeografiche.Rows(elemgeodesiaform.LineeGrigliaGeografiche - 1).Cells(0).Value = elemgeodesiaform.LineeGrigliaGeografiche.ToString
                        elemgeodesiaform.DataGridViewGeografiche.Rows(elemgeodesiaform.LineeGrigliaGeografiche - 1).Cells(1).Value = pt.Nome
                        elemgeodesiaform.DataGridViewGeografiche.Rows(elemgeodesiaform.LineeGrigliaGeografiche - 1).Cells(2).Value = lat
                        elemgeodesiaform.DataGridViewGeografiche.Rows(elemgeodesiaform.LineeGrigliaGeografiche - 1).Cells(3).Value = lon
                        elemgeodesiaform.DataGridViewGeografiche.Rows(elemgeodesiaform.LineeGrigliaGeografiche - 1).Cells(4).Value = NumFormat.MyOutFormat(co_geo.Alt, var_global.dec_quota, 0)
                        elemgeodesiaform.DataGridViewGeografiche.Rows(elemgeodesiaform.LineeGrigliaGeografiche - 1).Cells(5).Value = pt.Code

                        Try
                            pt.GetLastReferencedSurvey.ToString()
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        Next i
        ' The label shows the open file name only when at least one row was listed, and keeps its
        ' default text otherwise.
        If elemgeodesiaform.LineeGrigliaGeografiche > 0 Then elemgeodesiaform.lbl_tipoPunti.Text = var_global.FileThpAperto
        Me.Cursor = Cursors.Default
        elemgeodesiaform.ShowDialog()
        elemgeodesiaform.Dispose()

    End Sub

End Class

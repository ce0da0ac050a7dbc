' Loads every live topographic point of the active document into a coordinate conversion dialog:
' one grid of planar coordinates, plus a grid of ground geographic coordinates for points that
' have a GPS source, each with matching result arrays kept on the form. When the dialog returns
' OK, two form flags decide what is applied. SostituisceLavoro first saves an undo record,
' switches the document to the destination reference system, and writes CoordinateModificate back
' onto points matched by name, or onto new points. Nuovolavoro clears the job and rebuilds it as
' one new survey, with one GPS station and a baseline per planar result. The two flags are tested
' independently, so both paths can run one after the other, and both iterate over the row counts
' gathered at load time.
Imports System.Math
Imports CubeOfficeAppCore.var_global
Imports CubeOfficeAppCore.var_globalGPS
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

    ''' <summary>
    ''' Fills the form from the document, shows it modally, and then applies its result; the wait
    ''' cursor covers only the loading phase and is reset just before ShowDialog.
    ''' </summary>
    Public Sub ConversioneCoordinate()
        Dim frm_Conv As ConversioneCoordinate.Frm_ConversioneCoordinate = New ConversioneCoordinate.Frm_ConversioneCoordinate
        Dim doc As CubeDoc.CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument
        Dim lay As CubeDoc.CubeLayers
        lay = doc.GetLayers()
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim puntiTopo As CubeDoc.CubePuntiTopo
        puntiTopo = doc.GetPuntiTopo()
        ' Both grids are emptied and then pre-filled with LineeGrigliaBaseGeog and
        ' LineeGrigliaBaseCart numbered rows; the loading loop reuses these rows and adds a new
        ' one only past that base count.
        frm_Conv.DataGridViewGeografiche.Rows.Clear()
        frm_Conv.DataGridViewCartesiane.Rows.Clear()
        Dim num As Integer
        Dim FB As CubeDoc.CubeFieldbook
        Dim sv As Integer
        Dim prs0 As CubeDoc.CubeRefSys.RefSysParams
        Dim refsys0 As CubeDoc.CubeRefSys
        Dim prs1 As CubeDoc.CubeRefSys.RefSysParams
        Dim k1 As Integer
        For k1 = 1 To frm_Conv.LineeGrigliaBaseGeog
            frm_Conv.DataGridViewGeografiche.Rows.Add()
            frm_Conv.DataGridViewGeografiche.Rows(k1 - 1).Cells(1).Value = CStr(k1)
        Next
        For k1 = 1 To frm_Conv.LineeGrigliaBaseCart
            frm_Conv.DataGridViewCartesiane.Rows.Add()
            frm_Conv.DataGridViewCartesiane.Rows(k1 - 1).Cells(1).Value = CStr(k1)
        Next
        ' num is the raw point count, deleted points included, and later decides whether the job
        ' was empty.
        num = puntiTopo.GetCount()
        frm_Conv.LineeGrigliaCartesiane = 0
        frm_Conv.LineeGrigliaGeografiche = 0
        FB = doc.GetFieldbook()
        Dim lidx0 As Integer
        For lidx0 = 1 To num
            Dim topoPoint1 As CubeDoc.CubePuntoTopo
            topoPoint1 = puntiTopo.PointByIndex(lidx0)
            lay.LayerByIndex(topoPoint1.Layer)
            ' Only points that are not deleted and have Tipo greater than -1 are listed; the same
            ' filter is used again when matching names for write-back.
            If topoPoint1.IsDeleted() = False And topoPoint1.Tipo > -1 Then
                frm_Conv.LineeGrigliaCartesiane += 1
                ' The label and DoEvents run only when the counter is an exact multiple of 10000,
                ' e.g. 20000/10000 - Int(2) = 0, so very large jobs keep the UI alive without
                ' refreshing on every point.
                If frm_Conv.LineeGrigliaCartesiane / 10000 - Int(frm_Conv.LineeGrigliaCartesiane / 10000) = 0 Then
                    frm_Conv.lbl_conteggioCartesiane.Text = CStr(frm_Conv.LineeGrigliaCartesiane)
                    Application.DoEvents()
                End If
                ' The counter has already been incremented, so with a base of 100 rows, point 101
                ' adds a row and writes into row index 100.
                If frm_Conv.LineeGrigliaCartesiane > frm_Conv.LineeGrigliaBaseCart Then frm_Conv.DataGridViewCartesiane.Rows.Add()
                frm_Conv.DataGridViewCartesiane.Rows(frm_Conv.LineeGrigliaCartesiane - 1).Cells(1).Value = CStr(frm_Conv.LineeGrigliaCartesiane)
                frm_Conv.DataGridViewCartesiane.Rows(frm_Conv.LineeGrigliaCartesiane - 1).Cells(2).Value = topoPoint1.Nome
                frm_Conv.DataGridViewCartesiane.Rows(frm_Conv.LineeGrigliaCartesiane - 1).Cells(3).Value = AppSharedCS.NumFormat.MyOutFormat(topoPoint1.Pos.x, CubeOfficeAppCore.var_global.dec_coord, 0)
                frm_Conv.DataGridViewCartesiane.Rows(frm_Conv.LineeGrigliaCartesiane - 1).Cells(4).Value = AppSharedCS.NumFormat.MyOutFormat(topoPoint1.Pos.y, CubeOfficeAppCore.var_global.dec_coord, 0)
                frm_Conv.DataGridViewCartesiane.Rows(frm_Conv.LineeGrigliaCartesiane - 1).Cells(5).Value = AppSharedCS.NumFormat.MyOutFormat(topoPoint1.Pos.z, CubeOfficeAppCore.var_global.dec_quota, 0)
                frm_Conv.DataGridViewCartesiane.Rows(frm_Conv.LineeGrigliaCartesiane - 1).Cells(6).Value = topoPoint1.Code
                ' Each result array grows by one element per listed point, so element k-1 always
                ' matches grid row k and the counter doubles as the array length.
                ReDim Preserve frm_Conv.RisultatiCartesiane(frm_Conv.LineeGrigliaCartesiane - 1)
                frm_Conv.RisultatiCartesiane(frm_Conv.LineeGrigliaCartesiane - 1).Nome = topoPoint1.Nome
                frm_Conv.RisultatiCartesiane(frm_Conv.LineeGrigliaCartesiane - 1).Info = topoPoint1.Code
                ' The planar origin and modified coordinates start out equal; the geographic
                ' CoordinateProvvisorie slot is zeroed and is later read as Lat/Lon/Alt when
                ' building GPS baselines and the station.
                frm_Conv.RisultatiCartesiane(frm_Conv.LineeGrigliaCartesiane - 1).CoordinateOrigine = topoPoint1.Pos
                frm_Conv.RisultatiCartesiane(frm_Conv.LineeGrigliaCartesiane - 1).CoordinateModificate = topoPoint1.Pos
                frm_Conv.RisultatiCartesiane(frm_Conv.LineeGrigliaCartesiane - 1).CoordinateProvvisorie.Lat = 0.0#
                frm_Conv.RisultatiCartesiane(frm_Conv.LineeGrigliaCartesiane - 1).CoordinateProvvisorie.Lon = 0.0#
                frm_Conv.RisultatiCartesiane(frm_Conv.LineeGrigliaCartesiane - 1).CoordinateProvvisorie.Alt = 0.0#
                ReDim Preserve frm_Conv.ArrayCartesiane(frm_Conv.LineeGrigliaCartesiane - 1)
                frm_Conv.ArrayCartesiane(frm_Conv.LineeGrigliaCartesiane - 1).Nome = topoPoint1.Nome
                frm_Conv.ArrayCartesiane(frm_Conv.LineeGrigliaCartesiane - 1).Info = topoPoint1.Code
                frm_Conv.ArrayCartesiane(frm_Conv.LineeGrigliaCartesiane - 1).Coordinate = frm_Conv.RisultatiCartesiane(frm_Conv.LineeGrigliaCartesiane - 1).CoordinateOrigine
                Dim src As Integer
                ' A point is flagged isBaseStation if any of its coordinate sources is a GPS base
                ' station, not only its last one.
                For src = 0 To topoPoint1.GetCoordSourcesCount() - 1
                    '8.68.b3 21/01/2011 nuova gestione sorgenti coordinate, usa enumerazione
                    If topoPoint1.GetCoordSourceType(src) = CubeDoc.PointCoordSourceType.GPS_BaseStation Then
                        frm_Conv.RisultatiCartesiane(frm_Conv.LineeGrigliaCartesiane - 1).isBaseStation = True
                    End If
                Next
                Dim isOnGround As Boolean = False
                Dim iLastGPSPos As Integer
                ' A negative index means the point has no GPS source, so it is listed only in the
                ' planar grid; the geographic count can therefore never exceed the planar one.
                iLastGPSPos = topoPoint1.FindLastCoordSourceOfTypeGPS()
                If iLastGPSPos >= 0 Then isOnGround = True
                If isOnGround = True Then
                    Dim uid As Int64 = topoPoint1.GetCoordSourceUID(iLastGPSPos)
                    Dim gp As CubeDoc.Types.co3g
                    ' The ground latitude, longitude and altitude come from the station record
                    ' when the last GPS source is a base station, and otherwise from the baseline
                    ' found by the same UID in the fieldbook.
                    If topoPoint1.GetCoordSourceType(iLastGPSPos) = CubeDoc.PointCoordSourceType.GPS_BaseStation Then
                        Dim uu0 As CubeDoc.CubeGPSStation
                        uu0 = FB.GPSStationByUIDValue(uid)
                        uu0.GetGeogDegAtGround(gp)
                    Else
                        Dim uu As CubeDoc.CubeGPSBaseline
                        uu = FB.GPSBaselineByUIDValue(uid)
                        uu.GetGPSStation()
                        uu.GetGeogDegAtGround(gp)
                    End If
                    Dim latstringa0 As String = ""
                    Dim lonstringa0 As String = ""
                    ' Formats gp.Lat and gp.Lon into the strings shown in the latitude and
                    ' longitude columns; the altitude is formatted separately with dec_quota
                    ' decimals.
                    RefSystemDatum.Geodesia.EstraeStringheLatLong(gp.Lat, latstringa0, gp.Lon, lonstringa0)

                    'AGGIUNTO 20/09/2011
                    frm_Conv.LineeGrigliaGeografiche += 1
                    ' Geographic rows use the same 10000-step refresh and base-row growth as the
                    ' planar grid.
                    If frm_Conv.LineeGrigliaGeografiche / 10000 - Int(frm_Conv.LineeGrigliaGeografiche / 10000) = 0 Then
                        frm_Conv.lbl_conteggioGeografiche.Text = CStr(frm_Conv.LineeGrigliaGeografiche)
                        Application.DoEvents()
                    End If
                    If frm_Conv.LineeGrigliaGeografiche > frm_Conv.LineeGrigliaBaseGeog Then frm_Conv.DataGridViewGeografiche.Rows.Add()
                    frm_Conv.DataGridViewGeografiche.Rows(frm_Conv.LineeGrigliaGeografiche - 1).Cells(1).Value = CStr(frm_Conv.LineeGrigliaGeografiche)
                    frm_Conv.DataGridViewGeografiche.Rows(frm_Conv.LineeGrigliaGeografiche - 1).Cells(2).Value = topoPoint1.Nome
                    frm_Conv.DataGridViewGeografiche.Rows(frm_Conv.LineeGrigliaGeografiche - 1).Cells(3).Value = latstringa0
                    frm_Conv.DataGridViewGeografiche.Rows(frm_Conv.LineeGrigliaGeografiche - 1).Cells(4).Value = lonstringa0
                    frm_Conv.DataGridViewGeografiche.Rows(frm_Conv.LineeGrigliaGeografiche - 1).Cells(5).Value = AppSharedCS.NumFormat.MyOutFormat(gp.Alt, CubeOfficeAppCore.var_global.dec_quota, 0)
                    frm_Conv.DataGridViewGeografiche.Rows(frm_Conv.LineeGrigliaGeografiche - 1).Cells(6).Value = topoPoint1.Code
                    Dim Rilievo2 As String
                    ' If GetLastReferencedSurvey throws, or returns Nothing so that ToString
                    ' throws, the survey column is left empty instead of aborting the load.
                    Try
                        Rilievo2 = topoPoint1.GetLastReferencedSurvey().ToString()
                    Catch ex2 As Exception
                        Rilievo2 = ""
                    End Try
                    'CONTROLLO CODICE 
                    frm_Conv.DataGridViewGeografiche.Rows(frm_Conv.LineeGrigliaGeografiche - 1).Cells(7).Value = Rilievo2
                    ' The geographic result mirrors the planar one: gp is kept as both origin and
                    ' modified coordinates, and the planar provisional slot is zeroed.
                    ReDim Preserve frm_Conv.RisultatiGeografiche(frm_Conv.LineeGrigliaGeografiche - 1)
                    frm_Conv.RisultatiGeografiche(frm_Conv.LineeGrigliaGeografiche - 1).Nome = topoPoint1.Nome
                    frm_Conv.RisultatiGeografiche(frm_Conv.LineeGrigliaGeografiche - 1).Info = topoPoint1.Code
                    frm_Conv.RisultatiGeografiche(frm_Conv.LineeGrigliaGeografiche - 1).CoordinateOrigine = gp
                    frm_Conv.RisultatiGeografiche(frm_Conv.LineeGrigliaGeografiche - 1).CoordinateModificate = gp
                    frm_Conv.RisultatiGeografiche(frm_Conv.LineeGrigliaGeografiche - 1).CoordinateProvvisorie.x = 0.0#
                    frm_Conv.RisultatiGeografiche(frm_Conv.LineeGrigliaGeografiche - 1).CoordinateProvvisorie.y = 0.0#
                    frm_Conv.RisultatiGeografiche(frm_Conv.LineeGrigliaGeografiche - 1).CoordinateProvvisorie.z = 0.0#
                    ReDim Preserve frm_Conv.ArrayGeografiche(frm_Conv.LineeGrigliaGeografiche - 1)
                    frm_Conv.ArrayGeografiche(frm_Conv.LineeGrigliaGeografiche - 1).Nome = topoPoint1.Nome
                    frm_Conv.ArrayGeografiche(frm_Conv.LineeGrigliaGeografiche - 1).Info = topoPoint1.Code
                    frm_Conv.ArrayGeografiche(frm_Conv.LineeGrigliaGeografiche - 1).Coordinate = frm_Conv.RisultatiGeografiche(frm_Conv.LineeGrigliaGeografiche - 1).CoordinateOrigine

                    ' The first point with a GPS position becomes the form's LatRif/LonRif
                    ' reference.
                    If frm_Conv.LineeGrigliaGeografiche = 1 Then
                        frm_Conv.LatRif = gp.Lat
                        frm_Conv.LonRif = gp.Lon
                    End If

                End If
            End If
        Next

        ' The final totals are written here because the in-loop update fires only on multiples of
        ' 10000.
        If frm_Conv.LineeGrigliaCartesiane > 0 Then
            frm_Conv.lbl_conteggioCartesiane.Text = CStr(frm_Conv.LineeGrigliaCartesiane)
            frm_Conv.txt_filecartesiane.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(75034)
        Else
            frm_Conv.txt_filecartesiane.Text = ""
        End If
        If frm_Conv.LineeGrigliaGeografiche > 0 Then
            frm_Conv.lbl_conteggioGeografiche.Text = CStr(frm_Conv.LineeGrigliaGeografiche)
            frm_Conv.txt_filegeografiche.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(75034)
        Else
            frm_Conv.txt_filegeografiche.Text = ""
        End If


        If frm_Conv.LineeGrigliaGeografiche > 0 Then
            frm_Conv.lbl_conteggioGeografiche.Text = CStr(frm_Conv.LineeGrigliaGeografiche)
            frm_Conv.txt_filegeografiche.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(75034)
        Else
            frm_Conv.txt_filegeografiche.Text = ""
        End If
        ' The working folder is passed to the form and copied back after OK, so a folder the user
        ' picks persists in the global.
        frm_Conv.CartellaLavoroAttuale = CubeOfficeAppCore.var_global.CartellaLavoroAttuale
        ' prs0 takes the parameters of a freshly built CubeRefSys, with only refSysType copied
        ' from the document's parameters prs1; prs0 is what the document is set to when the user
        ' answers Yes to the question asked by either branch.
        Dim refsys As CubeDoc.CubeRefSys = New CubeDoc.CubeRefSys
        prs0 = refsys.GetRefSysParams(True)

        refsys0 = doc.GetRefSys()
        prs1 = refsys0.GetRefSysParams(True)
        prs0.refSysType = prs1.refSysType
        refsys.SetRefSysParams(prs1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' Any result other than OK disposes the form and returns without applying either branch.
        If frm_Conv.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then

            frm_Conv.Close()
            frm_Conv.Dispose()
            Exit Sub
        End If

        CubeOfficeAppCore.var_global.CartellaLavoroAttuale = frm_Conv.CartellaLavoroAttuale

        ' This branch keeps the current job and writes the dialog's planar results into it.
        If frm_Conv.SostituisceLavoro Then
            If MessageBox.Show(CubeOfficeAppCore.MsgLoaderImp.GetMsg(2547), CubeOfficeAppCore.MsgLoaderImp.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                prs1.refSysType = prs0.refSysType
                refsys0.SetRefSysParams(prs0)
                'esegue operazione README su UNDO
                InviaComando(CubeOfficeAppCore.MsgLoaderImp.GetMsg(1079), True)
            End If

            ' The undo stream is written before any point changes, so it captures the coordinates
            ' as they were: a short 31S, the active window as a short, then a 4-byte gap for the
            ' record count.
            Dim activeWd As CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum
            activeWd = Me.getActiveWindow()
            Dim prs2 As CubeDoc.CubeRefSys.RefSysParams
            ' The destination reference system chosen in the dialog replaces the document's
            ' parameters before any coordinate is written.
            prs2 = frm_Conv.SistemaRiferimentoDestinazione.GetRefSysParams(True)
            prs1.refSysType = prs2.refSysType
            refsys0.SetRefSysParams(prs2)
            CubeOfficeAppCore.var_global.ReindirFileUndo()
            CubeOfficeAppCore.var_global.MemUndo.Write(31S)
            CubeOfficeAppCore.var_global.MemUndo.Write(CShort(activeWd))
            CubeOfficeAppCore.var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
            Dim TotRipetizioni As Integer = 0
            ' MemorizzaDatiUndoPuntiTopo is called for every point index, deleted ones included,
            ' and accumulates the record total in TotRipetizioni.
            For j As Integer = 1 To puntiTopo.GetCount
                Dim TopoPointJ As CubeDoc.CubePuntoTopo
                TopoPointJ = puntiTopo.PointByIndex(j)
                MemorizzaDatiUndoPuntiTopo(TotRipetizioni, TopoPointJ, j)
            Next
            ' Offset 4 is just past the two 2-byte shorts, so the Integer count fills the gap
            ' reserved earlier; the stream is closed only after this patch.
            CubeOfficeAppCore.var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
            CubeOfficeAppCore.var_global.MemUndo.Write(TotRipetizioni)
            CubeOfficeAppCore.var_global.MemUndo.Close()

            FattoMinMax = False

            ' num is captured before any points are added, so PointByIndex(num) below stays the
            ' last pre-existing point even after new ones are appended.
            num = puntiTopo.GetCount

            Dim accum As CubeOfficeAppCore.CalcR2S2D = CubeOfficeAppCore.AppReferences.RitoIntf.GetR2S2D()

            ' Each planar result is matched by exact name against live points; the first match
            ' receives CoordinateModificate as new fixed coordinates and the search stops there.
            For k As Integer = 1 To frm_Conv.LineeGrigliaCartesiane

                Dim is_in_basefile As Boolean = False
                For j As Integer = 1 To num
                    Dim TopoPointJ As CubeDoc.CubePuntoTopo
                    TopoPointJ = puntiTopo.PointByIndex(j)
                    lay.LayerByIndex(TopoPointJ.Layer)
                    If TopoPointJ.IsDeleted() = False And TopoPointJ.Tipo > -1 Then
                        If TopoPointJ.Nome = frm_Conv.RisultatiCartesiane(k - 1).Nome Then

                            TopoPointJ.AddFixedCoords(False, frm_Conv.RisultatiCartesiane(k - 1).CoordinateModificate)
                            is_in_basefile = True
                            Exit For
                        End If
                    End If
                Next

                ' If no point matches, a new point is created. Its display style and layer are
                ' copied from the point at index num, the last point before any additions;
                ' with no point before (num = 0) it keeps its own.
                If is_in_basefile = False Then
                    Dim pi0 As CubeDoc.CubePuntoTopo
                    pi0 = If(num > 0, puntiTopo.PointByIndex(num), Nothing)

                    Dim newname As String = frm_Conv.RisultatiCartesiane(k - 1).Nome
                    ' The new point takes type 1, so it passes the Tipo > -1 filter, and gets
                    ' empty description and code plus zero standard deviations.
                    Dim pnt0 As CubeDoc.CubePuntoTopo = puntiTopo.AddNewPointWithUniqueName(newname, True, -1)
                    If pi0 Is Nothing Then pi0 = pnt0
                    pnt0.AddFixedCoords(False, frm_Conv.RisultatiCartesiane(k - 1).CoordinateModificate)

                    pnt0.Tipo = 1
                    pnt0.Descrizione = ""
                    pnt0.Code = ""

                    pnt0.ColoreSimb = pi0.ColoreSimb
                    pnt0.ColoreTxt = pi0.ColoreTxt
                    pnt0.DimSimb = pi0.DimSimb
                    pnt0.RotSimb = pi0.RotSimb
                    pnt0.HFont = pi0.HFont
                    pnt0.NomeFont = pi0.NomeFont
                    pnt0.OffsetX = pi0.OffsetX
                    pnt0.OffsetY = pi0.OffsetY
                    pnt0.Risorsa = pi0.Risorsa
                    pnt0.Simbolo = pi0.Simbolo
                    pnt0.sqmE = 0
                    pnt0.sqmN = 0
                    pnt0.sqmZ = 0
                    pnt0.Etichetta = pi0.Etichetta
                    pnt0.Layer = pi0.Layer

                    ' Surveys are scanned from the last index down to 1; the first one whose GPS
                    ' transformation is bathymetric, terrestrial or naval receives the new
                    ' baseline, and if none qualifies the point keeps only its fixed coordinates.
                    Dim np0 As Integer = FB.GetSurveyCount()
                    Dim TipoTrasf As CubeDoc.CubeSurvey.TipoTrasfGPSEnum
                    Do While np0 > 0
                        Dim surv1 As CubeDoc.CubeSurvey
                        surv1 = FB.SurveyByIndex(np0)
                        ' segue istruzioni fErr_Libretto per collegamento punto ricostruito al fieldbook
                        ' aggiunge una base al libretto gps (terrestre/batimetrico)
                        ' che conterrà i parametri usati per il conguaglio
                        TipoTrasf = surv1.TipoTrasfGPS
                        If TipoTrasf = CubeDoc.CubeSurvey.TipoTrasfGPSEnum.GPS_gestione_batimetrica Or TipoTrasf = CubeDoc.CubeSurvey.TipoTrasfGPSEnum.GPS_gestione_terrestre Or TipoTrasf = CubeDoc.CubeSurvey.TipoTrasfGPSEnum.GPS_gestione_navale Then
                            sv = surv1.GetGPSStationCount
                            Dim st As CubeDoc.CubeGPSStation
                            ' The baseline is attached to that survey's last GPS station, the one
                            ' at index GetGPSStationCount.
                            st = surv1.GPSStationByIndex(sv)

                            Dim bsCnt As Integer = st.GetGPSBaselineCount()
                            Dim gpsBase0 As CubeDoc.CubeGPSBaseline
                            gpsBase0 = st.AddNewGPSBaseline(frm_Conv.RisultatiCartesiane(k - 1).Nome, -1)
                            gpsBase0.name = frm_Conv.RisultatiCartesiane(k - 1).Nome
                            ' The baseline's geographic position is whatever CoordinateProvvisorie
                            ' holds for this result, with zero as the last argument.
                            gpsBase0.SetGeogDegAtGround(frm_Conv.RisultatiCartesiane(k - 1).CoordinateProvvisorie.Lat, frm_Conv.RisultatiCartesiane(k - 1).CoordinateProvvisorie.Lon, frm_Conv.RisultatiCartesiane(k - 1).CoordinateProvvisorie.Alt, 0.0#)

                            ' gpsIdLib records the index of the survey the baseline was added to.
                            gpsBase0.gpsIdLib = CShort(np0)

                            ' Linking the point to the baseline by UID as a ground moving base
                            ' ties the rebuilt point to the fieldbook with the same planar
                            ' coordinates.
                            pnt0.AddCoordSource(False, CubeDoc.PointCoordSourceType.GPS_GroundMovingBase, gpsBase0.GetUIDValue(), frm_Conv.RisultatiCartesiane(k - 1).CoordinateModificate)

                            Exit Do
                        End If
                        np0 -= 1
                    Loop
                End If

                ' Every result, matched or newly created, is added to the drawing bounds.
                accum.IncludeInDwgBounds(frm_Conv.RisultatiCartesiane(k - 1).CoordinateModificate.x, frm_Conv.RisultatiCartesiane(k - 1).CoordinateModificate.y)
            Next


            ' Scale, graphics and project state are refreshed only after all coordinates are
            ' written, and FileThpAperto is cleared afterwards.
            FattoreScalaPixel2D(True)
            RigeneraGrafica(False)

            AggiornaAutoGestioneProgetto()

            CubeOfficeAppCore.var_global.FileThpAperto = ""
        End If

        ' This branch discards the current job and rebuilds it from the planar results alone.
        If frm_Conv.Nuovolavoro Then

            ' num holds either the raw count from loading or the pre-addition count from the other
            ' branch; zero means there is nothing to ask about.
            If num > 0 Then
                If MessageBox.Show(CubeOfficeAppCore.MsgLoaderImp.GetMsg(2547), CubeOfficeAppCore.MsgLoaderImp.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    prs1.refSysType = prs0.refSysType
                    refsys0.SetRefSysParams(prs0)
                    'esegue operazione README su UNDO
                    InviaComando(CubeOfficeAppCore.MsgLoaderImp.GetMsg(1079), True)
                End If
            End If
            Dim prs2 As CubeDoc.CubeRefSys.RefSysParams
            ' The destination parameters are read from the dialog before Svuotatutto clears the
            ' job, and are applied to the refreshed document's reference system.
            prs2 = frm_Conv.SistemaRiferimentoDestinazione.GetRefSysParams(True)
            Svuotatutto()

            ' num = 1 becomes the new survey's idLibretto, every baseline's gpsIdLib and the id
            ' passed to the GPS import, which keeps them linked.
            num = 1

            ' Document, layers, fieldbook and reference system are re-read from the active
            ' document after clearing, instead of reusing the references taken at the start.
            doc = CubeOfficeAppCore.var_global.getActiveDocument
            lay = doc.GetLayers()

            FB = doc.GetFieldbook
            refsys0 = doc.GetRefSys

            refsys0.SetRefSysParams(prs2)

            Dim survey1 As CubeDoc.CubeSurvey
            ' The new survey uses NomeNuovoLibretto as its name, has no GPS transformation, zeros
            ' in its unused_ fields and a scale factor of 1.
            survey1 = FB.AddNewSurvey(frm_Conv.NomeNuovoLibretto, -1)

            survey1.idLibretto = num
            survey1.Elaborato = False
            survey1.TipoTrasfGPS = CubeDoc.CubeSurvey.TipoTrasfGPSEnum.NessunTipoTrasf
            survey1.unused_FusoUTM = 0
            survey1.flgHidden = False
            survey1.unused_Param2 = 0.0#
            survey1.unused_Param3 = 0.0#
            survey1.unused_Param4 = 0.0#
            survey1.unused_Param5 = 0.0#
            survey1.unused_Param6 = 0.0#
            survey1.unused_Param7 = 0.0#
            survey1.unused_TipoAltiGPS = 0
            survey1.unused_FattScala = 1.0F
            survey1.unused_Rotazione = 0.0#
            survey1.unused_Traslazione.x = 0.0#
            survey1.unused_Traslazione.y = 0.0#
            survey1.unused_Traslazione.z = 0.0#
            survey1.FileGrid = ""
            survey1.unused_idLibPregeo = 0
            survey1.unused_DirImmagini = ""
            survey1.Annotazioni = ""

            'gps 1.3
            Dim gps0 As CubeDoc.CubeGPSStation
            ' A single GPS station is created, named after the survey for now; it may be renamed
            ' below after a base-station point.
            gps0 = survey1.AddNewGPSStation(frm_Conv.NomeNuovoLibretto, -1)
            Dim st0 As CubeDoc.CubeGPSStation = FB.SurveyByIndex(1).GPSStationByIndex(1)

            gps0.antennaModel = ""
            gps0.centerPhaseZ_of_baselines = 0.0
            gps0.name = frm_Conv.NomeNuovoLibretto

            'Correzzione ellissoide WGS84 MOD 6.03.28
            Dim B0 As Double 'latitude
            Dim l0 As Double 'Longitude
            Dim H0 As Double 'Height
            Dim X0 As Double
            Dim Y0 As Double
            Dim Z0 As Double

            ' usa valori di prima stazione di base
            ' ma sarebbe solo approssimato; ci aspettiamo che anche
            ' il punto zggrave possa trovarsi all'inizio della lista punti,
            ' con magari qualche base rover buttata giù prima della stazione

            B0 = CDbl(frm_Conv.RisultatiCartesiane(0).CoordinateProvvisorie.Lat * PI / 180.0#)
            ' Degrees are turned into radians for the geocentric conversion, e.g. 45° × π / 180 ≈
            ' 0.7854; the height is passed unchanged.
            l0 = CDbl(frm_Conv.RisultatiCartesiane(0).CoordinateProvvisorie.Lon * PI / 180.0#)
            H0 = CDbl(frm_Conv.RisultatiCartesiane(0).CoordinateProvvisorie.Alt)
            ' Element 0's provisional coordinates are the fallback seed, so RisultatiCartesiane
            ' must hold at least one entry here; the first result flagged as a base station
            ' replaces them and gives the station its name.
            For Each p In frm_Conv.RisultatiCartesiane
                If p.isBaseStation Then
                    gps0.name = CStr(p.Nome)
                    B0 = CDbl(p.CoordinateProvvisorie.Lat * PI / 180.0#)
                    l0 = CDbl(p.CoordinateProvvisorie.Lon * PI / 180.0#)
                    H0 = CDbl(p.CoordinateProvvisorie.Alt)
                    Exit For
                End If
            Next

            'si puo' chiamare la conversione da altezza a quota
            RefSystemDatum.Geodesia.Da_Geografiche_a_Geocentriche(B0, l0, H0, X0, Y0, Z0, CubeOfficeAppCore.var_globalGPS.AsseMaggioreWGS, CubeOfficeAppCore.var_globalGPS.eWGS)
            'Fine correzzione ellissoide WGS84

            gps0.SetECEFAtGround(New CubeDoc.Types.co3d().setxyz(X0, Y0, Z0), 0.0#)


            'Aggiunta 12/03/2010 6.03.18
            Dim p0 As CubeDoc.Types.co3g
            Dim p1 As CubeDoc.Types.co3d

            ' The station now holds the ECEF position computed on the WGS84 ellipsoid from
            ' var_globalGPS; when it can be read back as geographic degrees, it is converted to
            ' grid in the new reference system and stored as gridCoordsAtGround.
            If gps0.GetGeogDegAtGround(p0) Then
                refsys0.ConvertGPSLLHToGrid(p0, p1, False)
                gps0.gridCoordsAtGround = p1
            End If
            '#Fine modifica 6.03.18

            gps0.tiltDeltas.x = 0.0#
            ' Tilt, equipment, correction and NTRIP fields are blanked, and the start and end
            ' dates are flagged not valid rather than left at a default value.
            gps0.tiltDeltas.y = 0.0#
            gps0.tiltDeltas.z = 0.0#
            gps0.correctionType = ""
            gps0.strumento = ""
            gps0.snStrumento = ""
            gps0.modem = ""
            gps0.ntripServer = ""
            gps0.ntripMountPoint = ""
            gps0.SetStartDateNotValid()
            gps0.oraInizio = ""
            gps0.SetEndDateNotValid()
            gps0.oraFine = ""


            Dim cp0 As CaratteristichePuntiGPS.CaratteristichePuntiGPSData
            cp0 = frm_Conv.cpGPS
            ' The station's layer, symbol and colour come from the form's cpGPS settings; the
            ' InvisibleStations flag is passed through to the layer lookup.
            gps0.gpsLayer = CubeOfficeAppCore.InOutData.LayerByName(cp0.LayerStations, True, cp0.InvisibleStations)
            gps0.gpsSimbolo = cp0.NumeroSimboloStations
            gps0.gpsColoreSimb = cp0.ColoreStations


            'INIZIO AGGIUNTA
            '6.03.08
            'spostamento topografico delle basi

            Dim ripetizioni As Integer = 0

            FattoMinMax = False

            ' FattoMinMax is reset so the first baseline below re-seeds the drawing bounds before
            ' others extend them.
            Dim accum2 As CubeOfficeAppCore.CalcR2S2D = CubeOfficeAppCore.AppReferences.RitoIntf.GetR2S2D()

            For k As Integer = 1 To frm_Conv.LineeGrigliaCartesiane

                ' A baseline is made for every planar result except a base-station result whose
                ' name equals the station name, ignoring case: with the station renamed BASE1, a
                ' flagged result base1 is skipped, while an unflagged base1 still gets a baseline.
                If frm_Conv.RisultatiCartesiane(k - 1).isBaseStation = False OrElse String.Compare(frm_Conv.RisultatiCartesiane(k - 1).Nome, gps0.name, True) <> 0 Then
                    ripetizioni += 1

                    Dim base0 As CubeDoc.CubeGPSBaseline
                    base0 = gps0.AddNewGPSBaseline(frm_Conv.RisultatiCartesiane(k - 1).Nome, -1)
                    base0.pointType = CubeDoc.CubeGPSBaseline.PointTypeEnum.BasePoint
                    base0.info = frm_Conv.RisultatiCartesiane(k - 1).Info

                    ' The geographic position comes from CoordinateProvvisorie and the grid
                    ' position from CoordinateModificate, so each baseline carries both forms.
                    base0.SetGeogDegAtGround(frm_Conv.RisultatiCartesiane(k - 1).CoordinateProvvisorie, 0.0#)
                    base0.gridCoordsAtGround.x = frm_Conv.RisultatiCartesiane(k - 1).CoordinateModificate.x
                    base0.gridCoordsAtGround.y = frm_Conv.RisultatiCartesiane(k - 1).CoordinateModificate.y
                    base0.gridCoordsAtGround.z = frm_Conv.RisultatiCartesiane(k - 1).CoordinateModificate.z

                    Dim p1x0 As Double
                    Dim p1y0 As Double
                    p1x0 = CDbl(frm_Conv.RisultatiCartesiane(k - 1).CoordinateModificate.x)
                    p1y0 = CDbl(frm_Conv.RisultatiCartesiane(k - 1).CoordinateModificate.y)
                    ' The first baseline sets a zero-size box at its own point; IncludeInDwgBounds
                    ' then widens it with each later point.
                    If FattoMinMax = False Then
                        accum2.SetDwgRealBounds(p1x0, p1y0, p1x0, p1y0)
                        FattoMinMax = True
                    End If
                    accum2.IncludeInDwgBounds(p1x0, p1y0)

                    ' Quality values are fixed placeholders: every DOP is 1, errors are 0, and the
                    ' six-term matrix string is all zeros.
                    base0.PDOP = 1
                    base0.HDOP = 1
                    base0.VDOP = 1
                    base0.TDOP = 1
                    base0.GDOP = 1
                    base0.GpsErr.x = 0
                    base0.GpsErr.y = 0
                    base0.GpsErr.z = 0
                    base0.solutionStatus = ""

                    Dim gpsMat1 As String
                    gpsMat1 = "0,0,0,0,0,0"
                    base0.gpsMat = gpsMat1
                    base0.gpsEpoche = 0
                    base0.localTime_DDMMYYYY_HHMMSS = ""
                    base0.satLockedCount.setAllTo(0)
                    base0.satTrackedCount.setAllTo(0)

                    base0.unused_AntennaHeightMode = 0
                    base0.startWeek = 0
                    base0.startSeconds = 0.0#
                    base0.endWeek = 0
                    base0.endSeconds = 0.0#
                    base0.tiltDeltas.y = 0.0#
                    base0.tiltDeltas.x = 0.0#
                    base0.tiltDeltas.z = 0.0#
                    base0.gpsColoreSimb = cp0.ColoreSingle
                    base0.gpsColoreTxt = cp0.ColoreTestiFonte
                    base0.gpsDimSimb = CSng(cp0.DimSimboliTopo)
                    base0.gpsRotSimb = CSng(0.0#)
                    base0.gpsHFont = CSng(cp0.DimTestiFonte)
                    base0.gpsNomeFont = cp0.NomeFonteTXT
                    ' Label offsets scale with the style sizes, e.g. a symbol size of 2 gives x =
                    ' 2 / 2 × 1.1 = 1.1, and a text size of 3 gives y = 3 / 6 = 0.5.
                    base0.gpsOffset.x = (cp0.DimSimboliTopo / 2) * 1.1F
                    base0.gpsOffset.y = (cp0.DimTestiFonte / 6)
                    base0.gpsSimbolo = cp0.NumeroSimboloSingle
                    base0.gpsLayer = CubeOfficeAppCore.InOutData.LayerByName(cp0.LayerSingle, True, False)

                    ' Baselines are marked inactive, with no card or photo, and linked to the new
                    ' survey through num.
                    base0.gpsIdLib = CShort(num)
                    base0.gpsAttivo = 0
                    base0.gpsScheda = 0
                    base0.gpsPhoto = 0
                End If

            Next
            'FINE AGGIUNTA

            FattoreScalaPixel2D(True)

            'MOD 5.13.03
            CubeOfficeAppCore.InOutData.importaGpsComePuntiTopo(survey1, num, False, True, False, False)

            ' Graphics are regenerated only after importaGpsComePuntiTopo has processed the new
            ' survey and its id, so the drawing reflects the complete station and baseline list.
            RigeneraGrafica(False)

            ' The layer list is rebuilt because the station and baseline layers were looked up by
            ' name above.
            PopolaListaLayer()

            AggiornaAutoGestioneProgetto()

        End If

        ' Both accepted paths end here, so the form is closed and disposed once, whichever
        ' branches ran.
        frm_Conv.Close()
        frm_Conv.Dispose()
    End Sub

End Class

' Imports a job from an external archive into the active document. A converter object writes two
' temporary files. Their sections create survey points, raster images and a survey name. A further
' temporary file, dattemp.tmp, then builds a GPS survey whose stations and reference baselines are
' linked to those points, and a .dat file supplies outlines. ImportaLavoroPregeo drives the whole
' flow: CreatePtPregeo makes each new point with default styling and records any rename in
' renamingMap, and CheckForPointOrCreateNew reuses an existing point or falls back to
' CreatePtPregeo. GPS names are translated through renamingMap, so the point section must be read
' first, and the layer fields LayerPti and LayerPF must be set before any point is created.
Imports System.Math
Imports CubeDoc
Imports CubeDoc.Types
Imports System.IO
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.AppReferences
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports System.Text
Imports CubePCLCoreInterop
Imports CubeNativeUtilsInterop
Imports CubeAMInterop
Imports CubeReports
Imports CubeCustomComponents
Imports CubeReports._RepCubeMapInfo
Imports CubeDoc.nsCubeMappaInternet
Imports GestioneDB
Imports AppShared
Imports AppShared.FileUtils
Imports AppShared.StringUtils
Imports RefSystemDatum

''-------------------------------------------------------------------
''             ARCHIVIO DELLE VARIABILI PRIVATE
''                 =============================
'  
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef


    ''' <summary>
    ''' Saves an undo snapshot, runs the converter, then reads its outputs in a fixed order: point
    ''' file sections, then dattemp.tmp records, then the .dat outlines. Annulla is set when the
    ''' user declines replacing an existing survey and is read after the common-points dialog; in
    ''' both cases the method returns before the final redraw.
    ''' </summary>
    Friend Sub ImportaLavoroPregeo()
        Dim cnt As Integer
        Dim Sezione, ContPunto, TipoLavoro As Short
        Dim idPrimoPt As Integer
        Dim elaboracontorno, erPunto, nLcopy As Boolean
        Dim E1, N1, Z1, Fi, Lam, Quota As Double
        Dim IndicePt As Integer
        ' GestRotRect becomes true when a type 1 record's field 2 splits into more than two comma
        ' pieces; type 2 records and the common-points dialog run only while it is true.
        Dim GestRotRect, NoGestRotRect As Boolean

        Dim activeWin As AppWindowIDs.ActiveWindowEnum
        activeWin = getActiveWindow()

        Dim CubeDoc As CubeDocument = getActiveDocument()
        Dim mCubeLayers As CubeLayers = CubeDoc.GetLayers()
        Dim mDBCubePt As CubePuntiTopo = CubeDoc.GetPuntiTopo()
        Dim mCubeClip As CubeEntRaster = CubeDoc.GetEntRaster()
        Dim Libretto As CubeFieldbook = CubeDoc.GetFieldbook()
        Dim R2S2D As CalcR2S2D = mCAD2DWindow.R2S2D

        ' NSLavoro first holds the point count for the undo snapshot; it is reassigned later
        ' inside the point and raster sections.
        Dim NSLavoro As Integer = mDBCubePt.GetCount()
        Dim S1 As CubeSurvey = Nothing

        ReindirFileUndo()

        ' The undo stream gets the constant 50, the active window and the point count, followed by
        ' the origin data of points 1 to NSLavoro; it is closed before anything is imported, so it
        ' captures the state before this run.
        MemUndo.Write(CShort(50))
        MemUndo.Write(CType(activeWin, Short))

        MemUndo.Write(NSLavoro)

        Dim NCanali As Integer
        Dim strPath As String
        Dim path1 As String
        Dim path2 As String
        Dim posLib As Short
        Dim j As Integer

        For j = 1 To NSLavoro
            Call mDBCubePt.PointByIndex(j).WriteCoordsOriginDataToUndoStream(MemUndo)
        Next

        MemUndo.Close()

        NCanali = Libretto.GetSurveyCount()
        ' Registry settings under the "pregeo" key select the layout and the converter version,
        ' defaulting to "NAZ" and "10.60-G".
        Dim disporto = GetSetting(AppStartup.ChiaveRegistro, "pregeo", "tipo", "NAZ")

        ' Any value other than "RTAA" maps to posLib 1; "RTAA" shows message 1936 and stops before
        ' the converter runs.
        Select Case disporto
            Case "NAZ"
                posLib = 1
            Case "RTAA"
                posLib = 2
            Case Else
                posLib = 1
        End Select

        If posLib = 2 Then
            MessageBox.Show(MsgLoaderImp.GetMsg(1936), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' Deleting old copies of both output files means the existence check after the converter
        ' only passes if this run wrote them again.
        path1 = mStrTempFolder & "impARdat.tmp"
        path2 = mStrTempFolder & "impARpunti.tmp"
        If FileReady(path1, True) Then
            File.Delete(path1)
        End If
        If FileReady(path2, True) Then
            File.Delete(path2)
        End If

        strPath = GetSetting(AppStartup.ChiaveRegistro, "pregeo", "dir", "c:\pregeo")
        Dim ret As String = GetSetting(AppStartup.ChiaveRegistro, "pregeo", "ver", "10.60-G")
        ' Only version "10.60-G" has a converter; any other stored version shows a message and
        ' returns.
        Select Case ret
            Case "10.60-G"

                Dim MSpr As Pregeo1060.PregeoCls
                MSpr = New Pregeo1060.PregeoCls
                ' The archive path is the configured directory plus \arch\arch2.db, so the default
                ' setting gives c:\pregeo\arch\arch2.db.
                strPath = strPath & "\arch\arch2.db"


                MSpr.ThoposDirTemp = mStrTempFolder
                MSpr.ThoposDirRes = mStrResFolder
                MSpr.CartellaPregeo = GetSetting(AppStartup.ChiaveRegistro, "pregeo", "dir", "")
                ' The converter gets the archive and both temporary paths and is disposed before
                ' its output is read.
                MSpr.ImportaLavoroPregeo(strPath, path1, path2)
                MSpr.Dispose()

            Case Else
                MessageBox.Show(MsgLoaderImp.GetMsg(1937), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
        End Select

        ' Nothing below runs unless both temporary files exist after the converter.
        If FileReady(path2, True) And FileReady(path1, True) Then
            ' Fields in the point file are separated by the character with code 1.
            Dim Separatore As String = ChrW(1)
            Dim Riga, Riga2 As String
            Dim ritorno As Short
            Dim sr1 As StreamReader = Nothing
            Dim FilRast As String
            Dim templay, nBT_Layer As Short
            Dim CurrSurveyOnRead As String = ""
            Dim NPt As Integer
            Dim strDAT, CUPATH, LIPATH, POPATH As String

            Try

                sr1 = New StreamReader(path2, System.Text.Encoding.Default)

                'GET and SET LAYER
                '====================================================================================
                'Punti
                LayerPti = InOutData.LayerByName("Punti libretto Pregeo", True, False)
                ' LayerPti and LayerPF are read by CreatePtPregeo, so they must be assigned before
                ' the first point row is handled.
                mCubeLayers.LayerByIndex(LayerPti).Colore = 5

                'FIDUCIALI
                LayerPF = InOutData.LayerByName("Punti Fiduciali", True, False)
                mCubeLayers.LayerByIndex(LayerPF).Colore = 3

                'Rst
                templay = InOutData.LayerByName("Raster EDM", True, False)

                'BASE
                nBT_Layer = InOutData.LayerByName("Punto Base", True, False)
                '====================================================================================

                Do While sr1.EndOfStream = False
                    Riga = sr1.ReadLine
                    ' estrai fills StrEstr with the pieces of the line; a return of 1 is treated
                    ' as a section header such as "[punti]", and more than 1 as a data row of the
                    ' current section.
                    ritorno = estrai(Separatore, Riga)

                    If ritorno = 1 Then

                        ' Sezione selects the handler: 1 points, 4 rasters, 100 survey base, and 0
                        ' after an "eob" row, which ignores rows until the next header. ContPunto
                        ' and cnt restart at every header.
                        Select Case StrEstr(0)
                            Case "[punti]"
                                Sezione = 1
                                ContPunto = 0
                                cnt = 0
                            Case "[raster]"
                                Sezione = 4
                                ContPunto = 0
                                cnt = 0
                            Case "[base]"
                                Sezione = 100
                                ContPunto = 0
                                cnt = 0
                        End Select

                    ElseIf ritorno > 1 Then
                        Select Case Sezione
                            Case 1

                                Select Case StrEstr(0)
                                    Case "dm"
                                        NSLavoro = mDBCubePt.GetCount()
                                        ' The "dm" row opens the data rows; rows before it are
                                        ' skipped because ContPunto is still 0. idPrimoPt is the
                                        ' 1-based index the first new point will receive, used
                                        ' later to limit reference lookups to points added here.
                                        idPrimoPt = NSLavoro + 1
                                        ContPunto = 1
                                    Case "eob"
                                        Sezione = 0
                                    Case Else

                                        If ContPunto = 1 Then
                                            ' Row fields: 0 name, 1 to 3 coordinates, 4 to 6
                                            ' standard errors, 7 description, 8 symbol.
                                            Dim nomePt As String = StrEstr(0)
                                            cnt += 1
                                            ' CreatePtPregeo returns Object, hence the cast; the
                                            ' point may get a different name if the read one is
                                            ' taken.
                                            Dim nuovoPt As CubePuntoTopo = CType(CreatePtPregeo(nomePt), CubePuntoTopo)
                                            Dim coordPt As co3d
                                            ' Val reads only a period as decimal separator, so
                                            ' commas are replaced first: "12,34" gives 12.34,
                                            ' whereas Val("12,34") stops at the comma and gives
                                            ' 12.
                                            coordPt.x = Val(StrEstr(1).Replace(",", "."))
                                            coordPt.y = Val(StrEstr(2).Replace(",", "."))
                                            coordPt.z = Val(StrEstr(3).Replace(",", "."))
                                            nuovoPt.AddFixedCoords(False, coordPt)
                                            nuovoPt.Descrizione = StrEstr(7)
                                            nuovoPt.Simbolo = CShort(Val(StrEstr(8)))
                                            nuovoPt.sqmE = CSng(Val(StrEstr(4).Replace(",", ".")))
                                            nuovoPt.sqmN = CSng(Val(StrEstr(5).Replace(",", ".")))
                                            nuovoPt.sqmZ = CSng(Val(StrEstr(6).Replace(",", ".")))
                                        End If
                                End Select

                            Case 4

                                Select Case StrEstr(0)
                                    Case "dm"
                                        NSLavoro = mCubeClip.GetCount()
                                        ContPunto = 1
                                    Case "eob"
                                        Sezione = 0
                                    Case Else

                                        If ContPunto = 1 Then
                                            If File.Exists(StrEstr(1)) Then
                                                cnt += 1
                                                ' The copy's name puts the source path length before
                                                ' the file name, e.g. C:\img\a.tif (12 characters)
                                                ' becomes 12a.tif in the temp folder, so same-named
                                                ' files from paths of different lengths do not
                                                ' overwrite each other.
                                                FilRast = mStrTempFolder & StrEstr(1).Length.ToString.Trim & Path.GetFileName(StrEstr(1))
                                                File.Copy(StrEstr(1), FilRast, True)
                                                Dim iraster As RasterImage = mCubeClip.AddNewEntRaster
                                                ' FileRaster keeps the source path while the bitmap
                                                ' below is read from the temp copy.
                                                iraster.FileRaster = StrEstr(1)
                                                iraster.FattScalaX = CSng(Val(StrEstr(2).Replace(",", ".")))
                                                iraster.FattScalaY = CSng(Val(StrEstr(3).Replace(",", ".")))
                                                iraster.Origine.x = Val(StrEstr(4).Replace(",", "."))
                                                iraster.Origine.y = Val(StrEstr(5).Replace(",", "."))
                                                iraster.Layer = templay
                                                Try
                                                    iraster.Bmp = New System.Drawing.Bitmap(FilRast, True)
                                                    ' Origin y is moved down by the image height in
                                                    ' drawing units: a 500 px image at scale 0.2 with y
                                                    ' 1000 gives 900.
                                                    iraster.Origine.y = iraster.Origine.y - (iraster.Bmp.Height * iraster.FattScalaY)
                                                Catch ex As Exception
                                                    MessageBox.Show(
                                                        MsgLoaderImp.GetMsg(2361) & vbCrLf & StrEstr(1), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK,
                                                        MessageBoxIcon.Exclamation)
                                                    ' An image whose bitmap fails to load is taken back
                                                    ' out of the cnt count.
                                                    cnt -= 1
                                                End Try
                                            End If
                                        End If
                                End Select

                            Case 100

                                Select Case StrEstr(0)
                                    Case "dm"
                                        ContPunto = 1
                                    Case "eob"
                                        Sezione = 0
                                    Case Else
                                        ' Base rows carry the survey name in field 1 and a job
                                        ' type in field 2; unlike the other sections they are
                                        ' handled whether or not a "dm" row came first.
                                        CurrSurveyOnRead = StrEstr(1)
                                        Dim idBlocco As Integer = -1
                                        Dim lavoro As CubeSurvey = Libretto.SurveyByName(CurrSurveyOnRead, idBlocco)
                                        'Se già esiste
                                        If IsNothing(lavoro) = False Then
                                            ' No closes the point file, sets Annulla and returns
                                            ' before any GPS data is read; Yes gives the existing
                                            ' survey a unique duplicate name so the new survey can
                                            ' take the original one.
                                            If MessageBox.Show(
                                                 String.Format(MsgLoaderImp.GetMsg(2651), lavoro.Titolo),
                                                 MsgLoaderImp.GetMsg(458), MessageBoxButtons.YesNo,
                                                 MessageBoxIcon.Question) = DialogResult.No Then
                                                sr1.Close()
                                                sr1.Dispose()
                                                Annulla = True
                                                Exit Sub
                                            End If
                                            lavoro.Titolo = Libretto.FindUniqueSurveyDuplicateName(lavoro.Titolo)
                                        End If
                                        ' A TipoLavoro of -1 later hides the layer of GPS station
                                        ' points.
                                        TipoLavoro = CShort(Val(StrEstr(2)))
                                End Select

                        End Select
                    End If
                Loop

                ' NPt, the point count after the point section, is the upper bound for reference
                ' lookups.
                NPt = mDBCubePt.GetCount()

                If NPt > idPrimoPt AndAlso File.Exists(mStrTempFolder & "dattemp.tmp") Then

                    Dim sr As StreamReader = Nothing
                    Dim ritorno2 As Short
                    Dim ContSottoLavoro As Integer = 0
                    Dim onlyname As String = ""
                    Dim Ti As Double
                    Dim nSubFiduc As Integer = 0
                    Dim absname As String = ""
                    Dim Tipo As Double
                    Try
                        'Carica il libretto Pregeo
                        sr = New StreamReader(mStrTempFolder & "dattemp.tmp", System.Text.Encoding.Default)

                        Do While sr.EndOfStream = False
                            Riga2 = sr.ReadLine
                            ' Records are split on "|" and field 0 gives the type: 0 sets absname,
                            ' 1 adds a GPS station, 2 a reference baseline, 6 a start date and
                            ' time.
                            ritorno2 = estrai("|", Riga2)

                            If ritorno2 > 0 Then

                                Tipo = Val(StrEstr(0))

                                Select Case Tipo

                                    Case 0
                                        absname = StrEstr(3)

                                    Case 1
                                        ' This split replaces StrEstr, so the record is split
                                        ' again on "|" right after to get its own fields back.
                                        ritorno2 = estrai(",", StrEstr(2))
                                        If ritorno2 > 2 Then
                                            GestRotRect = True
                                            NoGestRotRect = False
                                        Else
                                            NoGestRotRect = True
                                            GestRotRect = False
                                        End If

                                        ritorno2 = estrai("|", Riga2)

                                        If GestRotRect Then
                                            ' The first station record creates survey S1 with the
                                            ' name read in the base section and clears the
                                            ' common-point registry and origin flags; later
                                            ' stations join the same survey.
                                            nSubFiduc = nSubFiduc + 1
                                            onlyname = StrEstr(1)
                                            If renamingMap.ContainsKey(onlyname) Then
                                                onlyname = renamingMap.Item(onlyname)
                                            End If

                                            If nSubFiduc = 1 Then

                                                S1 = Libretto.AddNewSurvey(CurrSurveyOnRead, -1)
                                                CommonPtsMgr.Clear()
                                                mDBCubePt.ResetOriginNewFlags()
                                                ' idLibretto is the survey count after adding, the
                                                ' new survey's 1-based position.
                                                S1.idLibretto = Libretto.GetSurveyCount()
                                                S1.Elaborato = False
                                                S1.TipoTrasfGPS = CubeSurvey.TipoTrasfGPSEnum.NO_Trasformazione
                                                S1.unused_FusoUTM = 0
                                                S1.flgHidden = False
                                                S1.unused_Param2 = 0
                                                S1.unused_Param3 = 0
                                                S1.unused_Param4 = 0
                                                S1.unused_Param5 = 0
                                                S1.unused_Param6 = 0
                                                S1.unused_Param7 = 0
                                                S1.unused_TipoAltiGPS = 0
                                                S1.unused_FattScala = 1
                                                S1.unused_Rotazione = 0
                                                S1.unused_Traslazione.x = 0
                                                S1.unused_Traslazione.y = 0
                                                S1.unused_Traslazione.z = 0
                                                S1.FileGrid = ""
                                                S1.unused_idLibPregeo = 0
                                                S1.unused_DirImmagini = ""
                                                S1.Annotazioni = ""

                                            End If

                                            ' ContSottoLavoro is the 1-based index of the station
                                            ' just added; type 2 and 6 records attach to that
                                            ' station.
                                            ContSottoLavoro += 1
                                            Dim punto As CubeGPSStation
                                            punto = S1.AddNewGPSStation(onlyname, -1)
                                            punto.antennaModel = ""
                                            punto.centerPhaseZ_of_baselines = 0.0


                                            Dim tipoCoord As PointCoordSourceType
                                            Dim PtFix As CubePuntoTopo
                                            'registra il punto FIX GPS
                                            PtFix = CheckForPointOrCreateNew(onlyname, IndicePt, -1, -1)
                                            tipoCoord = PointCoordSourceType.SorgCoordImportatePregeo
                                            CommonPtsMgr.RegisterAsImportedPoint(tipoCoord, punto.GetUIDValue, onlyname, PtFix.Pos)
                                            punto.name = onlyname

                                            PtFix.Layer = nBT_Layer
                                            If TipoLavoro = -1 Then
                                                mCubeLayers.LayerByIndex(PtFix.Layer).Visibile = False
                                            End If

                                            ' Ti is read from field 3 before field 2 is split on
                                            ' commas, since the split replaces StrEstr; the three
                                            ' pieces become E1, N1 and Z1, which stay set for the
                                            ' reference records that follow.
                                            Ti = Val(StrEstr(3))
                                            estrai(",", StrEstr(2))
                                            E1 = Val(StrEstr(0).Replace(",", "."))
                                            N1 = Val(StrEstr(1).Replace(",", "."))
                                            Z1 = Val(StrEstr(2).Replace(",", "."))
                                            punto.SetECEFAtAPC(New co3d().setxyz(E1, N1, Z1), Ti)
                                            punto.tiltDeltas.x = 0.0
                                            punto.tiltDeltas.y = 0.0
                                            punto.tiltDeltas.z = 0.0
                                            punto.correctionType = ""
                                            punto.strumento = "Pregeo"
                                            punto.snStrumento = ""
                                            punto.modem = ""
                                            punto.ntripServer = ""
                                            punto.ntripMountPoint = ""
                                            punto.SetStartDateNotValid()
                                            punto.oraInizio = ""
                                            punto.info = ""
                                            punto.gridCoordsAtGround.x = PtFix.Pos.x
                                            punto.gridCoordsAtGround.y = PtFix.Pos.y
                                            punto.gridCoordsAtGround.z = PtFix.Pos.z

                                            ' The first visible point seeds both corners of the
                                            ' drawing extents and later points only widen them:
                                            ' (10,20) then (5,30) give min (5,20) and max (10,30).
                                            If mCubeLayers.LayerByIndex(PtFix.Layer).Visibile Then
                                                If Not var_globalGPS.FattoMinMax Then
                                                    R2S2D.dwgMinX = PtFix.Pos.x
                                                    R2S2D.dwgMinY = PtFix.Pos.y
                                                    R2S2D.dwgMaxX = PtFix.Pos.x
                                                    R2S2D.dwgMaxY = PtFix.Pos.y
                                                    var_globalGPS.FattoMinMax = True
                                                Else
                                                    If PtFix.Pos.x < R2S2D.dwgMinX Then
                                                        R2S2D.dwgMinX = PtFix.Pos.x
                                                    End If
                                                    If PtFix.Pos.y < R2S2D.dwgMinY Then
                                                        R2S2D.dwgMinY = PtFix.Pos.y
                                                    End If
                                                    If PtFix.Pos.x > R2S2D.dwgMaxX Then
                                                        R2S2D.dwgMaxX = PtFix.Pos.x
                                                    End If
                                                    If PtFix.Pos.y > R2S2D.dwgMaxY Then
                                                        R2S2D.dwgMaxY = PtFix.Pos.y
                                                    End If
                                                End If
                                            End If

                                            ' The point gets a coordinate source tied to the
                                            ' station's UID, matching the registration made above.
                                            PtFix.AddCoordSource(False, PointCoordSourceType.SorgCoordImportatePregeo, punto.GetUIDValue(), PtFix.Pos)
                                            ' NCanali restarts at each station and counts its
                                            ' reference records.
                                            NCanali = 0

                                        End If

                                    '////Punto di Rif, 2////
                                    Case 2
                                        IndicePt = 0

                                        If GestRotRect Then
                                            'RIF
                                            Dim nomeRif As String = StrEstr(1)
                                            ' Names starting with "PF" get "/" and absname
                                            ' appended before the rename lookup, e.g. PF01 with
                                            ' absname X becomes PF01/X.
                                            If nomeRif.StartsWith("PF") Then

                                                nomeRif = nomeRif & "/" & absname

                                            End If

                                            'Applicazione dei cambi di nome se presenti
                                            If renamingMap.ContainsKey(nomeRif) Then
                                                nomeRif = renamingMap.Item(nomeRif)
                                            End If

                                            ' The lookup covers indexes idPrimoPt to NPt, the
                                            ' points added from the point file; a missing name
                                            ' creates a new point.
                                            Dim currPt As CubePuntoTopo = CheckForPointOrCreateNew(nomeRif, IndicePt, idPrimoPt, NPt)
                                            IndicePt = cnt
                                            NCanali += 1

                                            ' The baseline joins the station of the latest type 1
                                            ' record; S1 exists here because GestRotRect only
                                            ' becomes true in a station record that also creates
                                            ' S1 when it is the first.
                                            Dim rif As CubeGPSBaseline = S1.GPSStationByIndex(ContSottoLavoro).AddNewGPSBaseline(nomeRif, -1)
                                            'registra il punto RIF GPS  (tipocoord = link gps station)
                                            CommonPtsMgr.RegisterAsImportedPoint(PointCoordSourceType.SorgCoordImportatePregeoRef, rif.GetUIDValue(), nomeRif, currPt.Pos)
                                            rif.pointType = CubeGPSBaseline.PointTypeEnum.RiferimentoGenerico
                                            rif.info = StrEstr(6)
                                            rif.gridCoordsAtGround.x = currPt.Pos.x
                                            rif.gridCoordsAtGround.y = currPt.Pos.y
                                            rif.gridCoordsAtGround.z = currPt.Pos.z

                                            ' Same extent update as for stations but with no
                                            ' visibility check; the point's layer is then made
                                            ' visible.
                                            If Not var_globalGPS.FattoMinMax Then
                                                R2S2D.dwgMinX = currPt.Pos.x
                                                R2S2D.dwgMinY = currPt.Pos.y
                                                R2S2D.dwgMaxX = currPt.Pos.x
                                                R2S2D.dwgMaxY = currPt.Pos.y
                                                var_globalGPS.FattoMinMax = True
                                            Else
                                                If currPt.Pos.x < R2S2D.dwgMinX Then
                                                    R2S2D.dwgMinX = currPt.Pos.x
                                                End If
                                                If currPt.Pos.y < R2S2D.dwgMinY Then
                                                    R2S2D.dwgMinY = currPt.Pos.y
                                                End If
                                                If currPt.Pos.x > R2S2D.dwgMaxX Then
                                                    R2S2D.dwgMaxX = currPt.Pos.x
                                                End If
                                                If currPt.Pos.y > R2S2D.dwgMaxY Then
                                                    R2S2D.dwgMaxY = currPt.Pos.y
                                                End If
                                            End If

                                            rif.HDOP = 0
                                            rif.VDOP = 0
                                            rif.TDOP = 0
                                            rif.GDOP = 0
                                            ' GpsErr takes the point's standard errors with north
                                            ' in x and east in y.
                                            rif.GpsErr.x = currPt.sqmN
                                            rif.GpsErr.y = currPt.sqmE
                                            rif.GpsErr.z = currPt.sqmZ
                                            rif.solutionStatus = "Fixed"
                                            rif.gpsMat = StrEstr(3)
                                            rif.gpsEpoche = 0
                                            rif.localTime_DDMMYYYY_HHMMSS = ""
                                            rif.satLockedCount.setAllTo(0)
                                            rif.satTrackedCount.setAllTo(0)
                                            rif.unused_AntennaHeightMode = 0
                                            rif.startWeek = 0
                                            rif.startSeconds = 0.0
                                            rif.endWeek = 0
                                            rif.endSeconds = 0.0
                                            rif.tiltDeltas.y = 0.0
                                            rif.tiltDeltas.x = 0.0
                                            rif.tiltDeltas.z = 0.0
                                            rif.gpsColoreSimb = 1
                                            rif.gpsColoreTxt = 7
                                            rif.gpsDimSimb = 2.0
                                            rif.gpsRotSimb = 0.0
                                            rif.gpsHFont = 4.0
                                            rif.gpsNomeFont = "Arial"
                                            rif.gpsOffset.x = 1.1
                                            rif.gpsOffset.y = 0.6666666666666666
                                            rif.gpsSimbolo = currPt.Simbolo
                                            rif.gpsLayer = currPt.Layer
                                            mCubeLayers.LayerByIndex(CInt(currPt.Layer)).Visibile = True

                                            rif.gpsIdLib = CShort(Libretto.GetSurveyCount())
                                            rif.gpsAttivo = 0
                                            rif.gpsScheda = 0
                                            rif.gpsPhoto = 0

                                            ' Field 4 is kept before the comma split below
                                            ' replaces StrEstr; it is later split on "=" and its
                                            ' second piece becomes PDOP.
                                            Dim CodGeoid As String = StrEstr(4)

                                            estrai(",", StrEstr(2))
                                            'Da E1,N1,Z1 In Fi, Lam, Quota
                                            Geodesia.Da_Geocentriche_a_Geografiche(E1 + Val(StrEstr(0).Replace(",", ".")), N1 + Val(StrEstr(1).Replace(",", ".")), Z1 + Val(StrEstr(2).Replace(",", ".")), Fi, Lam, Quota, var_globalGPS.eWGS, var_globalGPS.AsseMinoreWGS, var_globalGPS.AsseMaggioreWGS)
                                            ' Multiplying by 180/π turns radians into degrees, so
                                            ' 0.7854 rad gives about 45.
                                            Fi = Fi * 57.29577951308232
                                            Lam = Lam * 57.29577951308232

                                            ' The record is split on "|" again so field 5 is its
                                            ' original value.
                                            estrai("|", Riga2)
                                            rif.SetGeogDegAtGround(Fi, Lam, Quota, Val(StrEstr(5)))

                                            estrai("=", CodGeoid)
                                            rif.PDOP = Val(StrEstr(1))

                                            '------------------------
                                            currPt.AddCoordSource(False, PointCoordSourceType.SorgCoordImportatePregeoRef, rif.GetUIDValue(), rif.gridCoordsAtGround)

                                        End If
                                    '////////////////////////////////

                                    Case 6

                                        ' Requires at least four fields and an existing survey;
                                        ' field 2 is the date and field 3 the start time of the
                                        ' latest station.
                                        If ritorno2 - 1 > 2 AndAlso IsNothing(S1) = False Then
                                            Dim punto1 As CubeGPSStation
                                            punto1 = S1.GPSStationByIndex(ContSottoLavoro)
                                            punto1.SetFormattedStartDateUTC(DateTimeUtils.DateFormatEnum.formatDateNET, StrEstr(2), ChrW(0))
                                            punto1.oraInizio = StrEstr(3)
                                        End If

                                End Select

                            End If

                        Loop

                        sr.Close()
                        sr.Dispose()
                    Catch ex As Exception
                        ' The reader is closed and the exception rethrown so the outer handler
                        ' reports it.
                        If IsNothing(sr) = False Then
                            sr.Close()
                            sr.Dispose()
                        End If
                        Throw
                    End Try

                    ' The dialog appears only when removing non-common points leaves a positive
                    ' count; if it sets Annulla, the point file is closed and the import stops
                    ' before the outlines and redraw.
                    If GestRotRect AndAlso CommonPtsMgr.RemoveNonCommonPoints() > 0 Then
                        Dim frmPtComuni As New frm_TabellaPuntiComuni
                        frmPtComuni.ShowDialog()
                        If Annulla Then
                            frmPtComuni.Dispose()
                            sr1.Close()
                            sr1.Dispose()
                            Exit Sub
                        End If
                        frmPtComuni.Dispose()
                    End If

                End If

                ' Runs after the drawing extents were widened by the imported GPS points.
                FattoreScalaPixel2D(True)

            Catch ex As Exception
                ' Any error in the reading phase, including those rethrown from the GPS block,
                ' ends the import here with a message; what was added before the error is not
                ' rolled back here.
                MessageBox.Show(ex.Message & vbCrLf & "Errore inaspettato nell'importazione", "Attenzione",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                If IsNothing(sr1) = False Then
                    sr1.Close()
                    sr1.Dispose()
                End If
                Exit Sub
            End Try

            sr1.Close()
            sr1.Dispose()
            ' S1 exists only if a station record set GestRotRect.
            If IsNothing(S1) = False Then
                S1.Elaborato = True
            End If

            ' These start empty so the FileReady checks below fail when ImportaPregeoDAT leaves
            ' them unset.
            CUPATH = ""
            LIPATH = ""
            strDAT = ""
            POPATH = ""

            ' Reads the .dat output; the paths and flags passed in are read after the call to load
            ' outlines and the map extract.
            InOutData.ImportaPregeoDAT(path1, strDAT, CUPATH, elaboracontorno, LIPATH, erPunto, POPATH,
                                       nLcopy)

            'carica i contorni se presenti
            If FileReady(strDAT, True) Then
                InOutData.ImportaContorniTHR(strDAT)

                ' The map extract is offered only when its file exists and the outline flag is
                ' set. Otherwise all outlines are processed. With no survey created it is
                ' imported with survey id 0.
                If FileReady(CUPATH, True) And elaboracontorno Then
                    If MessageBox.Show("E' stato individuato un estratto di mappa, importarlo nel lavoro?", "Estratto digitale", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        ImportaFileEMP(CUPATH, "", False, If(IsNothing(S1), 0S, CShort(S1.idLibretto)), True)
                    End If
                Else
                    ElaboraTuttiContorni()
                End If
            End If

            ' The final calls refresh project state, redraw and repopulate the layer list so the
            ' layers used above appear.
            AggiornaAutoGestioneProgetto()

            RigeneraGrafica(False)
            PopolaListaLayer()
            '##################################################

        End If  'chiude se entrambi pregeo file esistono

    End Sub

    'Creazione Punto da importazione Pregeo
    Private Function CreatePtPregeo(ByVal Name As String)
        Dim PtClass As CubePuntoTopo
        ' The document may give the point a different name; the original is then mapped to the new
        ' one in renamingMap, which the GPS records use to find it. Compare is case-sensitive, so
        ' a change of case alone is recorded too.
        PtClass = getActiveDocument().GetPuntiTopo().AddNewPointWithUniqueName(Name, True, -1)
        If String.Compare(Name, PtClass.Nome, False) <> 0 Then
            renamingMap.Add(Name, PtClass.Nome)
        End If
        'Punto da imp pregeo
        PtClass.Tipo = 3
        ' Every new point starts with fixed coordinates of 9999 on each axis and standard errors
        ' of 0.9999; the point section overwrites them with read values, and other callers must
        ' set real values themselves.
        Dim ZeroCoord As co3d
        ZeroCoord.x = 9999
        ZeroCoord.y = 9999
        ZeroCoord.z = 9999
        PtClass.AddFixedCoords(False, ZeroCoord)
        PtClass.DimSimb = 2
        PtClass.HFont = 4
        PtClass.Etichetta = "[nome]"
        PtClass.NomeFont = "Arial"
        PtClass.Descrizione = ""
        PtClass.Code = "PRG"
        PtClass.OffsetX = 1.1
        PtClass.OffsetY = 0.6666667
        PtClass.ColoreTxt = 7
        PtClass.ColoreSimb = 1
        PtClass.Simbolo = 1
        ' The layer follows the final name, so a renamed point is placed by its new prefix.
        If PtClass.Nome.StartsWith("PF") Then
            PtClass.Layer = LayerPF
        Else
            PtClass.Layer = LayerPti
        End If
        PtClass.sqmE = 0.9999
        PtClass.sqmN = 0.9999
        PtClass.sqmZ = 0.9999

        PtClass.Risorsa = ""

        ' Declared without a return type, the function returns Object; callers convert it to
        ' CubePuntoTopo.
        CreatePtPregeo = PtClass

    End Function

    Private Function CheckForPointOrCreateNew(Name As String, IndexPt As Integer, Optional StartRange As Integer = -1, Optional EndRange As Integer = -1) As CubePuntoTopo
        Dim mDBCubePt As CubePuntiTopo = getActiveDocument().GetPuntiTopo()
        Dim currPt As CubePuntoTopo = Nothing

        ' The range search is used only when both bounds are given; otherwise all points are
        ' searched. The result is never Nothing, because a missing name leads to a new point from
        ' CreatePtPregeo.
        If (StartRange <> -1) And (EndRange <> -1) Then
            currPt = mDBCubePt.PointAndIndexByNameInRange(StartRange, EndRange, Name, IndexPt)
        Else
            currPt = mDBCubePt.PointAndIndexByName(Name, IndexPt)
        End If
        If IsNothing(currPt) Then
            currPt = CreatePtPregeo(Name)
        End If
        Return currPt
    End Function

End Class

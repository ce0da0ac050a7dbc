' Collects the GPS stations and baselines of the active document into a network-processing dialog,
' then acts on what the user chose there. First it rejects the run unless every baseline checked
' in the grid-transformed surveys carries a covariance string and none of those surveys is already
' marked "NetProcessed". Next it fills the dialog's arrays Direzioni and PuntiCalcolo, their
' counters and three grids, using one shared index per entry. After ShowDialog the same arrays
' drive one of three outcomes: handing the baselines to a base-selection dialog, cancelling, or
' writing a new "NetProcessed" survey into the document. Every path frees the dialog's arrays and
' disposes the dialog.
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.InOutData

Partial Public Class rito
	Inherits System.Windows.Forms.RibbonForm

	''' <summary>
	''' Takes no arguments and returns nothing; all input comes from the active document and
	''' var_global, and all output goes into the dialogs and the document.
	''' </summary>
	Public Sub ReteGPS()
		Cursor = Cursors.Default
		Dim isFileProj As String
		' ChangeExtension with Nothing strips the extension, so "job.thp" becomes "job". The
		' result is used as a non-empty test and as the name of the new survey.
		isFileProj = System.IO.Path.ChangeExtension(var_global.FileThpAperto, Nothing)
		Dim Document As CubeDoc.CubeDocument = var_global.getActiveDocument
		Dim sLayers = Document.GetLayers()
		Dim refSys As CubeDoc.CubeRefSys = Document.GetRefSys
		Dim n As CubeDoc.CubeFieldbook = Document.GetFieldbook
		Dim nSurvey As Integer = n.GetSurveyCount
		' Goes on when a project path exists or there are at least two surveys; otherwise control
		' drops to the warning at the end of the method.
		If isFileProj <> "" Or nSurvey > 1 Then
			' The dialog is created before validation so that the failure branch can dispose it
			' without showing it.
			Dim Import As New Postprocessing.frm_reteGPS
			Cursor = Cursors.WaitCursor
			Dim puntoFisso As String = MsgLoaderImp.GetMsg(2580)
			Dim puntoCalcolato As String = MsgLoaderImp.GetMsg(2581)
			' The extension was already stripped at 11, so only a second extension is tested here:
			' "job.txt.thp" yields ".txt", which skips collection entirely and shows an empty
			' dialog.
			If System.IO.Path.GetExtension(isFileProj) <> ".txt" Then
				Import.NomeLibretto = System.IO.Path.GetFileNameWithoutExtension(isFileProj)

				' Validation pass: the flag turns False if any checked baseline has an empty
				' gpsMat or a grid survey has FileGrid "NetProcessed". operatore ends up holding
				' the trimmed gpsMat of the last baseline visited.
				Dim controlloFlagProcessedData As Boolean = True
				Dim operatore As String = ""
				For i = 1 To nSurvey
					Dim Survey As CubeDoc.CubeSurvey = n.SurveyByIndex(i)
					Select Case Survey.TipoTrasfGPS
						Case CubeDoc.CubeSurvey.TipoTrasfGPSEnum.GRID_22, CubeDoc.CubeSurvey.TipoTrasfGPSEnum.RefStyleDatumGrid
							For ist = 1 To Survey.GetGPSStationCount
								Dim GPSStation As CubeDoc.CubeGPSStation = Survey.GPSStationByIndex(ist)
								For iBaseline = 1 To GPSStation.GetGPSBaselineCount
									Dim GPSBaseline As CubeDoc.CubeGPSBaseline = GPSStation.GPSBaselineByIndex(iBaseline)
									operatore = Trim(GPSBaseline.gpsMat)
									Try
										' Exit For leaves only the baseline loop. Later stations
										' are still visited, but the flag can never become True
										' again.
										If GPSBaseline.gpsMat = "" Then
											controlloFlagProcessedData = False
											Exit For
										End If
									Catch ex As Exception
										controlloFlagProcessedData = False
									End Try


									If controlloFlagProcessedData = False Then
										Exit For
									End If
								Next
							Next
							' "NetProcessed" is the marker written at 502 on surveys created by
							' this method. Exit For here stops the whole survey loop.
							If Survey.FileGrid = "NetProcessed" Then
								controlloFlagProcessedData = False
								Exit For
							End If
					End Select
				Next

				' Also catches the case where no grid survey or no baseline exists at all, because
				' operatore then keeps its initial "".
				If operatore = "" Then
					controlloFlagProcessedData = False
				End If

				If controlloFlagProcessedData = False Then
					Cursor = Cursors.Default
					MessageBox.Show(MsgLoaderImp.GetMsg(63242), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
					Import.Dispose()
					Exit Sub
				End If

				' Resets the counters and pre-creates 20 blank rows in each grid. Rows past the
				' 20th are added one at a time at 132, 244 and 339, so row index count-1 always
				' exists when it is written.
				Import.CtDirezioni = 0
				Import.DataGridViewDirezioni.Rows.Clear()
				Import.ctPuntiTotali = 0
				Import.DataGridViewListaPunti.Rows.Clear()
				For i = 1 To 20
					Import.DataGridViewDirezioni.Rows.Add()
				Next i
				For i = 1 To 20
					Import.DataGridViewListaPunti.Rows.Add()
				Next i
				Import.DataGridViewProgetto.Rows.Clear()
				' Counts named stations across all surveys. The value goes into each project row's
				' Tag, so all rows of one station share a number.
				Dim contRig As Integer = 0
				For i = 1 To nSurvey
					Dim Survey As CubeDoc.CubeSurvey = n.SurveyByIndex(i)
					Select Case Survey.TipoTrasfGPS
						Case CubeDoc.CubeSurvey.TipoTrasfGPSEnum.GRID_22, CubeDoc.CubeSurvey.TipoTrasfGPSEnum.RefStyleDatumGrid
							For ist = 1 To Survey.GetGPSStationCount
								Dim GPSStation As CubeDoc.CubeGPSStation = Survey.GPSStationByIndex(ist)
								' Stations with a blank name are skipped completely: they produce
								' no point and no direction.
								If GPSStation.name.Trim <> "" Then
									Dim item As CubeDoc.CubeGPSStation = Survey.GPSStationByIndex(ist)
									' westing, southing and elevation actually hold ECEF X, Y and
									' Z. They default to the station's own ground position.
									Dim westing As Double = GPSStation.GetECEFAtGround.x
									Dim southing As Double = GPSStation.GetECEFAtGround.y
									Dim elevation As Double = GPSStation.GetECEFAtGround.z

									'cerco le coordinate nei punti topo
									Try
										' If a topo point with the station's name has a coordinate
										' source of type 20, the GPS station with that source's
										' UID supplies the coordinates instead. Any failure in the
										' lookup is swallowed and leaves the defaults.
										Dim IndexPunto As CubeDoc.CubePuntoTopo = Document.GetPuntiTopo().PointByName(GPSStation.name)
										For k As Integer = 1 To IndexPunto.GetCoordSourcesCount()
											If IndexPunto.GetCoordSourceType(k - 1) = 20 Then
												Dim idStation = n.GPSStationByUIDValue(IndexPunto.GetCoordSourceUID(k - 1))
												westing = idStation.GetECEFAtGround.x
												southing = idStation.GetECEFAtGround.y
												elevation = idStation.GetECEFAtGround.z


												Exit For
											End If
										Next k
									Catch ex As Exception

									End Try

									' Station times are taken as stored strings, "date/time".
									' Baseline times are instead rebuilt from GPS week and seconds
									' at 228.
									Dim iTempoStart = GPSStation.GetFormattedStartDateUTC & "/" & GPSStation.oraInizio
									Dim iTempoEnd = GPSStation.GetFormattedEndDateUTC & "/" & GPSStation.oraFine

									' Linear search by name. A station already listed, either from
									' an earlier station or as a baseline endpoint added at 330,
									' is not added again, so each name appears once.
									Dim PuntoLetto As Boolean = False
									For c = 1 To Import.ctPuntiTotali
										If GPSStation.name = Import.PuntiCalcolo(c - 1).Nome Then
											PuntoLetto = True
											Exit For
										End If
									Next c
									If PuntoLetto = False Then
										Import.ctPuntiTotali += 1
										' The array is grown by one so that its length always
										' equals ctPuntiTotali.
										ReDim Preserve Import.PuntiCalcolo(Import.ctPuntiTotali - 1)
										Import.PuntiCalcolo(Import.ctPuntiTotali - 1).Nome = GPSStation.name
										Import.PuntiCalcolo(Import.ctPuntiTotali - 1).Pos.x = westing
										Import.PuntiCalcolo(Import.ctPuntiTotali - 1).Pos.y = southing
										Import.PuntiCalcolo(Import.ctPuntiTotali - 1).Pos.z = elevation
										' Valido 0 matters later: the lookup at 557 only matches
										' entries whose Valido is 0.
										Import.PuntiCalcolo(Import.ctPuntiTotali - 1).Valido = 0
										Import.PuntiCalcolo(Import.ctPuntiTotali - 1).Geocentrica = GPSStation.gpsGeocentrica
										Import.PuntiCalcolo(Import.ctPuntiTotali - 1).Tipo = GPSStation.gpsTipo
										' NoCombo stays True for the whole filling phase and is
										' cleared at 380 just before the dialog is shown.
										Import.NoCombo = True
										If Import.ctPuntiTotali > 20 Then Import.DataGridViewListaPunti.Rows.Add()

										' Point grid columns: 0 check, 1 name, 2 type label, 3–4
										' latitude and longitude strings, 5 height, 6–8 ECEF
										' X/Y/Z. Lengths are in local units with format "0.0000".
										Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(0).Value = True
										' A type of 0 gets the message-2581 label; any other type
										' gets the message-2580 label.
										If GPSStation.gpsTipo = 0 Then
											Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(2).Value =
												puntoCalcolato
										Else
											Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(2).Value = puntoFisso
										End If
										Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(1).Value = GPSStation.name
										' Correggo il bug per cui in caso di coordinate estere le lat 
										' lon altitudini non venivano caricate nella finestra
										Dim g3g3 As CubeDoc.Types.co3g
										' Columns 3–5 come from the station's own geographic
										' position. Columns 6–8 use the coordinates that 95 may
										' have replaced, so the two sets can describe different
										' positions.
										GPSStation.GetGeogDegAtGround(g3g3)
										Dim strLat As String = ""
										Dim strLon As String = ""
										RefSystemDatum.Geodesia.EstraeStringheLatLong(g3g3.Lat, strLat, g3g3.Lon,
																					  strLon)
										Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(3).Value = strLat
										Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(4).Value = strLon
										Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(5).Value =
											AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(g3g3.Alt, "0.0000")
										Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(6).Value =
											AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(westing, "0.0000")
										Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(7).Value =
											AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(southing, "0.0000")
										Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(
											8).Value =
											AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(elevation, "0.0000")

									End If
									' contRigPer1Pto counts the directions written for this
									' station. Only the first one shows the station's name and
									' file in the project grid.
									Dim numBaselines As Integer = GPSStation.GetGPSBaselineCount
									Dim contRigPer1Pto As Integer = 0
									contRig += 1
									For iBaseline = 1 To numBaselines
										Dim GPSBaseline As CubeDoc.CubeGPSBaseline = GPSStation.GPSBaselineByIndex(iBaseline)
										' A baseline that points back to its own station or has a
										' blank name is ignored.
										If GPSStation.name <> GPSBaseline.name And GPSBaseline.name.Trim <> "" Then
											Dim GPS3d As CubeDoc.Types.co3d
											GPSBaseline.GetECEFAtGround(GPS3d)
											' Each accepted baseline becomes one Direzioni entry.
											' CtDirezioni-1 is also the row index in the direction
											' grid and in the project grid, which was cleared at
											' 79 and gains one row per direction at 278.
											Import.CtDirezioni += 1
											contRigPer1Pto += 1
											ReDim Preserve Import.Direzioni(Import.CtDirezioni - 1)
											Import.Direzioni(Import.CtDirezioni - 1).Nome1 = GPSStation.name
											Import.Direzioni(Import.CtDirezioni - 1).Nome2 = GPSBaseline.name
											Dim percorso As String = ""
											' CercaValore looks up "FileOrigin" on the associated
											' object. If it is found, the short form is the file
											' name without extension and the full form is the
											' path. Otherwise the point name fills both fields.
											If CercaValore(GPSStation.OggettoAssociato, GPSStation.ValoreOggetto, "FileOrigin", percorso) Then
												Import.Direzioni(Import.CtDirezioni - 1).FileOrigine1 =
													System.IO.Path.GetFileNameWithoutExtension(percorso)
												Import.Direzioni(Import.CtDirezioni - 1).FileOrigine1_completo = percorso
											Else
												Import.Direzioni(Import.CtDirezioni - 1).FileOrigine1 = GPSStation.name
												Import.Direzioni(Import.CtDirezioni - 1).FileOrigine1_completo = GPSStation.name
											End If
											If CercaValore(GPSBaseline.OggettoAssociato, GPSBaseline.ValoreOggetto,
														   "FileOrigin", percorso) Then
												Import.Direzioni(Import.CtDirezioni - 1).FileOrigine2 =
													System.IO.Path.GetFileNameWithoutExtension(percorso)
												Import.Direzioni(Import.CtDirezioni - 1).FileOrigine2_completo = percorso
											Else
												Import.Direzioni(Import.CtDirezioni - 1).FileOrigine2 = GPSBaseline.name
												Import.Direzioni(Import.CtDirezioni - 1).FileOrigine2_completo = GPSBaseline.name
											End If

											Import.Direzioni(Import.CtDirezioni - 1).Tipo1 = GPSStation.gpsTipo
											Import.Direzioni(Import.CtDirezioni - 1).Tipo2 = GPSBaseline.pointType
											' Pos1 is always the station's own ECEF position,
											' while DPos below subtracts the possibly substituted
											' coordinates. Example: X 4500000.000 and endpoint
											' 4500123.456 give DPos.x 123.456.
											Import.Direzioni(Import.CtDirezioni - 1).Pos1 = GPSStation.GetECEFAtGround
											Import.Direzioni(Import.CtDirezioni - 1).Pos2 = GPS3d
											Import.Direzioni(Import.CtDirezioni - 1).DPos.x = GPS3d.x - westing
											Import.Direzioni(Import.CtDirezioni - 1).DPos.y = GPS3d.y - southing
											Import.Direzioni(Import.CtDirezioni - 1).DPos.z = GPS3d.z - elevation
											Import.Direzioni(Import.CtDirezioni - 1).Sqm.x = GPSBaseline.GpsErr.x
											Import.Direzioni(Import.CtDirezioni - 1).Sqm.y = GPSBaseline.GpsErr.y
											Import.Direzioni(Import.CtDirezioni - 1).Sqm.z = GPSBaseline.GpsErr.z
											' estrai splits gpsMat on commas into StrEstr. Its
											' first six tokens are read as XX, XY, XZ, YY, YZ, ZZ,
											' the same order the write-back at 591 produces. Val
											' always parses "." as the decimal separator, whatever
											' the culture.
											AppShared.StringUtils.estrai(",", GPSBaseline.gpsMat)
											Import.Direzioni(Import.CtDirezioni - 1).CovXX = Val(AppShared.StringUtils.StrEstr(0).Replace(",", "."))
											Import.Direzioni(Import.CtDirezioni - 1).CovXY = Val(AppShared.StringUtils.StrEstr(1).Replace(",", "."))
											Import.Direzioni(Import.CtDirezioni - 1).CovXZ = Val(AppShared.StringUtils.StrEstr(2).Replace(",", "."))
											Import.Direzioni(Import.CtDirezioni - 1).CovYY = Val(AppShared.StringUtils.StrEstr(3).Replace(",", "."))
											Import.Direzioni(Import.CtDirezioni - 1).CovYZ = Val(AppShared.StringUtils.StrEstr(4).Replace(",", "."))
											Import.Direzioni(Import.CtDirezioni - 1).CovZZ = Val(AppShared.StringUtils.StrEstr(5).Replace(",", "."))

											Import.Direzioni(Import.CtDirezioni - 1).TempoInizio1 = iTempoStart
											Import.Direzioni(Import.CtDirezioni - 1).TempoFine1 = iTempoEnd

											' Baseline start and end are stored as GPS week plus
											' seconds of week. CalcolaData turns them into
											' calendar fields.
											Dim iWEEKStart As Integer = GPSBaseline.startWeek
											Dim iWEEKEnd As Integer = GPSBaseline.endWeek
											Dim iSecondsStart As Double = GPSBaseline.startSeconds
											Dim iSecondsEnd As Double = GPSBaseline.endSeconds

											Dim anno As Integer
											Dim mese As Integer
											Dim giorno As Integer
											Dim ora As Integer
											Dim minuti As Integer
											Dim lSec As Double

											RefSystemDatum.Geodesia.CalcolaData(iWEEKStart, iSecondsStart, anno, mese,
																				giorno, ora, minuti, lSec)
											' The format is dd-MM-yyyy/HH:mm:ss, with seconds
											' padded to 10 characters, so a 9-character
											' "5.2500000" becomes "05.2500000".
											Import.Direzioni(Import.CtDirezioni - 1).TempoInizio2 =
												giorno.ToString.PadLeft(2, "0"c) & "-" & mese.ToString.PadLeft(2, "0"c) & "-" &
												anno.ToString & "/" & ora.ToString.PadLeft(2, "0"c) & ":" &
												minuti.ToString.PadLeft(2, "0"c) & ":" &
												AppSharedCS.NumFormat.MyOutFormat(lSec, "0.0000000", 0).PadLeft(10, "0"c)
											' The same date variables are reused for the end time,
											' so the start string must be built before this call.
											RefSystemDatum.Geodesia.CalcolaData(iWEEKEnd, iSecondsEnd, anno, mese, giorno,
																				ora, minuti, lSec)

											Import.Direzioni(Import.CtDirezioni - 1).TempoFine2 =
												giorno.ToString.PadLeft(2, "0"c) & "-" & mese.ToString.PadLeft(2, "0"c) & "-" &
												anno.ToString & "/" & ora.ToString.PadLeft(2, "0"c) & ":" &
												minuti.ToString.PadLeft(2, "0"c) & ":" &
												AppSharedCS.NumFormat.MyOutFormat(lSec, "0.0000000", 0).PadLeft(10, "0"c)

											If Import.CtDirezioni > 20 Then Import.DataGridViewDirezioni.Rows.Add()

											Import.DataGridViewDirezioni.Rows(Import.CtDirezioni - 1).Cells(0).Value = True
											Import.DataGridViewDirezioni.Rows(Import.CtDirezioni - 1).Cells(1).Value =
												Import.Direzioni(Import.CtDirezioni - 1).Nome1 & " " &
												Import.Direzioni(Import.CtDirezioni - 1).Nome2
											Import.DataGridViewDirezioni.Rows(Import.CtDirezioni - 1).Cells(2).Value =
												System.IO.Path.GetFileNameWithoutExtension(
													Import.Direzioni(Import.CtDirezioni - 1).FileOrigine1)
											Import.DataGridViewDirezioni.Rows(Import.CtDirezioni - 1).Cells(3).Value =
												System.IO.Path.GetFileNameWithoutExtension(
													Import.Direzioni(Import.CtDirezioni - 1).FileOrigine2)
											Import.DataGridViewDirezioni.Rows(Import.CtDirezioni - 1).Cells(4).Value =
												AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(
													Import.Direzioni(Import.CtDirezioni - 1).DPos.x, "0.0000")
											Import.DataGridViewDirezioni.Rows(Import.CtDirezioni - 1).Cells(5).Value =
												AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(
													Import.Direzioni(Import.CtDirezioni - 1).DPos.y, "0.0000")
											Import.DataGridViewDirezioni.Rows(Import.CtDirezioni - 1).Cells(6).Value =
												AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(
													Import.Direzioni(Import.CtDirezioni - 1).DPos.z, "0.0000")
											' The factor 1000 applies to the displayed covariances
											' only. The values stored in Direzioni stay unscaled.
											Import.DataGridViewDirezioni.Rows(Import.CtDirezioni - 1).Cells(7).Value =
												AppSharedCS.NumFormat.MyOutFormat((Import.Direzioni(Import.CtDirezioni - 1).CovXX * 1000), "0.00000000", 0)
											Import.DataGridViewDirezioni.Rows(Import.CtDirezioni - 1).Cells(8).Value =
												AppSharedCS.NumFormat.MyOutFormat((Import.Direzioni(Import.CtDirezioni - 1).CovXY * 1000), "0.00000000", 0)
											Import.DataGridViewDirezioni.Rows(Import.CtDirezioni - 1).Cells(9).Value =
												AppSharedCS.NumFormat.MyOutFormat((Import.Direzioni(Import.CtDirezioni - 1).CovXZ * 1000), "0.00000000", 0)
											Import.DataGridViewDirezioni.Rows(Import.CtDirezioni - 1).Cells(10).Value =
												AppSharedCS.NumFormat.MyOutFormat((Import.Direzioni(Import.CtDirezioni - 1).CovYY * 1000), "0.00000000", 0)
											Import.DataGridViewDirezioni.Rows(Import.CtDirezioni - 1).Cells(11).Value =
												AppSharedCS.NumFormat.MyOutFormat((Import.Direzioni(Import.CtDirezioni - 1).CovYZ * 1000), "0.00000000", 0)
											Import.DataGridViewDirezioni.Rows(Import.CtDirezioni - 1).Cells(12).Value =
												AppSharedCS.NumFormat.MyOutFormat((Import.Direzioni(Import.CtDirezioni - 1).CovZZ * 1000), "0.00000000", 0)

											Import.DataGridViewProgetto.Rows.Add()
											Import.DataGridViewProgetto.Rows(Import.CtDirezioni - 1).Tag = contRig

											' The first direction of a station shows its name,
											' full file path, and whether that file exists.
											' Message 105024 is the default and is replaced by
											' 105023 when File.Exists succeeds. Any exception
											' keeps the default.
											If contRigPer1Pto = 1 Then
												Import.DataGridViewProgetto.Rows(Import.CtDirezioni - 1).Cells(0).Value =
													Import.Direzioni(Import.CtDirezioni - 1).Nome1
												Import.DataGridViewProgetto.Rows(Import.CtDirezioni - 1).Cells(1).Value =
													Import.Direzioni(Import.CtDirezioni - 1).FileOrigine1_completo

												Dim trovato As String = UCase(MsgLoaderImp.GetMsg(105024))
												Try
													If System.IO.File.Exists(
														Import.Direzioni(Import.CtDirezioni - 1).FileOrigine1_completo) Then
														trovato = UCase(MsgLoaderImp.GetMsg(105023))
													End If
												Catch ex As Exception

												End Try

												Import.DataGridViewProgetto.Rows(Import.CtDirezioni - 1).Cells(2).Value =
													trovato

											Else

												' Later directions of the same station leave the
												' first three columns blank, so the grid shows each
												' station once.
												Import.DataGridViewProgetto.Rows(Import.CtDirezioni - 1).Cells(0).Value = ""
												Import.DataGridViewProgetto.Rows(Import.CtDirezioni - 1).Cells(1).Value = ""
												Import.DataGridViewProgetto.Rows(Import.CtDirezioni - 1).Cells(2).Value = ""

											End If

											Import.DataGridViewProgetto.Rows(Import.CtDirezioni - 1).Cells(3).Value =
												Import.Direzioni(Import.CtDirezioni - 1).Nome2
											Import.DataGridViewProgetto.Rows(Import.CtDirezioni - 1).Cells(4).Value =
												Import.Direzioni(Import.CtDirezioni - 1).FileOrigine2_completo

											' Same existence check for the endpoint's origin file.
											Dim trovato1 As String = UCase(MsgLoaderImp.GetMsg(105024))
											Try
												If System.IO.File.Exists(Import.Direzioni(Import.CtDirezioni - 1).FileOrigine2_completo) Then
													trovato1 = UCase(MsgLoaderImp.GetMsg(105023))
												End If
											Catch ex As Exception

											End Try
											Import.DataGridViewProgetto.Rows(Import.CtDirezioni - 1).Cells(5).Value = trovato1

											' An endpoint joins the point list only if its name is
											' new and its pointType is 0. Its coordinates are the
											' baseline's own ECEF position, with no topo-point
											' substitution.
											PuntoLetto = False
											For c = 1 To Import.ctPuntiTotali
												If GPSBaseline.name = Import.PuntiCalcolo(c - 1).Nome Then
													PuntoLetto = True
													Exit For
												End If
											Next c
											If PuntoLetto = False And GPSBaseline.pointType = 0 Then
												GPSBaseline.GetECEFAtGround(GPS3d)
												Import.ctPuntiTotali += 1
												ReDim Preserve Import.PuntiCalcolo(Import.ctPuntiTotali - 1)
												Import.PuntiCalcolo(Import.ctPuntiTotali - 1).Nome = GPSBaseline.name
												Import.PuntiCalcolo(Import.ctPuntiTotali - 1).Pos = GPS3d
												Import.PuntiCalcolo(Import.ctPuntiTotali - 1).Valido = 0
												Import.PuntiCalcolo(Import.ctPuntiTotali - 1).Tipo = GPSBaseline.pointType
												Import.PuntiCalcolo(Import.ctPuntiTotali - 1).Geocentrica = GPSBaseline.gpsGeocentrica
												If Import.ctPuntiTotali > 20 Then Import.DataGridViewListaPunti.Rows.Add()
												Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(
													0).Value = True
												If GPSBaseline.pointType = 0 Then
													Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(2).Value = puntoCalcolato
												Else
													Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(2).Value = puntoFisso
												End If

												Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(
													1).Value = GPSBaseline.name
												' anche qui
												Dim g3g3 As CubeDoc.Types.co3g
												GPSBaseline.GetGeogDegAtGround(g3g3)
												Dim strLat As String = ""
												Dim strLon As String = ""
												RefSystemDatum.Geodesia.EstraeStringheLatLong(g3g3.Lat, strLat, g3g3.Lon,
																							  strLon)
												Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(
													3).Value = strLat
												Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(
													4).Value = strLon
												Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(
													5).Value = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(g3g3.Alt,
																												   "0.0000")
												Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(
													6).Value = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(GPS3d.x, "0.0000")
												Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(
													7).Value = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(GPS3d.y, "0.0000")
												Import.DataGridViewListaPunti.Rows(Import.ctPuntiTotali - 1).Cells(
													8).Value = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(GPS3d.z, "0.0000")
											End If
										End If
									Next iBaseline
								End If
							Next ist

					End Select
				Next i
			End If
			' ShowDialog blocks. Afterwards NuovoProgetto, then Annulla, then NomeLibretto decide
			' what happens.
			Cursor = Cursors.Default
			Import.NoCombo = False
			Import.ShowDialog()
			If Import.NuovoProgetto = True Then
				Dim frmSelezioneBasi As New Postprocessing.frm_selezioneBasi
				Dim nomeBase As String = ""
				Dim contFileBase As Integer = 0, indiceBase As Integer
				' Groups consecutive directions that share Nome1 into one ListaFileOsservazioni
				' entry. Example: A-B, A-C, D-B give entry A with 2 baselines and entry D with 1.
				' A name that recurs after another station starts a new entry.
				For i = 1 To Import.CtDirezioni
					If i = 1 Or Import.Direzioni(i - 1).Nome1 <> nomeBase Then
						contFileBase += 1
						ReDim Preserve frmSelezioneBasi.ListaFileOsservazioni(contFileBase - 1)
						frmSelezioneBasi.ListaFileOsservazioni(contFileBase - 1).NomeBase = Import.Direzioni(i - 1).Nome1
						frmSelezioneBasi.ListaFileOsservazioni(contFileBase - 1).FileOsservazioneBase =
														Import.Direzioni(i - 1).FileOrigine1_completo

						' Searches only the first CtPuntiCalcolo points. If the name is not found,
						' TipoOsservazioneBase keeps its default value.
						For c = 1 To Import.CtPuntiCalcolo
							If Import.Direzioni(i - 1).Nome1 = Import.PuntiCalcolo(c - 1).Nome Then
								frmSelezioneBasi.ListaFileOsservazioni(contFileBase - 1).TipoOsservazioneBase =
																	Import.PuntiCalcolo(c - 1).Tipo
								Exit For

							End If

						Next c

						' indiceBase keeps pointing at the current group, so the following rows
						' append baselines to it.
						nomeBase = Import.Direzioni(i - 1).Nome1
						frmSelezioneBasi.ListaFileOsservazioni(contFileBase - 1).NumFileBaseline = 0
						indiceBase = contFileBase
					End If
					frmSelezioneBasi.ListaFileOsservazioni(indiceBase - 1).NumFileBaseline += 1
					Dim numFileBase1 As Integer = frmSelezioneBasi.ListaFileOsservazioni(indiceBase - 1) _
																 .NumFileBaseline

					' The three per-group arrays grow by one in step with NumFileBaseline, so they
					' always have equal length.
					ReDim Preserve frmSelezioneBasi.ListaFileOsservazioni(indiceBase - 1).fileOsservazioneBaseLine(
																	numFileBase1 - 1)
					ReDim Preserve frmSelezioneBasi.ListaFileOsservazioni(indiceBase - 1).Nomebaseline(
																numFileBase1 - 1)
					ReDim Preserve frmSelezioneBasi.ListaFileOsservazioni(indiceBase - 1).TipoOsservazioneBaseLine(
																numFileBase1 - 1)

					frmSelezioneBasi.ListaFileOsservazioni(indiceBase - 1).Nomebaseline(numFileBase1 - 1) =
																Import.Direzioni(i - 1).Nome2
					frmSelezioneBasi.ListaFileOsservazioni(indiceBase - 1).fileOsservazioneBaseLine(
														numFileBase1 - 1) = Import.Direzioni(i - 1).FileOrigine2_completo

					For c = 1 To Import.CtPuntiCalcolo
						If Import.Direzioni(i - 1).Nome2 = Import.PuntiCalcolo(c - 1).Nome Then
							frmSelezioneBasi.ListaFileOsservazioni(indiceBase - 1).TipoOsservazioneBaseLine(
												   numFileBase1 - 1) = Import.PuntiCalcolo(c - 1).Tipo
							Exit For

						End If
					Next c
				Next i

				' Everything needed has been copied into frmSelezioneBasi, so the first dialog is
				' released before the second one opens.
				Import.Close()
				Import.Dispose()
				frmSelezioneBasi.DaDoveVengo = 2
				frmSelezioneBasi.ShowDialog()
				' Only when Memorizza_e_basta is set does the fieldbook schema get switched on and
				' the graphics regenerated.
				If frmSelezioneBasi.Memorizza_e_basta Then
					RibbonCheckBoxFbSchemaOnOff.Checked = True
					mSchemaLibretto.schemaLibrettoOn = True

					AppReferences.RitoIntf.DoRigeneraGrafica(False)
				End If
				frmSelezioneBasi.Close()
				frmSelezioneBasi.Dispose()
			Else
				' Cancel frees the arrays and returns without touching the document.
				If Import.Annulla Then
					Try
						Erase Import.Direzioni
						Erase Import.PuntiCalcolo
					Catch ex As Exception

					End Try
					Import.Close()
					Import.Dispose()
					Exit Sub
				Else

					' The write-back runs only when NomeLibretto is non-empty.
					If Import.NomeLibretto <> "" Then
						' Document and refSys are fetched again after the dialog, so the steps
						' below work on the document active at this point.
						Document.GetPuntiTopo()
						Document = var_global.getActiveDocument
						refSys = Document.GetRefSys


						Dim params As CubeDoc.CubeRefSys.RefSysParams
						Dim x As Double
						Dim y As Double
						Dim z As Double
						Dim g2d3 As CubeDoc.Types.co3d
						Dim g3g3 As CubeDoc.Types.co3g

						' Takes the first computed point, converts it from geocentric to WGS84
						' geographic coordinates in radians, and uses it to choose the UTM zone.
						' PuntiCalcolo must hold at least one element at this point.
						params = refSys.GetRefSysParams(True)
						RefSystemDatum.Geodesia.Da_Geocentriche_a_Geografiche(Import.PuntiCalcolo(0).Pos.x, Import.PuntiCalcolo(0).Pos.y,
														   Import.PuntiCalcolo(0).Pos.z, x, y, z, var_globalGPS.eWGS, var_globalGPS.AsseMinoreWGS, var_globalGPS.AsseMaggioreWGS)

						' x is latitude and y is longitude in radians. Multiplying by 180/π gives
						' degrees, for example 0.7854 gives about 45.0.
						params.EnableAutoZoneUTMWGS84(x * 180.0R / Math.PI, y * 180.0R / Math.PI, True)
						refSys.SetRefSysParams(params)
						' The reference system is set before any station is created, so the grid
						' conversions at 522 and 569 use the new zone.
						SistemaPredefinito()
						Cursor = Cursors.WaitCursor
						' The new survey's id is the count read at 16 plus one. FileGrid
						' "NetProcessed" at 502 is what makes the validation at 51 refuse a later
						' run on this document.
						nSurvey += 1
						Document = var_global.getActiveDocument
						sLayers = Document.GetLayers
						n = Document.GetFieldbook
						Dim Survey As CubeDoc.CubeSurvey = n.AddNewSurvey(Import.NomeLibretto)
						Survey.idLibretto = nSurvey
						Survey.Elaborato = False
						Survey.TipoTrasfGPS = CubeDoc.CubeSurvey.TipoTrasfGPSEnum.GRID_22
						Survey.unused_FusoUTM = 0
						Survey.flgHidden = False
						Survey.unused_Param2 = 0
						Survey.unused_Param3 = 0
						Survey.unused_Param4 = 0
						Survey.unused_Param5 = 0
						Survey.unused_Param6 = 0
						Survey.unused_Param7 = 0
						Survey.unused_TipoAltiGPS = 0
						Survey.unused_FattScala = 1
						Survey.unused_Rotazione = 0
						Survey.unused_Traslazione.x = 0
						Survey.unused_Traslazione.y = 0
						Survey.unused_Traslazione.z = 0
						Survey.FileGrid = "NetProcessed"
						Survey.unused_idLibPregeo = 0
						Survey.unused_DirImmagini = ""
						Survey.Annotazioni = ""
						Dim pStation As CubeDoc.CubeGPSStation = Nothing
						Dim parGPS As CaratteristichePuntiGPS.CaratteristichePuntiGPSData = Import.cpGPS
						' Clearing FattoMinMax makes the first baseline at 574 initialise the
						' drawing bounds instead of extending stale ones.
						var_globalGPS.FattoMinMax = False
						Dim r2s2d As CubeOfficeAppCore.CalcR2S2D = AppReferences.RitoIntf.GetR2S2D
						Dim nomeBase As String = ""
						' Creates one station per run of consecutive directions with the same
						' Nome1, as in 386. Nome1 is never blank (see 87), so pStation is always
						' set before the first baseline is added.
						For i = 1 To Import.CtDirezioni
							If Import.Direzioni(i - 1).Nome1 <> nomeBase Then
								Dim westing As Double = Import.Direzioni(i - 1).Pos1.x
								Dim southing As Double = Import.Direzioni(i - 1).Pos1.y
								Dim elevation As Double = Import.Direzioni(i - 1).Pos1.z
								pStation = Survey.AddNewGPSStation(Import.Direzioni(i - 1).Nome1)
								pStation.antennaModel = ""
								pStation.centerPhaseZ_of_baselines = 0
								pStation.name = Import.Direzioni(i - 1).Nome1
								' The station is placed at Pos1. Its grid coordinates are set only
								' if the geographic conversion succeeds.
								pStation.SetECEFAtGround(New CubeDoc.Types.co3d().setxyz(westing, southing, elevation))
								If pStation.GetGeogDegAtGround(g3g3) = True Then
									refSys.ConvertGPSLLHToGrid(g3g3, g2d3)
									pStation.gridCoordsAtGround = g2d3

								End If

								pStation.gpsColoreSimb = parGPS.ColoreStations
								pStation.gpsLayer = LayerByName(parGPS.LayerStations, True, parGPS.InvisibleStations)
								pStation.gpsSimbolo = parGPS.NumeroSimboloStations
								pStation.tiltDeltas.x = 0
								pStation.tiltDeltas.y = 0
								pStation.tiltDeltas.z = 0
								pStation.correctionType = ""
								pStation.strumento = ""
								pStation.snStrumento = ""
								pStation.modem = ""
								pStation.ntripServer = ""
								pStation.ntripMountPoint = ""
								pStation.SetStartDateNotValid()
								pStation.oraInizio = ""
								pStation.SetEndDateNotValid()
								pStation.oraFine = ""
								nomeBase = Import.Direzioni(i - 1).Nome1
							End If

							Dim pBaseline As CubeDoc.CubeGPSBaseline = pStation.AddNewGPSBaseline(
														Import.Direzioni(i - 1).Nome2)

							' Every written baseline becomes a CALCULATED_POINT, whatever its
							' original type.
							pBaseline.pointType = CubeDoc.CubeGPSBaseline.PointTypeEnum.CALCULATED_POINT
							pBaseline.info = ""

							Dim Easting As Double
							Dim Northing As Double
							RefSystemDatum.Geodesia.Da_Geocentriche_a_Geografiche(Import.Direzioni(i - 1).Pos2.x, Import.Direzioni(i - 1).Pos2.y, Import.Direzioni(i - 1).Pos2.z, x, y, z, var_globalGPS.eWGS, var_globalGPS.AsseMinoreWGS, var_globalGPS.AsseMaggioreWGS)
							' Finds the first valid computed point named like the endpoint. If
							' none matches, nFoundInd stays 1 and the first point's SQM and
							' covariances are used.
							Dim nFoundInd As Integer = 1
							For i3 = 1 To Import.CtPuntiCalcolo
								If Import.PuntiCalcolo(i3 - 1).Valido = 0 And Import.PuntiCalcolo(i3 - 1).Nome = Import.Direzioni(i - 1).Nome2 Then
									nFoundInd = i3
									Exit For
								End If
							Next i3
							' The endpoint's position comes from Pos2, converted to degrees as at
							' 476 and then to grid coordinates for the bounds.
							Dim BaseLat As Double = x * 180 / Math.PI
							Dim BaseLon As Double = y * 180 / Math.PI
							' Set the baseline to chart coordinates.
							pBaseline.SetGeogDegAtGround(BaseLat, BaseLon, z)
							g3g3.Lat = BaseLat
							g3g3.Lon = BaseLon
							g3g3.Alt = z
							refSys.ConvertGPSLLHToGrid(g3g3, g2d3)
							pBaseline.gridCoordsAtGround = g2d3
							' Set the DWG bounds inclusive of the baseline.
							Easting = g2d3.x
							Northing = g2d3.y
							' The first baseline sets the bounds to a single point; each baseline
							' after that widens them.
							If Not var_globalGPS.FattoMinMax Then
								r2s2d.SetDwgRealBounds(Easting, Northing, Easting, Northing)
								var_globalGPS.FattoMinMax = True
							End If
							r2s2d.IncludeInDwgBounds(Easting, Northing)

							' Set the baseline's GDOPS.  Just assume great precision.
							pBaseline.PDOP = 1.0
							pBaseline.HDOP = 1.0
							pBaseline.VDOP = 1.0
							pBaseline.TDOP = 1.0
							pBaseline.GDOP = 1.0
							pBaseline.GpsErr.x = Import.PuntiCalcolo(nFoundInd - 1).SQM.x
							pBaseline.GpsErr.y = Import.PuntiCalcolo(nFoundInd - 1).SQM.y
							pBaseline.GpsErr.z = Import.PuntiCalcolo(nFoundInd - 1).SQM.z
							' Set the baseline's GPS calculation status.
							pBaseline.solutionStatus = "Postprocessed"
							' Rebuilds the six covariances as a comma-joined string in the order
							' parsed at 205. Replace turns culture decimal commas into dots, so
							' 0,0001 becomes "0.0001" and the separators stay unambiguous.
							Dim operatore As String =
									Import.PuntiCalcolo(nFoundInd - 1).CovXX.ToString.Replace(",", ".") & "," &
									Import.PuntiCalcolo(nFoundInd - 1).CovXY.ToString.Replace(",", ".") & "," &
									Import.PuntiCalcolo(nFoundInd - 1).CovXZ.ToString.Replace(",", ".") & "," &
									Import.PuntiCalcolo(nFoundInd - 1).CovYY.ToString.Replace(",", ".") & "," &
									Import.PuntiCalcolo(nFoundInd - 1).CovYZ.ToString.Replace(",", ".") &
									"," & Import.PuntiCalcolo(nFoundInd - 1).CovZZ.ToString.Replace(",", ".")

							pBaseline.gpsMat = operatore

							pBaseline.gpsEpoche = 0
							pBaseline.localTime_DDMMYYYY_HHMMSS = ""
							' Clear the baseline's SVs tracked count.
							pBaseline.satLockedCount.setAllTo(0)
							pBaseline.satTrackedCount.setAllTo(0)
							pBaseline.unused_AntennaHeightMode = 0

							' Week and seconds are zeroed, so no acquisition time is kept on the
							' new baselines.
							pBaseline.startWeek = 0
							pBaseline.startSeconds = 0
							pBaseline.endWeek = 0
							pBaseline.endSeconds = 0

							' Clear the baseline's tilt delta values.
							pBaseline.tiltDeltas.y = 0
							pBaseline.tiltDeltas.x = 0
							pBaseline.tiltDeltas.z = 0
							' Set the baseline's display properties.
							pBaseline.gpsColoreSimb = parGPS.ColoreFixed
							pBaseline.gpsColoreTxt = parGPS.ColoreTestiFonte
							pBaseline.gpsDimSimb = parGPS.DimSimboliTopo
							pBaseline.gpsRotSimb = 0
							pBaseline.gpsHFont = parGPS.ColoreTestiFonte
							pBaseline.gpsNomeFont = parGPS.NomeFonteTXT
							pBaseline.gpsOffset.x = 1.1
							pBaseline.gpsOffset.y = 2 / 3.0
							pBaseline.gpsSimbolo = parGPS.NumeroSimboloFixed
							pBaseline.gpsLayer = LayerByName(parGPS.LayerFixed, True)
							pBaseline.gpsIdLib = nSurvey
							pBaseline.gpsAttivo = False
							pBaseline.gpsScheda = 0
							pBaseline.gpsPhoto = 0
						Next i
						' Error ellipses are drawn only when the dialog produced some. Each
						' display property is read in its own Try, falling back to the saved
						' setting.
						If Import.ctEllisse > 0 Then

							Dim cpEll As CaratteristichePuntiGPS.CaratteristicheEllisseData = Import.cpEll
							Dim ColoreEll As Short
							Dim ColoreAssiEll As Short
							Dim LayerEll As String
							Dim FScalaEll As Double
							Dim EllissiAttive As Boolean

							Try
								ColoreEll = cpEll.ColoreEll
							Catch ex As Exception
								ColoreEll = My.Settings.ColoreEllisse
							End Try

							Try
								ColoreAssiEll = cpEll.ColoreAssiEll
							Catch ex As Exception
								ColoreAssiEll = My.Settings.ColoreAssi
							End Try

							Try
								LayerEll = cpEll.LayerEll
							Catch ex As Exception
								LayerEll = My.Settings.LayerEll
							End Try


							Try
								FScalaEll = cpEll.FScalaEll
							Catch ex As Exception
								FScalaEll = My.Settings.FScalaEll
							End Try

							Try
								EllissiAttive = cpEll.EllissiAttive
							Catch ex As Exception
								EllissiAttive = CBool(My.Settings.EllissiAttive)
							End Try


							' The chosen values are written back and saved, so the next run's
							' fallbacks match this run.
							My.Settings.ColoreEllisse = ColoreEll
							My.Settings.ColoreAssi = ColoreAssiEll
							My.Settings.LayerEll = LayerEll
							My.Settings.FScalaEll = FScalaEll
							My.Settings.EllissiAttive = CStr(EllissiAttive)

							My.Settings.Save()

							For i As Integer = 1 To Import.ctEllisse

								RefSystemDatum.Geodesia.Da_Geocentriche_a_Geografiche(Import.EllisseErrore(i - 1).Pos.x, Import.EllisseErrore(i - 1).Pos.y, Import.EllisseErrore(i - 1).Pos.z, x, y, z, var_globalGPS.eWGS, var_globalGPS.AsseMinoreWGS, var_globalGPS.AsseMaggioreWGS)

								Dim BaseLat As Double = x * 180 / Math.PI
								Dim BaseLon As Double = y * 180 / Math.PI
								' Set the baseline to chart coordinates.
								g3g3.Lat = BaseLat
								g3g3.Lon = BaseLon
								g3g3.Alt = z
								refSys.ConvertGPSLLHToGrid(g3g3, g2d3)
								Dim easting As Double = g2d3.x
								Dim northing As Double = g2d3.y


								Dim asseMaggiore As Double = Import.EllisseErrore(i - 1).AsseMaggiore
								Dim asseMinore As Double = Import.EllisseErrore(i - 1).AsseMinore

								' The ellipse uses the azimuth minus 90, wrapped into 0–360: 30
								' gives -60 and then 300. The axis lines at 705 get the unrotated
								' azimuth.
								Dim azimut As Double = Import.EllisseErrore(i - 1).Azimut - 90

								If azimut < 0 Then azimut += 360

								DrawRotatedEllipse(easting, northing, asseMaggiore, asseMinore, azimut, g2d3.z, ColoreEll, LayerEll, FScalaEll, EllissiAttive)
								LineeAssiEllisse(easting, northing, asseMaggiore, asseMinore, Import.EllisseErrore(i - 1).Azimut, g2d3.z, ColoreAssiEll, LayerEll, FScalaEll, EllissiAttive)
							Next

						End If


						' Once the survey is complete, its stations are imported as topo points.
						' After that the display, the layer list and the project state are
						' refreshed.
						FattoreScalaPixel2D(True)
						InOutData.importaGpsComePuntiTopo(Survey, nSurvey, False, True, False, False)

						RibbonCheckBoxFbSchemaOnOff.Checked = True
						mSchemaLibretto.schemaLibrettoOn = True
						AppReferences.RitoIntf.DoRigeneraGrafica(False)
						PopolaListaLayer()
						AggiornaAutoGestioneProgetto()
						Cursor = Cursors.Default
					End If
				End If
				' Frees the dialog's arrays on both the base-selection path and the write-back
				' path. Any exception from Erase is ignored.
				Try
					Erase Import.Direzioni
					Erase Import.PuntiCalcolo
					Erase Import.EllisseErrore
				Catch ex As Exception

				End Try
				Import.Close()
				Import.Dispose()
			End If


			' Prevents the success paths from falling into the warning below, which is reached
			' only when the entry test at 17 fails.
			Exit Sub

		End If
		' Same message pair as the validation failure at 64.
		MessageBox.Show(MsgLoaderImp.GetMsg(63242), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK,
							MessageBoxIcon.Exclamation)
	End Sub

End Class

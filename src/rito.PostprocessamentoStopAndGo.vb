' Runs GNSS post-processing for the active document, in stop-and-go or kinematic mode. Baselines
' are gathered from the fieldbook surveys into the dialog's PostProcessPoint array and its grid,
' together with the overall GPS time span and one occupation bar per survey, and then the dialog
' is shown modally. After OK, the routine can write corrected coordinates back onto the original
' baselines, topo points, contour vertices and plan entities. It can also build a new survey
' holding copies of the corrected baselines, and import the kinematic track as a polyline, as
' points, or both. Each write is preceded by an undo record. The PostProcessPoint array links
' collection to write-back, matched by survey title and baseline name or by measured coordinates.
Imports CubeOfficeAppCore
Imports System.Math
Imports System.IO
Imports CubeOffice.GeomTopoModule
Imports rp = CubeReports.ReportServices
Imports CubeNativeUtilsInterop
Imports AppSharedCS

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm


    ''' <summary>
    ''' isKinematic selects both the dialog mode and how the fieldbook is gathered. Stop-and-go
    ''' needs at least one survey and one accepted baseline. Kinematic mode can reach the dialog
    ''' with no baselines at all.
    ''' </summary>
    Friend Sub eseguePostprocessamentoStopAndGoOCinematico(ByVal isKinematic As Boolean)

        ' Nothing happens unless at least one of the two post-processing module flags is enabled.
        If CubeDoc.ModuleAppID.isModuleEnabled_P_L1 = False And CubeDoc.ModuleAppID.isModuleEnabled_P_L2 = False Then Return

        ' The active window is captured before any dialog opens. Both undo records written later
        ' store this value in their header.
        Dim windowActive As AppWindowIDs.ActiveWindowEnum = getActiveWindow()

        Dim d As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim ref_Sist As CubeDoc.CubeRefSystem = d.GetRefSys()
        Dim e As CubeDoc.CubeEntDisPianta = d.GetEntDisPianta()

        ' Surveys are addressed 1-based, from 1 to GetSurveyCount, in every loop below.
        Dim fb As CubeDoc.CubeFieldbook = d.GetFieldbook()
        Dim nLibrettiProcessabili As Integer = fb.GetSurveyCount()

        ' Only stop-and-go mode stops on an empty fieldbook. Kinematic mode goes on so the dialog
        ' can still process kinematic data.
        If isKinematic = False AndAlso nLibrettiProcessabili = 0 Then

            MessageBox.Show(MsgLoaderImp.GetMsg(2511), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return

        End If

        'Salva i dati gps in uno struttura temporanea

        Dim f As New Postprocessing.frm_postprocessing(d, If(isKinematic = True, Postprocessing.frm_postprocessing.WhatToProcessEnum.KINEMATIC_POINTS_ONLY, Postprocessing.frm_postprocessing.WhatToProcessEnum.STOPANDGO_POINTS_ONLY))
        Dim i As Integer
        Dim Nlibretto As Integer
        Dim ContPunti As Integer
        ' Every survey title goes into NomiLibretti, whatever its GPS transformation type. Survey
        ' n is stored at index n-1.
        For Nlibretto = 1 To nLibrettiProcessabili
            Dim Libretto As CubeDoc.CubeSurvey = fb.SurveyByIndex(Nlibretto)
            ReDim Preserve f.NomiLibretti(Nlibretto - 1)
            f.NomiLibretti(Nlibretto - 1) = Libretto.Titolo
        Next Nlibretto
        ' The grid is emptied so that row k and PostProcessPoint(k) describe the same baseline.
        ' ContDgv and ContPunti are always incremented together below.
        f.DataGridViewPunti.Rows.Clear()
        Dim ContDgv As Integer = 0
        Dim FlagGPSTime As Boolean = False
        Cursor = Cursors.WaitCursor
        ContPunti = 0

        ' In kinematic mode the survey baselines are gathered only if the user answers Yes here.
        ' Otherwise the loop at the collection step is skipped entirely.
        Dim includiPuntiNonFissi As Boolean = False
        If Not nLibrettiProcessabili <= 0 Then
            If isKinematic = True Then

                If (MessageBox.Show(MsgLoaderImp.GetMsg(63342), MsgLoaderImp.GetMsg(63341), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                    includiPuntiNonFissi = True
                End If

            End If
        End If
        ' Because And binds tighter than Or, the question is asked when (there are surveys and the
        ' mode is stop-and-go) or the user opted in above. Answering No excludes baselines whose
        ' status contains "fixed".
        Dim includiPuntiFissi As Boolean = True
        If nLibrettiProcessabili > 0 And Not isKinematic = True Or includiPuntiNonFissi = True Then
            If MessageBox.Show(MsgLoaderImp.GetMsg(2512), MsgLoaderImp.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then

                includiPuntiFissi = False

            End If
        End If

        Dim Tempo_iniz_punto1 As CubeDoc.CubeGPSTime
        Dim Tempo_fin_punto1 As CubeDoc.CubeGPSTime
        Dim StartStationOccup As CubeDoc.CubeGPSTime
        Dim EndStationOccup As CubeDoc.CubeGPSTime
        ' IndexLibrOk ends up holding the index of the last survey that contributed an accepted
        ' baseline. The new survey later copies its antenna data from that survey.
        Dim IndexLibrOk As Integer
        Dim NomeProg As String = ""
        f.ProgettoPostprocessamento = NomeProg
        f.ContaBarraOccupazione = 0
        ' The points are collected here. Each survey contributes baselines only when its
        ' correction comes from a base station or an active network. Every survey, whatever its
        ' type, still receives an occupation bar entry.
        If isKinematic = False Or includiPuntiNonFissi = True Then
            For Nlibretto = 1 To nLibrettiProcessabili

                Dim Libretto As CubeDoc.CubeSurvey = fb.SurveyByIndex(Nlibretto)
                Select Case Libretto.TipoTrasfGPS
                    Case CubeDoc.CubeSurvey.TipoTrasfGPSEnum.CORRECTION_FROM_BASE_STATION, CubeDoc.CubeSurvey.TipoTrasfGPSEnum.CORRECTION_FROM_ACTIVE_net
                        Dim nStaizHere As Integer = Libretto.GetGPSStationCount()
                        Dim progressivo As Integer = 0
                        For i1 As Integer = 1 To nStaizHere
                            Dim staz As CubeDoc.CubeGPSStation = Libretto.GPSStationByIndex(i1)
                            For i2 As Integer = 1 To staz.GetGPSBaselineCount()

                                Dim baseline As CubeDoc.CubeGPSBaseline = staz.GPSBaselineByIndex(i2)

                                ' The status is lowercased and searched for the substring "fixed".
                                ' Any status containing it is dropped when fixed points were
                                ' declined.
                                Dim incContaPunti As Boolean = True
                                If InStr(baseline.solutionStatus.ToLower(), "fixed", CompareMethod.Binary) > 0 AndAlso includiPuntiFissi = False Then

                                    incContaPunti = False

                                End If

                                ' Deleted baselines are never collected. progressivo counts
                                ' accepted baselines within the current survey only, because it is
                                ' reset for each survey.
                                If incContaPunti = True And baseline.IsDeleted() = False Then

                                    IndexLibrOk = Nlibretto
                                    progressivo = progressivo + 1
                                    ContPunti = ContPunti + 1
                                    ' The array grows by one slot per accepted baseline, and a
                                    ' fresh pp instance fills the new slot. Times, ECEF and
                                    ' geographic positions, antenna height, status and grid
                                    ' coordinates are copied in.
                                    ReDim Preserve f.PostProcessPoint(ContPunti - 1)
                                    f.PostProcessPoint(ContPunti - 1) = New Postprocessing.frm_postprocessing.pp
                                    f.PostProcessPoint(ContPunti - 1).Libretto = Libretto.Titolo
                                    f.PostProcessPoint(ContPunti - 1).Nome = baseline.name
                                    f.PostProcessPoint(ContPunti - 1).gpsStartTime.Week = baseline.startWeek
                                    f.PostProcessPoint(ContPunti - 1).gpsStartTime.TimeOfWeek = baseline.startSeconds
                                    f.PostProcessPoint(ContPunti - 1).gpsEndTime.Week = baseline.endWeek
                                    f.PostProcessPoint(ContPunti - 1).gpsEndTime.TimeOfWeek = baseline.endSeconds
                                    baseline.GetECEFAtGround(f.PostProcessPoint(ContPunti - 1).Geocentrica)
                                    baseline.GetGeogDegAtGround(f.PostProcessPoint(ContPunti - 1).Measured)
                                    f.PostProcessPoint(ContPunti - 1).Hp = baseline.antennaHeight
                                    ' A station phase-centre value above 1 is divided by 1000 on
                                    ' the station object itself. For example, 65 becomes 0.065.
                                    ' Later baselines of the same station then see the already
                                    ' scaled value and are not scaled again.
                                    If staz.centerPhaseZ_of_baselines > 1 Then
                                        staz.centerPhaseZ_of_baselines /= 1000.0
                                    End If
                                    f.PostProcessPoint(ContPunti - 1).CentroFase_of_rover = staz.centerPhaseZ_of_baselines
                                    f.PostProcessPoint(ContPunti - 1).Stato = baseline.solutionStatus
                                    ' MeasCoord keeps the grid coordinates as measured. The
                                    ' contour and plan-entity passes later find vertices to move
                                    ' by comparing against these values.
                                    f.PostProcessPoint(ContPunti - 1).MeasCoord.x = baseline.gridCoordsAtGround.x
                                    f.PostProcessPoint(ContPunti - 1).MeasCoord.y = baseline.gridCoordsAtGround.y
                                    f.PostProcessPoint(ContPunti - 1).MeasCoord.z = baseline.gridCoordsAtGround.z
                                    ContDgv += 1
                                    f.DataGridViewPunti.Rows.Add()

                                    ' The grid columns are filled in order: selected flag, survey
                                    ' title, baseline name, antenna height in local units to four
                                    ' decimals, a processing-state text, start date/time,
                                    ' occupation seconds, and lowercased status.
                                    f.DataGridViewPunti.Rows(ContDgv - 1).Cells(0).Value = True
                                    f.DataGridViewPunti.Rows(ContDgv - 1).Cells(1).Value = Libretto.Titolo
                                    f.DataGridViewPunti.Rows(ContDgv - 1).Cells(2).Value = baseline.name
                                    f.DataGridViewPunti.Rows(ContDgv - 1).Cells(3).Value = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(baseline.antennaHeight, "0.0000", 0)
                                    f.DataGridViewPunti.Rows(ContDgv - 1).Cells(4).Value = MsgLoaderImp.GetMsg(64401) 'Stato processamento

                                    Dim anno As Integer
                                    Dim mese As Integer
                                    Dim giorno As Integer
                                    Dim ore As Integer
                                    Dim minuti As Integer
                                    Dim secondi As Double

                                    Tempo_iniz_punto1.Week = baseline.startWeek
                                    Tempo_iniz_punto1.TimeOfWeek = baseline.startSeconds
                                    Tempo_fin_punto1.Week = baseline.endWeek
                                    Tempo_fin_punto1.TimeOfWeek = baseline.endSeconds

                                    RefSystemDatum.Geodesia.CalcolaData(Tempo_iniz_punto1.Week, Tempo_iniz_punto1.TimeOfWeek, anno, mese, giorno, ore, minuti, secondi)
                                    ' The date/time text is built as day-month-year, then a slash,
                                    ' then hours:minutes:seconds. The seconds text is left-padded
                                    ' with zeros to 10 characters, so a value rendered as
                                    ' 7.5000000 becomes 07.5000000.
                                    Dim Data As String = giorno.ToString.PadLeft(2, "0"c) & "-" & mese.ToString.PadLeft(2, "0"c) & "-" & anno.ToString & "/" & ore.ToString.PadLeft(2, "0"c) & ":" & minuti.ToString.PadLeft(2, "0"c) & ":" & NumFormat.MyOutFormat(secondi, "0.0000000", 0).PadLeft(10, "0"c)
                                    f.DataGridViewPunti.Rows(ContDgv - 1).Cells(5).Value = Data
                                    ' OccupyTimeSecs gives the span between start and end. CType
                                    ' to Long rounds it to whole seconds for display.
                                    Data = CType(CubeDoc.CubeGPSTime.OccupyTimeSecs(Tempo_iniz_punto1, Tempo_fin_punto1), Long).ToString
                                    f.DataGridViewPunti.Rows(ContDgv - 1).Cells(6).Value = Data
                                    f.DataGridViewPunti.Rows(ContDgv - 1).Cells(7).Value = baseline.solutionStatus.ToLower()
                                    ' The first accepted baseline of the whole run seeds
                                    ' gpsTimeMin and gpsTimeMax. Both ends of every accepted
                                    ' baseline are then passed to AssignIfBefore and
                                    ' AssignIfAfter. The new station's start and end dates are
                                    ' later taken from these two bounds.
                                    If FlagGPSTime = False Then
                                        f.gpsTimeMin = Tempo_iniz_punto1
                                        f.gpsTimeMax = Tempo_fin_punto1
                                        FlagGPSTime = True
                                    End If
                                    f.gpsTimeMin.AssignIfBefore(Tempo_iniz_punto1)
                                    f.gpsTimeMin.AssignIfBefore(Tempo_fin_punto1)
                                    f.gpsTimeMax.AssignIfAfter(Tempo_iniz_punto1)
                                    f.gpsTimeMax.AssignIfAfter(Tempo_fin_punto1)

                                    ' The first accepted baseline of each survey seeds that
                                    ' survey's occupation window. The following calls compare both
                                    ' ends of every accepted baseline in the same survey against
                                    ' it.
                                    If progressivo = 1 Then
                                        StartStationOccup = Tempo_iniz_punto1
                                        EndStationOccup = Tempo_fin_punto1
                                    End If

                                    StartStationOccup.AssignIfBefore(Tempo_iniz_punto1)
                                    StartStationOccup.AssignIfBefore(Tempo_fin_punto1)
                                    EndStationOccup.AssignIfAfter(Tempo_iniz_punto1)
                                    EndStationOccup.AssignIfAfter(Tempo_fin_punto1)

                                End If
                            Next i2
                        Next i1
                End Select
                ' One occupation bar is appended per survey, with Tipo fixed at 2. It carries the
                ' occupation window last held in StartStationOccup and EndStationOccup.
                f.ContaBarraOccupazione += 1
                ReDim Preserve f.BarraOccupazione(f.ContaBarraOccupazione - 1)
                f.BarraOccupazione(f.ContaBarraOccupazione - 1).Nome = Libretto.Titolo
                f.BarraOccupazione(f.ContaBarraOccupazione - 1).gpsStartTime = StartStationOccup
                f.BarraOccupazione(f.ContaBarraOccupazione - 1).gpsEndTime = EndStationOccup
                f.BarraOccupazione(f.ContaBarraOccupazione - 1).Tipo = 2

            Next Nlibretto

        End If

        Cursor = Cursors.Default

        ' Stop-and-go mode with no collected baseline shows a message and disposes the dialog
        ' without opening it. Kinematic mode opens the dialog even when ContPunti is 0.
        If isKinematic = False AndAlso ContPunti = 0 Then

            'Non ci sono punti gps topografici
            MessageBox.Show(MsgLoaderImp.GetMsg(2513), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            f.Close()
            f.Dispose()
            Return

        Else

            ' The grid is scrolled to the top only when it has rows. Setting
            ' FirstDisplayedScrollingRowIndex on an empty DataGridView throws.
            If f.DataGridViewPunti.Rows.Count > 0 Then
                f.DataGridViewPunti.FirstDisplayedScrollingRowIndex = 0
            End If
            ' The dialog gets the current working folder and the temporary folder. Any working
            ' folder it hands back is adopted only if that directory exists, whether the dialog
            ' returns OK or not.
            f.CartellaLavoroAttuale = var_global.CartellaLavoroAttuale
            f.ThpTempDir = mStrTempFolder
            If f.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                If Directory.Exists(f.CartellaLavoroAttuale) Then var_global.CartellaLavoroAttuale = f.CartellaLavoroAttuale
                f.Close()
                f.Dispose()
                Return
            Else
                ' Only the OK path persists the working folder to the application settings at this
                ' point.
                If Directory.Exists(f.CartellaLavoroAttuale) Then var_global.CartellaLavoroAttuale = f.CartellaLavoroAttuale
                My.Settings.CartellaLavoroAttuale = var_global.CartellaLavoroAttuale
                My.Settings.Save()
            End If

            ' The topo point count is read before any new survey is imported. The second undo
            ' record saves exactly these points.
            Dim ct As CubeDoc.CubePuntiTopo = d.GetPuntiTopo()
            Dim NumPuntiInTopo As Integer = ct.GetCount()
            Dim cpGPS As CaratteristichePuntiGPS.CaratteristichePuntiGPSData = Nothing
            cpGPS = f.cpGPS
            NomeProg = f.ProgettoPostprocessamento

            Dim Coordinate As String
            Dim Matrice As String
            Dim Layer As Short
            Dim Simb As Short
            Dim Colore As Short
            ' In replace mode the original baselines and topo points are overwritten in place. The
            ' header written next holds an Int16 code (2 bytes) and the window as a Short (2
            ' bytes), and then 4 bytes are skipped.
            If (f.SostituirePuntiGPS = True) Then
                'Memorizza i dati per l'Undo Multiplo

                var_global.ReindirFileUndo()
                var_global.MemUndo.Write(CType(31, Int16))
                var_global.MemUndo.Write(CType(windowActive, Short))
                var_global.MemUndo.Seek(4, System.IO.SeekOrigin.Current) 'riserva spazio per scrivere la quantità dopo

                Dim contaPuntiUndo As Integer = 0
                ' Every topo point is passed to MemorizzaDatiUndoPuntiTopo together with the
                ' counter. The counter's value after the loop is what fills the reserved slot.
                For NP As Integer = 1 To ct.GetCount()

                    Dim cpTopo As CubeDoc.CubePuntoTopo = ct.PointByIndex(NP)
                    MemorizzaDatiUndoPuntiTopo(contaPuntiUndo, cpTopo, NP)

                Next NP

                ' Offset 4 is the first byte after the 2-byte code and the 2-byte window. That is
                ' exactly the slot reserved earlier, so the count lands there before the stream is
                ' closed.
                var_global.MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
                var_global.MemUndo.Write(contaPuntiUndo)
                var_global.MemUndo.Close()

                ' Every baseline of every survey is checked against the post-processed points.
                ' Only a point with the same survey title and baseline name, and whose valid flag
                ' is NO_ERROR, changes it. Each survey is also marked Postprocessed and unhidden.
                For Nr As Integer = 1 To nLibrettiProcessabili
                    Dim Survey As CubeDoc.CubeSurvey = fb.SurveyByIndex(Nr)
                    Survey.FileGrid = "Postprocessed"
                    Survey.flgHidden = False
                    Dim nStaiz As Integer = Survey.GetGPSStationCount()
                    For hStaiz As Integer = 1 To nStaiz
                        Dim Statio As CubeDoc.CubeGPSStation = Survey.GPSStationByIndex(hStaiz)
                        Dim NBase As Integer = Statio.GetGPSBaselineCount()
                        For KBase As Integer = 1 To NBase
                            Dim BaseLine As CubeDoc.CubeGPSBaseline = Statio.GPSBaselineByIndex(KBase)
                            For CP As Integer = 1 To ContPunti
                                With f.PostProcessPoint(CP - 1)

                                    If .Libretto = Survey.Titolo AndAlso .Nome = BaseLine.name And ._Valido = Postprocessing.frm_postprocessing.pp_valid_flag_enum.NO_ERROR Then

                                        ' The corrected geographic position is written at the
                                        ' baseline's own antenna height. The grid coordinates and
                                        ' status are then replaced by the dialog's new values.
                                        BaseLine.SetGeogDegAtGround(.Corrected, BaseLine.antennaHeight)
                                        BaseLine.gridCoordsAtGround.x = .NewCoordinates.x
                                        BaseLine.gridCoordsAtGround.y = .NewCoordinates.y
                                        BaseLine.gridCoordsAtGround.z = .NewCoordinates.z
                                        BaseLine.solutionStatus = .NuovoStato
                                        ' Layer, colour and symbol follow the new status. A status
                                        ' outside these six keeps the values of the previous
                                        ' match, because the three variables are declared outside
                                        ' the loops; before any match they are 0.
                                        Select Case .NuovoStato
                                            Case "fixed"
                                                Layer = InOutData.LayerByName(cpGPS.LayerFixed, True, False)
                                                Colore = cpGPS.ColoreFixed
                                                Simb = cpGPS.NumeroSimboloFixed
                                            Case "float"
                                                Layer = InOutData.LayerByName(cpGPS.LayerFloat, True, False)
                                                Colore = cpGPS.ColoreFloat
                                                Simb = cpGPS.NumeroSimboloFloat
                                            Case "sbas"
                                                Layer = InOutData.LayerByName(cpGPS.LayerSbas, True, False)
                                                Colore = cpGPS.ColoreSbas
                                                Simb = cpGPS.NumeroSimboloSbas
                                            Case "dgps"
                                                Layer = InOutData.LayerByName(cpGPS.LayerDgps, True, False)
                                                Colore = cpGPS.ColoreDgps
                                                Simb = cpGPS.NumeroSimboloDGps
                                            Case "single"
                                                Layer = InOutData.LayerByName(cpGPS.LayerSingle, True, False)
                                                Colore = cpGPS.ColoreSingle
                                                Simb = cpGPS.NumeroSimboloSingle
                                            Case "ppp"
                                                'A 2542
                                                Layer = InOutData.LayerByName(cpGPS.LayerPPP, True, False)
                                                Colore = cpGPS.ColorePPP
                                                Simb = cpGPS.NumeroSimboloPPP
                                        End Select
                                        ' The six covariance terms are joined into one
                                        ' comma-separated string. Any comma in a number is first
                                        ' turned into a dot, so the separators stay unambiguous
                                        ' under a comma-decimal culture. For example, 0,0001 is
                                        ' written as 0.0001.
                                        Matrice = .CovXX.ToString.Replace(",", ".") & "," & .CovXY.ToString.Replace(",", ".") & "," & .CovXZ.ToString.Replace(",", ".") & "," & .CovYY.ToString.Replace(",", ".") & "," & .CovYZ.ToString.Replace(",", ".") & "," & .CovZZ.ToString.Replace(",", ".")
                                        BaseLine.gpsMat = Matrice
                                        BaseLine.gpsLayer = Layer
                                        BaseLine.gpsSimbolo = Simb
                                        BaseLine.gpsColoreSimb = Colore
                                        BaseLine.gpsDimSimb = cpGPS.DimSimboliTopo
                                        BaseLine.gpsColoreTxt = cpGPS.ColoreTestiFonte
                                        BaseLine.gpsNomeFont = cpGPS.NomeFonteTXT
                                        BaseLine.gpsHFont = cpGPS.DimTestiFonte
                                        ' The topo point with the same name as the post-processed
                                        ' point receives a new GPS-survey coordinate source. That
                                        ' source is tied to the baseline UID, and the point takes
                                        ' the new display style.
                                        Dim puntoTopoCorrispondente As CubeDoc.CubePuntoTopo = ct.PointByName(.Nome)
                                        ' Whether or not a topo point is found, the search through
                                        ' the post-processed points for this baseline ends here.
                                        If IsNothing(puntoTopoCorrispondente) Then Exit For

                                        puntoTopoCorrispondente.AddCoordSource(False, CubeDoc.PointCoordSourceType.FROMGPS_SURVEY, BaseLine.GetUIDValue(), .NewCoordinates)
                                        puntoTopoCorrispondente.ColoreSimb = Colore
                                        puntoTopoCorrispondente.Layer = Layer
                                        puntoTopoCorrispondente.DimSimb = cpGPS.DimSimboliTopo
                                        puntoTopoCorrispondente.Simbolo = Simb
                                        puntoTopoCorrispondente.ColoreTxt = cpGPS.ColoreTestiFonte
                                        puntoTopoCorrispondente.HFont = cpGPS.DimTestiFonte
                                        puntoTopoCorrispondente.NomeFont = cpGPS.NomeFonteTXT
                                        Exit For
                                    End If

                                End With
                            Next CP
                        Next KBase
                    Next hStaiz
                Next Nr

                Dim CoordXComp As String
                Dim CoordYComp As String
                Dim CoordXMpp As String
                Dim CoordYMpp As String
                ' Contour vertices are moved when their X and Y match a valid point's measured
                ' grid coordinates. Both sides are formatted to four decimals, so values that
                ' agree once rounded to four places count as equal. Any exception ends the contour
                ' pass silently; contours already handled keep their edits.
                Try

                    'MODIFICA CONTORNI 
                    Dim Cont As CubeDoc.CubeContorni
                    Cont = d.GetContorni()
                    Dim TotCont As Integer = Cont.GetCount
                    Dim Cn As CubeDoc.Contorno
                    Dim Sup As Double = 0.0
                    Dim Perim As Double = 0.0
                    Dim Perim3d As Double = 0.0
                    Dim DeltaX As Double
                    Dim DeltaY As Double
                    Dim DeltaZ As Double
                    For Ncont As Integer = 1 To TotCont
                        Cn = Cont.ContornoByIndex(Ncont)
                        Sup = 0.0
                        Perim = 0.0
                        Perim3d = 0.0
                        ' At most one post-processed point moves each vertex. The first match sets
                        ' x, y and z from NewCoordinates and ends the inner search.
                        For Nv As Integer = 1 To Cn.NumV
                            CoordXComp = NumFormat.MyOutFormat(Cn.vertex(Nv).x, "0.0000", 0)
                            CoordYComp = NumFormat.MyOutFormat(Cn.vertex(Nv).y, "0.0000", 0)
                            For PP As Integer = 1 To ContPunti
                                With f.PostProcessPoint(PP - 1)
                                    If ._Valido = Postprocessing.frm_postprocessing.pp_valid_flag_enum.NO_ERROR Then

                                        CoordXMpp = NumFormat.MyOutFormat(.MeasCoord.x, "0.0000", 0)
                                        CoordYMpp = NumFormat.MyOutFormat(.MeasCoord.y, "0.0000", 0)
                                        If (CoordXComp = CoordXMpp) And (CoordYComp = CoordYMpp) Then
                                            Cn.vertex(Nv).x = .NewCoordinates.x
                                            Cn.vertex(Nv).y = .NewCoordinates.y
                                            Cn.vertex(Nv).z = .NewCoordinates.z
                                            Exit For
                                        End If

                                    End If
                                End With
                            Next PP
                        Next Nv
                        ' Perimeter, slope perimeter and area are recomputed over consecutive
                        ' vertex pairs only, from vertex 1 to NumV. The area uses the trapezoid
                        ' sum of dx·(y1+y2)/2. For the square (0,0),(1,0),(1,1),(0,1),(0,0), the
                        ' terms are 0, 0, -1 and 0, so Abs gives an area of 1.
                        For N As Integer = 1 To Cn.NumV - 1
                            DeltaX = Cn.vertex(N + 1).x - Cn.vertex(N).x
                            DeltaY = Cn.vertex(N + 1).y - Cn.vertex(N).y
                            DeltaZ = Cn.vertex(N + 1).z - Cn.vertex(N).z
                            ' Perimetro is the horizontal length of the edges. PerimetroInclinato
                            ' also includes the Z differences.
                            Perim += Sqrt(DeltaX * DeltaX + DeltaY * DeltaY)
                            Perim3d += Sqrt(DeltaX * DeltaX + DeltaY * DeltaY + DeltaZ * DeltaZ)
                            Sup += DeltaX * (Cn.vertex(N + 1).y + Cn.vertex(N).y) / 2 'Area Proiettata nel piano
                        Next N
                        Cn.SupCensEsposta = Abs(Sup)
                        Cn.Perimetro = Perim
                        Cn.PerimetroInclinato = Perim3d
                    Next Ncont

                Catch ex As Exception
                End Try


                'MODIFICA ENTITA' SCARICATE DA GALILEO
                Try

                    ' Plan drawing entities are matched the same way as the contours: a vertex's X
                    ' and Y formatted to four decimals must equal a valid point's measured
                    ' coordinates. Any exception likewise ends this pass without a message.
                    Dim NumEntGal As Integer = e.GetCount()
                    For nEnt As Integer = 1 To NumEntGal

                        Dim entGal As CubeDoc.Types.Disegno = e.EntDisPiantaByIndex(nEnt)
                        Dim NumVgal As Integer = entGal.Num
                        For nVert As Integer = 1 To NumVgal
                            CoordXComp = NumFormat.MyOutFormat(entGal.VertexCoords(nVert).x, "0.0000", 0)
                            CoordYComp = NumFormat.MyOutFormat(entGal.VertexCoords(nVert).y, "0.0000", 0)

                            For PP As Integer = 1 To ContPunti
                                With f.PostProcessPoint(PP - 1)
                                    If ._Valido = Postprocessing.frm_postprocessing.pp_valid_flag_enum.NO_ERROR Then

                                        CoordXMpp = NumFormat.MyOutFormat(.MeasCoord.x, "0.0000", 0)
                                        CoordYMpp = NumFormat.MyOutFormat(.MeasCoord.y, "0.0000", 0)
                                        ' SetVertexCoords replaces the whole vertex, Z included,
                                        ' with the point's corrected grid coordinates. The first
                                        ' match wins.
                                        If (CoordXComp = CoordXMpp) And (CoordYComp = CoordYMpp) Then
                                            entGal.SetVertexCoords(nVert, .NewCoordinates)
                                            Exit For
                                        End If

                                    End If
                                End With
                            Next PP
                        Next nVert
                    Next nEnt

                Catch ex As Exception
                End Try

                'Rigenera la grafica
                RigeneraGrafica(False)

            End If

            'Scrittura del nuovo libretto

            If Not f.NuovoLibrettoGPS = "" Then
                ' A non-empty new survey name builds a new survey. Its undo record holds a code,
                ' the window, the count of topo points taken before the import, and then each of
                ' those points' coordinate-origin data.
                var_global.ReindirFileUndo()
                var_global.MemUndo.Write(CType(50, Int16))
                var_global.MemUndo.Write(CType(windowActive, Short))
                'Salvo il numero dei punti totali da cancellare
                var_global.MemUndo.Write(NumPuntiInTopo)
                For np As Integer = 1 To NumPuntiInTopo
                    Dim puntoTopo As CubeDoc.CubePuntoTopo = ct.PointByIndex(np)
                    puntoTopo.WriteCoordsOriginDataToUndoStream(var_global.MemUndo)
                Next np
                var_global.MemUndo.Close()

                ' EstensioneNomi is prefixed to every copied baseline name. nSurvToRead, one more
                ' than the original survey count, becomes the new survey's id and each copied
                ' baseline's gpsIdLib.
                Dim ExtToAttach As String = f.EstensioneNomi
                Dim i1, i2 As Integer
                Dim nSurvToRead As Integer = nLibrettiProcessabili
                nSurvToRead += 1
                ' The new survey is always of base-station correction type and marked
                ' Postprocessed. Its unused parameters are zeroed, with the scale factor set to 1.
                Dim survey2 As CubeDoc.CubeSurvey = fb.AddNewSurvey(f.NuovoLibrettoGPS, -1)
                survey2.idLibretto = nSurvToRead
                survey2.Elaborato = False 'bisogna forzare il reindirizzamento degli oggetti.
                survey2.TipoTrasfGPS = CubeDoc.CubeSurvey.TipoTrasfGPSEnum.CORRECTION_FROM_BASE_STATION
                survey2.unused_FusoUTM = 0
                survey2.flgHidden = False
                survey2.unused_Param2 = 0.0
                survey2.unused_Param3 = 0.0
                survey2.unused_Param4 = 0.0
                survey2.unused_Param5 = 0.0
                survey2.unused_Param6 = 0.0
                survey2.unused_Param7 = 0.0
                survey2.unused_TipoAltiGPS = 0
                survey2.unused_FattScala = 1
                survey2.unused_Rotazione = 0.0
                survey2.unused_Traslazione.x = 0.0
                survey2.unused_Traslazione.y = 0.0
                survey2.unused_Traslazione.z = 0.0
                survey2.FileGrid = "Postprocessed"
                survey2.unused_idLibPregeo = 0
                survey2.unused_DirImmagini = ""
                survey2.Annotazioni = ""

                ' A single station named after the dialog's base receives every copied baseline.
                ' Its ECEF position and antenna height come from the dialog's base coordinate
                ' info.
                Dim sta2 As CubeDoc.CubeGPSStation = survey2.AddNewGPSStation(f.NomeBase, -1)

                ' The antenna model, phase centre and instrument fields are copied from the first
                ' station of survey IndexLibrOk. If that survey or station is Nothing, they fall
                ' back to empty text and 0.
                Dim survey1 As CubeDoc.CubeSurvey = fb.SurveyByIndex(IndexLibrOk)
                Dim statio1 As CubeDoc.CubeGPSStation = Nothing
                If Not IsNothing(survey1) Then statio1 = survey1.GPSStationByIndex(1)
                Dim antennaUsed As Boolean = Not IsNothing(statio1)
                sta2.antennaModel = If(antennaUsed, statio1.antennaModel, "")
                sta2.centerPhaseZ_of_baselines = If(antennaUsed, statio1.centerPhaseZ_of_baselines, 0)
                sta2.name = f.NomeBase
                sta2.SetECEFAtGround(f.BCoordsInfo.GetActualPosAtGroundAsECEF(), f.BCoordsInfo.GetAntennaHeight())
                sta2.tiltDeltas.x = 0.0
                sta2.tiltDeltas.y = 0.0
                sta2.tiltDeltas.z = 0.0
                sta2.correctionType = ""
                sta2.strumento = If(antennaUsed, statio1.strumento, "")
                sta2.snStrumento = If(antennaUsed, statio1.snStrumento, "")
                sta2.modem = ""
                sta2.ntripServer = ""
                sta2.ntripMountPoint = ""

                ' The station layer is created or looked up by name. The InvisibleStations flag is
                ' passed in for it.
                sta2.gpsLayer = InOutData.LayerByName(cpGPS.LayerStations, True, cpGPS.InvisibleStations)
                sta2.gpsColoreSimb = cpGPS.ColoreStations
                sta2.gpsSimbolo = cpGPS.NumeroSimboloStations

                Dim anno1 As Integer
                Dim mese1 As Integer
                Dim giorno1 As Integer
                Dim ore1 As Integer
                Dim minuti1 As Integer
                Dim secondi1 As Double
                ' The station start and end dates and times come from the earliest and latest GPS
                ' times gathered during collection. They use the same zero-padded time format as
                ' the grid.
                RefSystemDatum.Geodesia.CalcolaData(f.gpsTimeMin.Week, f.gpsTimeMin.TimeOfWeek, anno1, mese1, giorno1, ore1, minuti1, secondi1)
                sta2.SetStartDateUTC(giorno1, mese1, anno1)
                sta2.oraInizio = ore1.ToString.PadLeft(2, "0"c) & ":" & minuti1.ToString.PadLeft(2, "0"c) & ":" & NumFormat.MyOutFormat(secondi1, "0.0000000", 0).PadLeft(10, "0"c)

                RefSystemDatum.Geodesia.CalcolaData(f.gpsTimeMax.Week, f.gpsTimeMax.TimeOfWeek, anno1, mese1, giorno1, ore1, minuti1, secondi1)
                sta2.SetEndDateUTC(giorno1, mese1, anno1)
                sta2.oraFine = ore1.ToString.PadLeft(2, "0"c) & ":" & minuti1.ToString.PadLeft(2, "0"c) & ":" & NumFormat.MyOutFormat(secondi1, "0.0000000", 0).PadLeft(10, "0"c)
                Dim NumBasi As Integer = 0

                ' Each valid post-processed point is looked up again in the original surveys only.
                ' Indices run from 1 to nSurvToRead-1, so the new survey is excluded. The first
                ' baseline with the same survey title and name is copied into the new station.
                For CP As Integer = 1 To ContPunti
                    With f.PostProcessPoint(CP - 1)

                        If Not IsNothing(f.PostProcessPoint(CP - 1)) AndAlso ._Valido = Postprocessing.frm_postprocessing.pp_valid_flag_enum.NO_ERROR Then

                            For i = 1 To nSurvToRead - 1
                                Dim survey1b As CubeDoc.CubeSurvey = fb.SurveyByIndex(i)
                                If .Libretto = survey1b.Titolo Then
                                    Dim NStaiz As Integer = survey1b.GetGPSStationCount()
                                    For ii = 1 To NStaiz
                                        Dim Stationb As CubeDoc.CubeGPSStation = survey1b.GPSStationByIndex(ii)
                                        Dim NBasi As Integer = Stationb.GetGPSBaselineCount()
                                        For jj = 1 To NBasi
                                            Dim Baseb As CubeDoc.CubeGPSBaseline = Stationb.GPSBaselineByIndex(jj)
                                            If .Nome = Baseb.name Then
                                                NumBasi += 1

                                                ' The copy starts from the original baseline's type,
                                                ' info, DOPs, epochs, times, tilt, rotation, offset
                                                ' and flags. It then takes the corrected position,
                                                ' new status, standard deviations, covariance string
                                                ' and satellite count from the dialog, plus the
                                                ' style of the new status.
                                                Dim bs As CubeDoc.CubeGPSBaseline = sta2.AddNewGPSBaseline(ExtToAttach & .Nome, -1)
                                                Select Case .NuovoStato
                                                    Case "fixed"
                                                        Layer = InOutData.LayerByName(cpGPS.LayerFixed, True, False)
                                                        Colore = cpGPS.ColoreFixed
                                                        Simb = cpGPS.NumeroSimboloFixed
                                                    Case "float"
                                                        Layer = InOutData.LayerByName(cpGPS.LayerFloat, True, False)
                                                        Colore = cpGPS.ColoreFloat
                                                        Simb = cpGPS.NumeroSimboloFloat
                                                    Case "sbas"
                                                        Layer = InOutData.LayerByName(cpGPS.LayerSbas, True, False)
                                                        Colore = cpGPS.ColoreSbas
                                                        Simb = cpGPS.NumeroSimboloSbas
                                                    Case "dgps"
                                                        Layer = InOutData.LayerByName(cpGPS.LayerDgps, True, False)
                                                        Colore = cpGPS.ColoreDgps
                                                        Simb = cpGPS.NumeroSimboloDGps
                                                    Case "single"
                                                        Layer = InOutData.LayerByName(cpGPS.LayerSingle, True, False)
                                                        Colore = cpGPS.ColoreSingle
                                                        Simb = cpGPS.NumeroSimboloSingle
                                                    Case "ppp"
                                                        'A 2542
                                                        Layer = InOutData.LayerByName(cpGPS.LayerPPP, True, False)
                                                        Colore = cpGPS.ColorePPP
                                                        Simb = cpGPS.NumeroSimboloPPP
                                                End Select
                                                bs.pointType = Baseb.pointType
                                                bs.info = Baseb.info
                                                bs.SetGeogDegAtGround(.Corrected, Baseb.antennaHeight)
                                                bs.gridCoordsAtGround.x = .NewCoordinates.x
                                                bs.gridCoordsAtGround.y = .NewCoordinates.y
                                                bs.gridCoordsAtGround.z = .NewCoordinates.z
                                                bs.PDOP = Baseb.PDOP
                                                bs.HDOP = Baseb.HDOP
                                                bs.VDOP = Baseb.VDOP
                                                bs.TDOP = Baseb.TDOP
                                                bs.GDOP = Baseb.GDOP
                                                ' GpsErr stores the north, east and height standard
                                                ' deviations in its x, y and z fields, in that
                                                ' order.
                                                bs.GpsErr.x = .StDevN
                                                bs.GpsErr.y = .StDevE
                                                bs.GpsErr.z = .StDevQ
                                                bs.solutionStatus = .NuovoStato
                                                Matrice = .CovXX.ToString.Replace(",", ".") & "," & .CovXY.ToString.Replace(",", ".") & "," & .CovXZ.ToString.Replace(",", ".") & "," & .CovYY.ToString.Replace(",", ".") & "," & .CovYZ.ToString.Replace(",", ".") & "," & .CovZZ.ToString.Replace(",", ".")
                                                bs.gpsMat = Matrice
                                                bs.gpsEpoche = Baseb.gpsEpoche
                                                bs.localTime_DDMMYYYY_HHMMSS = Baseb.localTime_DDMMYYYY_HHMMSS
                                                ' Locked and tracked satellite counts are both set
                                                ' from the dialog's new satellite number.
                                                bs.satLockedCount.setAllTo(.NuoviSat)
                                                bs.satTrackedCount = bs.satLockedCount
                                                bs.unused_AntennaHeightMode = 0
                                                bs.startWeek = Baseb.startWeek
                                                bs.startSeconds = Baseb.startSeconds
                                                bs.endWeek = Baseb.endWeek
                                                bs.endSeconds = Baseb.endSeconds
                                                bs.tiltDeltas.y = Baseb.tiltDeltas.y
                                                bs.tiltDeltas.x = Baseb.tiltDeltas.x
                                                bs.tiltDeltas.z = Baseb.tiltDeltas.z
                                                bs.gpsColoreSimb = Colore
                                                bs.gpsColoreTxt = cpGPS.ColoreTestiFonte
                                                bs.gpsDimSimb = cpGPS.DimSimboliTopo
                                                bs.gpsRotSimb = Baseb.gpsRotSimb
                                                bs.gpsHFont = cpGPS.DimTestiFonte
                                                bs.gpsNomeFont = cpGPS.NomeFonteTXT
                                                bs.gpsOffset.x = Baseb.gpsOffset.x
                                                bs.gpsOffset.y = Baseb.gpsOffset.y
                                                bs.gpsSimbolo = Simb
                                                bs.gpsLayer = Layer
                                                bs.gpsIdLib = nSurvToRead
                                                bs.gpsAttivo = Baseb.gpsAttivo
                                                bs.gpsScheda = Baseb.gpsScheda
                                                bs.gpsPhoto = Baseb.gpsPhoto
                                                ' Setting ii to NStaiz and i to nSurvToRead makes
                                                ' the following Next statements step past their
                                                ' limits. For example, with 3 stations ii becomes 4
                                                ' and the loop stops. Together with Exit For, this
                                                ' ends the whole search after the first copied
                                                ' baseline.
                                                ii = NStaiz
                                                i = nSurvToRead
                                                Exit For
                                            End If
                                        Next jj
                                    Next ii
                                End If
                            Next i
                        End If
                    End With
                Next CP
                ' The new survey's baselines are imported as topo points under id nSurvToRead. The
                ' graphics are then regenerated.
                InOutData.importaGpsComePuntiTopo(survey2, nSurvToRead, False, True, False, False)
                RigeneraGrafica(False)
                var_global.FileThpAperto = ""
            End If

            ' The kinematic track becomes one polyline on the kinematic layer. Vertex i2 is
            ' 1-based and takes kinematicPoints item i2-1.
            If f.importKinePoly Or f.importKinePolyandPts Or f.importKinePolyandPts Then

                Dim ent As CubeDoc.Types.Disegno = e.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.DISEGNO_PLINE)
                ent.SetVertexCount(f.kinematicPoints.Count, True)
                ent.Layer = InOutData.LayerByName(cpGPS.LayerKinematic, True, False)
                ent.Colore = cpGPS.ColoreKinematic
                ent.TipoLin = -1
                ent.Spessore = -1
                For i2 As Integer = 1 To f.kinematicPoints.Count

                    ent.VertexCoords(i2) = f.kinematicPoints.Item(i2 - 1).gridCoords

                Next i2
                InviaComando(MsgLoaderImp.GetMsg(1088), True)

            End If

            ' Each kinematic point becomes a topo point with fixed coordinates. Every point is
            ' requested with the same base name through AddNewPointWithUniqueName and styled for
            ' the kinematic layer.
            If f.importKinePoints Or f.importKinePolyandPts Then

                Dim newPointName As String = f.newKinePtName
                For i2 As Integer = 0 To f.kinematicPoints.Count - 1

                    Dim puntotopo As CubeDoc.CubePuntoTopo = ct.AddNewPointWithUniqueName(newPointName, False, -1)
                    puntotopo.AddFixedCoords(False, f.kinematicPoints.Item(i2).gridCoords)
                    puntotopo.Layer = InOutData.LayerByName(cpGPS.LayerKinematic, True, False)
                    puntotopo.ColoreSimb = cpGPS.ColoreKinematic
                    puntotopo.Simbolo = cpGPS.NumeroSimboloKinematic
                    puntotopo.DimSimb = cpGPS.DimSimboliTopo
                    puntotopo.ColoreTxt = cpGPS.ColoreTestiFonte
                    puntotopo.HFont = cpGPS.DimTestiFonte
                    puntotopo.NomeFont = cpGPS.NomeFonteTXT

                Next
                InviaComando(MsgLoaderImp.GetMsg(1088), True)

            End If
            ' After all imports, the layer list and project state are refreshed. The dialog is
            ' then closed, and the working folder is saved to the settings again.
            InviaComando(MsgLoaderImp.GetMsg(1088), True)
            PopolaListaLayer()
            AggiornaAutoGestioneProgetto()

            f.Close()
            f.Dispose()
            My.Settings.CartellaLavoroAttuale = var_global.CartellaLavoroAttuale
            My.Settings.Save()

        End If

    End Sub

End Class

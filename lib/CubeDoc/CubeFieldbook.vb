Imports CubeDoc.Types

Namespace CubeDoc

    ''' <summary>
    ''' The field book: surveys (1..GetSurveyCount), each with total-station stations and measures and
    ''' GPS stations and baselines, all indexed from 1. Every element gets a UID unique in the field
    ''' book, which survey points use to name where their coordinates came from.
    ''' </summary>
    Public Class CubeFieldbook
        ''' <summary>
        ''' A survey's position in this list plus 1 is its index in SurveyByIndex and
        ''' SurveyToSurveyIndex.
        ''' </summary>
        Public Surveys As New List(Of CubeSurvey)
        ''' <summary>
        ''' One counter shared by surveys and by every station, measure and baseline created through
        ''' the book; NewUID raises it to any explicit UID it is given.
        ''' </summary>
        Public LastUID As Long
        ''' <summary>Set by EnableAutoZoneUTMWGS84: the reference system chooses the UTM zone from the data.</summary>
        Public AutoZoneUTMWGS84 As Boolean
        ''' <summary>
        ''' Set by CubeBaseDocument. CubeSurvey.Clear and SelectAllPoints reach the survey points
        ''' through it and leave the points untouched while it is Nothing.
        ''' </summary>
        Friend Doc As CubeBaseDocument

        ''' <summary>
        ''' A positive uid, such as one read from a file, is kept and pulls LastUID up to it, so
        ''' later automatic UIDs stay above it; zero or a negative value takes the next number. With
        ''' LastUID 5, NewUID(12) returns 12 and sets LastUID to 12, and then NewUID(-1) returns 13.
        ''' A positive uid already in use is returned unchanged.
        ''' </summary>
        Friend Function NewUID(uid As Long) As Long
            If uid > 0 Then
                LastUID = Math.Max(LastUID, uid)
                Return uid
            End If
            LastUID += 1
            Return LastUID
        End Function

        Public Function GetSurveyCount() As Integer
            Return Surveys.Count
        End Function

        Public Function SurveyByIndex(i As Integer) As CubeSurvey
            ' Indices are 1-based; one outside 1..GetSurveyCount makes List throw
            ' ArgumentOutOfRangeException.
            Return Surveys(i - 1)
        End Function

        Public Function SurveyToSurveyIndex(s As CubeSurvey) As Integer
            ' Gives 0 for a survey that is not in the book, since IndexOf returns -1.
            Return Surveys.IndexOf(s) + 1
        End Function

        Public Function AddNewSurvey(titolo As String, Optional uid As Long = -1) As CubeSurvey
            ' Setting Book ties the survey's stations and measures to this book's UID counter and
            ' lets Clear and SelectAllPoints reach the document.
            Dim s As New CubeSurvey With {.Titolo = titolo, .Book = Me}
            s.UID = NewUID(uid)
            Surveys.Add(s)
            Return s
        End Function

        ''' <summary>The survey with this title (idBlocco -1: any), or Nothing.</summary>
        Public Function SurveyByName(titolo As String, Optional idBlocco As Integer = -1) As CubeSurvey
            For Each s In Surveys
                ' The first match in list order wins; idLibretto is compared only when idBlocco is
                ' not -1.
                If s.Titolo = titolo AndAlso (idBlocco = -1 OrElse s.idLibretto = idBlocco) Then Return s
            Next
            Return Nothing
        End Function

        ''' <summary>The title itself when unused, else title_2, title_3 ...</summary>
        Public Function FindUniqueSurveyDuplicateName(titolo As String) As String
            ' Titles are checked across all blocks, because SurveyByName is called here without
            ' idBlocco. With "Rilievo" and "Rilievo_2" taken, the result is "Rilievo_3".
            If SurveyByName(titolo) Is Nothing Then Return titolo
            Dim n = 2
            While SurveyByName(titolo & "_" & n) IsNot Nothing
                n += 1
            End While
            Return titolo & "_" & n
        End Function

        ''' <summary>A survey read again from its file: its points forget the fixed coordinates it gave them.</summary>
        Public Sub ReplacedSurvey(s As CubeSurvey)
            s.Rimpiazzato = False
            s.daRielaborare = True
        End Sub

        ''' <summary>Marks every station, measure and baseline named nome as deleted.</summary>
        Public Sub LogicDeleteOfSurveyElementsByPtName(nome As String)
            ' Elements are only flagged, never removed, so list positions and UIDs stay valid. The
            ' name is matched in every survey, against TPS stations, measures, GPS stations and
            ' baselines alike.
            For Each s In Surveys
                For Each st In s.TPSStations
                    If st.NomeStazione = nome Then st.Deleted = True
                    For Each m In st.Measures
                        If m.NomePunto = nome Then m.Deleted = True
                    Next
                Next
                For Each g In s.GPSStations
                    If g.name = nome Then g.Deleted = True
                    For Each b In g.Baselines
                        If b.name = nome Then b.Deleted = True
                    Next
                Next
            Next
        End Sub

        ''' <summary>Flags the given survey (Nothing: all) to be worked out again.</summary>
        Public Sub RecalcSurveys(only As CubeSurvey)
            For Each s In Surveys
                ' Only sets the flag; surveys already flagged stay flagged.
                If only Is Nothing OrElse s Is only Then s.daRielaborare = True
            Next
        End Sub

        Public Sub EnableAutoZoneUTMWGS84(params As CubeRefSys.RefSysParams)
            AutoZoneUTMWGS84 = True
        End Sub

        Public Function GPSStationByUIDValue(uid As Long) As CubeGPSStation
            ' Linear search over every survey; deleted stations are found too.
            For Each s In Surveys
                For Each g In s.GPSStations
                    If g.UID = uid Then Return g
                Next
            Next
            Return Nothing
        End Function

        Public Function GPSBaselineByUIDValue(uid As Long) As CubeGPSBaseline
            For Each s In Surveys
                For Each g In s.GPSStations
                    For Each b In g.Baselines
                        If b.UID = uid Then Return b
                    Next
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>The survey holding the element (station, measure, baseline) with this UID.</summary>
        Public Function SurveyOfUID(uid As Long) As CubeSurvey
            ' Every UID comes from the shared counter, so one value names either one survey or one
            ' of its elements. The survey's own UID is checked first, then its stations with their
            ' measures, then its GPS stations with their baselines.
            For Each s In Surveys
                If s.UID = uid Then Return s
                For Each st In s.TPSStations
                    If st.UID = uid OrElse st.Measures.Any(Function(m) m.UID = uid) Then Return s
                Next
                For Each g In s.GPSStations
                    If g.UID = uid OrElse g.Baselines.Any(Function(b) b.UID = uid) Then Return s
                Next
            Next
            Return Nothing
        End Function
    End Class

    Public Class CubeSurvey
        ''' <summary>
        ''' Several names share one value: 0 for nessuna, GPS and the no-transformation names, 3 for
        ''' BaseGPS and 7 for RefStyleDatumGrid. A comparison against any alias therefore matches
        ''' the others, while NoGPS is 20, apart from the 0 group.
        ''' </summary>
        Public Enum TipoTrasfGPSEnum As Short
            nessuna = 0
            NessunTipoTrasf = nessuna
            NO_Trasformazione = nessuna
            NonTrasf = nessuna
            Non_Georif = nessuna
            NoGPS = 20
            GPS = nessuna
            Assoluto_WGS84 = 1
            GPS_3_param = 2
            CORRECTION_FROM_BASE_STATION = 3
            BaseGPS = CORRECTION_FROM_BASE_STATION
            BaseGPSnotRover = 4
            CORRECTION_FROM_ACTIVE_net = 5
            ENU_GPS_RINEX = 6
            GRID_22 = 7
            RefStyleDatumGrid = GRID_22
            PuntoLibero = 8
            InizializzazioneDinamica = 9
            GPS_gestione_terrestre = 10
            GPS_gestione_navale = 11
            GPS_gestione_batimetrica = 12
        End Enum

        Public Titolo As String = ""
        Public UID As Long
        Public idLibretto As Integer
        Public Elaborato As Boolean
        ''' <summary>
        ''' Set by CubeFieldbook.RecalcSurveys and ReplacedSurvey.
        ''' </summary>
        Public daRielaborare As Boolean
        Public Rimpiazzato As Boolean
        Public flgHidden As Boolean
        Public TipoTrasfGPS As TipoTrasfGPSEnum
        Public FileGrid As String = ""
        Public Annotazioni As String = ""
        Public unused_FusoUTM As Integer
        Public unused_Param2 As Double
        Public unused_Param3 As Double
        Public unused_Param4 As Double
        Public unused_Param5 As Double
        Public unused_Param6 As Double
        Public unused_Param7 As Double
        Public unused_TipoAltiGPS As Integer
        Public unused_FattScala As Double
        Public unused_Rotazione As Double
        Public unused_Traslazione As co3d
        Public unused_idLibPregeo As Integer
        Public unused_DirImmagini As String = ""
        Public TPSStations As New List(Of CubeTPSStation)
        Public GPSStations As New List(Of CubeGPSStation)

        ''' <summary>
        ''' Set by CubeFieldbook.AddNewSurvey; a survey built directly leaves it Nothing and keeps
        ''' every UID as it is given.
        ''' </summary>
        Friend Book As CubeFieldbook

        ''' <summary>
        ''' Without a book the uid passes through unchanged, so the default -1 stays -1; with a
        ''' book, NewUID supplies or records it.
        ''' </summary>
        Private Function UIDFor(uid As Long) As Long
            If Book Is Nothing Then Return uid
            Return Book.NewUID(uid)
        End Function

        ''' <summary>Empties the survey of stations (before it is read again); the survey points forget
        ''' the origins that came from them.</summary>
        Public Sub Clear()
            ' The sources must be removed before the station lists are cleared, because
            ' SurveyOfUID finds a source's survey by searching these stations, measures and
            ' baselines; after clearing, only the survey's own UID would still match.
            If Book IsNot Nothing AndAlso Book.Doc IsNot Nothing Then
                Dim pts = Book.Doc.GetPuntiTopo()
                For i = 1 To pts.GetCount()
                    ' RemoveAll drops each source of the point whose UID belongs to this survey;
                    ' sources from other surveys stay.
                    pts.PointByIndex(i).CoordSources.RemoveAll(Function(s) Book.SurveyOfUID(s.UID) Is Me)
                Next
            End If
            TPSStations.Clear()
            GPSStations.Clear()
        End Sub

        Public Function GetTPSStationCount() As Integer
            Return TPSStations.Count
        End Function

        Public Function TPSStationByIndex(i As Integer) As CubeTPSStation
            Return TPSStations(i - 1)
        End Function

        Public Function AddNewTPStation(nome As String, Optional uid As Long = -1) As CubeTPSStation
            Dim s As New CubeTPSStation With {.NomeStazione = nome, .Survey = Me}
            s.UID = UIDFor(uid)
            TPSStations.Add(s)
            Return s
        End Function

        Public Function GetGPSStationCount() As Integer
            Return GPSStations.Count
        End Function

        Public Function GPSStationByIndex(i As Integer) As CubeGPSStation
            Return GPSStations(i - 1)
        End Function

        Public Function GetGPSStationNotDeletedCount() As Integer
            Return GPSStations.Where(Function(g) Not g.Deleted).Count()
        End Function

        ''' <summary>The i-th (1-based) GPS station that is not deleted.</summary>
        Public Function GPSStationByIndexSkipDeleted(i As Integer) As CubeGPSStation
            ' i counts live stations only: with A live, B deleted and C live, index 2 gives C.
            ' ElementAt throws when i is past the live count.
            Return GPSStations.Where(Function(g) Not g.Deleted).ElementAt(i - 1)
        End Function

        Public Function AddNewGPSStation(nome As String, Optional uid As Long = -1) As CubeGPSStation
            Dim g As New CubeGPSStation With {.name = nome, .Survey = Me}
            g.UID = UIDFor(uid)
            GPSStations.Add(g)
            Return g
        End Function

        Friend Function NewChildUID(uid As Long) As Long
            ' Lets a station give its measures UIDs from the same book counter.
            Return UIDFor(uid)
        End Function

        ''' <summary>The box of the survey's stations and measured points (grid coordinates; TPS too when withTPS).</summary>
        Public Function CalcSurveyBounds(withTPS As Boolean) As coRect3d
            Dim r As coRect3d
            r.SetAllNaNs()
            For Each g In GPSStations
                ' Continue For skips a deleted station together with all of its baselines; the
                ' live baselines of a live station add their grid coordinates at ground.
                If g.Deleted Then Continue For
                r.Add(g.gridCoordsAtGround)
                For Each b In g.Baselines
                    If Not b.Deleted Then r.Add(b.gridCoordsAtGround)
                Next
            Next
            ' GPS stations and baselines always count, while TPS stations and measures are added
            ' only when withTPS is set.
            If withTPS Then
                For Each s In TPSStations
                    If s.Deleted Then Continue For
                    r.Add(s.CoordinateStazione)
                    For Each m In s.Measures
                        If Not m.Deleted Then r.Add(m.CoordinatePunto)
                    Next
                Next
            End If
            Return r
        End Function

        ''' <summary>Selects the live survey points whose coordinates come from this survey.</summary>
        Public Sub SelectAllPoints()
            If Book Is Nothing OrElse Book.Doc Is Nothing Then Return
            Dim pts = Book.Doc.GetPuntiTopo()
            For i = 1 To pts.GetCount()
                Dim p = pts.PointByIndex(i)
                ' Only sets Sel: points already selected stay selected and none are unselected.
                If Not p.IsDeleted() AndAlso p.DoesReferenceThisSurvey(Me) Then p.Sel = True
            Next
        End Sub

        Public Overrides Function ToString() As String
            ' Wherever the survey is shown as text, its title appears.
            Return Titolo
        End Function
    End Class

    Public Class CubeTPSStation
        Public UID As Long
        Public Deleted As Boolean
        Public NomeStazione As String = ""
        Public HsStazione As Double
        Public InfoStazione As String = ""
        Public CodiceStazione As String = ""
        Public TipoStazione As Short
        Public CoordinateStazione As co3d
        Public GeograficheStazione As co3g
        Public AttivoStazione As Short
        Public LayerStazione As Short
        Public ColoreSimbStazione As Integer
        Public ColoreTxtStazione As Integer
        Public DimSimbStazione As Double
        Public RotSimbStazione As Double
        Public HFontStazione As Single
        Public NomeFontStazione As String = ""
        Public OffsetStazione As co2d
        Public SimboloStazione As Short
        ''' <summary>
        ''' The element at position i - 1 is measure i for TPSMeasureByIndex.
        ''' </summary>
        Public Measures As New List(Of CubeTPSMeasure)

        ''' <summary>
        ''' Set by AddNewTPStation; while it is Nothing, new measures keep the uid passed in.
        ''' </summary>
        Friend Survey As CubeSurvey

        Public Function GetUIDValue() As Long
            Return UID
        End Function

        Public Function GetTPSMeasureCount() As Integer
            Return Measures.Count
        End Function

        Public Function TPSMeasureByIndex(i As Integer) As CubeTPSMeasure
            Return Measures(i - 1)
        End Function

        ''' <summary>The measure to the point nome (after index start; -1 from the first), or Nothing.</summary>
        Public Function TPSMeasureByName(nome As String, Optional start As Integer = -1) As CubeTPSMeasure
            ' start is a 0-based position and is itself checked: start 2 begins with the third
            ' measure, and both -1 and 0 begin with the first. Deleted measures are returned too.
            For i = Math.Max(start, 0) To Measures.Count - 1
                If Measures(i).NomePunto = nome Then Return Measures(i)
            Next
            Return Nothing
        End Function

        Public Function AddNewTPSMeasure(nome As String, Optional uid As Long = -1) As CubeTPSMeasure
            Dim m As New CubeTPSMeasure With {.NomePunto = nome}
            ' The measure keeps no reference to its station; its UID comes from the book through
            ' the survey when there is one.
            m.UID = If(Survey Is Nothing, uid, Survey.NewChildUID(uid))
            Measures.Add(m)
            Return m
        End Function
    End Class

    ''' <summary>One total-station reading: face left/right (diritta/rovescia), mean, corrected and computed values.</summary>
    Public Class CubeTPSMeasure
        Public Enum PointTypeEnum As Short
            Diretto = 0
            FalsoDiretto = 1
            Riferimento = 2
        End Enum

        Public UID As Long
        Public Deleted As Boolean
        Public NomePunto As String = ""
        Public HpPunto As Double
        Public InfoPunto As String = ""
        Public CodicePunto As String = ""
        Public LOdiritta As Double
        Public LOrovescia As Double
        Public LOmedia As Double
        Public LOcorretta As Double
        Public LOcalcolo As Double
        Public LVdiritta As Double
        Public LVrovescia As Double
        Public LVmedia As Double
        Public LVcorretta As Double
        Public LVcalcolo As Double
        Public DTdiritta As Double
        Public DTrovescia As Double
        Public DTmedia As Double
        Public DTcorretta As Double
        Public DTcalcolo As Double
        Public DTorizzontale As Double
        Public Dislivello As Double
        Public Temperatura As Double
        Public Pressione As Double
        Public ECCtrasversale As Double
        Public ECCorizzontale As Double
        Public CostantePrisma As Double
        Public _TipoPunto As Short
        Public CoordinatePunto As co3d
        Public GeografichePunto As co3g
        Public SchedaPunto As Short
        Public PhotoPunto As Short
        Public StratoPunto As Short
        Public AttivoPunto As Short
        Public LayerPunto As Short
        Public ColoreSimbPunto As Integer
        Public ColoreTxtPunto As Integer
        Public DimSimbPunto As Double
        Public RotSimbPunto As Double
        Public HFontPunto As Single
        Public NomeFontPunto As String = ""
        Public OffsetPunto As co2d
        Public SimboloPunto As Short
        Public TempoMisura As String = ""

        Public Function GetUIDValue() As Long
            Return UID
        End Function
    End Class

End Namespace

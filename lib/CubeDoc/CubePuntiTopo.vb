Imports CubeDoc.Types

Namespace CubeDoc

    ''' <summary>
    ''' Survey point kinds (CubePuntoTopo.Tipo). Adding 100 marks a Pregeo vertex point and adding
    ''' 200 a Pregeo direction point (rito.CodiciPunto does so); a negative Tipo hides the point.
    ''' </summary>
    Public Enum PuntoTopoTypeEnum As Short
        Generico = 0
        PuntoRilevato = 1
        Stazione = 2
        Osservazione = 3
        Grezzo = 4
        PtoTypePlano = 5
    End Enum

    ''' <summary>Where a point's coordinates come from; 20..29 are GPS sources.</summary>
    Public Enum PointCoordSourceType As Short
        Manual = 1
        Calculated = 2
        BtnStaz = 3
        PtAggregatore = 4
        UsedInSurveyMeas = 5
        TotalStation = 10
        PointCoordSourceTPSStat = TotalStation
        TotalStationShot = 11
        PointCoordSourceTPSMeas = TotalStationShot
        GpsStation = 20
        GPS_BaseStation = GpsStation
        GpsRoverPosition = 21
        FROMGPS_SURVEY = GpsRoverPosition
        GPS_Station_coordinates_from_DirectPoint = GpsStation
        GPS_GroundMovingBase = 23
        GPSTrasfManualRover = 24
        SorgCoordImportatePregeo = 30
        SorgCoordImportatePregeoRef = 31
    End Enum

    Public Enum PuntiTopoObsNotifyReason
        Added
        Deleted
        Selection
        Changed
    End Enum

    ''' <summary>One origin of a point's coordinates: a survey element (by UID) or a fixed value.</summary>
    Public Class PointCoordSource
        Public SourceType As PointCoordSourceType
        Public UID As Long
        Public Coords As co3d
    End Class

    Public Class CubePuntoTopo
        Public Nome As String = ""
        Public Descrizione As String = ""
        Public Code As String = ""
        Public Etichetta As String = ""
        Public Risorsa As String = ""
        ''' <summary>The coordinates fixed by the user or by a command (used while FixedCoords is set).</summary>
        Public FixedPos As co3d
        Public Tipo As Short
        Public Layer As Short
        Public OffsetX As Double
        Public OffsetY As Double
        Public Simbolo As Short
        Public DimSimb As Double
        Public RotSimb As Double
        Public HFont As Single
        Public NomeFont As String = "Arial"
        Public ColoreTxt As Integer
        Public ColoreSimb As Integer
        Public sqmE As Double
        Public sqmN As Double
        Public sqmZ As Double
        ''' <summary>Custom symbol segments (symbol codes over 100), as pairs of points 1-2, 3-4 ...</summary>
        Public VertSimb As PointF() = New PointF() {}
        Public Deleted As Boolean
        Public FixedCoords As Boolean
        ''' <summary>FixedCoords as it was at the last CubePuntiTopo.SavePreviusStatusOfPts.</summary>
        Public BeforeClearHadFixedCoord As Boolean
        ''' <summary>An origin was added by the import under way (cleared by CubePuntiTopo.ResetOriginNewFlags).</summary>
        Public OriginNew As Boolean
        Public CoordSources As New List(Of PointCoordSource)
        ''' <summary>The description that came with the survey, kept when the user edits it.</summary>
        Public OriginDescrizione As String = ""

        Friend Owner As CubePuntiTopo
        Private mSel As Boolean

        Public Property Sel As Boolean
            Get
                Return mSel
            End Get
            Set(value As Boolean)
                If value = mSel Then Return
                mSel = value
                If Owner IsNot Nothing Then Owner.SelectionChanged(Me)
            End Set
        End Property

        ''' <summary>Where the point is: its fixed coordinates, or else the mean of its origins.</summary>
        Public ReadOnly Property Pos As co3d
            Get
                If FixedCoords OrElse CoordSources.Count = 0 Then Return FixedPos
                Return MeanOfSources()
            End Get
        End Property

        Public Function IsDeleted() As Boolean
            Return Deleted
        End Function

        Public Sub MarkAsDeleted()
            Sel = False
            Deleted = True
        End Sub

        Public Function IsPregeoVertexPt() As Boolean
            Return Tipo >= 100 AndAlso Tipo < 200
        End Function

        Public Function IsPregeoDirectionPt() As Boolean
            Return Tipo >= 200
        End Function

        Public Function GetCoordSourcesCount() As Integer
            Return CoordSources.Count
        End Function

        Public Function HasAnyCoordSources() As Boolean
            Return CoordSources.Count > 0
        End Function

        Public Function GetCoordSourceType(i As Integer) As PointCoordSourceType
            Return CoordSources(i).SourceType
        End Function

        Public Function GetCoordSourceUID(i As Integer) As Long
            Return CoordSources(i).UID
        End Function

        ''' <summary>Records an origin of the coordinates; isNew marks it as coming from the import under way.</summary>
        Public Sub AddCoordSource(isNew As Boolean, t As PointCoordSourceType, uid As Long, coords As co3d)
            CoordSources.Add(New PointCoordSource With {.SourceType = t, .UID = uid, .Coords = coords})
            If isNew Then OriginNew = True
        End Sub

        ''' <summary>Fixes the point at coords (the origins are kept); isNew as in AddCoordSource.</summary>
        Public Sub AddFixedCoords(isNew As Boolean, coords As co3d)
            FixedPos = coords
            FixedCoords = True
            If isNew Then OriginNew = True
        End Sub

        Public Sub AddFixedCoords(isNew As Boolean, x As Double, y As Double, z As Double)
            AddFixedCoords(isNew, New co3d(x, y, z))
        End Sub

        Public Sub AddFixedCoords(isNew As Boolean, xy As co2d, z As Double)
            AddFixedCoords(isNew, New co3d(xy.x, xy.y, z))
        End Sub

        Public Function HasFixedCoords() As Boolean
            Return FixedCoords
        End Function

        Public Sub RemoveFixedCoords()
            FixedCoords = False
        End Sub

        ''' <summary>Index of the last GPS origin (types 20..29), -1 when none.</summary>
        Public Function FindLastCoordSourceOfTypeGPS() As Integer
            For i = CoordSources.Count - 1 To 0 Step -1
                If CoordSources(i).SourceType >= 20 AndAlso CoordSources(i).SourceType < 30 Then Return i
            Next
            Return -1
        End Function

        ''' <summary>The mean of the origins' coordinates; Pos for a point without origins.</summary>
        Public Function avgPos() As co3d
            If CoordSources.Count = 0 Then Return Pos
            Return MeanOfSources()
        End Function

        Private Function MeanOfSources() As co3d
            Dim a As co3d
            For Each s In CoordSources
                a.x += s.Coords.x : a.y += s.Coords.y : a.z += s.Coords.z
            Next
            Dim n = CoordSources.Count
            Return New co3d(a.x / n, a.y / n, a.z / n)
        End Function

        ''' <summary>g receives the mean WGS84 position of the GPS stations and baselines the point comes
        ''' from; False (g unchanged) when it has none.</summary>
        Public Function GetAverageGeoDegCoordsAtGround(ByRef g As co3g) As Boolean
            Dim fb = FieldbookOf()
            If fb Is Nothing Then Return False
            Dim n = 0, sum As co3g
            For Each s In CoordSources
                Dim gp As CubeBaseGPSStation = fb.GPSStationByUIDValue(s.UID)
                If gp Is Nothing Then gp = fb.GPSBaselineByUIDValue(s.UID)
                Dim one As co3g
                If gp IsNot Nothing AndAlso gp.GetGeogDegAtGround(one) Then
                    sum.Lat += one.Lat : sum.Lon += one.Lon : sum.Alt += one.Alt
                    n += 1
                End If
            Next
            If n = 0 Then Return False
            g = New co3g With {.Lat = sum.Lat / n, .Lon = sum.Lon / n, .Alt = sum.Alt / n}
            Return True
        End Function

        ''' <summary>The survey that holds the element origin i refers to, or Nothing.</summary>
        Public Function GetSrcSurvey(i As Integer) As CubeSurvey
            Dim fb = FieldbookOf()
            If fb Is Nothing Then Return Nothing
            Return fb.SurveyOfUID(CoordSources(i).UID)
        End Function

        Public Function GetLastReferencedSurvey() As CubeSurvey
            For i = CoordSources.Count - 1 To 0 Step -1
                Dim s = GetSrcSurvey(i)
                If s IsNot Nothing Then Return s
            Next
            Return Nothing
        End Function

        Public Function DoesReferenceThisSurvey(s As CubeSurvey) As Boolean
            For i = 0 To CoordSources.Count - 1
                If GetSrcSurvey(i) Is s Then Return True
            Next
            Return False
        End Function

        ''' <summary>Takes a new description coming from the survey, unless the user changed it.</summary>
        Public Sub UpdateOriginsInfoFollowingPT(descr As String)
            If Descrizione = "" OrElse Descrizione = OriginDescrizione Then Descrizione = descr
            OriginDescrizione = descr
        End Sub

        Private Function FieldbookOf() As CubeFieldbook
            If Owner Is Nothing OrElse Owner.Doc Is Nothing Then Return Nothing
            Return Owner.Doc.GetFieldbook()
        End Function

        ''' <summary>Writes the point's data, in the order ReadDataFromUndoStream reads it back.</summary>
        Public Sub WriteDataToUndoStream(w As IO.BinaryWriter)
            w.Write(Nome) : w.Write(Descrizione) : w.Write(Code) : w.Write(Etichetta) : w.Write(Risorsa)
            w.Write(FixedPos.x) : w.Write(FixedPos.y) : w.Write(FixedPos.z)
            w.Write(Tipo) : w.Write(Layer) : w.Write(OffsetX) : w.Write(OffsetY)
            w.Write(Simbolo) : w.Write(DimSimb) : w.Write(RotSimb) : w.Write(HFont) : w.Write(NomeFont)
            w.Write(ColoreTxt) : w.Write(ColoreSimb) : w.Write(sqmE) : w.Write(sqmN) : w.Write(sqmZ)
            w.Write(Deleted) : w.Write(mSel)
        End Sub

        Public Sub ReadDataFromUndoStream(r As IO.BinaryReader)
            Nome = r.ReadString() : Descrizione = r.ReadString() : Code = r.ReadString() : Etichetta = r.ReadString() : Risorsa = r.ReadString()
            FixedPos = New co3d(r.ReadDouble(), r.ReadDouble(), r.ReadDouble())
            Tipo = r.ReadInt16() : Layer = r.ReadInt16() : OffsetX = r.ReadDouble() : OffsetY = r.ReadDouble()
            Simbolo = r.ReadInt16() : DimSimb = r.ReadDouble() : RotSimb = r.ReadDouble() : HFont = r.ReadSingle() : NomeFont = r.ReadString()
            ColoreTxt = r.ReadInt32() : ColoreSimb = r.ReadInt32() : sqmE = r.ReadDouble() : sqmN = r.ReadDouble() : sqmZ = r.ReadDouble()
            ' The selection flag is skipped: undo runs on a reset selection and leaves it so.
            Deleted = r.ReadBoolean() : r.ReadBoolean()
        End Sub

        Public Sub WriteCoordsOriginDataToUndoStream(w As IO.BinaryWriter)
            w.Write(FixedCoords)
            w.Write(CoordSources.Count)
            For Each s In CoordSources
                w.Write(CShort(s.SourceType)) : w.Write(s.UID)
                w.Write(s.Coords.x) : w.Write(s.Coords.y) : w.Write(s.Coords.z)
            Next
        End Sub

        Public Sub ReadCoordsOriginDataFromUndoStream(r As IO.BinaryReader)
            FixedCoords = r.ReadBoolean()
            CoordSources.Clear()
            For i = 1 To r.ReadInt32()
                CoordSources.Add(New PointCoordSource With {.SourceType = CType(r.ReadInt16(), PointCoordSourceType), .UID = r.ReadInt64(),
                                 .Coords = New co3d(r.ReadDouble(), r.ReadDouble(), r.ReadDouble())})
            Next
        End Sub
    End Class

    ''' <summary>
    ''' The survey points, indexed 1..GetCount. Deleted points keep their slot (IsDeleted) until the
    ''' list is cut back by DeleteAllPointsAfterIndex. Selected points are also kept in selection order.
    ''' </summary>
    Public Class CubePuntiTopo
        Inherits CubeList(Of CubePuntoTopo)

        Friend Doc As CubeBaseDocument
        Private ReadOnly mSelected As New LinkedList(Of CubePuntoTopo)
        Private mPaused As Integer
        Private mSavedCoords As Dictionary(Of CubePuntoTopo, co3d)

        ''' <summary>Raised when points are added, deleted or (de)selected, unless notifications are paused.</summary>
        Public Event PointsChanged(reason As PuntiTopoObsNotifyReason)

        Protected Overrides ReadOnly Property Base1 As Boolean
            Get
                Return True
            End Get
        End Property

        Public Function PointByIndex(i As Integer) As CubePuntoTopo
            Return ItemAt(i)
        End Function

        Public Function PointByIndexNoThrow(i As Integer) As CubePuntoTopo
            If i < 1 OrElse i > Items.Count Then Return Nothing
            Return ItemAt(i)
        End Function

        ''' <summary>Index (1-based) of the live point with this name, 0 when none. Names are case-sensitive.</summary>
        Public Function IndexByName(nome As String) As Integer
            Return IndexInRange(1, Items.Count, nome)
        End Function

        Private Function IndexInRange(first As Integer, last As Integer, nome As String) As Integer
            For i = Math.Max(first, 1) To Math.Min(last, Items.Count)
                Dim p = Items(i - 1)
                If Not p.Deleted AndAlso p.Nome = nome Then Return i
            Next
            Return 0
        End Function

        Public Function PointByName(nome As String) As CubePuntoTopo
            Return PointByIndexNoThrow(IndexByName(nome))
        End Function

        Public Function PointAndIndexByName(nome As String, ByRef index As Integer) As CubePuntoTopo
            index = IndexByName(nome)
            Return PointByIndexNoThrow(index)
        End Function

        Public Function PointAndIndexByNameInRange(first As Integer, last As Integer, nome As String, ByRef index As Integer) As CubePuntoTopo
            index = IndexInRange(first, last, nome)
            Return PointByIndexNoThrow(index)
        End Function

        Public Function PointExistsByName(nome As String) As Boolean
            Return IndexByName(nome) > 0
        End Function

        ''' <summary>True when another live point than the one at index exclude has this name.</summary>
        Public Function PointExistsByNameExcludeOne(nome As String, exclude As Integer) As Boolean
            For i = 1 To Items.Count
                If i <> exclude AndAlso Not Items(i - 1).Deleted AndAlso Items(i - 1).Nome = nome Then Return True
            Next
            Return False
        End Function

        ''' <summary>The name itself when free, else the next free one after it (see PointStdName).</summary>
        Public Function FindUniqueName(nome As String) As String
            Return FindUniqueNameForPoint(nome, Nothing)
        End Function

        ''' <summary>As FindUniqueName, but the name of pt itself does not count as taken.</summary>
        Public Function FindUniqueNameForPoint(nome As String, pt As CubePuntoTopo) As String
            Dim n = New PointStdName(nome)
            Do
                Dim i = IndexByName(n.ToString())
                If i = 0 OrElse Items(i - 1) Is pt Then Return n.ToString()
                n.MakeNext()
            Loop
        End Function

        ''' <summary>Appends a point with this name (unchecked), on the active layer.</summary>
        Public Function AddNewPoint(nome As String, Optional uid As Long = -1) As CubePuntoTopo
            Dim p As New CubePuntoTopo With {.Nome = nome, .Owner = Me}
            If Doc IsNot Nothing Then p.Layer = Doc.GetActiveLayerIndex()
            Items.Add(p)
            Notify(PuntiTopoObsNotifyReason.Added)
            Return p
        End Function

        ''' <summary>Appends a point named nome, or the next free name when nome is taken.</summary>
        Public Function AddNewPointWithUniqueName(nome As String, notify As Boolean, Optional uid As Long = -1) As CubePuntoTopo
            Return AddNewPoint(FindUniqueName(nome), uid)
        End Function

        ''' <summary>Removes the points after index idx (undo of an append).</summary>
        Public Sub DeleteAllPointsAfterIndex(idx As Integer)
            For i = Math.Max(idx, 0) To Items.Count - 1
                mSelected.Remove(Items(i))
            Next
            DeleteAfter(idx)
            Notify(PuntiTopoObsNotifyReason.Deleted)
        End Sub

        Friend Sub SelectionChanged(p As CubePuntoTopo)
            If p.Sel Then mSelected.AddLast(p) Else mSelected.Remove(p)
        End Sub

        Public Function GetFirstSelected() As LinkedListNode(Of CubePuntoTopo)
            Return mSelected.First
        End Function

        Public Function GetNextSelected(node As LinkedListNode(Of CubePuntoTopo)) As LinkedListNode(Of CubePuntoTopo)
            Return node.Next
        End Function

        Public Function CountSelected() As Integer
            Return mSelected.Count
        End Function

        Public Function IsAnyPointSelected() As Boolean
            Return mSelected.Count > 0
        End Function

        Public Sub SelectAll()
            For Each p In Items
                If Not p.Deleted Then p.Sel = True
            Next
        End Sub

        Public Sub UnselectAll()
            For Each p In mSelected.ToList()
                p.Sel = False
            Next
        End Sub

        Public Function Get3DLimits() As coRect3d
            Dim r As coRect3d
            r.SetAllNaNs()
            For Each p In Items
                If Not p.Deleted Then r.Add(p.Pos)
            Next
            Return r
        End Function

        ''' <summary>Keeps the position of every point (or of onlyThese), to tell later which points moved.</summary>
        Public Sub SaveCurrentCoords(onlyThese As List(Of CubePuntoTopo))
            mSavedCoords = New Dictionary(Of CubePuntoTopo, co3d)
            For Each p In If(onlyThese, Items)
                mSavedCoords(p) = p.Pos
            Next
        End Sub

        ''' <summary>Keeps each point's FixedCoords in BeforeClearHadFixedCoord (before a survey is read again).</summary>
        Public Sub SavePreviusStatusOfPts()
            For Each p In Items
                p.BeforeClearHadFixedCoord = p.FixedCoords
            Next
        End Sub

        ''' <summary>True when p moved since SaveCurrentCoords (or was added after it).</summary>
        Public Function HasMovedSinceSave(p As CubePuntoTopo) As Boolean
            Dim old As co3d
            If mSavedCoords Is Nothing OrElse Not mSavedCoords.TryGetValue(p, old) Then Return True
            Return old.x <> p.Pos.x OrElse old.y <> p.Pos.y OrElse old.z <> p.Pos.z
        End Function

        Public Sub ResetOriginNewFlags()
            For Each p In Items
                p.OriginNew = False
            Next
        End Sub

        Public Sub PauseAllNotifications()
            mPaused += 1
        End Sub

        Public Sub ResumeAllNotifications(raise As Boolean)
            If mPaused > 0 Then mPaused -= 1
            If raise Then Notify(PuntiTopoObsNotifyReason.Changed)
        End Sub

        Public Sub ResumeNotification(reason As PuntiTopoObsNotifyReason, raise As Boolean)
            If mPaused > 0 Then mPaused -= 1
            If raise Then Notify(reason)
        End Sub

        Public Sub NotifyDeleted()
            Notify(PuntiTopoObsNotifyReason.Deleted)
        End Sub

        Public Sub NotifyBeginAddingNew()
            mPaused += 1
        End Sub

        Public Sub NotifyEndAddingNew()
            If mPaused > 0 Then mPaused -= 1
            Notify(PuntiTopoObsNotifyReason.Added)
        End Sub

        Public Sub NotifyBeginSelection()
            mPaused += 1
        End Sub

        Public Sub NotifyEndSelection()
            If mPaused > 0 Then mPaused -= 1
            Notify(PuntiTopoObsNotifyReason.Selection)
        End Sub

        Private Sub Notify(reason As PuntiTopoObsNotifyReason)
            If mPaused = 0 Then RaiseEvent PointsChanged(reason)
        End Sub
    End Class

    ''' <summary>The other spelling of CubePuntiTopo (frm_CAD3D.Snap3D).</summary>
    Public Class CubeEntPuntiTopo
        Inherits CubePuntiTopo
    End Class

    ''' <summary>
    ''' A point name split as prefix + number + suffix, where the number is the last run of digits:
    ''' MakeNext adds 1 keeping the zero padding ("P009" -> "P010", "12a" -> "13a"); a name without
    ''' digits gets "1" appended ("A" -> "A1").
    ''' </summary>
    Public Class PointStdName
        Private mPrefix As String
        Private mDigits As String
        Private mSuffix As String

        Public Sub New(nome As String)
            nome = If(nome, "")
            Dim e = nome.Length - 1
            While e >= 0 AndAlso Not Char.IsDigit(nome(e))
                e -= 1
            End While
            If e < 0 Then
                mPrefix = nome : mDigits = "" : mSuffix = ""
                Return
            End If
            Dim s = e
            While s > 0 AndAlso Char.IsDigit(nome(s - 1))
                s -= 1
            End While
            mPrefix = nome.Substring(0, s)
            mDigits = nome.Substring(s, e - s + 1)
            mSuffix = nome.Substring(e + 1)
        End Sub

        Public Sub MakeNext()
            If mDigits = "" Then
                mDigits = "1"
                Return
            End If
            Dim c = mDigits.ToCharArray()
            Dim i = c.Length - 1
            While i >= 0 AndAlso c(i) = "9"c
                c(i) = "0"c
                i -= 1
            End While
            If i >= 0 Then
                c(i) = ChrW(AscW(c(i)) + 1)
                mDigits = New String(c)
            Else
                mDigits = "1" & New String(c)
            End If
        End Sub

        Public Overrides Function ToString() As String
            Return mPrefix & mDigits & mSuffix
        End Function
    End Class

End Namespace

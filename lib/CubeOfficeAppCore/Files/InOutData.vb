Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>Imports and exports of the job: layers by name, blocks, GPS points, Pregeo and GIS files.</summary>
    Partial Public Module InOutData

        ''' <summary>Index of the layer named nome; when missing, creates it (hidden if invisibile) or returns -1.</summary>
        Public Function LayerByName(nome As String, crea As Boolean, Optional invisibile As Boolean = False, Optional doc As CubeBaseDocument = Nothing) As Short
            Dim layers = If(doc, var_global.getActiveDocument()).Layers
            Dim i = layers.LayerIndexByName(nome)
            If i > 0 Then Return CShort(i)
            If Not crea OrElse String.IsNullOrEmpty(nome) Then Return -1
            layers.AddNewLayer(nome).Visibile = Not invisibile
            Return CShort(layers.GetCount)
        End Function

        ''' <summary>Writes the selected entities and points with their layers to a block file, base point (x, y, z).</summary>
        Public Sub SalvaBloccoTHP(file As String, x As Double, y As Double, z As Double)
            Dim doc = var_global.getActiveDocument()
            Using w As New IO.StreamWriter(file, False, Text.Encoding.UTF8)
                FileLavoroTHP.ScriviVariabili(w, Nothing, New co3d(x, y, z))
                FileLavoroTHP.ScriviLayer(w, doc.Layers)
                FileLavoroTHP.ScriviEntita(w, doc, doc.EntDisPianta.Items.Where(Function(d) d.Sel AndAlso Not d.IsDeleted()))
                FileLavoroTHP.ScriviPunti(w, doc, doc.PuntiTopo.Items.Where(Function(p) p.Sel AndAlso Not p.IsDeleted()))
            End Using
        End Sub

        ''' <summary>Puts the preview line (from CalcRaster.StringPreview) at the top of a block file.</summary>
        Public Sub AggiungiAnteprimaTHP(file As String, preview As String)
            Dim testo = IO.File.ReadAllText(file, Text.Encoding.UTF8)
            IO.File.WriteAllText(file, "[preview]" & vbCrLf & preview & vbCrLf & testo, Text.Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' Adds a block file moved from (x1, y1, z1) to (x2, y2, z2); entities get block number numBlocco
        ''' (0: no block). puntiEsistenti: some points were skipped because their names exist.
        ''' </summary>
        Public Sub ImportaBloccoTHP(file As String, x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double,
                                    ByRef puntiEsistenti As Boolean, numBlocco As Integer)
            puntiEsistenti = False
            FileLavoroTHP.AggiungiBlocco(FileLavoroTHP.LeggiSezioni(file), var_global.getActiveDocument(), x2 - x1, y2 - y1, z2 - z1, numBlocco, puntiEsistenti)
        End Sub

        ''' <summary>
        ''' Deletes the survey of index idLibretto (1-based) from the field book; with its points, also the
        ''' topo points whose coordinates came only from it; with its entities, also the entities drawn on
        ''' the survey's block number.
        ''' </summary>
        Public Sub CancellaLavoro(idLibretto As Integer, conPunti As Boolean, conEntita As Boolean)
            Dim doc = var_global.getActiveDocument()
            Dim fb = doc.Fieldbook
            If idLibretto < 1 OrElse idLibretto > fb.GetSurveyCount Then Return
            Dim s = fb.SurveyByIndex(idLibretto)
            If conPunti Then
                For Each p In doc.PuntiTopo.Items
                    If p.IsDeleted() OrElse p.HasFixedCoords() OrElse Not p.HasAnyCoordSources() Then Continue For
                    Dim resta = Enumerable.Range(0, p.GetCoordSourcesCount).Any(Function(i) p.GetSrcSurvey(i) IsNot s)
                    If Not resta Then p.MarkAsDeleted()
                Next
            End If
            If conEntita Then
                For Each d In doc.EntDisPianta.Items
                    If d.NumBlocco <> 0 AndAlso d.NumBlocco = s.idLibretto Then d.Tipo = EntityTypeEnum.Nullo
                Next
            End If
            fb.Surveys.Remove(s)
        End Sub

        ''' <summary>
        ''' The GPS stations and rover points of survey s as topo points: each one moves the point of the same
        ''' name (created when missing, on the station's layer and style, the default style when it has none)
        ''' to its grid coordinates at ground. soloBasi: only the stations; conBaselines: the rover points too; seleziona: select the
        ''' points touched; soloAttivi: skip elements whose gpsAttivo is 0.
        ''' </summary>
        Public Sub importaGpsComePuntiTopo(s As CubeSurvey, nSurvey As Integer, soloBasi As Boolean, conBaselines As Boolean, seleziona As Boolean, soloAttivi As Boolean)
            If s Is Nothing Then Return
            Dim punti = var_global.getActiveDocument().PuntiTopo
            For Each st In s.GPSStations
                If st.IsDeleted() Then Continue For
                GpsInPunto(punti, st, PointCoordSourceType.GpsStation, seleziona, soloAttivi)
                If soloBasi OrElse Not conBaselines Then Continue For
                For Each b In st.Baselines
                    If Not b.IsDeleted() Then GpsInPunto(punti, b, PointCoordSourceType.GpsRoverPosition, seleziona, soloAttivi)
                Next
            Next
        End Sub

        Private Sub GpsInPunto(punti As CubePuntiTopo, g As CubeBaseGPSStation, tipo As PointCoordSourceType, seleziona As Boolean, soloAttivi As Boolean)
            If soloAttivi AndAlso g.gpsAttivo = 0 Then Return
            Dim p = punti.PointByName(g.name)
            If p Is Nothing Then
                p = punti.AddNewPoint(g.name)
                p.Tipo = PuntoTopoTypeEnum.PuntoRilevato
                If g.gpsLayer > 0 Then p.Layer = g.gpsLayer
                p.Simbolo = g.gpsSimbolo : p.DimSimb = g.gpsDimSimb : p.RotSimb = g.gpsRotSimb
                p.HFont = g.gpsHFont : p.ColoreSimb = g.gpsColoreSimb : p.ColoreTxt = g.gpsColoreTxt
                If g.gpsNomeFont <> "" Then p.NomeFont = g.gpsNomeFont
                p.OffsetX = g.gpsOffset.x : p.OffsetY = g.gpsOffset.y
                If g.gpsDimSimb = 0 AndAlso g.gpsHFont = 0 Then PtiTopo.ValoriDefaultPuntiTopo(p)
                p.Descrizione = g.info
            End If
            For i = p.GetCoordSourcesCount - 1 To 0 Step -1
                If p.GetCoordSourceUID(i) = g.UID Then p.CoordSources.RemoveAt(i)
            Next
            p.AddCoordSource(True, tipo, g.UID, g.gridCoordsAtGround)
            If seleziona Then p.Sel = True
        End Sub

        ''' <summary>Every survey's GPS points as topo points (as importaGpsComePuntiTopo).</summary>
        Public Sub ImportAllGPSSurveysAsTopoPoints(soloBasi As Boolean, conBaselines As Boolean, seleziona As Boolean, soloAttivi As Boolean)
            Dim fb = var_global.getActiveDocument().Fieldbook
            For i = 1 To fb.GetSurveyCount
                importaGpsComePuntiTopo(fb.SurveyByIndex(i), i, soloBasi, conBaselines, seleziona, soloAttivi)
            Next
        End Sub

    End Module

End Namespace

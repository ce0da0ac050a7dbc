Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>Survey point jobs on the active document: new points, symbols from the library, blocks
    ''' and values taken from nearby texts, points on the characteristic points of the drawing.</summary>
    Public Class PtiTopo

        Private simboli As New DrawSimbManager

        Private Shared Function Punti() As CubePuntiTopo
            Return var_global.getActiveDocument().GetPuntiTopo()
        End Function

        ''' <summary>True when a live point already lies at pos in plan.</summary>
        Public Function PuntoSovrapposto(ByVal pos As co3d, ByVal cad As ThpCAD) As Boolean
            Dim p = Punti()
            For i = 1 To p.GetCount()
                Dim q = p.PointByIndex(i)
                If Not q.IsDeleted() AndAlso ThpCAD.PuntiCoincidenti(q.Pos.x, q.Pos.y, pos.x, pos.y) Then Return True
            Next
            Return False
        End Function

        ''' <summary>A new point at pos named nome, made unique; layer 0 puts it on the active layer and
        ''' simbolo 0 gives the default symbol. Returns its index.</summary>
        Public Function MemorizzaNuovoPuntoEForzaNomeUnivoco(ByVal layer As Short, ByVal simbolo As Short, ByVal pos As co3d, ByVal nome As String,
                                                             ByVal descrizione As String, ByVal codice As String, ByVal tipo As Short) As Integer
            Dim doc = var_global.getActiveDocument()
            Dim p = ValoriDefaultPuntiTopo(Punti().AddNewPointWithUniqueName(nome, True))
            p.Simbolo = If(simbolo = 0, 1S, simbolo)
            p.Layer = If(layer = 0, doc.GetActiveLayerIndex(), layer)
            p.Tipo = tipo
            p.Descrizione = descrizione
            p.Code = codice
            p.AddFixedCoords(False, pos)
            Return Punti().GetCount()
        End Function

        ''' <summary>The program's style of a new point p (as rito's ValoriDefaultPuntiTopo): symbol 1 of size 2,
        ''' text height 4, labelled with its name, the offsets from those sizes. Returns p.</summary>
        Public Shared Function ValoriDefaultPuntiTopo(p As CubePuntoTopo) As CubePuntoTopo
            p.ColoreSimb = 1
            p.ColoreTxt = var_global.ImpostDis(1)
            p.DimSimb = 2
            p.HFont = 4
            p.OffsetX = p.DimSimb / 2 * 1.1F
            p.OffsetY = p.HFont / 6
            p.Etichetta = "[nome]"
            p.Simbolo = 1
            Return p
        End Function

        Public Sub LoadSimboli()
            simboli.LoadSimboli()
        End Sub

        ''' <summary>Symbol n of the library to point idx.</summary>
        Public Sub AttribuisciSimboloPunto(ByVal idx As Integer, ByVal n As Short)
            Punti().PointByIndex(idx).Simbolo = n
        End Sub

        ''' <summary>A block file chosen by the user added to the resources of the selected points.</summary>
        Public Sub AssociaBloccoPunto()
            Dim blocco As String
            Using d As New OpenFileDialog With {.Filter = "*." & AppStartupClass.fileExtens & "|*." & AppStartupClass.fileExtens}
                If d.ShowDialog() <> DialogResult.OK Then Return
                blocco = d.FileName
            End Using
            Dim scelti = Selezionati()
            UndoPunti(scelti)
            For Each i In scelti
                Dim p = Punti().PointByIndex(i)
                If Not p.Risorsa.Split("|"c).Contains(blocco) Then p.Risorsa = If(p.Risorsa = "", blocco, p.Risorsa & "|" & blocco)
            Next
        End Sub

        ''' <summary>Each selected point takes the nearest text of the drawing: a number as its height,
        ''' other text as its description.</summary>
        Public Sub ModifPtoByNearTxt()
            Dim ents = var_global.getActiveDocument().GetEntDisPianta()
            Dim testi = Enumerable.Range(1, ents.GetCount()).Select(Function(i) ents.EntDisPiantaByIndex(i)).
                Where(Function(e) e.Tipo = EntityTypeEnum.Testo AndAlso e.Num >= 1 AndAlso e.Stri.Trim() <> "").ToList()
            If testi.Count = 0 Then Return
            Dim scelti = Selezionati()
            UndoPunti(scelti)
            For Each i In scelti
                Dim p = Punti().PointByIndex(i)
                Dim t = testi.OrderBy(Function(e) e.VertexCoords(1).Dist2DSquared(p.Pos)).First().Stri.Trim()
                Dim z As Double
                If Double.TryParse(t.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, z) Then
                    p.AddFixedCoords(True, New co3d(p.Pos.x, p.Pos.y, z))
                Else
                    p.Descrizione = t
                End If
            Next
        End Sub

        ''' <summary>
        ''' New points (names after nome, on layer) at the characteristic points of the selected entities:
        ''' point entities (pc), line ends (el), line midpoints (ml), polyline vertices (vp), curve
        ''' vertices (vc), 3D face vertices (vf), circle centres (cc), arc centres (ca), crossings between
        ''' the selected lines and polyline sides (it); noDoppi skips places where a point already is.
        ''' </summary>
        Public Sub CreaPuntiCaratteristici(ByVal nome As String, ByVal layer As Short, ByVal pc As Boolean, ByVal el As Boolean, ByVal ml As Boolean,
                                           ByVal vp As Boolean, ByVal vc As Boolean, ByVal vf As Boolean, ByVal cc As Boolean, ByVal ca As Boolean,
                                           ByVal it As Boolean, ByVal noDoppi As Boolean)
            Dim ents = var_global.getActiveDocument().GetEntDisPianta()
            Dim posti As New List(Of co3d)
            Dim lati As New List(Of co3d())
            For i = 1 To ents.GetCount()
                Dim e = ents.EntDisPiantaByIndex(i)
                If Not e.Sel OrElse e.IsDeleted() OrElse e.Num < 1 Then Continue For
                Dim v = e.VertexCoords
                Select Case e.Tipo
                    Case EntityTypeEnum.Punto
                        If pc Then posti.Add(v(1))
                    Case EntityTypeEnum.Linea
                        If e.Num < 2 Then Continue For
                        If el Then posti.Add(v(1)) : posti.Add(v(2))
                        If ml Then posti.Add(New co3d((v(1).x + v(2).x) / 2, (v(1).y + v(2).y) / 2, (v(1).z + v(2).z) / 2))
                        lati.Add({v(1), v(2)})
                    Case EntityTypeEnum.Polilinea
                        For j = 1 To e.Num
                            If vp Then posti.Add(v(j))
                            If j > 1 Then lati.Add({v(j - 1), v(j)})
                        Next
                    Case EntityTypeEnum.Spline
                        If vc Then posti.AddRange(v.Skip(1))
                    Case EntityTypeEnum.FACCE3D
                        If vf Then posti.AddRange(v.Skip(1))
                    Case EntityTypeEnum.Cerchio
                        If cc Then posti.Add(v(1))
                    Case EntityTypeEnum.Arco
                        If ca Then posti.Add(v(1))
                End Select
            Next
            If it Then
                For a = 0 To lati.Count - 1
                    For b = a + 1 To lati.Count - 1
                        Dim xi, yi As Double
                        Dim p = lati(a), q = lati(b)
                        If ThpCAD.real_intersection(p(0).x, p(0).y, p(1).x, p(1).y, q(0).x, q(0).y, q(1).x, q(1).y, xi, yi) Then
                            Dim t = If(p(0).Dist2D(p(1)) = 0, 0, Math.Sqrt((xi - p(0).x) ^ 2 + (yi - p(0).y) ^ 2) / p(0).Dist2D(p(1)))
                            posti.Add(New co3d(xi, yi, p(0).z + t * (p(1).z - p(0).z)))
                        End If
                    Next
                Next
            End If
            Dim tutti = Punti()
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(CShort(CubeUndoOpCode.UNDO_EQUIDISTANCEPOINTS4))
            var_global.MemUndo.Write(CShort(ActiveWindowModule.getActiveWindow()))
            var_global.MemUndo.Write(tutti.GetCount())
            For i = 1 To tutti.GetCount()
                tutti.PointByIndex(i).WriteCoordsOriginDataToUndoStream(var_global.MemUndo)
            Next
            var_global.MemUndo.Close()
            Dim fatti As New List(Of co3d)
            For Each p In posti
                If fatti.Any(Function(f) ThpCAD.PuntiCoincidenti(f.x, f.y, p.x, p.y)) Then Continue For
                If noDoppi AndAlso PuntoSovrapposto(p, Nothing) Then Continue For
                var_globalGPS.IncrementaNomePq(nome, 1)
                MemorizzaNuovoPuntoEForzaNomeUnivoco(layer, 0, p, nome, "", "", PuntoTopoTypeEnum.Generico)
                fatti.Add(p)
            Next
        End Sub

        Private Shared Function Selezionati() As List(Of Integer)
            Dim p = Punti()
            Return Enumerable.Range(1, p.GetCount()).Where(Function(i) p.PointByIndex(i).Sel AndAlso Not p.PointByIndex(i).IsDeleted()).ToList()
        End Function

        ' The points as they are, for undo (record 32: count, then index and data of each).
        Private Shared Sub UndoPunti(scelti As List(Of Integer))
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(CShort(AppShared.TipoComandoUndo.ComandoMacroModificaPuntiTopo))
            var_global.MemUndo.Write(CShort(ActiveWindowModule.getActiveWindow()))
            var_global.MemUndo.Write(scelti.Count)
            For Each i In scelti
                var_global.MemUndo.Write(i)
                Punti().PointByIndex(i).WriteDataToUndoStream(var_global.MemUndo)
            Next
            var_global.MemUndo.Close()
        End Sub

    End Class

End Namespace

Imports System.Reflection
Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>The display and dimension settings a job file carries in its [variabili] section.</summary>
    Public Class ImpostazioniLavoro
        ''' <summary>
        ''' Each public field is written and read by its name through reflection in ScriviVariabili,
        ''' LeggiVariabili and CopiaDa. Renaming a field or changing its type therefore changes the
        ''' file format. On reading, only Short(), String, Boolean and numeric fields are handled.
        ''' </summary>
        Public ScalaPianta As Single = 1000
        Public SpessoriVideo As Boolean
        Public DMOffSet1 As Single
        Public DMOffSet2 As Single
        Public DMTipoSimb As Short
        Public DMPrec As Short
        Public DMSopprimi As Short
        Public DMSimb As Single
        Public DMHText As Single
        Public DMPosQt As Short
        Public DMFont As String = "Arial"
        Public DMPrefix As String = ""
        Public DMSuffix As String = ""
        Public DMTpSimbQt As Short
        Public DMSimbQt As Single
        Public Elevazione As Double
        Public ModoQuota As Short
        ''' <summary>
        ''' This array holds nine entries (0 to 8), and all of them are written in a single row.
        ''' </summary>
        Public PosFincSez As Short() = New Short(8) {}
        Public PtModoRil As Boolean
        Public PtDimEtic As Short
        Public MaxZ_V3D As Double = 10
        Public MinZ_V3D As Double

        ''' <summary>
        ''' Each field's value is copied first. The array is then cloned, because the reflection
        ''' loop alone would leave both objects sharing one array.
        ''' </summary>
        Friend Sub CopiaDa(src As ImpostazioniLavoro)
            For Each f In GetType(ImpostazioniLavoro).GetFields()
                f.SetValue(Me, f.GetValue(src))
            Next
            PosFincSez = CType(src.PosFincSez.Clone(), Short())
        End Sub
    End Class

    ''' <summary>
    ''' The job file (.thp): text, one record a line, fields separated by Chr(1). An optional
    ''' "[preview]" line and the preview line come first (rito's recent-jobs preview reads them), then
    ''' [variabili] (name, values), then [layer], [entcad] and [puntitopo] in the fixed layout the block
    ''' import (Cmd_impblock) reads: "dm" row with the count, one row per item, "eob". Then one
    ''' [doc:Name] section of generic records (RecordTesto) per collection of the document: the loader
    ''' reads the whole document from these.
    ''' </summary>
    Friend Module FileLavoroTHP

        ''' <summary>
        ''' This number is written in [variabili], and LeggiVariabili refuses any file that carries
        ''' a higher one.
        ''' </summary>
        Friend Const VersioneFile As Integer = 1009

        ''' <summary>
        ''' Chr(1) separates fields and each record takes one line, so these characters inside a
        ''' value become spaces. Nothing becomes an empty string.
        ''' </summary>
        Private Function FlatStr(s As String) As String
            If s Is Nothing Then Return ""
            Return s.Replace(Chr(1), " ").Replace(vbCr, " ").Replace(vbLf, " ")
        End Function

        Private Function Riga(ParamArray campi() As Object) As String
            ' Doubles go through Num, Singles use the round-trip "R" format, and everything else
            ' uses the invariant culture, so a file reads the same under any locale. Booleans come
            ' out as "True" or "False", which the readers compare against.
            Return String.Join(Sep, campi.Select(Function(c) If(TypeOf c Is Double, Num(CDbl(c)), If(TypeOf c Is Single, CSng(c).ToString("R", Globalization.CultureInfo.InvariantCulture), Convert.ToString(c, Globalization.CultureInfo.InvariantCulture)))))
        End Function

        Friend Sub ScriviPreview(w As IO.TextWriter, preview As String)
            ' With an empty preview the section is left out entirely.
            If String.IsNullOrEmpty(preview) Then Return
            w.WriteLine("[preview]")
            w.WriteLine(preview)
        End Sub

        Friend Sub ScriviVariabili(w As IO.TextWriter, imp As ImpostazioniLavoro, origine As co3d?)
            w.WriteLine("[variabili]")
            w.WriteLine(Riga("VersioneFile", VersioneFile))
            ' OrigineBlocco is written only when an origin is given. With imp set to Nothing, only
            ' this line and the version line are written.
            If origine.HasValue Then w.WriteLine(Riga("OrigineBlocco", origine.Value.x, origine.Value.y, origine.Value.z))
            If imp Is Nothing Then Return
            For Each f In GetType(ImpostazioniLavoro).GetFields()
                Dim v = f.GetValue(imp)
                If TypeOf v Is Short() Then
                    ' Short() fields are written as the name followed by every element.
                    w.WriteLine(f.Name & Sep & String.Join(Sep, CType(v, Short())))
                Else
                    w.WriteLine(Riga(f.Name, If(TypeOf v Is String, FlatStr(CStr(v)), v)))
                End If
            Next
        End Sub

        Friend Sub ScriviLayer(w As IO.TextWriter, layers As CubeLayers)
            w.WriteLine("[layer]")
            ' The column order here is the one AggiungiBlocco reads: c(0) is the locked flag, c(4)
            ' the name, and c(7) visibility. The "dm" row carries the count.
            w.WriteLine(Riga("dm", layers.GetCount))
            For Each l In layers.Items
                w.WriteLine(Riga(l.Bloccato, l.Colore, l.LineTypeScale, l.No_print, FlatStr(l.Nome), l.Spessore, l.Tipo_linea, l.Visibile, l.NomiOFF, l.SimbOFF))
            Next
            w.WriteLine(Riga("eob", ""))
        End Sub

        ''' <summary>
        ''' Returns the layer name for an index, or "" when no layer has that index. Rows carry the
        ''' name so that an import can match layers by name rather than by index.
        ''' </summary>
        Private Function NomeLayer(layers As CubeLayers, i As Integer) As String
            Dim l = layers.LayerByIndexNoThrow(i)
            Return If(l Is Nothing, "", FlatStr(l.Nome))
        End Function

        Friend Sub ScriviEntita(w As IO.TextWriter, doc As CubeBaseDocument, ents As IEnumerable(Of Disegno))
            w.WriteLine("[entcad]")
            ' ents is enumerated twice, once for Count and once in the loop, so the filter
            ' ScriviLavoro passes in runs twice.
            w.WriteLine(Riga("dm", ents.Count))
            For Each d In ents
                ' d.Num appears both at column 5 and at column 11. AggiungiBlocco takes the count
                ' from c(11) and the layer from the name at c(12), not from the index at c(6).
                w.WriteLine(Riga("ec", d.Tipo, d.Colore, d.Flags, d.NumBlocco, d.Num, d.Layer, d.Spessore, FlatStr(d.Stri), FlatStr(d.StriNomi), d.TipoLin, d.Num, NomeLayer(doc.Layers, d.Layer)))
                ' Vertices 0 to Num are written, which is Num+1 of them, three lines each (x, y,
                ' z). For example, Num 2 gives nine lines.
                For i = 0 To d.Num
                    Dim v = d.VertexCoords(i)
                    w.WriteLine(Num(v.x)) : w.WriteLine(Num(v.y)) : w.WriteLine(Num(v.z))
                Next
            Next
            w.WriteLine(Riga("eob", ""))
        End Sub

        Friend Sub ScriviPunti(w As IO.TextWriter, doc As CubeBaseDocument, punti As IEnumerable(Of CubePuntoTopo))
            w.WriteLine("[puntitopo]")
            w.WriteLine(Riga("dm", punti.Count))
            For Each p In punti
                ' A point row has 24 columns. c(8) is the symbol, c(18) the fixed flag, and c(23)
                ' the layer name.
                w.WriteLine(Riga("pt", FlatStr(p.Nome), p.Tipo, p.Pos.x, p.Pos.y, p.Pos.z, p.OffsetX, p.OffsetY, p.Simbolo, p.DimSimb, p.RotSimb, p.HFont,
                                 p.sqmE, p.sqmN, p.sqmZ, p.ColoreTxt, p.ColoreSimb, p.Layer, p.FixedCoords, FlatStr(p.Descrizione), FlatStr(p.Code),
                                 FlatStr(p.Risorsa), FlatStr(p.NomeFont), NomeLayer(doc.Layers, p.Layer)))
                ' The label goes on its own line after the row, with its line breaks turned into
                ' Chr(1). LeggiSezioni never takes this line as a header, and AggiungiBlocco turns
                ' Chr(1) back into CrLf.
                w.WriteLine(If(p.Etichetta, "").Replace(vbCrLf, Chr(1)).Replace(vbLf, Chr(1)))
                ' A symbol above 100 carries its own outline: the upper bound comes first, then an
                ' X line and a Y line for each vertex.
                If p.Simbolo > 100 Then
                    w.WriteLine(UBound(p.VertSimb))
                    For Each v In p.VertSimb
                        w.WriteLine(Num(v.X)) : w.WriteLine(Num(v.Y))
                    Next
                End If
            Next
            w.WriteLine(Riga("eob", ""))
        End Sub

        ''' <summary>The document's collections; the point clouds are left out: their data live in their files, which [nuvole] names.</summary>
        Private Function CampiDocumento() As IEnumerable(Of FieldInfo)
            ' Value-type fields are excluded. This same list and order drive both writing and
            ' reading.
            Return GetType(CubeBaseDocument).GetFields(BindingFlags.Public Or BindingFlags.Instance).Where(Function(f) Not f.FieldType.IsValueType AndAlso f.Name <> "PointClouds")
        End Function

        ''' <summary>Writes the job: preview, settings, the fixed sections, then every collection in full.</summary>
        Friend Sub ScriviLavoro(file As String, doc As CubeBaseDocument, imp As ImpostazioniLavoro, preview As String)
            ' The file is written in UTF-8, which is the encoding LeggiSezioni reads.
            Using w As New IO.StreamWriter(file, False, Text.Encoding.UTF8)
                ScriviPreview(w, preview)
                ScriviVariabili(w, imp, Nothing)
                ScriviLayer(w, doc.Layers)
                ' Deleted entities and points are kept out of the fixed sections that the block
                ' import reads.
                ScriviEntita(w, doc, doc.EntDisPianta.Items.Where(Function(d) Not d.IsDeleted()))
                ScriviPunti(w, doc, doc.PuntiTopo.Items.Where(Function(p) Not p.IsDeleted()))
                For Each f In CampiDocumento()
                    Dim v = f.GetValue(doc)
                    ' A collection that is Nothing gets no section, so on reading it is skipped.
                    If v Is Nothing Then Continue For
                    w.WriteLine("[doc:" & f.Name & "]")
                    ScriviOggetto(w, "@", v)
                Next
                ' Each cloud is written as one row: name, file path and layer.
                w.WriteLine("[nuvole]")
                For Each c As CubePointCloudBase In doc.PointClouds.Items
                    w.WriteLine(Riga(c.Nome, c.FileName, c.Layer))
                Next
            End Using
        End Sub

        ''' <summary>The sections of a job file: header to its lines (split at Chr(1)), raw lines kept for the fixed layouts.</summary>
        Friend Function LeggiSezioni(file As String) As Dictionary(Of String, List(Of String))
            ' The key is the full header line, brackets included, and a repeated header replaces
            ' the earlier section. Lines before the first header are dropped.
            Dim r As New Dictionary(Of String, List(Of String))
            Dim corrente As List(Of String) = Nothing
            Dim prec = ""
            For Each l In IO.File.ReadAllLines(file, Text.Encoding.UTF8)
                ' The line after a point row is its label, whatever it looks like.
                Dim etichetta = prec.StartsWith("pt" & Chr(1))
                prec = l
                ' A header has brackets and no Chr(1), and it is never the label line that follows
                ' a point row.
                If l.StartsWith("[") AndAlso l.EndsWith("]") AndAlso Not l.Contains(Chr(1)) AndAlso Not etichetta Then
                    corrente = New List(Of String)
                    r(l) = corrente
                ElseIf corrente IsNot Nothing Then
                    corrente.Add(l)
                End If
            Next
            Return r
        End Function

        Friend Sub LeggiVariabili(righe As List(Of String), imp As ImpostazioniLavoro, ByRef origine As co3d)
            For Each l In righe
                Dim c = l.Split(Chr(1))
                If c.Length < 2 Then Continue For
                ' A file from a higher format version stops the load with InvalidDataException,
                ' which goes back to the caller.
                If c(0) = "VersioneFile" AndAlso LeggiNum(c(1)) > VersioneFile Then Throw New IO.InvalidDataException("VersioneFile " & c(1))
                If c(0) = "OrigineBlocco" AndAlso c.Length >= 4 Then origine = New co3d(LeggiNum(c(1)), LeggiNum(c(2)), LeggiNum(c(3)))
                If imp Is Nothing Then Continue For
                Dim f = GetType(ImpostazioniLavoro).GetField(c(0))
                ' Unknown names are ignored, so files that lack or add names still load.
                If f Is Nothing Then Continue For
                If f.FieldType Is GetType(Short()) Then
                    ' The upper bound is the larger of 8 and the number of values minus one. Nine
                    ' values give c.Length 10, so Max(8, 8) = 8, which makes 9 elements.
                    Dim a(Math.Max(8, c.Length - 2)) As Short
                    For i = 1 To c.Length - 1
                        a(i - 1) = CShort(LeggiNum(c(i)))
                    Next
                    f.SetValue(imp, a)
                ElseIf f.FieldType Is GetType(String) Then
                    f.SetValue(imp, c(1))
                ElseIf f.FieldType Is GetType(Boolean) Then
                    ' Only the exact text "True" reads as true.
                    f.SetValue(imp, c(1) = "True")
                Else
                    ' Values are parsed by LeggiNum and then converted to the field's own type,
                    ' such as Single, Short or Double.
                    f.SetValue(imp, Convert.ChangeType(LeggiNum(c(1)), f.FieldType))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Reads the [doc:*] sections into doc: each collection is emptied, then refilled from its
        ''' records. Returns False when the file holds none (not a job file).
        ''' </summary>
        Friend Function LeggiDocumento(sezioni As Dictionary(Of String, List(Of String)), doc As CubeBaseDocument, Optional soloCampi As String() = Nothing) As Boolean
            Dim letto = False
            For Each f In CampiDocumento()
                ' soloCampi limits reading to the named fields and also skips the point clouds.
                If soloCampi IsNot Nothing AndAlso Not soloCampi.Contains(f.Name) Then Continue For
                Dim righe As List(Of String) = Nothing
                If Not sezioni.TryGetValue("[doc:" & f.Name & "]", righe) Then Continue For
                Dim root = f.GetValue(doc)
                ' The lists inside the collection are emptied first, so records replace the
                ' contents instead of adding to them. Array fields are left as they are.
                SvuotaListe(root)
                Dim lettore As New LettoreOggetti(root)
                For Each l In righe
                    ' Each non-empty line, split at Chr(1), goes to the one reader kept for this
                    ' collection.
                    If l <> "" Then lettore.Leggi(l.Split(Chr(1)))
                Next
                ' This is True as soon as a section is found, even when the section is empty.
                letto = True
            Next
            Dim nuvole As List(Of String) = Nothing
            If soloCampi Is Nothing AndAlso sezioni.TryGetValue("[nuvole]", nuvole) Then
                ' Each cloud is loaded again from its file; one whose file is gone or unreadable is left out.
                doc.PointClouds.DeleteAllPointCloudsAfterIndex(-1)
                For Each l In nuvole
                    Dim c = l.Split(Chr(1))
                    Dim pc As New CubePCLCoreInterop.StxPointCloud
                    If c.Length < 3 OrElse Not IO.File.Exists(c(1)) OrElse pc.LoadFromFile(c(1), 0) <> 0 Then Continue For
                    doc.PointClouds.AddNewPointCloudPCL(c(0), c(1), pc)
                    ' The layer from column 2 is set on the last item in Items.
                    CType(doc.PointClouds.Items.Last(), CubePointCloudBase).Layer = CInt(LeggiNum(c(2)))
                Next
            End If
            ' Relinking runs even when no section was read.
            Ricollega(doc)
            Return letto
        End Function

        Private Sub SvuotaListe(o As Object)
            ' Only the object's own fields are cleared, one level deep.
            For Each f In o.GetType().GetFields(BindingFlags.Public Or BindingFlags.Instance)
                Dim v = TryCast(f.GetValue(o), IList)
                If v IsNot Nothing AndAlso Not f.FieldType.IsArray Then v.Clear()
            Next
        End Sub

        ''' <summary>Restores the owner links the records do not carry.</summary>
        Friend Sub Ricollega(doc As CubeBaseDocument)
            For Each d In doc.DEMs.Items
                ' A DEM with no height data is marked as not loaded.
                If d.Quote Is Nothing Then d.Caricato = False
            Next
            For Each p In doc.PuntiTopo.Items
                p.Owner = doc.PuntiTopo
            Next
            For Each d In doc.EntDisPianta.Items
                d.Owner = doc.EntDisPianta
            Next
            ' This restores each back link: a survey to its book, a TPS or GPS station to its
            ' survey, and a baseline to its GPS station.
            For Each s In doc.Fieldbook.Surveys
                s.Book = doc.Fieldbook
                For Each t In s.TPSStations
                    t.Survey = s
                Next
                For Each g In s.GPSStations
                    g.Survey = s
                    For Each b In g.Baselines
                        b.Station = g
                    Next
                Next
            Next
        End Sub

        ''' <summary>
        ''' Adds the [layer], [entcad] and [puntitopo] items of a job or block file to doc, moved by
        ''' (dx, dy, dz): new layers only by new names; entities take block number numBlocco (0: none) and
        ''' are left selected; points whose name exists are skipped (puntiEsistenti becomes True).
        ''' </summary>
        Friend Sub AggiungiBlocco(sezioni As Dictionary(Of String, List(Of String)), doc As CubeBaseDocument, dx As Double, dy As Double, dz As Double,
                                  numBlocco As Integer, ByRef puntiEsistenti As Boolean)
            Dim righe As List(Of String) = Nothing
            If sezioni.TryGetValue("[layer]", righe) Then
                For Each l In righe
                    Dim c = l.Split(Chr(1))
                    ' Rows with fewer than 10 columns, such as "dm" and "eob", are skipped.
                    If c.Length < 10 Then Continue For
                    ' A layer whose name already exists keeps its own settings, and rows with an
                    ' empty name are skipped.
                    If doc.Layers.LayerExists(c(4)) OrElse c(4) = "" Then Continue For
                    doc.Layers.AddThisLayer(New Layer With {.Bloccato = c(0) = "True", .Colore = CInt(LeggiNum(c(1))), .LineTypeScale = LeggiNum(c(2)),
                        .No_print = c(3) = "True", .Nome = c(4), .Spessore = CInt(LeggiNum(c(5))), .Tipo_linea = CInt(LeggiNum(c(6))),
                        .Visibile = c(7) = "True", .NomiOFF = c(8) = "True", .SimbOFF = c(9) = "True"})
                Next
            End If
            If sezioni.TryGetValue("[entcad]", righe) Then
                Dim i = 0
                While i < righe.Count
                    Dim c = righe(i).Split(Chr(1))
                    i += 1
                    ' The "dm" and "eob" rows fail this test. Vertex lines are consumed inside the
                    ' loop body, so they are never read as rows.
                    If c(0) <> "ec" OrElse c.Length < 13 Then Continue While
                    Dim d = doc.EntDisPianta.AddNewEntityOfType_AutoUID(CType(CShort(LeggiNum(c(1))), EntityTypeEnum))
                    d.Colore = CInt(LeggiNum(c(2))) : d.Flags = CShort(LeggiNum(c(3)))
                    d.NumBlocco = numBlocco
                    d.Spessore = CInt(LeggiNum(c(7))) : d.Stri = c(8) : d.StriNomi = c(9) : d.TipoLin = CInt(LeggiNum(c(10)))
                    ' The loop below reads n+1 vertices (0 to n) at three lines each, matching
                    ' what ScriviEntita writes.
                    Dim n = CInt(LeggiNum(c(11)))
                    d.SetVertexCount(n, False)
                    Dim li = LayerByName(c(12), False, False, doc)
                    ' When the name gives −1, the entity goes to layer 1.
                    d.Layer = If(li = -1, 1S, li)
                    For k = 0 To n
                        d.VertexCoords(k) = New co3d(LeggiNum(righe(i)), LeggiNum(righe(i + 1)), LeggiNum(righe(i + 2)))
                        i += 3
                    Next
                    ' The offset is applied after every vertex has been read.
                    d.TranslateVertices(dx, dy, dz)
                    d.Sel = True
                End While
            End If
            If sezioni.TryGetValue("[puntitopo]", righe) Then
                Dim i = 0
                While i < righe.Count
                    Dim c = righe(i).Split(Chr(1))
                    i += 1
                    If c(0) <> "pt" OrElse c.Length < 24 Then Continue While
                    ' The label line always follows the row, so it is read before the existence
                    ' check in order to keep i aligned.
                    Dim etichetta = righe(i).Replace(Chr(1), vbCrLf)
                    i += 1
                    Dim simb = CShort(LeggiNum(c(8)))
                    Dim vs As PointF() = New PointF() {}
                    ' The symbol outline is also consumed before the skip, for the same alignment.
                    If simb > 100 Then
                        Dim n = CInt(LeggiNum(righe(i)))
                        i += 1
                        ' n is the upper bound written by UBound, so n+1 vertices are read.
                        ReDim vs(n)
                        For k = 0 To n
                            vs(k) = New PointF(CSng(LeggiNum(righe(i))), CSng(LeggiNum(righe(i + 1))))
                            i += 2
                        Next
                    End If
                    ' A point whose name already exists is not replaced. The caller learns of it
                    ' through puntiEsistenti.
                    If doc.PuntiTopo.PointExistsByName(c(1)) Then
                        puntiEsistenti = True
                        Continue While
                    End If
                    Dim p = doc.PuntiTopo.AddNewPoint(c(1))
                    p.Tipo = CShort(LeggiNum(c(2)))
                    ' The offset is added to the stored coordinates.
                    p.AddFixedCoords(False, New co3d(LeggiNum(c(3)) + dx, LeggiNum(c(4)) + dy, LeggiNum(c(5)) + dz))
                    p.FixedCoords = c(18) = "True"
                    p.OffsetX = LeggiNum(c(6)) : p.OffsetY = LeggiNum(c(7)) : p.Simbolo = simb
                    p.DimSimb = LeggiNum(c(9)) : p.RotSimb = LeggiNum(c(10)) : p.HFont = CSng(LeggiNum(c(11)))
                    p.sqmE = LeggiNum(c(12)) : p.sqmN = LeggiNum(c(13)) : p.sqmZ = LeggiNum(c(14))
                    p.ColoreTxt = CInt(LeggiNum(c(15))) : p.ColoreSimb = CInt(LeggiNum(c(16)))
                    p.Descrizione = c(19) : p.Code = c(20) : p.Risorsa = c(21) : p.NomeFont = c(22)
                    Dim li = LayerByName(c(23), False, False, doc)
                    ' As with entities, a layer name that gives −1 sends the point to layer 1.
                    p.Layer = If(li = -1, 1S, li)
                    p.Etichetta = etichetta
                    p.VertSimb = vs
                    p.Sel = True
                End While
            End If
        End Sub

    End Module

End Namespace

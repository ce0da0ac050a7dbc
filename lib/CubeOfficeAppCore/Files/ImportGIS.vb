Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    Partial Public Module InOutData

        Private Function ScegliFile(filtro As String) As String
            Using d As New OpenFileDialog With {.Filter = filtro, .FileName = ""}
                If IO.Directory.Exists(var_global.CartellaLavoroAttuale) Then d.InitialDirectory = var_global.CartellaLavoroAttuale
                If d.ShowDialog() <> DialogResult.OK OrElse Not IO.File.Exists(d.FileName) Then Return ""
                Return d.FileName
            End Using
        End Function

        ''' <summary>Asks for a point file, its separator and header line (ArchPunti.frmImpFileTesto), then imports it.</summary>
        Public Function ImportaASCII_SuGrafica() As Boolean
            Using f As New ArchPunti.frmImpFileTesto With {.InputCosa = "ascii", .CartellaLavoroAttuale = var_global.CartellaLavoroAttuale}
                If f.ShowDialog() <> DialogResult.OK Then Return False
                Return ImportaASCII_SuGrafica(f.FileTesto, f.Separatore, f.Intestazione) > 0
            End Using
        End Function

        ''' <summary>
        ''' Points from a text file, one a line: name, east, north[, height[, description[, code]]], fields
        ''' split at separatore (a space separator also takes runs of spaces). Lines whose coordinates
        ''' aren't numbers are skipped; a taken name gets the next free one. Returns the points added.
        ''' </summary>
        Public Function ImportaASCII_SuGrafica(file As String, separatore As String, intestazione As Boolean) As Integer
            Dim punti = var_global.getActiveDocument().PuntiTopo
            Dim n = 0
            Dim righe = IO.File.ReadAllLines(file, Text.Encoding.Default)
            For i = If(intestazione, 1, 0) To righe.Length - 1
                Dim c = righe(i).Split(New String() {separatore}, If(separatore = " ", StringSplitOptions.RemoveEmptyEntries, StringSplitOptions.None))
                If c.Length < 3 Then Continue For
                Dim x, y, z As Double
                If Not NumeroTesto(c(1), x) OrElse Not NumeroTesto(c(2), y) Then Continue For
                If c.Length > 3 Then NumeroTesto(c(3), z)
                Dim p = PtiTopo.ValoriDefaultPuntiTopo(punti.AddNewPointWithUniqueName(c(0).Trim(), True))
                p.Tipo = PuntoTopoTypeEnum.PuntoRilevato
                p.AddFixedCoords(False, New co3d(x, y, z))
                If c.Length > 4 Then p.Descrizione = c(4).Trim()
                If c.Length > 5 Then p.Code = c(5).Trim()
                n += 1
            Next
            Return n
        End Function

        ''' <summary>A number with "." or "," as decimal mark.</summary>
        Private Function NumeroTesto(s As String, ByRef v As Double) As Boolean
            Return Double.TryParse(s.Trim().Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v)
        End Function

        ''' <summary>
        ''' A cadastral map in CXF, the Italian cadastre's exchange text format: one value a line, objects
        ''' introduced by a keyword up to "EOF". BORDO (parcel, building, road...: code, text height, text
        ''' angle, text x y, inner point x y, islands, vertices, the vertex count of each island, then x and
        ''' y of each vertex, outer ring first) becomes an outline named by its code, each island one more
        ''' outline listed in its AreeInterne; TESTO (text, height, angle, x, y) a text; FIDUCIALE (code,
        ''' symbol, x, y, label x y) a survey point on layer "Punti Fiduciali"; SIMBOLO (code, angle, x, y) a
        ''' point entity; LINEA (code, vertices, x y...) a polyline. The header (MAPPA, sheet name, scale) is skipped.
        ''' </summary>
        Public Sub ImportaFileCXF(file As String)
            Dim layer = LayerByName(IO.Path.GetFileNameWithoutExtension(file), True, False)
            Try
                LeggiMappaCXF(file, layer, layer, layer, "", True)
            Catch ex As Exception
                MessageBox.Show(ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>The CXF reader: parcels, buildings (codes ending in "+") and texts on their layers; fiducial points named prefisso + "PF" + code, only with conFiduciali.</summary>
        Private Sub LeggiMappaCXF(file As String, layerParticelle As Short, layerFabbricati As Short, layerTesti As Short, prefisso As String, conFiduciali As Boolean)
            Dim doc = var_global.getActiveDocument()
            Dim r = IO.File.ReadAllLines(file, Text.Encoding.Default).Select(Function(l) l.Trim()).ToList()
            Dim i = 0
            ' A file that ends inside a record is refused there.
            Dim testo = Function() As String
                            If i >= r.Count Then Throw New IO.InvalidDataException(MsgLoaderImp.GetMsg(63159))
                            i += 1
                            Return r(i - 1)
                        End Function
            Dim num = Function() As Double
                          Dim v As Double
                          NumeroTesto(testo(), v)
                          Return v
                      End Function
            Dim layerPF = LayerByName("Punti Fiduciali", True, False)
            While i < r.Count
                Dim k = r(i)
                i += 1
                Select Case k
                    Case "BORDO"
                        Dim codice = testo()
                        Dim h = num(), ang = num(), tx = num(), ty = num()
                        num() : num()
                        Dim isole = CInt(num()), nv = CInt(num())
                        Dim anelli As New List(Of Integer)
                        For j = 1 To isole
                            anelli.Add(CInt(num()))
                        Next
                        anelli.Insert(0, nv - anelli.Sum())
                        Dim vertici As New Queue(Of co3d)
                        For v = 1 To nv
                            Dim x = num()
                            vertici.Enqueue(New co3d(x, num(), 0))
                        Next
                        Dim nomi As New List(Of String)
                        Dim esterno As Contorno = Nothing
                        For j = 0 To anelli.Count - 1
                            Dim c = doc.Contorni.AddNewContorno_AutoUID()
                            c.layer = If(codice.EndsWith("+"), layerFabbricati, layerParticelle) : c.Tipo = 1 : c.NumV = anelli(j)
                            c.Nome = If(j = 0, codice, codice & "_" & j)
                            ReDim c.vertex(c.NumV) : ReDim c.ColTl(c.NumV)
                            For v = 1 To c.NumV
                                c.vertex(v) = vertici.Dequeue()
                            Next
                            If j = 0 Then esterno = c Else nomi.Add(c.Nome)
                        Next
                        esterno.AreeInterne = String.Join("|", nomi)
                        If codice <> "" Then AggiungiTesto(doc, layerTesti, codice, h, ang, tx, ty)
                    Case "TESTO"
                        Dim t = testo()
                        Dim h = num(), ang = num(), x = num()
                        AggiungiTesto(doc, layerTesti, t, h, ang, x, num())
                    Case "FIDUCIALE"
                        Dim codice = testo()
                        num()
                        Dim x = num(), y = num()
                        num() : num()
                        If Not conFiduciali Then Continue While
                        Dim p = PtiTopo.ValoriDefaultPuntiTopo(doc.PuntiTopo.AddNewPointWithUniqueName(prefisso & "PF" & codice, True))
                        p.AddFixedCoords(False, New co3d(x, y, 0))
                        p.Layer = layerPF
                    Case "SIMBOLO"
                        i += 1
                        num()
                        Dim x = num(), y = num()
                        Dim d = doc.EntDisPianta.AddNewEntityOfType_AutoUID(EntityTypeEnum.Punto)
                        d.Layer = layerParticelle
                        d.SetVertexCount(1, False)
                        d.VertexCoords(1) = New co3d(x, y, 0)
                    Case "LINEA"
                        i += 1
                        Dim vertici As New List(Of co3d)
                        For v = 1 To CInt(num())
                            Dim x = num()
                            vertici.Add(New co3d(x, num(), 0))
                        Next
                        Dim d = doc.EntDisPianta.AddNewEntityOfType_AutoUID(EntityTypeEnum.Polilinea)
                        d.Layer = layerParticelle
                        d.SetVertexCount(vertici.Count, False)
                        vertici.CopyTo(d.VertexCoords, 1)
                    Case "EOF"
                        Exit While
                End Select
            End While
        End Sub

        ''' <summary>A text entity, h map units high kept as its height on paper (over the plan scale); the CXF angle is in centesimal degrees, counter-clockwise from east.</summary>
        Private Sub AggiungiTesto(doc As CubeBaseDocument, layer As Short, testo As String, h As Double, angGon As Double, x As Double, y As Double)
            Dim d = doc.EntDisPianta.AddNewEntityOfType_AutoUID(EntityTypeEnum.Testo)
            d.Layer = layer
            d.SetVertexCount(2, False)
            d.VertexCoords(1) = New co3d(x, y, 0)
            d.VertexCoords(2) = New co3d(h / var_global.CharFact, -angGon * Math.PI / 200, 0)
            d.Stri = testo
        End Sub

        Public Function ImportaFileShape() As Boolean
            Dim f = ScegliFile("Shapefile (*.shp)|*.shp")
            If f = "" Then Return False
            Try
                Return ImportaFileShape(f) > 0
            Catch ex As Exception
                MessageBox.Show(ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The shapes of an ESRI shapefile (.shp, its published binary layout) on a layer named after the
        ''' file: points and multipoints as point entities, polylines as polylines (one a part), polygons as
        ''' closed polylines; Z types keep their heights. The attributes (.dbf) are not read. Returns the entities added.
        ''' </summary>
        Public Function ImportaFileShape(file As String) As Integer
            Dim doc = var_global.getActiveDocument()
            Dim layer = LayerByName(IO.Path.GetFileNameWithoutExtension(file), True, False)
            Dim n = 0
            Using r As New IO.BinaryReader(IO.File.OpenRead(file))
                If BigEndian(r) <> 9994 Then Throw New IO.InvalidDataException(file)
                r.BaseStream.Seek(24, IO.SeekOrigin.Begin)
                Dim fine = CLng(BigEndian(r)) * 2
                r.BaseStream.Seek(100, IO.SeekOrigin.Begin)
                While r.BaseStream.Position + 8 <= fine
                    BigEndian(r)
                    Dim lung = CLng(BigEndian(r)) * 2
                    Dim inizio = r.BaseStream.Position
                    Dim tipo = r.ReadInt32()
                    Dim conZ = tipo = 11 OrElse tipo = 13 OrElse tipo = 15 OrElse tipo = 18
                    Select Case tipo
                        Case 1, 11, 21
                            Dim x = r.ReadDouble(), y = r.ReadDouble()
                            n += AggiungiShape(doc, layer, EntityTypeEnum.Punto, 0, {New co3d(x, y, If(conZ, r.ReadDouble(), 0))})
                        Case 3, 5, 8, 13, 15, 18, 23, 25, 28
                            r.ReadBytes(32)
                            Dim multi = tipo Mod 10 = 8
                            Dim nParti = If(multi, 1, r.ReadInt32()), nPunti = r.ReadInt32()
                            Dim parti = If(multi, {0}, Enumerable.Range(0, nParti).Select(Function(k) r.ReadInt32()).ToArray())
                            Dim v(nPunti - 1) As co3d
                            For k = 0 To nPunti - 1
                                v(k) = New co3d(r.ReadDouble(), r.ReadDouble(), 0)
                            Next
                            If conZ Then
                                r.ReadBytes(16)
                                For k = 0 To nPunti - 1
                                    v(k).z = r.ReadDouble()
                                Next
                            End If
                            If multi Then
                                For Each p In v
                                    n += AggiungiShape(doc, layer, EntityTypeEnum.Punto, 0, {p})
                                Next
                            Else
                                Dim poligono = tipo Mod 10 = 5
                                For k = 0 To nParti - 1
                                    Dim a = parti(k), b = If(k + 1 < nParti, parti(k + 1), nPunti)
                                    ' A polygon ring repeats its first vertex at the end: the closed polyline doesn't.
                                    If poligono AndAlso b - a > 1 AndAlso v(a).x = v(b - 1).x AndAlso v(a).y = v(b - 1).y Then b -= 1
                                    n += AggiungiShape(doc, layer, EntityTypeEnum.Polilinea, If(poligono, 1S, 0S), v.Skip(a).Take(b - a).ToArray())
                                Next
                            End If
                    End Select
                    r.BaseStream.Seek(inizio + lung, IO.SeekOrigin.Begin)
                End While
            End Using
            Return n
        End Function

        Private Function BigEndian(r As IO.BinaryReader) As Integer
            Dim b = r.ReadBytes(4)
            Array.Reverse(b)
            Return BitConverter.ToInt32(b, 0)
        End Function

        Private Function AggiungiShape(doc As CubeBaseDocument, layer As Short, tipo As EntityTypeEnum, flags As Short, v As co3d()) As Integer
            Dim d = doc.EntDisPianta.AddNewEntityOfType_AutoUID(tipo)
            d.Layer = layer
            d.Flags = flags
            d.SetVertexCount(v.Length, False)
            Array.Copy(v, 0, d.VertexCoords, 1, v.Length)
            Return 1
        End Function

        Public Function ImportaFileRasterGIS() As Boolean
            Dim f = ScegliFile("Immagini (*.tif;*.tiff;*.jpg;*.png;*.bmp;*.gif)|*.tif;*.tiff;*.jpg;*.png;*.bmp;*.gif")
            If f = "" Then Return False
            Try
                ImportaFileRasterGIS(f)
                Return True
            Catch ex As Exception
                MessageBox.Show(MsgLoaderImp.GetMsg(1597) & " " & ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' An image placed by its world file (image name with the extension's first and last letters and
        ''' "w", or .wld): pixel sizes from lines 1 and 4, the upper-left corner from lines 5 and 6 (the
        ''' origin goes down by the image height, as the plan's raster placement does). Without a world file
        ''' the image goes at 0,0 with 1-unit pixels.
        ''' </summary>
        Public Function ImportaFileRasterGIS(file As String) As RasterImage
            Dim doc = var_global.getActiveDocument()
            Dim bmp As Bitmap
            Using s As New IO.MemoryStream(IO.File.ReadAllBytes(file)), im = Image.FromStream(s)
                bmp = New Bitmap(im)
            End Using
            Dim ext = IO.Path.GetExtension(file)
            Dim w = {IO.Path.ChangeExtension(file, ext.Substring(0, 2) & ext.Substring(ext.Length - 1) & "w"), IO.Path.ChangeExtension(file, ".wld")}.FirstOrDefault(Function(x) IO.File.Exists(x))
            Dim v = {1.0, 0, 0, -1, 0, 0}
            If w IsNot Nothing Then
                Dim righe = IO.File.ReadAllLines(w).Where(Function(l) l.Trim() <> "").ToArray()
                For k = 0 To 5
                    NumeroTesto(righe(k), v(k))
                Next
            End If
            Dim ri = doc.EntRaster.AddNewEntRaster()
            ri.Bmp = bmp
            ri.FileRaster = file
            ri.Layer = doc.GetActiveLayerIndex()
            ri.FattScalaX = v(0)
            ri.FattScalaY = Math.Abs(v(3))
            ri.Origine = New co3d(v(4), v(5) - If(v(3) < 0, bmp.Height * ri.FattScalaY, 0), 0)
            ri.TraspColor = Color.White
            Return ri
        End Function

    End Module

End Namespace

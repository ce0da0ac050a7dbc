Imports System.IO
Imports System.Text
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ' Shapefile export (command 2029): the survey points as <file>_punti (points, with name,
    ' description, code and elevation) and the plan's entities as <file>_linee (polylines, with
    ' layer), each a .shp, .shx and .dbf.
    Public Class frmExpShape2
        Inherits Form

        Private ReadOnly TxtFile As New TextBox With {.Width = 300}
        Private ReadOnly OpPunti As New CheckBox With {.Checked = True}, OpLinee As New CheckBox With {.Checked = True}

        Public Sub New()
            Dim t = Tabella(Me, "Esporta shapefile")
            Riga(t, "File", TxtFile)
            Dim sfoglia As New Button With {.Text = "Sfoglia...", .AutoSize = True}
            t.Controls.Add(New Label)
            t.Controls.Add(sfoglia)
            Opzione(t, OpPunti, "Punti topografici")
            Opzione(t, OpLinee, "Entità CAD")
            OkAnnulla(Me, t)
            AddHandler sfoglia.Click, Sub()
                                          Using d As New SaveFileDialog With {.Filter = "Shapefile (*.shp)|*.shp"}
                                              If d.ShowDialog(Me) = DialogResult.OK Then TxtFile.Text = d.FileName
                                          End Using
                                      End Sub
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            If DialogResult <> DialogResult.OK Then Return
            ' An empty name simply keeps the form open.
            If TxtFile.Text.Trim() = "" Then
                e.Cancel = True
                Return
            End If
            ' Joins the full directory with the name stripped of its extension. A relative name is
            ' resolved against the current directory by GetFullPath. "rilievo.shp" becomes base
            ' "rilievo", and the suffix and extensions are added at each ScriviShape call.
            Dim base = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(TxtFile.Text.Trim())), Path.GetFileNameWithoutExtension(TxtFile.Text.Trim()))
            Try
                Dim doc = var_global.getActiveDocument()
                ' The two outputs are written one after the other. If the lines fail, point files
                ' already written stay on disk.
                If OpPunti.Checked Then
                    Dim geo As New List(Of Double()), val As New List(Of String())
                    Dim pt = doc.GetPuntiTopo()
                    For i = 1 To pt.GetCount()
                        Dim p = pt.PointByIndex(i)
                        If p.IsDeleted() Then Continue For
                        ' The geometry is plan x, y only; the elevation goes to the QUOTA text
                        ' field with three decimals and a dot.
                        geo.Add({p.Pos.x, p.Pos.y})
                        val.Add({p.Nome, p.Descrizione, p.Code, p.Pos.z.ToString("0.000", Globalization.CultureInfo.InvariantCulture)})
                    Next
                    ScriviShape(base & "_punti", 1, geo, {"NOME", "DESCR", "CODICE", "QUOTA"}, val)
                End If
                If OpLinee.Checked Then
                    Dim geo As New List(Of Double()), val As New List(Of String())
                    Dim layers = doc.GetLayers()
                    Dim ep = doc.GetEntDisPianta()
                    For i = 1 To ep.GetCount()
                        Dim ent = ep.EntDisPiantaByIndex(i)
                        If ent.IsDeleted() Then Continue For
                        Dim xy As New List(Of Double)
                        For k = 1 To ent.GetVertexCount()
                            ' Special vertices are left out of the exported coordinates.
                            If ent.IsSpecialVertex(k) Then Continue For
                            xy.Add(ent.VertexCoords(k).x) : xy.Add(ent.VertexCoords(k).y)
                        Next
                        ' A closed polygon with at least three vertices (six coordinates) gets its
                        ' first vertex repeated to close the ring. A square's 8 coordinates become
                        ' 10.
                        If ent.Tipo = EntityTypeEnum.Polilinea AndAlso ent.Flags = Disegno.TypePoly.POLYGON AndAlso xy.Count >= 6 Then xy.Add(xy(0)) : xy.Add(xy(1))
                        ' Entities with fewer than two vertices are dropped before either list is
                        ' added to, so geometry and attribute rows stay paired by position.
                        If xy.Count < 4 Then Continue For
                        geo.Add(xy.ToArray())
                        ' Layer is treated as a 1-based layer index; a value out of range gives an
                        ' empty LAYER.
                        val.Add({If(ent.Layer >= 1 AndAlso ent.Layer <= layers.GetCount(), layers.LayerByIndex(ent.Layer).Nome, "")})
                    Next
                    ScriviShape(base & "_linee", 3, geo, {"LAYER"}, val)
                End If
            Catch ex As Exception
                ' The message is shown and closing is cancelled, so the user can change the name
                ' and retry.
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True
            End Try
        End Sub

        ' Writes base.shp, .shx and .dbf: tipo 1 (points, each geometry x, y) or 3 (polylines of
        ' one part, each geometry x1, y1, x2, y2, ...), one text field of the dbf per name.
        Public Shared Sub ScriviShape(ByVal base As String, ByVal tipo As Integer, ByVal geometrie As List(Of Double()),
                                      ByVal campi() As String, ByVal valori As List(Of String()))
            ' Each item is one record's content without its 8-byte record header. It is written by
            ' BinaryWriter, so its numbers are little-endian.
            Dim contenuti As New List(Of Byte())
            ' The overall bounding box for the file headers, grown from each geometry's own box.
            Dim minX = Double.MaxValue, minY = Double.MaxValue, maxX = Double.MinValue, maxY = Double.MinValue
            For Each g In geometrie
                Using ms As New MemoryStream, w As New BinaryWriter(ms)
                    w.Write(tipo)
                    Dim bx = Double.MaxValue, by = Double.MaxValue, ax = Double.MinValue, ay = Double.MinValue
                    ' Reads coordinates in x, y pairs; a trailing odd value is ignored.
                    For k = 0 To g.Length - 2 Step 2
                        bx = Math.Min(bx, g(k)) : ax = Math.Max(ax, g(k)) : by = Math.Min(by, g(k + 1)) : ay = Math.Max(ay, g(k + 1))
                    Next
                    minX = Math.Min(minX, bx) : maxX = Math.Max(maxX, ax) : minY = Math.Min(minY, by) : maxY = Math.Max(maxY, ay)
                    If tipo = 1 Then
                        ' A point's content is 20 bytes: the 4-byte type plus two doubles.
                        w.Write(g(0)) : w.Write(g(1))
                    Else
                        ' A polyline's content is the type, its box, one part, the point count, a
                        ' parts array holding start index 0, then the points. For two vertices
                        ' that is 4 + 32 + 4 + 4 + 4 + 32 = 80 bytes.
                        w.Write(bx) : w.Write(by) : w.Write(ax) : w.Write(ay)
                        w.Write(1) : w.Write(g.Length \ 2) : w.Write(0)
                        For Each v In g
                            w.Write(v)
                        Next
                    End If
                    contenuti.Add(ms.ToArray())
                End Using
            Next
            ' With no geometries the box is zero instead of the MaxValue/MinValue starting values.
            If geometrie.Count = 0 Then minX = 0 : minY = 0 : maxX = 0 : maxY = 0

            ' The total .shp size in bytes is the 100-byte header plus an 8-byte header and
            ' content per record. Two points give 100 + 2 × (8 + 20) = 156 bytes, stored by
            ' Testata as 78 16-bit words.
            Dim lunghezzaShp = 100 + contenuti.Sum(Function(c) 8 + c.Length)
            Using shp As New BinaryWriter(File.Create(base & ".shp")), shx As New BinaryWriter(File.Create(base & ".shx"))
                Testata(shp, lunghezzaShp, tipo, minX, minY, maxX, maxY)
                ' The .shx holds the same header and then 8 bytes per record.
                Testata(shx, 100 + 8 * contenuti.Count, tipo, minX, minY, maxX, maxY)
                ' The byte offset of the current record in the .shp. The first record is at 100,
                ' written as 50 words.
                Dim posizione = 100
                For i = 0 To contenuti.Count - 1
                    ' Offsets and lengths are in 16-bit words and big-endian. The length counts
                    ' only the content, not the 8-byte header.
                    IntBE(shx, posizione \ 2) : IntBE(shx, contenuti(i).Length \ 2)
                    ' Record numbers start at 1.
                    IntBE(shp, i + 1) : IntBE(shp, contenuti(i).Length \ 2)
                    shp.Write(contenuti(i))
                    posizione += 8 + contenuti(i).Length
                Next
            End Using
            ScriviDbf(base & ".dbf", campi, valori)
        End Sub

        ''' <summary>
        ''' Reverses the BitConverter bytes so that, on a little-endian host, the value is written
        ''' big-endian as these header fields need.
        ''' </summary>
        Private Shared Sub IntBE(ByVal w As BinaryWriter, ByVal v As Integer)
            Dim b = BitConverter.GetBytes(v)
            Array.Reverse(b)
            w.Write(b)
        End Sub

        Private Shared Sub Testata(ByVal w As BinaryWriter, ByVal lunghezza As Integer, ByVal tipo As Integer, minX As Double, minY As Double, maxX As Double, maxY As Double)
            ' The header is 100 bytes. The file code and five zeros are big-endian, as is the
            ' length in words. Version 1000 and the type are little-endian. Then come the box and
            ' four zero doubles for the Z and M ranges: 28 + 8 + 64 = 100.
            IntBE(w, 9994)
            For i = 1 To 5
                IntBE(w, 0)
            Next
            IntBE(w, lunghezza \ 2)
            w.Write(1000) : w.Write(tipo)
            For Each v In {minX, minY, maxX, maxY, 0.0, 0.0, 0.0, 0.0}
                w.Write(v)
            Next
        End Sub

        ' dBASE III table of text fields, each as wide as its longest value (1 to 254).
        Private Shared Sub ScriviDbf(ByVal file As String, ByVal campi() As String, ByVal valori As List(Of String()))
            Dim enc = Encoding.Default
            ' Each field's width is the largest byte count of its values in the default encoding.
            ' A missing value counts as empty, the width is at least 1 (also with no rows), and it
            ' is capped at 254. Names "P1" and "P100" give width 4. Longer values are cut when
            ' copied below.
            Dim larghezze = campi.Select(Function(c, j) Math.Min(254, Math.Max(1, valori.Select(Function(v) enc.GetByteCount(If(v(j), ""))).DefaultIfEmpty(1).Max()))).ToArray()
            Using w As New BinaryWriter(IO.File.Create(file))
                Dim oggi = Date.Today
                ' Version byte 3, then the date as three bytes, the year being stored minus 1900.
                w.Write(CByte(3)) : w.Write(CByte(oggi.Year - 1900)) : w.Write(CByte(oggi.Month)) : w.Write(CByte(oggi.Day))
                ' The record count is a little-endian Int32, one per geometry, so .dbf rows match
                ' .shp records by order.
                w.Write(valori.Count)
                ' Header length is 32 bytes, plus 32 per field, plus the terminator byte. Four
                ' fields give 161.
                w.Write(CShort(32 + 32 * campi.Length + 1))
                ' Record length is one deletion-flag byte plus all the widths.
                w.Write(CShort(1 + larghezze.Sum()))
                ' Twenty reserved bytes complete the 32-byte header: 1 + 3 + 4 + 2 + 2 + 20.
                w.Write(New Byte(19) {})
                For j = 0 To campi.Length - 1
                    ' An 11-byte zero-padded name field. Names beyond 10 characters are cut, so
                    ' the descriptor is 11 + 1 + 4 + 1 + 1 + 14 = 32 bytes.
                    Dim nome(10) As Byte
                    Dim b = Encoding.ASCII.GetBytes(campi(j))
                    Array.Copy(b, nome, Math.Min(10, b.Length))
                    w.Write(nome) : w.Write(CByte(AscW("C"c))) : w.Write(New Byte(3) {})
                    w.Write(CByte(larghezze(j))) : w.Write(CByte(0)) : w.Write(New Byte(13) {})
                Next
                ' Ends the field descriptors.
                w.Write(CByte(&HD))
                For Each r In valori
                    ' A space flag marks the record as not deleted.
                    w.Write(CByte(AscW(" "c)))
                    For j = 0 To campi.Length - 1
                        ' Each cell is space-filled to its field width, then overwritten with as
                        ' many value bytes as fit.
                        Dim campo(larghezze(j) - 1) As Byte
                        For k = 0 To campo.Length - 1
                            campo(k) = 32
                        Next
                        Dim b = enc.GetBytes(If(r(j), ""))
                        Array.Copy(b, campo, Math.Min(b.Length, campo.Length))
                        w.Write(campo)
                    Next
                Next
                ' End-of-file marker.
                w.Write(CByte(&H1A))
            End Using
        End Sub

    End Class

End Namespace

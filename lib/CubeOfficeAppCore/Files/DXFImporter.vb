Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>
    ''' Reads an ASCII DXF into the active document: the LAYER table (colour, off, frozen, locked) and the
    ''' entities LINE, LWPOLYLINE, POLYLINE/VERTEX, CIRCLE, ARC, POINT, TEXT, MTEXT, 3DFACE, and INSERT of
    ''' blocks made of these. Angles become the program's azimuths (from north, clockwise, radians).
    ''' </summary>
    Public Class DXFImporter

        ''' <summary>
        ''' LoadDXF returns OK once every ENTITIES item has been handed to Aggiungi, and returns
        ''' ERROR when any exception escapes the read or the placement.
        ''' </summary>
        Public Enum ResultOfLoadDXF
            OK = 0
            [ERROR] = 1
            CANCELED = 2
        End Enum

        ''' <summary>
        ''' One DXF group: the integer code from the first line of a pair and the value from the
        ''' second line.
        ''' </summary>
        Private Class Gruppo
            Public Codice As Integer
            Public Valore As String
        End Class

        ''' <summary>One entity as read: its type name and group codes in file order.</summary>
        Private Class EntDxf
            Public Tipo As String
            ''' <summary>
            ''' This is a list rather than a map because DXF repeats codes: an LWPOLYLINE has one
            ''' 10/20 pair per vertex. S takes the first occurrence of a code and Tutti takes all of
            ''' them.
            ''' </summary>
            Public Codici As New List(Of Gruppo)
            ''' <summary>
            ''' Only POLYLINE fills this, with the VERTEX entities that follow it.
            ''' </summary>
            Public Vertici As New List(Of EntDxf)

            ''' <summary>
            ''' This is a linear search for the first group with code c. With no such group it
            ''' returns def, so S(8, "0") puts an entity that has no layer code on layer 0.
            ''' </summary>
            Public Function S(c As Integer, Optional def As String = "") As String
                For Each g In Codici
                    If g.Codice = c Then Return g.Valore
                Next
                Return def
            End Function

            Public Function D(c As Integer, Optional def As Double = 0) As Double
                ' Nothing is passed as the default so that a missing code can be told apart from
                ' an empty value. A missing code gives def: D(62, 256) yields 256 when there is no
                ' colour group.
                Dim v = S(c, Nothing)
                Return If(v Is Nothing, def, RecordTesto.LeggiNum(v.Trim()))
            End Function

            ''' <summary>
            ''' Returns every value of code c in file order. LWPOLYLINE pairs the k-th 10 with the
            ''' k-th 20 to make vertex k.
            ''' </summary>
            Public Function Tutti(c As Integer) As List(Of Double)
                Return Codici.Where(Function(g) g.Codice = c).Select(Function(g) RecordTesto.LeggiNum(g.Valore.Trim())).ToList()
            End Function
        End Class

        ''' <summary>Placement of a block reference: scale, rotation (radians, counter-clockwise), then move.</summary>
        Private Structure Trasf
            ''' <summary>
            ''' O is the insertion point, already in world coordinates, and B is the block base
            ''' point, which is subtracted first. A default Trasf has zero scale, so any identity
            ''' transform must set Sx and Sy to 1.
            ''' </summary>
            Public Ox, Oy, Oz, Sx, Sy, Rot, Bx, By As Double

            ''' <summary>
            ''' Example: B=(1,0), Sx=Sy=2, Rot=π/2, O=(10,0). The point (2,0) gives px=2 and py=0,
            ''' which maps to (10−0, 0+2) = (10,2). Z is only offset, never scaled or rotated.
            ''' </summary>
            Public Function Applica(x As Double, y As Double, z As Double) As co3d
                Dim px = (x - Bx) * Sx, py = (y - By) * Sy
                Return New co3d(Ox + px * Math.Cos(Rot) - py * Math.Sin(Rot), Oy + px * Math.Sin(Rot) + py * Math.Cos(Rot), Oz + z)
            End Function
        End Structure

        Private mDoc As CubeBaseDocument
        Private mScala As Single
        ''' <summary>
        ''' Maps a block name, matched regardless of case, to its entities. Element 0 is the BLOCK
        ''' header itself, whose 10/20 is the base point. A later BLOCK with the same name replaces
        ''' the earlier one.
        ''' </summary>
        Private ReadOnly mBlocchi As New Dictionary(Of String, List(Of EntDxf))(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Adds the DXF's layers and entities to the active document. Text heights are divided by scala, the plan scale: the
        ''' program keeps a text's height on paper. cartella is not needed by this reader.</summary>
        Public Function LoadDXF(file As String, scala As Single, cartella As String) As ResultOfLoadDXF
            Try
                mDoc = var_global.getActiveDocument()
                mScala = scala
                ' The work is done in two passes. The first pass sorts every entity by its current
                ' SECTION. The second pass places the ENTITIES only after all blocks are known, so
                ' an INSERT can use a block defined anywhere in the file.
                Dim gruppi = LeggiGruppi(file)
                Dim sezione = ""
                Dim i = 0
                Dim entita As New List(Of EntDxf)
                Dim bloccoCorrente As List(Of EntDxf) = Nothing
                While i < gruppi.Count
                    Dim g = gruppi(i)
                    ' The group after 0/SECTION is 2/name. Both are consumed so the name is not
                    ' taken as an entity.
                    If g.Codice = 0 AndAlso g.Valore = "SECTION" Then
                        sezione = gruppi(i + 1).Valore
                        i += 2
                        Continue While
                    End If
                    ' Groups outside entities, such as the 9/10/20 groups of HEADER variables, are
                    ' stepped over one at a time.
                    If g.Codice <> 0 Then i += 1 : Continue While
                    ' LeggiEntita moves i past the entity, and past a POLYLINE's vertices, so the
                    ' loop resumes at the next code 0. ENDSEC and EOF are read as entities too;
                    ' inside ENTITIES they land in entita, where Aggiungi ignores their types.
                    Dim e = LeggiEntita(gruppi, i)
                    Select Case sezione
                        Case "TABLES"
                            If e.Tipo = "LAYER" Then AggiungiLayer(e)
                        Case "BLOCKS"
                            ' The BLOCK header is stored as element 0 so that an INSERT can read
                            ' the base point from it.
                            If e.Tipo = "BLOCK" Then
                                bloccoCorrente = New List(Of EntDxf)
                                mBlocchi(e.S(2)) = bloccoCorrente
                                bloccoCorrente.Add(e)
                            ElseIf e.Tipo = "ENDBLK" Then
                                bloccoCorrente = Nothing
                            ElseIf bloccoCorrente IsNot Nothing Then
                                bloccoCorrente.Add(e)
                            End If
                        Case "ENTITIES"
                            entita.Add(e)
                    End Select
                End While
                Dim identita As New Trasf With {.Sx = 1, .Sy = 1}
                For Each e In entita
                    ' Top-level entities have no parent: a layer of 0 stays 0, and a BYBLOCK
                    ' colour becomes 0.
                    Aggiungi(e, identita, "", 0)
                Next
                Return ResultOfLoadDXF.OK
            Catch ex As Exception
                Return ResultOfLoadDXF.ERROR
            End Try
        End Function

        Private Shared Function LeggiGruppi(file As String) As List(Of Gruppo)
            Dim righe = IO.File.ReadAllLines(file, Text.Encoding.Default)
            Dim r As New List(Of Gruppo)
            For k = 0 To righe.Length - 2 Step 2
                ' Lines are taken in pairs. A trailing odd line is ignored, and Integer.Parse
                ' throws on a non-numeric code line, which LoadDXF turns into ERROR.
                r.Add(New Gruppo With {.Codice = Integer.Parse(righe(k).Trim()), .Valore = righe(k + 1).Trim(" "c, ControlChars.Tab)})
            Next
            Return r
        End Function

        ''' <summary>Reads the entity starting at gruppi(i) (code 0); POLYLINE takes its VERTEX entities up to SEQEND.</summary>
        Private Shared Function LeggiEntita(gruppi As List(Of Gruppo), ByRef i As Integer) As EntDxf
            Dim e As New EntDxf With {.Tipo = gruppi(i).Valore}
            i += 1
            ' Groups are collected up to the next code 0. On return, i points at that code 0 or
            ' past the end.
            While i < gruppi.Count AndAlso gruppi(i).Codice <> 0
                e.Codici.Add(gruppi(i))
                i += 1
            End While
            ' Each following entity is read in turn. The first one that is not a VERTEX, normally
            ' SEQEND, ends the loop and is consumed without being kept.
            If e.Tipo = "POLYLINE" Then
                While i < gruppi.Count
                    Dim v = LeggiEntita(gruppi, i)
                    If v.Tipo <> "VERTEX" Then Exit While
                    e.Vertici.Add(v)
                End While
            End If
            Return e
        End Function

        Private Sub AggiungiLayer(e As EntDxf)
            Dim idx = InOutData.LayerByName(e.S(2), True, False, mDoc)
            Dim l = mDoc.Layers.LayerByIndex(idx)
            ' A missing code 62 defaults to 7. A negative colour marks the layer as off, so the
            ' absolute value is the colour and the sign feeds visibility.
            Dim col = CInt(e.D(62, 7))
            l.Colore = Math.Abs(col)
            ' Bit 1 of code 70 (frozen) also hides the layer. For example, 62=−3 and 70=0 give
            ' colour 3 and a hidden layer.
            l.Visibile = col >= 0 AndAlso (CInt(e.D(70)) And 1) = 0
            ' Bit 4 of code 70 locks the layer.
            l.Bloccato = (CInt(e.D(70)) And 4) <> 0
        End Sub

        Private Shared Function Azimut(gradiDxf As Double) As Double
            ' DXF measures degrees counter-clockwise from east, and the azimuth is 90° minus that,
            ' in radians. So 0° → π/2, 90° → 0, and 180° → −π/2, which the wrap below turns into
            ' 3π/2.
            Dim a = Math.PI / 2 - gradiDxf * Math.PI / 180
            a = a Mod (2 * Math.PI)
            ' VB's Mod keeps the sign of its operand, so negative results are lifted into [0, 2π).
            If a < 0 Then a += 2 * Math.PI
            Return a
        End Function

        Private Function Nuova(tipo As EntityTypeEnum, e As EntDxf, layerPadre As String, colorePadre As Integer, n As Integer) As Disegno
            Dim nomeLayer = e.S(8, "0")
            ' Inside a block, layer 0 takes the layer handed down from the INSERT.
            If nomeLayer = "0" AndAlso layerPadre <> "" Then nomeLayer = layerPadre
            Dim d = mDoc.EntDisPianta.AddNewEntityOfType_AutoUID(tipo)
            d.Layer = InOutData.LayerByName(nomeLayer, True, False, mDoc)
            Dim col = CInt(e.D(62, 256))
            ' Code 256 (BYLAYER) becomes −1, code 0 (BYBLOCK) takes the parent's colour, and any
            ' other index is kept.
            d.Colore = If(col = 256, -1, If(col = 0, colorePadre, col))
            ' The count is set before the callers fill VertexCoords. The callers here fill indices
            ' 1 to n.
            d.SetVertexCount(n, False)
            Return d
        End Function

        Private Sub Aggiungi(e As EntDxf, t As Trasf, layerPadre As String, colorePadre As Integer)
            Select Case e.Tipo
                Case "LINE"
                    Dim d = Nuova(EntityTypeEnum.Linea, e, layerPadre, colorePadre, 2)
                    d.VertexCoords(1) = t.Applica(e.D(10), e.D(20), e.D(30))
                    d.VertexCoords(2) = t.Applica(e.D(11), e.D(21), e.D(31))
                Case "POINT"
                    Dim d = Nuova(EntityTypeEnum.Punto, e, layerPadre, colorePadre, 1)
                    d.VertexCoords(1) = t.Applica(e.D(10), e.D(20), e.D(30))
                Case "LWPOLYLINE"
                    ' The elevation in code 38 is shared by every vertex.
                    Dim xs = e.Tutti(10), ys = e.Tutti(20), z = e.D(38)
                    Dim d = Nuova(EntityTypeEnum.Polilinea, e, layerPadre, colorePadre, xs.Count)
                    For k = 0 To xs.Count - 1
                        d.VertexCoords(k + 1) = t.Applica(xs(k), ys(k), z)
                    Next
                    ' Of code 70, only bit 1 (closed) is kept as the entity's flags.
                    d.Flags = CShort(CInt(e.D(70)) And 1)
                Case "POLYLINE"
                    Dim d = Nuova(EntityTypeEnum.Polilinea, e, layerPadre, colorePadre, e.Vertici.Count)
                    For k = 0 To e.Vertici.Count - 1
                        Dim v = e.Vertici(k)
                        d.VertexCoords(k + 1) = t.Applica(v.D(10), v.D(20), v.D(30))
                    Next
                    d.Flags = CShort(CInt(e.D(70)) And 1)
                Case "CIRCLE", "ARC"
                    Dim d = Nuova(If(e.Tipo = "ARC", EntityTypeEnum.Arco, EntityTypeEnum.Cerchio), e, layerPadre, colorePadre, 2)
                    d.VertexCoords(1) = t.Applica(e.D(10), e.D(20), e.D(30))
                    ' The radius is scaled by |Sx| only, so a block scaled unevenly still yields a
                    ' circle.
                    Dim r = e.D(40) * Math.Abs(t.Sx)
                    If e.Tipo = "ARC" Then
                        ' DXF runs counter-clockwise from 50 to 51; as azimuths it runs clockwise from 51 to 50.
                        Dim rotGradi = t.Rot * 180 / Math.PI
                        ' Example: 50=350 and 51=10 give (10−350) Mod 360 = −340, which becomes
                        ' 20°. Equal angles give 0, which becomes a full 360° sweep.
                        Dim sweep = (e.D(51) - e.D(50)) Mod 360
                        If sweep <= 0 Then sweep += 360
                        ' The second vertex holds the radius, the start azimuth and the sweep in
                        ' radians. For example, 51=90 with no rotation starts at azimuth 0.
                        d.VertexCoords(2) = New co3d(r, Azimut(e.D(51) + rotGradi), sweep * Math.PI / 180)
                    Else
                        ' A circle needs only its radius.
                        d.VertexCoords(2) = New co3d(r, 0, 0)
                    End If
                Case "TEXT", "MTEXT"
                    Dim d = Nuova(EntityTypeEnum.Testo, e, layerPadre, colorePadre, 2)
                    d.VertexCoords(1) = t.Applica(e.D(10), e.D(20), e.D(30))
                    ' The height is divided by the plan scale: 2.5 at scala 1000 gives 0.0025. The
                    ' angle is stored as −(DXF angle + rotation) in radians, without going through
                    ' Azimut or being wrapped.
                    d.VertexCoords(2) = New co3d(e.D(40) * Math.Abs(t.Sy) / mScala, -(e.D(50) * Math.PI / 180 + t.Rot), 0)
                    ' The code-3 chunks of long text come first, in file order, followed by the
                    ' final code-1 part.
                    Dim testo = String.Concat(e.Codici.Where(Function(g) g.Codice = 3).Select(Function(g) g.Valore)) & e.S(1)
                    ' \P is the MTEXT paragraph break. Other MTEXT formatting codes stay in the
                    ' text.
                    If e.Tipo = "MTEXT" Then testo = testo.Replace("\P", vbCrLf)
                    d.Stri = testo
                Case "3DFACE", "SOLID"
                    ' Only the first three corners (10–12, 20–22, 30–32) are kept, and a fourth
                    ' corner is dropped.
                    Dim d = Nuova(EntityTypeEnum.FACCE3D, e, layerPadre, colorePadre, 3)
                    For k = 0 To 2
                        d.VertexCoords(k + 1) = t.Applica(e.D(10 + k), e.D(20 + k), e.D(30 + k))
                    Next
                Case "INSERT"
                    Dim b As List(Of EntDxf) = Nothing
                    ' An INSERT of an unknown block adds nothing.
                    If Not mBlocchi.TryGetValue(e.S(2), b) Then Return
                    Dim p = t.Applica(e.D(10), e.D(20), e.D(30))
                    ' The insertion point is placed through the parent transform. Scales multiply,
                    ' with 41/42 defaulting to 1, and rotations add. The block base point comes
                    ' from the BLOCK header.
                    Dim t2 As New Trasf With {.Ox = p.x, .Oy = p.y, .Oz = p.z, .Sx = e.D(41, 1) * t.Sx, .Sy = e.D(42, 1) * t.Sy,
                        .Rot = t.Rot + e.D(50) * Math.PI / 180, .Bx = b(0).D(10), .By = b(0).D(20)}
                    Dim lay = e.S(8, "0")
                    ' An INSERT with colour 256 passes −1 down to the block. Any other colour,
                    ' including 0, is passed as it is.
                    Dim col = CInt(e.D(62, 256))
                    ' The loop starts at 1 to skip the BLOCK header. Nested INSERTs recurse
                    ' through Aggiungi.
                    For k = 1 To b.Count - 1
                        Aggiungi(b(k), t2, If(lay = "0", layerPadre, lay), If(col = 256, -1, col))
                    Next
            End Select
        End Sub

    End Class

End Namespace

Imports System.Globalization
Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>
    ''' DXF export (command DXFOUT): the file and whether the survey points go too, then an ASCII DXF
    ''' (AC1009) of the plan: the layer table and the entities DXFImporter reads back.
    ''' </summary>
    Public Class frm_dxf
        Inherits Form

        ''' <summary>
        ''' Conferma trims this path and replaces its extension with ".dxf" before writing, so the
        ''' box may hold a name with any extension or none.
        ''' </summary>
        Private ReadOnly txtFile As New TextBox With {.Left = 10, .Top = 25, .Width = 380}
        Private ReadOnly chkPunti As New CheckBox With {.Left = 10, .Top = 55, .Width = 300, .Checked = True, .Text = "Punti topografici"}

        ''' <summary>
        ''' The controls are built in code. Annulla carries DialogResult.Cancel and is also the
        ''' CancelButton, so it and Esc close the dialog directly, while OK only runs Conferma,
        ''' which closes the dialog itself once the file is written.
        ''' </summary>
        Public Sub New(finestra As AppWindowIDs.ActiveWindowEnum)
            Text = "DXF"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False : MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(440, 120)
            Dim btnSfoglia As New Button With {.Left = 395, .Top = 24, .Width = 35, .Text = "..."}
            Dim btnOk As New Button With {.Left = 270, .Top = 85, .Width = 75, .Text = "OK"}
            Dim btnAnnulla As New Button With {.Left = 355, .Top = 85, .Width = 75, .Text = "Annulla", .DialogResult = DialogResult.Cancel}
            AddHandler btnSfoglia.Click, AddressOf Sfoglia
            AddHandler btnOk.Click, AddressOf Conferma
            Controls.AddRange(New Control() {New Label With {.Left = 10, .Top = 8, .AutoSize = True, .Text = "File"}, txtFile, btnSfoglia, chkPunti, btnOk, btnAnnulla})
            AcceptButton = btnOk
            CancelButton = btnAnnulla
        End Sub

        Private Sub Sfoglia(sender As Object, e As EventArgs)
            ' The save dialog opens on the name already typed, and the box changes only when the
            ' user confirms a file.
            Using d As New SaveFileDialog With {.Filter = "DXF (*.dxf)|*.dxf", .FileName = txtFile.Text}
                If d.ShowDialog(Me) = DialogResult.OK Then txtFile.Text = d.FileName
            End Using
        End Sub

        Private Sub Conferma(sender As Object, e As EventArgs)
            ' A blank path leaves the dialog open, with no message.
            If txtFile.Text.Trim() = "" Then Return
            Try
                ' ChangeExtension replaces any extension, so "pianta.txt" and "pianta" both become
                ' "pianta.dxf".
                ScriviDXF(IO.Path.ChangeExtension(txtFile.Text.Trim(), ".dxf"), chkPunti.Checked)
            Catch ex As Exception
                ' Any exception raised while writing is shown to the user, and the Return keeps
                ' the dialog open so another file can be chosen.
                MessageBox.Show(ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
            ' Setting DialogResult closes the modal dialog, which happens only after a successful
            ' write.
            DialogResult = DialogResult.OK
        End Sub

        ''' <summary>Writes the active document's plan; with punti, each survey point as a POINT and a TEXT with its name.</summary>
        Public Shared Sub ScriviDXF(file As String, punti As Boolean)
            ' The data is taken from whichever document is active when the call is made.
            Dim doc = var_global.getActiveDocument()
            ' The file is overwritten if it exists, and it is written in the system default
            ' encoding.
            Using w As New IO.StreamWriter(file, False, System.Text.Encoding.Default)
                ' Each call writes one DXF group as two lines: the code right-aligned in three
                ' characters (8 becomes "  8"), then the value. Doubles use the "R" format with
                ' the invariant culture, so they keep full precision and a dot as the decimal
                ' separator.
                Dim g = Sub(codice As Integer, v As Object)
                            w.WriteLine(codice.ToString().PadLeft(3))
                            w.WriteLine(If(TypeOf v Is Double, CDbl(v).ToString("R", CultureInfo.InvariantCulture), Convert.ToString(v, CultureInfo.InvariantCulture)))
                        End Sub
                ' This turns a layer index into the name written under code 8, falling back to
                ' layer "0" when the index has no layer or the layer is deleted.
                Dim nomeLayer = Function(i As Integer) As String
                                    Dim l = doc.Layers.LayerByIndexNoThrow(i)
                                    Return If(l Is Nothing OrElse l.IsDeleted(), "0", l.Nome)
                                End Function
                ' A point is written under three codes spaced by 10: base 10 gives 10/20/30, and
                ' base 11 gives 11/21/31 for a line's second end.
                Dim xyz = Sub(base As Integer, p As co3d)
                              g(base, p.x) : g(base + 10, p.y) : g(base + 20, p.z)
                          End Sub
                ' This writes an entity's header. Passing -1 for the colour leaves out group 62,
                ' so the entity takes the DXF default colour.
                Dim testa = Sub(tipo As String, layer As Integer, colore As Integer)
                                g(0, tipo) : g(8, nomeLayer(layer))
                                If colore >= 0 Then g(62, colore)
                            End Sub
                g(0, "SECTION") : g(2, "HEADER") : g(9, "$ACADVER") : g(1, "AC1009") : g(0, "ENDSEC")
                ' Group 70 of the layer table carries doc.Layers.GetCount, while the loop below
                ' writes only the layers that are not deleted.
                g(0, "SECTION") : g(2, "TABLES") : g(0, "TABLE") : g(2, "LAYER") : g(70, doc.Layers.GetCount)
                For Each l In doc.Layers.Items.Where(Function(x) Not x.IsDeleted())
                    ' Flag 4 marks a locked layer. A negative colour marks a layer that is off,
                    ' and Math.Max keeps at least 1 so the sign is not lost on colour 0: a visible
                    ' layer with colour 0 gives 1, and a hidden layer with colour 5 gives -5.
                    g(0, "LAYER") : g(2, l.Nome) : g(70, If(l.Bloccato, 4, 0)) : g(62, If(l.Visibile, 1, -1) * Math.Max(1, l.Colore)) : g(6, "CONTINUOUS")
                Next
                g(0, "ENDTAB") : g(0, "ENDSEC")
                g(0, "SECTION") : g(2, "ENTITIES")
                For Each d In doc.EntDisPianta.Items.Where(Function(x) Not x.IsDeleted())
                    ' Vertex arrays are read from index 1.
                    Dim v = d.VertexCoords
                    Select Case CType(d.Tipo, EntityTypeEnum)
                        Case EntityTypeEnum.Linea
                            testa("LINE", d.Layer, d.Colore) : xyz(10, v(1)) : xyz(11, v(2))
                        Case EntityTypeEnum.Punto
                            testa("POINT", d.Layer, d.Colore) : xyz(10, v(1))
                        Case EntityTypeEnum.Polilinea
                            ' Group 66 = 1 says vertices follow. Flag 8 marks a 3D polyline, and 9
                            ' marks a closed one, which is used when the entity's Flags is 1.
                            testa("POLYLINE", d.Layer, d.Colore) : g(66, 1) : g(70, If(d.Flags = 1, 9, 8))
                            For i = 1 To d.Num
                                ' Vertex flag 32 marks a 3D polyline vertex. Vertices carry no
                                ' colour of their own.
                                testa("VERTEX", d.Layer, -1) : xyz(10, v(i)) : g(70, 32)
                            Next
                            ' SEQEND ends the polyline's vertex list.
                            testa("SEQEND", d.Layer, -1)
                        Case EntityTypeEnum.Cerchio
                            testa("CIRCLE", d.Layer, d.Colore) : xyz(10, v(1)) : g(40, v(2).x)
                        Case EntityTypeEnum.Arco
                            ' The arc runs clockwise from azimuth v(2).y for v(2).z: counter-clockwise in DXF degrees.
                            Dim fine = (90 - v(2).y * 180 / Math.PI) Mod 360
                            ' Worked example: an azimuth v(2).y of 0 (north) gives fine = 90, and
                            ' a sweep v(2).z of π/2 gives a start angle of 0. The DXF arc then
                            ' runs counter-clockwise from 0° (east) to 90° (north), which covers
                            ' the same stretch as the clockwise arc from north to east.
                            testa("ARC", d.Layer, d.Colore) : xyz(10, v(1)) : g(40, v(2).x) : g(50, fine - v(2).z * 180 / Math.PI) : g(51, fine)
                        Case EntityTypeEnum.Testo
                            ' The text height is scaled by CharFact, and the clockwise rotation is
                            ' negated into DXF degrees. Line breaks become spaces because a TEXT
                            ' entity holds a single line.
                            testa("TEXT", d.Layer, d.Colore) : xyz(10, v(1)) : g(40, v(2).x * var_global.CharFact) : g(50, -v(2).y * 180 / Math.PI) : g(1, d.Stri.Replace(vbCrLf, " "))
                        Case EntityTypeEnum.FACCE3D
                            testa("3DFACE", d.Layer, d.Colore)
                            For i = 0 To 3
                                ' The four corners go under codes 10 to 13. A face with Num = 3
                                ' repeats its third vertex as the fourth: for i = 3 the index is
                                ' Min(4, 3) = 3.
                                xyz(10 + i, v(Math.Min(i + 1, d.Num)))
                            Next
                    End Select
                Next
                If punti Then
                    ' Each point that is not deleted gives a POINT and a TEXT holding its name,
                    ' both at its position on its own layer and with no colour.
                    For Each p In doc.PuntiTopo.Items.Where(Function(x) Not x.IsDeleted())
                        testa("POINT", p.Layer, -1) : xyz(10, p.Pos)
                        ' A positive HFont gives the label height: for example, 2000 gives 2 ×
                        ' CharFact. Otherwise the height is 1.0.
                        testa("TEXT", p.Layer, -1) : xyz(10, p.Pos) : g(40, If(p.HFont > 0, p.HFont / 1000 * var_global.CharFact, 1.0)) : g(1, p.Nome)
                    Next
                End If
                ' This closes the ENTITIES section, and EOF ends the file.
                g(0, "ENDSEC") : g(0, "EOF")
            End Using
        End Sub

    End Class

End Namespace

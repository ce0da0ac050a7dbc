Imports System.Globalization
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ' DXF export (command 1087): the plan's entities and, by choice, the survey points with their
    ' names, written as an AutoCAD R12 text DXF with the drawing's layers.
    Public Class frm_dxf
        Inherits Form

        Private ReadOnly TxtFile As New TextBox With {.Width = 300}
        Private ReadOnly OpPunti As New CheckBox With {.Checked = True}

        Public Sub New(ByVal finestra As AppWindowIDs.ActiveWindowEnum)
            Dim t = Tabella(Me, "Esporta DXF")
            Riga(t, "File", TxtFile)
            Dim sfoglia As New Button With {.Text = "Sfoglia...", .AutoSize = True}
            t.Controls.Add(New Label)
            t.Controls.Add(sfoglia)
            Opzione(t, OpPunti, "Punti topografici con i nomi")
            OkAnnulla(Me, t)
            AddHandler sfoglia.Click, Sub()
                                          Using d As New SaveFileDialog With {.Filter = "DXF (*.dxf)|*.dxf"}
                                              If d.ShowDialog(Me) = DialogResult.OK Then TxtFile.Text = d.FileName
                                          End Using
                                      End Sub
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            If DialogResult <> DialogResult.OK Then Return
            If TxtFile.Text.Trim() = "" Then
                e.Cancel = True
                Return
            End If
            Try
                Using w As New IO.StreamWriter(IO.Path.ChangeExtension(TxtFile.Text.Trim(), ".dxf"), False, System.Text.Encoding.Default)
                    ScriviDXF(w, OpPunti.Checked)
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True
            End Try
        End Sub

        Private Shared Sub Gruppo(ByVal w As IO.TextWriter, ByVal codice As Integer, ByVal valore As Object)
            w.WriteLine(codice.ToString().PadLeft(3))
            w.WriteLine(If(TypeOf valore Is Double, CDbl(valore).ToString("0.0#########", CultureInfo.InvariantCulture), Convert.ToString(valore, CultureInfo.InvariantCulture)))
        End Sub

        Private Shared Sub Punto(ByVal w As IO.TextWriter, ByVal p As co3d, Optional ByVal base As Integer = 10)
            Gruppo(w, base, p.x) : Gruppo(w, base + 10, p.y) : Gruppo(w, base + 20, p.z)
        End Sub

        Private Shared Sub Testata(ByVal w As IO.TextWriter, ByVal tipo As String, ByVal layer As String, ByVal colore As Integer)
            Gruppo(w, 0, tipo)
            Gruppo(w, 8, layer)
            If colore >= 0 Then Gruppo(w, 62, colore)
        End Sub

        Private Shared Sub ScriviDXF(ByVal w As IO.TextWriter, ByVal conPunti As Boolean)
            Dim doc = var_global.getActiveDocument()
            Dim layers = doc.GetLayers()
            Dim nomeLayer = Function(i As Integer) As String
                                If i < 1 OrElse i > layers.GetCount() Then Return "0"
                                Return layers.LayerByIndex(i).Nome
                            End Function
            Dim fc As Double = CDbl(var_global.CharFact)

            Gruppo(w, 0, "SECTION") : Gruppo(w, 2, "TABLES")
            Gruppo(w, 0, "TABLE") : Gruppo(w, 2, "LAYER") : Gruppo(w, 70, layers.GetCount())
            For i = 1 To layers.GetCount()
                Dim l = layers.LayerByIndex(i)
                If l.IsDeleted() Then Continue For
                Gruppo(w, 0, "LAYER") : Gruppo(w, 2, l.Nome) : Gruppo(w, 70, 0)
                Gruppo(w, 62, If(l.Visibile, 1, -1) * Math.Max(1, l.Colore))
                Gruppo(w, 6, "CONTINUOUS")
            Next
            Gruppo(w, 0, "ENDTAB") : Gruppo(w, 0, "ENDSEC")

            Gruppo(w, 0, "SECTION") : Gruppo(w, 2, "ENTITIES")
            Dim ep = doc.GetEntDisPianta()
            For i = 1 To ep.GetCount()
                Dim ent = ep.EntDisPiantaByIndex(i)
                If ent.IsDeleted() Then Continue For
                Dim lay = nomeLayer(ent.Layer)
                Dim v = ent.VertexCoords
                Select Case CType(ent.Tipo, EntityTypeEnum)
                    Case EntityTypeEnum.Linea
                        Testata(w, "LINE", lay, ent.Colore) : Punto(w, v(1)) : Punto(w, v(2), 11)
                    Case EntityTypeEnum.Cerchio
                        Testata(w, "CIRCLE", lay, ent.Colore) : Punto(w, v(1)) : Gruppo(w, 40, v(2).x)
                    Case EntityTypeEnum.Arco
                        ' Start and sweep are clockwise on the plan; DXF angles run counterclockwise.
                        Testata(w, "ARC", lay, ent.Colore) : Punto(w, v(1)) : Gruppo(w, 40, v(2).x)
                        Gruppo(w, 50, -(v(2).y + v(2).z) * 180 / Math.PI) : Gruppo(w, 51, -v(2).y * 180 / Math.PI)
                    Case EntityTypeEnum.Punto
                        Testata(w, "POINT", lay, ent.Colore) : Punto(w, v(1))
                    Case EntityTypeEnum.Testo
                        Testata(w, "TEXT", lay, ent.Colore) : Punto(w, v(1))
                        Gruppo(w, 40, v(2).x * fc) : Gruppo(w, 1, ent.Stri) : Gruppo(w, 50, -v(2).y * 180 / Math.PI)
                    Case EntityTypeEnum.FACCE3D
                        Testata(w, "3DFACE", lay, ent.Colore)
                        For k = 0 To 3
                            Punto(w, v(Math.Min(k + 1, v.Length - 1)), 10 + k)
                        Next
                    Case Else
                        If ent.GetVertexCount() < 2 Then Continue For
                        Testata(w, "POLYLINE", lay, ent.Colore) : Gruppo(w, 66, 1) : Gruppo(w, 70, If(ent.Tipo = EntityTypeEnum.Polilinea AndAlso ent.Flags = Disegno.TypePoly.POLYGON, 9, 8))
                        For k = 1 To ent.GetVertexCount()
                            If ent.IsSpecialVertex(k) Then Continue For
                            Gruppo(w, 0, "VERTEX") : Gruppo(w, 8, lay) : Punto(w, v(k)) : Gruppo(w, 70, 32)
                        Next
                        Gruppo(w, 0, "SEQEND") : Gruppo(w, 8, lay)
                End Select
            Next
            If conPunti Then
                Dim pt = doc.GetPuntiTopo()
                For i = 1 To pt.GetCount()
                    Dim p = pt.PointByIndex(i)
                    If p.IsDeleted() Then Continue For
                    Dim lay = nomeLayer(p.Layer)
                    Testata(w, "POINT", lay, -1) : Punto(w, p.Pos)
                    Testata(w, "TEXT", lay, -1)
                    Punto(w, New co3d(p.Pos.x + p.OffsetX / 1000 * fc, p.Pos.y + p.OffsetY / 1000 * fc, p.Pos.z))
                    Gruppo(w, 40, Math.Max(p.HFont, 1) / 1000 * fc) : Gruppo(w, 1, p.Nome)
                Next
            End If
            Gruppo(w, 0, "ENDSEC") : Gruppo(w, 0, "EOF")
        End Sub

    End Class

End Namespace

Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ' Roto-translation of the job from pairs of points: the old coordinates (the drawing's points
    ' or a file) and the new ones (typed in the table or read from a file, matched by name).
    Public Class Frm_RotoTraslazione
        Inherits Dialogo

        ''' <summary>
        ''' One grid row: Nome and Coordinate hold the current position in meters, CoordinateNew is
        ''' filled by Conferma with the transformed one.
        ''' </summary>
        Public Structure LetturaRotoType
            Public Nome As String
            Public Coordinate As co3d
            Public CoordinateNew As co3d
        End Structure

        ' The transformation in the affine/projective form also used for rasters:
        ' X = (v0 x + v1 y + v2) / D, Y = (v3 x + v4 y + v5) / D, D = v6 x + v7 y + 1; Z = z + Dz.
        ' TipoRoto: 1 rotation and translation in plan, 2 the same with the heights moved too,
        ' 3 affine, 4 projective.
        Public Structure RotoParamsType
            Public TipoRoto As Short
            Public ValR() As Double
            Public Dz As Double

            ''' <summary>
            ''' For types 1-3 ValR(6) and ValR(7) stay 0, so d is 1 and the formula is plain affine;
            ''' Z changes only when aggiustaquote is set, by the same Dz for every point.
            ''' </summary>
            Public Function rototraslaPunto(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal aggiustaquote As Boolean) As co3d
                Dim d As Double = ValR(6) * x + ValR(7) * y + 1.0
                Return New co3d((ValR(0) * x + ValR(1) * y + ValR(2)) / d, (ValR(3) * x + ValR(4) * y + ValR(5)) / d, If(aggiustaquote, z + Dz, z))
            End Function

            ' Least squares fit of the old points on the new ones. Nothing when there are too few
            ' pairs (1 for types 1-2, 3 for affine, 4 for projective) or they are degenerate.
            Public Shared Function Calcola(ByVal tipo As Short, ByVal vecchi As IList(Of co3d), ByVal nuovi As IList(Of co3d), Optional ByVal pesi As IList(Of Double) = Nothing) As RotoParamsType?
                Dim n As Integer = vecchi.Count
                ' Each pair gives two equations: affine has 6 unknowns and needs 3 pairs,
                ' projective 8 and needs 4; the rigid fit works with one pair, giving a pure
                ' translation since a and b are both 0 and Atan2(0, 0) is 0.
                Dim minimo As Integer = If(tipo = 3, 3, If(tipo = 4, 4, 1))
                If n < minimo Then Return Nothing
                Dim p As New RotoParamsType With {.TipoRoto = tipo, .ValR = New Double(7) {}}
                ' Without pesi every weight is 1; a total weight of zero or less gives Nothing.
                Dim w(n - 1) As Double
                Dim sw As Double
                For i = 0 To n - 1
                    w(i) = If(pesi Is Nothing, 1.0, pesi(i))
                    sw += w(i)
                Next
                If sw <= 0 Then Return Nothing
                ' Dz is the weighted mean height difference, computed for every type; a pair whose
                ' new Z equals its old Z adds a zero difference yet still counts in the weight
                ' total.
                For i = 0 To n - 1
                    p.Dz += w(i) * (nuovi(i).z - vecchi(i).z) / sw
                Next
                Select Case tipo
                    Case 3, 4
                        Dim righe As New List(Of Double())
                        Dim termini As New List(Of Double)
                        Dim wr As New List(Of Double)
                        For i = 0 To n - 1
                            Dim x = vecchi(i).x, y = vecchi(i).y, X1 = nuovi(i).x, Y1 = nuovi(i).y
                            If tipo = 3 Then
                                righe.Add({x, y, 1, 0, 0, 0})
                                righe.Add({0, 0, 0, x, y, 1})
                            Else
                                ' The projective rows come from X1·(v6 x + v7 y + 1) = v0 x + v1 y
                                ' + v2 rewritten as linear in the unknowns, hence the -x·X1 and
                                ' -y·X1 terms; the Y1 row follows the same pattern.
                                righe.Add({x, y, 1, 0, 0, 0, -x * X1, -y * X1})
                                righe.Add({0, 0, 0, x, y, 1, -x * Y1, -y * Y1})
                            End If
                            termini.Add(X1)
                            termini.Add(Y1)
                            wr.Add(w(i))
                            wr.Add(w(i))
                        Next
                        Dim s = MinimiQuadrati(righe, termini, wr)
                        If s Is Nothing Then Return Nothing
                        ' Affine fills ValR(0) to ValR(5) only, leaving ValR(6) and ValR(7) at 0
                        ' so the denominator stays 1.
                        Array.Copy(s, p.ValR, s.Length)
                    Case Else
                        ' Rigid fit for types 1, 2 and any other value: both sets are reduced to
                        ' weighted centroids, a and b collect the cosine and sine parts, and t is
                        ' the angle of best agreement, with no scale. Example: old (0,0),(1,0),
                        ' new (5,5),(5,6) give a = 0, b = 0.5, t = 90°, ValR(2) = 5, ValR(5) = 5,
                        ' and (1,0) maps to (5,6).
                        Dim xm, ym, Xm1, Ym1 As Double
                        For i = 0 To n - 1
                            xm += w(i) * vecchi(i).x / sw : ym += w(i) * vecchi(i).y / sw
                            Xm1 += w(i) * nuovi(i).x / sw : Ym1 += w(i) * nuovi(i).y / sw
                        Next
                        Dim a, b As Double
                        For i = 0 To n - 1
                            Dim dx = vecchi(i).x - xm, dy = vecchi(i).y - ym, dX1 = nuovi(i).x - Xm1, dY1 = nuovi(i).y - Ym1
                            a += w(i) * (dx * dX1 + dy * dY1)
                            b += w(i) * (dx * dY1 - dy * dX1)
                        Next
                        Dim t As Double = Math.Atan2(b, a)
                        p.ValR(0) = Math.Cos(t) : p.ValR(1) = -Math.Sin(t)
                        p.ValR(3) = Math.Sin(t) : p.ValR(4) = Math.Cos(t)
                        ' The translation carries the rotated old centroid onto the new centroid.
                        p.ValR(2) = Xm1 - p.ValR(0) * xm - p.ValR(1) * ym
                        p.ValR(5) = Ym1 - p.ValR(3) * xm - p.ValR(4) * ym
                End Select
                Return p
            End Function

            ' Normal equations, solved by LibrettoMisure.VarGlobal; Nothing if singular.
            Private Shared Function MinimiQuadrati(ByVal righe As List(Of Double()), ByVal termini As List(Of Double), ByVal w As List(Of Double)) As Double()
                ' m is the number of unknowns (6 or 8); Calcola calls this only with at least 3
                ' pairs, so righe(0) exists. N accumulates AᵀWA and T accumulates AᵀWb.
                Dim m As Integer = righe(0).Length
                Dim N(m - 1, m - 1) As Double, T(m - 1) As Double
                For k = 0 To righe.Count - 1
                    For i = 0 To m - 1
                        For j = 0 To m - 1
                            N(i, j) += w(k) * righe(k)(i) * righe(k)(j)
                        Next
                        T(i) += w(k) * righe(k)(i) * termini(k)
                    Next
                Next
                ' The system goes to LibrettoMisure.VarGlobal through the shared Uda and Udl,
                ' overwriting what they held; T is returned after CalcoloMatrice, so the solution
                ' must be left in that same array.
                LibrettoMisure.VarGlobal.Uda = N
                LibrettoMisure.VarGlobal.Udl = T
                If Not LibrettoMisure.VarGlobal.CalcoloMatrice(m) Then Return Nothing
                ' A solution with NaN or infinite terms is refused like a singular one.
                If T.Any(Function(v) Double.IsNaN(v) OrElse Double.IsInfinity(v)) Then Return Nothing
                Return T
            End Function
        End Structure

        ''' <summary>
        ''' Columns are read by index: 0 the tick, 1 the name, 2-4 current X Y Z, 5-7 new X Y Z, all
        ''' in display units.
        ''' </summary>
        Public DataGridViewPunti As DataGridView = Griglia(560, 260, "[x]", MsgLoaderImp.GetMsg(1062), "X", "Y", "Z", "X nuova", "Y nuova", "Z nuova")
        ''' <summary>
        ''' Before showing the dialog the caller fills LetturaRoto and CtRoto with the drawing's
        ''' points, which OrigineDaDisegno and Conferma index by grid row; after OK both are
        ''' replaced by every grid row with its transformed coordinates.
        ''' </summary>
        Public LetturaRoto() As LetturaRotoType
        Public CtRoto As Integer
        Public noClick As Boolean
        Public sourceSurvey As CubeDoc.CubeSurvey
        Public CartellaLavoroAttuale As String = ""
        Public TipoIn As String = ""
        Public rotoParams As RotoParamsType
        Public RototraslaElementiCAD As Boolean
        Public RototraslaPunti As Boolean
        Public Aggiustaquote As Boolean
        Public RpostNome As String = ""

        Public cmb_listaRoto As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 250}
        Public rdb_o_tuttiTopo As New RadioButton With {.Text = "Punti del disegno", .AutoSize = True}
        Public rdb_o_file As New RadioButton With {.Text = "Da file...", .AutoSize = True}
        Public rdb_d_file As New RadioButton With {.Text = "Da file...", .AutoSize = True}
        Private rdb_d_tabella As New RadioButton With {.Text = "Digitate nella tabella", .AutoSize = True}
        Private cmbLibretto As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 250}
        Private chkQuote As New CheckBox With {.Text = "Adegua le quote", .AutoSize = True}
        Private rdbDisegno As New RadioButton With {.Text = "Rototrasla punti e disegno", .AutoSize = True, .Checked = True}
        Private rdbNuovi As New RadioButton With {.Text = "Crea nuovi punti, nome seguito da:", .AutoSize = True}
        Private txtSuffisso As New TextBox With {.Text = "_r"}
        Private mSurveys As New List(Of CubeDoc.CubeSurvey)
        Private mDaFile As Boolean

        Public Sub New(ByVal is_3d As Boolean)
            Text = MsgLoaderImp.GetMsg(If(is_3d, 70001, 70000))
            BtnOK.Text = MsgLoaderImp.GetMsg(70034)
            ' The list order gives TipoRoto = index + 1: 1 and 2 for the two roto-translations, 3
            ' affine, 4 projective; is_3d preselects type 2.
            cmb_listaRoto.Items.AddRange({MsgLoaderImp.GetMsg(70000), MsgLoaderImp.GetMsg(70001), "Affine", "Proiettiva"})
            cmb_listaRoto.SelectedIndex = If(is_3d, 1, 0)
            Riga("Trasformazione", cmb_listaRoto)
            Riga("Libretto", cmbLibretto)
            Dim origine As New FlowLayoutPanel With {.AutoSize = True}
            origine.Controls.AddRange({rdb_o_tuttiTopo, rdb_o_file})
            Riga("Coordinate attuali", origine)
            Dim dest As New FlowLayoutPanel With {.AutoSize = True}
            dest.Controls.AddRange({rdb_d_tabella, rdb_d_file})
            Riga("Nuove coordinate", dest)
            RigaIntera(DataGridViewPunti)
            RigaIntera(chkQuote)
            Dim esito As New FlowLayoutPanel With {.AutoSize = True}
            esito.Controls.AddRange({rdbDisegno, rdbNuovi, txtSuffisso})
            RigaIntera(esito)
            AddHandler rdb_o_file.Click, AddressOf OrigineDaFile
            AddHandler rdb_d_file.Click, AddressOf DestinazioneDaFile
            AddHandler rdb_o_tuttiTopo.Click, AddressOf OrigineDaDisegno
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            noClick = False
            ' "(tutti)" takes index 0, so fieldbook survey k sits at combo index k and at
            ' mSurveys(k - 1); Conferma applies the same shift.
            cmbLibretto.Items.Add("(tutti)")
            Dim fb = var_global.getActiveDocument().GetFieldbook()
            For i = 1 To fb.GetSurveyCount()
                mSurveys.Add(fb.SurveyByIndex(i))
                cmbLibretto.Items.Add(fb.SurveyByIndex(i).Titolo)
            Next
            cmbLibretto.SelectedIndex = 0
            MyBase.OnLoad(e)
        End Sub

        Private Function ScegliFile() As String
            Using d As New OpenFileDialog With {.InitialDirectory = CartellaLavoroAttuale, .Filter = "Punti (nome x y z)|*.txt;*.csv;*.pts|*.*|*.*"}
                If d.ShowDialog(Me) <> DialogResult.OK Then Return ""
                ' The chosen folder is kept for the next file dialog; a cancel returns "" and both
                ' callers stop.
                CartellaLavoroAttuale = IO.Path.GetDirectoryName(d.FileName)
                Return d.FileName
            End Using
        End Function

        ''' <summary>
        ''' Rebuilding rows from LetturaRoto keeps each grid row index equal to its LetturaRoto
        ''' index, which Conferma needs when mDaFile is False.
        ''' </summary>
        Private Sub OrigineDaDisegno(sender As Object, e As EventArgs)
            mDaFile = False
            DataGridViewPunti.Rows.Clear()
            For i = 0 To CtRoto - 1
                AggiungiRiga(LetturaRoto(i).Nome, LetturaRoto(i).Coordinate)
            Next
        End Sub

        Private Sub OrigineDaFile(sender As Object, e As EventArgs)
            Dim f = ScegliFile()
            If f = "" Then Return
            Dim punti = LeggiFilePunti(f)
            ' From here on Conferma takes the current coordinates from grid cells 2-4 instead of
            ' LetturaRoto.
            mDaFile = True
            DataGridViewPunti.Rows.Clear()
            For Each p In punti
                AggiungiRiga(p.Key, p.Value)
            Next
        End Sub

        Private Sub DestinazioneDaFile(sender As Object, e As EventArgs)
            Dim f = ScegliFile()
            If f = "" Then Return
            Dim punti = LeggiFilePunti(f)
            For Each r As DataGridViewRow In DataGridViewPunti.Rows
                For Each p In punti
                    ' Names match case-insensitively; each matched row is ticked and gets the file
                    ' values, treated as meters and shown in display units; unmatched rows keep
                    ' what they had, and a name repeated in the file ends with its last line.
                    If String.Equals(p.Key, CStr(r.Cells(1).Value), StringComparison.OrdinalIgnoreCase) Then
                        r.Cells(0).Value = True
                        r.Cells(5).Value = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(p.Value.x, "0.0000", 0)
                        r.Cells(6).Value = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(p.Value.y, "0.0000", 0)
                        r.Cells(7).Value = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(p.Value.z, "0.0000", 0)
                    End If
                Next
            Next
        End Sub

        Private Sub AggiungiRiga(nome As String, c As co3d)
            DataGridViewPunti.Rows.Add(False, nome, AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(c.x, "0.0000", 0), AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(c.y, "0.0000", 0), AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(c.z, "0.0000", 0))
        End Sub

        ' Lines "name x y z" (blanks, tabs, commas or semicolons between, dot as decimal sign).
        Friend Shared Function LeggiFilePunti(ByVal file As String) As List(Of KeyValuePair(Of String, co3d))
            Dim l As New List(Of KeyValuePair(Of String, co3d))
            For Each linea In IO.File.ReadAllLines(file, System.Text.Encoding.Default)
                ' Comma is a separator, so decimals need a dot; lines with fewer than 3 fields or
                ' a non-numeric x or y, such as headers, are skipped, and a missing z becomes 0.
                Dim c = linea.Split(New Char() {" "c, ControlChars.Tab, ","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
                If c.Length >= 3 AndAlso NumeroValido(c(1)) AndAlso NumeroValido(c(2)) Then
                    l.Add(New KeyValuePair(Of String, co3d)(c(0), New co3d(Numero(c(1)), Numero(c(2)), If(c.Length > 3, Numero(c(3)), 0))))
                End If
            Next
            Return l
        End Function

        ''' <summary>
        ''' Grid values are in display units; dividing by UniMisDist gives meters, e.g. 250 with a
        ''' factor of 100 gives 2.5.
        ''' </summary>
        Private Function Metri(v As Object) As Double
            Return Numero(v) / AppShared.ModUniMeasure.UniMisDist
        End Function

        Protected Overrides Function Conferma() As Boolean
            Dim vecchi As New List(Of co3d), nuovi As New List(Of co3d)
            Dim tutti As New List(Of LetturaRotoType)
            For Each r As DataGridViewRow In DataGridViewPunti.Rows
                ' Every row enters tutti; only ticked rows with numeric new X and Y become control
                ' pairs, and a missing new Z takes the old z.
                Dim v As co3d = If(mDaFile, New co3d(Metri(r.Cells(2).Value), Metri(r.Cells(3).Value), Metri(r.Cells(4).Value)), LetturaRoto(r.Index).Coordinate)
                tutti.Add(New LetturaRotoType With {.Nome = CStr(r.Cells(1).Value), .Coordinate = v})
                If CBool(If(r.Cells(0).Value, False)) AndAlso NumeroValido(r.Cells(5).Value) AndAlso NumeroValido(r.Cells(6).Value) Then
                    vecchi.Add(v)
                    nuovi.Add(New co3d(Metri(r.Cells(5).Value), Metri(r.Cells(6).Value), If(NumeroValido(r.Cells(7).Value), Metri(r.Cells(7).Value), v.z)))
                End If
            Next
            Dim tipo As Short = CShort(cmb_listaRoto.SelectedIndex + 1)
            Dim p = RotoParamsType.Calcola(tipo, vecchi, nuovi)
            If Not p.HasValue Then
                MessageBox.Show("Punti comuni insufficienti o allineati per questa trasformazione.", MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            rotoParams = p.Value
            ' Type 2 always moves the heights, whatever the check box says.
            Aggiustaquote = chkQuote.Checked Or tipo = 2
            RototraslaElementiCAD = rdbDisegno.Checked
            RototraslaPunti = rdbNuovi.Checked
            RpostNome = txtSuffisso.Text
            ' "(tutti)" at index 0 leaves sourceSurvey Nothing.
            sourceSurvey = If(cmbLibretto.SelectedIndex > 0, mSurveys(cmbLibretto.SelectedIndex - 1), Nothing)
            CtRoto = tutti.Count
            LetturaRoto = tutti.ToArray()
            ' Every row, control pair or not, gets its transformed position, which the caller
            ' reads from CoordinateNew.
            For i = 0 To CtRoto - 1
                LetturaRoto(i).CoordinateNew = rotoParams.rototraslaPunto(LetturaRoto(i).Coordinate.x, LetturaRoto(i).Coordinate.y, LetturaRoto(i).Coordinate.z, Aggiustaquote)
            Next
            Return True
        End Function

    End Class

End Namespace

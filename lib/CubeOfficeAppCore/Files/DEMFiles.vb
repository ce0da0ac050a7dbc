Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>
    ''' The program's own DEM file (.tde). Its layout shows nowhere in the code, so it is the plainest
    ''' binary one: "TDE1", the name, origin x y z, columns, rows, cell sizes x y, lowest and highest
    ''' height (BinaryWriter types), then the heights as Single, row 0 first, columns within a row; NaN is no data.
    ''' </summary>
    Public Class DEMSaver

        Private Const Firma As String = "TDE1"

        Public Shared Sub SalvaDEMbin(dem As CubeDEM, file As String)
            Using w As New IO.BinaryWriter(IO.File.Create(file))
                w.Write(Firma)
                w.Write(dem.Nome)
                w.Write(dem.Origine.x) : w.Write(dem.Origine.y) : w.Write(dem.Origine.z)
                w.Write(dem.NColonne) : w.Write(dem.NRighe)
                w.Write(dem.magliaX) : w.Write(dem.magliaY)
                w.Write(dem.quotaMIN) : w.Write(dem.quotaMAX)
                For r = 0 To dem.NRighe - 1
                    For c = 0 To dem.NColonne - 1
                        w.Write(dem.Quote(c, r))
                    Next
                Next
            End Using
        End Sub

        ''' <summary>Reads the grid of a .tde file into dem (its name and layer stay) and marks it loaded.</summary>
        Public Shared Sub CaricaDEM(dem As CubeDEM, file As String)
            Using r As New IO.BinaryReader(IO.File.OpenRead(file))
                If r.ReadString() <> Firma Then Throw New IO.InvalidDataException(file)
                r.ReadString()
                dem.Origine = New co3d(r.ReadDouble(), r.ReadDouble(), r.ReadDouble())
                dem.NColonne = r.ReadInt32() : dem.NRighe = r.ReadInt32()
                dem.magliaX = r.ReadDouble() : dem.magliaY = r.ReadDouble()
                dem.quotaMIN = r.ReadDouble() : dem.quotaMAX = r.ReadDouble()
                Dim q(dem.NColonne - 1, dem.NRighe - 1) As Single
                For j = 0 To dem.NRighe - 1
                    For c = 0 To dem.NColonne - 1
                        q(c, j) = r.ReadSingle()
                    Next
                Next
                dem.Quote = q
            End Using
            dem.Caricato = True
        End Sub

    End Class

    Partial Public Module InOutData

        ''' <summary>Appends dem to the document's DEMs on the active layer; indice receives its 0-based index.</summary>
        Private Function AggiungiDEM(dem As CubeDEM, ByRef indice As Integer) As CubeDEM
            Dim doc = var_global.getActiveDocument()
            dem.Layer = doc.GetActiveLayerIndex()
            doc.DEMs.Items.Add(dem)
            indice = doc.DEMs.GetCount - 1
            Return dem
        End Function

        Private Sub CalcolaMinMax(dem As CubeDEM)
            dem.quotaMIN = Double.MaxValue : dem.quotaMAX = Double.MinValue
            For Each q In dem.Quote
                If Single.IsNaN(q) Then Continue For
                dem.quotaMIN = Math.Min(dem.quotaMIN, q) : dem.quotaMAX = Math.Max(dem.quotaMAX, q)
            Next
            dem.Caricato = True
        End Sub

        ''' <summary>
        ''' An ESRI ASCII grid (.asc): header ncols, nrows, xllcorner/xllcenter, yllcorner/yllcenter, cellsize,
        ''' optional nodata_value, then the rows from north to south. Nothing when the file can't be read.
        ''' </summary>
        Public Function ImportaDEMascPuglia(file As String, nome As String, ByRef indice As Integer) As CubeDEM
            Try
                Dim valori = IO.File.ReadAllText(file).Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                Dim h As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
                Dim k = 0
                While k < valori.Length AndAlso Char.IsLetter(valori(k)(0))
                    h(valori(k)) = RecordTesto.LeggiNum(valori(k + 1))
                    k += 2
                End While
                Dim dem As New CubeDEM With {.Nome = nome, .NColonne = CInt(h("ncols")), .NRighe = CInt(h("nrows")), .magliaX = h("cellsize"), .magliaY = h("cellsize")}
                Dim meta = If(h.ContainsKey("xllcenter"), 0, dem.magliaX / 2)
                dem.Origine = New co3d(If(h.ContainsKey("xllcenter"), h("xllcenter"), h("xllcorner")) + meta, If(h.ContainsKey("yllcenter"), h("yllcenter"), h("yllcorner")) + meta, 0)
                Dim nodata = If(h.ContainsKey("nodata_value"), h("nodata_value"), Double.NaN)
                Dim q(dem.NColonne - 1, dem.NRighe - 1) As Single
                For r = dem.NRighe - 1 To 0 Step -1
                    For c = 0 To dem.NColonne - 1
                        Dim v = RecordTesto.LeggiNum(valori(k))
                        k += 1
                        q(c, r) = If(v = nodata, Single.NaN, CSng(v))
                    Next
                Next
                dem.Quote = q
                CalcolaMinMax(dem)
                Return AggiungiDEM(dem, indice)
            Catch ex As Exception
                MessageBox.Show(ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' A regular grid as "x y z" lines (space, tab, comma or semicolon separated): the cell sizes are the
        ''' smallest steps between the distinct x and y values; missing nodes have no data.
        ''' </summary>
        Public Function ImportaDEMXYZ(file As String, nome As String, ByRef indice As Integer) As CubeDEM
            Try
                Dim punti As New List(Of co3d)
                For Each l In IO.File.ReadAllLines(file)
                    Dim c = l.Split(New Char() {" "c, ControlChars.Tab, ","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
                    If c.Length < 3 Then Continue For
                    Dim x, y, z As Double
                    If Double.TryParse(c(0), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, x) AndAlso
                       Double.TryParse(c(1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, y) AndAlso
                       Double.TryParse(c(2), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, z) Then punti.Add(New co3d(x, y, z))
                Next
                If punti.Count < 4 Then Throw New IO.InvalidDataException(file)
                Dim xs = punti.Select(Function(p) p.x).Distinct().OrderBy(Function(v) v).ToList()
                Dim ys = punti.Select(Function(p) p.y).Distinct().OrderBy(Function(v) v).ToList()
                Dim passo = Function(l As List(Of Double)) Enumerable.Range(1, l.Count - 1).Min(Function(i) l(i) - l(i - 1))
                Dim dem As New CubeDEM With {.Nome = nome, .Origine = New co3d(xs(0), ys(0), 0), .magliaX = passo(xs), .magliaY = passo(ys)}
                dem.NColonne = CInt(Math.Round((xs.Last() - xs(0)) / dem.magliaX)) + 1
                dem.NRighe = CInt(Math.Round((ys.Last() - ys(0)) / dem.magliaY)) + 1
                Dim q(dem.NColonne - 1, dem.NRighe - 1) As Single
                For c = 0 To dem.NColonne - 1
                    For r = 0 To dem.NRighe - 1
                        q(c, r) = Single.NaN
                    Next
                Next
                For Each p In punti
                    q(CInt(Math.Round((p.x - xs(0)) / dem.magliaX)), CInt(Math.Round((p.y - ys(0)) / dem.magliaY))) = CSng(p.z)
                Next
                dem.Quote = q
                CalcolaMinMax(dem)
                Return AggiungiDEM(dem, indice)
            Catch ex As Exception
                MessageBox.Show(ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return Nothing
            End Try
        End Function

        ''' <summary>Adds the DEM of a .tde file under the name nome.</summary>
        Public Sub ImportaTDE(file As String, nome As String)
            Dim dem As New CubeDEM With {.Nome = nome, .FileTDE = file}
            Try
                DEMSaver.CaricaDEM(dem, file)
            Catch ex As Exception
                MessageBox.Show(ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
            AggiungiDEM(dem, 0)
        End Sub

    End Module

End Namespace

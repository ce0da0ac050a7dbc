Imports System.Runtime.InteropServices
Imports CubeDoc.Types
Imports RotoParams = CubeOfficeAppCore.Frm_RotoTraslazione.RotoParamsType

Namespace CubeOfficeAppCore

    ' The table of georeferencing points: each point has its position on the image (Rel) and on
    ' the map (Ass), a weight and a name; points are 1-based as in the caller's arrays.
    ' TipoOp tells the caller what comes next: 1 re-pick point idPto on the image, 2 on the map,
    ' 3 add points, 0 finished (after BtnGeoref has placed image idImg on the map).
    Public Class frm_trasf_coord
        Inherits Dialogo

        ''' <summary>
        ''' Hidden until a caller makes it visible, so by default the dialog only edits points.
        ''' </summary>
        Public BtnGeoref As New Button With {.Text = "Georeferenzia", .AutoSize = True, .Visible = False}
        Public idImg As Integer
        Public idPto As Integer
        Public TipoOp As Integer
        ''' <summary>
        ''' Chooses ScalaETrasla (shift and scale per axis) over Ricampiona (resampling through the
        ''' affine fit) in Georeferenzia.
        ''' </summary>
        Public GeorefFast As Boolean
        ''' <summary>
        ''' Column 0 holds the displayed number and column 8 the computed residual; both are
        ''' read-only.
        ''' </summary>
        Private grd As DataGridView = Griglia(720, 260, "N.", "Nome", "X immagine", "Y immagine", "X mappa", "Y mappa", "Z mappa", "Peso", "Scarto")
        Private lblEsito As New Label With {.AutoSize = True}

        Public Sub New(ByVal finestra As AppWindowIDs.ActiveWindowEnum)
            Text = MsgLoaderImp.GetMsg(1735)
            RigaIntera(grd)
            RigaIntera(lblEsito)
            grd.Columns(0).ReadOnly = True
            grd.Columns(8).ReadOnly = True
            grd.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            BtnOK.Text = "Fine"
            Dim bImg As New Button With {.Text = "Ripunta sull'immagine", .AutoSize = True}
            Dim bMappa As New Button With {.Text = "Ripunta sulla mappa", .AutoSize = True}
            Dim bAggiungi As New Button With {.Text = "Aggiungi punti", .AutoSize = True}
            Dim bElimina As New Button With {.Text = "Elimina punto", .AutoSize = True}
            Barra.Controls.AddRange({BtnGeoref, bAggiungi, bMappa, bImg, bElimina})
            AddHandler bImg.Click, Sub() Scelta(1)
            AddHandler bMappa.Click, Sub() Scelta(2)
            AddHandler bAggiungi.Click, Sub() Scelta(3)
            AddHandler bElimina.Click, Sub()
                                           If grd.CurrentRow Is Nothing Then Return
                                           grd.Rows.Remove(grd.CurrentRow)
                                           Numera()
                                       End Sub
            AddHandler BtnGeoref.Click, AddressOf Georeferenzia
            ' Residuals are recomputed after every cell edit.
            AddHandler grd.CellEndEdit, Sub() Scarti()
        End Sub

        Public Sub CaricaCoordinate(ByVal relX() As Double, ByVal relY() As Double, ByVal relZ() As Double, ByVal assX() As Double, ByVal assY() As Double, ByVal assZ() As Double, ByVal pesi() As Single, ByVal nomi() As String)
            grd.Rows.Clear()
            ' The arrays are 1-based, so index 0 is skipped and UBound gives the point count. relZ
            ' is not shown; RitornaCoordinate restores it by the original index.
            For i = 1 To UBound(relX)
                Dim k = grd.Rows.Add(i, nomi(i), F(relX(i)), F(relY(i)), F(assX(i)), F(assY(i)), F(assZ(i)), F(pesi(i)))
                ' The Tag keeps the original index through deletions and renumbering. Rows added
                ' in the grid have no Tag, which gives 0 and an image Z of 0 on return.
                grd.Rows(k).Cells(0).Tag = i
            Next
            Scarti()
        End Sub

        Public Sub RitornaCoordinate(ByRef num As Integer, ByRef relX() As Double, ByRef relY() As Double, ByRef relZ() As Double, ByRef assX() As Double, ByRef assY() As Double, ByRef assZ() As Double, ByRef pesi() As Single, ByRef nomi() As String)
            ' The old array is kept because the ReDim below replaces relZ with a new, zeroed
            ' array.
            Dim vecchiZ = relZ
            num = grd.Rows.Count
            ReDim relX(num), relY(num), relZ(num), assX(num), assY(num), assZ(num), pesi(num), nomi(num)
            For i = 1 To num
                Dim r = grd.Rows(i - 1).Cells
                Dim prima As Integer = CInt(r(0).Tag)
                relX(i) = Numero(r(2).Value) : relY(i) = Numero(r(3).Value)
                ' If point 2 of three was deleted, the rows keep tags 1 and 3, so the new relZ(1)
                ' = old(1) and relZ(2) = old(3).
                relZ(i) = If(prima > 0 AndAlso prima <= UBound(vecchiZ), vecchiZ(prima), 0)
                assX(i) = Numero(r(4).Value) : assY(i) = Numero(r(5).Value) : assZ(i) = Numero(r(6).Value)
                pesi(i) = CSng(Numero(r(7).Value))
                nomi(i) = CStr(r(1).Value)
            Next
        End Sub

        Private Shared Function F(v As Double) As String
            Return AppSharedCS.NumFormat.MyOutFormat(v, var_global.dec_coord, 0)
        End Function

        Private Sub Numera()
            For Each r As DataGridViewRow In grd.Rows
                ' Only the displayed number changes; the Tags set in CaricaCoordinate stay.
                r.Cells(0).Value = r.Index + 1
            Next
            Scarti()
        End Sub

        Private Sub Scelta(tipo As Integer)
            ' Re-picking needs a selected row; adding points (3) does not.
            If tipo <> 3 AndAlso grd.CurrentRow Is Nothing Then Return
            Numera()
            TipoOp = tipo
            ' Row index + 1 matches the caller's 1-based arrays and, after Numera, the N column.
            idPto = If(grd.CurrentRow Is Nothing, 0, grd.CurrentRow.Index + 1)
            ' Setting DialogResult closes the modal dialog so that the caller can act on TipoOp.
            DialogResult = DialogResult.OK
        End Sub

        Private Sub Punti(ByRef rel As List(Of co3d), ByRef ass As List(Of co3d), ByRef pesi As List(Of Double))
            rel = New List(Of co3d) : ass = New List(Of co3d) : pesi = New List(Of Double)
            For Each r As DataGridViewRow In grd.Rows
                rel.Add(New co3d(Numero(r.Cells(2).Value), Numero(r.Cells(3).Value), 0))
                ass.Add(New co3d(Numero(r.Cells(4).Value), Numero(r.Cells(5).Value), Numero(r.Cells(6).Value)))
                ' Negative weights count as 0.
                pesi.Add(Math.Max(0, Numero(r.Cells(7).Value)))
            Next
        End Sub

        ' Residuals of each point from the affine fit (3 or more points) or the rigid one.
        Private Sub Scarti()
            Dim rel As List(Of co3d) = Nothing, ass As List(Of co3d) = Nothing, pesi As List(Of Double) = Nothing
            Punti(rel, ass, pesi)
            ' Model 3 is used with three or more points, otherwise model 1. With no result from
            ' Calcola the residual column is cleared; otherwise each residual is the 2D distance
            ' from the transformed image point to its map point.
            Dim p = RotoParams.Calcola(CShort(If(rel.Count >= 3, 3, 1)), rel, ass, pesi)
            For i = 0 To rel.Count - 1
                grd.Rows(i).Cells(8).Value = If(p.HasValue, F(p.Value.rototraslaPunto(rel(i).x, rel(i).y, 0, False).Dist2D(ass(i))), "")
            Next
        End Sub

        ' Places the image on the map: with GeorefFast only its origin and pixel sizes change
        ' (a scale and shift per axis); otherwise it is resampled through the affine fit.
        Private Sub Georeferenzia(sender As Object, e As EventArgs)
            Dim rel As List(Of co3d) = Nothing, ass As List(Of co3d) = Nothing, pesi As List(Of Double) = Nothing
            Punti(rel, ass, pesi)
            Dim ri As RasterImage = var_global.getActiveDocument().GetEntRaster().EntRasterByIndex(idImg)
            Dim ok As Boolean
            If GeorefFast Then
                ' At least two points are needed for a line fit on each axis.
                ok = rel.Count >= 2 AndAlso ScalaETrasla(ri, rel, ass, pesi)
            Else
                Dim p = RotoParams.Calcola(3, rel, ass, pesi)
                ok = p.HasValue AndAlso Ricampiona(ri, p.Value)
            End If
            If Not ok Then
                MessageBox.Show("Punti insufficienti o non validi per georeferenziare l'immagine.", MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            ' The image is marked modified only after a successful placement.
            ri.IsModified = True
            TipoOp = 0
            DialogResult = DialogResult.OK
        End Sub

        ''' <summary>
        ''' A weighted least-squares line b = k·a + q. For a = 0, 10 and b = 100, 120 with unit
        ''' weights: sw=2, sa=10, sb=220, saa=100, sab=1200, d=100, k=2, q=100.
        ''' </summary>
        Private Shared Function Retta(a As List(Of Double), b As List(Of Double), w As List(Of Double), ByRef k As Double, ByRef q As Double) As Boolean
            Dim sw, sa, sb, saa, sab As Double
            For i = 0 To a.Count - 1
                sw += w(i) : sa += w(i) * a(i) : sb += w(i) * b(i) : saa += w(i) * a(i) * a(i) : sab += w(i) * a(i) * b(i)
            Next
            Dim d = sw * saa - sa * sa
            ' d is zero when all the a values are equal or the weights sum to zero, so there is no
            ' unique fit.
            If Math.Abs(d) < 1.0E-12 Then Return False
            k = (sw * sab - sa * sb) / d
            q = (sb - k * sa) / sw
            ' A fitted slope of zero or less is refused, which rules out a flipped or collapsed
            ' axis.
            Return k > 0
        End Function

        Friend Shared Function ScalaETrasla(ri As RasterImage, rel As List(Of co3d), ass As List(Of co3d), pesi As List(Of Double)) As Boolean
            Dim kx, qx, ky, qy As Double
            ' X and Y are fitted separately, so no rotation is applied; the image points are taken
            ' to lie in the raster's current frame.
            If Not Retta(rel.Select(Function(c) c.x).ToList(), ass.Select(Function(c) c.x).ToList(), pesi, kx, qx) Then Return False
            If Not Retta(rel.Select(Function(c) c.y).ToList(), ass.Select(Function(c) c.y).ToList(), pesi, ky, qy) Then Return False
            ' The origin is mapped through each line, and the pixel size is multiplied by the
            ' slope.
            ri.Origine.x = kx * ri.Origine.x + qx
            ri.Origine.y = ky * ri.Origine.y + qy
            ri.FattScalaX *= kx
            ri.FattScalaY *= ky
            Return True
        End Function

        Friend Shared Function Ricampiona(ri As RasterImage, p As RotoParams) As Boolean
            ' The inverse below treats the coefficients as X = v0·x + v1·y + v2 and Y = v3·x +
            ' v4·y + v5.
            Dim v = p.ValR
            Dim det = v(0) * v(4) - v(1) * v(3)
            If Math.Abs(det) < 1.0E-12 Then Return False
            Dim w0 = ri.Bmp.Width, h0 = ri.Bmp.Height
            Dim minX = Double.MaxValue, minY = Double.MaxValue, maxX = Double.MinValue, maxY = Double.MinValue
            ' The output extent is the bounding box of the four transformed corners of the image.
            For Each c In {New co2d(0, 0), New co2d(w0, 0), New co2d(0, h0), New co2d(w0, h0)}
                Dim q = p.rototraslaPunto(ri.Origine.x + c.x * ri.FattScalaX, ri.Origine.y + c.y * ri.FattScalaY, 0, False)
                minX = Math.Min(minX, q.x) : maxX = Math.Max(maxX, q.x)
                minY = Math.Min(minY, q.y) : maxY = Math.Max(maxY, q.y)
            Next
            ' The area of a pixel is multiplied by |det|, so pix is the side of a square pixel
            ' with the same area as a transformed source pixel.
            Dim pix = Math.Sqrt(Math.Abs(det) * ri.FattScalaX * ri.FattScalaY)
            Dim w1 = CInt(Math.Ceiling((maxX - minX) / pix)), h1 = CInt(Math.Ceiling((maxY - minY) / pix))
            ' Results smaller than 2×2 or larger than 100 million pixels are refused.
            If w1 < 2 OrElse h1 < 2 OrElse CLng(w1) * h1 > 100000000L Then Return False
            Dim src(w0 * h0 - 1) As Integer, dst(w1 * h1 - 1) As Integer
            Dim b0 = New Bitmap(ri.Bmp)
            Dim d0 = b0.LockBits(New Rectangle(0, 0, w0, h0), Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppArgb)
            ' A 32bpp row is exactly 4×width bytes, so the locked bits can be copied as one
            ' contiguous block.
            Marshal.Copy(d0.Scan0, src, 0, src.Length)
            b0.UnlockBits(d0)
            b0.Dispose()
            For r = 0 To h1 - 1
                For c = 0 To w1 - 1
                    ' Each output pixel is sampled at its centre; output rows run down from maxY.
                    Dim X = minX + (c + 0.5) * pix - v(2), Y = maxY - (r + 0.5) * pix - v(5)
                    Dim j = CInt(Math.Floor(((v(4) * X - v(1) * Y) / det - ri.Origine.x) / ri.FattScalaX))
                    ' Nearest-neighbour lookup through the inverse affine transform. The row is
                    ' flipped because bitmap rows run downward while Y runs upward.
                    Dim i = h0 - 1 - CInt(Math.Floor(((-v(3) * X + v(0) * Y) / det - ri.Origine.y) / ri.FattScalaY))
                    ' Pixels that map outside the source stay 0, which is transparent in ARGB.
                    If j >= 0 AndAlso j < w0 AndAlso i >= 0 AndAlso i < h0 Then dst(r * w1 + c) = src(i * w0 + j)
                Next
            Next
            Dim b1 As New Bitmap(w1, h1, Imaging.PixelFormat.Format32bppArgb)
            Dim d1 = b1.LockBits(New Rectangle(0, 0, w1, h1), Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format32bppArgb)
            Marshal.Copy(dst, 0, d1.Scan0, dst.Length)
            b1.UnlockBits(d1)
            ri.Bmp.Dispose()
            ri.Bmp = b1
            ri.Origine.x = minX
            ' The new origin is the bottom-left corner of the output: h1 rows of pix below maxY.
            ri.Origine.y = maxY - h1 * pix
            ri.FattScalaX = pix
            ' After resampling, the pixels are square on both axes.
            ri.FattScalaY = pix
            Return True
        End Function

    End Class

End Namespace

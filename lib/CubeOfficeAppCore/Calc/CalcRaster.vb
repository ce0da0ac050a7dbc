Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>Work on the placed images: crop, resize, rotate, merge, drawing order, the previews of the
    ''' job files (a PNG thumbnail in Base64, one text line) and the georeferencing proposal.</summary>
    Public Class CalcRaster

        Private Const LatoAnteprima As Integer = 200

        ''' <summary>The drawn part of bmp (what differs from the background), reduced to fit 200 pixels,
        ''' as a PNG in Base64; False when nothing is drawn.</summary>
        Public Function StringPreview(ByVal bmp As Bitmap, ByVal sfondo As Color, ByRef s As String) As Boolean
            If bmp Is Nothing Then Return False
            Dim r = AreaDisegnata(bmp, sfondo)
            If r.Width <= 0 OrElse r.Height <= 0 Then Return False
            Dim f = Math.Min(1.0, LatoAnteprima / Math.Max(r.Width, r.Height))
            Using t As New Bitmap(Math.Max(1, CInt(r.Width * f)), Math.Max(1, CInt(r.Height * f)))
                Using g = Graphics.FromImage(t)
                    g.Clear(sfondo)
                    g.InterpolationMode = InterpolationMode.HighQualityBicubic
                    g.DrawImage(bmp, New Rectangle(0, 0, t.Width, t.Height), r, GraphicsUnit.Pixel)
                End Using
                Using m As New IO.MemoryStream
                    t.Save(m, ImageFormat.Png)
                    s = Convert.ToBase64String(m.ToArray())
                End Using
            End Using
            Return True
        End Function

        Private Shared Function AreaDisegnata(bmp As Bitmap, sfondo As Color) As Rectangle
            Dim x0 = bmp.Width, y0 = bmp.Height, x1 = -1, y1 = -1
            For y = 0 To bmp.Height - 1
                For x = 0 To bmp.Width - 1
                    If bmp.GetPixel(x, y).ToArgb() <> sfondo.ToArgb() Then
                        x0 = Math.Min(x0, x) : x1 = Math.Max(x1, x) : y0 = Math.Min(y0, y) : y1 = Math.Max(y1, y)
                    End If
                Next
            Next
            If x1 < 0 Then Return Rectangle.Empty
            Return Rectangle.FromLTRB(x0, y0, x1 + 1, y1 + 1)
        End Function

        ''' <summary>The preview written by StringPreview back into bmp.</summary>
        Public Function BitmapPreview(ByRef bmp As Bitmap, ByVal s As String) As Boolean
            Try
                Using m As New IO.MemoryStream(Convert.FromBase64String(s))
                    Dim nuova As New Bitmap(Image.FromStream(m))
                    If bmp IsNot Nothing Then bmp.Dispose()
                    bmp = nuova
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>The transparent colour made opaque again: the image redrawn on an opaque copy.</summary>
        Public Sub RemoveAlphaChannel(ByRef bmp As Bitmap, ByVal colore As Color)
            If bmp Is Nothing Then Return
            Dim nuova As New Bitmap(bmp.Width, bmp.Height, PixelFormat.Format24bppRgb)
            Using g = Graphics.FromImage(nuova)
                g.Clear(Color.FromArgb(255, colore))
                g.DrawImageUnscaled(bmp, 0, 0)
            End Using
            bmp.Dispose()
            bmp = nuova
        End Sub

        ''' <summary>Keeps the rectangle between the pixels p1 and p2 (in any order); the part outside the
        ''' image comes out in the background colour.</summary>
        Public Function RitagliaImmagine(ByRef bmp As Bitmap, ByVal p1 As Point, ByVal p2 As Point, ByVal sfondo As Color) As Boolean
            Dim r = Rectangle.FromLTRB(Math.Min(p1.X, p2.X), Math.Min(p1.Y, p2.Y), Math.Max(p1.X, p2.X), Math.Max(p1.Y, p2.Y))
            If bmp Is Nothing OrElse r.Width < 1 OrElse r.Height < 1 Then Return False
            Dim b = bmp
            Return Sostituisci(bmp, r.Width, r.Height, sfondo, Sub(g) g.DrawImage(b, New Rectangle(0, 0, r.Width, r.Height), r, GraphicsUnit.Pixel))
        End Function

        ''' <summary>The image resampled by fattore (0.5 halves width and height).</summary>
        Public Function RidimensionaImmagine(ByRef bmp As Bitmap, ByVal fattore As Double, ByVal sfondo As Color) As Boolean
            If bmp Is Nothing OrElse fattore <= 0 Then Return False
            Dim w = CInt(Math.Round(bmp.Width * fattore)), h = CInt(Math.Round(bmp.Height * fattore))
            If w < 1 OrElse h < 1 Then Return False
            Dim b = bmp
            Return Sostituisci(bmp, w, h, sfondo, Sub(g)
                                                      g.InterpolationMode = InterpolationMode.HighQualityBicubic
                                                      g.PixelOffsetMode = PixelOffsetMode.HighQuality
                                                      g.DrawImage(b, New Rectangle(0, 0, w, h))
                                                  End Sub)
        End Function

        ''' <summary>The image turned clockwise by angolo (radians) on a canvas that holds it all. offsX/offsY:
        ''' how far the new lower-left corner lies, in pixels, left of and below the old one.</summary>
        Public Function RuotaImmagine(ByRef bmp As Bitmap, ByVal angolo As Double, ByVal sfondo As Color, ByRef offsX As Integer, ByRef offsY As Integer) As Boolean
            If bmp Is Nothing Then Return False
            Dim W = bmp.Width, H = bmp.Height
            Dim c = Math.Cos(angolo), s = Math.Sin(angolo)
            ' corners in plan axes (y up) from the lower-left corner, turned clockwise
            Dim xs = New Double() {0, W, W, 0}, ys = New Double() {0, 0, H, H}
            Dim rx = Enumerable.Range(0, 4).Select(Function(i) xs(i) * c + ys(i) * s).ToArray()
            Dim ry = Enumerable.Range(0, 4).Select(Function(i) -xs(i) * s + ys(i) * c).ToArray()
            Dim nw = CInt(Math.Ceiling(rx.Max() - rx.Min())), nh = CInt(Math.Ceiling(ry.Max() - ry.Min()))
            offsX = CInt(Math.Round(-rx.Min()))
            offsY = CInt(Math.Round(-ry.Min()))
            Dim b = bmp
            Dim ox = -rx.Min(), oy = ry.Max()
            Return Sostituisci(bmp, nw, nh, sfondo, Sub(g)
                                                        g.InterpolationMode = InterpolationMode.HighQualityBicubic
                                                        ' image corner (0,0) is the upper-left, plan (0,H)
                                                        g.TranslateTransform(CSng(ox + H * s), CSng(oy - H * c))
                                                        g.RotateTransform(CSng(angolo * 180 / Math.PI))
                                                        g.DrawImage(b, 0, 0, W, H)
                                                    End Sub)
        End Function

        Private Shared Function Sostituisci(ByRef bmp As Bitmap, w As Integer, h As Integer, sfondo As Color, disegna As Action(Of Graphics)) As Boolean
            Dim nuova As New Bitmap(w, h, PixelFormat.Format24bppRgb)
            Using g = Graphics.FromImage(nuova)
                g.Clear(sfondo)
                disegna(g)
            End Using
            bmp.Dispose()
            bmp = nuova
            Return True
        End Function

        ''' <summary>Ordine 1 draws the image idx last (on top of the others), 2 first (under them).</summary>
        Public Sub CambiaOrdineRaster(ByVal idx As Short, ByVal ordine As Short)
            Dim lista = var_global.getActiveDocument().GetEntRaster().Items
            If idx < 1 OrElse idx > lista.Count Then Return
            Dim r = lista(idx - 1)
            lista.RemoveAt(idx - 1)
            If ordine = 1 Then lista.Add(r) Else lista.Insert(0, r)
        End Sub

        ''' <summary>The image idx2 painted into idx1 (at idx1's pixel size, on a canvas holding both);
        ''' idx2 is then removed from the plan.</summary>
        Public Sub UnisciImmagini(ByVal idx1 As Short, ByVal idx2 As Short, ByVal sfondo As Color)
            If idx1 = idx2 Then Return
            Dim rasters = var_global.getActiveDocument().GetEntRaster()
            Dim a = rasters.EntRasterByIndex(idx1), b = rasters.EntRasterByIndex(idx2)
            If a.Bmp Is Nothing OrElse b.Bmp Is Nothing Then Return
            Dim xMin = Math.Min(a.Origine.x, b.Origine.x), yMin = Math.Min(a.Origine.y, b.Origine.y)
            Dim xMax = Math.Max(a.Origine.x + a.Bmp.Width * a.FattScalaX, b.Origine.x + b.Bmp.Width * b.FattScalaX)
            Dim yMax = Math.Max(a.Origine.y + a.Bmp.Height * a.FattScalaY, b.Origine.y + b.Bmp.Height * b.FattScalaY)
            Dim w = CInt(Math.Ceiling((xMax - xMin) / a.FattScalaX)), h = CInt(Math.Ceiling((yMax - yMin) / a.FattScalaY))
            Dim rett = Function(r As RasterImage) New RectangleF(CSng((r.Origine.x - xMin) / a.FattScalaX),
                                                                 CSng((yMax - r.Origine.y - r.Bmp.Height * r.FattScalaY) / a.FattScalaY),
                                                                 CSng(r.Bmp.Width * r.FattScalaX / a.FattScalaX), CSng(r.Bmp.Height * r.FattScalaY / a.FattScalaY))
            Dim ra = rett(a), rb = rett(b), vecchia = a.Bmp
            Sostituisci(a.Bmp, w, h, sfondo, Sub(g)
                                                 g.DrawImage(vecchia, ra)
                                                 g.DrawImage(b.Bmp, rb)
                                             End Sub)
            a.Origine.x = xMin
            a.Origine.y = yMin
            a.IsModified = True
            b.Layer = 0
            b.Bmp.Dispose()
            b.Bmp = Nothing
        End Sub

        ''' <summary>
        ''' Map coordinates proposed for the image point (x, y) from the pairs 1..n-1 already given
        ''' (image rel → map ass): a similarity fitted on them when there are two or more; from one pair,
        ''' a shift at scala percent (100 = same units). False when nothing can be proposed.
        ''' </summary>
        Public Function NuoveCoordinateProposte(ByRef x As Double, ByRef y As Double, ByVal relX() As Double, ByVal relY() As Double,
                                                ByVal assX() As Double, ByVal assY() As Double, ByVal n As Integer, ByVal scala As Single) As Boolean
            Dim m = n - 1
            If m < 1 Then Return False
            Dim a, b, tx, ty As Double
            If m = 1 Then
                If scala <= 0 Then Return False
                a = scala / 100 : b = 0
            Else
                Dim mrx = 0.0, mry = 0.0, max = 0.0, may = 0.0
                For i = 1 To m
                    mrx += relX(i) / m : mry += relY(i) / m : max += assX(i) / m : may += assY(i) / m
                Next
                Dim sxx = 0.0, sab = 0.0, sba = 0.0
                For i = 1 To m
                    Dim u = relX(i) - mrx, v = relY(i) - mry, p = assX(i) - max, q = assY(i) - may
                    sxx += u * u + v * v
                    sab += u * p + v * q
                    sba += u * q - v * p
                Next
                If sxx = 0 Then Return False
                a = sab / sxx : b = sba / sxx
            End If
            For i = 1 To m
                tx += (assX(i) - (a * relX(i) - b * relY(i))) / m
                ty += (assY(i) - (b * relX(i) + a * relY(i))) / m
            Next
            Dim nx = a * x - b * y + tx
            y = b * x + a * y + ty
            x = nx
            Return True
        End Function

    End Class

End Namespace

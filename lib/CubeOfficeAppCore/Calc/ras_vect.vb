Imports System.Drawing.Imaging
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>Vectorising of a black and white image: the outlines of its dark areas become closed
    ''' polylines (or lines) in the plan, where the image lies.</summary>
    Public Class ras_vect

        ''' <summary>toll: how far (pixels) the simplified outline may leave the pixel edges; polilinee False
        ''' draws each side as a line.</summary>
        Public Sub VettorizzaImmagine(ByVal idx As Short, ByVal toll As Single, ByVal polilinee As Boolean, ByVal layer As Short, ByVal quota As Double)
            ' Only the raster's bitmap size, origin and X/Y scale factors are used below; the new
            ' entities go into the plan drawing of the same active document.
            Dim r = var_global.getActiveDocument().GetEntRaster().EntRasterByIndex(idx)
            Dim ents = var_global.getActiveDocument().GetEntDisPianta()
            Dim h = r.Bmp.Height
            ' Every ring is a list of pixel-corner coordinates with y growing downwards, as in the
            ' image, and without a repeated closing point.
            For Each anello In Contorni(Inchiostro(r.Bmp), toll)
                ' Maps a corner to the world and flips y, because image rows grow downwards. With
                ' h = 100, corner (0, 0) goes to Origine.y + 100 * FattScalaY and corner (0, 100)
                ' goes to Origine.y, so Origine is the bottom-left corner of the image. Every
                ' point takes the elevation quota.
                Dim pts = anello.Select(Function(p) New co3d(r.Origine.x + p.X * r.FattScalaX, r.Origine.y + (h - p.Y) * r.FattScalaY, quota)).ToList()
                ' Repeating the first point closes the ring: the polyline ends where it starts,
                ' and the line branch gets its last side from this point.
                pts.Add(pts(0))
                If polilinee Then
                    ' The vertex indices of a Disegno start at 1, so pts(j - 1) goes into vertex
                    ' j.
                    Dim e = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.Polilinea)
                    e.SetVertexCount(pts.Count, False)
                    For j = 1 To pts.Count
                        e.VertexCoords(j) = pts(j - 1)
                    Next
                    Stile(e, layer, 1)
                Else
                    ' Draws pts.Count - 1 sides, each from point j - 1 to point j; the last one is
                    ' the closing side added above.
                    For j = 1 To pts.Count - 1
                        Dim e = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.Linea)
                        e.SetVertexCount(2, False)
                        e.VertexCoords(1) = pts(j - 1)
                        e.VertexCoords(2) = pts(j)
                        Stile(e, layer, 0)
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Gives a new entity the chosen layer and flags, plus the colour, line type and thickness
        ''' currently held in ImpostDis(1), (2) and (3).
        ''' </summary>
        Private Shared Sub Stile(e As Disegno, layer As Short, flags As Short)
            e.Layer = layer
            e.Flags = flags
            e.Colore = var_global.ImpostDis(1)
            e.TipoLin = var_global.ImpostDis(2)
            e.Spessore = var_global.ImpostDis(3)
        End Sub

        ''' <summary>True where the pixel is dark.</summary>
        Public Shared Function Inchiostro(bmp As Bitmap) As Boolean(,)
            Dim w = bmp.Width, h = bmp.Height
            Dim scuro(w - 1, h - 1) As Boolean
            ' A 1-bit image is read straight from its locked bits. Any other pixel format goes
            ' through the much slower GetPixel.
            If bmp.PixelFormat = PixelFormat.Format1bppIndexed Then
                ' Maps each palette index to dark or light, so the result follows the palette's
                ' colours and not the raw bit value.
                Dim tavola = bmp.Palette.Entries.Select(Function(c) c.GetBrightness() < 0.5).ToArray()
                Dim d = bmp.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format1bppIndexed)
                ' Stride is negative for bottom-up bitmaps, so the buffer uses its absolute value.
                ' Scan0 + y * Stride still reaches row y in both cases.
                Dim byteRiga(Math.Abs(d.Stride) - 1) As Byte
                For y = 0 To h - 1
                    Runtime.InteropServices.Marshal.Copy(d.Scan0 + y * d.Stride, byteRiga, 0, byteRiga.Length)
                    For x = 0 To w - 1
                        ' Pixels are packed with the most significant bit first. Pixel x = 10 lies
                        ' in byte 1 (10 >> 3), at shift 7 - 2 = 5.
                        scuro(x, y) = tavola((byteRiga(x >> 3) >> (7 - (x And 7))) And 1)
                    Next
                Next
                bmp.UnlockBits(d)
            Else
                For y = 0 To h - 1
                    For x = 0 To w - 1
                        ' A pixel counts as dark when its brightness is below 0.5.
                        scuro(x, y) = bmp.GetPixel(x, y).GetBrightness() < 0.5
                    Next
                Next
            End If
            Return scuro
        End Function

        ''' <summary>The rings of pixel corners around the dark areas, simplified within toll.</summary>
        Public Shared Function Contorni(scuro As Boolean(,), toll As Double) As List(Of List(Of Point))
            Dim w = scuro.GetLength(0), h = scuro.GetLength(1)
            ' Positions outside the image count as not dark, so dark pixels on the image border
            ' still get their outer sides.
            Dim dentro = Function(x As Integer, y As Integer) x >= 0 AndAlso y >= 0 AndAlso x < w AndAlso y < h AndAlso scuro(x, y)
            ' sides with the dark pixel on their right (image axes), from start corner to end corner
            Dim uscite As New Dictionary(Of Point, List(Of Point))
            Dim aggiungi = Sub(a As Point, b As Point)
                               If Not uscite.ContainsKey(a) Then uscite(a) = New List(Of Point)
                               uscite(a).Add(b)
                           End Sub
            ' For each dark pixel, every side facing a light pixel or the image border becomes a
            ' directed edge between two corners. Sides shared by two dark pixels give none. A lone
            ' dark pixel at (0, 0) gives (0,0)→(1,0)→(1,1)→(0,1)→(0,0).
            For y = 0 To h - 1
                For x = 0 To w - 1
                    If Not scuro(x, y) Then Continue For
                    If Not dentro(x, y - 1) Then aggiungi(New Point(x, y), New Point(x + 1, y))
                    If Not dentro(x + 1, y) Then aggiungi(New Point(x + 1, y), New Point(x + 1, y + 1))
                    If Not dentro(x, y + 1) Then aggiungi(New Point(x + 1, y + 1), New Point(x, y + 1))
                    If Not dentro(x - 1, y) Then aggiungi(New Point(x, y + 1), New Point(x, y))
                Next
            Next
            Dim anelli As New List(Of List(Of Point))
            ' Traces rings until every edge is used. Each step takes the last exit of the current
            ' corner, removes it, and drops the corner once it has no exits left. Two dark pixels
            ' touching only at a corner give that corner two exits.
            While uscite.Count > 0
                Dim inizio = uscite.Keys.First()
                Dim anello As New List(Of Point)
                Dim p = inizio
                Do
                    anello.Add(p)
                    Dim lista = uscite(p)
                    Dim q = lista(lista.Count - 1)
                    lista.RemoveAt(lista.Count - 1)
                    If lista.Count = 0 Then uscite.Remove(p)
                    p = q
                Loop Until p = inizio OrElse Not uscite.ContainsKey(p)
                ' A negative toll is raised to 0.01, so corners in the middle of a straight run
                ' are still dropped rather than all kept.
                anelli.Add(Semplifica(anello, Math.Max(toll, 0.01)))
            End While
            Return anelli
        End Function

        ' Douglas-Peucker on the ring, split at its first point and at the point farthest from it.
        Private Shared Function Semplifica(anello As List(Of Point), toll As Double) As List(Of Point)
            ' A ring of up to three corners is kept as it is.
            If anello.Count < 4 Then Return anello
            ' Picks the corner farthest from corner 0 (squared distance); on a tie the lowest
            ' index wins.
            Dim lontano = Enumerable.Range(1, anello.Count - 1).OrderByDescending(Function(i) (anello(i).X - anello(0).X) ^ 2 + (anello(i).Y - anello(0).Y) ^ 2).First()
            ' The array has one slot more than the ring, for the repeated start point in chiuso.
            Dim tieni(anello.Count) As Boolean
            tieni(0) = True : tieni(lontano) = True
            ' Appending the start point lets the second half run from the farthest corner back to
            ' the start. Index Count is never returned.
            Dim chiuso = anello.Concat({anello(0)}).ToList()
            DP(chiuso, 0, lontano, toll, tieni)
            DP(chiuso, lontano, anello.Count, toll, tieni)
            ' Example: for the 1-pixel ring (0,0),(1,0),(1,1),(0,1), lontano is 2. The other two
            ' corners lie about 0.707 from the diagonal, so toll 0.5 keeps all four and toll 1
            ' keeps only (0,0) and (1,1).
            Return Enumerable.Range(0, anello.Count).Where(Function(i) tieni(i)).Select(Function(i) anello(i)).ToList()
        End Function

        Private Shared Sub DP(p As List(Of Point), a As Integer, b As Integer, toll As Double, tieni As Boolean())
            ' With no point between a and b there is nothing to drop.
            If b - a < 2 Then Return
            Dim dx = p(b).X - p(a).X, dy = p(b).Y - p(a).Y
            Dim l = Math.Sqrt(dx * dx + dy * dy)
            Dim peggiore = -1, dMax = 0.0
            For i = a + 1 To b - 1
                ' This is the perpendicular distance to the chord a–b (cross product divided by
                ' chord length). When a and b coincide, the distance to a is used instead.
                Dim d = If(l = 0, Math.Sqrt((p(i).X - p(a).X) ^ 2 + (p(i).Y - p(a).Y) ^ 2), Math.Abs(dy * (p(i).X - p(a).X) - dx * (p(i).Y - p(a).Y)) / l)
                If d > dMax Then dMax = d : peggiore = i
            Next
            ' When every point between a and b is within toll of the chord, none of them is marked
            ' and all are dropped.
            If dMax <= toll Then Return
            tieni(peggiore) = True
            DP(p, a, peggiore, toll, tieni)
            DP(p, peggiore, b, toll, tieni)
        End Sub

    End Class

End Namespace

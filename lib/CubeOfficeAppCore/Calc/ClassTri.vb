Namespace CubeOfficeAppCore

    ''' <summary>
    ''' Delaunay triangulation of points inside an outline, with break lines kept as triangle sides.
    ''' Arrays are 1-based (slot 0 unused). pq lists indexes into X/Y/Z: first the outline ring
    ''' (nContorno entries), then the closed runs (lengths in lungChiuse(1..)), then the open runs
    ''' (lengths in lungAperte(1..)). The closed runs (exclusion outlines, closed polylines inside) are
    ''' holes: no face is kept inside them. Face n of the result uses Tin slots 3n-2, 3n-1, 3n, clockwise.
    ''' </summary>
    Public Class ClassTri

        ''' <summary>
        ''' Reports progress as a percentage: up to 50 while points are inserted, then 50, then 80
        ''' once the break lines are forced, and 100 at the end.
        ''' </summary>
        Public Event ProgBar(ByVal v As Short)

        ''' <summary>
        ''' When not empty, the messages of a run are written to this file, replacing it; a failed
        ''' write is ignored.
        ''' </summary>
        Public FileLog As String = ""
        ''' <summary>
        ''' Only ever ORed with the log state, so once set it stays True for later calls on the same
        ''' instance.
        ''' </summary>
        Public ErroreTri As Boolean

        Private px As New List(Of Double), py As New List(Of Double)
        ''' <summary>
        ''' Triangles as three indexes into px/py, counter-clockwise; -1 to -3 name the enclosing
        ''' triangle's corners.
        ''' </summary>
        Private tri As New List(Of Integer())
        Private log As New List(Of String)

        ''' <summary>toll: distance under which two points are the same (0 gives 0.001).</summary>
        Public Function TriangolaPunti(X() As Double, Y() As Double, Z() As Double, pq() As Integer, nContorno As Integer,
                                       lungChiuse() As Integer, lungAperte() As Integer,
                                       ByRef TinX() As Double, ByRef TinY() As Double, ByRef TinZ() As Double, toll As Double) As Boolean
            If toll <= 0 Then toll = 0.001
            log.Clear()
            Dim n = X.GetUpperBound(0)
            ' unico(i): the index of the first point at the same place as point i
            Dim unico(n) As Integer
            ' Sorting by X means each point is compared only with earlier points within toll in X,
            ' walking back until the X gap exceeds toll. Example with toll 0.001: point 1 at (0,
            ' 0) and point 2 at (0.0005, 0.0002) give unico(2) = 1, so point 2 is left out and its
            ' sides go to point 1.
            Dim ordine = Enumerable.Range(1, n).OrderBy(Function(i) X(i)).ToArray()
            For a = 0 To ordine.Length - 1
                Dim i = ordine(a)
                unico(i) = i
                For b = a - 1 To 0 Step -1
                    Dim j = ordine(b)
                    If X(i) - X(j) > toll Then Exit For
                    If Math.Abs(Y(i) - Y(j)) <= toll Then
                        unico(i) = unico(j)
                        ' The point it is merged into keeps its own height; the clash is only
                        ' logged.
                        If Math.Abs(Z(i) - Z(j)) > toll Then log.Add(String.Format("Punti coincidenti con quote diverse: {0} {1} ({2:0.000} {3:0.000})", j, i, X(i), Y(i)))
                        Exit For
                    End If
                Next
            Next
            ' Only one point per place is triangulated.
            Dim usati = Enumerable.Range(1, n).Where(Function(i) unico(i) = i).ToList()
            ' Fewer than three distinct places, or an outline under three points, logs a message
            ' and returns False before TinX/TinY/TinZ are touched.
            If usati.Count < 3 OrElse nContorno < 3 Then
                log.Add("Punti insufficienti per la triangolazione")
                ScriviLog()
                Return False
            End If

            ' Fills tri with the unconstrained Delaunay triangulation of usati.
            Triangola(X, Y, usati)
            RaiseEvent ProgBar(50)

            ' Sides are mapped through unico so they join triangulated points; a side between two
            ' coincident points becomes a-a and is skipped below.
            Dim lati As New List(Of Integer())
            For k = 1 To nContorno
                ' The last outline point is joined back to the first.
                lati.Add({unico(pq(k)), unico(pq(If(k = nContorno, 1, k + 1)))})
            Next
            ' pos walks pq past the outline, one run at a time, closed runs first.
            Dim pos = nContorno + 1
            Dim buchi As New List(Of CubeDoc.Types.co2d())
            For Each lunghezze In {lungChiuse, lungAperte}
                If lunghezze Is Nothing Then Continue For
                For r = 1 To lunghezze.GetUpperBound(0)
                    ' A closed run of three or more points that fits within pq becomes a hole
                    ' ring, with an empty slot 0 to match the 1-based rings given to PtoInside.
                    If lunghezze Is lungChiuse AndAlso lunghezze(r) >= 3 AndAlso pos + lunghezze(r) - 1 <= pq.GetUpperBound(0) Then
                        buchi.Add({New CubeDoc.Types.co2d()}.Concat(Enumerable.Range(pos, lunghezze(r)).Select(Function(k) New CubeDoc.Types.co2d(X(pq(k)), Y(pq(k))))).ToArray())
                    End If
                    ' Consecutive points of a run become sides; zero entries and steps past the
                    ' end of pq are skipped.
                    For k = pos To pos + lunghezze(r) - 2
                        If k + 1 <= pq.GetUpperBound(0) AndAlso pq(k) > 0 AndAlso pq(k + 1) > 0 Then lati.Add({unico(pq(k)), unico(pq(k + 1))})
                    Next
                    pos += lunghezze(r)
                Next
            Next
            ' A side that can't be forced is logged but the run goes on, so faces may then cross
            ' it.
            For Each l In lati
                If l(0) <> l(1) AndAlso Not ForzaLato(l(0), l(1)) Then
                    log.Add(String.Format("Linea di rottura non rispettata: {0} - {1}", l(0), l(1)))
                End If
            Next
            RaiseEvent ProgBar(80)

            Dim anello(nContorno) As CubeDoc.Types.co2d
            For k = 1 To nContorno
                anello(k) = New CubeDoc.Types.co2d(X(pq(k)), Y(pq(k)))
            Next
            ' A triangle is kept when it has no corner of the enclosing triangle, its centroid is
            ' inside the outline and in no hole; its second and third corners are swapped to turn
            ' it clockwise.
            Dim tenuti = tri.Where(Function(t) t.All(Function(v) v > 0) AndAlso
                CubeDoc.CubeGeomUtils.PtoInside(anello, nContorno, (X(t(0)) + X(t(1)) + X(t(2))) / 3, (Y(t(0)) + Y(t(1)) + Y(t(2))) / 3, 0, False) = CubeDoc.CubeGeomUtils.OUTTEST.INSIDE AndAlso
                Not buchi.Any(Function(b) CubeDoc.CubeGeomUtils.PtoInside(b, b.Length - 1, (X(t(0)) + X(t(1)) + X(t(2))) / 3, (Y(t(0)) + Y(t(1)) + Y(t(2))) / 3, 0, False) = CubeDoc.CubeGeomUtils.OUTTEST.INSIDE)).Select(Function(t) {t(0), t(2), t(1)}).ToList()
            ' 3 * count + 1 slots, slot 0 unused.
            ReDim TinX(3 * tenuti.Count) : ReDim TinY(3 * tenuti.Count) : ReDim TinZ(3 * tenuti.Count)
            For f = 1 To tenuti.Count
                For v = 0 To 2
                    ' Face f, corner v goes to slot 3f-2+v: face 2 fills slots 4, 5 and 6.
                    TinX(3 * f - 2 + v) = X(tenuti(f - 1)(v))
                    TinY(3 * f - 2 + v) = Y(tenuti(f - 1)(v))
                    TinZ(3 * f - 2 + v) = Z(tenuti(f - 1)(v))
                Next
            Next
            RaiseEvent ProgBar(100)
            ScriviLog()
            ' False when no face survives, even with nothing logged.
            Return tenuti.Count > 0
        End Function

        Private Sub ScriviLog()
            ErroreTri = ErroreTri OrElse log.Count > 0
            If log.Count > 0 AndAlso FileLog <> "" Then
                Try
                    IO.File.WriteAllLines(FileLog, log)
                Catch ex As Exception
                End Try
            End If
        End Sub

        ' Bowyer-Watson. Point k of px/py is point k of X/Y; slots -1..-3 are the enclosing triangle,
        ' held at the end of the lists and named by negative numbers.
        Private Sub Triangola(X() As Double, Y() As Double, usati As List(Of Integer))
            ' Whole copies keep the numbering, so px(k) is X(k).
            px = X.ToList() : py = Y.ToList()
            Dim minX = usati.Min(Function(i) X(i)), maxX = usati.Max(Function(i) X(i))
            Dim minY = usati.Min(Function(i) Y(i)), maxY = usati.Max(Function(i) Y(i))
            ' The enclosing triangle reaches 20 times the larger extent past the centre, so every
            ' point lies well inside it; the +1 keeps d above zero.
            Dim d = Math.Max(maxX - minX, maxY - minY) * 20 + 1
            Dim cx = (minX + maxX) / 2, cy = (minY + maxY) / 2
            ' Corners -1, -2, -3 are bottom left, bottom right and top, which is
            ' counter-clockwise.
            super = {cx - d, cy - d, cx + d, cy - d, cx, cy + d}
            tri.Clear()
            tri.Add({-1, -2, -3})
            Dim fatti = 0
            For Each p In usati
                ' Triangles whose circumcircle holds the new point are removed.
                Dim cattivi = tri.Where(Function(t) NelCerchio(t, PX_(p), PY_(p))).ToList()
                Dim bordo As New List(Of Integer())
                For Each t In cattivi
                    For e = 0 To 2
                        Dim a = t(e), b = t((e + 1) Mod 3)
                        ' Adjacent triangles run a shared side in opposite directions, so a side
                        ' a-b of a removed triangle is on the cavity border only if no other
                        ' removed triangle has b-a.
                        If Not cattivi.Any(Function(u) u IsNot t AndAlso HaLato(u, b, a)) Then bordo.Add({a, b})
                    Next
                Next
                tri.RemoveAll(Function(t) cattivi.Contains(t))
                For Each e In bordo
                    ' Each border side keeps its direction and p lies inside the cavity, so the
                    ' new triangles stay counter-clockwise.
                    tri.Add({e(0), e(1), p})
                Next
                fatti += 1
                If fatti Mod 200 = 0 Then RaiseEvent ProgBar(CShort(50 * fatti \ usati.Count))
            Next
        End Sub

        Private super As Double()

        Private Function PX_(i As Integer) As Double
            ' Corner -k reads super(2k-2) and super(2k-1): -2 gives super(2) and super(3).
            Return If(i > 0, px(i), super(2 * (-i - 1)))
        End Function

        Private Function PY_(i As Integer) As Double
            Return If(i > 0, py(i), super(2 * (-i - 1) + 1))
        End Function

        ''' <summary>
        ''' Directed test, a then b in the triangle's cyclic order; callers check both orders for an
        ''' undirected side.
        ''' </summary>
        Private Shared Function HaLato(t As Integer(), a As Integer, b As Integer) As Boolean
            For e = 0 To 2
                If t(e) = a AndAlso t((e + 1) Mod 3) = b Then Return True
            Next
            Return False
        End Function

        ' Triangles are kept counter-clockwise.
        Private Function NelCerchio(t As Integer(), x As Double, y As Double) As Boolean
            Dim ax = PX_(t(0)) - x, ay = PY_(t(0)) - y
            Dim bx = PX_(t(1)) - x, by = PY_(t(1)) - y
            Dim cx = PX_(t(2)) - x, cy = PY_(t(2)) - y
            ' In-circle determinant with the point moved to the origin; for a counter-clockwise
            ' triangle it is positive when the point is strictly inside the circumcircle.
            Dim det = (ax * ax + ay * ay) * (bx * cy - cx * by) - (bx * bx + by * by) * (ax * cy - cx * ay) + (cx * cx + cy * cy) * (ax * by - bx * ay)
            Return det > 0
        End Function

        ''' <summary>
        ''' Twice the signed area of a, b, c: positive when c lies left of the line from a to b.
        ''' </summary>
        Private Function Orient(a As Integer, b As Integer, c As Integer) As Double
            Return (PX_(b) - PX_(a)) * (PY_(c) - PY_(a)) - (PY_(b) - PY_(a)) * (PX_(c) - PX_(a))
        End Function

        Private Function Attraversa(p As Integer, q As Integer, a As Integer, b As Integer) As Boolean
            ' Sides sharing an end never count as crossing; strict signs also ignore touching and
            ' collinear cases.
            If p = a OrElse p = b OrElse q = a OrElse q = b Then Return False
            Return Math.Sign(Orient(a, b, p)) * Math.Sign(Orient(a, b, q)) < 0 AndAlso Math.Sign(Orient(p, q, a)) * Math.Sign(Orient(p, q, b)) < 0
        End Function

        ' Flips the sides crossing a-b until a-b is a side (Sloan); False when it can't be made one.
        Private Function ForzaLato(a As Integer, b As Integer) As Boolean
            ' Capped at ten times the triangle count so a cycle of flips can't loop forever.
            For giro = 1 To 10 * tri.Count
                If tri.Any(Function(t) HaLato(t, a, b) OrElse HaLato(t, b, a)) Then Return True
                Dim girato = False
                For Each t In tri
                    For e = 0 To 2
                        Dim p = t(e), q = t((e + 1) Mod 3)
                        If Not Attraversa(p, q, a, b) Then Continue For
                        ' The triangle beyond p-q holds that side in reverse.
                        Dim u = tri.FirstOrDefault(Function(s) HaLato(s, q, p))
                        If u Is Nothing Then Continue For
                        Dim r = t((e + 2) Mod 3), s2 = u.First(Function(v) v <> p AndAlso v <> q)
                        ' Flip only when r-s2 crosses p-q, so the two triangles form a convex
                        ' quadrilateral; otherwise the new pair would overlap.
                        If Orient(r, s2, p) * Orient(r, s2, q) >= 0 Then Continue For
                        tri.Remove(t) : tri.Remove(u)
                        tri.Add({r, p, s2}) : tri.Add({s2, q, r})
                        girato = True
                        ' tri has changed, so the scan restarts from the top instead of going on
                        ' over a modified list.
                        Exit For
                    Next
                    If girato Then Exit For
                Next
                ' No crossing side could be flipped.
                If Not girato Then Return False
            Next
            Return False
        End Function

    End Class

End Namespace

Imports CubeDoc.Types

Namespace CubeDoc

    ''' <summary>
    ''' A parcel outline. vertex and ColTl run 0..NumV; the vertices are 1..NumV (index 0 unused).
    ''' StriPunti lists the survey points on the vertices and AreeInterne the inner outlines, "|" separated.
    ''' Tipo 0 (TipoContorno.Deleted) marks a deleted outline.
    ''' </summary>
    Public Class Contorno
        ''' <summary>
        ''' IsDeleted compares this with TipoContorno.Deleted; a deleted outline keeps its slot and
        ''' is skipped by the name lookup, the selection test and the bounds.
        ''' </summary>
        Public Tipo As Short
        Public layer As Short
        Public sel As Boolean
        ''' <summary>
        ''' Highest vertex index: the undo stream writes and reads NumV + 1 entries of vertex and
        ''' ColTl, so both arrays must hold at least that many.
        ''' </summary>
        Public NumV As Integer
        Public vertex As co3d() = New co3d(0) {}
        Public ColTl As Short() = New Short(0) {}
        Public StriPunti As String = ""
        Public Nome As String = ""
        Public SupCens As Double
        Public SupCensEsposta As Double
        Public Perimetro As Double
        Public PerimetroInclinato As Double
        Public Ditta As Short
        Public RA As Double
        Public RD As Double
        Public Qualita As String = ""
        Public Classe As Short
        Public idLibretto As Integer
        Public Madre As String = ""
        Public AreeInterne As String = ""
        Public PhotoCT As String = ""
        Public Proprietario As String = ""
        Public Località As String = ""
        Public Nota1 As String = ""
        Public Nota2 As String = ""
        ''' <summary>
        ''' Taken from CubeContorni.LastUID when created by AddNewContorno_AutoUID; saved and
        ''' restored with the undo data.
        ''' </summary>
        Public UID As Long

        Public Function IsDeleted() As Boolean
            Return Tipo = TipoContorno.Deleted
        End Function

        ''' <summary>
        ''' The field order and types written here are the stream format, and ReadDataFromUndoStream
        ''' reads them back in the same order, so a field added or moved in one method must change
        ''' in both. BinaryWriter.Write(String) throws on Nothing, so none of the ten strings may be
        ''' Nothing.
        ''' </summary>
        Public Sub WriteDataToUndoStream(w As IO.BinaryWriter)
            w.Write(Tipo) : w.Write(layer) : w.Write(sel) : w.Write(NumV)
            ' Slot 0 is written too, so the round trip restores the arrays in full; with NumV = 3
            ' this writes four records, each of three doubles and a Short.
            For i = 0 To NumV
                w.Write(vertex(i).x) : w.Write(vertex(i).y) : w.Write(vertex(i).z) : w.Write(ColTl(i))
            Next
            For Each t In {StriPunti, Nome, Qualita, Madre, AreeInterne, PhotoCT, Proprietario, Località, Nota1, Nota2}
                w.Write(t)
            Next
            For Each d In {SupCens, SupCensEsposta, Perimetro, PerimetroInclinato, RA, RD}
                w.Write(d)
            Next
            w.Write(Ditta) : w.Write(Classe) : w.Write(idLibretto) : w.Write(UID)
        End Sub

        Public Sub ReadDataFromUndoStream(r As IO.BinaryReader)
            Tipo = r.ReadInt16() : layer = r.ReadInt16() : sel = r.ReadBoolean() : NumV = r.ReadInt32()
            ' ReDim gives both arrays exactly NumV + 1 slots, whatever their sizes were before.
            ReDim vertex(NumV) : ReDim ColTl(NumV)
            For i = 0 To NumV
                ' VB evaluates the three ReadDouble arguments left to right, which matches the x,
                ' y, z order of the writer.
                vertex(i) = New co3d(r.ReadDouble(), r.ReadDouble(), r.ReadDouble()) : ColTl(i) = r.ReadInt16()
            Next
            StriPunti = r.ReadString() : Nome = r.ReadString() : Qualita = r.ReadString() : Madre = r.ReadString() : AreeInterne = r.ReadString()
            PhotoCT = r.ReadString() : Proprietario = r.ReadString() : Località = r.ReadString() : Nota1 = r.ReadString() : Nota2 = r.ReadString()
            SupCens = r.ReadDouble() : SupCensEsposta = r.ReadDouble() : Perimetro = r.ReadDouble() : PerimetroInclinato = r.ReadDouble() : RA = r.ReadDouble() : RD = r.ReadDouble()
            Ditta = r.ReadInt16() : Classe = r.ReadInt16() : idLibretto = r.ReadInt32() : UID = r.ReadInt64()
        End Sub

        Public Function HasInternArea(nome As String) As Boolean
            ' This is an exact whole-name match against the "|" separated entries, so a name that
            ' is only part of an entry does not match.
            Return AreeInterne.Split("|"c).Contains(nome)
        End Function

        ''' <summary>True when the point P is one of the outline's vertex points (by name in StriPunti).</summary>
        Public Function HasAVertexOnTopoPts(P As CubePuntoTopo) As Boolean
            ' The empty-name check stops an unnamed point from matching the empty element that
            ' Split returns for an empty StriPunti or one ending in "|".
            Return P IsNot Nothing AndAlso P.Nome <> "" AndAlso StriPunti.Split("|"c).Contains(P.Nome)
        End Function
    End Class

    ''' <summary>The outlines, indexed 1..GetCount.</summary>
    Public Class CubeContorni
        Inherits CubeList(Of Contorno)

        ''' <summary>
        ''' It is only ever incremented, so the UID of a deleted or cut outline is not handed out
        ''' again while this value is kept.
        ''' </summary>
        Public LastUID As Long
        ''' <summary>
        ''' Set by the CubeBaseDocument constructor; while it is Nothing, new outlines keep layer 0.
        ''' </summary>
        Friend Doc As CubeBaseDocument

        ''' <summary>
        ''' Tells the CubeList base that indices start at 1, the convention that ContornoByIndex and
        ''' the lookups below follow.
        ''' </summary>
        Protected Overrides ReadOnly Property Base1 As Boolean
            Get
                Return True
            End Get
        End Property

        Public Function ContornoByIndex(i As Integer) As Contorno
            Return ItemAt(i)
        End Function

        ''' <summary>
        ''' LastUID is raised before use, so the first outline gets UID 1. Tipo is left at 0, the
        ''' value the class summary gives as deleted, so the caller sets a type before the outline
        ''' counts as live.
        ''' </summary>
        Public Function AddNewContorno_AutoUID() As Contorno
            LastUID += 1
            Dim c As New Contorno With {.UID = LastUID}
            If Doc IsNot Nothing Then c.layer = Doc.GetActiveLayerIndex()
            Items.Add(c)
            Return c
        End Function

        Public Function ContornoIndexByContornoRef(c As Contorno) As Integer
            ' IndexOf gives -1 for an outline that is not in the list, so the result is then 0,
            ' the same "none" value that IndexByName returns.
            Return Items.IndexOf(c) + 1
        End Function

        Public Sub DeleteAllContorniAfterIndex(idx As Integer)
            DeleteAfter(idx)
        End Sub

        ''' <summary>Index of the live outline with this name, 0 when none.</summary>
        Public Function IndexByName(nome As String) As Integer
            ' The loop walks 1-based indices over the 0-based Items. The first live match wins, so
            ' when two live outlines share a name the lower index is returned.
            For i = 1 To Items.Count
                If Not Items(i - 1).IsDeleted() AndAlso Items(i - 1).Nome = nome Then Return i
            Next
            Return 0
        End Function

        Public Function ExistsContornoByName(nome As String) As Boolean
            Return IndexByName(nome) > 0
        End Function

        Public Function IsAnyContornoSelected() As Boolean
            ' A deleted outline whose sel flag is still set does not count.
            Return Items.Any(Function(c) c.sel AndAlso Not c.IsDeleted())
        End Function

        Public Function Get3DLimits() As coRect3d
            Dim r As coRect3d
            r.SetAllNaNs()
            For Each c In Items
                If c.IsDeleted() Then Continue For
                ' Vertex 0 is unused, and the Min bound keeps the loop inside the array when NumV
                ' is larger than vertex allows: with NumV 5 and a vertex array of length 4, only
                ' vertices 1..3 are added.
                For i = 1 To Math.Min(c.NumV, c.vertex.Length - 1)
                    r.Add(c.vertex(i))
                Next
            Next
            Return r
        End Function
    End Class

    ''' <summary>The images placed in the plan, indexed 1..GetCount.</summary>
    Public Class CubeEntRaster
        Inherits CubeList(Of RasterImage)

        ''' <summary>
        ''' Set by the CubeBaseDocument constructor; while it is Nothing, new images keep their
        ''' default layer.
        ''' </summary>
        Friend Doc As CubeBaseDocument

        Protected Overrides ReadOnly Property Base1 As Boolean
            Get
                Return True
            End Get
        End Property

        Public Function EntRasterByIndex(i As Integer) As RasterImage
            Return ItemAt(i)
        End Function

        ''' <summary>A new image on the active layer, as a new entity (layer 0 is a deleted image).</summary>
        Public Function AddNewEntRaster() As RasterImage
            ' The image starts without a bitmap; Get3DLimits counts it only once Bmp is set and
            ' its layer is not 0.
            Dim r As New RasterImage
            If Doc IsNot Nothing Then r.Layer = Doc.GetActiveLayerIndex()
            Items.Add(r)
            Return r
        End Function

        Public Sub DeleteAllEntRasterAfterIndex(idx As Integer)
            ' Items is 0-based, so starting at position idx covers exactly the images past 1-based
            ' index idx that DeleteAfter is asked to cut. With idx 2 and five images, positions
            ' 2..4 (images 3..5) are disposed. Max guards against a negative idx.
            For i = Math.Max(idx, 0) To Items.Count - 1
                ' Each bitmap is disposed before its entry is removed, because after removal
                ' nothing here holds it any more.
                If Items(i).Bmp IsNot Nothing Then Items(i).Bmp.Dispose()
            Next
            DeleteAfter(idx)
        End Sub

        Public Sub DisposeAllBitmaps()
            For Each r In Items
                If r.Bmp IsNot Nothing Then r.Bmp.Dispose()
                ' Setting Bmp to Nothing makes Get3DLimits treat the image as unloaded; the
                ' entries themselves stay in the list.
                r.Bmp = Nothing
            Next
        End Sub

        ''' <summary>The box of the placed images whose bitmap is loaded.</summary>
        Public Function Get3DLimits() As coRect3d
            Dim b As coRect3d
            b.SetAllNaNs()
            For Each r In Items
                If r.Bmp Is Nothing OrElse r.Layer = 0 Then Continue For
                b.Add(r.Origine.x, r.Origine.y, 0)
                ' The far corner is the origin plus the pixel size times the scale: a 1000 x 500
                ' bitmap at scale 0.1 spans 100 x 50 from Origine. z is always 0.
                b.Add(r.Origine.x + r.Bmp.Width * r.FattScalaX, r.Origine.y + r.Bmp.Height * r.FattScalaY, 0)
            Next
            Return b
        End Function
    End Class

    ''' <summary>Point-in-polygon and triangle tests on plan coordinates.</summary>
    Public NotInheritable Class CubeGeomUtils

        ''' <summary>
        ''' PtoInside returns these values as an Integer; note that OUTSIDE is 1, not 0.
        ''' </summary>
        Public Enum OUTTEST
            OUTSIDE = 1
            ONVERTEX = 2
            ONEDGE = 3
            INSIDE = 4
        End Enum

        ''' <summary>Where (x, y) lies against the ring v(1..n); within tol of a vertex or side counts as on it
        ''' (as INSIDE when boundaryInside).</summary>
        Public Shared Function PtoInside(v As co2d(), n As Integer, x As Double, y As Double, tol As Double, boundaryInside As Boolean) As Integer
            ' Copies v(1..n) and skips v(0), which matches 1-based vertex arrays such as
            ' Contorno.vertex.
            Dim pts As New List(Of co2d)
            For i = 1 To n
                pts.Add(v(i))
            Next
            Return Test(pts, x, y, tol, boundaryInside)
        End Function

        ''' <summary>As above on the ring v(0..Count-1).</summary>
        Public Shared Function PtoInside(v As List(Of co3d), x As Double, y As Double, tol As Double, boundaryInside As Boolean) As Integer
            ' as_co2d drops z, and the list is read from index 0.
            Return Test(v.Select(Function(p) p.as_co2d()).ToList(), x, y, tol, boundaryInside)
        End Function

        Private Shared Function Test(pts As List(Of co2d), x As Double, y As Double, tol As Double, boundaryInside As Boolean) As Integer
            Dim n = pts.Count
            ' Fewer than three points enclose no area, so the point is reported as outside.
            If n < 3 Then Return OUTTEST.OUTSIDE
            Dim edge = OUTTEST.OUTSIDE
            For i = 0 To n - 1
                ' The Mod closes the ring by joining the last point back to the first.
                Dim a = pts(i), b = pts((i + 1) Mod n)
                ' The vertex test is a square of half-side tol, not a circle, and it ends the
                ' loop. A later vertex match therefore still overrides an ONEDGE found on an
                ' earlier side.
                If Math.Abs(a.x - x) <= tol AndAlso Math.Abs(a.y - y) <= tol Then edge = OUTTEST.ONVERTEX : Exit For
                If DistToSegment(x, y, a, b) <= tol Then edge = OUTTEST.ONEDGE
            Next
            ' A point within tol of the boundary is settled here and never reaches the crossing
            ' test.
            If edge <> OUTTEST.OUTSIDE Then Return If(boundaryInside, OUTTEST.INSIDE, edge)
            Dim inside = False
            For i = 0 To n - 1
                Dim a = pts(i), b = pts((i + 1) Mod n)
                ' Ray casting towards +x: each side that straddles the horizontal through y and
                ' crosses it to the right of x flips the state. The straddle test excludes
                ' horizontal sides, so b.y - a.y is never 0. For the square
                ' (0,0),(10,0),(10,10),(0,10) and the point (5,5), only the side at x = 10 crosses
                ' to the right, giving one flip and INSIDE.
                If (a.y > y) <> (b.y > y) AndAlso x < (b.x - a.x) * (y - a.y) / (b.y - a.y) + a.x Then inside = Not inside
            Next
            Return If(inside, OUTTEST.INSIDE, OUTTEST.OUTSIDE)
        End Function

        Private Shared Function DistToSegment(x As Double, y As Double, a As co2d, b As co2d) As Double
            Dim dx = b.x - a.x, dy = b.y - a.y
            Dim l2 = dx * dx + dy * dy
            ' t is the projection of the point onto the segment, clamped to 0..1 so the nearest
            ' point stays between a and b; a zero-length segment uses a. For a (0,0), b (10,0) and
            ' the point (15,3), t = 1.5 is clamped to 1, giving a distance of sqrt(25 + 9) ≈ 5.83.
            Dim t = If(l2 = 0, 0, Math.Max(0, Math.Min(1, ((x - a.x) * dx + (y - a.y) * dy) / l2)))
            Return Math.Sqrt((a.x + t * dx - x) ^ 2 + (a.y + t * dy - y) ^ 2)
        End Function

        ''' <summary>True when (px, py) is inside or on the triangle (x1,y1)-(x2,y2)-(x3,y3).</summary>
        Public Shared Function PointInsideTriangle(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, px As Double, py As Double) As Boolean
            ' Each d is the side of one edge the point lies on; mixed signs mean the point is
            ' outside. A zero is neither sign, so a point on a side or a vertex counts as inside,
            ' and the test works for either winding order.
            Dim d1 = (px - x2) * (y1 - y2) - (x1 - x2) * (py - y2)
            Dim d2 = (px - x3) * (y2 - y3) - (x2 - x3) * (py - y3)
            Dim d3 = (px - x1) * (y3 - y1) - (x3 - x1) * (py - y1)
            Dim hasNeg = d1 < 0 OrElse d2 < 0 OrElse d3 < 0
            Dim hasPos = d1 > 0 OrElse d2 > 0 OrElse d3 > 0
            Return Not (hasNeg AndAlso hasPos)
        End Function
    End Class

End Namespace

Namespace CubeDoc.Types

    ''' <summary>
    ''' A drawing entity of the plan. Vertices 1..Num are the geometry; vertex 0 and, for some types,
    ''' vertex 2 (arc, circle, text) or vertices 10..12 (dimension) carry parameters (see IsSpecialVertex).
    ''' Tipo 0 marks a deleted entity: the list keeps it so that indices stay valid.
    ''' </summary>
    Public Class Disegno
        Public Tipo As Short
        Public Layer As Short
        Public Colore As Integer = -1
        Public TipoLin As Integer = -1
        Public Spessore As Integer = -1
        Public Flags As Short
        Public Sel As Boolean
        Public NumBlocco As Integer
        Public Stri As String = ""
        Public StriNomi As String = ""
        Public UID As Long
        ''' <summary>The vertices, 0..Num.</summary>
        Public VertexCoords As co3d() = New co3d(0) {}

        Friend Owner As CubeEntDisPianta

        Public Enum TypePoly As Short
            POLYLINE = 0
            POLYGON = 1
        End Enum

        Public Enum TypeFlags As Short
            Aperta = 0
            Chiusa = 1
            Quota = 2
        End Enum

        Public Class createPointsParams
            ''' <summary>Number of equal parts (n - 1 inner points), or 0 to use mStep.</summary>
            Public n As Double
            ''' <summary>Distance between points along the entity.</summary>
            Public mStep As Double
            Public points As New List(Of co3d)
        End Class

        Public Property EntityType As EntityTypeEnum
            Get
                Return CType(Tipo, EntityTypeEnum)
            End Get
            Set(value As EntityTypeEnum)
                Tipo = value
            End Set
        End Property

        Public Function get_VertexCoords(i As Integer) As co3d
            Return VertexCoords(i)
        End Function

        Public Sub set_VertexCoords(i As Integer, p As co3d)
            VertexCoords(i) = p
        End Sub

        Public ReadOnly Property Num As Integer
            Get
                Return VertexCoords.Length - 1
            End Get
        End Property

        Public ReadOnly Property VertexCount As Integer
            Get
                Return Num
            End Get
        End Property

        Public Function GetVertexCount() As Integer
            Return Num
        End Function

        Public Function IsDeleted() As Boolean
            Return Tipo = EntityTypeEnum.Nullo
        End Function

        Public Sub SetVertexCount(n As Integer, Optional preserve As Boolean = True)
            If n < 0 Then n = 0
            If preserve Then
                ReDim Preserve VertexCoords(n)
            Else
                ReDim VertexCoords(n)
            End If
        End Sub

        Public Sub SetVertexCoords(i As Integer, p As co3d)
            VertexCoords(i) = p
        End Sub

        Public Sub SetVertexCoords(i As Integer, x As Double, y As Double, z As Double)
            VertexCoords(i) = New co3d(x, y, z)
        End Sub

        Public Sub SetVertexCoord(i As Integer, p As co3d)
            VertexCoords(i) = p
        End Sub

        Public Sub SetVertexX(i As Integer, v As Double)
            VertexCoords(i).x = v
        End Sub

        Public Sub SetVertexY(i As Integer, v As Double)
            VertexCoords(i).y = v
        End Sub

        Public Sub SetVertexZ(i As Integer, v As Double)
            VertexCoords(i).z = v
        End Sub

        Public Function GetVertexY(i As Integer) As Double
            Return VertexCoords(i).y
        End Function

        Public Function GetVertexZ(i As Integer) As Double
            Return VertexCoords(i).z
        End Function

        ''' <summary>Copies count vertices from index srcStart to dest(destStart...).</summary>
        Public Sub CopyVerticesTo(srcStart As Integer, dest As co3d(), destStart As Integer, count As Integer)
            Array.Copy(VertexCoords, srcStart, dest, destStart, count)
        End Sub

        ''' <summary>Copies src(0..count-1) over vertices 0..count-1, growing the entity if needed.</summary>
        Public Sub CopyVerticesFrom(src As co3d(), count As Integer)
            If count - 1 > Num Then SetVertexCount(count - 1, True)
            Array.Copy(src, 0, VertexCoords, 0, count)
        End Sub

        ''' <summary>Moves count vertices from index fromIdx to index toIdx (overlap safe).</summary>
        Public Sub ShiftVertices(fromIdx As Integer, toIdx As Integer, count As Integer)
            If count <= 0 Then Return
            If toIdx + count - 1 > Num Then SetVertexCount(toIdx + count - 1, True)
            Array.Copy(VertexCoords, fromIdx, VertexCoords, toIdx, count)
        End Sub

        ''' <summary>True for a vertex that holds parameters, not a position.</summary>
        Public Function IsSpecialVertex(i As Integer) As Boolean
            If i = 0 Then Return True
            Select Case Tipo
                Case EntityTypeEnum.Arco, EntityTypeEnum.Cerchio, EntityTypeEnum.Testo
                    Return i = 2
                Case EntityTypeEnum.Quotatura
                    Return i >= 10
            End Select
            Return False
        End Function

        Public Sub TranslateVertices(dx As Double, dy As Double, dz As Double)
            For i = 1 To Num
                If Not IsSpecialVertex(i) Then
                    VertexCoords(i).x += dx
                    VertexCoords(i).y += dy
                    VertexCoords(i).z += dz
                End If
            Next
        End Sub

        ''' <summary>Plan length of vertices 1..Num; closed adds the segment back to vertex 1.</summary>
        Public Function LunghezzaSpezzata(closed As Boolean) As Double
            Dim l As Double = 0
            For i = 1 To Num - 1
                l += Dist2D(VertexCoords(i), VertexCoords(i + 1))
            Next
            If closed AndAlso Num > 2 Then l += Dist2D(VertexCoords(Num), VertexCoords(1))
            Return l
        End Function

        ''' <summary>
        ''' Plan area of the ring 1..Num (shoelace, absolute) and its perimeter with the closing side.
        ''' A non-zero (PaggX, PaggY) is added as one more vertex.
        ''' </summary>
        Public Function AreaPoligono(Optional ByRef Perimetro As Double = 0, Optional PaggX As Double = 0, Optional PaggY As Double = 0) As Double
            Dim v As New List(Of co3d)
            For i = 1 To Num
                v.Add(VertexCoords(i))
            Next
            If PaggX <> 0 OrElse PaggY <> 0 Then v.Add(New co3d(PaggX, PaggY, 0))
            Perimetro = 0
            If v.Count < 2 Then Return 0
            Dim a As Double = 0
            For i = 0 To v.Count - 1
                Dim j = (i + 1) Mod v.Count
                a += (v(j).x - v(i).x) * (v(j).y + v(i).y) / 2
                Perimetro += Dist2D(v(i), v(j))
            Next
            Return Math.Abs(a)
        End Function

        ''' <summary>Area of the triangle 1-2-3: projected on the plan (signed) and real in space.</summary>
        Public Sub AreaFaccia3D(ByRef AreaProiez As Double, ByRef AreaReal As Double)
            AreaProiez = 0
            For i = 1 To 3
                Dim j = If(i = 3, 1, i + 1)
                AreaProiez += (VertexCoords(j).y + VertexCoords(i).y) * (VertexCoords(j).x - VertexCoords(i).x) / 2
            Next
            Dim a = VertexCoords(1).Dist3D(VertexCoords(2)), b = VertexCoords(2).Dist3D(VertexCoords(3)), c = VertexCoords(3).Dist3D(VertexCoords(1))
            Dim s = (a + b + c) / 2
            AreaReal = Math.Sqrt(Math.Max(0, s * (s - a) * (s - b) * (s - c)))
        End Sub

        ''' <summary>Points along the plan path 1..Num (closed when Flags is not 0): n equal parts or every mStep.</summary>
        Public Sub createPointsfromEntity(p As createPointsParams)
            p.points.Clear()
            Dim closed = Flags <> 0 AndAlso Num > 2
            Dim total = LunghezzaSpezzata(closed)
            If total <= 0 Then Return
            Dim stepLen As Double
            If p.n > 0 Then stepLen = total / p.n Else stepLen = p.mStep
            If stepLen <= 0 Then Return
            Dim ring As New List(Of co3d)
            For i = 1 To Num
                ring.Add(VertexCoords(i))
            Next
            If closed Then ring.Add(VertexCoords(1))
            Dim target = stepLen, walked = 0.0
            For i = 0 To ring.Count - 2
                Dim a = ring(i), b = ring(i + 1)
                Dim seg = Dist2D(a, b)
                While seg > 0 AndAlso target <= walked + seg + 0.000000001 AndAlso target < total - 0.000000001
                    Dim t = (target - walked) / seg
                    p.points.Add(New co3d(a.x + (b.x - a.x) * t, a.y + (b.y - a.y) * t, a.z + (b.z - a.z) * t))
                    target += stepLen
                End While
                walked += seg
            Next
        End Sub

        Public Function CloneEx(newType As EntityTypeEnum) As Disegno
            Dim c = CloneExNoAddToEntityList(newType)
            If Owner IsNot Nothing Then Owner.AddExisting(c)
            Return c
        End Function

        ''' <summary>A copy with its own vertices, of type newType (0 keeps the type), not in any list.</summary>
        Public Function CloneExNoAddToEntityList(newType As EntityTypeEnum) As Disegno
            Dim t As Short = If(newType = 0, Tipo, CShort(newType))
            Dim c = Disegno.Create(t)
            c.Layer = Layer : c.Colore = Colore : c.TipoLin = TipoLin : c.Spessore = Spessore
            c.Flags = Flags : c.NumBlocco = NumBlocco : c.Stri = Stri : c.StriNomi = StriNomi
            c.VertexCoords = CType(VertexCoords.Clone(), co3d())
            CopyExtraTo(c)
            Return c
        End Function

        Protected Overridable Sub CopyExtraTo(c As Disegno)
        End Sub

        ''' <summary>The class that holds entities of type t.</summary>
        Public Shared Function Create(t As Short) As Disegno
            Dim d As Disegno
            Select Case t
                Case EntityTypeEnum.Polilinea : d = New PolylineEntity
                Case EntityTypeEnum.Campitura : d = New HatchEntity
                Case EntityTypeEnum.Testo : d = New TextEntity
                Case EntityTypeEnum.Quotatura : d = New DimEntity
                Case EntityTypeEnum.QuotaAltimetrica : d = New ZDimensionEntity
                Case Else : d = New Disegno
            End Select
            d.Tipo = t
            Return d
        End Function

        Friend Shared Function Dist2D(a As co3d, b As co3d) As Double
            Return Math.Sqrt((b.x - a.x) ^ 2 + (b.y - a.y) ^ 2)
        End Function
    End Class

    Public Class PolylineEntity
        Inherits Disegno

        Public Function IsClosed() As Boolean
            Return Flags = TypePoly.POLYGON
        End Function
    End Class

    ''' <summary>Text: vertex 1 anchor, vertex 2 = (height, rotation in radians, 0 transparent / 1 opaque), vertex 0 = measured (width, height).</summary>
    Public Class TextEntity
        Inherits Disegno

        Public Function getFontSizePossiblyScaled(charFact As Double, fattScreen As Double) As Single
            Return CSng(VertexCoords(2).x * charFact * fattScreen)
        End Function

        Public Function getRotation() As Double
            Return VertexCoords(2).y
        End Function

        Public Function getIsTransparent() As Boolean
            Return VertexCoords(2).z = 0
        End Function

        ''' <summary>Corners 1..4 of the text box: 1 top-left, 2 top-right, 3 bottom-right, 4 bottom-left (the anchor).</summary>
        Public Sub RettangoloTesto(ByRef VertRett() As co2d)
            BoxCorners(VertexCoords(1), VertexCoords(0).x, VertexCoords(0).y, getRotation(), False, VertRett)
        End Sub

        Friend Shared Sub BoxCorners(p As co3d, w As Double, h As Double, ang As Double, hangsDown As Boolean, ByRef v() As co2d)
            If v Is Nothing OrElse v.Length < 5 Then ReDim v(4)
            Dim dx = Math.Sin(ang + Math.PI / 2), dy = Math.Cos(ang + Math.PI / 2)
            Dim ux = Math.Sin(ang) * h, uy = Math.Cos(ang) * h
            If hangsDown Then ux = -ux : uy = -uy
            Dim a As New co2d(p.x, p.y), b As New co2d(p.x + ux, p.y + uy)
            If hangsDown Then
                v(1) = a : v(4) = b
            Else
                v(1) = b : v(4) = a
            End If
            v(2) = New co2d(v(1).x + dx * w, v(1).y + dy * w)
            v(3) = New co2d(v(4).x + dx * w, v(4).y + dy * w)
        End Sub
    End Class

    Public Class HatchLine
        Public x1 As Double
        Public y1 As Double
        Public x2 As Double
        Public y2 As Double
    End Class

    ''' <summary>The fill lines of a hatch, worked out by the hatch command.</summary>
    Public Class HatchData
        Public lines As New List(Of HatchLine)

        Public ReadOnly Property used As Integer
            Get
                Return lines.Count
            End Get
        End Property

        Public Function getLine(i As Integer) As HatchLine
            Return lines(i)
        End Function
    End Class

    Public Class HatchEntity
        Inherits Disegno

        Public hatchData As New HatchData

        Protected Overrides Sub CopyExtraTo(c As Disegno)
            Dim h = CType(c, HatchEntity)
            For Each l In hatchData.lines
                h.hatchData.lines.Add(New HatchLine With {.x1 = l.x1, .y1 = l.y1, .x2 = l.x2, .y2 = l.y2})
            Next
        End Sub
    End Class

    ''' <summary>Dimension: lines 1-2, 3-4, 5-6; text anchor 9, text height 10.x, angle 11.x (11.y = 1 boxed), measured text size 12.</summary>
    Public Class DimensionEntity
        Inherits Disegno

        Public Sub RettangoloTesto(ByRef VertRett() As co2d)
            TextEntity.BoxCorners(VertexCoords(9), VertexCoords(12).x, VertexCoords(12).y, VertexCoords(11).x, True, VertRett)
        End Sub
    End Class

    ''' <summary>The other spelling of DimensionEntity; dimensions are created as this class so both casts hold.</summary>
    Public Class DimEntity
        Inherits DimensionEntity
    End Class

    ''' <summary>Elevation label: vertex 0 = (text height, symbol half-size), vertex 2 the labelled point.</summary>
    Public Class ZDimensionEntity
        Inherits Disegno
    End Class

End Namespace

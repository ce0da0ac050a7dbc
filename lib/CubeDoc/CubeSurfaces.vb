Imports CubeDoc.Types

Namespace CubeDoc

    ''' <summary>
    ''' A grid elevation model: NColonne x NRighe nodes spaced magliaX, magliaY from Origine (lower left).
    ''' Quote(col, row) holds the heights, row 0 at Origine.y; NaN marks no data.
    ''' </summary>
    Public Class CubeDEM
        Public Nome As String = ""
        Public FileTDE As String = ""
        Public Layer As Short
        Public Trasp As Integer
        Public Caricato As Boolean
        Public Deleted As Boolean
        Public Origine As co3d
        Public NColonne As Integer
        Public NRighe As Integer
        Public magliaX As Double
        Public magliaY As Double
        Public quotaMIN As Double
        Public quotaMAX As Double
        <Xml.Serialization.XmlIgnore> Public Quote As Single(,)

        Public Function IsDeleted() As Boolean
            Return Deleted
        End Function

        Public Sub MarkAsDeleted()
            Deleted = True
            FreeHeightMatrix()
        End Sub

        Public Sub FreeHeightMatrix()
            Quote = Nothing
            Caricato = False
        End Sub

        ''' <summary>Bilinear height at (x, y); NaN outside the grid, where no heights are loaded or a node has none.</summary>
        Public Function InterpolaQuota(x As Double, y As Double) As Double
            If Quote Is Nothing OrElse magliaX <= 0 OrElse magliaY <= 0 Then Return Double.NaN
            Dim fx = (x - Origine.x) / magliaX, fy = (y - Origine.y) / magliaY
            If fx < 0 OrElse fy < 0 OrElse fx > NColonne - 1 OrElse fy > NRighe - 1 Then Return Double.NaN
            Dim c = Math.Min(CInt(Math.Floor(fx)), NColonne - 2), r = Math.Min(CInt(Math.Floor(fy)), NRighe - 2)
            If c < 0 OrElse r < 0 Then Return Quote(Math.Max(c, 0), Math.Max(r, 0))
            Dim tx = fx - c, ty = fy - r
            Return Quote(c, r) * (1 - tx) * (1 - ty) + Quote(c + 1, r) * tx * (1 - ty) + Quote(c, r + 1) * (1 - tx) * ty + Quote(c + 1, r + 1) * tx * ty
        End Function
    End Class

    ''' <summary>The elevation models, indexed 0..GetCount-1.</summary>
    Public Class CubeDEMs
        Inherits CubeList(Of CubeDEM)

        Protected Overrides ReadOnly Property Base1 As Boolean
            Get
                Return False
            End Get
        End Property

        Public Function DEMByIndex(i As Integer) As CubeDEM
            Return ItemAt(i)
        End Function

        ''' <summary>Sets p.z from the first loaded model that covers (p.x, p.y); TipoQt becomes 1 when it does.</summary>
        Public Sub QuotaDaDEMAttivo(ByRef p As co3d, ByRef TipoQt As Short)
            For Each d In Items
                If d.Deleted OrElse Not d.Caricato Then Continue For
                Dim z = d.InterpolaQuota(p.x, p.y)
                If Not Double.IsNaN(z) Then
                    p.z = z
                    TipoQt = 1
                    Return
                End If
            Next
        End Sub

        Public Function Get3DLimits() As coRect3d
            Dim r As coRect3d
            r.SetAllNaNs()
            For Each d In Items
                If d.Deleted Then Continue For
                r.Add(d.Origine.x, d.Origine.y, d.quotaMIN)
                r.Add(d.Origine.x + d.NColonne * d.magliaX, d.Origine.y + d.NRighe * d.magliaY, d.quotaMAX)
            Next
            Return r
        End Function
    End Class

    ''' <summary>
    ''' The point clouds, indexed 0..GetCount-1: CubePointCloudBase objects, held untyped (the callers bind
    ''' to them late).
    ''' </summary>
    Public Class CubePointClouds
        Inherits CubeList(Of Object)

        Public Names As New List(Of String)
        Public Files As New List(Of String)
        Friend Doc As CubeBaseDocument

        Protected Overrides ReadOnly Property Base1 As Boolean
            Get
                Return False
            End Get
        End Property

        Public Function PointCloudByIndex_Base0(i As Integer) As Object
            Return ItemAt(i)
        End Function

        Public Sub DeleteAllPointCloudsAfterIndex(idx As Integer)
            Dim keep = Math.Max(idx + 1, 0)
            If keep < Names.Count Then Names.RemoveRange(keep, Names.Count - keep) : Files.RemoveRange(keep, Files.Count - keep)
            DeleteAfter(idx)
        End Sub

        ''' <summary>Appends the loaded cloud on the active layer.</summary>
        Public Sub AddNewPointCloudPCL(nome As String, file As String, cloud As Object)
            Items.Add(New CubePointCloudBase(nome, file, cloud) With {.Layer = If(Doc Is Nothing, 0, Doc.GetActiveLayerIndex())})
            Names.Add(nome)
            Files.Add(file)
        End Sub

        Public Function Get3DLimits() As coRect3d
            Dim r As coRect3d
            r.SetAllNaNs()
            For Each c In Items
                Dim b As coRect3d
                If c.Get3DLimits(b) Then r.Add(b)
            Next
            Return r
        End Function
    End Class

    ''' <summary>A coloured region of a terrain map (slope or height classes): Vertex 1..NumV.</summary>
    Public Class CubeMappaTerreno
        Public NumV As Integer
        Public Vertici As co3d() = New co3d(0) {}
        Public Colore As Color

        Public Function Vertex(i As Integer) As co3d
            Return Vertici(i)
        End Function
    End Class

    ''' <summary>The regions of the terrain map, indexed 0..GetCount-1, all drawn on one layer.</summary>
    Public Class CubeMappeTerreno
        Inherits CubeList(Of CubeMappaTerreno)

        Public Layer As Short

        Protected Overrides ReadOnly Property Base1 As Boolean
            Get
                Return False
            End Get
        End Property

        Public Function MappaByIndex(i As Integer) As CubeMappaTerreno
            Return ItemAt(i)
        End Function

        Public Function GetLayer() As Short
            Return Layer
        End Function

        Public Function Get3DLimits() As coRect3d
            Dim r As coRect3d
            r.SetAllNaNs()
            For Each m In Items
                For i = 1 To m.NumV
                    r.Add(m.Vertici(i))
                Next
            Next
            Return r
        End Function
    End Class

    ''' <summary>A calculation plane through three points.</summary>
    Public Class CubePianoCalcolo
        Public V1 As co3d
        Public V2 As co3d
        Public V3 As co3d

        ''' <summary>The plane's height at (x, y); NaN when the three points are vertical or aligned.</summary>
        Public Function InterpolaQuota(x As Double, y As Double) As Double
            Dim ax = V2.x - V1.x, ay = V2.y - V1.y, az = V2.z - V1.z
            Dim bx = V3.x - V1.x, by = V3.y - V1.y, bz = V3.z - V1.z
            Dim nx = ay * bz - az * by, ny = az * bx - ax * bz, nz = ax * by - ay * bx
            If nz = 0 Then Return Double.NaN
            Return V1.z - (nx * (x - V1.x) + ny * (y - V1.y)) / nz
        End Function

        ''' <summary>z minus the plane's height at (x, y).</summary>
        Public Function DifferenzaDiQuota(x As Double, y As Double, z As Double) As Double
            Return z - InterpolaQuota(x, y)
        End Function
    End Class

    ''' <summary>The calculation planes, indexed 1..GetCount; IdPianoAttivo 0 means none active.</summary>
    Public Class CubePianiDiCalcolo
        Inherits CubeList(Of CubePianoCalcolo)

        Public IdPianoAttivo As Integer

        Protected Overrides ReadOnly Property Base1 As Boolean
            Get
                Return True
            End Get
        End Property

        Public Function GetPianoAttivo() As CubePianoCalcolo
            If IdPianoAttivo < 1 OrElse IdPianoAttivo > Items.Count Then Return Nothing
            Return ItemAt(IdPianoAttivo)
        End Function

        ''' <summary>Sets p.z from the active plane; TipoQt becomes 1 when there is one.</summary>
        Public Sub QuotaDaPianoAttivo(ByRef p As co3d, ByRef TipoQt As Short)
            Dim pc = GetPianoAttivo()
            If pc Is Nothing Then Return
            Dim z = pc.InterpolaQuota(p.x, p.y)
            If Double.IsNaN(z) Then Return
            p.z = z
            TipoQt = 1
        End Sub
    End Class

    ''' <summary>The other spelling of CubePianiDiCalcolo (rito.ListaEntitaDTM); the document holds this class.</summary>
    Public Class CubePianiCalcolo
        Inherits CubePianiDiCalcolo
    End Class

End Namespace

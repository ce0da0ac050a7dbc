Imports System.Math
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>Fillets at a vertex of a polyline: replaces vertex k of entity idx with nPunti points of the curve.</summary>
    Public Class cls_raccordi

        Private Shared Function Entita(ByVal idx As Integer) As Disegno
            Return var_global.getActiveDocument().GetEntDisPianta().EntDisPiantaByIndex(idx)
        End Function

        ''' <summary>Puts the curve points in place of vertex k; False when k has no neighbours on both sides.</summary>
        Private Shared Function SostituisciVertice(ByVal ent As Disegno, ByVal k As Integer, ByVal curva As List(Of co3d)) As Boolean
            Dim v As New List(Of co3d)
            For i As Integer = 1 To ent.Num
                If i = k Then v.AddRange(curva) Else v.Add(ent.VertexCoords(i))
            Next
            ent.SetVertexCount(v.Count, False)
            For i As Integer = 1 To v.Count
                ent.SetVertexCoords(i, v(i - 1))
            Next
            Return True
        End Function

        ''' <summary>Circular arc of radius r tangent to both sides at vertex k. False when the sides are too short or aligned.</summary>
        Public Function RaccordoCircolarePlanim(ByVal idx As Integer, ByVal k As Integer, ByVal r As Double, ByVal nPunti As Integer) As Boolean
            Dim ent As Disegno = Entita(idx)
            If k <= 1 OrElse k >= ent.Num OrElse r <= 0 OrElse nPunti < 2 Then Return False
            Dim a As co3d = ent.VertexCoords(k - 1), v As co3d = ent.VertexCoords(k), b As co3d = ent.VertexCoords(k + 1)
            Dim la As Double = Sqrt((a.x - v.x) ^ 2 + (a.y - v.y) ^ 2), lb As Double = Sqrt((b.x - v.x) ^ 2 + (b.y - v.y) ^ 2)
            If la = 0 OrElse lb = 0 Then Return False
            Dim u1x = (a.x - v.x) / la, u1y = (a.y - v.y) / la, u2x = (b.x - v.x) / lb, u2y = (b.y - v.y) / lb
            Dim teta As Double = Acos(Max(-1, Min(1, u1x * u2x + u1y * u2y)))
            If teta < 0.000001 OrElse PI - teta < 0.000001 Then Return False
            Dim t As Double = r / Tan(teta / 2)
            If t > la OrElse t > lb Then Return False
            Dim bx = u1x + u2x, by = u1y + u2y, bl = Sqrt(bx * bx + by * by)
            Dim cx = v.x + bx / bl * r / Sin(teta / 2), cy = v.y + by / bl * r / Sin(teta / 2)
            Dim t1x = v.x + u1x * t, t1y = v.y + u1y * t, t2x = v.x + u2x * t, t2y = v.y + u2y * t
            Dim a1 As Double = Atan2(t1y - cy, t1x - cx), sw As Double = Atan2(t2y - cy, t2x - cx) - a1
            If sw > PI Then sw -= 2 * PI
            If sw < -PI Then sw += 2 * PI
            Dim z1 = v.z + (a.z - v.z) * t / la, z2 = v.z + (b.z - v.z) * t / lb
            Dim curva As New List(Of co3d)
            For i As Integer = 0 To nPunti - 1
                Dim f As Double = i / (nPunti - 1)
                curva.Add(DisegnoComune.Punto(cx + r * Cos(a1 + sw * f), cy + r * Sin(a1 + sw * f), z1 + (z2 - z1) * f))
            Next
            Return SostituisciVertice(ent, k, curva)
        End Function

        ''' <summary>
        ''' Parabolic vertical curve of radius r at vertex k of a profile (x distance, y height): length r * |g2 - g1| between
        ''' the grades g1, g2 of the two sides, centred on the vertex. False when it does not fit in the sides.
        ''' </summary>
        Public Function RaccordoParabolicoVerticalePlanim(ByVal idx As Integer, ByVal k As Integer, ByVal r As Double, ByVal nPunti As Integer) As Boolean
            Dim ent As Disegno = Entita(idx)
            If k <= 1 OrElse k >= ent.Num OrElse r <= 0 OrElse nPunti < 2 Then Return False
            Dim a As co3d = ent.VertexCoords(k - 1), v As co3d = ent.VertexCoords(k), b As co3d = ent.VertexCoords(k + 1)
            If v.x = a.x OrElse b.x = v.x Then Return False
            Dim g1 As Double = (v.y - a.y) / (v.x - a.x), g2 As Double = (b.y - v.y) / (b.x - v.x)
            Dim l As Double = r * Abs(g2 - g1)
            If l = 0 OrElse l / 2 > Abs(v.x - a.x) OrElse l / 2 > Abs(b.x - v.x) Then Return False
            Dim verso As Double = Sign(b.x - a.x)
            Dim x0 As Double = v.x - verso * l / 2, y0 As Double = v.y - g1 * verso * l / 2
            Dim curva As New List(Of co3d)
            For i As Integer = 0 To nPunti - 1
                Dim s As Double = l * i / (nPunti - 1)
                curva.Add(DisegnoComune.Punto(x0 + verso * s, y0 + g1 * verso * s + (g2 - g1) * verso * s * s / (2 * l), v.z))
            Next
            Return SostituisciVertice(ent, k, curva)
        End Function

    End Class

End Namespace

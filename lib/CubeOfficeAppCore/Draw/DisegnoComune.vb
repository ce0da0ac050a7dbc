Imports System.Math
Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>A grip of an entity: where it is, the TipoGrips code rito.ModificaByGrips applies, and the P1/P2 it needs.</summary>
    Friend Structure GripEnt
        ''' <summary>
        ''' The grip's position in world coordinates; callers project it and hit-test it with
        ''' Vicino.
        ''' </summary>
        Public Pos As co3d
        ''' <summary>
        ''' Handed back to callers as tipoGrips. With ctrl some grips take the next code; for
        ''' example, a line's midpoint 3 becomes 4.
        ''' </summary>
        Public Tipo As Short
        ''' <summary>
        ''' 1-based vertex index for per-vertex grips (faces and vertex lists), and 0 for every
        ''' other grip.
        ''' </summary>
        Public SubI As Integer
        ''' <summary>
        ''' The point returned with the grip. AggiungiGrip sets it to the grip position, circle
        ''' quadrant grips set it to the centre, and arc end grips set it to the opposite end.
        ''' </summary>
        Public P1 As co3d
        ''' <summary>
        ''' Set only for arc end grips, where it holds the arc's midpoint; otherwise it stays at
        ''' zero.
        ''' </summary>
        Public P2 As co3d
    End Structure

    ''' <summary>What the 2D and 3D renderers share: colours, entities as world polylines, grips, point symbols.</summary>
    Friend Module DisegnoComune

        ''' <summary>
        ''' Segments per full circle or arc. The arrays hold PassiCerchio + 1 points, so a full
        ''' circle's last point repeats the first.
        ''' </summary>
        Friend Const PassiCerchio As Integer = 64
        ''' <summary>Screen coordinates beyond this are clipped before GDI+ draws them.</summary>
        Friend Const LimiteSchermo As Single = 16000

        ''' <summary>
        ''' True only when every point lies strictly inside ±LimiteSchermo. A NaN coordinate fails
        ''' the comparison, so a polyline with a point behind the eye goes down the clipping path.
        ''' </summary>
        Friend Function EntroLimiti(ByVal pts As PointF()) As Boolean
            Return pts.All(Function(p) Math.Abs(p.X) < LimiteSchermo AndAlso Math.Abs(p.Y) < LimiteSchermo)
        End Function

        ''' <summary>Draws a screen polyline; segments reaching past the range GDI+ takes are clipped to it.</summary>
        ' The side of a grip square, in pixels.
        Friend Const LatoGrip As Single = 8

        ' True when the screen point (sx, sy) falls on the grip at p.
        Friend Function Vicino(ByVal p As PointF, ByVal sx As Single, ByVal sy As Single) As Boolean
            ' The square of side LatoGrip is centred on p, with edges included: with a side of 8
            ' the mouse may be up to 4 pixels off in x and in y.
            Return Abs(p.X - sx) <= LatoGrip / 2 AndAlso Abs(p.Y - sy) <= LatoGrip / 2
        End Function

        ''' <summary>
        ''' A filled square with a gray outline, centred on p.
        ''' </summary>
        Friend Sub DisegnaGrip(ByVal g As ExtendedGraphics, ByVal p As PointF, ByVal riempimento As Brush)
            g.FillRectangle(riempimento, p.X - LatoGrip / 2, p.Y - LatoGrip / 2, LatoGrip, LatoGrip)
            g.DrawRectangle(Pens.Gray, p.X - LatoGrip / 2, p.Y - LatoGrip / 2, LatoGrip, LatoGrip)
        End Sub

        Friend Sub DisegnaSpezzata(ByVal g As ExtendedGraphics, ByVal pen As Pen, ByVal pts As PointF())
            Dim lim As Single = LimiteSchermo
            ' Fast path: the whole polyline goes out in one DrawLines call when no point reaches
            ' past the limit.
            If EntroLimiti(pts) Then
                g.DrawLines(pen, pts)
                Return
            End If
            ' Otherwise each segment is clipped and drawn on its own, so one far point only
            ' shortens the two segments that touch it.
            Dim cl As New CubeNativeUtils.Clipper2D
            cl.SetClipBounds(-lim, -lim, lim, lim)
            For i As Integer = 1 To pts.Length - 1
                Dim x1 As Single = pts(i - 1).X, y1 As Single = pts(i - 1).Y, x2 As Single = pts(i).X, y2 As Single = pts(i).Y
                ' The sum is NaN whenever any coordinate is NaN, as ProiettaRel returns for points
                ' behind the eye; such segments are dropped.
                If Single.IsNaN(x1 + y1 + x2 + y2) Then Continue For
                ' ClipLine's Single overload changes x1..y2 only when it returns True.
                If cl.ClipLine(x1, y1, x2, y2) Then g.DrawLine(pen, x1, y1, x2, y2)
            Next
        End Sub

        ''' <summary>
        ''' Index into the global colour table; entities and layers store colours as such indices.
        ''' </summary>
        Friend Function Colore(ByVal indice As Integer) As Color
            Return AppShared.GlobalColorTable.GlobalColorTable.ColorTable(indice)
        End Function

        ''' <summary>
        ''' Every lookup in this module reads the active document, so results follow whichever
        ''' document is active at the time of the call.
        ''' </summary>
        Friend Function Documento() As CubeDocument
            Return var_global.getActiveDocument()
        End Function

        ''' <summary>Colour index -1 means the layer's colour.</summary>
        Friend Function ColoreEnt(ByVal ent As Disegno) As Color
            ' The layer colour is looked up by the entity's layer index in the active document.
            If ent.Colore = -1 Then Return Colore(Documento().GetLayers().LayerByIndex(ent.Layer).Colore)
            Return Colore(ent.Colore)
        End Function

        Friend Function Punto(ByVal x As Double, ByVal y As Double, ByVal z As Double) As co3d
            Dim p As co3d
            p.x = x : p.y = y : p.z = z
            Return p
        End Function

        ''' <summary>Point at angle a on a circle as the renderers draw it (x = r cos a, y = -r sin a).</summary>
        Friend Function PuntoArco(ByVal c As co3d, ByVal r As Double, ByVal a As Double) As co3d
            ' Example: with c at the origin, r = 1 and a = π/2 the point is (0, -1), so growing
            ' angles turn from +x towards -y.
            Return Punto(c.x + r * Cos(a), c.y - r * Sin(a), c.z)
        End Function

        ''' <summary>
        ''' The entity as world polylines, by its numeric type: 1/11 line, 3 circle (centre V1, radius V2.x), 4 arc (also
        ''' V2.y start, V2.z sweep), 5 point (one vertex), 9 face (V1..V3), 10 text (insertion point), others vertices 1..Num.
        ''' </summary>
        Friend Function Polilinee(ByVal ent As Disegno) As List(Of co3d())
            Dim l As New List(Of co3d())
            Select Case ent.Tipo
                Case EntityTypeEnum.Linea, EntityTypeEnum.RigaMisura
                    l.Add(New co3d() {ent.VertexCoords(1), ent.VertexCoords(2)})
                Case EntityTypeEnum.Cerchio, EntityTypeEnum.Arco
                    Dim c As co3d = ent.VertexCoords(1)
                    Dim r As Double = ent.VertexCoords(2).x
                    ' Circles always start at angle 0 and sweep a full turn. Example of an arc:
                    ' radius 2, start 0 and sweep π/2 about the origin run from (2,0) to (0,-2).
                    Dim a0 As Double = If(ent.Tipo = EntityTypeEnum.Cerchio, 0, ent.VertexCoords(2).y)
                    Dim sw As Double = If(ent.Tipo = EntityTypeEnum.Cerchio, 2 * PI, ent.VertexCoords(2).z)
                    Dim p(PassiCerchio) As co3d
                    For i As Integer = 0 To PassiCerchio
                        p(i) = PuntoArco(c, r, a0 + sw * i / PassiCerchio)
                    Next
                    l.Add(p)
                Case EntityTypeEnum.Punto, EntityTypeEnum.Testo
                    ' A single-point polyline, which Graf3D draws as a small dot.
                    l.Add(New co3d() {ent.VertexCoords(1)})
                Case EntityTypeEnum.FACCE3D
                    ' Repeating V1 as the fourth point closes the triangle.
                    l.Add(New co3d() {ent.VertexCoords(1), ent.VertexCoords(2), ent.VertexCoords(3), ent.VertexCoords(1)})
                Case Else
                    ' With Num of 0 or less the entity yields an empty list and draws nothing.
                    If ent.Num > 0 Then
                        Dim p(ent.Num - 1) As co3d
                        For i As Integer = 1 To ent.Num
                            p(i - 1) = ent.VertexCoords(i)
                        Next
                        l.Add(p)
                    End If
            End Select
            Return l
        End Function

        ''' <summary>
        ''' P1 is set to pos; P2, and SubI unless it is given, stay at their zero defaults.
        ''' </summary>
        Private Sub AggiungiGrip(ByVal l As List(Of GripEnt), ByVal pos As co3d, ByVal tipo As Short, Optional ByVal subI As Integer = 0)
            Dim g As GripEnt
            g.Pos = pos : g.Tipo = tipo : g.SubI = subI : g.P1 = pos
            l.Add(g)
        End Sub

        ''' <summary>The grips of an entity, with the codes of rito.ModificaByGrips (ctrl gives the move-copy variants).</summary>
        Friend Function Grips(ByVal ent As Disegno, ByVal ctrl As Boolean) As List(Of GripEnt)
            ' Callers take the first grip in this list that lies within reach, so the order
            ' decides which grip wins where two overlap: a vertex listed earlier beats a later one
            ' at the same place.
            Dim l As New List(Of GripEnt)
            Select Case ent.Tipo
                Case EntityTypeEnum.Linea, EntityTypeEnum.RigaMisura
                    Dim a As co3d = ent.VertexCoords(1), b As co3d = ent.VertexCoords(2)
                    ' The two ends get codes 1 and 2; the midpoint gets 3, or 4 with ctrl.
                    AggiungiGrip(l, a, 1)
                    AggiungiGrip(l, b, 2)
                    AggiungiGrip(l, Punto((a.x + b.x) / 2, (a.y + b.y) / 2, (a.z + b.z) / 2), If(ctrl, 4S, 3S))
                Case EntityTypeEnum.Cerchio
                    Dim c As co3d = ent.VertexCoords(1)
                    AggiungiGrip(l, c, If(ctrl, 6S, 5S))
                    ' Four quadrant grips at angles 0, π/2, π and 3π/2 in the PuntoArco
                    ' convention, each with code 7 and the centre as P1.
                    For q As Integer = 0 To 3
                        ' g is reused on each pass; every field read later is either set here or
                        ' left at its zero default.
                        Dim g As GripEnt
                        g.Pos = PuntoArco(c, ent.VertexCoords(2).x, q * PI / 2) : g.Tipo = 7 : g.P1 = c
                        l.Add(g)
                    Next
                Case EntityTypeEnum.Arco
                    Dim c As co3d = ent.VertexCoords(1), r As Double = ent.VertexCoords(2).x
                    Dim a0 As Double = ent.VertexCoords(2).y, sw As Double = ent.VertexCoords(2).z
                    ' The start, end and middle points use the same start and sweep reading as
                    ' Polilinee, so the grips lie on the drawn arc.
                    Dim ini As co3d = PuntoArco(c, r, a0), fin As co3d = PuntoArco(c, r, a0 + sw), med As co3d = PuntoArco(c, r, a0 + sw / 2)
                    AggiungiGrip(l, c, If(ctrl, 9S, 8S))
                    Dim g As GripEnt
                    ' Start grip 10 and end grip 11 each return the opposite end as P1 and the
                    ' arc's midpoint as P2.
                    g.Pos = ini : g.Tipo = 10 : g.P1 = fin : g.P2 = med
                    l.Add(g)
                    g.Pos = fin : g.Tipo = 11 : g.P1 = ini : g.P2 = med
                    l.Add(g)
                Case EntityTypeEnum.Punto, EntityTypeEnum.Testo
                    AggiungiGrip(l, ent.VertexCoords(1), If(ctrl, 17S, 16S))
                Case EntityTypeEnum.FACCE3D
                    ' The vertex grips (code 28) carry SubI 1 to 3; the centroid grip 29 has no
                    ' ctrl variant.
                    For i As Integer = 1 To 3
                        AggiungiGrip(l, ent.VertexCoords(i), 28, i)
                    Next
                    AggiungiGrip(l, Baricentro(ent, 3), 29)
                Case Else
                    ' With no vertices there are no grips, so Baricentro is never reached with n =
                    ' 0.
                    If ent.Num < 1 Then Return l
                    For i As Integer = 1 To ent.Num
                        AggiungiGrip(l, ent.VertexCoords(i), 13, i)
                    Next
                    ' The centroid grip comes after every vertex grip, so a vertex at the same
                    ' spot wins.
                    AggiungiGrip(l, Baricentro(ent, ent.Num), If(ctrl, 15S, 14S))
            End Select
            Return l
        End Function

        ''' <summary>
        ''' Plain mean of vertices 1..n; n must be at least 1. Example: (0,0,0), (2,0,0) and (1,3,0)
        ''' give (1,1,0).
        ''' </summary>
        Private Function Baricentro(ByVal ent As Disegno, ByVal n As Integer) As co3d
            Dim b As co3d
            For i As Integer = 1 To n
                b.x += ent.VertexCoords(i).x : b.y += ent.VertexCoords(i).y : b.z += ent.VertexCoords(i).z
            Next
            Return Punto(b.x / n, b.y / n, b.z / n)
        End Function

        ''' <summary>Strokes of a survey point's symbol in world coordinates (at the point's height).</summary>
        Friend Function TrattiSimbolo(ByVal pt As CubePuntoTopo, ByVal x As Double, ByVal y As Double, ByVal z As Double) As List(Of co3d())
            Dim l As New List(Of co3d())
            Dim d As Double = pt.DimSimb, cr As Double = Cos(pt.RotSimb), sr As Double = Sin(pt.RotSimb)
            ' Maps a point (u,v) of the symbol frame, in DimSimb units, to the world, rotated by
            ' RotSimb. Example: RotSimb 0 gives (x + d·u, y + d·v); RotSimb π/2 sends (1,0) to (x,
            ' y - d).
            Dim inMondo = Function(u As Double, v As Double) Punto(x + d * (u * cr + v * sr), y + d * (-u * sr + v * cr), z)
            If pt.Simbolo > 100 Then
                If pt.VertSimb Is Nothing Then Return l
                ' For codes above 100, VertSimb is read in pairs (1,2), (3,4)… and index 0 is not
                ' used. With an upper bound of 5 the segments are (1,2) and (3,4), and vertex 5 is
                ' left out.
                For i As Integer = 2 To pt.VertSimb.GetUpperBound(0) Step 2
                    l.Add(New co3d() {inMondo(pt.VertSimb(i - 1).X, pt.VertSimb(i - 1).Y), inMondo(pt.VertSimb(i).X, pt.VertSimb(i).Y)})
                Next
                Return l
            End If
            ' Built-in codes that have no entry give Nothing, so such points have no strokes.
            Dim s As List(Of PointF()) = DrawSimbManager.Simbolo(pt.Simbolo)
            If s Is Nothing Then Return l
            For Each tratto As PointF() In s
                Dim p(tratto.Length - 1) As co3d
                For i As Integer = 0 To tratto.Length - 1
                    p(i) = inMondo(tratto(i).X, tratto(i).Y)
                Next
                l.Add(p)
            Next
            Return l
        End Function

        ''' <summary>The label of a survey point, its placeholders filled in.</summary>
        Friend Function TestoEtichetta(ByVal pt As CubePuntoTopo, ByVal nomeLayer As String) As String
            Dim fmt = Function(v As Double, dec As Integer) AppSharedCS.NumFormat.MyOutFormat(v, dec, 0)
            ' An Etichetta of Nothing counts as empty. Placeholders match only their exact,
            ' case-sensitive text, and [sqmx] and [sqmy] take sqmE and sqmN. Coordinates and
            ' heights use the screen decimal settings, and the sqm values use dec_scarti.
            Return If(pt.Etichetta, "").Replace("[nome]", pt.Nome).Replace("[descrizione]", pt.Descrizione).Replace("[codice]", pt.Code).
                Replace("[coordx]", fmt(pt.Pos.x, var_global.dec_coordScreen)).Replace("[coordy]", fmt(pt.Pos.y, var_global.dec_coordScreen)).
                Replace("[quota]", fmt(pt.Pos.z, var_global.dec_quotaScreen)).Replace("[layer]", nomeLayer).
                Replace("[sqmx]", fmt(pt.sqmE, var_global.dec_scarti)).Replace("[sqmy]", fmt(pt.sqmN, var_global.dec_scarti)).
                Replace("[sqmz]", fmt(pt.sqmZ, var_global.dec_scarti))
        End Function

        ''' <summary>Pen of a contour side by its ColTl style (as Cmd_autobound draws them).</summary>
        Friend Sub StileLatoContorno(ByVal p As Pen, ByVal stile As Integer, ByVal coloreBase As Color)
            ' The colour index is (stile - 1) Mod 3: styles 1, 4 and 7 use the base colour, 2, 5
            ' and 8 red, and 3, 6 and 9 lime.
            Dim colori() As Color = {coloreBase, Color.Red, Color.Lime}
            ' The dash style is reset first because the same pen is restyled side after side;
            ' without the reset, a dashed side would leave styles 10, 11 and the others dashed.
            p.DashStyle = Drawing2D.DashStyle.Solid
            Select Case stile
                Case 1 To 9
                    p.Color = colori((stile - 1) Mod 3)
                    If stile >= 4 Then
                        p.DashStyle = Drawing2D.DashStyle.Custom
                        ' Styles 4 to 6 get long dashes {8,8} and 7 to 9 short ones {3,8}, with
                        ' lengths in multiples of the pen width. Example: style 8 is red with
                        ' {3,8}.
                        p.DashPattern = If(stile <= 6, New Single() {8, 8}, New Single() {3, 8})
                    End If
                Case 10 : p.Color = Color.Blue
                Case 11 : p.Color = Color.Magenta
                ' Style 0 and any other style not listed here: base colour, solid.
                Case Else : p.Color = coloreBase
            End Select
        End Sub

    End Module

End Namespace

Imports CubeDoc
Imports CubeDoc.Types

' The computations that go through the document's reference system (CubeRefSys.ConvertGPSLLHToGrid and
' ConvertGridToGPSLLH): the terrain from SRTM3 tiles and the entities moved after a change of system.
Namespace CubeOfficeAppCore

    Partial Public Class CalcDTM

        ''' <summary>
        ''' The terrain of the plan rectangle from the SRTM3 tiles (data folder\SRTM3\N45E011.hgt: 1201 x 1201
        ''' big-endian heights, 3" apart, north row first; -32768 no data): 3D faces of a TIN of the samples
        ''' inside it, or with soloPunti one survey point a sample.
        ''' </summary>
        Public Sub DTMdaSRTM3(ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double, ByVal soloPunti As Boolean)
            Dim doc = var_global.getActiveDocument()
            Dim rs = doc.GetRefSys()
            Dim geo As New List(Of co3g)
            For Each c In {New co3d(xMin, yMin, 0), New co3d(xMax, yMin, 0), New co3d(xMax, yMax, 0), New co3d(xMin, yMax, 0)}
                Dim g As co3g
                rs.ConvertGridToGPSLLH(c, g)
                geo.Add(g)
            Next
            Dim latMin = geo.Min(Function(g) g.Lat), latMax = geo.Max(Function(g) g.Lat)
            Dim lonMin = geo.Min(Function(g) g.Lon), lonMax = geo.Max(Function(g) g.Lon)
            Dim X As New List(Of Double) From {0}, Y As New List(Of Double) From {0}, Z As New List(Of Double) From {0}
            For lat = CInt(Math.Floor(latMin)) To CInt(Math.Floor(latMax))
                For lon = CInt(Math.Floor(lonMin)) To CInt(Math.Floor(lonMax))
                    Dim file = IO.Path.Combine(var_globalGPS.InternalGetDataFolder(), "SRTM3", NomeTesselaSRTM(lat, lon))
                    If Not IO.File.Exists(file) Then
                        MessageBox.Show(file, MsgLoaderImp.GetMsg(460), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If
                    Dim q = LeggiHGT(file)
                    Dim lato = q.GetLength(0) - 1
                    For r = 0 To lato
                        Dim la = lat + 1 - r / lato
                        If la < latMin OrElse la > latMax Then Continue For
                        For c = 0 To lato
                            Dim lo = lon + c / lato
                            If lo < lonMin OrElse lo > lonMax OrElse q(r, c) = -32768 Then Continue For
                            Dim p As co3d
                            rs.ConvertGPSLLHToGrid(New co3g With {.Lat = la, .Lon = lo, .Alt = q(r, c)}, p)
                            If p.x < xMin OrElse p.x > xMax OrElse p.y < yMin OrElse p.y > yMax Then Continue For
                            X.Add(p.x) : Y.Add(p.y) : Z.Add(q(r, c))
                        Next
                    Next
                Next
            Next
            If X.Count < 4 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1868), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            If soloPunti Then
                Dim punti As New PtiTopo
                For i = 1 To X.Count - 1
                    punti.MemorizzaNuovoPuntoEForzaNomeUnivoco(0, 0, New co3d(X(i), Y(i), Z(i)), "SRTM1", "", "", PuntoTopoTypeEnum.Generico)
                Next
                Return
            End If
            ' the outline: the rectangle at the heights of the nearest samples
            Dim n = X.Count - 1
            Dim pq(4) As Integer
            For Each c In {New co2d(xMin, yMin), New co2d(xMax, yMin), New co2d(xMax, yMax), New co2d(xMin, yMax)}
                Dim vicino = Enumerable.Range(1, n).OrderBy(Function(i) (X(i) - c.x) ^ 2 + (Y(i) - c.y) ^ 2).First()
                X.Add(c.x) : Y.Add(c.y) : Z.Add(Z(vicino))
                pq(X.Count - 1 - n) = X.Count - 1
            Next
            ElabDEM.AggiungiFacceTIN(doc, X, Y, Z, pq, 4)
        End Sub

        ''' <summary>"N45E011.hgt" for the tile whose south-west corner is (lat, lon).</summary>
        Public Shared Function NomeTesselaSRTM(ByVal lat As Integer, ByVal lon As Integer) As String
            Return If(lat < 0, "S", "N") & Math.Abs(lat).ToString("00") & If(lon < 0, "W", "E") & Math.Abs(lon).ToString("000") & ".hgt"
        End Function

        ''' <summary>The heights of an .hgt tile, (row from the north, column from the west).</summary>
        Public Shared Function LeggiHGT(ByVal file As String) As Short(,)
            Dim b = IO.File.ReadAllBytes(file)
            Dim lato = CInt(Math.Sqrt(b.Length / 2))
            Dim q(lato - 1, lato - 1) As Short
            For r = 0 To lato - 1
                For c = 0 To lato - 1
                    Dim k = 2 * (r * lato + c)
                    q(r, c) = CShort((CInt(b(k)) << 8 Or b(k + 1)) - If(b(k) >= 128, 65536, 0))
                Next
            Next
            Return q
        End Function

    End Class

    Public Class UpdateEntitiesAfterRefSystemChangeParams
        Public doNotChangeTheViewLimits As Boolean
        Public doNotMoveEntityVerticesWhichAreNotOverATopoPoint As Boolean
    End Class

    <HideModuleName()> Public Module RefSystemChange

        ''' <summary>
        ''' After the reference system changed: the survey points with GPS coordinates go to their place in
        ''' the new system, the entity vertices over them follow, the other vertices move by the similarity
        ''' fitted on the points' shift (unless told not to), the outlines are worked out again and, unless
        ''' told not to, the view limits follow.
        ''' </summary>
        Public Sub UpdateEntitiesAfterRefSystemChange(ByVal p As UpdateEntitiesAfterRefSystemChangeParams)
            Dim doc = var_global.getActiveDocument()
            Dim punti = doc.GetPuntiTopo()
            Dim vecchi As New List(Of co3d), nuovi As New List(Of co3d)
            For i = 1 To punti.GetCount()
                Dim pt = punti.PointByIndex(i)
                Dim g As co3g
                If pt.IsDeleted() OrElse Not pt.GetAverageGeoDegCoordsAtGround(g) Then Continue For
                Dim n As co3d
                doc.GetRefSys().ConvertGPSLLHToGrid(g, n)
                vecchi.Add(pt.Pos) : nuovi.Add(n)
                pt.AddFixedCoords(False, n)
            Next
            If vecchi.Count > 0 Then
                Dim rx = {0.0}.Concat(vecchi.Select(Function(v) v.x)).ToArray(), ry = {0.0}.Concat(vecchi.Select(Function(v) v.y)).ToArray()
                Dim ax = {0.0}.Concat(nuovi.Select(Function(v) v.x)).ToArray(), ay = {0.0}.Concat(nuovi.Select(Function(v) v.y)).ToArray()
                Dim dz = Enumerable.Range(0, vecchi.Count).Average(Function(i) nuovi(i).z - vecchi(i).z)
                Dim ents = doc.GetEntDisPianta()
                For i = 1 To ents.GetCount()
                    Dim e = ents.EntDisPiantaByIndex(i)
                    If e.IsDeleted() Then Continue For
                    For j = 1 To e.Num
                        Dim v = e.VertexCoords(j)
                        Dim k = vecchi.FindIndex(Function(o) ThpCAD.PuntiCoincidenti(o.x, o.y, v.x, v.y))
                        If k >= 0 Then
                            e.VertexCoords(j) = New co3d(nuovi(k).x, nuovi(k).y, v.z + nuovi(k).z - vecchi(k).z)
                        ElseIf Not p.doNotMoveEntityVerticesWhichAreNotOverATopoPoint Then
                            Dim x = v.x, y = v.y
                            If New CalcRaster().NuoveCoordinateProposte(x, y, rx, ry, ax, ay, vecchi.Count + 1, 100) Then e.VertexCoords(j) = New co3d(x, y, v.z + dz)
                        End If
                    Next
                Next
            End If
            Dim contorni = doc.GetContorni()
            For i = 1 To contorni.GetCount()
                If Not contorni.ContornoByIndex(i).IsDeleted() AndAlso contorni.ContornoByIndex(i).Nome <> "" Then CalcDTM.ElaboraContorno(i)
            Next
            If Not p.doNotChangeTheViewLimits AndAlso AppReferences.RitoIntf IsNot Nothing Then var_globalGPS.FattoreScalaPixel2D(False)
        End Sub

    End Module

End Namespace

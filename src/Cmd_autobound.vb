' Builds a closed boundary contour around a picked point. A horizontal ray cast west from the
' point selects the nearest crossed edge among visible segments and polylines. From that edge the
' walk keeps following an unused edge that shares the current endpoint exactly, taking the
' smallest turn from the incoming direction, until it comes back to the starting edge's upper end.
' Visited vertices collect in the shared ListaContorno, each with the edge that reached it, and
' ElementoLibero checks them so no edge is reused. CreaEntitàContorno turns the list into a
' document contour and DisegnaSingoloContornoProvvisorio previews it for the user to accept, with
' undo records written before each document change.
Imports AppShared
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.AppReferences
Imports RefSystemDatum.Geodesia
Imports System.IO

Friend Class Cmd_autobound
    Inherits CmdBaseClass
    ''' <summary>
    ''' One walked vertex. Coord is its position, ind_1 is the entity index and ind_2 is the
    ''' polyline vertex index (0 for a plain segment) of the edge along which the walk reached it.
    ''' The first two entries both carry the starting edge.
    ''' </summary>
    Private Structure Contour
        Public Coord As CubeDoc.Types.co3d
        Public ind_1, ind_2 As Integer
    End Structure
    ''' <summary>
    ''' Walk state shared by every method here. It is cut back to one element at the start of each
    ''' walk, and CreaEntitàContorno reads its first NumV entries as contour vertices 1 to NumV.
    ''' </summary>
    Private Shared ListaContorno() As Contour

    ''' <summary>
    ''' AUTOBOUND
    ''' </summary>
    Public Shared Sub Run(CmdIS As CubeOfficeAppCore.CmdInputState.CmdInputStateHolder, Est As Double, Nord As Double)
        ' Est and Nord are the pick point's X and Y, compared against vertex x and y throughout
        ' the search.
        CostruisceContorno(CmdIS, Est, Nord)
    End Sub
    ''' <summary>
    ''' Reports whether the edge identified by the pair (entity index, polyline vertex index) is
    ''' absent from the first ContaContorno entries of ListaContorno. Both indices must match, so
    ''' edge (5,0) and edge (5,3) are distinct, and the scan stops at the first match.
    ''' </summary>
    Private Shared Function ElementoLibero(IndAttuale_1 As Integer, IndAttuale_2 As Integer, ContaContorno As Integer) As Boolean
        For x As Integer = ContaContorno To 1 Step -1
            If ListaContorno(x - 1).ind_1 = IndAttuale_1 And ListaContorno(x - 1).ind_2 = IndAttuale_2 Then
                ElementoLibero = False
                Exit Function
            End If
        Next
        ElementoLibero = True
    End Function
    ''' <summary>
    ''' Appends a new closed contour built from the first contacontorni entries of ListaContorno. It
    ''' first writes two undo records, code 128 with the layer count and code 41 with the contour
    ''' count. It then derives the contour's area, 2D and 3D perimeters and point-name string vertex
    ''' by vertex.
    ''' </summary>
    Private Shared Sub CreaEntitàContorno(doc As CubeDoc.CubeDocument, contacontorni As Integer)
        'CREA CONTORNO (aggiungo entità)
        Dim conta_lay As Short
        '...x undo
        conta_lay = doc.GetLayers.GetCount
        ' Each undo record is written between ReindirFileUndo and MemUndo.Close: a Short record
        ' code, the Short ThpFinCAD value, then the payload.
        var_global.ReindirFileUndo()
        var_global.MemUndo.Write(128S)
        var_global.MemUndo.Write(CShort(CmdExternalData.ThpFinCAD))
        var_global.MemUndo.Write(conta_lay) 'mi porto sempre i layer nuovi, non costa nulla
        var_global.MemUndo.Close()
        Dim conta_contorni As Integer
        With doc.GetContorni
            conta_contorni = .GetCount
            '...x undo
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(41S)
            var_global.MemUndo.Write(CShort(CmdExternalData.ThpFinCAD))
            var_global.MemUndo.Write(conta_contorni)
            var_global.MemUndo.Close()
            doc.GetPuntiTopo()
            Dim newT As CubeDoc.Contorno = .AddNewContorno_AutoUID
            With newT
                .Nome = "***"
                .Tipo = 1S 'Contorno: sempre chiuso
                .Sel = True
                .Ditta = 0S
                .layer = InOutData.LayerByName("Area", True, False) 'Qui è inevitabile: se qualcuno ha fatto manypol o compound, lavoro sui layer
                ' NumV is the number of ListaContorno entries passed in; on a closed walk it
                ' includes the start vertex repeated at the end.
                .NumV = contacontorni
                .RA = 0
                .RD = 0
                .Qualita = ""
                .Classe = 0
                .SupCens = 0
                .idLibretto = 0
                .StriPunti = ""
                .Madre = ""
                .AreeInterne = ""
                .PhotoCT = ""
                ' Arrays are sized NumV+1 so vertices use indices 1 to NumV and index 0 stays
                ' unused, matching the 1-based loops here and in
                ' DisegnaSingoloContornoProvvisorio.
                ReDim .vertex(.NumV)
                ReDim .ColTl(.NumV)
                .Perimetro = 0
                .PerimetroInclinato = 0
                Dim indpt As Integer
                For i As Integer = 1 To .NumV
                    .vertex(i) = ListaContorno(i - 1).Coord
                    ' Line-style code 1, which DisegnaSingoloContornoProvvisorio draws solid in
                    ' colour-table entry 7.
                    .ColTl(i) = 1
                    Dim NomeTopo As String = ""
                    ' CercaNomePuntoTopo resets indpt to 0 on every call, so a vertex with no
                    ' matching named point adds an empty field. StriPunti thus gets one
                    ' '|'-terminated field per vertex, for example "P1||P7|" for three vertices.
                    CercaNomePuntoTopo(indpt, NomeTopo, .vertex(i).x, .vertex(i).y)
                    If indpt > 0 Then
                        .StriPunti = .StriPunti & NomeTopo & "|"
                    Else
                        .StriPunti = .StriPunti & "|"
                    End If
                    If i > 1 Then
                        ' Trapezoid form of the shoelace area, summed over consecutive vertex
                        ' pairs; on a closed walk the last vertex repeats the first in X and Y, so
                        ' every edge is covered. Unit square (0,0),(1,0),(1,1),(0,1),(0,0): the
                        ' terms 0, 0, -1, 0 give -1, made positive below.
                        .SupCens += (.vertex(i).x - .vertex(i - 1).x) * (.vertex(i).y + .vertex(i - 1).y) / 2
                        .Perimetro += .vertex(i).Dist2D(.vertex(i - 1))
                        .PerimetroInclinato += .vertex(i).Dist3D(.vertex(i - 1))
                    End If
                Next
                ' The sign depends on which way the walk went round, so only the magnitude is
                ' kept.
                If .SupCens < 0 Then .SupCens = .SupCens * (-1)
            End With
        End With
    End Sub
    ''' <summary>
    ''' Finds the first named topographic point on a visible, unlocked layer that lies within 0.001
    ''' of (Est, Nord) on each axis separately, so the tolerance is a square, not a circle. Snap_i
    ''' returns its 1-based index, or 0 when nothing matches, in which case Nome is left as passed
    ''' in.
    ''' </summary>
    Private Shared Sub CercaNomePuntoTopo(ByRef Snap_i As Integer, ByRef Nome As String, Est As Double, Nord As Double)

        Dim doc As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim myLayers As CubeDoc.CubeLayers = doc.GetLayers
        Dim myptstaz As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo

        Dim DistPresaEst As Double
        Dim DistPresaNord As Double
        Snap_i = 0
        For j As Integer = 1 To myptstaz.GetCount
            Dim pt As CubeDoc.CubePuntoTopo = myptstaz.PointByIndex(j)
            Dim pl As CubeDoc.Types.Layer = myLayers.LayerByIndexNoThrow(pt.Layer)
            ' A point whose layer index no longer resolves is moved to layer 1, so the visibility
            ' test below always has a layer to read.
            If IsNothing(pl) Then
                pl = myLayers.LayerByIndex(1)
                pt.Layer = 1
            End If
            If pt.Nome <> "" And pl.Visibile And Not pl.Bloccato Then 'se il prescan era sfavorevole, non trovava i P.Topo del CIID (no nome)
                DistPresaEst = Math.Abs(Est - pt.Pos.x)
                DistPresaNord = Math.Abs(Nord - pt.Pos.y)
                If DistPresaEst <= 0.001 And DistPresaNord <= 0.001 Then
                    Nome = pt.Nome
                    Snap_i = j
                    Exit For
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Draws contour Numero into the plan back buffer, one line per edge from vertex i to i+1, with
    ''' a 6-pixel square centred on vertex i. It then copies the buffer onto the plan picture. With
    ''' vv set, each edge is overdrawn with a 5-pixel dotted pen in the background colour. Numero is
    ''' 1-based, so callers pass the contour count to draw the newest one.
    ''' </summary>
    Private Shared Sub DisegnaSingoloContornoProvvisorio(doc As CubeDoc.CubeDocument, R2S As CubeOfficeAppCore.CalcR2S2D, Numero As Integer, vv As Boolean)
        'disegna Vertici e numero di vertici
        Dim co As CubeDoc.CubeContorni = doc.GetContorni
        Dim myPen As New Pen(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(40))

        With co.ContornoByIndex(Numero)
            Dim XX1, XX2, YY1, YY2 As Single
            For i As Integer = 1 To .NumV - 1
                ' ColTl(i) picks the pen. Codes 1–3 are solid, 4–6 are dashed 8 on and 8 off, and
                ' 7–9 are dashed 3 on and 8 off, each triple in colour-table 7, red and lime. Code
                ' 10 is solid blue, 11 is solid magenta, and any other code falls back to solid
                ' colour-table 7.
                Select Case .ColTl(i)
                    Case 1
                        myPen.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7)
                        myPen.DashStyle = Drawing2D.DashStyle.Solid
                    Case 2
                        myPen.Color = Color.Red
                        myPen.DashStyle = Drawing2D.DashStyle.Solid
                    Case 3
                        myPen.Color = Color.Lime
                        myPen.DashStyle = Drawing2D.DashStyle.Solid
                    Case 4
                        myPen.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7)
                        myPen.DashStyle = Drawing2D.DashStyle.Custom
                        myPen.DashPattern = New Single() {8, 8}
                    Case 5
                        myPen.Color = Color.Red
                        myPen.DashStyle = Drawing2D.DashStyle.Custom
                        myPen.DashPattern = New Single() {8, 8}
                    Case 6
                        myPen.Color = Color.Lime
                        myPen.DashStyle = Drawing2D.DashStyle.Custom
                        myPen.DashPattern = New Single() {8, 8}
                    Case 7
                        myPen.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7)
                        myPen.DashStyle = Drawing2D.DashStyle.Custom
                        myPen.DashPattern = New Single() {3, 8}
                    Case 8
                        myPen.Color = Color.Red
                        myPen.DashStyle = Drawing2D.DashStyle.Custom
                        myPen.DashPattern = New Single() {3, 8}
                    Case 9
                        myPen.Color = Color.Lime
                        myPen.DashStyle = Drawing2D.DashStyle.Custom
                        myPen.DashPattern = New Single() {3, 8}
                    Case 10
                        myPen.Color = Color.Blue
                        myPen.DashStyle = Drawing2D.DashStyle.Solid
                    Case 11
                        myPen.Color = Color.Magenta
                        myPen.DashStyle = Drawing2D.DashStyle.Solid
                    Case Else
                        myPen.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7)
                        myPen.DashStyle = Drawing2D.DashStyle.Solid
                End Select
                XX1 = R2S.RealToScreenX(.vertex(i).x)
                YY1 = R2S.RealToScreenY(.vertex(i).y)
                XX2 = R2S.RealToScreenX(.vertex(i + 1).x)
                YY2 = R2S.RealToScreenY(.vertex(i + 1).y)
                'per le varie configurazioni PED di "vertici visibili"
                Dim penTMP As New Pen(GetPicCADPiantaBackColor) With {.Width = 5, .DashStyle = Drawing2D.DashStyle.Dot}
                ' An edge that OutOfScreen reports as off screen draws nothing, not even its
                ' vertex square.
                If Not OutOfScreen(XX1, YY1, XX2, YY2, True) Then
                    CmdExternalData.GBuffers2D.BufferGraphicPianta.DrawLine(myPen, XX1, YY1, XX2, YY2)
                    CmdExternalData.GBuffers2D.BufferGraphicPianta.DrawRectangle(myPen, R2S.RealToScreenX(.vertex(i).x) - 3, R2S.RealToScreenY(.vertex(i).y) - 3, 6, 6)
                    If vv Then
                        If Not OutOfScreen(XX1, YY1, XX2, YY2, True) Then
                            CmdExternalData.GBuffers2D.BufferGraphicPianta.DrawLine(penTMP, XX1, YY1, XX2, YY2)
                        End If
                    End If
                End If
                penTMP.Dispose()

            Next
            ' The buffer is copied to the screen once after all edges, and only when the bitmap
            ' exists.
            If Not IsNothing(CmdExternalData.GBuffers2D.BufferBitmapPianta) Then AppReferences.RitoIntf.DrawImageOnPicCADPianta(CmdExternalData.GBuffers2D.BufferBitmapPianta, 0, 0)
        End With
        myPen.Dispose()
    End Sub
    ''' <summary>
    ''' True when value lies between min and max inclusive, whichever bound is larger. And binds
    ''' tighter than Or, so InRange(5, 8, 2) fails the first pair and passes the second.
    ''' </summary>
    Private Shared Function InRange(ByVal value As Double, ByVal min As Double, ByVal max As Double)
        Return value >= min And value <= max Or value >= max And value <= min
    End Function
    ''' <summary>
    ''' Runs the whole command: the ray search for the starting edge, the edge walk, contour
    ''' creation with user confirmation, and the optional move of boundary entities to a hidden
    ''' layer. Each early exit either only shows an error or removes the contour it has just added.
    ''' </summary>
    Private Shared Sub CostruisceContorno(CmdIS As CubeOfficeAppCore.CmdInputState.CmdInputStateHolder, Est As Double, Nord As Double)

        Dim doc As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim myLayers As CubeDoc.CubeLayers = doc.GetLayers
        Dim myContorni As CubeDoc.CubeContorni = doc.GetContorni
        Dim entGrafiche As CubeDoc.CubeEntDisPianta = doc.GetEntDisPianta
        Dim R2S As CubeOfficeAppCore.CalcR2S2D = AppReferences.RitoIntf.GetR2S2D

        Dim I_ent, I_vertex As Integer
        Dim Xpartenza, Ypartenza, Zpartenza, Xarrivo, Yarrivo, Zarrivo As Double
        Dim TrovatoIntersez As Boolean
        Dim IsSavedNearPoint As Boolean
        Dim DatoPolimeno As CubeDoc.Types.Disegno
        Dim XMM, YMM, ZMM, ThetaPartenza, DeltaDXm, DeltaDYm As Double
        Dim ThetaArrivo As Double
        Dim raystart, rayfinal As Integer
        Dim DistY, DistX As Double
        Dim ThetaPregresso As Double
        Dim thetapartenzasav, ThetaArrivoSav, XMMsav, YMMsav, ZMMsav As Double
        Dim ContaVicini As Integer

        ' The entity count is read once and reused by the ray search, the walk and the final
        ' hiding pass.
        Dim conta_entita As Integer = entGrafiche.GetCount

        Dim conteggio_intersezioni As Integer = 0
        Dim distanza_intersezione As Double
        Dim i_entità_valida As Integer = 0
        Dim i_vertice_valido As Integer = 0
        'PASSO 1 TROVO ENTITA'
        For I_ent = 1 To conta_entita
            DatoPolimeno = entGrafiche.EntDisPiantaByIndex(I_ent)
            ' Only entities on visible layers with a positive Tipo take part in the search.
            If myLayers.LayerByIndex(DatoPolimeno.Layer).Visibile And DatoPolimeno.Tipo > 0 Then
                Try
                    Select Case DatoPolimeno.Tipo
                        Case 1  'segmento
                            Xpartenza = DatoPolimeno.VertexCoords(1).x
                            Ypartenza = DatoPolimeno.VertexCoords(1).y
                            Xarrivo = DatoPolimeno.VertexCoords(2).x
                            Yarrivo = DatoPolimeno.VertexCoords(2).y
                            ' The horizontal line through the pick point can cross the segment
                            ' only if Nord lies within its Y span, endpoints included.
                            If InRange(Nord, Ypartenza, Yarrivo) Then
                                Dim m As Double
                                Dim k As Double
                                Dim reale As Boolean
                                EqRetta.EquazioneRetta(Xpartenza,
                                                       Ypartenza,
                                                       Xarrivo,
                                                       Yarrivo,
                                                       m,
                                                       k,
                                                       reale)
                                If reale Then
                                    ' m and k are used as X = m·Y + k, so Xinters is where the
                                    ' segment's line meets Y = Nord. The product test keeps
                                    ' Xinters between the endpoints' X values, and DistanzaInters
                                    ' > 0 keeps crossings strictly west of the pick point.
                                    ' Example: segment (0,0)-(2,4) with pick (5,2) gives Xinters
                                    ' 1, inside [0,2], so the distance is 4.
                                    Dim Xinters As Double = Nord * m + k
                                    Dim DistanzaInters As Double = Est - Xinters
                                    If DistanzaInters > 0 AndAlso (Xinters - Xpartenza) * (Xinters - Xarrivo) <= 0 Then
                                        conteggio_intersezioni += 1 'inizia dunque la verifica della pari/dispari
                                        ' The first crossing overall is taken unconditionally;
                                        ' later ones replace it only when strictly closer, so ties
                                        ' keep the earlier entity. i_vertice_valido 0 marks a
                                        ' plain segment.
                                        If conteggio_intersezioni = 1 Then
                                            i_entità_valida = I_ent
                                            i_vertice_valido = 0
                                            distanza_intersezione = DistanzaInters
                                        Else
                                            If DistanzaInters < distanza_intersezione Then
                                                i_entità_valida = I_ent
                                                i_vertice_valido = 0
                                                distanza_intersezione = DistanzaInters
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Case 3  'arco
                            If DatoPolimeno.VertexCoords(2).x > var_global.Teta Then Exit Select

                        Case 4  'cerchio
                            If DatoPolimeno.VertexCoords(2).x > var_global.Teta Then Exit Select

                        Case 8  'polimeno
                            ' TrovatoIntersez restarts the shared crossing counter at 0 on this
                            ' polyline's first crossing. A crossing is still taken outright only
                            ' while nothing is stored yet; otherwise it must be closer than the
                            ' current best.
                            TrovatoIntersez = False

                            For I_vertex = 1 To DatoPolimeno.Num
                                Xarrivo = DatoPolimeno.VertexCoords(I_vertex).x
                                Yarrivo = DatoPolimeno.VertexCoords(I_vertex).y
                                If I_vertex > 1 Then
                                    'resetto se ho trovato qualche intersez prima
                                    If InRange(Nord, Ypartenza, Yarrivo) Then
                                        Dim m As Double
                                        Dim k As Double
                                        Dim reale As Boolean
                                        EqRetta.EquazioneRetta(Xpartenza,
                                                               Ypartenza,
                                                               Xarrivo,
                                                               Yarrivo,
                                                               m,
                                                               k,
                                                               reale)
                                        If reale Then
                                            Dim Xinters As Double = Nord * m + k
                                            Dim DistanzaInters As Double = Est - Xinters
                                            If DistanzaInters > 0 AndAlso (Xinters - Xpartenza) * (Xinters - Xarrivo) <= 0 Then
                                                If Not TrovatoIntersez Then
                                                    conteggio_intersezioni = 0
                                                    TrovatoIntersez = True
                                                End If
                                                conteggio_intersezioni += 1 'inizia dunque la verifica della pari/dispari
                                                ' For a polyline the stored vertex index is the end
                                                ' vertex of the crossed edge, so that edge runs from
                                                ' vertex i_vertice_valido-1 to i_vertice_valido.
                                                If conteggio_intersezioni = 1 AndAlso i_entità_valida = 0 Then
                                                    i_entità_valida = I_ent
                                                    i_vertice_valido = I_vertex
                                                    distanza_intersezione = DistanzaInters
                                                Else
                                                    If DistanzaInters < distanza_intersezione Then
                                                        i_entità_valida = I_ent
                                                        i_vertice_valido = I_vertex
                                                        distanza_intersezione = DistanzaInters
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                ' Each vertex becomes the start of the next edge. At I_vertex = 1
                                ' the values left from the previous entity are never used, because
                                ' edges are tested only from I_vertex 2.
                                Xpartenza = Xarrivo 'ma solo quando sono a fine polimeno diventano di partenza
                                Ypartenza = Yarrivo
                            Next
                    End Select
                Catch ex As OutOfMemoryException
                End Try
            End If
        Next
        ' With no crossing west of the point there is no starting edge, so the command ends with
        ' an error message.
        If i_entità_valida = 0 Then
            MessageBox.Show(MsgLoaderImp.GetMsg(2515), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        DatoPolimeno = entGrafiche.EntDisPiantaByIndex(i_entità_valida)
        ' The chosen edge's endpoints, including Z, are re-read from its stored indices.
        If i_vertice_valido = 0 Then
            Xpartenza = DatoPolimeno.VertexCoords(1).x
            Ypartenza = DatoPolimeno.VertexCoords(1).y
            Zpartenza = DatoPolimeno.VertexCoords(1).z
            Xarrivo = DatoPolimeno.VertexCoords(2).x
            Yarrivo = DatoPolimeno.VertexCoords(2).y
            Zarrivo = DatoPolimeno.VertexCoords(2).z
        Else
            Xpartenza = DatoPolimeno.VertexCoords(i_vertice_valido - 1).x
            Ypartenza = DatoPolimeno.VertexCoords(i_vertice_valido - 1).y
            Zpartenza = DatoPolimeno.VertexCoords(i_vertice_valido - 1).z
            Xarrivo = DatoPolimeno.VertexCoords(i_vertice_valido).x
            Yarrivo = DatoPolimeno.VertexCoords(i_vertice_valido).y
            Zarrivo = DatoPolimeno.VertexCoords(i_vertice_valido).z
        End If
        Dim xold As Double = Xpartenza
        Dim yold As Double = Ypartenza
        Dim zold As Double = Zpartenza
        Dim xnew As Double = Xarrivo
        Dim ynew As Double = Yarrivo
        Dim znew As Double = Zarrivo
        ' The start edge is oriented so that old is its lower end (smaller Y) and new its upper
        ' end. The walk starts from old, and reaching new again closes the contour.
        If Yarrivo < Ypartenza Then
            xold = Xarrivo
            yold = Yarrivo
            zold = Zarrivo
            xnew = Xpartenza
            ynew = Ypartenza
            znew = Zpartenza
        End If
        DistY = ynew - yold
        DistX = xnew - xold
        ' ThetaPartenza is then treated as a direction angle in radians, as the 2π wrapping later
        ' shows. Seen from old, it points back toward new, the meaning it keeps after every step:
        ' the direction from the current point back along the edge just walked.
        ThDir(ThetaPartenza, DistX, DistY)

        Dim ContaLati As Integer = 2
        ' ReDim Preserve to index 0 drops whatever a previous run left in the shared array.
        ' ContaLati counts the entries: entry 0 is new and entry 1 is old, both tagged with the
        ' starting edge so ElementoLibero rejects that edge from the start.
        ReDim Preserve ListaContorno(0)
        ListaContorno(0).Coord.x = xnew
        ListaContorno(0).Coord.y = ynew
        ListaContorno(0).Coord.z = znew
        ListaContorno(0).ind_1 = i_entità_valida
        ListaContorno(0).ind_2 = i_vertice_valido
        ReDim Preserve ListaContorno(1)
        ListaContorno(1).Coord.x = xold
        ListaContorno(1).Coord.y = yold
        ListaContorno(1).Coord.z = zold
        ListaContorno(1).ind_1 = i_entità_valida
        ListaContorno(1).ind_2 = i_vertice_valido
        ' Each pass extends the walk by one vertex from the pivot (xold, yold).
        Do
            raystart = 0
            ContaVicini = 0
            For n As Integer = 1 To conta_entita
                DatoPolimeno = entGrafiche.EntDisPiantaByIndex(n)
                If myLayers.LayerByIndex(DatoPolimeno.Layer).Visibile And DatoPolimeno.Tipo > 0 Then
                    Try
                        Select Case DatoPolimeno.Tipo
                            Case 1  'segmento

                                ' A candidate edge must be unused and have an endpoint exactly
                                ' equal to (xold, yold). There is no tolerance, so endpoints
                                ' differing in the last digit do not connect.
                                If ElementoLibero(n, 0, ContaLati) Then
                                    IsSavedNearPoint = False
                                    Xpartenza = DatoPolimeno.VertexCoords(1).x
                                    Ypartenza = DatoPolimeno.VertexCoords(1).y
                                    Zpartenza = DatoPolimeno.VertexCoords(1).z
                                    Xarrivo = DatoPolimeno.VertexCoords(2).x
                                    Yarrivo = DatoPolimeno.VertexCoords(2).y
                                    Zarrivo = DatoPolimeno.VertexCoords(2).z
                                    'arrivato
                                    If Xpartenza = xold And Ypartenza = yold Then
                                        ContaVicini += 1
                                        DeltaDXm = Xarrivo - Xpartenza
                                        DeltaDYm = Yarrivo - Ypartenza
                                        ' ThetaArrivo is the direction leaving the pivot along the
                                        ' candidate, toward its far end (XMM, YMM, ZMM).
                                        ThDir(ThetaArrivo, DeltaDXm, DeltaDYm)
                                        XMM = Xarrivo
                                        YMM = Yarrivo
                                        ZMM = Zarrivo
                                        IsSavedNearPoint = True
                                    End If
                                    ' Reverse case: the segment ends at the pivot, so the outgoing
                                    ' direction runs from its end back to its start.
                                    If Xarrivo = xold And Yarrivo = yold Then
                                        ContaVicini += 1
                                        DeltaDXm = Xpartenza - Xarrivo
                                        DeltaDYm = Ypartenza - Yarrivo
                                        ThDir(ThetaArrivo, DeltaDXm, DeltaDYm)
                                        XMM = Xpartenza
                                        YMM = Ypartenza
                                        ZMM = Zpartenza
                                        IsSavedNearPoint = True
                                    End If
                                    If IsSavedNearPoint Then
                                        ' Turn measure: the angle from the back-direction to the
                                        ' candidate, wrapped into 0..2π; the smallest wins.
                                        ' Example: with back-direction π/2, an eastward candidate
                                        ' at 0 gives -π/2 + 2π = 3π/2 and a westward one at π
                                        ' gives π/2, so the west edge is chosen.
                                        ThetaPregresso = ThetaArrivo - ThetaPartenza
                                        If ThetaPregresso < 0 Then ThetaPregresso = ThetaPregresso + Math.PI * 2
                                        ' The first neighbour found is saved unconditionally,
                                        ' later ones only when their turn is strictly smaller.
                                        ' raystart and rayfinal keep the winning edge's identity,
                                        ' with rayfinal 0 for a segment.
                                        If ContaVicini = 1 Then
                                            thetapartenzasav = ThetaPregresso
                                            XMMsav = XMM
                                            YMMsav = YMM
                                            ZMMsav = ZMM
                                            ThetaArrivoSav = ThetaArrivo
                                            raystart = n
                                            rayfinal = 0
                                        Else
                                            If ThetaPregresso < thetapartenzasav Then
                                                thetapartenzasav = ThetaPregresso
                                                XMMsav = XMM
                                                YMMsav = YMM
                                                ZMMsav = ZMM
                                                ThetaArrivoSav = ThetaArrivo
                                                raystart = n
                                                rayfinal = 0
                                            End If
                                        End If

                                    End If
                                End If
                            Case 3  'arco
                                If DatoPolimeno.VertexCoords(2).x > var_global.Teta Then Exit Select

                            Case 4  'cerchio
                                If DatoPolimeno.VertexCoords(2).x > var_global.Teta Then Exit Select

                            Case 8  'polimeno
                                ' Same test for each polyline edge, where I_vertex identifies the
                                ' edge from vertex I_vertex-1 to I_vertex.
                                For I_vertex = 1 To DatoPolimeno.Num
                                    Xarrivo = DatoPolimeno.VertexCoords(I_vertex).x
                                    Yarrivo = DatoPolimeno.VertexCoords(I_vertex).y
                                    Zarrivo = DatoPolimeno.VertexCoords(I_vertex).z

                                    If I_vertex > 1 Then

                                        If ElementoLibero(n, I_vertex, ContaLati) Then
                                            IsSavedNearPoint = False
                                            ' Xpartenza here holds this polyline's previous
                                            ' vertex, so both edge directions are tested as in the
                                            ' segment case.
                                            If Xpartenza = xold And Ypartenza = yold Then
                                                ContaVicini += 1
                                                DeltaDXm = Xarrivo - Xpartenza
                                                DeltaDYm = Yarrivo - Ypartenza
                                                ThDir(ThetaArrivo, DeltaDXm, DeltaDYm)
                                                XMM = Xarrivo
                                                YMM = Yarrivo
                                                ZMM = Zarrivo
                                                IsSavedNearPoint = True
                                            End If
                                            If Xarrivo = xold And Yarrivo = yold Then
                                                ContaVicini += 1
                                                DeltaDXm = Xpartenza - Xarrivo
                                                DeltaDYm = Ypartenza - Yarrivo
                                                ThDir(ThetaArrivo, DeltaDXm, DeltaDYm)
                                                XMM = Xpartenza
                                                YMM = Ypartenza
                                                ZMM = Zpartenza
                                                IsSavedNearPoint = True
                                            End If
                                            If IsSavedNearPoint Then
                                                ThetaPregresso = ThetaArrivo - ThetaPartenza
                                                If ThetaPregresso < 0 Then ThetaPregresso = ThetaPregresso + Math.PI * 2
                                                If ContaVicini = 1 Then
                                                    thetapartenzasav = ThetaPregresso
                                                    XMMsav = XMM
                                                    YMMsav = YMM
                                                    ZMMsav = ZMM
                                                    ThetaArrivoSav = ThetaArrivo
                                                    raystart = n
                                                    rayfinal = I_vertex
                                                Else
                                                    If ThetaPregresso < thetapartenzasav Then
                                                        thetapartenzasav = ThetaPregresso
                                                        XMMsav = XMM
                                                        YMMsav = YMM
                                                        ZMMsav = ZMM
                                                        ThetaArrivoSav = ThetaArrivo
                                                        raystart = n
                                                        rayfinal = I_vertex
                                                    End If
                                                End If
                                            End If

                                        End If
                                    End If

                                    Xpartenza = Xarrivo
                                    Ypartenza = Yarrivo
                                    Zpartenza = Zarrivo
                                Next
                        End Select
                    Catch ex As OutOfMemoryException
                    End Try
                End If
            Next

            ' No free neighbour: the open chain is still stored and drawn so the user sees where
            ' the walk stopped. Then the error is shown and the last contour, the one just
            ' created, is removed.
            If raystart = 0 Then
                CreaEntitàContorno(doc, ContaLati)
                DisegnaSingoloContornoProvvisorio(doc, R2S, myContorni.GetCount, True)
                MessageBox.Show(MsgLoaderImp.GetMsg(2516), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                myContorni.DeleteAllContorniAfterIndex(myContorni.GetCount - 1) 'cancello il doppione
                RigeneraGrafica(False, False)
                Exit Sub
            End If
            ContaLati += 1
            ' The chosen neighbour is appended with the edge that reached it, so ElementoLibero
            ' excludes that edge from then on.
            ReDim Preserve ListaContorno(ContaLati - 1)
            ListaContorno(ContaLati - 1).Coord.x = XMMsav
            ListaContorno(ContaLati - 1).Coord.y = YMMsav
            ListaContorno(ContaLati - 1).Coord.z = ZMMsav
            ListaContorno(ContaLati - 1).ind_1 = raystart
            ListaContorno(ContaLati - 1).ind_2 = rayfinal
            ' Reaching new (entry 0) closes the loop. The contour is created and previewed; Yes
            ' keeps it, while No deletes it and ends the command.
            If XMMsav = xnew And YMMsav = ynew Then
                CreaEntitàContorno(doc, ContaLati)
                DisegnaSingoloContornoProvvisorio(doc, R2S, myContorni.GetCount, True)
                If MessageBox.Show(MsgLoaderImp.GetMsg(2517), MsgLoaderImp.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Exit Do
                Else
                    myContorni.DeleteAllContorniAfterIndex(myContorni.GetCount - 1) 'cancello il doppione
                    RigeneraGrafica(False, False)
                    Exit Sub
                End If
            End If
            ' Step forward: the reached vertex becomes the pivot, and the back-direction is the
            ' saved outgoing angle turned by π, wrapped once into range. Example: ThetaArrivoSav
            ' 3π/2 gives 5π/2, reduced to π/2.
            xold = XMMsav
            yold = YMMsav
            ThetaPartenza = ThetaArrivoSav + Math.PI
            If ThetaPartenza > Math.PI * 2 Then
                ThetaPartenza = ThetaPartenza - Math.PI * 2
            End If
        Loop

        ' Command state 2 is set before ProprietaContorni, whose PropManual result decides whether
        ' the contour stays.
        CmdIS.VarCmdS = 2
        Dim PropManual As Boolean
        ProprietaContorni(MsgLoaderImp.GetMsg(601), PropManual)
        ' When the contour is kept, each visible segment or polyline whose vertices all coincide
        ' exactly in X and Y with contour vertices moves to the hidden layer "HidePolyline".
        ' Vertices are checked in order, and the check stops at the first one not found.
        If PropManual Then
            For n As Integer = 1 To conta_entita
                DatoPolimeno = entGrafiche.EntDisPiantaByIndex(n)
                If myLayers.LayerByIndex(DatoPolimeno.Layer).Visibile Then
                    If DatoPolimeno.Tipo = 8 Or DatoPolimeno.Tipo = 1 Then   'polimeno or segmento 
                        Dim CompoN As Boolean = True
                        For I_vertex = 1 To DatoPolimeno.Num
                            Dim foundOneVertexEqual As Boolean = False
                            For j As Integer = 1 To ContaLati
                                If ListaContorno(j - 1).Coord.x = DatoPolimeno.VertexCoords(I_vertex).x And
                                ListaContorno(j - 1).Coord.y = DatoPolimeno.VertexCoords(I_vertex).y Then
                                    foundOneVertexEqual = True
                                    Exit For
                                End If
                            Next
                            CompoN = foundOneVertexEqual
                            If Not CompoN Then
                                Exit For
                            End If
                        Next
                        If CompoN Then
                            Dim IndEntImage As Integer = 0
                            ' Undo record 7 stores the entity before its layer changes. After the
                            ' two Shorts fill bytes 0 to 3, a 4-byte slot is skipped.
                            ' MemorizzaDatiUndoCAD writes the entity data and sets IndEntImage,
                            ' then the writer seeks back to offset 4 to fill the slot.
                            var_global.ReindirFileUndo()
                            var_global.MemUndo.Write(7S)
                            var_global.MemUndo.Write(CShort(CmdExternalData.ThpFinCAD))
                            var_global.MemUndo.Seek(4, SeekOrigin.Current)
                            MemorizzaDatiUndoCAD(IndEntImage, DatoPolimeno, n)
                            var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                            var_global.MemUndo.Write(IndEntImage)
                            var_global.MemUndo.Close()
                            Dim contalay As Short = myLayers.GetCount
                            ' A layer-count record is written as well, because the hidden layer
                            ' may be created below.
                            var_global.ReindirFileUndo()
                            var_global.MemUndo.Write(128S)
                            var_global.MemUndo.Write(CShort(CmdExternalData.ThpFinCAD))
                            var_global.MemUndo.Write(contalay) 'mi porto sempre i layer nuovi, non costa nulla
                            var_global.MemUndo.Close()
                            Dim strLayer As String = "HidePolyline"
                            Dim newLayer As Integer = myLayers.LayerIndexByName(strLayer)
                            ' A negative index means the layer is missing. The new layer is added
                            ' invisible, unlocked and printable, is taken to be the last index,
                            ' and the layer list is refreshed.
                            If newLayer < 0 Then
                                myLayers.AddNewLayer(strLayer)
                                Dim myNewLayer As CubeDoc.Types.Layer = myLayers.LayerByIndex(myLayers.GetCount)
                                myNewLayer.Bloccato = False
                                myNewLayer.Colore = 7S
                                myNewLayer.LineTypeScale = 1
                                myNewLayer.No_print = False
                                myNewLayer.Spessore = 1
                                myNewLayer.Tipo_linea = 0
                                myNewLayer.Visibile = False
                                DatoPolimeno.Layer = myLayers.GetCount
                                rito.PopolaListaLayer()
                            Else
                                DatoPolimeno.Layer = newLayer
                            End If
                        End If
                    End If
                End If
            Next
        Else
            ' With PropManual false the contour just created is removed again, and graphics are
            ' regenerated on both paths.
            myContorni.DeleteAllContorniAfterIndex(myContorni.GetCount - 1) 'cancello il doppione
        End If
        RigeneraGrafica(False, False)
        AggiornaAutoGestioneProgetto()

    End Sub
End Class

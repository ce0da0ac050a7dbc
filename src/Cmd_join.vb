' Joins two picked plan entities by extending or trimming them so they meet at a shared point.
' Each call handles one click: at step 1 (CmdIS.VarCmdS) it stores the first pick in
' LocalVarInteger(0..1) and P1Click, and at step 2 it stores the second pick in
' LocalVarInteger(2..3) and P2Click. It then acts on the pair of entity types: arc/arc,
' segment/segment, segment/polyline, polyline/polyline or segment/arc. Every branch that edits
' geometry first writes both entities to the undo stream through ReindirFileUndo, MemUndo and
' MemorizzaDatiUndoCAD, and only then moves vertices or rewrites arc angles. Refusing a pair after
' both picks shows a warning, clears both Sel flags and sends the command back to step 1.
Imports AppShared
Imports CubeDoc.Types
Imports CubeOfficeAppCore

Friend Class Cmd_join
    Inherits CmdBaseClass
    ''' <summary>
    ''' Called once per click. StriCmd is only passed on to SelezionaSingolaEntCAD and entGrafiche
    ''' is only used to look entities up by index. The step counter lives in CmdIS.VarCmdS, and the
    ''' picks carry over between calls in LocalVarInteger, P1Click and P2Click.
    ''' </summary>
    Public Shared Sub CimaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim direz As Double
        Dim Ris1 As Double
        Dim Ris2 As Double
        Dim AzimAref1 As Double
        Dim AzimAref2 As Double
        ' Scratch points shared by all branches. Slots 0 and 1 hold the first line's endpoints, or
        ' the two arc/arc intersections. Slots 2 and 3 hold the second line's endpoints or the two
        ' line/circle crossings. Slot 4 receives the join point.
        Dim VerticesInter(0 To 4) As CubeDoc.Types.co2d
        Dim dist As Double
        Dim appSeno As Double
        ' Each flag is set when an endpoint of the segment being tested already lies on the
        ' crossing point within var_global.Teta; both are reset before each segment is tested.
        Dim flagprimapar As Boolean
        Dim flagsecondapar As Boolean
        ' Direction from the crossing point to the second endpoint of the segment being tested,
        ' compared against direz.
        Dim secondapar As Double
        ' Starts at zero before the two MemorizzaDatiUndoCAD calls; its value afterwards is
        ' written into the four bytes skipped after the undo header.
        Dim App1 As Integer
        Dim Entita1 As CubeDoc.Types.Disegno
        Dim Entita2 As CubeDoc.Types.Disegno
        ' Holds the arc's centre in the segment/arc branch.
        Dim Polil As CubeDoc.Types.co2d = Nothing
        ' Nothing converts to 0 for a Double, so the radius is zero until the segment/arc branch
        ' reads VertexCoords(2).x.
        Dim raggio As Double = Nothing
        Dim Indice2 As Integer
        Dim Indice1 As Integer
        Dim VerticeSelez As CubeDoc.Types.co3d
        Dim tipoent As Short
        Dim indiceent As Integer
        Dim indiceVertice As Integer

        'Comando Cima
        If CmdIS.VarCmdS = 1 Then
            'primo click del comando: selezione della prima entita'
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, tipoent, indiceent, indiceVertice, VerticeSelez) Then
                ' The raw click is kept for step 2. The segment/segment branch projects it onto
                ' segment 1 to decide which side of the crossing survives, and the segment/arc
                ' branch uses it to pick one of the two crossings.
                P1Click = VerticeSelez
                ' A failed pick, or an index not above 0, leaves the step at 1, so the next click
                ' simply tries again.
                If indiceent > 0 Then
                    Dim EntSel As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(indiceent)
                    ' These five types are refused with a warning, and the step stays at 1.
                    If EntSel.EntityType = EntityTypeEnum.Circle _
                    Or EntSel.EntityType = EntityTypeEnum.Clothoid _
                    Or EntSel.EntityType = EntityTypeEnum.DimensionLine _
                    Or EntSel.EntityType = EntityTypeEnum.DimensionText _
                    Or EntSel.EntityType = EntityTypeEnum.Ellipse Then
                        MessageBox.Show(MsgLoader.GetMsg(1782), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    ' Slot 0 keeps the entity index and slot 1 the picked vertex index; for a
                    ' polyline the vertex index later selects which end edge is joined.
                    LocalVarInteger(0) = indiceent
                    LocalVarInteger(1) = indiceVertice
                    ' Setting Sel before Evidenzia keeps the first entity highlighted while the
                    ' second is picked; the step-2 rejection paths clear it again.
                    EntSel.Sel = True
                    EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)
                    ' Step 2 routes the next call into the second-click branch.
                    CmdIS.VarCmdS = 2
                    SetLblIstruz(MsgLoader.GetMsg(1776))
                    Exit Sub
                End If
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, tipoent, indiceent, indiceVertice, VerticeSelez) Then
                ' Kept for the segment/segment branch, where it is projected onto segment 2 to
                ' choose which side of the crossing is kept.
                P2Click = VerticeSelez
                ' As at step 1, a miss or a refused type leaves the step at 2 with the first
                ' entity still selected.
                If indiceent > 0 Then
                    Dim EntSel As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(indiceent)
                    If EntSel.EntityType = EntityTypeEnum.Circle _
                    Or EntSel.EntityType = EntityTypeEnum.Clothoid _
                    Or EntSel.EntityType = EntityTypeEnum.DimensionLine _
                    Or EntSel.EntityType = EntityTypeEnum.DimensionText _
                    Or EntSel.EntityType = EntityTypeEnum.Ellipse Then
                        MessageBox.Show(MsgLoader.GetMsg(1782), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    ' Slots 2 and 3 mirror slots 0 and 1 for the second pick, so the branches
                    ' below read both picks only from LocalVarInteger.
                    LocalVarInteger(2) = indiceent
                    LocalVarInteger(3) = indiceVertice
                    EntSel.Sel = True
                    EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)
                    ' Both entities are re-read by their stored index. The first five type tests
                    ' below are mutually exclusive, so at most one editing branch runs per pair.
                    Entita1 = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
                    Entita2 = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(2))

                    'secondo punto click==================================
                    If Entita2.EntityType = EntityTypeEnum.Arc And Entita1.EntityType = EntityTypeEnum.Arc Then
                        'caso 2 archi che si intersecano
                        'idea delle due intercette nome intercetta appartenente al primo arco e intercetta 1 al secondo arco
                        dist = Math.Sqrt((Entita2.VertexCoords(1).x - Entita1.VertexCoords(1).x) ^ 2 + (Entita2.VertexCoords(1).y - Entita1.VertexCoords(1).y) ^ 2)
                        'controllo se e' possibile innestare un'inviluppante comune
                        If (dist >= (Entita2.VertexCoords(2).x + Entita1.VertexCoords(2).x)) Or (dist <= Math.Abs(Entita2.VertexCoords(2).x - Entita1.VertexCoords(2).x)) Then
                            ' Two circles cross in two points only when the centre distance is
                            ' below the sum of the radii and above their difference. Tangent,
                            ' separate, nested or concentric arcs are refused and the command
                            ' restarts; so is the same arc picked twice, since its distance is 0.
                            MessageBox.Show(MsgLoader.GetMsg(1783), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            CmdIS.VarCmdS = 1
                            SetLblIstruz(MsgLoader.GetMsg(1234))
                            Entita1.Sel = False
                            Entita2.Sel = False
                            Exit Sub
                        End If
                        'trovo l'angolo al centro tra il centro della curva 1 e 2 (calcolo terzo lato::: tri rettangoli!!!!)
                        Dim Appsem As Double
                        ' Heron's formula on the triangle centre1–centre2–intersection, with sides
                        ' dist, r2 and r1; Appsem is the semiperimeter. Example: r1 = r2 = 5 and
                        ' dist = 6 give Appsem = 8.
                        Appsem = (dist + Entita2.VertexCoords(2).x + Entita1.VertexCoords(2).x) / 2
                        Dim AreaTri As Double
                        ' In the example AreaTri = sqrt(8·2·3·3) = 12; the range check above keeps
                        ' every factor positive, so the root is real.
                        AreaTri = Math.Sqrt(Appsem * (Appsem - dist) * (Appsem - Entita2.VertexCoords(2).x) * (Appsem - Entita1.VertexCoords(2).x))
                        Dim anglecentre As Double
                        ' Area = ½·dist·r1·sin(angle at centre 1), so this is that sine; in the
                        ' example 2·12/(6·5) = 0.8, and Asin then gives about 0.927 rad.
                        anglecentre = (2 * AreaTri) / (dist * Entita1.VertexCoords(2).x)
                        ' Math.Asin returns a value from 0 to π/2, so an obtuse angle is taken as
                        ' the supplement of that value.
                        anglecentre = Math.Asin(anglecentre)
                        ' By the law of cosines the angle at centre 1 is obtuse exactly when r2²
                        ' exceeds dist² + r1²; in the example 25 < 36 + 25, so the angle stays
                        ' acute.
                        If Entita2.VertexCoords(2).x ^ 2 > dist ^ 2 + Entita1.VertexCoords(2).x ^ 2 Then anglecentre = Math.PI - anglecentre
                        'trovo l'azimut del segmento che unisce i centri
                        dist = Entita2.VertexCoords(1).x - Entita1.VertexCoords(1).x
                        ' dist and appSeno now hold the x and y offsets from centre 1 to centre 2,
                        ' which Azimut turns into the centre-line direction direz.
                        appSeno = Entita2.VertexCoords(1).y - Entita1.VertexCoords(1).y
                        Call Azimut(dist, appSeno, direz)
                        'adesso intercetta meno stretta
                        appSeno = direz - anglecentre
                        ' Rotating the centre line back by the centre angle gives one
                        ' intersection; a negative result is wrapped up by 2π.
                        If appSeno < 0 Then appSeno = 2 * Math.PI + appSeno
                        ' Points are placed with Sin for x and Cos for y, which is the convention
                        ' the Azimut angles are used with throughout this method.
                        VerticesInter(0).x = Entita1.VertexCoords(1).x + Entita1.VertexCoords(2).x * Math.Sin(appSeno)
                        VerticesInter(0).y = Entita1.VertexCoords(1).y + Entita1.VertexCoords(2).x * Math.Cos(appSeno)
                        'adesso intercetta piu' stretta
                        appSeno = direz + anglecentre
                        ' The other intersection lies at direz plus the centre angle, wrapped back
                        ' below 2π.
                        If appSeno > 2 * Math.PI Then appSeno = appSeno - 2 * Math.PI
                        VerticesInter(1).x = Entita1.VertexCoords(1).x + Entita1.VertexCoords(2).x * Math.Sin(appSeno)
                        VerticesInter(1).y = Entita1.VertexCoords(1).y + Entita1.VertexCoords(2).x * Math.Cos(appSeno)
                        'Informazioni per Undo ed eventuale for successivo se ci saranno intersezioni
                        ReindirFileUndo()
                        ' The undo record written here starts with two Short values, followed by
                        ' four skipped bytes that are filled in after both entities are stored.
                        MemUndo.Write(CShort(10))
                        MemUndo.Write(CShort(ThpFinCAD))
                        MemUndo.Seek(4, IO.SeekOrigin.Current)
                        App1 = 0
                        ' Both entities are saved before any coordinate changes, so undo restores
                        ' the geometry as it was before the join; every editing branch repeats
                        ' this block.
                        MemorizzaDatiUndoCAD(App1, Entita1, LocalVarInteger(0))
                        MemorizzaDatiUndoCAD(App1, Entita2, LocalVarInteger(2))
                        ' Seeking to offset 4 from the start returns to the skipped slot when the
                        ' record begins at position 0, and App1's final value is written there.
                        MemUndo.Seek(4, IO.SeekOrigin.Begin)
                        MemUndo.Write(App1)
                        ' The stream is closed here, before any entity is edited.
                        MemUndo.Close()

                        'aggiornamento primo arco (prenota : 0 prima intercetta, 1 seconda)
                        dist = VerticesInter(1).x - Entita1.VertexCoords(1).x
                        ' Arc 1 now starts at intersection 1: the direction from its centre to
                        ' that point, converted by AzimutToDirez, becomes the start angle in
                        ' VertexCoords(2).y.
                        appSeno = VerticesInter(1).y - Entita1.VertexCoords(1).y
                        Call Azimut(dist, appSeno, AzimAref1)
                        Call AzimutToDirez(AzimAref1)
                        Entita1.SetVertexY(2, AzimAref1)

                        dist = VerticesInter(0).x - Entita1.VertexCoords(1).x
                        appSeno = VerticesInter(0).y - Entita1.VertexCoords(1).y
                        Call Azimut(dist, appSeno, AzimAref2)
                        Call AzimutToDirez(AzimAref2)
                        ' The sweep is the angle from the new start to intersection 0, with 2π
                        ' added when negative. Example: a start of 5.5 rad and an end of 0.5 rad
                        ' give 0.5 − 5.5 + 2π ≈ 1.28 rad.
                        direz = AzimAref2 - AzimAref1
                        If direz < 0 Then
                            direz = 2 * Math.PI + direz
                        End If
                        ' VertexCoords(2).z holds the sweep, so arc 1 now runs from intersection 1
                        ' to intersection 0.
                        Entita1.SetVertexZ(2, direz)

                        'aggiornamento secondo arco (prenota : 0 prima intercetta, 1 seconda)
                        dist = VerticesInter(0).x - Entita2.VertexCoords(1).x
                        ' Arc 2 gets the reverse order, from intersection 0 to intersection 1, so
                        ' both arcs end on the same two points.
                        appSeno = VerticesInter(0).y - Entita2.VertexCoords(1).y
                        Call Azimut(dist, appSeno, AzimAref1)
                        Call AzimutToDirez(AzimAref1)
                        Entita2.SetVertexY(2, AzimAref1)

                        dist = VerticesInter(1).x - Entita2.VertexCoords(1).x
                        appSeno = VerticesInter(1).y - Entita2.VertexCoords(1).y
                        Call Azimut(dist, appSeno, AzimAref2)
                        Call AzimutToDirez(AzimAref2)
                        direz = AzimAref2 - AzimAref1
                        If direz < 0 Then
                            direz = 2 * Math.PI + direz
                        End If
                        Entita2.SetVertexZ(2, direz)
                    End If
                    'FINE CASO ARCHI==========================================================================================================================================
                    If Entita1.EntityType = EntityTypeEnum.Segm And Entita2.EntityType = EntityTypeEnum.Segm Then
                        'caso rette
                        'rette dal p1 al p1 di ogni entita
                        VerticesInter(0).x = Entita1.VertexCoords(1).x
                        ' Slots 0 and 1 take segment 1's endpoints and slots 2 and 3 take segment
                        ' 2's; slot 4 will receive their crossing.
                        VerticesInter(0).y = Entita1.VertexCoords(1).y
                        VerticesInter(1).x = Entita1.VertexCoords(2).x
                        VerticesInter(1).y = Entita1.VertexCoords(2).y
                        VerticesInter(2).x = Entita2.VertexCoords(1).x
                        VerticesInter(2).y = Entita2.VertexCoords(1).y
                        VerticesInter(3).x = Entita2.VertexCoords(2).x
                        VerticesInter(3).y = Entita2.VertexCoords(2).y
                        'controllo che le rette siano diverse
                        If (VerticesInter(1).x = VerticesInter(0).x And VerticesInter(1).y = VerticesInter(0).y) Or (VerticesInter(3).x = VerticesInter(2).x And VerticesInter(3).y = VerticesInter(2).y) Or LocalVarInteger(0) = LocalVarInteger(2) Then
                            ' A zero-length segment has no direction, and picking the same segment
                            ' twice gives a single entity; either case is refused and the command
                            ' restarts.
                            MessageBox.Show(MsgLoader.GetMsg(1779), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            CmdIS.VarCmdS = 1
                            SetLblIstruz(MsgLoader.GetMsg(1234))
                            Entita1.Sel = False
                            Entita2.Sel = False
                            Exit Sub
                        End If
                        'trovo il punto di intersezione tra le 2 rette
                        ' Parallel lines have no crossing point, and the pair is refused.
                        If Not intersection(VerticesInter(0).x, VerticesInter(0).y, VerticesInter(1).x, VerticesInter(1).y, VerticesInter(2).x, VerticesInter(2).y, VerticesInter(3).x, VerticesInter(3).y, VerticesInter(4).x, VerticesInter(4).y) Then
                            MessageBox.Show(MsgLoader.GetMsg(1780), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            CmdIS.VarCmdS = 1
                            SetLblIstruz(MsgLoader.GetMsg(1234))
                            Entita1.Sel = False
                            Entita2.Sel = False
                            Exit Sub
                        Else
                            'primo comando da appllicare all'undo
                            ReindirFileUndo()
                            ' The undo record is written only after the crossing exists, so a
                            ' refused pair leaves no undo entry.
                            MemUndo.Write(CShort(10))
                            MemUndo.Write(CShort(ThpFinCAD))
                            MemUndo.Seek(4, IO.SeekOrigin.Current)
                            App1 = 0
                            MemorizzaDatiUndoCAD(App1, Entita1, LocalVarInteger(0))
                            MemorizzaDatiUndoCAD(App1, Entita2, LocalVarInteger(2))
                            MemUndo.Seek(4, IO.SeekOrigin.Begin)
                            MemUndo.Write(App1)
                            MemUndo.Close()
                            ' Segment 1 is handled first and then segment 2; each can be stretched
                            ' or cut independently of the other.
                            flagprimapar = False
                            flagsecondapar = False
                            'entita1 la piu' lunga
                            dist = VerticesInter(0).x - VerticesInter(4).x
                            ' direz becomes the direction from the crossing X to endpoint 0; the
                            ' next block gives secondapar, the direction from X to endpoint 1.
                            appSeno = VerticesInter(0).y - VerticesInter(4).y
                            Call Azimut(dist, appSeno, direz)
                            ' Both offsets below Teta means endpoint 0 sits on X, so its direction
                            ' is meaningless and is replaced below.
                            If Math.Abs(dist) < var_global.Teta And Math.Abs(appSeno) < var_global.Teta Then
                                'significa che il primo p0 e'di intersezione
                                flagprimapar = True
                            End If
                            dist = VerticesInter(1).x - VerticesInter(4).x
                            appSeno = VerticesInter(1).y - VerticesInter(4).y
                            Call Azimut(dist, appSeno, secondapar)
                            If Math.Abs(dist) < var_global.Teta And Math.Abs(appSeno) < var_global.Teta Then
                                'significa che il secondo p2 e'di intersezione
                                flagsecondapar = True
                            End If
                            ' Copying the defined direction over the meaningless one makes an
                            ' endpoint lying on X count as being on the same side as the other
                            ' endpoint, so the nearest-endpoint rule applies.
                            If flagprimapar = True Then direz = secondapar
                            If flagsecondapar = True Then secondapar = direz
                            ' Equal directions mean both endpoints lie on one side of X, so the
                            ' segment's endpoint nearest X moves there. Example: endpoints (0,0)
                            ' and (4,0) with X at (6,0) give Ris1 = 6 and Ris2 = 2, so endpoint 2
                            ' moves to (6,0).
                            If Math.Abs(direz - secondapar) < var_global.Teta Then
                                'retta 1 parallela a bisettrice tra le 2 bisettrici
                                'scelta della rettta p0,p1,p3 esclude rette a due angoli
                                dist = VerticesInter(4).x - VerticesInter(0).x
                                appSeno = VerticesInter(4).y - VerticesInter(0).y
                                Ris1 = Math.Sqrt(dist * dist + appSeno * appSeno)
                                dist = VerticesInter(4).x - VerticesInter(1).x
                                appSeno = VerticesInter(4).y - VerticesInter(1).y
                                Ris2 = Math.Sqrt(dist * dist + appSeno * appSeno)
                                ' Equal distances move endpoint 1.
                                If Ris1 <= Ris2 Then
                                    'asservo il p0
                                    Entita1.SetVertexX(1, VerticesInter(4).x)
                                    Entita1.SetVertexY(1, VerticesInter(4).y)
                                Else
                                    'azzero il p1
                                    Entita1.SetVertexX(2, VerticesInter(4).x)
                                    Entita1.SetVertexY(2, VerticesInter(4).y)
                                End If
                            Else
                                'proiezione del punto su primo segmento per decidere se asservire p0 o p1
                                fCAD.ProiectionPointOnLine(VerticesInter(0).x, VerticesInter(0).y, VerticesInter(1).x, VerticesInter(1).y, P1Click.x, P1Click.y, P1Click.x, P1Click.y)
                                dist = P1Click.x - VerticesInter(4).x
                                appSeno = P1Click.y - VerticesInter(4).y
                                Call Azimut(dist, appSeno, AzimAref1)
                                ' IEEERemainder folds the difference into −π..π, so wrapping
                                ' across 0 has no effect. Example: direz = 0.1 and a click azimuth
                                ' of 6.23 give about −0.15, inside π/12 (15°). That means the
                                ' click lies on endpoint 0's side, so endpoint 2 moves to X.
                                If Math.Abs(Math.IEEERemainder(AzimAref1 - direz, 2 * Math.PI)) < Math.PI / 12 Then
                                    'qua il secondo
                                    Entita1.SetVertexX(2, VerticesInter(4).x)
                                    Entita1.SetVertexY(2, VerticesInter(4).y)
                                Else
                                    ' The click lies on endpoint 2's side, so endpoint 1 is cut
                                    ' back to X.
                                    Entita1.SetVertexX(1, VerticesInter(4).x)
                                    Entita1.SetVertexY(1, VerticesInter(4).y)
                                End If
                            End If
                            'SECONDA RETTA
                            flagprimapar = False
                            ' Segment 2 repeats the test with slots 2 and 3 and P2Click; the flags
                            ' are reset so that segment 1's result does not carry over.
                            flagsecondapar = False
                            'entita2 la piu' lunga
                            dist = VerticesInter(2).x - VerticesInter(4).x
                            appSeno = VerticesInter(2).y - VerticesInter(4).y
                            Call Azimut(dist, appSeno, direz)
                            If Math.Abs(dist) < var_global.Teta And Math.Abs(appSeno) < var_global.Teta Then
                                'primo p1
                                flagprimapar = True
                            End If
                            dist = VerticesInter(3).x - VerticesInter(4).x
                            appSeno = VerticesInter(3).y - VerticesInter(4).y
                            Call Azimut(dist, appSeno, secondapar)
                            If Math.Abs(dist) < var_global.Teta And Math.Abs(appSeno) < var_global.Teta Then
                                'secondo p2
                                flagsecondapar = True
                            End If
                            ' The same substitution as for segment 1 when an endpoint of segment 2
                            ' is already on X.
                            If flagprimapar = True Then direz = secondapar
                            If flagsecondapar = True Then secondapar = direz
                            ' Same-side endpoints: segment 2 changes at the end nearest X, with
                            ' ties moving endpoint 1.
                            If Math.Abs(direz - secondapar) < var_global.Teta Then
                                'retta1 parallela a bisettrice tra le 2 bisettrici
                                'scelta della rettta p0,p1,p3 esclude rette a due angoli
                                dist = VerticesInter(4).x - VerticesInter(2).x
                                appSeno = VerticesInter(4).y - VerticesInter(2).y
                                Ris1 = Math.Sqrt(dist * dist + appSeno * appSeno)
                                dist = VerticesInter(4).x - VerticesInter(3).x
                                appSeno = VerticesInter(4).y - VerticesInter(3).y
                                Ris2 = Math.Sqrt(dist * dist + appSeno * appSeno)
                                If Ris1 <= Ris2 Then
                                    'asservo il p0
                                    Entita2.SetVertexX(1, VerticesInter(4).x)
                                    Entita2.SetVertexY(1, VerticesInter(4).y)
                                Else
                                    'azzero il p1
                                    Entita2.SetVertexX(2, VerticesInter(4).x)
                                    Entita2.SetVertexY(2, VerticesInter(4).y)
                                End If
                            Else
                                'proiezione del punto su primo segmento per decidere se asservire p0 o p1
                                fCAD.ProiectionPointOnLine(VerticesInter(2).x, VerticesInter(2).y, VerticesInter(3).x, VerticesInter(3).y, P2Click.x, P2Click.y, P2Click.x, P2Click.y)
                                dist = P2Click.x - VerticesInter(4).x
                                appSeno = P2Click.y - VerticesInter(4).y
                                Call Azimut(dist, appSeno, AzimAref1)
                                ' A click within 15° of the endpoint-1 direction moves endpoint 2
                                ' to X.
                                If Math.Abs(Math.IEEERemainder(AzimAref1 - direz, 2 * Math.PI)) < Math.PI / 12 Then
                                    'qua il secondo
                                    Entita2.SetVertexX(2, VerticesInter(4).x)
                                    Entita2.SetVertexY(2, VerticesInter(4).y)
                                Else
                                    'qua il primo
                                    Entita2.SetVertexX(1, VerticesInter(4).x)
                                    Entita2.SetVertexY(1, VerticesInter(4).y)
                                End If
                            End If
                        End If
                        '=====================================================================================================================
                        '=====================================================================================================================
                    End If

                    ' The pick order does not matter: the segment fills slots 0–1 and Indice1, and
                    ' the polyline fills slots 2–3 and Indice2.
                    If (Entita1.EntityType = EntityTypeEnum.Segm And Entita2.EntityType = EntityTypeEnum.Poline) Or (Entita1.EntityType = EntityTypeEnum.Poline And Entita2.EntityType = EntityTypeEnum.Segm) Then
                        'uno dei due e'segmento l'altro polil
                        If Entita1.EntityType = EntityTypeEnum.Segm Then
                            VerticesInter(0).x = Entita1.VertexCoords(1).x
                            VerticesInter(0).y = Entita1.VertexCoords(1).y
                            VerticesInter(1).x = Entita1.VertexCoords(2).x
                            VerticesInter(1).y = Entita1.VertexCoords(2).y
                            Indice1 = LocalVarInteger(0)
                        End If
                        If Entita2.EntityType = EntityTypeEnum.Segm Then
                            VerticesInter(0).x = Entita2.VertexCoords(1).x
                            VerticesInter(0).y = Entita2.VertexCoords(1).y
                            VerticesInter(1).x = Entita2.VertexCoords(2).x
                            VerticesInter(1).y = Entita2.VertexCoords(2).y
                            Indice1 = LocalVarInteger(2)
                        End If

                        If Entita1.EntityType = EntityTypeEnum.Poline Then
                            ' Only the first edge (vertex 1 picked) or the last edge (vertex Num −
                            ' 1 picked) can be joined, because the edge runs from the picked
                            ' vertex to the next one. For example, with Num = 5 only picks 1 and 4
                            ' are accepted.
                            If LocalVarInteger(1) <> 1 And LocalVarInteger(1) <> Entita1.Num - 1 Then
                                'controllo solo se il vertice spostato e'diverso dall'ultimo o dal primo
                                MessageBox.Show(MsgLoader.GetMsg(1784), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                CmdIS.VarCmdS = 1
                                SetLblIstruz(MsgLoader.GetMsg(1234))
                                Entita1.Sel = False
                                Entita2.Sel = False
                                Exit Sub
                            End If
                            ' The polyline edge from the picked vertex to the one after it becomes
                            ' the second line.
                            VerticesInter(2).x = Entita1.VertexCoords(LocalVarInteger(1)).x
                            VerticesInter(2).y = Entita1.VertexCoords(LocalVarInteger(1)).y
                            VerticesInter(3).x = Entita1.VertexCoords(LocalVarInteger(1) + 1).x
                            VerticesInter(3).y = Entita1.VertexCoords(LocalVarInteger(1) + 1).y
                            Indice2 = LocalVarInteger(0)
                        End If
                        If Entita2.EntityType = EntityTypeEnum.Poline Then
                            ' The same end-edge rule applies when the polyline was picked second,
                            ' reading slot 3.
                            If LocalVarInteger(3) <> 1 And LocalVarInteger(3) <> Entita2.Num - 1 Then
                                'controllo solo se il vertice spostato e'diverso dall'ultimo o dal primo
                                MessageBox.Show(MsgLoader.GetMsg(1784), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                CmdIS.VarCmdS = 1
                                SetLblIstruz(MsgLoader.GetMsg(1234))
                                Entita1.Sel = False
                                Entita2.Sel = False
                                Exit Sub
                            End If
                            VerticesInter(2).x = Entita2.VertexCoords(LocalVarInteger(3)).x
                            VerticesInter(2).y = Entita2.VertexCoords(LocalVarInteger(3)).y
                            VerticesInter(3).x = Entita2.VertexCoords(LocalVarInteger(3) + 1).x
                            VerticesInter(3).y = Entita2.VertexCoords(LocalVarInteger(3) + 1).y
                            Indice2 = LocalVarInteger(2)
                        End If
                        ' A polyline whose Flags equals 1 is refused; it is read again through
                        ' Indice2.
                        If entGrafiche.EntDisPiantaByIndex(Indice2).Flags = 1 Then
                            MessageBox.Show(MsgLoader.GetMsg(1785), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            CmdIS.VarCmdS = 1
                            SetLblIstruz(MsgLoader.GetMsg(1234))
                            Entita1.Sel = False
                            Entita2.Sel = False
                            Exit Sub
                        End If
                        'punto 4 e'il punto di intersezione
                        If Not intersection(VerticesInter(0).x, VerticesInter(0).y, VerticesInter(1).x, VerticesInter(1).y, VerticesInter(2).x, VerticesInter(2).y, VerticesInter(3).x, VerticesInter(3).y, VerticesInter(4).x, VerticesInter(4).y) Then
                            ' If the segment and the end edge have no crossing, the command
                            ' restarts before anything is written to undo.
                            MessageBox.Show(MsgLoader.GetMsg(1786), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            CmdIS.VarCmdS = 1
                            SetLblIstruz(MsgLoader.GetMsg(1234))
                            Entita1.Sel = False
                            Entita2.Sel = False
                            Exit Sub
                        End If
                        'informazioni per eventuale undo
                        ReindirFileUndo()
                        MemUndo.Write(CShort(10))
                        MemUndo.Write(CShort(ThpFinCAD))
                        MemUndo.Seek(4, IO.SeekOrigin.Current)
                        App1 = 0
                        MemorizzaDatiUndoCAD(App1, Entita1, LocalVarInteger(0))
                        MemorizzaDatiUndoCAD(App1, Entita2, LocalVarInteger(2))
                        MemUndo.Seek(4, IO.SeekOrigin.Begin)
                        MemUndo.Write(App1)
                        MemUndo.Close()

                        If Entita1.EntityType = EntityTypeEnum.Poline Then
                            ' On the first edge, vertex 1 moves to X; otherwise the vertex after
                            ' the pick moves (Num when Num − 1 was picked), so only an end of the
                            ' polyline changes.
                            If LocalVarInteger(1) = 1 Then
                                Entita1.SetVertexX(LocalVarInteger(1), VerticesInter(4).x)
                                Entita1.SetVertexY(LocalVarInteger(1), VerticesInter(4).y)
                            Else
                                Entita1.SetVertexX(LocalVarInteger(1) + 1, VerticesInter(4).x)
                                Entita1.SetVertexY(LocalVarInteger(1) + 1, VerticesInter(4).y)
                            End If
                        End If
                        If Entita2.EntityType = EntityTypeEnum.Poline Then
                            ' The same end-vertex rule applies when the polyline was picked
                            ' second.
                            If LocalVarInteger(3) = 1 Then
                                Entita2.SetVertexX(LocalVarInteger(3), VerticesInter(4).x)
                                Entita2.SetVertexY(LocalVarInteger(3), VerticesInter(4).y)
                            Else
                                Entita2.SetVertexX(LocalVarInteger(3) + 1, VerticesInter(4).x)
                                Entita2.SetVertexY(LocalVarInteger(3) + 1, VerticesInter(4).y)
                            End If
                        End If
                        'sostituire estremo piu'vicino per retta
                        Dim EntRetta As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(Indice1)
                        ' The segment is re-read through Indice1 and its endpoint nearer X moves
                        ' there, with ties moving endpoint 1; unlike the segment/segment case, the
                        ' click point is not consulted.
                        dist = VerticesInter(4).x - EntRetta.VertexCoords(1).x
                        appSeno = VerticesInter(4).y - EntRetta.VertexCoords(1).y
                        Ris1 = Math.Sqrt(dist * dist + appSeno * appSeno)
                        dist = VerticesInter(4).x - EntRetta.VertexCoords(2).x
                        appSeno = VerticesInter(4).y - EntRetta.VertexCoords(2).y
                        Ris2 = Math.Sqrt(dist * dist + appSeno * appSeno)
                        If Ris1 <= Ris2 Then
                            EntRetta.SetVertexX(1, VerticesInter(4).x)
                            EntRetta.SetVertexY(1, VerticesInter(4).y)
                        Else
                            EntRetta.SetVertexX(2, VerticesInter(4).x)
                            EntRetta.SetVertexY(2, VerticesInter(4).y)
                        End If
                    End If


                    ' Both picks must be end edges of their polylines, following the same Num − 1
                    ' rule as in the mixed case.
                    If Entita1.EntityType = EntityTypeEnum.Poline And Entita2.EntityType = EntityTypeEnum.Poline Then
                        'due polilinee
                        If LocalVarInteger(1) <> 1 And LocalVarInteger(1) <> Entita1.Num - 1 Then
                            MessageBox.Show(MsgLoader.GetMsg(1784), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            CmdIS.VarCmdS = 1
                            SetLblIstruz(MsgLoader.GetMsg(1234))
                            Entita1.Sel = False
                            Entita2.Sel = False
                            Exit Sub
                        End If
                        ' The first polyline's picked edge fills slots 0–1 and the second's fills
                        ' slots 2–3.
                        VerticesInter(0).x = Entita1.VertexCoords(LocalVarInteger(1)).x
                        VerticesInter(0).y = Entita1.VertexCoords(LocalVarInteger(1)).y
                        VerticesInter(1).x = Entita1.VertexCoords(LocalVarInteger(1) + 1).x
                        VerticesInter(1).y = Entita1.VertexCoords(LocalVarInteger(1) + 1).y

                        If LocalVarInteger(3) <> 1 And LocalVarInteger(3) <> Entita2.Num - 1 Then
                            MessageBox.Show(MsgLoader.GetMsg(1784), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            CmdIS.VarCmdS = 1
                            SetLblIstruz(MsgLoader.GetMsg(1234))
                            Entita1.Sel = False
                            Entita2.Sel = False
                            Exit Sub
                        End If
                        VerticesInter(2).x = Entita2.VertexCoords(LocalVarInteger(3)).x
                        VerticesInter(2).y = Entita2.VertexCoords(LocalVarInteger(3)).y
                        VerticesInter(3).x = Entita2.VertexCoords(LocalVarInteger(3) + 1).x
                        VerticesInter(3).y = Entita2.VertexCoords(LocalVarInteger(3) + 1).y
                        ' Flags is tested on both polylines, and either one equal to 1 refuses the
                        ' pair before the crossing is computed.
                        If Entita1.Flags = 1 Or Entita2.Flags = 1 Then
                            MessageBox.Show(MsgLoader.GetMsg(1785), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            CmdIS.VarCmdS = 1
                            SetLblIstruz(MsgLoader.GetMsg(1234))
                            Entita1.Sel = False
                            Entita2.Sel = False
                            Exit Sub
                        End If
                        ' If the two end edges have no crossing, the command restarts with nothing
                        ' written to undo.
                        If Not intersection(VerticesInter(0).x, VerticesInter(0).y, VerticesInter(1).x, VerticesInter(1).y, VerticesInter(2).x, VerticesInter(2).y, VerticesInter(3).x, VerticesInter(3).y, VerticesInter(4).x, VerticesInter(4).y) Then
                            MessageBox.Show(MsgLoader.GetMsg(1787), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            CmdIS.VarCmdS = 1
                            SetLblIstruz(MsgLoader.GetMsg(1234))
                            Entita1.Sel = False
                            Entita2.Sel = False
                            Exit Sub
                        End If
                        ReindirFileUndo()
                        MemUndo.Write(CShort(10))
                        MemUndo.Write(CShort(ThpFinCAD))
                        MemUndo.Seek(4, IO.SeekOrigin.Current)
                        App1 = 0
                        MemorizzaDatiUndoCAD(App1, Entita1, LocalVarInteger(0))
                        MemorizzaDatiUndoCAD(App1, Entita2, LocalVarInteger(2))
                        MemUndo.Seek(4, IO.SeekOrigin.Begin)
                        MemUndo.Write(App1)
                        MemUndo.Close()
                        ' Each polyline's end vertex on its picked edge moves to X: vertex 1 for a
                        ' first-edge pick, otherwise the vertex after the pick.
                        If LocalVarInteger(1) = 1 Then
                            Entita1.SetVertexX(LocalVarInteger(1), VerticesInter(4).x)
                            Entita1.SetVertexY(LocalVarInteger(1), VerticesInter(4).y)
                        Else
                            Entita1.SetVertexX(LocalVarInteger(1) + 1, VerticesInter(4).x)
                            Entita1.SetVertexY(LocalVarInteger(1) + 1, VerticesInter(4).y)
                        End If
                        If LocalVarInteger(3) = 1 Then
                            Entita2.SetVertexX(LocalVarInteger(3), VerticesInter(4).x)
                            Entita2.SetVertexY(LocalVarInteger(3), VerticesInter(4).y)
                        Else
                            Entita2.SetVertexX(LocalVarInteger(3) + 1, VerticesInter(4).x)
                            Entita2.SetVertexY(LocalVarInteger(3) + 1, VerticesInter(4).y)
                        End If
                    End If

                    'inizioCASO SEGMENTO E CERCHIO
                    If (Entita1.EntityType = EntityTypeEnum.Segm And Entita2.EntityType = EntityTypeEnum.Arc) Or (Entita1.EntityType = EntityTypeEnum.Arc And Entita2.EntityType = EntityTypeEnum.Segm) Then
                        'segmento con arco
                        If Entita1.EntityType = EntityTypeEnum.Segm Then
                            ' Whichever entity is the segment fills slots 0–1, and Indice1 records
                            ' its index.
                            VerticesInter(0).x = Entita1.VertexCoords(1).x
                            VerticesInter(0).y = Entita1.VertexCoords(1).y
                            VerticesInter(1).x = Entita1.VertexCoords(2).x
                            VerticesInter(1).y = Entita1.VertexCoords(2).y
                            Indice1 = LocalVarInteger(0)
                        End If
                        If Entita2.EntityType = EntityTypeEnum.Segm Then
                            VerticesInter(0).x = Entita2.VertexCoords(1).x
                            VerticesInter(0).y = Entita2.VertexCoords(1).y
                            VerticesInter(1).x = Entita2.VertexCoords(2).x
                            VerticesInter(1).y = Entita2.VertexCoords(2).y
                            Indice1 = LocalVarInteger(2)
                        End If

                        ' The arc contributes its centre (VertexCoords(1)) and its radius
                        ' (VertexCoords(2).x); Indice2 records which pick it was.
                        If Entita1.EntityType = EntityTypeEnum.Arc Then
                            Polil.x = Entita1.VertexCoords(1).x
                            Polil.y = Entita1.VertexCoords(1).y
                            raggio = Entita1.VertexCoords(2).x
                            Indice2 = LocalVarInteger(0)
                        End If
                        If Entita2.EntityType = EntityTypeEnum.Arc Then
                            Polil.x = Entita2.VertexCoords(1).x
                            Polil.y = Entita2.VertexCoords(1).y
                            raggio = Entita2.VertexCoords(2).x
                            Indice2 = LocalVarInteger(2)
                        End If
                        'intersezione tra retta e cerchio
                        If Not fCAD.intersection_line_circle(VerticesInter(0).x, VerticesInter(0).y, VerticesInter(1).x, VerticesInter(1).y, Polil.x, Polil.y, raggio, VerticesInter(2).x, VerticesInter(2).y, VerticesInter(3).x, VerticesInter(3).y) Then
                            ' The call fills slots 2 and 3 with the two crossings; when it returns
                            ' False, the command restarts.
                            MessageBox.Show(MsgLoader.GetMsg(1788), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            CmdIS.VarCmdS = 1
                            SetLblIstruz(MsgLoader.GetMsg(1234))
                            Entita1.Sel = False
                            Entita2.Sel = False
                            Exit Sub
                        End If
                        ReindirFileUndo()
                        MemUndo.Write(CShort(10))
                        MemUndo.Write(CShort(ThpFinCAD))
                        MemUndo.Seek(4, IO.SeekOrigin.Current)
                        App1 = 0
                        MemorizzaDatiUndoCAD(App1, Entita1, LocalVarInteger(0))
                        MemorizzaDatiUndoCAD(App1, Entita2, LocalVarInteger(2))
                        MemUndo.Seek(4, IO.SeekOrigin.Begin)
                        MemUndo.Write(App1)
                        MemUndo.Close()
                        'proseguo scegliendo l'intercetta piu' vicina al punto p1click
                        dist = Math.Sqrt((VerticesInter(2).x - P1Click.x) ^ 2 + (VerticesInter(2).y - P1Click.y) ^ 2)
                        appSeno = Math.Sqrt((VerticesInter(3).x - P1Click.x) ^ 2 + (VerticesInter(3).y - P1Click.y) ^ 2)
                        If dist <= appSeno Then
                            VerticesInter(4).x = VerticesInter(2).x
                            VerticesInter(4).y = VerticesInter(2).y
                        Else
                            VerticesInter(4).x = VerticesInter(3).x
                            VerticesInter(4).y = VerticesInter(3).y
                        End If
                        'modifica andrebbe fatta su 2 enit con indice 1 e 2
                        Dim EntArco As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(Indice2)
                        ' The segment's endpoint nearer the chosen crossing moves onto it, with
                        ' ties moving endpoint 1.
                        Dim EntRetta As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(Indice1)
                        'trovo il punto piu vicino x l'asservimento della retta
                        dist = Math.Sqrt((VerticesInter(0).x - VerticesInter(4).x) ^ 2 + (VerticesInter(0).y - VerticesInter(4).y) ^ 2)
                        appSeno = Math.Sqrt((VerticesInter(1).x - VerticesInter(4).x) ^ 2 + (VerticesInter(1).y - VerticesInter(4).y) ^ 2)
                        If dist <= appSeno Then
                            'asservimento p1
                            EntRetta.SetVertexX(1, VerticesInter(4).x)
                            EntRetta.SetVertexY(1, VerticesInter(4).y)
                        Else
                            'asservimento p2
                            EntRetta.SetVertexX(2, VerticesInter(4).x)
                            EntRetta.SetVertexY(2, VerticesInter(4).y)
                        End If
                        ' Slots 2 and 3 are reused for the arc's current start and end points.
                        ' They are built from the centre, the radius, the start angle y and start
                        ' plus sweep y + z, each with π/2 added and placed with Sin for x and Cos
                        ' for y.
                        VerticesInter(2).x = EntArco.VertexCoords(1).x + EntArco.VertexCoords(2).x * Math.Sin(EntArco.VertexCoords(2).y + Math.PI / 2)
                        VerticesInter(2).y = EntArco.VertexCoords(1).y + EntArco.VertexCoords(2).x * Math.Cos(EntArco.VertexCoords(2).y + Math.PI / 2)
                        VerticesInter(3).x = EntArco.VertexCoords(1).x + EntArco.VertexCoords(2).x * Math.Sin(EntArco.VertexCoords(2).y + EntArco.VertexCoords(2).z + Math.PI / 2)
                        VerticesInter(3).y = EntArco.VertexCoords(1).y + EntArco.VertexCoords(2).x * Math.Cos(EntArco.VertexCoords(2).y + EntArco.VertexCoords(2).z + Math.PI / 2)
                        ' Ris1 and Ris2 are the crossing's distances to the arc's start and end
                        ' points; the nearer end is the one replaced.
                        Ris1 = Math.Sqrt((VerticesInter(2).x - VerticesInter(4).x) ^ 2 + (VerticesInter(2).y - VerticesInter(4).y) ^ 2)
                        Ris2 = Math.Sqrt((VerticesInter(3).x - VerticesInter(4).x) ^ 2 + (VerticesInter(3).y - VerticesInter(4).y) ^ 2)
                        ' AzimAref1 becomes the crossing's angle seen from the centre, converted
                        ' by AzimutToDirez into the form stored in VertexCoords(2).y.
                        dist = VerticesInter(4).x - EntArco.VertexCoords(1).x
                        appSeno = VerticesInter(4).y - EntArco.VertexCoords(1).y
                        Call Azimut(dist, appSeno, AzimAref1)
                        Call AzimutToDirez(AzimAref1)
                        ' When the start is nearer, the start angle moves to the crossing and the
                        ' sweep is recomputed up to the unchanged end point; equal distances fall
                        ' to the other branch.
                        If Ris1 < Ris2 Then
                            EntArco.SetVertexY(2, AzimAref1)
                            'instert angle
                            dist = VerticesInter(3).x - EntArco.VertexCoords(1).x
                            appSeno = VerticesInter(3).y - EntArco.VertexCoords(1).y
                            Call Azimut(dist, appSeno, AzimAref2)
                            Call AzimutToDirez(AzimAref2)
                            direz = AzimAref2 - AzimAref1
                            If direz < 0 Then direz = 2 * Math.PI + direz
                            EntArco.SetVertexZ(2, direz)
                        Else
                            ' When the end is nearer, the start angle stays and only the sweep
                            ' changes, measured from the start point's angle to the crossing and
                            ' wrapped into 0..2π.
                            dist = VerticesInter(2).x - EntArco.VertexCoords(1).x
                            appSeno = VerticesInter(2).y - EntArco.VertexCoords(1).y
                            Call Azimut(dist, appSeno, AzimAref2)
                            Call AzimutToDirez(AzimAref2)
                            direz = AzimAref1 - AzimAref2
                            If direz < 0 Then direz = 2 * Math.PI + direz
                            EntArco.SetVertexZ(2, direz)
                        End If
                    End If
                    'Fine caso segmento e cerchio
                    If (Entita1.EntityType = EntityTypeEnum.Poline And Entita2.EntityType = EntityTypeEnum.Arc) Or (Entita1.EntityType = EntityTypeEnum.Arc And Entita2.Tipo >= 8) Then
                        ' This combination is tested only after the handled pairs; it is refused
                        ' with a warning and the command restarts.
                        MessageBox.Show(MsgLoader.GetMsg(1789), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        CmdIS.VarCmdS = 1
                        SetLblIstruz(MsgLoader.GetMsg(1234))
                        Entita1.Sel = False
                        Entita2.Sel = False
                        Exit Sub
                    End If
                    'RIGENERARE GRAFICA
                    Entita1.Sel = False
                    Entita2.Sel = False
                    RigeneraGrafica(False, False)
                    ' Returning to step 1 lets the next click start a new join.
                    CmdIS.VarCmdS = 1
                    SetLblIstruz(MsgLoader.GetMsg(1234))
                End If
            End If
        End If
    End Sub
End Class

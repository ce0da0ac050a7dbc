' Finds which editable grip of a selected drawing entity lies under a screen click, and records
' that hit for the edit command that follows. CercaPuntiNotevoliEnt walks the entity array in
' index order and builds each type's candidate points from its VertexCoords. It tests each point
' with SiPuntoSel, which maps world coordinates to screen pixels through mCAD2DWindow.R2S2D and
' compares them with the click. On the first hit it writes the shared form state TipoGrips and
' CmdExternalData.P1Click/P2Click, sets the ByRef Snap_i/Snap_Sub_i, and returns. On a miss every
' output keeps its previous value.
Imports System.Math
Imports CubeNativeUtilsInterop.ManagedExports
Imports CubeOfficeAppCore
Imports CubeDoc
Imports CubeDoc.Types

Partial Public Class rito
    Inherits RibbonForm
    Implements RitoInterfaceDef

    'CAD2D 2D

#Region "FUNZIONI AGGIORNATE PER L'UTILIZZO DEL CONTROLLO COMMANDMANAGER"

    ''' <summary>
    ''' Scans EntCAD from index 1 to its upper bound, so slot 0 is never examined. Control stops at
    ''' the first grip within tolerance. Earlier entities therefore win over later ones, and inside
    ''' an entity the order of the tests decides which grip is taken when several overlap on screen.
    ''' For example, on a zero-length line all three grips coincide and the start grip wins. Snap_i
    ''' receives the entity index. Snap_Sub_i receives the vertex index for per-vertex grips and 0
    ''' for every other grip. TipoGrips is a code that tells the caller which grip of which entity
    ''' type was hit.
    ''' </summary>
    Private Sub CercaPuntiNotevoliEnt(ByVal EntCAD() As Disegno, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, ByVal cdsx As Single, ByVal cdsy As Single)
        ' Indices 0..7 exist, but only 1..5 are written. The array is reused for every entity, so
        ' a slot keeps coordinates from an earlier entity until it is overwritten.
        Dim PuntiGrips(7) As co3d
        Dim i As Integer
        Dim j As Integer
        Dim NumVertici As Integer
        ' Filled by the ThpCAD.Azimut calls and then read to choose which end an offset grip is
        ' attached to.
        Dim Az As Double

        'Cerca grip su ogni entità selezionata
        For i = 1 To EntCAD.GetUpperBound(0)
            ' Only entities flagged as selected offer grips; unselected entities are skipped
            ' entirely.
            If EntCAD(i).Sel = True Then
                Select Case EntCAD(i).Tipo
                    ' Line grips: start, end and midpoint, tested in that order.
                    Case EntityTypeEnum.cubeRETTA
                        'RETTA   
                        PuntiGrips(1).x = EntCAD(i).VertexCoords(1).x      'inizio retta  (0='a riferimento)
                        PuntiGrips(1).y = EntCAD(i).VertexCoords(1).y
                        PuntiGrips(1).z = EntCAD(i).VertexCoords(1).z
                        PuntiGrips(2).x = EntCAD(i).VertexCoords(2).x      'fine retta
                        PuntiGrips(2).y = EntCAD(i).VertexCoords(2).y
                        PuntiGrips(2).z = EntCAD(i).VertexCoords(2).z
                        ' The midpoint is the plain average of the two ends, e.g. ends (0,0,0) and
                        ' (10,4,2) give (5,2,1).
                        PuntiGrips(3).x = (PuntiGrips(1).x + PuntiGrips(2).x) / 2   'centro retta
                        PuntiGrips(3).y = (PuntiGrips(1).y + PuntiGrips(2).y) / 2
                        PuntiGrips(3).z = (PuntiGrips(1).z + PuntiGrips(2).z) / 2

                        ' When an end is grabbed, P1Click gets the opposite end, which serves as
                        ' the anchor while the grabbed end moves.
                        If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                            TipoGrips = 1
                            CmdExternalData.P1Click = PuntiGrips(2) 'appoggio
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(PuntiGrips(2).x, PuntiGrips(2).y, cdsx, cdsy) = True Then
                            TipoGrips = 2
                            CmdExternalData.P1Click = PuntiGrips(1) 'appoggio
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(PuntiGrips(3).x, PuntiGrips(3).y, cdsx, cdsy) = True Then
                            ' The midpoint grip reports one of two codes depending on whether Ctrl
                            ' is held. P1Click is the midpoint itself in both cases.
                            If CtrlPress = False Then
                                TipoGrips = 3
                            Else
                                TipoGrips = 4
                            End If
                            CmdExternalData.P1Click = PuntiGrips(3)  'appoggio
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Arrow grips: the base point VertexCoords(1), plus four points at distance
                    ' VertexCoords(2).x from it along +x, -x, +y and -y, forming a cross.
                    Case EntityTypeEnum.cubeFRECCIA
                        'FRECCIA
                        PuntiGrips(1).x = EntCAD(i).VertexCoords(1).x      'inizio retta  (0='a riferimento)
                        PuntiGrips(1).y = EntCAD(i).VertexCoords(1).y
                        PuntiGrips(1).z = EntCAD(i).VertexCoords(1).z
                        ' Example: base (2,3) and distance 1.5 give cross points (3.5,3), (0.5,3),
                        ' (2,4.5) and (2,1.5). All four keep the base's z.
                        PuntiGrips(2).x = EntCAD(i).VertexCoords(1).x + EntCAD(i).VertexCoords(2).x  'fine retta
                        PuntiGrips(2).y = EntCAD(i).VertexCoords(1).y
                        PuntiGrips(2).z = EntCAD(i).VertexCoords(1).z
                        PuntiGrips(3).x = EntCAD(i).VertexCoords(1).x - EntCAD(i).VertexCoords(2).x  'fine retta
                        PuntiGrips(3).y = EntCAD(i).VertexCoords(1).y
                        PuntiGrips(3).z = EntCAD(i).VertexCoords(1).z
                        PuntiGrips(4).x = EntCAD(i).VertexCoords(1).x  'fine retta
                        PuntiGrips(4).y = EntCAD(i).VertexCoords(1).y + EntCAD(i).VertexCoords(2).x
                        PuntiGrips(4).z = EntCAD(i).VertexCoords(1).z
                        PuntiGrips(5).x = EntCAD(i).VertexCoords(1).x  'fine retta
                        PuntiGrips(5).y = EntCAD(i).VertexCoords(1).y - EntCAD(i).VertexCoords(2).x
                        PuntiGrips(5).z = EntCAD(i).VertexCoords(1).z

                        ' The base grip is tested first, so it wins over a cross point when both
                        ' fall inside the tolerance square.
                        If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                            If CtrlPress = False Then
                                TipoGrips = 5
                            Else
                                TipoGrips = 6
                            End If
                            CmdExternalData.P1Click = PuntiGrips(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(PuntiGrips(2).x, PuntiGrips(2).y, cdsx, cdsy) = True _
                            Or SiPuntoSel(PuntiGrips(3).x, PuntiGrips(3).y, cdsx, cdsy) = True Or _
                            SiPuntoSel(PuntiGrips(4).x, PuntiGrips(4).y, cdsx, cdsy) = True Or _
                            SiPuntoSel(PuntiGrips(5).x, PuntiGrips(5).y, cdsx, cdsy) = True Then
                            TipoGrips = 7
                            CmdExternalData.P1Click = PuntiGrips(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Three outer grips lie on a circle of radius VertexCoords(2).x around
                    ' VertexCoords(1). Their angles are VertexCoords(2).y (start), start plus
                    ' VertexCoords(2).z (end), and start plus half of .z (middle). The base point
                    ' is tested first.
                    Case EntityTypeEnum.cubeRETTANGOLO
                        'RETTANGOLO 

                        PuntiGrips(1).x = EntCAD(i).VertexCoords(1).x      'inizio retta  (0='a riferimento)
                        PuntiGrips(1).y = EntCAD(i).VertexCoords(1).y
                        PuntiGrips(1).z = EntCAD(i).VertexCoords(1).z
                        ' Sin(a+π/2) equals Cos(a) and Cos(a+π/2) equals -Sin(a), so each point is
                        ' base + r·(cos a, -sin a), with angles running clockwise from +x.
                        ' Example: base (0,0), r=2, start 0, span π/2 gives (2,0), end (0,-2) and
                        ' middle (1.414,-1.414).
                        PuntiGrips(2).x = EntCAD(i).VertexCoords(1).x + EntCAD(i).VertexCoords(2).x * Sin(EntCAD(i).VertexCoords(2).y + PI / 2)   'centro
                        PuntiGrips(2).y = EntCAD(i).VertexCoords(1).y + EntCAD(i).VertexCoords(2).x * Cos(EntCAD(i).VertexCoords(2).y + PI / 2)
                        PuntiGrips(2).z = EntCAD(i).VertexCoords(1).z
                        PuntiGrips(3).x = EntCAD(i).VertexCoords(1).x + EntCAD(i).VertexCoords(2).x * _
                            Sin(EntCAD(i).VertexCoords(2).y + EntCAD(i).VertexCoords(2).z + PI / 2)
                        PuntiGrips(3).y = EntCAD(i).VertexCoords(1).y + EntCAD(i).VertexCoords(2).x * _
                            Cos(EntCAD(i).VertexCoords(2).y + EntCAD(i).VertexCoords(2).z + PI / 2)
                        PuntiGrips(3).z = EntCAD(i).VertexCoords(1).z        'ampiezza
                        PuntiGrips(4).x = EntCAD(i).VertexCoords(1).x + EntCAD(i).VertexCoords(2).x * _
                            Sin(EntCAD(i).VertexCoords(2).y + EntCAD(i).VertexCoords(2).z / 2 + PI / 2)
                        PuntiGrips(4).y = EntCAD(i).VertexCoords(1).y + EntCAD(i).VertexCoords(2).x * _
                            Cos(EntCAD(i).VertexCoords(2).y + EntCAD(i).VertexCoords(2).z / 2 + PI / 2)
                        PuntiGrips(4).z = EntCAD(i).VertexCoords(1).z

                        ' Grabbing the base point reports one of two codes depending on Ctrl, and
                        ' P1Click is the base itself.
                        If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                            If CtrlPress = False Then
                                TipoGrips = 8
                            Else
                                TipoGrips = 9
                            End If
                            CmdExternalData.P1Click = PuntiGrips(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(PuntiGrips(2).x, PuntiGrips(2).y, cdsx, cdsy) = True Then
                            ' For each outer grip, P1Click and P2Click receive the other two outer
                            ' points, so the command knows the two grips that stay fixed.
                            TipoGrips = 10
                            CmdExternalData.P1Click = PuntiGrips(3)
                            CmdExternalData.P2Click = PuntiGrips(4)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(PuntiGrips(3).x, PuntiGrips(3).y, cdsx, cdsy) = True Then
                            TipoGrips = 11
                            CmdExternalData.P1Click = PuntiGrips(2)
                            CmdExternalData.P2Click = PuntiGrips(4)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(PuntiGrips(4).x, PuntiGrips(4).y, cdsx, cdsy) = True Then
                            TipoGrips = 12
                            CmdExternalData.P1Click = PuntiGrips(2)
                            CmdExternalData.P2Click = PuntiGrips(3)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' A point entity has a single grip at its own position, with a Ctrl-dependent
                    ' code.
                    Case EntityTypeEnum.cubePUNTO
                        'PUNTO          
                        PuntiGrips(1).x = EntCAD(i).VertexCoords(1).x      'centro punto 
                        PuntiGrips(1).y = EntCAD(i).VertexCoords(1).y
                        PuntiGrips(1).z = EntCAD(i).VertexCoords(1).z

                        If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                            If CtrlPress = False Then
                                TipoGrips = 21
                            Else
                                TipoGrips = 22
                            End If
                            CmdExternalData.P1Click = PuntiGrips(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Each vertex 1..Num is tested in order, so the lowest-index vertex wins when
                    ' vertices overlap. Snap_Sub_i carries that index. With Num 0 the loop is
                    ' skipped.
                    Case EntityTypeEnum.cubeSPLINEAPPROX
                        '   Polilinea
                        NumVertici = EntCAD(i).Num
                        For j = 1 To NumVertici
                            PuntiGrips(1).x = EntCAD(i).VertexCoords(j).x 'vertice polilinea
                            PuntiGrips(1).y = EntCAD(i).VertexCoords(j).y
                            PuntiGrips(1).z = EntCAD(i).VertexCoords(j).z
                            If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                                TipoGrips = 32
                                CmdExternalData.P1Click = PuntiGrips(1)
                                Snap_i = i
                                Snap_Sub_i = j
                                Exit Sub
                            End If
                        Next j
                        ' After the vertex loop, PuntiGrips(1) is passed to BaricPoliline and then
                        ' tested as one more grip with Snap_Sub_i 0. Vertex hits always take
                        ' precedence over it.
                        BaricPoliline(EntCAD(i), PuntiGrips(1).x, PuntiGrips(1).y, PuntiGrips(1).z)
                        If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                            TipoGrips = 33
                            CmdExternalData.P1Click = PuntiGrips(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Same vertex-then-center scheme as the approximated spline. Here the center
                    ' grip reports a Ctrl-dependent code.
                    Case EntityTypeEnum.cubePOLILINEA
                        '   Polilinea
                        NumVertici = EntCAD(i).Num
                        For j = 1 To NumVertici
                            PuntiGrips(1).x = EntCAD(i).VertexCoords(j).x 'vertice polilinea
                            PuntiGrips(1).y = EntCAD(i).VertexCoords(j).y
                            PuntiGrips(1).z = EntCAD(i).VertexCoords(j).z
                            If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                                TipoGrips = 13
                                CmdExternalData.P1Click = PuntiGrips(1)
                                Snap_i = i
                                Snap_Sub_i = j
                                Exit Sub
                            End If
                        Next j
                        BaricPoliline(EntCAD(i), PuntiGrips(1).x, PuntiGrips(1).y, PuntiGrips(1).z)
                        If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                            If CtrlPress = False Then
                                TipoGrips = 14
                            Else
                                TipoGrips = 15
                            End If
                            CmdExternalData.P1Click = PuntiGrips(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' The polygon always uses exactly three vertices, VertexCoords(1..3), whatever
                    ' Num holds.
                    Case EntityTypeEnum.cubePOLIGONO
                        'POLIGONO
                        For j = 1 To 3
                            PuntiGrips(1).x = EntCAD(i).VertexCoords(j).x      'vertice poligono
                            PuntiGrips(1).y = EntCAD(i).VertexCoords(j).y
                            PuntiGrips(1).z = EntCAD(i).VertexCoords(j).z
                            If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                                TipoGrips = 28
                                CmdExternalData.P1Click = PuntiGrips(1)
                                Snap_i = i
                                Snap_Sub_i = j
                                Exit Sub
                            End If
                        Next j

                        ' The center is the average of the three vertices. Example: (0,0,0),
                        ' (6,0,0) and (0,3,0) give (2,1,0).
                        PuntiGrips(1).x = (EntCAD(i).VertexCoords(1).x + EntCAD(i).VertexCoords(2).x + _
                            EntCAD(i).VertexCoords(3).x) / 3 'centro poligono
                        PuntiGrips(1).y = (EntCAD(i).VertexCoords(1).y + EntCAD(i).VertexCoords(2).y + _
                            EntCAD(i).VertexCoords(3).y) / 3
                        PuntiGrips(1).z = (EntCAD(i).VertexCoords(1).z + EntCAD(i).VertexCoords(2).z + _
                            EntCAD(i).VertexCoords(3).z) / 3
                        ' The center is tested only after no vertex matched, and its code depends
                        ' on Ctrl.
                        If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                            If CtrlPress = False Then
                                TipoGrips = 29
                            Else
                                TipoGrips = 30
                            End If
                            CmdExternalData.P1Click = PuntiGrips(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Arc grips: the center VertexCoords(1), and a point at half of
                    ' VertexCoords(0).x from the center in direction VertexCoords(2).y, using the
                    ' same clockwise-from-+x convention as above.
                    Case EntityTypeEnum.cubeARCO
                        '   Arco
                        PuntiGrips(1).x = EntCAD(i).VertexCoords(1).x      'centro arco    (0='a riferimento)
                        PuntiGrips(1).y = EntCAD(i).VertexCoords(1).y
                        PuntiGrips(1).z = EntCAD(i).VertexCoords(1).z
                        ' Example: center (5,5), VertexCoords(0).x = 4 and angle 0 give the radius
                        ' grip at (7,5), because 4·0.5·Sin(π/2) = 2 and Cos(π/2) = 0.
                        PuntiGrips(2).x = EntCAD(i).VertexCoords(1).x + EntCAD(i).VertexCoords(0).x * 0.5 * Sin(EntCAD(i).VertexCoords(2).y + PI / 2)  'estremo raggio (0='a riferimento)
                        PuntiGrips(2).y = EntCAD(i).VertexCoords(1).y + EntCAD(i).VertexCoords(0).x * 0.5 * Cos(EntCAD(i).VertexCoords(2).y + PI / 2)
                        PuntiGrips(2).z = EntCAD(i).VertexCoords(1).z

                        If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                            If CtrlPress = False Then
                                TipoGrips = 16
                            Else
                                TipoGrips = 17
                            End If
                            CmdExternalData.P1Click = PuntiGrips(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(PuntiGrips(2).x, PuntiGrips(2).y, cdsx, cdsy) = True Then
                            ' Grabbing the radius grip puts the center in P1Click as the fixed
                            ' reference for the change.
                            TipoGrips = 31
                            CmdExternalData.P1Click = PuntiGrips(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    Case EntityTypeEnum.cubeNPOLIGONO
                        '   Poligono regolare
                        NumVertici = EntCAD(i).Num
                        For j = 1 To NumVertici
                            PuntiGrips(1).x = EntCAD(i).VertexCoords(j).x 'primo vertice poligono
                            PuntiGrips(1).y = EntCAD(i).VertexCoords(j).y
                            PuntiGrips(1).z = EntCAD(i).VertexCoords(j).z
                            If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                                TipoGrips = 18
                                CmdExternalData.P1Click = PuntiGrips(1)
                                Snap_i = i
                                Snap_Sub_i = j
                                Exit Sub
                            End If
                        Next j

                        BaricPoliline(EntCAD(i), PuntiGrips(1).x, PuntiGrips(1).y, PuntiGrips(1).z)
                        If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                            If CtrlPress = False Then
                                TipoGrips = 19
                            Else
                                TipoGrips = 20
                            End If
                            CmdExternalData.P1Click = PuntiGrips(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Grips: two ends, their midpoint, and an offset point placed by the direction
                    ' from the first end to the second.
                    Case EntityTypeEnum.cubeCIRCONFERENZA
                        PuntiGrips(1).x = EntCAD(i).VertexCoords(1).x      'primo estremo
                        PuntiGrips(1).y = EntCAD(i).VertexCoords(1).y
                        PuntiGrips(1).z = EntCAD(i).VertexCoords(1).z
                        PuntiGrips(2).x = EntCAD(i).VertexCoords(2).x      'secondo estremo
                        PuntiGrips(2).y = EntCAD(i).VertexCoords(2).y
                        PuntiGrips(2).z = EntCAD(i).VertexCoords(2).z
                        PuntiGrips(3).x = (PuntiGrips(1).x + PuntiGrips(2).x) / 2   'punto medio
                        PuntiGrips(3).y = (PuntiGrips(1).y + PuntiGrips(2).y) / 2
                        PuntiGrips(3).z = (PuntiGrips(1).z + PuntiGrips(2).z) / 2

                        ThpCAD.Azimut(EntCAD(i).VertexCoords(2).x - EntCAD(i).VertexCoords(1).x, _
                            EntCAD(i).VertexCoords(2).y - EntCAD(i).VertexCoords(1).y, Az)
                        ' If Az is in [0, π], the offset VertexCoords(0) is added to the second
                        ' end; otherwise it is subtracted from the first end. Example: ends (0,0)
                        ' and (4,0) with offset (0,1) give either (4,1) or (0,-1).
                        If Az >= 0 And Az <= PI Then
                            PuntiGrips(4).x = PuntiGrips(2).x + EntCAD(i).VertexCoords(0).x   'punto di spostamento   (0='a riferimento)
                            PuntiGrips(4).y = PuntiGrips(2).y + EntCAD(i).VertexCoords(0).y
                            PuntiGrips(4).z = PuntiGrips(2).z
                        Else
                            PuntiGrips(4).x = PuntiGrips(1).x - EntCAD(i).VertexCoords(0).x
                            PuntiGrips(4).y = PuntiGrips(1).y - EntCAD(i).VertexCoords(0).y
                            PuntiGrips(4).z = PuntiGrips(1).z
                        End If

                        ' Grabbing either end stores the opposite end in P1Click as the anchor, as
                        ' for a line.
                        If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                            TipoGrips = 34
                            CmdExternalData.P1Click = PuntiGrips(2)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(PuntiGrips(2).x, PuntiGrips(2).y, cdsx, cdsy) = True Then
                            TipoGrips = 35
                            CmdExternalData.P1Click = PuntiGrips(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(PuntiGrips(3).x, PuntiGrips(3).y, cdsx, cdsy) = True Then
                            ' The midpoint code depends on Ctrl, and P1Click is the midpoint.
                            If CtrlPress = False Then
                                TipoGrips = 36
                            Else
                                TipoGrips = 37
                            End If
                            CmdExternalData.P1Click = PuntiGrips(3)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(PuntiGrips(4).x, PuntiGrips(4).y, cdsx, cdsy) = True Then
                            ' The offset grip reports its own position in P1Click.
                            TipoGrips = 38
                            CmdExternalData.P1Click = PuntiGrips(4)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Dimension grips come from fixed vertex slots 1, 2, 7, 8 and 9, so the entity
                    ' must hold at least nine vertices. Only x and y are copied, so z in these
                    ' slots is left as it was.
                    Case EntityTypeEnum.cubeQUOTATURA_LINEARE
                        'Quotatura lineare
                        PuntiGrips(1).x = EntCAD(i).VertexCoords(1).x           'inizio retta di quotatura
                        PuntiGrips(1).y = EntCAD(i).VertexCoords(1).y
                        PuntiGrips(2).x = EntCAD(i).VertexCoords(2).x           'fine retta di quotatura
                        PuntiGrips(2).y = EntCAD(i).VertexCoords(2).y
                        PuntiGrips(3).x = EntCAD(i).VertexCoords(7).x           'inizio frecce di quotatura
                        PuntiGrips(3).y = EntCAD(i).VertexCoords(7).y
                        PuntiGrips(4).x = EntCAD(i).VertexCoords(8).x           'fine frecce di quotatura
                        PuntiGrips(4).y = EntCAD(i).VertexCoords(8).y
                        PuntiGrips(5).x = EntCAD(i).VertexCoords(9).x           'fine retta razze di quotatura
                        PuntiGrips(5).y = EntCAD(i).VertexCoords(9).y

                        ' Grabbing either end of the measured segment sends points 7 and 8 in
                        ' P1Click and P2Click. Only their x and y are written, so the z of both
                        ' clicks keeps its previous value.
                        If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                            TipoGrips = 23
                            CmdExternalData.P1Click.x = PuntiGrips(3).x
                            CmdExternalData.P1Click.y = PuntiGrips(3).y
                            CmdExternalData.P2Click.x = PuntiGrips(4).x
                            CmdExternalData.P2Click.y = PuntiGrips(4).y
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(PuntiGrips(2).x, PuntiGrips(2).y, cdsx, cdsy) = True Then
                            TipoGrips = 24
                            CmdExternalData.P1Click.x = PuntiGrips(3).x
                            CmdExternalData.P1Click.y = PuntiGrips(3).y
                            CmdExternalData.P2Click.x = PuntiGrips(4).x
                            CmdExternalData.P2Click.y = PuntiGrips(4).y
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(PuntiGrips(3).x, PuntiGrips(3).y, cdsx, cdsy) = True Then
                            ' Grips 7, 8 and 9 each report their own x and y in P1Click; P2Click
                            ' is not touched.
                            TipoGrips = 25
                            CmdExternalData.P1Click.x = PuntiGrips(3).x
                            CmdExternalData.P1Click.y = PuntiGrips(3).y
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(PuntiGrips(4).x, PuntiGrips(4).y, cdsx, cdsy) = True Then
                            TipoGrips = 26
                            CmdExternalData.P1Click.x = PuntiGrips(4).x
                            CmdExternalData.P1Click.y = PuntiGrips(4).y
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(PuntiGrips(5).x, PuntiGrips(5).y, cdsx, cdsy) = True Then
                            TipoGrips = 27
                            CmdExternalData.P1Click.x = PuntiGrips(5).x
                            CmdExternalData.P1Click.y = PuntiGrips(5).y
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Vertices first, then the center from BaricPoliline, then an offset grip. The
                    ' first hit in that order wins.
                    Case EntityTypeEnum.cubeQUOTATURA_POLILINEA
                        'Quotatura polilinea
                        NumVertici = EntCAD(i).Num
                        For j = 1 To NumVertici
                            PuntiGrips(1).x = EntCAD(i).VertexCoords(j).x 'vertice polilinea
                            PuntiGrips(1).y = EntCAD(i).VertexCoords(j).y
                            PuntiGrips(1).z = EntCAD(i).VertexCoords(j).z
                            If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                                TipoGrips = 39
                                CmdExternalData.P1Click = PuntiGrips(1)
                                Snap_i = i
                                Snap_Sub_i = j
                                Exit Sub
                            End If
                        Next j
                        BaricPoliline(EntCAD(i), PuntiGrips(1).x, PuntiGrips(1).y, PuntiGrips(1).z)
                        If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                            If CtrlPress = False Then
                                TipoGrips = 40
                            Else
                                TipoGrips = 41
                            End If
                            CmdExternalData.P1Click = PuntiGrips(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        ' The direction of the last segment, from vertex Num-1 to vertex Num,
                        ' decides where the offset grip sits.
                        ThpCAD.Azimut(EntCAD(i).VertexCoords(EntCAD(i).Num).x - _
                            EntCAD(i).VertexCoords(EntCAD(i).Num - 1).x, EntCAD(i).VertexCoords(EntCAD(i).Num).y - _
                            EntCAD(i).VertexCoords(EntCAD(i).Num - 1).y, Az)
                        ' If Az is in [0, π], the grip is the last vertex plus VertexCoords(0);
                        ' otherwise it is the first vertex minus VertexCoords(0). Only x and y are
                        ' set here.
                        If Az >= 0 And Az <= PI Then
                            PuntiGrips(1).x = EntCAD(i).VertexCoords(EntCAD(i).Num).x + EntCAD(i).VertexCoords(0).x 'linea razza centro piu ultimo vertice   (0='a riferimento)
                            PuntiGrips(1).y = EntCAD(i).VertexCoords(EntCAD(i).Num).y + EntCAD(i).VertexCoords(0).y
                        Else
                            PuntiGrips(1).x = EntCAD(i).VertexCoords(1).x - EntCAD(i).VertexCoords(0).x  'punto di spostamento   (0='a riferimento)
                            PuntiGrips(1).y = EntCAD(i).VertexCoords(1).y - EntCAD(i).VertexCoords(0).y
                        End If
                        If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                            TipoGrips = 42
                            CmdExternalData.P1Click = PuntiGrips(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Text grips sit at fixed slots 2 and 7. Each is reported with the stored
                    ' vertex itself in P1Click, so z comes along unchanged.
                    Case EntityTypeEnum.cubeTESTO

                        If SiPuntoSel(EntCAD(i).VertexCoords(2).x, EntCAD(i).VertexCoords(2).y, cdsx, cdsy) = True Then
                            TipoGrips = 43
                            CmdExternalData.P1Click = EntCAD(i).VertexCoords(2)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                        ' Slot 7 is tested only when slot 2 missed, so slot 2 wins if both are
                        ' under the cursor.
                        If SiPuntoSel(EntCAD(i).VertexCoords(7).x, EntCAD(i).VertexCoords(7).y, cdsx, cdsy) = True Then
                            TipoGrips = 44
                            CmdExternalData.P1Click = EntCAD(i).VertexCoords(7)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Vertices, then the center, then one extra grip at the first vertex shifted
                    ' by VertexCoords(0), tested in that order.
                    Case EntityTypeEnum.cubeLINEAPOLIGONALE
                        'LINEEPOLIGONALE
                        NumVertici = EntCAD(i).Num
                        For j = 1 To NumVertici
                            PuntiGrips(1).x = EntCAD(i).VertexCoords(j).x 'vertice polilinea
                            PuntiGrips(1).y = EntCAD(i).VertexCoords(j).y
                            PuntiGrips(1).z = EntCAD(i).VertexCoords(j).z
                            If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                                TipoGrips = 45
                                CmdExternalData.P1Click = PuntiGrips(1)
                                Snap_i = i
                                Snap_Sub_i = j
                                Exit Sub
                            End If
                        Next j
                        BaricPoliline(EntCAD(i), PuntiGrips(1).x, PuntiGrips(1).y, PuntiGrips(1).z)
                        If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                            If CtrlPress = False Then
                                TipoGrips = 46
                            Else
                                TipoGrips = 47
                            End If
                            CmdExternalData.P1Click = PuntiGrips(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        ' Example: first vertex (10,20) and VertexCoords(0) = (3,-1) put this grip
                        ' at (13,19).
                        PuntiGrips(1).x = EntCAD(i).VertexCoords(1).x + EntCAD(i).VertexCoords(0).x
                        PuntiGrips(1).y = EntCAD(i).VertexCoords(1).y + EntCAD(i).VertexCoords(0).y
                        If SiPuntoSel(PuntiGrips(1).x, PuntiGrips(1).y, cdsx, cdsy) = True Then
                            TipoGrips = 48
                            CmdExternalData.P1Click = PuntiGrips(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Entity types not listed above offer no grips and leave every output
                    ' unchanged.
                    Case Else

                End Select
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Returns True when the world point (RealX, RealY), once mapped to screen pixels, falls inside
    ''' a square of half-side dim_sa centered on (ScreenX, ScreenY). The bounds are inclusive and z
    ''' is ignored.
    ''' </summary>
    Friend Function SiPuntoSel(ByVal RealX As Double, ByVal RealY As Double, ByVal ScreenX As Single, ByVal ScreenY As Single) As Boolean
        'Valuta se punto è nelle vicinanze del punto cliccato su schermo
        With mCAD2DWindow.R2S2D
            ' Example: with dim_sa = 4 and a click at (100,50), a point mapping to (103,46)
            ' matches because both differences are at most 4, while (105,50) does not.
            If (.RealToScreenX(RealX) >= ScreenX - dim_sa) And (.RealToScreenX(RealX) <= ScreenX + dim_sa) And _
                (.RealToScreenY(RealY) >= ScreenY - dim_sa) And (.RealToScreenY(RealY) <= ScreenY + dim_sa) Then
                SiPuntoSel = True
            Else
                SiPuntoSel = False
            End If
        End With
    End Function

    Private Sub obsolete_BarraProsp_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub obsolete_PicCAD3D_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub obsolete_PicCAD3D_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub obsolete_PicCAD3D_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub obsolete_PicCAD3D_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub obsolete_PicCAD3D_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
    End Sub

    Private Sub obsolete_PicCAD3D_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub obsolete_PicCAD3DCont_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    Private Sub obsolete_PicCAD3DCont_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub obsolete_PicCADPianta_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub obsolete_PicCADPianta_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub obsolete_PicCADPianta_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub obsolete_PicCADPianta_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub obsolete_PicCADPianta_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub obsolete_PicCADPianta_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
    End Sub

    Private Sub obsolete_PicCADPianta_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub obsolete_PicCADPiantaCont_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub obsolete_PicCADPiantaCont_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub obsolete_PicCADPiantaCont_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub obsolete_PicCADPiantaCont_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub obsolete_PicCADPiantaCont_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    Private Sub obsolete_FattoreGraficaPianta()
    End Sub

    Private Sub obsolete_FattoreGraficaVista3D()
    End Sub

#End Region

End Class

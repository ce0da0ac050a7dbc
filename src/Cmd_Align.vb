' Moves the selected entities, and the selected survey points if the user agrees, by a plan
' rotation plus a translation defined by two pairs of clicked points. CmdIS.VarCmdS drives the
' steps: 1 selects, 2 checks the selection, and 3 to 6 collect four points in rito.VettCoord.
' Points 1 and 3 form the source pair and points 2 and 4 the destination pair. On the last click
' the transform is computed and the entities are recorded in one undo record and moved. If the
' user agrees, the points go into a second record, and the command then returns to step 1. Entity
' vertices change only in x and y.
Imports CubeDoc
Imports AppShared
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.var_global

Friend Class Cmd_align
    Inherits CmdBaseClass

    Public Shared Sub AllineaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)


        Dim _DocM As CubeDocument = getActiveDocument()
        _DocM.GetLayers()
        Dim _PuntiTopo As CubePuntiTopo = _DocM.GetPuntiTopo()
        Dim i, j As Integer
        Dim vc As Types.co3d
        Dim PDx1, PDy1 As Double
        Dim PDx2, PDy2 As Double
        Dim Dtetx1, Dtety1 As Double
        Dim rotaz As Double
        Dim SnapT As Short
        Dim KK As Integer
        Dim NonSelPtiTopo As Boolean
        Dim SelOk As Boolean

        If CmdIS.VarCmdS = 1 Then
            SelezioneGenerale(StriCmd)
            Exit Sub
        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            SelOk = SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelSpecial_ONLY)
            If Not SelOk Then
                System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' The step here is 2, so this drops back to step 1 and the user can select again.
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Exit Sub
            End If
            CmdIS.VarCmdS = 3
            SetLblIstruz(MsgLoader.GetMsg(1791))
            Exit Sub
        ElseIf CmdIS.VarCmdS = 3 Then
            ' The four stored points are reallocated, and so cleared, each time step 3 runs, even
            ' when the input yields no coordinate. Indices 1 to 4 are used.
            ReDim rito.VettCoord(4)
            If EstraiCoordinate(StriCmd, vc, SnapT) Then
                SetLblIstruz(MsgLoader.GetMsg(1792))
                P1Click = vc
                rito.VettCoord(1) = vc
                CmdIS.VarCmdS = 4
            End If
            Exit Sub
        ElseIf CmdIS.VarCmdS = 4 Then
            If EstraiCoordinate(StriCmd, vc, SnapT) Then
                SetLblIstruz(MsgLoader.GetMsg(1793))
                ' The points are clicked in the order source 1, destination 1, source 2,
                ' destination 2.
                rito.VettCoord(2) = vc
                CmdIS.VarCmdS = 5
            End If
            Exit Sub
        ElseIf CmdIS.VarCmdS = 5 Then
            If EstraiCoordinate(StriCmd, vc, SnapT) Then
                SetLblIstruz(MsgLoader.GetMsg(1794))
                P1Click = vc
                rito.VettCoord(3) = vc
                CmdIS.VarCmdS = 6
            End If
            Exit Sub
        ElseIf CmdIS.VarCmdS = 6 Then
            If EstraiCoordinate(StriCmd, vc, SnapT) Then
                rito.VettCoord(4) = vc

                ' Takes the source direction V1→V3 and the destination direction V2→V4. The two
                ' segment lengths are never compared, so no scaling is applied.
                PDx1 = rito.VettCoord(3).x - rito.VettCoord(1).x
                PDy1 = rito.VettCoord(3).y - rito.VettCoord(1).y
                ThpCAD.Azimut(PDx1, PDy1, Dtetx1)

                PDx2 = rito.VettCoord(4).x - rito.VettCoord(2).x
                PDy2 = rito.VettCoord(4).y - rito.VettCoord(2).y
                ThpCAD.Azimut(PDx2, PDy2, Dtety1)
                rotaz = Dtety1 - Dtetx1
                ' Keeps the angle in [0, 2π). For example, -π/2 becomes 3π/2.
                If rotaz < 0.0R Then rotaz = 2.0R * System.Math.PI + rotaz

                ' Rotates V1 with the same matrix used for every vertex below (x cos + y sin, -x
                ' sin + y cos). Subtracting the result from V2 gives the translation, so V1 maps
                ' exactly onto V2. With rotaz = 0, V1 = (0,0) and V2 = (10,0), the translation is
                ' (10,0).
                PDx1 = rito.VettCoord(1).x * Math.Cos(rotaz) + rito.VettCoord(1).y * Math.Sin(rotaz)
                PDy1 = -rito.VettCoord(1).x * Math.Sin(rotaz) + rito.VettCoord(1).y * Math.Cos(rotaz)

                PDx1 = rito.VettCoord(2).x - PDx1
                PDy1 = rito.VettCoord(2).y - PDy1

                ReindirFileUndo()

                MemUndo.Write(25S)
                MemUndo.Write(CType(ThpFinCAD, Short))

                ' Reserves four bytes for the entity count, which is only known once the loop
                ' ends. They sit right after the two Short fields and are filled after the loop.
                MemUndo.Seek(4, System.IO.SeekOrigin.Current)
                KK = 0

                ' Every selected entity is recorded for undo before it changes and is deselected
                ' afterwards. This holds even when its type matches no case below and its geometry
                ' stays as it is.
                For j = 1 To entGrafiche.GetCount
                    Dim ED As Types.Disegno = entGrafiche.EntDisPiantaByIndex(j)
                    If ED.Sel Then

                        MemorizzaDatiUndoCAD(KK, ED, j)

                        Select Case ED.EntityType
                            Case Types.EntityTypeEnum.LineEnt, Types.EntityTypeEnum.RoundedRectangleEnt, Types.EntityTypeEnum.Face3DEnt, Types.EntityTypeEnum.PolyArcEnt, Types.EntityTypeEnum.CampituraEnt, Types.EntityTypeEnum.BoxEnt
                                For i = 1 To ED.Num
                                    vc.x = PDx1 + ED.get_VertexCoords(i).x * Math.Cos(rotaz) + ED.get_VertexCoords(i).y * Math.Sin(rotaz)
                                    vc.y = PDy1 - ED.get_VertexCoords(i).x * Math.Sin(rotaz) + ED.get_VertexCoords(i).y * Math.Cos(rotaz)
                                    ED.SetVertexX(i, vc.x)
                                    ED.SetVertexY(i, vc.y)
                                Next i

                            ' For these types only vertex 1 is transformed.
                            Case Types.EntityTypeEnum.textEnt, Types.EntityTypeEnum.CenterEnt, Types.EntityTypeEnum.BlockEnt
                                vc.x = PDx1 + ED.get_VertexCoords(1).x * Math.Cos(rotaz) + ED.get_VertexCoords(1).y * Math.Sin(rotaz)
                                vc.y = PDy1 - ED.get_VertexCoords(1).x * Math.Sin(rotaz) + ED.get_VertexCoords(1).y * Math.Cos(rotaz)
                                ED.SetVertexX(1, vc.x)
                                ED.SetVertexY(1, vc.y)
                            Case Types.EntityTypeEnum.PoliLineEnt
                                ' A positive TipoLin loops over GetVertexCount, while 0, -1 and -2
                                ' loop over Num. Any other negative value leaves the polyline
                                ' unmoved.
                                If ED.TipoLin > 0 Then
                                    For i = 1 To ED.GetVertexCount
                                        vc.x = PDx1 + ED.get_VertexCoords(i).x * Math.Cos(rotaz) + ED.get_VertexCoords(i).y * Math.Sin(rotaz)
                                        vc.y = PDy1 - ED.get_VertexCoords(i).x * Math.Sin(rotaz) + ED.get_VertexCoords(i).y * Math.Cos(rotaz)
                                        ED.SetVertexX(i, vc.x)
                                        ED.SetVertexY(i, vc.y)
                                    Next

                                ElseIf ED.TipoLin = 0 Or ED.TipoLin = -1 Or ED.TipoLin = -2 Then
                                    For i = 1 To ED.Num
                                        vc.x = PDx1 + ED.get_VertexCoords(i).x * Math.Cos(rotaz) + ED.get_VertexCoords(i).y * Math.Sin(rotaz)
                                        vc.y = PDy1 - ED.get_VertexCoords(i).x * Math.Sin(rotaz) + ED.get_VertexCoords(i).y * Math.Cos(rotaz)
                                        ED.SetVertexX(i, vc.x)
                                        ED.SetVertexY(i, vc.y)
                                    Next i
                                End If
                            Case Types.EntityTypeEnum.EllipseEnt
                                vc.x = PDx1 + ED.get_VertexCoords(1).x * Math.Cos(rotaz) + ED.get_VertexCoords(1).y * Math.Sin(rotaz)
                                vc.y = PDy1 - ED.get_VertexCoords(1).x * Math.Sin(rotaz) + ED.get_VertexCoords(1).y * Math.Cos(rotaz)
                                ED.SetVertexX(1, vc.x)
                                ED.SetVertexY(1, vc.y)
                                ' The y of vertex 2 is treated as an angle: rotaz is added and the
                                ' result is wrapped into range. For example, 5.5 + 1.0 = 6.5
                                ' becomes about 0.217.
                                ED.SetVertexY(2, ED.GetVertexY(2) + rotaz)
                                If ED.get_VertexCoords(2).y > 2.0R * System.Math.PI Then
                                    ED.SetVertexY(2, ED.get_VertexCoords(2).y - 2.0R * System.Math.PI)
                                End If
                                If ED.get_VertexCoords(2).y < 0.0R Then
                                    ED.SetVertexY(2, 2.0R * System.Math.PI + ED.get_VertexCoords(2).y)
                                End If


                            Case Types.EntityTypeEnum.QuotaEnt
                                ' This case always transforms nine vertices, without reading Num.
                                For i = 1 To 9
                                    vc.x = PDx1 + ED.get_VertexCoords(i).x * Math.Cos(rotaz) + ED.get_VertexCoords(i).y * Math.Sin(rotaz)
                                    vc.y = PDy1 - ED.get_VertexCoords(i).x * Math.Sin(rotaz) + ED.get_VertexCoords(i).y * Math.Cos(rotaz)
                                    ED.SetVertexX(i, vc.x)
                                    ED.SetVertexY(i, vc.y)
                                Next
                            Case Types.EntityTypeEnum.QuotaAltimetricaEnt

                                ' Only vertex 2 is moved. CostruisciQuotaturaAltim then runs on
                                ' the entity with its own Stri.
                                vc.x = PDx1 + ED.get_VertexCoords(2).x * Math.Cos(rotaz) + ED.get_VertexCoords(2).y * Math.Sin(rotaz)
                                vc.y = PDy1 - ED.get_VertexCoords(2).x * Math.Sin(rotaz) + ED.get_VertexCoords(2).y * Math.Cos(rotaz)
                                ED.SetVertexX(2, vc.x)
                                ED.SetVertexY(2, vc.y)

                                CmdBaseClass.CostruisciQuotaturaAltim(ED, ED.Stri)
                        End Select

                        ED.Sel = False
                    End If
                Next j

                ' Writes the count that MemorizzaDatiUndoCAD left in KK into the reserved slot.
                MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
                MemUndo.Write(KK)
                MemUndo.Close()
                ' If the user answers Yes, the survey points go into a separate undo record with
                ' tag 33. Every selected point in the collection is recorded, moved and deselected;
                ' unselected points are skipped.
                If SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelPTOPO_Only) Then
                    If System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1795), MsgLoader.GetMsg(1796), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        ReindirFileUndo()

                        MemUndo.Write(33S)
                        MemUndo.Write(CType(ThpFinCAD, Short))
                        ' Uses the same reserved-count layout as the entity record, with tag 33.
                        MemUndo.Seek(4, System.IO.SeekOrigin.Current)
                        KK = 0


                        For j = 1 To _PuntiTopo.GetCount
                            Dim _puntoTopo As CubePuntoTopo = _PuntiTopo.PointByIndex(j)
                            If Not _puntoTopo.Sel Then
                                ' Remembered so that a single notice can be shown after the loop.
                                NonSelPtiTopo = True
                                Continue For
                            End If
                            rito.MemorizzaDatiUndoPuntiTopo(KK, _puntoTopo, j)

                            vc.x = PDx1 + _puntoTopo.Pos.x * Math.Cos(rotaz) + _puntoTopo.Pos.y * Math.Sin(rotaz)
                            vc.y = PDy1 - _puntoTopo.Pos.x * Math.Sin(rotaz) + _puntoTopo.Pos.y * Math.Cos(rotaz)

                            _puntoTopo.AddFixedCoords(False, vc)
                            _puntoTopo.Sel = False
                        Next j

                        MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
                        MemUndo.Write(KK)
                        MemUndo.Close()
                        ' Contours are reprocessed once all the points have moved.
                        ElaboraTuttiContorni()
                        If NonSelPtiTopo Then System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1797), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Else
                        ' If the user answers No, the points stay where they are but lose their
                        ' selection.
                        _PuntiTopo.UnselectAll()
                    End If

                End If

                SetLblIstruz(MsgLoader.GetMsg(1170))
                CmdIS.VarCmdS = 1
                ' Returns to step 1 with message 601 set as the default input.
                CmdIS.VarCmdOpDef = MsgLoader.GetMsg(601)

                ' Passing Fast = False asks for the full regeneration rather than the fast one.
                RigeneraGrafica(False)

            End If
        End If

    End Sub


End Class

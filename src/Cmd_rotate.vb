' Rotates the selected drawing entities, and optionally the document's selected PuntiTopo points,
' about a base point, as a multi-step command driven by CmdExternalData.CmdIS.VarCmdS. Each call
' of RuotaCAD handles one user input and advances the step. The steps run 1 selection, 2 confirm,
' 3 base point, then 5 reference point or angle. Step 4 is entered only through the option at step
' 5, and it sets an extra angle offset. The base point, the reference point and the offset are
' kept in CmdExternalData between calls. Before any geometry changes, each rotated item is written
' to the undo stream, and the byte total goes into the header after the loop.
Imports System.Windows.Forms
Imports CubeOfficeAppCore
Imports CubeDoc
Imports AppShared
Imports AppSharedCS

Class Cmd_rotate
    Inherits CmdBaseClass


    ''' <summary>
    ''' entGrafiche holds the entities to rotate, while the points come from the active document. If
    ''' input fails to parse in steps 3 to 5, no branch advances VarCmdS, so the same step handles
    ''' the next input.
    ''' </summary>
    Public Shared Sub RuotaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim dwgDoc As CubeDoc.CubeDocument

        dwgDoc = var_global.getActiveDocument

        Dim puntiTopo As CubePuntiTopo = dwgDoc.GetPuntiTopo()

        Dim i As Integer
        Dim c As Integer
        Dim Xo As Double
        Dim Yo As Double
        Dim IntoCAD As CubeDoc.Types.co3d 'uso un dato di comodo
        Dim TipDato As Short
        Dim apS As Double
        Dim AngRad As Double
        Dim ApBuff As Double
        Dim FlagError As Boolean
        Dim TotUndoByteCAD As Integer

        If CmdExternalData.CmdIS.VarCmdS = 1 Then
            'primo click: utente deve selez elementi da ruotare
            SelezioneGenerale(StriCmd)
            Exit Sub
        ElseIf CmdExternalData.CmdIS.VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            'secondo click per eventuale opz "Fine"
            If SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelSpecial_ONLY) = False Then
                ' Only input equal to message 601 reaches here at step 2. Any other input at step
                ' 2 matches no branch and leaves the state as it is.
                MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Stepping back from 2 to 1 makes the next input restart the selection.
                CmdExternalData.CmdIS.VarCmdS = CmdExternalData.CmdIS.VarCmdS - 1
                Exit Sub
            Else
                CmdExternalData.CmdIS.VarCmdS = 3
                SetLblIstruz(MsgLoader.GetMsg(1808))
                Exit Sub
            End If
        ElseIf CmdExternalData.CmdIS.VarCmdS = 3 Then
            'indico punto base rotazione
            SetLblIstruz(MsgLoader.GetMsg(1809))
            If EstraiCoordinate(StriCmd, IntoCAD, TipDato, 0, "") = True Then
                CmdExternalData.P1Click = IntoCAD
                ' The reference point P2 is placed straight above the base, at the top of the
                ' viewport. A point picked at step 5 is then measured against the vertical through
                ' the base.
                CmdExternalData.P2Click.x = CmdExternalData.P1Click.x
                CmdExternalData.P2Click.y = CmdExternalData.R2S2D.vwpMaxY
                CmdExternalData.P2Click.z = CmdExternalData.P1Click.z
                ' Jumps to step 5. Step 4 is reached only by choosing option 1810 there.
                CmdExternalData.CmdIS.VarCmdS = 5
                CmdExternalData.CmdIS.VarCmdOpDef = MsgLoader.GetMsg(1810)
                ' Clears the extra angle offset, so an offset from an earlier run is not added
                ' again.
                CmdExternalData.LocalVarSingle(0) = 0
                Exit Sub
            End If
        ElseIf CmdExternalData.CmdIS.VarCmdS = 4 Then
            'inserito angolo rotazione
            If EstraiCoordinate(StriCmd, IntoCAD, TipDato, AngRad, "") = True Then
                'stato in uscita corretto
                CmdExternalData.LocalVarSingle(0) = AngRad * 3.141592653589793 / 200
                ' The value typed at step 4 is multiplied by π/200, so 100 becomes π/2. It is kept
                ' in LocalVarSingle(0) as an offset that step 5 adds to the final rotation,
                ' instead of being applied now.
                SetLblIstruz(MsgLoader.GetMsg(1809))
                CmdExternalData.CmdIS.VarCmdS = 5
                CmdExternalData.CmdIS.VarCmdOpDef = MsgLoader.GetMsg(1810)
                Exit Sub
            End If
        ElseIf CmdExternalData.CmdIS.VarCmdS = 5 Then
            'inserito punto di riferimento oppure angolo
            If (StriCmd.ToLower.Trim = MsgLoader.GetMsg(1810)) = True Then
                ' The input is trimmed and lowercased before the comparison, so it matches only if
                ' message 1810 is itself lowercase. The prompt shows the current offset converted
                ' back by 200/π, so an offset of π/2 shows as 100.00.
                SetLblIstruz(MsgLoader.GetMsg(1811) & " ({0.00} / [" & NumFormat.MyOutFormat(CmdExternalData.LocalVarSingle(0) * 200 / 3.141592653589793, "0.00", 0) & "])")
                CmdExternalData.CmdIS.VarCmdS = 4
                CmdExternalData.CmdIS.VarCmdOpDef = "0.00"
                Exit Sub
            Else
                'inserito angolo
                Cursor.Current = Cursors.WaitCursor    'cambio icona mouse
                If EstraiCoordinate(StriCmd, IntoCAD, TipDato, AngRad, "") = True Then
                    ' ControlloDirezione runs only when EstraiCoordinate reports TipDato 0.
                    If TipDato = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, IntoCAD.x, IntoCAD.y, IntoCAD.z, 0)
                    ' An angle of 0 means a point was given rather than a number. The rotation is
                    ' then the change in direction from base→P2 to base→picked point, plus the
                    ' offset.
                    If AngRad = 0 Then
                        Xo = CmdExternalData.P2Click.x - CmdExternalData.P1Click.x
                        Yo = CmdExternalData.P2Click.y - CmdExternalData.P1Click.y
                        ThpCAD.Azimut(Xo, Yo, apS)
                        ApBuff = apS
                        Xo = IntoCAD.x - CmdExternalData.P1Click.x
                        Yo = IntoCAD.y - CmdExternalData.P1Click.y
                        ThpCAD.Azimut(Xo, Yo, apS)
                        AngRad = apS
                        ' Example: take apS as measured from +Y toward +X, as the Sin/Cos rebuild
                        ' below implies. With a zero offset and the picked point due east of the
                        ' base, ApBuff is 0 and apS is π/2, so AngRad is π/2.
                        AngRad = AngRad - ApBuff + CmdExternalData.LocalVarSingle(0)
                    Else
                        ' A typed nonzero angle goes through UAngToRad first, and the offset is
                        ' added in radians after that.
                        AngRad = var_global.UAngToRad(AngRad) + CmdExternalData.LocalVarSingle(0)
                    End If
                    ' Undo header: a Short command code (7 here), then a Short from ThpFinCAD,
                    ' then four skipped bytes reserved for the Integer byte total written after
                    ' the loop.
                    ReindirFileUndo()
                    MemUndo.Write(CShort(7)) 'codice di rotazione
                    MemUndo.Write(CType(CmdExternalData.ThpFinCAD, Short))
                    MemUndo.Seek(4, 1)
                    TotUndoByteCAD = 0
                    ' Entities are indexed from 1 to GetCount, and only the selected ones are
                    ' changed.
                    For c = 1 To entGrafiche.GetCount
                        Dim entita As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(c)
                        With entita
                            If .Sel = True Then
                                'inserisco i dati nello stream e effettuo rotazione
                                MemorizzaDatiUndoCAD(TotUndoByteCAD, entita, c)
                                ' MemorizzaDatiUndoCAD runs before the Select Case, so the undo
                                ' stream holds the geometry as it was before rotation.
                                ' TotUndoByteCAD is passed in for each entity, and its final value
                                ' becomes the header total.
                                Select Case .EntityType
                                    Case CubeDoc.Types.EntityTypeEnum.Corda, CubeDoc.Types.EntityTypeEnum.Caratt, CubeDoc.Types.EntityTypeEnum.Etichetta, CubeDoc.Types.EntityTypeEnum.RigaMisura, CubeDoc.Types.EntityTypeEnum.EtichettaLibera, CubeDoc.Types.EntityTypeEnum.GrafoArcoRich, CubeDoc.Types.EntityTypeEnum.GrafoScivRich
                                        For i = 1 To .Num
                                            Xo = .get_VertexCoords(i).x - CmdExternalData.P1Click.x
                                            Yo = .get_VertexCoords(i).y - CmdExternalData.P1Click.y
                                            ThpCAD.Azimut(Xo, Yo, apS)
                                            ' Each vertex is turned about the base by rebuilding
                                            ' it from its distance r and its direction apS +
                                            ' AngRad, with x from Sin and y from Cos. Example: an
                                            ' offset of (3, 4) from the base has r = 5, and with
                                            ' AngRad = π/2 it becomes (4, -3), a clockwise quarter
                                            ' turn.
                                            .SetVertexX(i, CmdExternalData.P1Click.x + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Sin(apS + AngRad))
                                            .SetVertexY(i, CmdExternalData.P1Click.y + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Cos(apS + AngRad))
                                        Next
                                    ' Only vertex 1 is moved; any other vertex data of this type
                                    ' is left as it is.
                                    Case CubeDoc.Types.EntityTypeEnum.Cerchietto
                                        Xo = .get_VertexCoords(1).x - CmdExternalData.P1Click.x
                                        Yo = .get_VertexCoords(1).y - CmdExternalData.P1Click.y
                                        ThpCAD.Azimut(Xo, Yo, apS)
                                        .SetVertexX(1, CmdExternalData.P1Click.x + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Sin(apS + AngRad))
                                        .SetVertexY(1, CmdExternalData.P1Click.y + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Cos(apS + AngRad))
                                    Case CubeDoc.Types.EntityTypeEnum.Arco
                                        Xo = .get_VertexCoords(1).x - CmdExternalData.P1Click.x
                                        Yo = .get_VertexCoords(1).y - CmdExternalData.P1Click.y
                                        ThpCAD.Azimut(Xo, Yo, apS)
                                        .SetVertexX(1, CmdExternalData.P1Click.x + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Sin(apS + AngRad))
                                        .SetVertexY(1, CmdExternalData.P1Click.y + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Cos(apS + AngRad))
                                        ' For this type, vertex 2's Y holds an angle. It is turned
                                        ' by AngRad and wrapped once into 0..2π: 6.0 + 0.5 = 6.5
                                        ' becomes about 0.217, and a sum of exactly 2π is kept as
                                        ' is.
                                        apS = .get_VertexCoords(2).y + AngRad
                                        If apS > 6.283185307179586 Then apS = apS - 6.283185307179586
                                        If apS < 0 Then apS = 6.283185307179586 + apS
                                        .SetVertexY(2, apS)
                                    Case CubeDoc.Types.EntityTypeEnum.ArcoDiCerchio
                                        Xo = .get_VertexCoords(1).x - CmdExternalData.P1Click.x
                                        Yo = .get_VertexCoords(1).y - CmdExternalData.P1Click.y
                                        ThpCAD.Azimut(Xo, Yo, apS)
                                        .SetVertexX(1, CmdExternalData.P1Click.x + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Sin(apS + AngRad))
                                        .SetVertexY(1, CmdExternalData.P1Click.y + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Cos(apS + AngRad))
                                    Case CubeDoc.Types.EntityTypeEnum.HATCH
                                        ' With a positive TipoLin, every vertex up to
                                        ' GetVertexCount is turned; with 0, -1 or -2, only the
                                        ' first Num. Any other negative TipoLin leaves the hatch
                                        ' unrotated, though it has already been saved to undo and
                                        ' is still deselected.
                                        If .TipoLin > 0 Then
                                            For i = 1 To .GetVertexCount
                                                Xo = .get_VertexCoords(i).x - CmdExternalData.P1Click.x
                                                Yo = .get_VertexCoords(i).y - CmdExternalData.P1Click.y
                                                ThpCAD.Azimut(Xo, Yo, apS)
                                                .SetVertexX(i, CmdExternalData.P1Click.x + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Sin(apS + AngRad))
                                                .SetVertexY(i, CmdExternalData.P1Click.y + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Cos(apS + AngRad))
                                            Next i
                                        ElseIf .TipoLin = 0 Or .TipoLin = -1 Or .TipoLin = -2 Then
                                            For i = 1 To .Num
                                                Xo = .get_VertexCoords(i).x - CmdExternalData.P1Click.x
                                                Yo = .get_VertexCoords(i).y - CmdExternalData.P1Click.y
                                                ThpCAD.Azimut(Xo, Yo, apS)
                                                .SetVertexX(i, CmdExternalData.P1Click.x + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Sin(apS + AngRad))
                                                .SetVertexY(i, CmdExternalData.P1Click.y + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Cos(apS + AngRad))
                                            Next
                                        End If
                                    Case CubeDoc.Types.EntityTypeEnum.CandelettaSingola
                                        Xo = .get_VertexCoords(1).x - CmdExternalData.P1Click.x
                                        Yo = .get_VertexCoords(1).y - CmdExternalData.P1Click.y
                                        ThpCAD.Azimut(Xo, Yo, apS)
                                        .SetVertexX(1, CmdExternalData.P1Click.x + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Sin(apS + AngRad))
                                        .SetVertexY(1, CmdExternalData.P1Click.y + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Cos(apS + AngRad))
                                        apS = .get_VertexCoords(2).y + AngRad
                                        If apS > 6.283185307179586 Then apS = apS - 6.283185307179586
                                        If apS < 0 Then apS = 6.283185307179586 + apS
                                        .SetVertexY(2, apS)
                                    Case CubeDoc.Types.EntityTypeEnum.Profilo
                                        ' Vertices 1 to 9 are positions and are turned. Vertex
                                        ' 11's X holds an angle and is wrapped the same way as the
                                        ' arc's; vertex 10 is untouched.
                                        For i = 1 To 9
                                            Xo = .get_VertexCoords(i).x - CmdExternalData.P1Click.x
                                            Yo = .get_VertexCoords(i).y - CmdExternalData.P1Click.y
                                            ThpCAD.Azimut(Xo, Yo, apS)
                                            .SetVertexX(i, CmdExternalData.P1Click.x + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Sin(apS + AngRad))
                                            .SetVertexY(i, CmdExternalData.P1Click.y + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Cos(apS + AngRad))
                                        Next
                                        apS = .get_VertexCoords(11).x + AngRad
                                        If apS > 6.283185307179586 Then apS = apS - 6.283185307179586
                                        If apS < 0 Then apS = 6.283185307179586 + apS
                                        .SetVertexX(11, apS)
                                    Case CubeDoc.Types.EntityTypeEnum.QuotaAltimetrica
                                        ' Only vertex 2 is moved. CostruisciQuotaturaAltim then
                                        ' rebuilds the entity from it and .Stri.
                                        Xo = .get_VertexCoords(2).x - CmdExternalData.P1Click.x
                                        Yo = .get_VertexCoords(2).y - CmdExternalData.P1Click.y
                                        ThpCAD.Azimut(Xo, Yo, apS)
                                        .SetVertexX(2, CmdExternalData.P1Click.x + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Sin(apS + AngRad))
                                        .SetVertexY(2, CmdExternalData.P1Click.y + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Cos(apS + AngRad))
                                        CostruisciQuotaturaAltim(entita, .Stri)
                                End Select

                                'deseleziono l'elem
                                .Sel = False
                            End If
                        End With
                    Next c
                    ' Returns to offset 4, just after the two Short values, and fills in the byte
                    ' total reserved earlier.
                    MemUndo.Seek(4, 0)
                    MemUndo.Write(TotUndoByteCAD)
                    MemUndo.Close()

                    'rotazione Punti Topografici
                    If SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelPTOPO_Only) = True Then
                        ' The points are offered only when some are selected, and only after the
                        ' entity undo block is closed, so they get an undo block of their own.
                        If MessageBox.Show(MsgLoader.GetMsg(1812), MsgLoader.GetMsg(1813), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            'memorizza dati attuali in Undo
                            ReindirFileUndo()
                            ' Same header layout as above, with code 32. Each rotated point is
                            ' saved before it moves.
                            MemUndo.Write(CShort(32)) 'codice di rotazione punti
                            MemUndo.Write(CType(CmdExternalData.ThpFinCAD, Short))
                            MemUndo.Seek(4, 1)
                            TotUndoByteCAD = 0
                            For c = 1 To puntiTopo.GetCount
                                Dim punto As CubeDoc.CubePuntoTopo = puntiTopo.PointByIndex(c)
                                With punto
                                    If .Sel = True Then
                                        'inserisco i dati nello stream e effettuo rotazione
                                        MemorizzaDatiUndoPuntiTopo(TotUndoByteCAD, punto, c)

                                        Xo = .Pos.x - CmdExternalData.P1Click.x
                                        Yo = .Pos.y - CmdExternalData.P1Click.y
                                        ThpCAD.Azimut(Xo, Yo, apS)
                                        Dim pos As New CubeDoc.Types.co3d
                                        pos.x = CmdExternalData.P1Click.x + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Sin(apS + AngRad)
                                        pos.y = CmdExternalData.P1Click.y + (Math.Sqrt((Xo * Xo + Yo * Yo))) * Math.Cos(apS + AngRad)
                                        ' Only X and Y are turned; Z is taken from avgPos rather
                                        ' than from Pos.
                                        pos.z = .avgPos.z
                                        .AddFixedCoords(False, pos)
                                        'deseleziono l'elem
                                        .Sel = False
                                    End If
                                End With
                            Next c
                            MemUndo.Seek(4, 0)
                            MemUndo.Write(TotUndoByteCAD)
                            MemUndo.Close()
                            'ricostruzione contorni interessati e loro quotature
                            ElaboraTuttiContorni()
                            If FlagError = True Then MessageBox.Show(MsgLoader.GetMsg(1814), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            ' Declining clears the point selection, so it does not carry into the
                            ' next command.
                            puntiTopo.UnselectAll()
                        End If
                    End If

                    SetLblIstruz(MsgLoader.GetMsg(1155))
                    ' Returns to step 1 with option 601 as the default, ready for a new selection.
                    CmdExternalData.CmdIS.VarCmdS = 1
                    CmdExternalData.CmdIS.VarCmdOpDef = MsgLoader.GetMsg(601)
                    Cursor.Current = Cursors.Default    'Ripristino icona
                    RigeneraGrafica(False, False)
                    Exit Sub
                End If
            End If
        End If
    End Sub


End Class

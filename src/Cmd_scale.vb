' Scales the selected drawing entities about a base point as a step-driven command. Each call of
' ScalaCAD handles one input, and CmdExternalData.CmdIS.VarCmdS moves from selection (1) through
' confirmation (2) and base point (3) to the factor (4), then back to 1. The factor is either
' typed or taken as the planar distance from the base to a picked point. Each selected entity is
' saved to a new undo block before its coordinates change, and the block's byte total is patched
' into its header at the end.
Imports CubeDoc
Imports System.Windows.Forms
Imports CubeOfficeAppCore
Imports AppShared

Class Cmd_scale
    Inherits CmdBaseClass

    ''' <summary>
    ''' Only drawing entities take part: step 1 selects through SelezionaSoloCAD, and step 2 checks
    ''' SelCAD_Only.
    ''' </summary>
    Public Shared Sub ScalaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)

        Dim IntoCAD As CubeDoc.Types.co3d 'uso un dato di comodo
        Dim TipDato As Short
        Dim i As Integer
        Dim R As Double
        Dim c As Integer
        Dim Xo As Double
        Dim Yo As Double
        Dim Zo As Double

        If CmdExternalData.CmdIS.VarCmdS = 1 Then
            'sono all'inizio: utente deve selez elementi da scalare
            SelezionaSoloCAD(StriCmd, entGrafiche, 0)
            Exit Sub
        ElseIf CmdExternalData.CmdIS.VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            'secondo click per eventuale opz "Fine"
            If SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelCAD_Only) = False Then
                MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' With nothing selected, the step drops back to 1, so the next input restarts the
                ' selection.
                CmdExternalData.CmdIS.VarCmdS = CmdExternalData.CmdIS.VarCmdS - 1
                Exit Sub
            Else
                CmdExternalData.CmdIS.VarCmdS = 3
                SetLblIstruz(MsgLoader.GetMsg(1798))
                Exit Sub
            End If
        ElseIf CmdExternalData.CmdIS.VarCmdS = 3 Then
            SetLblIstruz(MsgLoader.GetMsg(1799) & " {1}")
            ' Setting the default here, before the base point is parsed, makes 1 the default
            ' answer at step 4.
            CmdExternalData.CmdIS.VarCmdOpDef = "1"
            If EstraiCoordinate(StriCmd, IntoCAD, TipDato, 0, "") = True Then
                CmdExternalData.P1Click = IntoCAD
                CmdExternalData.CmdIS.VarCmdS = 4
                Exit Sub
            End If
        ElseIf CmdExternalData.CmdIS.VarCmdS = 4 Then
            'inserito coordinata relativa
            EstraiCoordinate(StriCmd, IntoCAD, TipDato, R, "")
            If TipDato = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, IntoCAD.x, IntoCAD.y, IntoCAD.z, 0)
            ' A positive R is a typed factor and is used as is. A negative R is refused and the
            ' step stays at 4. An R of 0 means a point was given.
            If R > 0 Then
                'fattore inserito direttamente
            ElseIf R < 0 Then
                'ERROR
                MessageBox.Show(MsgLoader.GetMsg(1800), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            Else
                CmdExternalData.P2Click = IntoCAD
                Xo = CmdExternalData.P2Click.x - CmdExternalData.P1Click.x
                Yo = CmdExternalData.P2Click.y - CmdExternalData.P1Click.y
                ' The factor is the planar distance from the base to the picked point, ignoring Z.
                ' A point 3 east and 4 north of the base gives R = 5.
                R = (Math.Sqrt(Xo * Xo + Yo * Yo))
            End If
            ' These offsets make x*R - Xo equal base + (x - base)*R, so the base point stays
            ' fixed. Example: base X 10, R 2 and vertex X 15 give Xo = 10 and 30 - 10 = 20, which
            ' is twice the old distance of 5.
            Xo = CmdExternalData.P1Click.x * R - CmdExternalData.P1Click.x
            Yo = CmdExternalData.P1Click.y * R - CmdExternalData.P1Click.y
            Zo = CmdExternalData.P1Click.z * R - CmdExternalData.P1Click.z
            ReindirFileUndo()
            ' Undo header: Short code 16, then a Short from ThpFinCAD, then four bytes held for
            ' the Integer total.
            MemUndo.Write(CShort(16)) 'codice di scalatura
            MemUndo.Write(CType(CmdExternalData.ThpFinCAD, Short))
            MemUndo.Seek(4, 1)
            Dim TotUndoByteCAD As Integer = 0
            'scala CAD
            For c = 1 To entGrafiche.GetCount
                Dim entita As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(c)
                With entita
                    If .Sel = True Then
                        ' Saved before scaling, so undo holds the original coordinates.
                        MemorizzaDatiUndoCAD(TotUndoByteCAD, entita, c)
                        Select Case .EntityType
                            Case CubeDoc.Types.EntityTypeEnum.Corda, CubeDoc.Types.EntityTypeEnum.Caratt, CubeDoc.Types.EntityTypeEnum.Etichetta, CubeDoc.Types.EntityTypeEnum.RigaMisura
                                For i = 1 To .Num
                                    .SetVertexX(i, .get_VertexCoords(i).x * R - Xo)
                                    .SetVertexY(i, .get_VertexCoords(i).y * R - Yo)
                                    .SetVertexZ(i, .get_VertexCoords(i).z * R - Zo)
                                Next
                            Case CubeDoc.Types.EntityTypeEnum.Cerchietto, CubeDoc.Types.EntityTypeEnum.Arco
                                .SetVertexX(1, .get_VertexCoords(1).x * R - Xo)
                                .SetVertexY(1, .get_VertexCoords(1).y * R - Yo)
                                .SetVertexZ(1, .get_VertexCoords(1).z * R - Zo)
                                ' Vertex 2's X is multiplied by R with no offset, like a length. Y
                                ' and Z of vertex 2 stay as they are.
                                .SetVertexX(2, .get_VertexCoords(2).x * R)
                            Case CubeDoc.Types.EntityTypeEnum.ArcoDiCerchio
                                .SetVertexX(1, .get_VertexCoords(1).x * R - Xo)
                                .SetVertexY(1, .get_VertexCoords(1).y * R - Yo)
                                .SetVertexZ(1, .get_VertexCoords(1).z * R - Zo)
                            Case CubeDoc.Types.EntityTypeEnum.HATCH
                                ' For a positive TipoLin, vertices up to GetVertexCount are
                                ' scaled; for 0, -1 or -2, only the first Num. Other values leave
                                ' the hatch unscaled.
                                If .TipoLin > 0 Then
                                    For i = 1 To .GetVertexCount
                                        .SetVertexX(i, .get_VertexCoords(i).x * R - Xo)
                                        .SetVertexY(i, .get_VertexCoords(i).y * R - Yo)
                                        .SetVertexZ(i, .get_VertexCoords(i).z * R - Zo)
                                    Next i
                                ElseIf .TipoLin = 0 Or .TipoLin = -1 Or .TipoLin = -2 Then
                                    For i = 1 To .Num
                                        .SetVertexX(i, .get_VertexCoords(i).x * R - Xo)
                                        .SetVertexY(i, .get_VertexCoords(i).y * R - Yo)
                                        .SetVertexZ(i, .get_VertexCoords(i).z * R - Zo)
                                    Next
                                End If
                            Case CubeDoc.Types.EntityTypeEnum.CandelettaSingola
                                .SetVertexX(1, .get_VertexCoords(1).x * R - Xo)
                                .SetVertexY(1, .get_VertexCoords(1).y * R - Yo)
                                .SetVertexZ(1, .get_VertexCoords(1).z * R - Zo)
                                .SetVertexX(2, .get_VertexCoords(2).x * R)
                            Case CubeDoc.Types.EntityTypeEnum.GrafoArcoRich, CubeDoc.Types.EntityTypeEnum.GrafoScivRich, CubeDoc.Types.EntityTypeEnum.EtichettaLibera
                                For i = 1 To .Num
                                    .SetVertexX(i, .get_VertexCoords(i).x * R - Xo)
                                    .SetVertexY(i, .get_VertexCoords(i).y * R - Yo)
                                    .SetVertexZ(i, .get_VertexCoords(i).z * R - Zo)
                                Next
                                ' Vertex 0 is multiplied by R without the offset, so it scales
                                ' like a length rather than moving with the base.
                                .SetVertexX(0, .get_VertexCoords(0).x * R)
                                .SetVertexY(0, .get_VertexCoords(0).y * R)
                                .SetVertexZ(0, .get_VertexCoords(0).z * R)
                            Case CubeDoc.Types.EntityTypeEnum.Profilo
                                For i = 1 To 9
                                    .SetVertexX(i, .get_VertexCoords(i).x * R - Xo)
                                    .SetVertexY(i, .get_VertexCoords(i).y * R - Yo)
                                    .SetVertexZ(i, .get_VertexCoords(i).z * R - Zo)
                                Next
                                ' Vertices 1 to 9 move with the base; only vertex 10's X is
                                ' multiplied as a length.
                                .SetVertexX(10, .get_VertexCoords(10).x * R)
                            Case CubeDoc.Types.EntityTypeEnum.QuotaAltimetrica
                                ' Vertices 1 to 7 move with the base, while vertex 0's X and Y are
                                ' multiplied as lengths.
                                For i = 1 To 7
                                    .SetVertexX(i, .get_VertexCoords(i).x * R - Xo)
                                    .SetVertexY(i, .get_VertexCoords(i).y * R - Yo)
                                    .SetVertexZ(i, .get_VertexCoords(i).z * R - Zo)
                                Next
                                .SetVertexY(0, .get_VertexCoords(0).y * R)
                                .SetVertexX(0, .get_VertexCoords(0).x * R)
                        End Select
                        'deseleziono l'elem
                        .Sel = False
                    End If
                End With
            Next c
            ' Patches the byte total into the four bytes after the two Short values.
            MemUndo.Seek(4, 0)
            MemUndo.Write(TotUndoByteCAD)
            MemUndo.Close()
            SetLblIstruz(MsgLoader.GetMsg(1168))
            ' Returns to step 1 with option 601 as the default.
            CmdExternalData.CmdIS.VarCmdS = 1
            CmdExternalData.CmdIS.VarCmdOpDef = MsgLoader.GetMsg(601)
            RigeneraGrafica(False, False)
        End If
    End Sub


End Class

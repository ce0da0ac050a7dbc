' Explodes selected drawing entities and contours into separate line and text entities, in two
' command states held in CmdExternalData.CmdIS.VarCmdS. In state 1 each typed or clicked point is
' hit-tested in the active 2D or 3D window, first against drawing entities and then against
' contours. A hit entity is selected, or deselected when Shift is held, and a hit contour is
' selected. In state 2 the ENTER message writes an undo header, then walks the selected entities
' and contours, appends new entities for their pieces, clears each selection flag and returns to
' state 1.
Imports CubeDoc.Types
Imports CubeOfficeAppCore
Imports AppShared
Imports CubeDoc

Class Cmd_explode
Inherits CmdBaseClass



    ''' <summary>
    ''' Called once per command input: StriCmd is the entered text or coordinate, and entGrafiche is
    ''' the collection whose selected members are exploded and to which the new entities are
    ''' appended.
    ''' </summary>
    Public Shared Sub EsplodiCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)

        Dim bd As CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument
        bd.GetLayers()
        Dim pttopo As CubePuntiTopo = bd.GetPuntiTopo
        Dim contorni As CubeContorni = bd.GetContorni

        Dim Np, Ne, Ncon As Integer
        Dim x, y, z, n As Integer
        Dim p As co3d
        Dim q, qy As Single
        Dim flags As Short


        ' State 1 builds the selection one pick at a time. An input that is not message 1134 and
        ' does not parse as coordinates falls through and does nothing.
        If CmdExternalData.CmdIS.VarCmdS = 1 Then
            '1 PUNTO
            If StriCmd = AppShared.MsgLoader.GetMsg(1134) Then
                SelezioneConProprieta()
                Exit Sub
            End If

            If EstraiCoordinate(StriCmd, p, flags, 0, "") Then
                If ThpFinCAD = AppWindowIDs.ActiveWindowEnum.win2D Then
                    q = R2S2D.RealToScreenX(p.x)
                    qy = R2S2D.RealToScreenY(p.y)
                    SelezioneCAD(q, qy, Np, Ne, 0)

                ElseIf ThpFinCAD = AppWindowIDs.ActiveWindowEnum.win3D Then
                    ' In the 3D window the point is first made relative to OrigineVista3D and then
                    ' passed through the 3D screen mapping.
                    q = R2S3D.RealToScreenX3D(p.x - R2S3D.OrigineVista3D.x)
                    qy = R2S3D.RealToScreenY3D(p.y - R2S3D.OrigineVista3D.y)
                    SelezioneCAD3D(q, qy, Np, Ne, 0)
                End If

                ' A positive Np means the hit test found a drawing entity. Contours are tried only
                ' when it found none.
                If Np > 0 Then
                    'SELEZIONATO UN PUNTO (CAD)
                    Dim pPunto As Disegno

                    pPunto = entGrafiche.EntDisPiantaByIndex(Np)

                    If ShiftPress = False Then
                        pPunto.Sel = True
                        ' An entity with NumBlocco above 0 belongs to a block, so the whole block
                        ' is selected or deselected along with it.
                        If pPunto.NumBlocco > 0 Then
                            SelezionaBlocco(entGrafiche, pPunto.NumBlocco)
                        End If

                        EvidenziaSelezione.Evidenzia(CmdExternalData.DimFontTB, CmdExternalData.CmdIS)
                    Else
                        pPunto.Sel = False
                        If pPunto.NumBlocco > 0 Then
                            ToglieSelezioneBlocco(entGrafiche, pPunto.NumBlocco)
                        End If
                        RigeneraGrafica(False, False)
                    End If


                    Exit Sub
                Else

                    'SELEZIONO CONTORNO (CAD)
                    If ThpFinCAD = AppWindowIDs.ActiveWindowEnum.win2D Then
                        q = R2S2D.RealToScreenX(p.x)
                        qy = R2S2D.RealToScreenY(p.y)
                        SelezionaContorno(q, qy, Np, Ne)

                    ElseIf ThpFinCAD = AppWindowIDs.ActiveWindowEnum.win3D Then
                        q = R2S3D.RealToScreenX3D(p.x - R2S3D.OrigineVista3D.x)
                        qy = R2S3D.RealToScreenY3D(p.y - R2S3D.OrigineVista3D.y)
                        SelezionaContorno3D(q, qy, Np, Ne)
                    End If


                    ' Np now holds the contour index from the contour hit test. The contour is
                    ' marked and highlighted, with no Shift handling.
                    If Np > 0 Then
                        'SELEZIONATO UN CONTORNO (CAD)
                        contorni.ContornoByIndex(Np).Sel = True
                        If ThpFinCAD = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.win2D Then
                            CAD2D.EvidenziaContorno2D(Np, Nothing)
                        ElseIf ThpFinCAD = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.win3D Then
                            CAD3D.EvidenziaContorno3D(Np, Nothing)
                        End If
                    Else

                        'NON SELEZIONATO NULLA
                        'Velocizzazione selezioni successive
                        If ThpFinCAD = AppWindowIDs.ActiveWindowEnum.win2D Then
                            ' On a miss the point is kept in P1Click, offset by the 3D view origin
                            ' in the 3D window as in the hit test, and SelFin is set.
                            P1Click = p
                        ElseIf ThpFinCAD = AppWindowIDs.ActiveWindowEnum.win3D Then
                            P1Click.x = p.x - R2S3D.OrigineVista3D.x
                            P1Click.y = p.y - R2S3D.OrigineVista3D.y
                        End If

                        SelFin = True

                        Exit Sub
                    End If
                End If
            End If



        ElseIf CmdExternalData.CmdIS.VarCmdS = 2 And StriCmd = AppShared.MsgLoader.GetMsg(601) Then
            '(ENTER)
            Ne = entGrafiche.GetCount

            ' Ne is taken before anything is added, so the loop visits only entities present at
            ' ENTER and never re-explodes the lines it appends. The undo record holds only code
            ' 40, the window kind and this count.
            CubeOfficeAppCore.var_global.ReindirFileUndo()
            CubeOfficeAppCore.var_global.MemUndo.Write(40S)
            CubeOfficeAppCore.var_global.MemUndo.Write(CType(ThpFinCAD, Short))
            CubeOfficeAppCore.var_global.MemUndo.Write(Ne)
            CubeOfficeAppCore.var_global.MemUndo.Close()

            n = 0
            ' A selected entity of a type not listed in the Select Case produces nothing, but it
            ' is still unselected.
            For x = 1 To Ne
                Dim ent As Disegno = entGrafiche.EntDisPiantaByIndex(x)
                If ent.Sel Then
                    Select Case ent.EntityType
                        Case EntityTypeEnum.scarpata                               'SCARPATA
                            If ent.TipoLin > 0 Then

                                For y = ent.Num + 1 To ent.GetVertexCount Step 2
                                    n += 1
                                    Dim th As Disegno = entGrafiche.AddNewEntityOfType_AutoUID(EntityTypeEnum.linea)
                                    th.Colore = ent.Colore
                                    th.TipoLin = 1
                                    th.Spessore = 1
                                    th.SetVertexCount(2, False)
                                    th.set_VertexCoords(1, ent.get_VertexCoords(y))
                                    th.set_VertexCoords(2, ent.get_VertexCoords(y + 1))
                                Next
                            End If

                        Case EntityTypeEnum.polilinea           'POLILINEA
                            For y = 1 To ent.Num - 1
                                n += 1
                                Dim th As Disegno = entGrafiche.AddNewEntityOfType_AutoUID(EntityTypeEnum.linea)
                                th.Colore = ent.Colore
                                th.TipoLin = ent.TipoLin
                                th.Spessore = ent.Spessore
                                th.SetVertexCount(2, False)
                                th.set_VertexCoords(1, ent.get_VertexCoords(y))
                                th.set_VertexCoords(2, ent.get_VertexCoords(y + 1))
                            Next


                        Case EntityTypeEnum.rettangolo
                            For y = 1 To 3
                                n += 1
                                ' z wraps back to the first vertex: y of 1, 2, 3 gives z of 2, 3,
                                ' 1, so the lines are 1-2, 2-3 and 3-1, using only vertices 1 to
                                ' 3.
                                z = 1 + (y Mod 3)
                                Dim th As Disegno = entGrafiche.AddNewEntityOfType_AutoUID(EntityTypeEnum.linea)
                                th.Colore = ent.Colore
                                th.TipoLin = ent.TipoLin
                                th.Spessore = ent.Spessore
                                th.SetVertexCount(2, False)
                                th.set_VertexCoords(1, ent.get_VertexCoords(y))
                                th.set_VertexCoords(2, ent.get_VertexCoords(z))
                            Next

                        Case EntityTypeEnum.testoRTF                        'TESTO RTF
                            ' Vertex pairs 1-2, 3-4 and 5-6 become lines with TipoLin -1, but only
                            ' when the ends differ by more than Teta in x or y, so degenerate
                            ' pairs are skipped.
                            For y = 1 To 6 Step 2
                                If (Math.Abs(ent.get_VertexCoords(y).x - ent.get_VertexCoords(y + 1).x) > var_global.Teta) Or (Math.Abs(ent.get_VertexCoords(y).y - ent.get_VertexCoords(y + 1).y) > var_global.Teta) Then
                                    n += 1
                                    Dim th As Disegno = entGrafiche.AddNewEntityOfType_AutoUID(EntityTypeEnum.linea)
                                    th.Colore = ent.Colore
                                    th.TipoLin = -1
                                    th.Spessore = ent.Spessore
                                    th.SetVertexCount(2, False)
                                    th.set_VertexCoords(1, ent.get_VertexCoords(y))
                                    th.set_VertexCoords(2, ent.get_VertexCoords(y + 1))
                                End If
                            Next

                            'TESTO
                            n += 1
                            ' One testo entity is always added per testoRTF. Its vertex 1 is
                            ' vertex 9, and its vertex 2 takes x from the x of vertex 10, y from
                            ' the x of vertex 11, and z of 0.
                            Dim th1 As Disegno = entGrafiche.AddNewEntityOfType_AutoUID(EntityTypeEnum.testo)
                            th1.Colore = ent.Colore
                            th1.TipoLin = 0
                            th1.Spessore = 0
                            th1.Flags = 0
                            th1.SetVertexCount(2, False)
                            th1.set_VertexCoords(1, ent.get_VertexCoords(9))
                            th1.SetVertexX(2, ent.get_VertexCoords(10).x)
                            th1.SetVertexY(2, ent.get_VertexCoords(11).x)
                            th1.SetVertexZ(2, 0)
                            th1.StriNomi = ent.StriNomi
                            th1.Stri = StringaQuotatura(ent)
                    End Select

                    ' The source entity stays in the collection. Only its selection flag is
                    ' cleared.
                    ent.Sel = False

                End If
            Next

            'CONTORNI
            Ncon = contorni.GetCount
            For x = 1 To Ncon
                Dim contornoSel As Contorno = contorni.ContornoByIndex(x)
                If contornoSel.Sel Then

                    ' A contour gives NumV-1 lines between consecutive vertices. Colour, line type
                    ' and thickness are set to -1 rather than copied.
                    For y = 1 To contornoSel.NumV - 1
                        n += 1
                        Dim th As Disegno = entGrafiche.AddNewEntityOfType_AutoUID(EntityTypeEnum.linea)
                        th.Colore = -1
                        th.TipoLin = -1
                        th.Spessore = -1
                        th.SetVertexCount(2, False)
                        th.set_VertexCoords(1, contornoSel.vertex(y))
                        th.set_VertexCoords(2, contornoSel.vertex(y + 1))

                    Next
                    contornoSel.Sel = False
                End If
            Next

            ' When survey points are selected, a warning is shown and every topographic point is
            ' unselected. Points are not split by this command.
            If SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelPTOPO_Only) Then
                MessageBox.Show(AppShared.MsgLoader.GetMsg(1758), AppShared.MsgLoader.GetMsg(1759), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                pttopo.UnselectAll()
            End If
            RigeneraGrafica(False, False)


            ' After one ENTER the command returns to state 1 with message 601 as the default
            ' option, ready for a new selection.
            CmdExternalData.CmdIS.VarCmdS = 1
            SetLblIstruz(AppShared.MsgLoader.GetMsg(1173))
            CmdExternalData.CmdIS.VarCmdOpDef = AppShared.MsgLoader.GetMsg(601)
        End If
    End Sub
End Class

' Measuring and annotation commands for the main ribbon form. Each is a step machine driven by
' CmdIS.VarCmdS: every call passes the typed or picked input in StriCmd, EstraiCoordinate turns it
' into a point, and the step counter advances until a final step shows the result in a message
' box. That step then resets the counter to 1 and restores the prompt in LblIstruz, so the same
' command can be repeated at once. Picked points persist between calls in
' CmdExternalData.P1Click/P2Click and, for areas, in NumVC/VettCoord. The file also places a
' ground-elevation dimension entity, recording undo data first, and fills a hatch polygon.
Imports CubeCustomComponents
Imports CubeOfficeAppCore
Imports CubeDoc.Types.EntityTypeEnum
Imports CubeDoc
Imports System.Math
Imports System.Object
Imports CubeOffice.var_global
Imports CubePCLCoreInterop
Imports System.Windows.Forms.Ribbon
Imports CubeDoc.Types
Imports CmdCADDwg = CubeOffice.CmdCADDwg
Imports CmdCADDxf = CubeOffice.CmdCADDxf
Imports CmdExternalData = CubeOffice.CmdExternalData
Imports CmdBim360Doc = CubeOffice.CmdBim360Doc
Imports CmdStampaCategoria = CubeOffice.CmdStampaCategoria
Imports MsgLoaderImp = CubeOfficeAppCore.MsgLoaderImp
Imports CubeOfficeAppCore.CmdInputState.CmdInputStateHolder
Imports CubeOfficeAppCore.var_global
Imports CubeDoc.DocPayload
Imports AppSharedCS


Partial Public Class rito
    Inherits RibbonForm
    Implements RitoInterfaceDef

    ''' <summary>
    ''' Places a spot-elevation annotation at the picked point in a single step (step 1). TipoQt
    ''' picks the label: 1 shows the point's z; 2 shows its height difference from the active
    ''' calculation plane; 3 shows z with that difference in brackets; 4 shows the plane's
    ''' interpolated z at the point's x,y, with the difference in brackets. Any other TipoQt leaves
    ''' the text empty, but the entity is still created.
    ''' </summary>
    Friend Sub DisegnaQuotaTerreno(ByVal StriCmd As String, doc As CubeDocument, ByVal TipoQt As Short)
        Dim i As Integer
        Dim co As co3d

        ' Read before the undo record is written, because that record stores which window the
        ' entity was added in.
        Dim ActWIdx As AppWindowIDs.ActiveWindowEnum = getActiveWindow()


        Dim XH As CubeEntDisPianta = doc.GetEntDisPianta
        Dim xPC As CubePianiDiCalcolo = doc.GetPianiDiCalcolo
        Dim Pu As CubePianoCalcolo

        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, co) Then ' Se coordinate lette correttamente
                ' Impostazione quota
                Dim Qt As Single
                Dim StrQt As String = ""
                Select Case TipoQt
                    Case 1 ' Quota Z
                        ' A positive value gets an explicit "+" and exactly zero gets "±". A
                        ' negative value is passed as-is, so any minus sign comes from the
                        ' formatter.
                        If co.z > 0 Then
                            StrQt = DMPrefix & "+" & NumFormat.MyOutFormat(co.z, PrecQuotatura(DMPrec), 0) & DMSuffix
                        ElseIf co.z = 0 Then
                            StrQt = DMPrefix & "±" & NumFormat.MyOutFormat(co.z, PrecQuotatura(DMPrec), 0) & DMSuffix
                        Else
                            StrQt = DMPrefix & NumFormat.MyOutFormat(co.z, PrecQuotatura(DMPrec), 0) & DMSuffix
                        End If
                    Case 2 ' Quota in riferimento al piano orizzontale di calcolo
                        ' ModoQuota 4 blocks every mode that needs a calculation plane, and the
                        ' command ends without creating an entity.
                        If ModoQuota = 4 Then
                            MessageBox.Show(MsgLoaderImp.GetMsg(1670), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        Pu = xPC.GetPianoAttivo()
                        If IsNothing(Pu) Then
                            MessageBox.Show(MsgLoaderImp.GetMsg(1671), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        ' Qt is Single, so the plane's difference is stored at single precision
                        ' before it is formatted.
                        Qt = Pu.DifferenzaDiQuota(co.x, co.y, co.z)
                        If Qt > 0 Then
                            StrQt = DMPrefix & "+" & NumFormat.MyOutFormat(Qt, PrecQuotatura(DMPrec), 0) & DMSuffix
                        ElseIf Qt = 0 Then
                            StrQt = DMPrefix & "±" & NumFormat.MyOutFormat(Qt, PrecQuotatura(DMPrec), 0) & DMSuffix
                        Else
                            StrQt = DMPrefix & NumFormat.MyOutFormat(Qt, PrecQuotatura(DMPrec), 0) & DMSuffix
                        End If
                    Case 3 ' Quota in valore assoluto e differenza di quota rispetto al piano orizzontale di calcolo
                        If ModoQuota = 4 Then
                            MessageBox.Show(MsgLoaderImp.GetMsg(1670), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        Pu = xPC.GetPianoAttivo()
                        If IsNothing(Pu) Then
                            MessageBox.Show(MsgLoaderImp.GetMsg(1671), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        Qt = Pu.DifferenzaDiQuota(co.x, co.y, co.z)
                        If Qt > 0 Then
                            StrQt = DMPrefix & NumFormat.MyOutFormat(co.z, PrecQuotatura(DMPrec), 0) & " (+" & NumFormat.MyOutFormat(Qt, PrecQuotatura(DMPrec), 0) & ")" & DMSuffix
                        ElseIf Qt = 0 Then
                            StrQt = DMPrefix & NumFormat.MyOutFormat(co.z, PrecQuotatura(DMPrec), 0) & " (±" & NumFormat.MyOutFormat(Qt, PrecQuotatura(DMPrec), 0) & ")" & DMSuffix
                        Else
                            StrQt = DMPrefix & NumFormat.MyOutFormat(co.z, PrecQuotatura(DMPrec), 0) & " (" & NumFormat.MyOutFormat(Qt, PrecQuotatura(DMPrec), 0) & ")" & DMSuffix
                        End If
                    Case 4 ' Quota in valore assoluto e differenza di quota rispetto al piano triangolare di calcolo
                        If ModoQuota = 4 Then
                            MessageBox.Show(MsgLoaderImp.GetMsg(1670), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        Dim Pua As CubePianoCalcolo = xPC.GetPianoAttivo()
                        If IsNothing(Pua) Then
                            MessageBox.Show(MsgLoaderImp.GetMsg(1671), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        Dim Z As Double = Pua.InterpolaQuota(co.x, co.y)
                        ' The sign here is plane minus point, so a point below the plane gets "+".
                        ' Example: plane z 12.0 and point z 10.5 give Qt = +1.5 and the label
                        ' "12.0 (+1.5)", using the precision set by PrecQuotatura.
                        Qt = Z - co.z
                        If Qt > 0 Then
                            StrQt = DMPrefix & NumFormat.MyOutFormat(Z, PrecQuotatura(DMPrec), 0) & " (+" & NumFormat.MyOutFormat(Qt, PrecQuotatura(DMPrec), 0) & ")" & DMSuffix
                        ElseIf Qt = 0 Then
                            StrQt = DMPrefix & NumFormat.MyOutFormat(Z, PrecQuotatura(DMPrec), 0) & " (±" & NumFormat.MyOutFormat(Qt, PrecQuotatura(DMPrec), 0) & ")" & DMSuffix
                        Else
                            StrQt = DMPrefix & NumFormat.MyOutFormat(Z, PrecQuotatura(DMPrec), 0) & " (" & NumFormat.MyOutFormat(Qt, PrecQuotatura(DMPrec), 0) & ")" & DMSuffix
                        End If
                End Select
                ' The entity count before insertion is what goes into the undo record. The new
                ' entity then takes index count+1.
                i = XH.GetCount()  ' Puntatore oggetto corrente
                ' The undo record is written as Int16 1, then the window id, then the old count,
                ' and it is closed before the entity is added. This order must match whatever
                ' reads the undo file back.
                ReindirFileUndo()
                MemUndo.Write(Convert.ToInt16(1))
                MemUndo.Write(ActWIdx)
                MemUndo.Write(i)
                MemUndo.Close()
                i = i + 1
                Dim Ent As CubeDoc.Types.Disegno = XH.AddNewEntityOfType(i, D_Quota)
                With Ent
                    ' The dimension uses 7 vertices. Vertex 2 holds the picked point, and vertex 0
                    ' holds the text height in x and the symbol size in y.
                    .SetVertexCount(7, False)
                    .Colore = ImpostDis(1)
                    .Spessore = ImpostDis(3)
                    ' Clearing Flags marks this dimension as the ground-elevation kind, as the
                    ' inline note says.
                    .Flags = Nothing ' Quota terreno
                    .SetVertexCoord(2, co)

                    .TipoLin = DMTpSimbQt
                    ' DMHText is divided by 1000 before storing, e.g. 2.5 becomes 0.0025.
                    .SetVertexX(0, DMHText / 1000) ' Altezza testo
                    .SetVertexY(0, DMSimbQt) ' Dimensione simbolo
                    .StriNomi = DMFont
                    .Stri = StrQt ' Valore del testo
                    ' Builds the dimension's geometry from the entity and text set above, before
                    ' UpgradeBuffer is called with the finished entity.
                    CostruisciQuotaturaAltim(CType(Ent, ZDimensionEntity), StrQt)
                    UpgradeBuffer(Ent)
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Signed area of a three-vertex entity by the trapezoid (shoelace) sum over vertices 1..3,
    ''' with the index wrapping from 3 back to 1. The sign follows vertex order. Example:
    ''' (0,0),(1,0),(0,1) give 0 + (1+0)(0-1)/2 + 0 = -0.5, so counter-clockwise order comes out
    ''' negative.
    ''' </summary>
    Private Function AreaFalda(ByVal EntCAD As Disegno) As Double
        Dim area As Double = 0.0
        Dim j As Int16
        For j = 1 To 3
            Dim J1 As Int16 = j + 1
            ' Wraps the edge from vertex 3 back to vertex 1, closing the triangle.
            If J1 = 4 Then J1 = 1
            area = area + (EntCAD.get_VertexCoords(J1).y + EntCAD.get_VertexCoords(j).y) * (EntCAD.get_VertexCoords(J1).x - EntCAD.get_VertexCoords(j).x) / 2
        Next
        Return area
    End Function

    ' Misurazione volume
    Friend Sub MisuraVolume(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        ' Step 1 runs the selection, limited to CTRIANG entities.
        If CmdIS.VarCmdS = 1 Then ' Se richiesta selezione elementi
            SelezionaSoloCAD(StriCmd, entGrafiche, CTRIANG)
        ElseIf CmdIS.VarCmdS = 2 And StriCmd = MsgLoaderImp.GetMsg(601) Then ' Condiz=Ok -> visualizzazione stato di selezione e richiesta elem.da selezionare
            If Not SelezioneAttiva(1) Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1672), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Going back one step makes the next call land in step 1 again, so the selection
                ' is redone.
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1 ' Ripete prompt selezione dati
                Exit Sub
            End If
            LblIstruz.Text = MsgLoaderImp.GetMsg(1673) ' Selez.Quota
            CmdIS.VarCmdS = 3
            ' Step 3 expects a point. Only its z is used, as the reference elevation.
            CmdIS.VarCmdOpDef = "0"
        ElseIf CmdIS.VarCmdS = 3 Then
            Dim co As co3d
            If Not EstraiCoordinate(StriCmd, co, Nothing, Nothing) Then Exit Sub
            Dim numEnt As Integer = entGrafiche.GetCount
            Dim area As Double
            Dim volume As Double
            Dim i As Integer
            area = 0.0
            volume = 0.0
            For i = 1 To numEnt
                Dim EntCAD As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                ' Only selected triangles count, but every entity is deselected below, so the
                ' selection is always cleared after the measurement.
                If EntCAD.Sel = True And EntCAD.EntityType = CTRIANG Then
                    area = area + AreaFalda(EntCAD)
                    ' Prism volume equals the signed plan area times the mean vertex height above
                    ' the reference. Example: area 2 with vertex z 10, 11, 12 and reference z 8
                    ' gives 2 × (11 − 8) = 6. Because AreaFalda keeps its sign, vertex order
                    ' affects the sign of each term.
                    volume = volume + AreaFalda(EntCAD) * ((EntCAD.get_VertexCoords(1).z + EntCAD.get_VertexCoords(2).z + EntCAD.get_VertexCoords(3).z) / 3 - co.z)
                End If
                EntCAD.Sel = False
            Next
            Dim StriOut As String
            StriOut = MsgLoaderImp.GetMsg(1674) & " " & NumFormat.MyOutFormat(area, var_global.dec_mis, CurrentReferenceSystem.UnitaMisura)
            StriOut = StriOut & ControlChars.CrLf & MsgLoaderImp.GetMsg(1675) & " " & NumFormat.MyOutFormat(co.z, var_global.dec_mis, CurrentReferenceSystem.UnitaMisura)
            StriOut = StriOut & ControlChars.CrLf & MsgLoaderImp.GetMsg(1676) & " " & NumFormat.MyOutFormat(volume, var_global.dec_mis, CubeDoc.Types.ChartFormats.UnitMisArea)
            MessageBox.Show(StriOut, MsgLoaderImp.GetMsg(347), MessageBoxButtons.OK, MessageBoxIcon.Information)
            LblIstruz.Text = StriOut
            LblIstruz.Text = MsgLoaderImp.GetMsg(1223)
            CmdIS.VarCmdS = 1
            ' The confirm keyword becomes the default input again, so the next run returns to step
            ' 1 selection with confirm preset.
            CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)
            ' Redraws so that the cleared selection shows on screen.
            RigeneraGrafica(False)
        End If
    End Sub


    ' Misura area
    Friend Sub MisuraArea(ByVal StriCmd As String)
        Dim co As co3d
        Dim Stato As Short
        If CmdIS.VarCmdS = 1 Then ' Se richiesto primo punto
            ' Lettura punto selezionato
            If EstraiCoordinate(StriCmd, co, Stato) Then
                CmdExternalData.P1Click = co
                ' VettCoord is 1-based: the first vertex goes in slot 1 and slot 0 is never
                ' filled. ReDim Preserve grows the array to NumVC each time.
                NumVC = 1
                ReDim Preserve VettCoord(NumVC)
                VettCoord(NumVC) = co
                ' Richiede punto successivo
                CmdIS.VarCmdS = 2 ' Incrementa lo stato per avanzare al prossimo stato del comando
                LblIstruz.Text = MsgLoaderImp.GetMsg(1073)
                ' Makes close the default input, so confirming without picking ends the polygon.
                CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(825) '  Imposta input di default
            End If
        ElseIf CmdIS.VarCmdS = 2 Then ' Terminazione
            ' Se condizione=Chiudi
            If StriCmd = MsgLoaderImp.GetMsg(825) And NumVC <= 2 Then
                MsgBox(MsgLoaderImp.GetMsg(1061), MsgBoxStyle.Exclamation, MsgLoaderImp.GetMsg(458))
                Exit Sub
            ElseIf StriCmd = MsgLoaderImp.GetMsg(825) Then
                Dim StriOut As String
                Dim superficie As Double
                ' The area is reported as an absolute value, so clockwise and counter-clockwise
                ' point order give the same result. superficie is filled by the same AreaPoligono
                ' call and shown on the second line.
                StriOut = MsgLoaderImp.GetMsg(342) & ": " & NumFormat.MyOutFormat(System.Math.Abs(AreaPoligono(NumVC, VettCoord, superficie)), var_global.dec_mis, 0)
                StriOut = StriOut & ControlChars.CrLf & MsgLoaderImp.GetMsg(639) & " " & NumFormat.MyOutFormat(superficie, var_global.dec_mis, 0)
                MessageBox.Show(StriOut, MsgLoaderImp.GetMsg(1551), MessageBoxButtons.OK, MessageBoxIcon.Information)
                LblIstruz.Visible = False
                LblIstruz.Text = StriOut
                LblIstruz.Text = MsgLoaderImp.GetMsg(1221)
                CmdIS.VarCmdS = 1
                CmdIS.VarCmdOpDef = ""
                ' Setting NumVC to Nothing sets it to zero, ready for the next polygon.
                NumVC = Nothing
                LblIstruz.Visible = True
            End If
            ' Lettura punto selezionato
            If EstraiCoordinate(StriCmd, co, Stato) Then
                ' Only for Stato 0 are the previous point and the new point passed to
                ' ControlloDirezione.
                If Stato = 0 Then
                    mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, co.x, co.y, co.z)
                End If
                NumVC = NumVC + 1
                CmdExternalData.P1Click = co
                ReDim Preserve VettCoord(NumVC)
                VettCoord(NumVC) = co
            End If
        End If
    End Sub

    ' Misura distanza
    Friend Sub MisuraDistanza(ByVal StriCmd As String)
        Dim co As co3d

        If CmdIS.VarCmdS = 1 Then ' Se condizione richiesta punto iniziale
            If EstraiCoordinate(StriCmd, co) Then
                CmdExternalData.P1Click = co
                CmdIS.VarCmdS = 2 ' Incrementa lo stato per avanzare al prossimo stato del comando
                LblIstruz.Text = MsgLoaderImp.GetMsg(834)
                CmdIS.VarCmdOpDef = ""
            End If
        ElseIf CmdIS.VarCmdS = 2 Then ' Lettura punto selezionato
            If EstraiCoordinate(StriCmd, co) Then
                CmdExternalData.P2Click = co
                Dim dx As Double
                Dim dy As Double
                Dim dz As Double
                dx = CmdExternalData.P2Click.x - CmdExternalData.P1Click.x
                dy = CmdExternalData.P2Click.y - CmdExternalData.P1Click.y
                dz = CmdExternalData.P2Click.z - CmdExternalData.P1Click.z
                ' Points that coincide in plan (within Teta) are rejected before any division by
                ' the horizontal distance. The step stays at 2, so another end point can be
                ' picked.
                If Abs(dx) < Teta And Abs(dy) <= Teta Then ' Condizione orizzontale
                    MessageBox.Show(MsgLoaderImp.GetMsg(1438), MsgLoaderImp.GetMsg(1529), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Dim az As Double
                ' Azimut is called with dx, dy and az, and az is then shown converted by
                ' RadToUAng.
                ThpCAD.Azimut(dx, dy, az)
                Dim StriOut As String
                StriOut = MsgLoaderImp.GetMsg(1552) & " " & NumFormat.MyOutFormat(Sqrt(dx * dx + dy * dy + dz * dz), var_global.dec_mis, CurrentReferenceSystem.UnitaMisura)
                StriOut = StriOut & ControlChars.CrLf & MsgLoaderImp.GetMsg(1553) & " " & NumFormat.MyOutFormat(Sqrt(dx * dx + dy * dy), var_global.dec_mis, CurrentReferenceSystem.UnitaMisura)
                StriOut = StriOut & ControlChars.CrLf & MsgLoaderImp.GetMsg(14015) & " " & NumFormat.MyOutFormat(dx, var_global.dec_mis, CurrentReferenceSystem.UnitaMisura)
                StriOut = StriOut & ControlChars.CrLf & MsgLoaderImp.GetMsg(14014) & " " & NumFormat.MyOutFormat(dy, var_global.dec_mis, CurrentReferenceSystem.UnitaMisura)
                StriOut = StriOut & ControlChars.CrLf & MsgLoaderImp.GetMsg(14058) & " " & NumFormat.MyOutFormat(dz, var_global.dec_mis, CurrentReferenceSystem.UnitaMisura)
                StriOut = StriOut & ControlChars.CrLf & MsgLoaderImp.GetMsg(1555) & " " & NumFormat.MyOutFormat(RadToUAng(az), var_global.dec_ang, 0)
                ' The zenith angle is π/2 − atan(dz / horizontal distance). Example: dx 3, dy 4,
                ' dz 5 give horizontal 5 and atan(1) = π/4, so the zenith is π/4 before unit
                ' conversion. A level line gives π/2.
                StriOut = StriOut & ControlChars.CrLf & MsgLoaderImp.GetMsg(1556) & " " & NumFormat.MyOutFormat(RadToUAng(PiGreco / 2 - System.Math.Atan(dz / Sqrt(dx * dx + dy * dy))), var_global.dec_ang, 0)
                MessageBox.Show(StriOut, MsgLoaderImp.GetMsg(1554), MessageBoxButtons.OK, MessageBoxIcon.Information)
                LblIstruz.Visible = False
                LblIstruz.Text = StriOut
                CmdIS.VarCmdS = 1
                LblIstruz.Text = MsgLoaderImp.GetMsg(435)
                LblIstruz.Visible = True
            End If
        End If
    End Sub

    ' Misura angolo
    Friend Sub MisuraAngolo(ByVal StriCmd As String)
        Dim co As co3d
        If CmdIS.VarCmdS = 1 Then ' Se richiesto primo lato angolo
            If EstraiCoordinate(StriCmd, co) Then
                CmdExternalData.P1Click = co
                CmdIS.VarCmdS = 2 ' Incrementa lo stato per avanzare al prossimo stato del comando
                LblIstruz.Text = MsgLoaderImp.GetMsg(835)
                CmdIS.VarCmdOpDef = ""
            End If
        ElseIf CmdIS.VarCmdS = 2 Then ' Lettura punto selezionato
            If EstraiCoordinate(StriCmd, co) Then
                CmdExternalData.P2Click = co
                Dim dx As Double
                Dim dy As Double
                dx = CmdExternalData.P1Click.x - CmdExternalData.P2Click.x
                dy = CmdExternalData.P1Click.y - CmdExternalData.P2Click.y
                ' Rejects a vertex that coincides in plan with the first point, since no direction
                ' could be computed from it. The step stays at 2.
                If Abs(dx) < Teta And Abs(dy) <= Teta Then ' Condizione orizzontale
                    MessageBox.Show(MsgLoaderImp.GetMsg(1438), MsgLoaderImp.GetMsg(1437), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                CmdIS.VarCmdS = 3
                LblIstruz.Text = MsgLoaderImp.GetMsg(1436)
                CmdIS.VarCmdOpDef = ""
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            If EstraiCoordinate(StriCmd, co) Then
                Dim dx As Double
                Dim dy As Double
                Dim az As Double
                Dim az1 As Double
                Dim Ampl As Double
                Dim StriOut As String
                dx = CmdExternalData.P1Click.x - CmdExternalData.P2Click.x
                dy = CmdExternalData.P1Click.y - CmdExternalData.P2Click.y
                ' az is the direction from the vertex to the first point, and az1 below is the
                ' direction from the vertex to the third point.
                ThpCAD.Azimut(dx, dy, az)
                dx = co.x - CmdExternalData.P2Click.x
                dy = co.y - CmdExternalData.P2Click.y
                If Abs(dx) < Teta And Abs(dy) <= Teta Then ' Condizione orizzontale
                    MessageBox.Show(MsgLoaderImp.GetMsg(1438), MsgLoaderImp.GetMsg(1437), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ThpCAD.Azimut(dx, dy, az1)
                ' The difference is wrapped into 0..2π by adding 2π when it is negative. Example:
                ' az 1.5 and az1 0.5 give −1.0, which becomes 2π − 1 ≈ 5.283, and the second value
                ' is 1.0.
                Ampl = az1 - az
                If Ampl < 0 Then
                    Ampl = 2 * Pi + Ampl
                End If
                StriOut = MsgLoaderImp.GetMsg(1439) & " " & NumFormat.MyOutFormat(RadToUAng(Ampl), var_global.dec_ang, 0) & ControlChars.CrLf & _
                               MsgLoaderImp.GetMsg(1440) & " " & NumFormat.MyOutFormat(RadToUAng(2 * Pi - Ampl), var_global.dec_ang, 0)
                MessageBox.Show(StriOut, MsgLoaderImp.GetMsg(1437), MessageBoxButtons.OK, MessageBoxIcon.Information)
                LblIstruz.Visible = False
                LblIstruz.Text = StriOut
                CmdIS.VarCmdS = 1
                LblIstruz.Text = MsgLoaderImp.GetMsg(1220)
                LblIstruz.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Single-step read-out of a picked point's x, y and z. The step stays at 1, so every pick
    ''' reports again.
    ''' </summary>
    Friend Sub LeggiCoordinate(ByVal StriCmd As String)
        Dim co As co3d
        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, co) Then
                Dim StriOut As String
                StriOut = MsgLoaderImp.GetMsg(1435)
                ' SistCat switches to a different set of axis labels, each followed by "= ". The
                ' values are shown in the same x, y, z order either way.
                If Not SistCat Then
                    StriOut = StriOut & ControlChars.CrLf & MsgLoaderImp.GetMsg(1884) & " " & NumFormat.MyOutFormat(co.x, var_global.dec_coord, 0) ' Coordinata X=
                    StriOut = StriOut & ControlChars.CrLf & MsgLoaderImp.GetMsg(1885) & " " & NumFormat.MyOutFormat(co.y, var_global.dec_coord, 0) ' Coordinata Y=
                    StriOut = StriOut & ControlChars.CrLf & MsgLoaderImp.GetMsg(1886) & " " & NumFormat.MyOutFormat(co.z, var_global.dec_coord, 0) ' Coordinata Z=
                Else
                    StriOut = StriOut & ControlChars.CrLf & MsgLoaderImp.GetMsg(10339) & "= " & NumFormat.MyOutFormat(co.x, var_global.dec_coord, 0) ' Coordinata X=
                    StriOut = StriOut & ControlChars.CrLf & MsgLoaderImp.GetMsg(10338) & "= " & NumFormat.MyOutFormat(co.y, var_global.dec_coord, 0) ' Coordinata Y=
                    StriOut = StriOut & ControlChars.CrLf & MsgLoaderImp.GetMsg(10340) & "= " & NumFormat.MyOutFormat(co.z, var_global.dec_coord, 0) ' Coordinata Z=

                End If
                MessageBox.Show(StriOut, MsgLoaderImp.GetMsg(1434), MessageBoxButtons.OK, MessageBoxIcon.Information)
                LblIstruz.Visible = False
                LblIstruz.Text = StriOut
                CmdIS.VarCmdS = 1
                LblIstruz.Text = MsgLoaderImp.GetMsg(1218)
                LblIstruz.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills a hatch entity by copying its vertex x,y values into 1-based arrays and passing them
    ''' to fillPolygon with the pattern settings stored on the entity.
    ''' </summary>
    Friend Sub GeneraCampitura(ByVal ED As HatchEntity)
        Dim doc As CubeDocument = getActiveDocument()
        Dim ecPianta As CubeEntDisPianta = doc.GetEntDisPianta

        Dim xi() As Double
        Dim yi() As Double
        Dim j As Integer
        Dim pg As New fillPolygon
        Cursor.Current = Cursors.WaitCursor
        ' The arrays are sized ED.Num, so indices 1..Num hold the vertices and index 0 is left at
        ' 0.
        ReDim xi(ED.Num)
        ReDim yi(ED.Num)
        For j = 1 To ED.Num ' Carica vettore coordinate x,y
            xi(j) = ED.get_VertexCoords(j).x
            yi(j) = ED.get_VertexCoords(j).y
        Next
        ' Riempimento poligono
        pg.angle_pattern = ED.Flags
        pg.scale_pattern = ED.get_VertexCoords(0).x
        ' TipoLin selects the pattern. The fill is placed at vertex 1's z, and the entity's
        ' hatchData is passed along with it.
        pg.fill_polygon(ED.TipoLin, xi, yi, ED.Num, ED.GetVertexZ(1), ED.hatchData)
        pg = Nothing
        Cursor.Current = Cursors.Default
    End Sub


End Class

' Implements coordinate-geometry commands on the rito form as step machines. Each handler runs
' once per command-line entry, branches on CmdIS.VarCmdS, and advances it after each valid input.
' Picked points collect in VettCoord with NumVC as their count, and typed numbers go into
' LocalVarDouble. The angle, arc-length and slope-intersection handlers leave their result in
' P1Click and hand steps 10 to 12 to MemorizzaPuntoCOGO, which asks for name, description and
' code, writes undo data and adds the topographic point. The curve-staking handler adds its points
' itself. Every point is placed as x + d·sin(az), y + d·cos(az), so azimuth 0 runs along +Y.
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.var_global
Imports CubeOfficeAppCore.CmdInputState
Imports CubeOffice.CmdExternalData
Imports CubeOffice.frm_rito_globals
Imports CubeDoc
Imports CubeDoc.Types

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    'Puntatore alla finestra Disegno

''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
'''''''''''''''''''''''comandi COGO'''''''''''''''''''''''''''''''''''''''''''''''''''
''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Friend Sub COGO_PuntoIrraggiamento(ByVal StriCmd As String)
        ' Locates a point from a base point, a reference point, an optional angle and a distance.
        ' Steps 1 to 5 collect the inputs, and steps 10 to 12 store the result through
        ' MemorizzaPuntoCOGO. In alignment mode the angle is fixed at 0, so the point lies on the
        ' line from the base toward the reference.
        Dim WCoord As co3d
        Dim i_attr As Short
        Dim DX, DY As Double
        Dim AngParziale As Double
        Dim Distanza As Double

        ' Step 1 reads the command word itself: the lowercased text of message 2790 picks polar
        ' mode and 2791 picks alignment mode; any other word leaves PointType as it was.
        If CmdIS.VarCmdS = 1 Then
            If StriCmd = MsgLoaderImp.GetMsg(2790).ToLower() Then
                PointType = PolarPointType.Polar
            ElseIf StriCmd = MsgLoaderImp.GetMsg(2791).ToLower() Then
                PointType = PolarPointType.Alignment
            End If
            NumVC = 0
            LblIstruz.Text = MsgLoaderImp.GetMsg(1218) + " 1"
            CmdIS.VarCmdOpDef = ""
            CmdIS.VarCmdS = 2

        ElseIf CmdIS.VarCmdS = 2 Then
            If (EstraiCoordinate(StriCmd, WCoord, i_attr, 0, "")) Then
                ReDim Preserve VettCoord(1)
                VettCoord(1) = WCoord
                NumVC = 1
                CmdIS.VarCmdS = 3
                ' This default option text is recognised in step 3 by IsSecondPtToNorth as a
                ' request for a reference point due north of the base.
                CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2788)
                LblIstruz.Text = MsgLoaderImp.GetMsg(1924) + " {" + MsgLoaderImp.GetMsg(2788) + "}"
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            If EstraiCoordinate(StriCmd, WCoord, i_attr, 0, "") Then
                ' The north option replaces whatever coordinate was extracted: the reference
                ' becomes the base shifted 100 units in +Y, which gives a reference azimuth of 0.
                If IsSecondPtToNorth(StriCmd) Then
                    setCoordToSecondPttoNorth(VettCoord(1), WCoord)
                End If
                ReDim Preserve VettCoord(2)
                VettCoord(2) = WCoord
                NumVC = 2
                ' Alignment skips the angle step and zeroes LocalVarDouble(0), so step 5 adds no
                ' rotation.
                If PointType = PolarPointType.Alignment Then
                    CmdIS.VarCmdS = 5
                    LocalVarDouble(0) = 0
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1922) ' imposta la distanza
                ElseIf PointType = PolarPointType.Polar Then
                    CmdIS.VarCmdS = 4
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1925) ' imposta l'angolo
                End If
                CmdIS.VarCmdOpDef = ""
            End If
        ElseIf CmdIS.VarCmdS = 4 Then
            If EstraiCoordinate(StriCmd, WCoord, i_attr, LocalVarDouble(0), "") Then
                ' Angles outside 0 to 400 in the user's angle unit are refused, and the step stays
                ' at 4 for a new entry.
                If LocalVarDouble(0) < 0 Or LocalVarDouble(0) > 400 Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1926), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    CmdIS.VarCmdS = 5
                    CmdIS.VarCmdOpDef = ""
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1922) 'imposta la distanza
                End If
            End If
        ElseIf CmdIS.VarCmdS = 5 Then
            If EstraiCoordinate(StriCmd, WCoord, i_attr, Distanza, "") Then
                ' Zero or negative distances are refused, and the step stays at 5.
                If Distanza <= 0 Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1668), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                Else
                    'calcolo dell'angolo tra il punto base e il punto impostato
                    DX = VettCoord(2).x - VettCoord(1).x
                    DY = VettCoord(2).y - VettCoord(1).y
                    ThpCAD.Azimut(DX, DY, AngParziale)
                    'test punti coincidenti
                    If (Math.Abs(DX) < Teta And Math.Abs(DY) < Teta) Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1921), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        'Azimut al punto precedente piu' angolo impostato
                        AngParziale = AngParziale + UAngToRad(LocalVarDouble(0))
                        ' Only one turn is subtracted; placement is unaffected either way, since
                        ' Sin and Cos are periodic.
                        If AngParziale > 2 * Math.PI Then AngParziale -= 2 * Math.PI
                        'Punto cercato
                        P1Click.x = VettCoord(1).x + Distanza * Math.Sin(AngParziale)
                        P1Click.y = VettCoord(1).y + Distanza * Math.Cos(AngParziale)
                        P1Click.z = VettCoord(1).z
                        'forza la memorizzazione immediata del punto cercato
                        CmdIS.VarCmdS = 10
                        CmdIS.VarCmdOpDef = ""
                        LblIstruz.Text = MsgLoaderImp.GetMsg(1917) 'Inserire nome punto
                        RigaComando.Text = HintNextName()

                        ForceFocus(RigaComando)

                        AspettaStringa = True
                    End If
                End If
            End If
        ElseIf CmdIS.VarCmdS = 10 Or CmdIS.VarCmdS = 11 Or CmdIS.VarCmdS = 12 Then
            'sottoprogramma di acquisizione punto
            MemorizzaPuntoCOGO(StriCmd)
        End If

    End Sub

    ''' <summary>
    ''' Finds a point on a circle from a start point, the centre and an arc length. The length
    ''' divided by the radius gives the swept angle in radians, which is added to the azimuth from
    ''' centre to start. A negative length turns the other way, and a length of zero is refused.
    ''' </summary>
    Friend Sub COGO_SviluppoArco(ByVal StriCmd As String)
        Dim WCoord As co3d
        Dim i_attr As Short
        Dim DX, DY As Double
        Dim AngParziale As Double

        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, WCoord, i_attr, 0, "") Then
                ReDim Preserve VettCoord(1)
                VettCoord(1) = WCoord
                NumVC = 1
                CmdIS.VarCmdS = 2
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1927) 'indicare centro arco
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, WCoord, i_attr, 0, "") Then
                ReDim Preserve VettCoord(2)
                VettCoord(2) = WCoord
                NumVC = 2
                CmdIS.VarCmdS = 3
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1928) 'indicare angolo
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            If EstraiCoordinate(StriCmd, WCoord, i_attr, LocalVarDouble(0), "") Then
                If LocalVarDouble(0) = 0 Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1920), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    'Azimut dell'angolo tra il punto centrale e uno(nord) dei due punti impostati
                    'calcolo dell'angolo tra il punto base e il punto impostato
                    DX = VettCoord(1).x - VettCoord(2).x
                    DY = VettCoord(1).y - VettCoord(2).y
                    ThpCAD.Azimut(DX, DY, AngParziale)
                    'test punti coincidenti
                    If (Math.Abs(DX) < Teta And Math.Abs(DY) < Teta) Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1921), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        ' Example: centre (0,0) and start (0,10) give azimuth 0 and radius 10; a
                        ' length of 15.708 adds π/2, so the point lands at (10,0).
                        AngParziale = AngParziale + LocalVarDouble(0) / Math.Sqrt(DX * DX + DY * DY)
                        If AngParziale > 2 * Math.PI Then AngParziale -= 2 * Math.PI
                        'Punto cercato
                        P1Click.x = VettCoord(2).x + Math.Sqrt(DX * DX + DY * DY) * Math.Sin(AngParziale)
                        P1Click.y = VettCoord(2).y + Math.Sqrt(DX * DX + DY * DY) * Math.Cos(AngParziale)
                        ' Elevation comes from the centre, not from the start point.
                        P1Click.z = VettCoord(2).z
                        'forza la memorizzazione immediata del punto cercato
                        CmdIS.VarCmdS = 10
                        CmdIS.VarCmdOpDef = ""
                        LblIstruz.Text = MsgLoaderImp.GetMsg(1917) 'Inserire nome punto
                        RigaComando.Text = HintNextName()

                        ForceFocus(RigaComando)

                        AspettaStringa = True

                    End If
                End If
            End If
        ElseIf CmdIS.VarCmdS = 10 Or CmdIS.VarCmdS = 11 Or CmdIS.VarCmdS = 12 Then
            'sottoprogramma di acquisizione punto
            MemorizzaPuntoCOGO(StriCmd)
        End If
    End Sub

    ''' <summary>
    ''' Stakes out a circular curve from a first point, a second point, the centre and a stake
    ''' count. Points are added every sweep/(count+1) of azimuth strictly between the two ends, with
    ''' elevations graded linearly from the first point to the second. Unlike the other handlers it
    ''' stores the points itself and returns to step 1 without asking for names.
    ''' </summary>
    Friend Sub COGO_PicchettaCurva(ByVal StriCmd As String)
        Dim IDWinActive = getActiveWindow()
        Dim Doc = getActiveDocument()
        Dim objLayers = Doc.GetLayers()
        Dim objPtoTopo = Doc.GetPuntiTopo()

        Dim WCoord As co3d
        Dim i_attr As Short
        Dim DX, DY As Double
        Dim Azimut1, Azimut2 As Double
        Dim Raggio As Single
        Dim NumeroPicchetti As Short

        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, WCoord, i_attr, 0, "") Then
                ReDim Preserve VettCoord(1)
                VettCoord(1) = WCoord
                NumVC = 1
                CmdIS.VarCmdS = 2
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1218) + " 2" ' vertice centrale
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, WCoord, i_attr, 0, "") Then
                ReDim Preserve VettCoord(2)
                VettCoord(2) = WCoord
                NumVC = 2
                CmdIS.VarCmdS = 3
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1929)  '  centro della curva
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            If EstraiCoordinate(StriCmd, WCoord, i_attr, 0, "") Then
                ReDim Preserve VettCoord(3)
                VettCoord(3) = WCoord
                NumVC = 3
                CmdIS.VarCmdS = 4
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1930)  '  numero di picchetti
            End If
        ElseIf CmdIS.VarCmdS = 4 Then
            If EstraiCoordinate(StriCmd, WCoord, i_attr, LocalVarDouble(0), "") Then
                ' The count must be above 0 and at most 1000; Convert.ToInt16 then rounds to the
                ' nearest integer with halves to even, so 0.3 passes the check but yields 0
                ' stakes.
                If LocalVarDouble(0) <= 0 Or LocalVarDouble(0) > 1000 Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1931), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    NumeroPicchetti = Convert.ToInt16(LocalVarDouble(0))

                    DX = VettCoord(1).x - VettCoord(3).x
                    DY = VettCoord(1).y - VettCoord(3).y
                    ThpCAD.Azimut(DX, DY, Azimut1)
                    If (Math.Abs(DX) < Teta And Math.Abs(DY) < Teta) Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1921), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    ' The radius comes from the first point only; the second point contributes
                    ' just its azimuth and its elevation.
                    Raggio = Math.Sqrt(DX * DX + DY * DY)

                    DX = VettCoord(2).x - VettCoord(3).x
                    DY = VettCoord(2).y - VettCoord(3).y
                    ThpCAD.Azimut(DX, DY, Azimut2)
                    If (Math.Abs(DX) < Teta And Math.Abs(DY) < Teta) Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1921), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    ' The sweep always runs with increasing azimuth from the first point to the
                    ' second, so a second azimuth that is not larger gets one full turn added; for
                    ' example, 350° to 10° becomes 350° to 370°.
                    If Azimut1 >= Azimut2 Then
                        Azimut2 += 2 * Math.PI
                    End If

                    Dim ActualNumPoints = objPtoTopo.GetCount()

                    ' Before any stake is added, undo record type 30 is written with the window
                    ' id, the current point count and each existing point's coordinate data, the
                    ' same layout MemorizzaPuntoCOGO writes.
                    ReindirFileUndo()
                    MemUndo.Write(Convert.ToInt16(30))
                    MemUndo.Write(CShort(IDWinActive))
                    'scrive gli oggetti che sono stati spostati
                    MemUndo.Write(ActualNumPoints)
                    Dim i As Integer
                    For i = 1 To ActualNumPoints
                        objPtoTopo.PointByIndex(i).WriteCoordsOriginDataToUndoStream(CubeOfficeAppCore.var_global.MemUndo)
                    Next
                    MemUndo.Close()

                    'memorizzazione sulla struttura dati
                    Dim ContCalc As Short = 0
                    Dim ActualAz, DeltaAz As Double
                    ' Example: 3 stakes over a half turn from azimuth 0 give a step of π/4; the
                    ' loop visits 0, π/4, π/2, 3π/4 and π, and the Teta test skips both ends,
                    ' leaving three stakes.
                    DeltaAz = (Azimut2 - Azimut1) / (NumeroPicchetti + 1)
                    For ActualAz = Azimut1 To Azimut2 Step DeltaAz
                        If (Math.Abs(ActualAz - Azimut1) > Teta And Math.Abs(ActualAz - Azimut2) > Teta) Then
                            ActualNumPoints += 1
                            LocalVarString(0) = "100"

                            Const DEFAULT_CLASS_NAME_ITEM = 3

                            Dim puntonome As String
                            Dim PuntoTopoTmp As CubePuntoTopo
                            Dim CoordTmp As co3d
                            Dim PrgAux As Integer = 0

                            ' Each stake is named by NomePuntoProposto with item 3, typed as a
                            ' surveyed point and tagged with code PC.
                            puntonome = NomePuntoProposto(DEFAULT_CLASS_NAME_ITEM, PrgAux)
                            PuntoTopoTmp = objPtoTopo.AddNewPoint(puntonome, -1)
                            ValoriDefaultPuntiTopo(PuntoTopoTmp)
                            PuntoTopoTmp.Tipo = PuntoTopoTypeEnum.PuntoRilevato

                            CoordTmp.x = VettCoord(3).x + Raggio * Math.Sin(ActualAz)
                            CoordTmp.y = VettCoord(3).y + Raggio * Math.Cos(ActualAz)
                            ' ContCalc counts every loop pass, including the skipped start, so the
                            ' k-th stake gets z1 + (z2 − z1)·k/(count+1); with 3 stakes the
                            ' elevations sit at a quarter, a half and three quarters of the rise.
                            CoordTmp.z = VettCoord(1).z + (VettCoord(2).z - VettCoord(1).z) / (NumeroPicchetti + 1) * ContCalc
                            PuntoTopoTmp.AddFixedCoords(False, CoordTmp)
                            PuntoTopoTmp.Descrizione = MsgLoaderImp.GetMsg(1932) 'Picchetto di curva
                            PuntoTopoTmp.Code = "PC"

                            ' The buffer update receives the running count, which is incremented
                            ' in step with each AddNewPoint.
                            UpgradeBufferPuntoTopo(ActualNumPoints)
                        End If
                        ContCalc += 1
                    Next

                    AggiornaAutoGestioneProgetto()

                    ' The command restarts for another curve with the collected points cleared.
                    CmdIS.VarCmdS = 1
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1218) + " 1" 'vertice iniziale
                    Erase VettCoord
                    NumVC = 0

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Intersects two grade lines in the vertical plane through two points. Slope 1 leaves the
    ''' first point toward the second, and slope 2 leaves the second point back toward the first;
    ''' both are percentages. The crossing gives a horizontal distance from the first point and an
    ''' elevation, and the result goes through steps 10 to 12.
    ''' </summary>
    Friend Sub COGO_InterPend(ByVal StriCmd As String)
        Dim WCoord As co3d
        Dim i_attr As Short
        Dim Pendenza2 As Double
        Dim DX, DY As Double
        Dim AngParziale As Double

        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, WCoord, i_attr, 0, "") Then
                ReDim Preserve VettCoord(1)
                VettCoord(1) = WCoord
                NumVC = 1
                CmdIS.VarCmdS = 2
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1933) '  pendenza 1
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, WCoord, i_attr, LocalVarDouble(0), "") Then
                CmdIS.VarCmdS = 3
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1218) + " 2" ' estremo vertice
            End If
        ElseIf CmdIS.VarCmdS = 3 Then
            If EstraiCoordinate(StriCmd, WCoord, i_attr, 0, "") Then
                ReDim Preserve VettCoord(2)
                VettCoord(2) = WCoord
                NumVC = 2
                CmdIS.VarCmdS = 4
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1934)  '  pendenza 2
            End If
        ElseIf CmdIS.VarCmdS = 4 Then
            If EstraiCoordinate(StriCmd, WCoord, i_attr, Pendenza2, "") Then
                Dim Az1, Az2 As Single
                ' Each slope becomes an angle from the vertical, π/2 − atan(s/100), so its Sin is
                ' the horizontal and its Cos the vertical component of a unit step along the
                ' grade.
                Az1 = (Math.PI / 2 - Math.Atan(LocalVarDouble(0) / 100))
                Az2 = (Math.PI / 2 - Math.Atan(Pendenza2 / 100))
                DX = VettCoord(2).x - VettCoord(1).x
                DY = VettCoord(2).y - VettCoord(1).y
                ThpCAD.Azimut(DX, DY, AngParziale)

                Dim DistVM As Double
                Dim PuntoM As co2d
                Dim PuntoN As co2d
                DistVM = Math.Sqrt(DX * DX + DY * DY)
                ' The profile uses horizontal distance from the first point as abscissa and
                ' elevation as ordinate. M is 100 units forward along grade 1 from (0, z1); N is
                ' 100 units backward along grade 2 from (DistVM, z2), because sin(2π − a) = −sin
                ' a.
                PuntoM.x = 100 * (Math.Sin(Az1))
                PuntoM.y = VettCoord(1).z + 100 * (Math.Cos(Az1))


                PuntoN.x = DistVM + 100 * (Math.Sin(2 * Math.PI - Az2))
                PuntoN.y = VettCoord(2).z + 100 * (Math.Cos(2 * Math.PI - Az2))

                'in uscita DX = distanza orizzontale, DY = quota del punto di intersezione
                ThpCAD.intersection(0, VettCoord(1).z, PuntoM.x, PuntoM.y, DistVM, VettCoord(2).z, PuntoN.x, PuntoN.y, DX, DY)
                ' A result of exactly (0,0) is taken as no intersection. Example: both points at
                ' elevation 0, 100 apart, with both slopes 10: the lines z = 0.1·x and z =
                ' 0.1·(100 − x) cross at distance 50, elevation 5.
                If (DX = 0 And DY = 0) Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1935), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    'Punto cercato
                    P1Click.x = VettCoord(1).x + DX * Math.Sin(AngParziale)
                    P1Click.y = VettCoord(1).y + DX * Math.Cos(AngParziale)
                    P1Click.z = DY
                    'forza la memorizzazione immediata del punto cercato
                    CmdIS.VarCmdS = 10
                    CmdIS.VarCmdOpDef = ""
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1917) 'Inserire nome punto
                    RigaComando.Text = HintNextName()

                    ForceFocus(RigaComando)

                    AspettaStringa = True
                End If
            End If
        ElseIf CmdIS.VarCmdS = 10 Or CmdIS.VarCmdS = 11 Or CmdIS.VarCmdS = 12 Then
            'sottoprogramma di acquisizione punto
            MemorizzaPuntoCOGO(StriCmd)
        End If
    End Sub

    ''' <summary>
    ''' True when the entry equals the lowercased text of message 2788, the default option offered
    ''' at the reference-point step of COGO_PuntoIrraggiamento.
    ''' </summary>
    Private Function IsSecondPtToNorth(Stricmd As String) As Boolean
        If Stricmd = MsgLoaderImp.GetMsg(2788).ToLower() Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Overwrites the picked coordinate with the first point moved 100 units in +Y at the same
    ''' elevation, which is azimuth 0 under the sin/cos convention.
    ''' </summary>
    Private Sub setCoordToSecondPttoNorth(CoordFirstPT As co3d, ByRef CoordImp As co3d)
        CoordImp.setxyz(CoordFirstPT.x, CoordFirstPT.y + 100,
                        CoordFirstPT.z)
    End Sub

    ''' <summary>
    ''' Finishes a computed point over three entries: step 10 takes the name, step 11 the
    ''' description and step 12 the code, after which P1Click is added as a selected surveyed point.
    ''' The caller must fill P1Click and set step 10 beforehand.
    ''' </summary>
    Private Sub MemorizzaPuntoCOGO(ByVal StriCmd As String)
        Dim IDWinActive = getActiveWindow()
        Dim Doc = getActiveDocument()
        Dim objLayers = Doc.GetLayers()
        Dim objPtoTopo = Doc.GetPuntiTopo()

        If CmdIS.VarCmdS = 10 Then
            ' A blank, invalid or already used name leaves the step at 10 so the user can retype
            ' it; an accepted name is stored uppercased.
            If StriCmd.Trim <> "" Then
                If NomePuntoValido(StriCmd) Then
                    If objPtoTopo.PointExistsByName(StriCmd) Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1898), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        LocalVarString(0) = StriCmd.ToUpper 'nome del punto
                        CmdIS.VarCmdS = 11
                        LblIstruz.Text = MsgLoaderImp.GetMsg(1897) ' descrizione punto
                        CmdIS.VarCmdOpDef = " "
                        LblListDescr.Visible = True
                        ListDescrizioni.Visible = True
                        LblListCode.Visible = True
                        ListCodici.Visible = True

                        AspettaStringa = True
                        Exit Sub
                    End If
                End If
            End If
        ElseIf CmdIS.VarCmdS = 11 Then
            ' The description and, in step 12, the code are cut to 100 characters.
            If StriCmd.Length > 100 Then
                StriCmd = StriCmd.Substring(0, 100)
            End If
            LocalVarString(1) = StriCmd
            CmdIS.VarCmdS = 12

            LblIstruz.Text = MsgLoaderImp.GetMsg(1899) ' codice punto
            CmdIS.VarCmdOpDef = " "
            LblListDescr.Visible = True
            ListDescrizioni.Visible = True
            LblListCode.Visible = True
            ListCodici.Visible = True

            AspettaStringa = True
        ElseIf CmdIS.VarCmdS = 12 Then
            If StriCmd.Length > 100 Then
                StriCmd = StriCmd.Substring(0, 100)
            End If
            Dim ActualNumPoints = objPtoTopo.GetCount()

            ' The undo record is written before the new point exists, so it captures the point
            ' collection as it was.
            ReindirFileUndo()
            MemUndo.Write(Convert.ToInt16(30))
            MemUndo.Write(CShort(IDWinActive))
            'scrive gli oggetti che sono stati spostati
            MemUndo.Write(ActualNumPoints)
            Dim i As Integer
            For i = 1 To ActualNumPoints
                objPtoTopo.PointByIndex(i).WriteCoordsOriginDataToUndoStream(CubeOfficeAppCore.var_global.MemUndo)
            Next
            MemUndo.Close()

            ActualNumPoints += 1

            Dim pto = objPtoTopo.AddNewPoint(LocalVarString(0), -1)
            ValoriDefaultPuntiTopo(pto)
            pto.Tipo = PuntoTopoTypeEnum.PuntoRilevato
            pto.AddFixedCoords(False, P1Click)
            pto.Descrizione = LocalVarString(1)
            pto.Code = StriCmd
            ' The new point is selected, and its name is then remembered in
            ' My.Settings.LastPtoMis.
            pto.Sel = True

            UpgradeBufferPuntoTopo(ActualNumPoints)

            AggiornaAutoGestioneProgetto()

            'aggiornamento ultimo punto modificato
            My.Settings.LastPtoMis = pto.Nome
            ' What follows depends on the parent command in CmdIS.VarCmdP. For three specific
            ' commands the step drops back to 3 or later with NumVC = 2, keeping both picked
            ' points so another point can be computed from the same base; any other command
            ' restarts at step 1 with its points cleared.
            If CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1308) Then
                LblIstruz.Text = MsgLoaderImp.GetMsg(1918)  'Inserire il punto da proiettare
                CmdIS.VarCmdS = 3
                CmdIS.VarCmdOpDef = ""
                NumVC = 2
            ElseIf CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1345) Then
                LblIstruz.Text = MsgLoaderImp.GetMsg(1922) 'imposta la distanza
                CmdIS.VarCmdS = 3
                CmdIS.VarCmdOpDef = ""
                NumVC = 2
            ElseIf CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1346) Then
                'seleziona se usare angolo o allineamento x sviluppo
                If PointType = PolarPointType.Alignment Then
                    CmdIS.VarCmdS = 5
                    LocalVarDouble(0) = 0
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1922) ' imposta la distanza
                ElseIf PointType = PolarPointType.Polar Then
                    CmdIS.VarCmdS = 4
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1925) ' imposta l'angolo
                End If

                CmdIS.VarCmdOpDef = ""
                NumVC = 2
            Else
                CmdIS.VarCmdS = 1
                LblIstruz.Text = MsgLoaderImp.GetMsg(1218) + " 1" 'punto di backsight
                Erase VettCoord
                NumVC = 0
            End If

            Dim actualR2S2D = mCAD2DWindow.R2S2D
            Dim PuntoVista = P1Click.as_co2d()

            ' If the new point lies outside the current view bounds, the bounds are widened to
            ' include it and the pixel scale is recomputed before redrawing.
            If Not actualR2S2D.IsInVwpBounds(PuntoVista) Then
                actualR2S2D.IncludeInVwpBounds(PuntoVista)
                actualR2S2D.FattoreScalaPixel(True)
            End If

            RigeneraGrafica(False)
        End If
    End Sub

    ''' <summary>
    ''' Returns the arithmetic mean of the polyline's vertices 1 to Num in X, Y and, optionally, Z.
    ''' With zero vertices the loop adds nothing and each result is 0/0, which is NaN in Double
    ''' division.
    ''' </summary>
    Friend Shared Sub BaricPoliline(ByVal EntCad As Disegno, ByRef BaricX As Double, ByRef BaricY As Double, Optional ByRef BaricZ As Double = 0)
        BaricX = 0
        BaricY = 0
        BaricZ = 0
        For i As Integer = 1 To EntCad.Num
            BaricX = BaricX + EntCad.VertexCoords(i).x
            BaricY = BaricY + EntCad.VertexCoords(i).y
            BaricZ = BaricZ + EntCad.VertexCoords(i).z
        Next
        BaricX = BaricX / EntCad.Num
        BaricY = BaricY / EntCad.Num
        BaricZ = BaricZ / EntCad.Num
    End Sub
End Class

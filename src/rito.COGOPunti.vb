' Coordinate-geometry commands on the main ribbon form, each run as a step machine. The host calls
' a command once per command-line string, and CmdIS.VarCmdS says which input is expected. Steps 1
' to n parse points with EstraiCoordinate into the 1-based VettCoord array and count them in
' NumVC. If parsing fails the step is unchanged, so the next string answers the same prompt. The
' last input step writes the new point into CmdExternalData.P1Click and moves to step 10, where a
' suggested name fills the command line. From then on every string goes to MemorizzaPuntoCOGO.
Imports CubeDoc.Types
Imports CubeOfficeAppCore

Partial Public Class rito
    Inherits RibbonForm
    Implements RitoInterfaceDef

    ''' <summary>
    ''' Opens the line-type editor modally, pointed at the form's resource and temp folders.
    ''' </summary>
    Friend Sub EditaTipiLinea()
        Dim fEditTipiLinea As ThEditor.frmEdLine

        fEditTipiLinea = New ThEditor.frmEdLine
        fEditTipiLinea.ThpResDir = mStrResFolder
        fEditTipiLinea.ThpTempDir = mStrTempFolder

        fEditTipiLinea.ShowDialog()
        ' Line types are reloaded from the editor and the list refilled only when the dialog was
        ' not cancelled, so a cancelled edit leaves the current list untouched.
        If fEditTipiLinea.Annulla = False Then
            GetLineCAD()
            PopolaListaLinee()
        End If

        ' A form shown with ShowDialog is hidden, not disposed, when it closes, so it is disposed
        ' here after Annulla has been read.
        fEditTipiLinea.Dispose()

    End Sub

    ''' <summary>
    ''' Opens frmEdCampit modally with no folders set and nothing reloaded afterwards, then disposes
    ''' it.
    ''' </summary>
    Friend Sub EditaCampiture()
        Dim fEditCampiture As ThEditor.frmEdCampit
        fEditCampiture = New ThEditor.frmEdCampit
        fEditCampiture.ShowDialog()
        fEditCampiture.Dispose()

    End Sub

    ''' <summary>
    ''' Midpoint command: two points, then each coordinate of the result is their average.
    ''' </summary>
    Friend Sub COGO_PuntoMedio(ByVal StriCmd As String)
        Dim PuntoLetto As co3d
        Dim NumCifreNonNulle As Short

        If CmdIS.VarCmdS = 1 Then

            If EstraiCoordinate(StriCmd, PuntoLetto, NumCifreNonNulle, 0, "") Then

                ' Slots start at 1, and ReDim Preserve grows the array one slot per step while
                ' keeping earlier points; slot 0 is not read here.
                ReDim Preserve VettCoord(1)
                VettCoord(1) = PuntoLetto
                NumVC = 1

                ' The step only advances after a successful parse, which is what makes a bad entry
                ' simply re-prompt.
                CmdIS.VarCmdS = 2
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1218) + " 2"

            End If

        ElseIf CmdIS.VarCmdS = 2 Then

            If EstraiCoordinate(StriCmd, PuntoLetto, NumCifreNonNulle, 0, "") Then

                ReDim Preserve VettCoord(2)
                VettCoord(2) = PuntoLetto
                NumVC = 2

                ' Example: (0,0,10) and (4,2,20) give (2,1,15).
                CmdExternalData.P1Click.x = (VettCoord(1).x + VettCoord(2).x) / 2
                CmdExternalData.P1Click.y = (VettCoord(1).y + VettCoord(2).y) / 2
                CmdExternalData.P1Click.z = (VettCoord(1).z + VettCoord(2).z) / 2

                ' Step 10 hands over to naming: the prompt changes, the command line is prefilled
                ' with the next suggested name and focused. The other commands end with the same
                ' sequence.
                CmdIS.VarCmdS = 10
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1917)

                RigaComando.Text = frm_rito_globals.HintNextName()

                frm_rito_globals.ForceFocus(RigaComando)

                AspettaStringa = True

            End If

        ElseIf CmdIS.VarCmdS = 10 Or CmdIS.VarCmdS = 11 Or CmdIS.VarCmdS = 12 Then

            ' Steps 10 to 12 all go to MemorizzaPuntoCOGO. This file only ever sets step 10.
            MemorizzaPuntoCOGO(StriCmd)

        End If

    End Sub

    Friend Sub COGO_PuntoIntersezione(ByVal StriCmd As String)
        Dim PuntoLetto As co3d
        Dim NumCifreNonNulle As Short

        If CmdIS.VarCmdS = 1 Then

            If EstraiCoordinate(StriCmd, PuntoLetto, NumCifreNonNulle, 0, "") Then

                ReDim Preserve VettCoord(1)
                VettCoord(1) = PuntoLetto
                NumVC = 1

                CmdIS.VarCmdS = 2
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1218) + " 2"

            End If

        ElseIf CmdIS.VarCmdS = 2 Then

            If EstraiCoordinate(StriCmd, PuntoLetto, NumCifreNonNulle, 0, "") Then

                ReDim Preserve VettCoord(2)
                VettCoord(2) = PuntoLetto
                NumVC = 2

                CmdIS.VarCmdS = 3
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1218) + " 3"

            End If

        ElseIf CmdIS.VarCmdS = 3 Then

            If EstraiCoordinate(StriCmd, PuntoLetto, NumCifreNonNulle, 0, "") Then

                ReDim Preserve VettCoord(3)
                VettCoord(3) = PuntoLetto
                NumVC = 3

                CmdIS.VarCmdS = 4
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1218) + " 4"

            End If

        ElseIf CmdIS.VarCmdS = 4 Then

            If EstraiCoordinate(StriCmd, PuntoLetto, NumCifreNonNulle, 0, "") Then

                ReDim Preserve VettCoord(4)
                VettCoord(4) = PuntoLetto
                NumVC = 4

                ' Only x and y go to ThpCAD.intersection, with P1Click's x and y as the target;
                ' height is handled separately on the next line.
                ThpCAD.intersection( _
                VettCoord(1).x, VettCoord(1).y, VettCoord(2).x, VettCoord(2).y, _
                VettCoord(3).x, VettCoord(3).y, VettCoord(4).x, VettCoord(4).y, _
                CmdExternalData.P1Click.x, CmdExternalData.P1Click.y)

                ' Height is the plain mean of the four input heights, not interpolated at the
                ' crossing; for example, 10, 12, 14 and 16 give 13.
                CmdExternalData.P1Click.z = (VettCoord(1).z + VettCoord(2).z + VettCoord(3).z + VettCoord(4).z) / 4

                CmdIS.VarCmdS = 10
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1917)

                RigaComando.Text = frm_rito_globals.HintNextName()

                frm_rito_globals.ForceFocus(RigaComando)

                AspettaStringa = True

            End If

        ElseIf CmdIS.VarCmdS = 10 Or CmdIS.VarCmdS = 11 Or CmdIS.VarCmdS = 12 Then

            MemorizzaPuntoCOGO(StriCmd)

        End If

    End Sub
    ''' <summary>
    ''' Projection command: points 1 and 2 define a line, point 3 is dropped perpendicularly onto
    ''' it, and the foot becomes the new point with interpolated height.
    ''' </summary>
    Friend Sub COGO_PuntoProiezione(ByVal StriCmd As String)
        Dim PuntoLetto As co3d
        Dim DistPunto, DistLinea As Single

        If CmdIS.VarCmdS = 1 Then

            If EstraiCoordinate(StriCmd, PuntoLetto, 0, 0, "") Then

                ReDim Preserve VettCoord(1)
                VettCoord(1) = PuntoLetto
                NumVC = 1

                CmdIS.VarCmdS = 2
                ' Step 2 offers an option whose text is also the default answer; the prompt shows
                ' it in braces after the point number.
                CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2788)
                LblIstruz.Text = String.Format("{0} 2 {{{1}}}", MsgLoaderImp.GetMsg(1218), MsgLoaderImp.GetMsg(2788))

            End If

        ElseIf CmdIS.VarCmdS = 2 Then

            If EstraiCoordinate(StriCmd, PuntoLetto, 0, 0, "") Then

                ' The option is checked before point 2 is stored, so any change
                ' setCoordToSecondPttoNorth makes to PuntoLetto from point 1 is what lands in slot
                ' 2.
                If IsSecondPtToNorth(StriCmd) Then
                    setCoordToSecondPttoNorth(VettCoord(1), PuntoLetto)
                End If

                ReDim Preserve VettCoord(2)
                VettCoord(2) = PuntoLetto
                NumVC = 2

                CmdIS.VarCmdS = 3
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1918)

            End If

        ElseIf CmdIS.VarCmdS = 3 Then

            If EstraiCoordinate(StriCmd, PuntoLetto, 0, 0, "") Then

                ReDim Preserve VettCoord(3)
                VettCoord(3) = PuntoLetto
                NumVC = 3

                ' fCAD.ProiectionPointOnLine works in plan only and targets P1Click's x and y.
                fCAD.ProiectionPointOnLine( _
                VettCoord(1).x, VettCoord(1).y, VettCoord(2).x, VettCoord(2).y, _
                VettCoord(3).x, VettCoord(3).y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y)

                ' Height is interpolated along 1-2 by distance from point 1. Example: z1=10,
                ' z2=20, line length 100, foot 25 from point 1 gives 12.5. DistPunto is negative
                ' when the foot lies before point 1, on the side away from point 2.
                DistPunto = Math.Sqrt(Math.Pow(CmdExternalData.P1Click.x - VettCoord(1).x, 2) + Math.Pow(CmdExternalData.P1Click.y - VettCoord(1).y, 2)) * Math.Sign((CmdExternalData.P1Click.x - VettCoord(1).x) * (VettCoord(2).x - VettCoord(1).x) + (CmdExternalData.P1Click.y - VettCoord(1).y) * (VettCoord(2).y - VettCoord(1).y))
                DistLinea = Math.Sqrt(Math.Pow(VettCoord(2).x - VettCoord(1).x, 2) + Math.Pow(VettCoord(2).y - VettCoord(1).y, 2))
                ' When points 1 and 2 coincide in plan the ratio would divide by zero, so the
                ' height of point 1 is used instead. The distances are Single, so they carry less
                ' precision than the Double coordinates.
                If DistLinea <> 0 Then
                    CmdExternalData.P1Click.z = VettCoord(1).z + (VettCoord(2).z - VettCoord(1).z) * DistPunto / DistLinea
                Else
                    CmdExternalData.P1Click.z = VettCoord(1).z
                End If

                CmdIS.VarCmdS = 10
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1917)

                RigaComando.Text = frm_rito_globals.HintNextName()

                frm_rito_globals.ForceFocus(RigaComando)

                AspettaStringa = True

            End If

        ElseIf (CmdIS.VarCmdS = 10 Or CmdIS.VarCmdS = 11 Or CmdIS.VarCmdS = 12) Then

            MemorizzaPuntoCOGO(StriCmd)

        End If

    End Sub
    ''' <summary>
    ''' Fourth-corner command: three points taken as consecutive corners, and the missing corner
    ''' opposite point 2 is found.
    ''' </summary>
    Friend Sub COGO_QuartoRettangolo(ByVal StriCmd As String)
        Dim PuntoLetto As co3d
        Dim NumCifreNonNulle As Short

        If CmdIS.VarCmdS = 1 Then

            If EstraiCoordinate(StriCmd, PuntoLetto, NumCifreNonNulle, 0, "") Then

                ReDim Preserve VettCoord(1)
                VettCoord(1) = PuntoLetto
                NumVC = 1

                CmdIS.VarCmdS = 2
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1218) + " 2"

            End If

        ElseIf CmdIS.VarCmdS = 2 Then

            If EstraiCoordinate(StriCmd, PuntoLetto, NumCifreNonNulle, 0, "") Then

                ReDim Preserve VettCoord(2)
                VettCoord(2) = PuntoLetto
                NumVC = 2

                CmdIS.VarCmdS = 3
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1218) + " 3"

            End If

        ElseIf CmdIS.VarCmdS = 3 Then

            If EstraiCoordinate(StriCmd, PuntoLetto, NumCifreNonNulle, 0, "") Then

                ReDim Preserve VettCoord(3)
                VettCoord(3) = PuntoLetto
                NumVC = 3

                ' Corner = P1 + P3 − P2. Example: (0,0), (10,0) and (10,5) give (0,5). This is a
                ' parallelogram rule, so the result stays correct even if the angle at point 2 is
                ' not square.
                CmdExternalData.P1Click.x = VettCoord(1).x + VettCoord(3).x - VettCoord(2).x
                CmdExternalData.P1Click.y = VettCoord(1).y + VettCoord(3).y - VettCoord(2).y

                ' Height is the mean of the three input heights.
                CmdExternalData.P1Click.z = (VettCoord(1).z + VettCoord(2).z + VettCoord(3).z) / 3

                CmdIS.VarCmdS = 10
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1917)

                RigaComando.Text = frm_rito_globals.HintNextName()

                frm_rito_globals.ForceFocus(RigaComando)

                AspettaStringa = True

            End If

        ElseIf CmdIS.VarCmdS = 10 Or CmdIS.VarCmdS = 11 Or CmdIS.VarCmdS = 12 Then

            MemorizzaPuntoCOGO(StriCmd)

        End If

    End Sub
    ''' <summary>
    ''' Extension command: a point placed a given distance beyond point 2 along the direction from
    ''' point 1 to point 2.
    ''' </summary>
    Friend Sub COGO_PuntoProlungamento(ByVal StriCmd As String)
        Dim PuntoLetto As co3d
        Dim DeltaX, DeltaY, DeltaZ, Azimut, DistLinea As Double

        If CmdIS.VarCmdS = 1 Then

            If EstraiCoordinate(StriCmd, PuntoLetto, 0, 0, "") Then

                ReDim Preserve VettCoord(1)
                VettCoord(1) = PuntoLetto
                NumVC = 1

                CmdIS.VarCmdS = 2
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1218) + " 2"

            End If

        ElseIf CmdIS.VarCmdS = 2 Then

            If EstraiCoordinate(StriCmd, PuntoLetto, 0, 0, "") Then

                ReDim Preserve VettCoord(2)
                VettCoord(2) = PuntoLetto
                NumVC = 2

                CmdIS.VarCmdS = 3
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1919)

            End If

        ElseIf CmdIS.VarCmdS = 3 Then

            ' The distance is written into CmdExternalData.LocalVarDouble(0).
            If EstraiCoordinate(StriCmd, PuntoLetto, 0, CmdExternalData.LocalVarDouble(0), "") Then
                ' A zero distance is rejected with a message, and the step stays 3, so the next
                ' string is again read as the distance.
                If CmdExternalData.LocalVarDouble(0) = 0 Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1920), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                DeltaX = VettCoord(2).x - VettCoord(1).x
                DeltaY = VettCoord(2).y - VettCoord(1).y

                ' The azimuth is computed before the coincident-points check, but it is only used
                ' once that check passes; Teta is the tolerance.
                ThpCAD.Azimut(DeltaX, DeltaY, Azimut)
                If Math.Abs(DeltaX) < var_global.Teta And Math.Abs(DeltaY) < var_global.Teta Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1921), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' X comes from the sine and y from the cosine, so the azimuth is measured from the
                ' y axis. With P1 (0,0), P2 (0,10), an azimuth of 0 and distance 5, the point is
                ' (0,15).
                CmdExternalData.P1Click.x = VettCoord(2).x + CmdExternalData.LocalVarDouble(0) * Math.Sin(Azimut)
                CmdExternalData.P1Click.y = VettCoord(2).y + CmdExternalData.LocalVarDouble(0) * Math.Cos(Azimut)

                ' DeltaX is reused here as the plan length of 1-2. The height is then extended
                ' along the slope of 1-2 using the new point's distance from point 1. Example:
                ' z1=10, z2=20, length 10 and distance 5 put the point 15 from point 1, giving
                ' z=25.
                DeltaX = Math.Sqrt(Math.Pow(VettCoord(2).x - VettCoord(1).x, 2) + Math.Pow(VettCoord(2).y - VettCoord(1).y, 2))
                DistLinea = Math.Sqrt(Math.Pow(CmdExternalData.P1Click.x - VettCoord(1).x, 2) + Math.Pow(CmdExternalData.P1Click.y - VettCoord(1).y, 2))
                DeltaZ = VettCoord(2).z - VettCoord(1).z
                If DeltaX <> 0 Then
                    CmdExternalData.P1Click.z = VettCoord(1).z + DeltaZ * DistLinea / DeltaX
                Else
                    CmdExternalData.P1Click.z = VettCoord(1).z
                End If

                CmdIS.VarCmdS = 10
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1917)

                RigaComando.Text = frm_rito_globals.HintNextName()

                frm_rito_globals.ForceFocus(RigaComando)

                AspettaStringa = True

            End If

        ElseIf CmdIS.VarCmdS = 10 Or CmdIS.VarCmdS = 11 Or CmdIS.VarCmdS = 12 Then

            MemorizzaPuntoCOGO(StriCmd)

        End If

    End Sub
    ''' <summary>
    ''' Offset command: baseline 1-2, a distance along it from point 1, then a perpendicular offset
    ''' from that foot. The offset end is the new point.
    ''' </summary>
    Friend Sub COGO_PuntoSquadro(ByVal StriCmd As String)
        Dim PuntoLetto As co3d
        Dim DeltaX, DeltaY, DeltaZ, Azimut, Angolo, LarghezzaRettangolo, DistLinea As Double

        If CmdIS.VarCmdS = 1 Then

            If EstraiCoordinate(StriCmd, PuntoLetto, 0, 0, "") Then

                ReDim Preserve VettCoord(1)
                VettCoord(1) = PuntoLetto
                NumVC = 1

                CmdIS.VarCmdS = 2
                ' Same option as in the projection command, applied to point 2.
                CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(2788)
                LblIstruz.Text = String.Format("{0} 2 {{{1}}}", MsgLoaderImp.GetMsg(1218), MsgLoaderImp.GetMsg(2788))

            End If

        ElseIf CmdIS.VarCmdS = 2 Then

            If EstraiCoordinate(StriCmd, PuntoLetto, 0, 0, "") Then

                If IsSecondPtToNorth(StriCmd) Then
                    setCoordToSecondPttoNorth(VettCoord(1), PuntoLetto)
                End If

                ReDim Preserve VettCoord(2)
                VettCoord(2) = PuntoLetto
                NumVC = 2

                CmdIS.VarCmdS = 3
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1922)

            End If

        ElseIf CmdIS.VarCmdS = 3 Then

            ' The along-line distance is kept in LocalVarDouble(0) because it must survive until
            ' the next call, which reads the offset.
            If EstraiCoordinate(StriCmd, PuntoLetto, 0, CmdExternalData.LocalVarDouble(0), "") Then
                If CmdExternalData.LocalVarDouble(0) = 0 Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1920), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                CmdIS.VarCmdS = 4
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1923)

            End If

        ElseIf CmdIS.VarCmdS = 4 Then

            ' The offset is a local variable because it is read and used in this same call.
            If EstraiCoordinate(StriCmd, PuntoLetto, 0, LarghezzaRettangolo, "") Then

                If LarghezzaRettangolo = 0 Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1920), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                DeltaX = VettCoord(2).x - VettCoord(1).x
                DeltaY = VettCoord(2).y - VettCoord(1).y

                ThpCAD.Azimut(DeltaX, DeltaY, Azimut)
                If Math.Abs(DeltaX) < var_global.Teta And Math.Abs(DeltaY) < var_global.Teta Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1921), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' P2Click is overwritten with the foot on the baseline, measured from point 1 with
                ' the same azimuth convention as the extension command.
                CmdExternalData.P2Click.x = VettCoord(1).x + CmdExternalData.LocalVarDouble(0) * Math.Sin(Azimut)
                CmdExternalData.P2Click.y = VettCoord(1).y + CmdExternalData.LocalVarDouble(0) * Math.Cos(Azimut)

                ' Adding a quarter turn to an azimuth measured from the y axis turns the direction
                ' clockwise. Example: P1 (0,0), P2 (0,10), along 4, offset 3 give foot (0,4) and
                ' point (3,4), to the right of 1→2. A negative offset goes left.
                Angolo = Azimut + Math.PI / 2

                CmdExternalData.P1Click.x = CmdExternalData.P2Click.x + LarghezzaRettangolo * Math.Sin(Angolo)
                CmdExternalData.P1Click.y = CmdExternalData.P2Click.y + LarghezzaRettangolo * Math.Cos(Angolo)

                DeltaX = Math.Sqrt(Math.Pow(VettCoord(2).x - VettCoord(1).x, 2) + Math.Pow(VettCoord(2).y - VettCoord(1).y, 2))
                ' Height is interpolated at the foot, not at the offset point, so the sideways
                ' offset does not change z.
                DistLinea = Math.Sqrt(Math.Pow(CmdExternalData.P2Click.x - VettCoord(1).x, 2) + Math.Pow(CmdExternalData.P2Click.y - VettCoord(1).y, 2))
                DeltaZ = VettCoord(2).z - VettCoord(1).z
                If DeltaX <> 0 Then
                    CmdExternalData.P1Click.z = VettCoord(1).z + DeltaZ * DistLinea / DeltaX
                Else
                    CmdExternalData.P1Click.z = VettCoord(1).z
                End If

                CmdIS.VarCmdS = 10
                CmdIS.VarCmdOpDef = ""
                LblIstruz.Text = MsgLoaderImp.GetMsg(1917)

                RigaComando.Text = frm_rito_globals.HintNextName()

                frm_rito_globals.ForceFocus(RigaComando)

                AspettaStringa = True

            End If

        ElseIf CmdIS.VarCmdS = 10 Or CmdIS.VarCmdS = 11 Or CmdIS.VarCmdS = 12 Then

            ' Naming and storing from step 10 onward follow the same path as the other commands.
            MemorizzaPuntoCOGO(StriCmd)

        End If

    End Sub
End Class

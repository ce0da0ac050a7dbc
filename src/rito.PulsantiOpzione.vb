' Part of the rito form that handles command and view plumbing. It sorts 3D triangles by
' DistBaric, sends zoom and panoramic-view requests to the active 2D or 3D CAD window, and
' dispatches numeric external commands. It also turns a bracketed prompt string into up to five
' option buttons and appends command lines to a log file. AttivaVistaPanoramica creates and
' destroys var_global.frm_vistapanor, and ExternalCommand cases 28 to 31 read that form only while
' it exists. The obsolete_ members have empty bodies or return False.
Imports System.Drawing.Printing
Imports CubeDoc.Types
Imports System.Runtime.InteropServices
Imports CubeOffice.Rito_Generics
Imports CubeOfficeAppCore.Graphic
Imports CubeOfficeAppCore.Errors
Imports CubeOfficeAppCore.msg.Functions
Imports CubeOfficeAppCore.AppWindowIDs
Imports CubeOfficeAppCore.var_global
Imports CubeOfficeAppCore.Main.main
Imports System.IO
Imports System.Security.Permissions
Imports AppShared
Imports CubeNativeUtilsInterop
Imports CubeDoc.CubeDocEv
Imports CubeOfficeAppCore.GetPasswordStrongName
Imports CubeOfficeAppCore
Imports CubeDoc.CoordTrasf3D

Partial Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

    'Variabili locali

    'Procedure di QuickSort
    Private Sub QuickSort(ByRef Triangoli3D() As CubeDoc.Types.Tri3D, ByVal plngLeft As Integer, ByVal plngRight As Integer)

        ' Sorts the given range ascending by DistBaric in place, using Hoare-style partitioning
        ' around the middle element and then recursing into both sides.
        Dim lngFirst As Long
        Dim lngLast As Long
        Dim curValue As Double

        ' A right bound of 0 means the whole array, so a caller that really wants a range ending
        ' at index 0 gets the full array instead. The recursive calls never pass 0 as the right
        ' bound, because each recursion needs lngLast > plngLeft or plngRight > lngFirst.
        If plngRight = 0 Then
            plngLeft = Triangoli3D.GetLowerBound(0)
            plngRight = Triangoli3D.GetUpperBound(0)
        End If

        lngFirst = plngLeft
        lngLast = plngRight

        ' The pivot is the value at the middle index, not the element itself. For example, left 0
        ' and right 9 give index 4.
        curValue = Triangoli3D((plngLeft + plngRight) \ 2).DistBaric

        While lngFirst <= lngLast
            ' The extra bounds tests stop each scan at the edge of the range even if no element
            ' stops it first.
            While Triangoli3D(lngFirst).DistBaric < curValue And lngFirst < plngRight
                lngFirst = lngFirst + 1
            End While

            While curValue < Triangoli3D(lngLast).DistBaric And lngLast > plngLeft
                lngLast = lngLast - 1
            End While

            ' After the swap, both indexes step past the swapped pair, so the loop ends when they
            ' cross. Everything left of lngFirst is then <= pivot, and everything right of lngLast
            ' is >= pivot.
            If lngFirst <= lngLast Then
                Dim temp As Tri3D

                temp = Triangoli3D(lngFirst)
                Triangoli3D(lngFirst) = Triangoli3D(lngLast)
                Triangoli3D(lngLast) = temp
                lngFirst = lngFirst + 1
                lngLast = lngLast - 1
            End If
        End While

        ' Each side is recursed only when it holds at least two elements.
        If plngLeft < lngLast Then QuickSort(Triangoli3D, plngLeft, lngLast)
        If lngFirst < plngRight Then QuickSort(Triangoli3D, lngFirst, plngRight)

    End Sub

    ''' <summary>
    ''' An empty body, so calling it has no effect; the obsolete_ subs below behave the same way.
    ''' </summary>
    Private Sub obsolete_DisegnaSimboloPunto3D(ByVal Punto As CubeDoc.CubePuntoTopo, ByVal Penna As Pen, ByVal BufferGraphic As Graphics)

    End Sub

    Private Sub obsolete_EvidenziaDin3D(ByVal Snap_i As Integer)
    End Sub

    Private Sub obsolete_DisegnaSimboloSnap3D(ByVal TipoSnap As Short, ByVal PtoCur As CubeDoc.Types.co3d, ByVal BufferGr As Graphics)
    End Sub

    ''' <summary>
    ''' Always returns False, whatever its arguments.
    ''' </summary>
    Public Function obsolete_OutOfScreen3D(ByVal xpar As Single, ByVal Ypar As Single, ByVal Xfin As Single, ByVal Yfin As Single, ByVal Clip As Boolean) As Boolean
        Return False
    End Function

    Private Function obsolete_OutOfLimit3D(ByVal PosX As Double, ByVal PosY As Double, ByVal PosZ As Double) As Boolean
        Return False
    End Function

    Private Sub obsolete_CoordByOsnap(ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, ByRef CSnap As CubeDoc.Types.co3d, ByRef ValTipoSnap As Short, ByVal SnapNuvola As Boolean, ByVal CurPos As System.Drawing.Point)
    End Sub

    Private Sub CoordByOsnap3D(ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, ByRef CSnap As CubeDoc.Types.co3d, ByRef ValTipoSnap As Short, ByVal SnapNuvola As Boolean, ByVal CurPos As System.Drawing.Point)
        ' All ByRef arguments are passed straight through, so whatever the 3D window writes into
        ' them reaches this caller.
        mCAD3DWindow.CoordByOsnap3D(Snap_i, Snap_Sub_i, CSnap, ValTipoSnap, SnapNuvola, CurPos)
    End Sub

    Private Function obsolete_SiPuntoSel3D(ByVal RealX As Double, ByVal RealY As Double, ByVal ScreenX As Single, ByVal ScreenY As Single) As Boolean
        Return False
    End Function

    Private Sub obsolete_DisegnaRaster3D(ByVal BufferGraphic As Graphics, ByVal Fast As Boolean, ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double)
    End Sub

    Private Sub obsolete_DisegnoDinamicoSingolaEnt3D(ByVal EntCAD As CubeDoc.Types.Disegno, ByVal gr As Graphics, ByVal mouseX As Double, ByVal mouseY As Double, ByVal mouseZ As Double)
    End Sub

    Private Sub ZoomSuCoordinate(ByVal cx As Double, ByVal cy As Double, ByVal cz As Double)

        ' Only the 2D and 3D CAD windows are zoomed. Any other active window gets no zoom, but the
        ' graphics are still regenerated.
        Dim ActiveW As ActiveWindowEnum

        'Restituisce la finestra attiva
        ActiveW = getActiveWindow()

        Select Case ActiveW
            Case ActiveWindowEnum.CAD2D
                mCAD2DWindow.ZoomSuCoordinate(cx, cy, cz)
            Case ActiveWindowEnum.CAD3D
                mCAD3DWindow.ZoomSuCoordinate(cx, cy, cz)
        End Select

        'Rigenera la finestra attiva
        RigeneraGrafica(False)

    End Sub

    Friend Sub obsolete_LimitiStampa(ByVal StriCmd As String)

    End Sub

    Private Sub obsolete_FinestraDiZoom(ByVal PosMouseX As Single, ByVal PosMouseY As Single)


    End Sub

    ''' <summary>
    ''' Toggles the panoramic view form based on the VistaPanoramica flag; this method does not
    ''' change the flag itself.
    ''' </summary>
    Friend Sub AttivaVistaPanoramica()

        Dim Finestra_Attiva As ActiveWindowEnum
        Dim Settings = My.Settings

        Finestra_Attiva = getActiveWindow()

        If VistaPanoramica Then

            ' Closing, disposing and then setting the form to Nothing makes the IsNothing checks
            ' in ExternalCommand skip their panoramic adjustments.
            var_global.frm_vistapanor.Close()
            var_global.frm_vistapanor.Dispose()
            var_global.frm_vistapanor = Nothing

        Else

            var_global.frm_vistapanor = New CubeOfficeAppCore.frm_vistapanor(Finestra_Attiva)
            var_global.frm_vistapanor.Size = Settings.VPanorSize
            ' A saved location of (0,0) counts as unset. The form is then put at the top-right of
            ' the 2D drawing picture box, converted to screen coordinates, even when the 3D window
            ' is active. For example, a box 800 wide and a form 200 wide give the client point
            ' (600,0).
            If (Settings.VPanorLocation.X = 0 And Settings.VPanorLocation.Y = 0) Then
                var_global.frm_vistapanor.Location =
                    mCAD2DWindow.PicCADPianta.PointToScreen(
                        New Point(mCAD2DWindow.PicCADPianta.Width - var_global.frm_vistapanor.Width, 0))
            Else
                var_global.frm_vistapanor.Location = Settings.VPanorLocation
            End If

            If Finestra_Attiva = ActiveWindowEnum.CAD2D Then

                ' Screen Y grows downward, so the minimum real Y comes from the bottom edge
                ' vwpFinY and the maximum from screen row 0.
                var_global.frm_vistapanor.MinRiqX = mCAD2DWindow.R2S2D.ScreenToRealX(0)
                var_global.frm_vistapanor.MinRiqY = mCAD2DWindow.R2S2D.ScreenToRealY(mCAD2DWindow.R2S2D.vwpFinY)
                var_global.frm_vistapanor.MaxRiqX = mCAD2DWindow.R2S2D.ScreenToRealX(mCAD2DWindow.R2S2D.vwpFinX)
                var_global.frm_vistapanor.MaxRiqY = mCAD2DWindow.R2S2D.ScreenToRealY(0)
                var_global.frm_vistapanor.Show(Me)
                ' DoEvents lets the newly shown form process its pending messages before the
                ' panoramic drawing is made.
                System.Windows.Forms.Application.DoEvents()
                var_global.frm_vistapanor.DisegnaVistaPanoramica(True)

            ElseIf Finestra_Attiva = ActiveWindowEnum.CAD3D Then
                'Carriamo i valori nel form
                var_global.frm_vistapanor.MinRiqX = mCAD3DWindow.R2S3D.ScreenToRealX3D(0)
                var_global.frm_vistapanor.MinRiqY = mCAD3DWindow.R2S3D.ScreenToRealY3D(FinY3D)
                var_global.frm_vistapanor.MaxRiqX = mCAD3DWindow.R2S3D.ScreenToRealX3D(FinX3D)
                var_global.frm_vistapanor.MaxRiqY = mCAD3DWindow.R2S3D.ScreenToRealY3D(0)
                var_global.frm_vistapanor.DistPtoVis = mCAD3DWindow.R2S3D.DistPtoVis
                var_global.frm_vistapanor.AngOriz = mCAD3DWindow.R2S3D.AngOriz
                var_global.frm_vistapanor.AngVert = mCAD3DWindow.R2S3D.AngVert
                var_global.frm_vistapanor.OrigineVista3DX = mCAD3DWindow.R2S3D.OrigineVista3D.x
                var_global.frm_vistapanor.OrigineVista3DY = mCAD3DWindow.R2S3D.OrigineVista3D.y
                var_global.frm_vistapanor.OrigineVista3DZ = mCAD3DWindow.R2S3D.OrigineVista3D.z
                var_global.frm_vistapanor.Elevazione = Elevazione
                var_global.frm_vistapanor.Show(Me)
                System.Windows.Forms.Application.DoEvents()
                var_global.frm_vistapanor.DisegnaVistaPanoramica(True)
            Else

                ' For any other active window, the form has already been created and sized but is
                ' not shown; only a warning appears.
                MessageBox.Show(MsgLoaderImp.GetMsg(2362), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If
        End If

    End Sub

    Public Sub ExternalCommand(ByVal Comando As Short, Optional ByVal idEnt As Integer = 0)
        Dim EntCAD As Disegno = Nothing

        ' Command 23 uses idEnt as a scale value rather than an entity index, so no entity lookup
        ' is done for it. When idEnt is 0, EntCAD stays Nothing.
        If idEnt > 0 And Comando <> 23 Then EntCAD = getActiveDocument().GetEntDisPianta.EntDisPiantaByIndex(idEnt)
        Select Case Comando
            Case 1
                InviaComando(MsgLoaderImp.GetMsg(491), True) 'cancella
            Case 2
                PopolaListaLayer()

            Case 3
                InviaComando(MsgLoaderImp.GetMsg(1096), True) 'aggiorna ramo
            Case 4
                ElaboraTuttiContorni()
            Case 5
                AggiornaAutoGestioneProgetto()
            Case 7
                RigeneraGrafica(False)
            Case 8
                ' Cases 8 to 17 set VarCmdS to the command number minus 6 (8 gives 2, 17 gives 11)
                ' and all show the same instruction message.
                CmdIS.VarCmdS = 2
                LblIstruz.Text = MsgLoaderImp.GetMsg(432)
            Case 9
                CmdIS.VarCmdS = 3
                LblIstruz.Text = MsgLoaderImp.GetMsg(432)
            Case 10
                CmdIS.VarCmdS = 4
                LblIstruz.Text = MsgLoaderImp.GetMsg(432)
            Case 11
                CmdIS.VarCmdS = 5
                LblIstruz.Text = MsgLoaderImp.GetMsg(432)
            Case 12
                CmdIS.VarCmdS = 6
                LblIstruz.Text = MsgLoaderImp.GetMsg(432)
            Case 13
                CmdIS.VarCmdS = 7
                LblIstruz.Text = MsgLoaderImp.GetMsg(432)
            Case 14
                CmdIS.VarCmdS = 8
                LblIstruz.Text = MsgLoaderImp.GetMsg(432)
            Case 15
                CmdIS.VarCmdS = 9
                LblIstruz.Text = MsgLoaderImp.GetMsg(432)
            Case 16
                CmdIS.VarCmdS = 10
                LblIstruz.Text = MsgLoaderImp.GetMsg(432)
            Case 17
                CmdIS.VarCmdS = 11
                LblIstruz.Text = MsgLoaderImp.GetMsg(432)
            Case 21
                Rito_ResettaComandi.ResettaComandi()
                RigeneraGrafica(False)
            Case 23
                ' For example, idEnt 100 sets the scale to 100, shows "1:100" in the list, and
                ' sets CharFact to 100.
                ScalaPianta = Val(idEnt)
                ListScale.Text = "1:" & ScalaPianta.ToString.Trim
                CharFact = ScalaPianta
                RigeneraGrafica(False)
            Case 25
                ' EntCAD is used only here. It is Nothing when idEnt was 0.
                UpgradeBuffer(EntCAD)
            Case 28
                'ZoomPlus
                If Not IsNothing(var_global.frm_vistapanor) Then
                    ' Shifts the 2D viewport by the panoramic form's offsets. Cases 28 and 29
                    ' always act on the 2D window and cases 30 and 31 on the 3D window, whichever
                    ' window is active.
                    mCAD2DWindow.R2S2D.vwpMinX = mCAD2DWindow.R2S2D.vwpMinX - var_global.frm_vistapanor.dxVP
                    mCAD2DWindow.R2S2D.vwpMaxX = mCAD2DWindow.R2S2D.vwpMaxX - var_global.frm_vistapanor.dxVP
                    mCAD2DWindow.R2S2D.vwpMinY = mCAD2DWindow.R2S2D.vwpMinY - var_global.frm_vistapanor.dyVP
                    mCAD2DWindow.R2S2D.vwpMaxY = mCAD2DWindow.R2S2D.vwpMaxY - var_global.frm_vistapanor.dyVP
                End If
                RigeneraGrafica(False)
            Case 29 'ZoomMinus
                If Not IsNothing(var_global.frm_vistapanor) Then
                    ' Copies the extents chosen in the panoramic form. FattoreGraficaPianta is
                    ' then called to recompute the viewport factor before redrawing.
                    mCAD2DWindow.R2S2D.vwpMinX = var_global.frm_vistapanor.MinXZoom
                    mCAD2DWindow.R2S2D.vwpMaxX = var_global.frm_vistapanor.MaxXZoom
                    mCAD2DWindow.R2S2D.vwpMinY = var_global.frm_vistapanor.MinYZoom
                    mCAD2DWindow.R2S2D.vwpMaxY = var_global.frm_vistapanor.MaxYZoom
                End If
                mCAD2DWindow.FattoreGraficaPianta()
                RigeneraGrafica(False)
            Case 30
                'ZoomPlus
                If Not IsNothing(var_global.frm_vistapanor) Then
                    mCAD3DWindow.R2S3D.MinX3D = mCAD3DWindow.R2S3D.MinX3D - var_global.frm_vistapanor.dxVP
                    mCAD3DWindow.R2S3D.MaxX3D = mCAD3DWindow.R2S3D.MaxX3D - var_global.frm_vistapanor.dxVP
                    mCAD3DWindow.R2S3D.MinY3D = mCAD3DWindow.R2S3D.MinY3D - var_global.frm_vistapanor.dyVP
                    mCAD3DWindow.R2S3D.MaxY3D = mCAD3DWindow.R2S3D.MaxY3D - var_global.frm_vistapanor.dyVP
                End If
                RigeneraGrafica(False)
            Case 31 'ZoomMinus
                If Not IsNothing(var_global.frm_vistapanor) Then
                    ' This is the 3D counterpart of case 29; FattoreGraficaVista3D recomputes the
                    ' 3D factor from the new limits.
                    mCAD3DWindow.R2S3D.MinX3D = var_global.frm_vistapanor.MinXZoom
                    mCAD3DWindow.R2S3D.MaxX3D = var_global.frm_vistapanor.MaxXZoom
                    mCAD3DWindow.R2S3D.MinY3D = var_global.frm_vistapanor.MinYZoom
                    mCAD3DWindow.R2S3D.MaxY3D = var_global.frm_vistapanor.MaxYZoom
                End If
                mCAD3DWindow.FattoreGraficaVista3D()
                RigeneraGrafica(False)
            ' Unlisted codes such as 6, 18 to 20, 22, 24, 26 and 27 do nothing.
            Case Else
                'Nulla da fare
        End Select
    End Sub

    Private Sub InviaComando(ByVal StriCmd As String, Optional ByVal ByPass As Boolean = False)
        Rito_InviaComando.InviaComando(StriCmd, ByPass)
    End Sub

    Friend Sub NascondiPulsantiOpzione()

        ' Hides all five option buttons and resets their colour. A later CreaPulsantiOpzione then
        ' only shows what its prompt defines.
        btnOpCAD1.Visible = False
        btnOpCAD2.Visible = False
        btnOpCAD3.Visible = False
        btnOpCAD4.Visible = False
        btnOpCAD5.Visible = False

        btnOpCAD1.ForeColor = SystemColors.ControlText
        btnOpCAD2.ForeColor = SystemColors.ControlText
        btnOpCAD3.ForeColor = SystemColors.ControlText
        btnOpCAD4.ForeColor = SystemColors.ControlText
        btnOpCAD5.ForeColor = SystemColors.ControlText

        'Togliamo dalla vista
        LblListDescr.Visible = False
        ' The description and code lists are hidden together with the option buttons.
        ListDescrizioni.Visible = False
        LblListCode.Visible = False
        ListCodici.Visible = False

    End Sub

    ''' <summary>
    ''' Fills button 1 from the first {...} group, shown in ColorTable(1), then buttons 2 to 5 from
    ''' successive [...] groups. Each time, the text is cut after the group's closing mark. For
    ''' example, "Scegli {Chiudi}[Annulla][Arco]" gives Chiudi, Annulla and Arco, then stops when
    ''' nothing remains. Buttons it does not fill keep whatever state they already had.
    ''' </summary>
    Friend Sub CreaPulsantiOpzione(ByVal StriOp As String)
        Dim KIndice1 As Short, KIndice2 As Short
        If StriOp.IndexOf("{") = -1 And StriOp.IndexOf("[") = -1 Then Exit Sub
        KIndice1 = StriOp.IndexOf("{")
        KIndice2 = StriOp.IndexOf("}")
        ' A group counts only when its closing mark comes after its opening mark. Otherwise the
        ' button is left as it was and the string is not shortened.
        If KIndice1 >= 0 And KIndice2 >= 0 And KIndice2 > KIndice1 Then
            btnOpCAD1.Text = StriOp.Substring(KIndice1 + 1, KIndice2 - KIndice1 - 1)
            btnOpCAD1.ForeColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(1)
            btnOpCAD1.Visible = True
            StriOp = StriOp.Substring(KIndice2 + 1)
        End If
        ' This test also passes when only "{" remains, but later steps look only for "[". Text in
        ' braces after the first group therefore never becomes a button.
        If StriOp.IndexOf("{") = -1 And StriOp.IndexOf("[") = -1 Then Exit Sub
        KIndice1 = StriOp.IndexOf("[")
        KIndice2 = StriOp.IndexOf("]")
        ' The first "[" is paired with the first "]". If a "]" comes before the "[", this slot is
        ' skipped and the string stays the same, so every later slot sees the same text and skips
        ' too.
        If KIndice1 >= 0 And KIndice2 >= 0 And KIndice2 > KIndice1 Then
            btnOpCAD2.Text = StriOp.Substring(KIndice1 + 1, KIndice2 - KIndice1 - 1)
            btnOpCAD2.Visible = True
            StriOp = StriOp.Substring(KIndice2 + 1)
        End If
        If StriOp.IndexOf("{") = -1 And StriOp.IndexOf("[") = -1 Then Exit Sub
        KIndice1 = StriOp.IndexOf("[")
        KIndice2 = StriOp.IndexOf("]")
        If KIndice1 >= 0 And KIndice2 >= 0 And KIndice2 > KIndice1 Then
            btnOpCAD3.Text = StriOp.Substring(KIndice1 + 1, KIndice2 - KIndice1 - 1)
            btnOpCAD3.Visible = True
            StriOp = StriOp.Substring(KIndice2 + 1)
        End If
        If StriOp.IndexOf("{") = -1 And StriOp.IndexOf("[") = -1 Then Exit Sub
        KIndice1 = StriOp.IndexOf("[")
        KIndice2 = StriOp.IndexOf("]")
        If KIndice1 >= 0 And KIndice2 >= 0 And KIndice2 > KIndice1 Then
            btnOpCAD4.Text = StriOp.Substring(KIndice1 + 1, KIndice2 - KIndice1 - 1)
            btnOpCAD4.Visible = True
            StriOp = StriOp.Substring(KIndice2 + 1)
        End If
        If StriOp.IndexOf("{") = -1 And StriOp.IndexOf("[") = -1 Then Exit Sub
        KIndice1 = StriOp.IndexOf("[")
        KIndice2 = StriOp.IndexOf("]")
        If KIndice1 >= 0 And KIndice2 >= 0 And KIndice2 > KIndice1 Then
            btnOpCAD5.Text = StriOp.Substring(KIndice1 + 1, KIndice2 - KIndice1 - 1)
            btnOpCAD5.Visible = True
            StriOp = StriOp.Substring(KIndice2 + 1)
        End If
    End Sub

    ''' <summary>
    ''' Appends one time-stamped line per call to a text file in mStrTempFolder; the file name comes
    ''' from message 1400.
    ''' </summary>
    Private Sub UpdateLogComandi(ByVal StriCmd As String)
        Dim sFilelog As String
        Dim fflog As StreamWriter

        sFilelog = mStrTempFolder & MsgLoaderImp.GetMsg(1400) & ".txt"
        ' The True argument opens the file in append mode, so earlier lines are kept and the file
        ' is created if it does not exist.
        fflog = New StreamWriter(sFilelog, True)
        ' With an empty command, the line logs the current command code followed by the
        ' instruction label. Otherwise it logs the instruction label followed by the command text.
        If StriCmd = "" Then
            fflog.WriteLine("[" & Format(Now, "HH:mm:ss") & "] " & CmdIS.VarCmdP & " -> " & LblIstruz.Text)
        Else
            fflog.WriteLine("[" & Format(Now, "HH:mm:ss") & "] " & LblIstruz.Text & " -> " & StriCmd)
        End If
        ' Closing flushes the line and releases the file, so the next call can open it again.
        fflog.Close()
        fflog.Dispose()
    End Sub

End Class

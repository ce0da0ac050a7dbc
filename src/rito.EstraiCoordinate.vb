' Turns a typed drawing command into a 3D point and hosts the status-bar toggles of the main form.
' EstraiCoordinate reads absolute, relative ("@") or polar ("<" or ">") input, or a bare distance
' along the cursor direction, measured from the last clicked point P1Click. It then fills the
' height from the active height mode and may replace the point with an object snap. All of this
' uses form-wide state such as P1Click, RotazAssi, Elevazione, ModoQuota, UniMisDist and
' SnapOggetto. The On/Off subs flip those flags and keep their status labels' colours in step; the
' parametratura subs open the grid dialog and mark its drawn entities as deleted.
#Region "Imports"

Option Explicit On

Imports CubeBase = CubeDoc.Types
Imports CubeOfficeAppCore
Imports MappeInternet
Imports CubeDoc.Types.EntityTypeEnum
Imports System.Math
Imports CubeOfficeAppCore.AppWindowIDs
Imports CubeAMInterop.LeicaInstr
Imports System.Windows.Forms.Ribbon
Imports CubeReports
Imports AppShared.StringUtils
Imports AppShared.ModUniMeasure


#End Region


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Variables"

#End Region

#Region "Metodi Interfaccia RitoIntefaceDef"

    Public Function EstraiCoordinate(ByVal StriCmd As String, ByRef CoordImp As CubeBase.co3d, _
                                       Optional ByRef ValTipoSnap As Short = 0, _
                                       Optional ByRef DistImp As Double = 0, _
                                       Optional ByRef NomePtoTopo As String = "") _
                                    As Boolean


        Dim ActWind As ActiveWindowEnum
        ActWind = getActiveWindow()

        Dim ActDoc As CubeDoc.CubeDocument
        ActDoc = getActiveDocument()
        Dim ActLayers As CubeDoc.CubeLayers
        ActLayers = ActDoc.GetLayers

        Dim GruppPunti As CubeDoc.CubePuntiTopo
        GruppPunti = ActDoc.GetPuntiTopo()

        '*****
        If StriCmd.ToLower = MsgLoaderImp.GetMsg(1070) Then
            ' If the command equals localized message 1070, a point is picked from the table
            ' instead of parsing text; DistImp and ValTipoSnap are left untouched.
            Dim RitPto As Integer
            SelezionaPuntoConTabella(RitPto)
            ' Zero or less means no point was chosen; that is the only case where the function
            ' returns False.
            If RitPto > 0 Then
                Dim OutPto As CubeDoc.CubePuntoTopo
                OutPto = GruppPunti.PointByIndex(RitPto)
                NomePtoTopo = OutPto.Nome
                CoordImp = OutPto.Pos
                EstraiCoordinate = True
            Else
                EstraiCoordinate = False
            End If
            ' Returns before any parsing, snap or label drawing.
            Exit Function
        End If

        '****************
        'Ricevo la Posizione Mouse
        Dim PosCADMouse As Point

        ' The cursor is read in the client coordinates of the active view's picture box. In any
        ' other window PosCADMouse stays at its default (0,0).
        If ActWind = ActiveWindowEnum.eCAD2DWindow Then
            PosCADMouse = mCAD2DWindow.PicCADPianta.PointToClient(Cursor.Position)
        ElseIf ActWind = ActiveWindowEnum.eCAD3DWindow Then
            PosCADMouse = mCAD3DWindow.PicCAD3D.PointToClient(Cursor.Position)
        End If

        '*****************

        Dim Relative As Boolean
        Dim Cartesian As Short  '0 Cartesiano  '1 Polare1(<)  '2 Polare2(>)
        Dim NumElem As Short

        ' A leading "@" makes every value relative to P1Click. It is removed so the remaining text
        ' parses like absolute input.
        If StriCmd.StartsWith("@") Then
            StriCmd = StriCmd.Substring(1)
            Relative = True
        Else
            Relative = False
        End If

        ' The test is > 0, so a "<" or ">" at the very start does not switch to polar mode. The
        ' separator becomes a comma so one split handles both forms; "<" is tested first and wins
        ' if both are present.
        If StriCmd.IndexOf("<") > 0 Then
            StriCmd = StriCmd.Replace("<", ",")
            Cartesian = 1
        ElseIf StriCmd.IndexOf(">") > 0 Then
            StriCmd = StriCmd.Replace(">", ",")
            Cartesian = 2
        Else
            Cartesian = 0
        End If

        Dim IdxModoQuota As Short

        ' NumElem is used as the count of comma-separated pieces, which are then read from
        ' StrEstr.
        NumElem = estrai(",", StriCmd)

        IdxModoQuota = 0
        ' Two or more values give a point. A single value is a distance along the cursor
        ' direction.
        If NumElem >= 2 Then  'Imposto Coordinate
            DistImp = 0
            CoordImp.x = Val(StrEstr(0)) / UniMisDist
            CoordImp.y = Val(StrEstr(1)) / UniMisDist
            If ActWind = ActiveWindowEnum.eCAD2DWindow Or ActWind = ActiveWindowEnum.eCAD3DWindow Then
                ' A third value is an explicit Z. Otherwise Z starts at Elevazione and may be
                ' overwritten by the height mode, which also sets IdxModoQuota for the label drawn
                ' later.
                If NumElem = 3 Then
                    CoordImp.z = Val(StrEstr(2)) / UniMisDist
                Else
                    CoordImp.z = Elevazione

                    If ModoQuota = 1 Then
                        QuotaDaFaccia3D(CoordImp, IdxModoQuota)
                    End If
                    If ModoQuota = 3 Then
                        QuotaDaDEMAttivo(CoordImp, IdxModoQuota)
                    End If
                    If ModoQuota = 4 Then
                        QuotaDaPianoAttivo(ActDoc, CoordImp, IdxModoQuota)
                    End If
                End If
            ElseIf ActWind = ActiveWindowEnum.eCAD2DSheet Then
                ' The 2D sheet has no height, so Z is forced to zero.
                CoordImp.z = 0
            End If
            If Relative = True Then
                ' The offset is typed in the rotated axes and turned back by RotazAssi: x' = x·cos
                ' r − y·sin r, y' = x·sin r + y·cos r. With r = 0 it is a plain offset from
                ' P1Click.
                If Cartesian = 0 Then 'Cartesian

                    Dim CoordOutTmp As CubeBase.co2d
                    CoordOutTmp.x = P1Click.x + CoordImp.x * Cos(-RotazAssi) + CoordImp.y * Sin(-RotazAssi)
                    CoordOutTmp.y = P1Click.y - CoordImp.x * Sin(-RotazAssi) + CoordImp.y * Cos(-RotazAssi)
                    CoordImp.x = CoordOutTmp.x
                    CoordImp.y = CoordOutTmp.y

                    ' In relative mode a typed Z is added to P1Click.z. Without one, P1Click.z
                    ' replaces the height computed above, although IdxModoQuota keeps the value
                    ' set there.
                    If NumElem = 3 Then
                        CoordImp.z = CoordImp.z + P1Click.z
                    Else
                        CoordImp.z = P1Click.z
                    End If

                ElseIf Cartesian = 1 Then    'Polare <
                    ' Relative polar input is distance then angle. Sin drives X and Cos drives Y,
                    ' so the angle is measured from the +Y axis and corrected by RotazAssi.
                    Dim TmpAng As Double
                    Dim XTmp As Double
                    TmpAng = UAngToRad(CoordImp.y)
                    XTmp = CoordImp.x
                    CoordImp.x = P1Click.x + XTmp * Sin(TmpAng - RotazAssi)
                    CoordImp.y = P1Click.y + XTmp * Cos(TmpAng - RotazAssi)
                    If NumElem = 3 Then
                        CoordImp.z = CoordImp.z + P1Click.z
                    Else
                        CoordImp.z = P1Click.z
                    End If

                ElseIf Cartesian = 2 Then   'Polare >
                    Dim TmpAng As Double
                    Dim XTmp As Double
                    ' ">" is the same as "<" with the angle negated, so it turns the opposite way.
                    TmpAng = UAngToRad(CoordImp.y) * -1
                    XTmp = CoordImp.x
                    CoordImp.x = P1Click.x + XTmp * Sin(TmpAng - RotazAssi)
                    CoordImp.y = P1Click.y + XTmp * Cos(TmpAng - RotazAssi)
                    If NumElem = 3 Then
                        CoordImp.z = CoordImp.z + P1Click.z
                    Else
                        CoordImp.z = P1Click.z
                    End If
                End If
            Else
                ' Absolute polar input has the angle first and the distance second, the reverse of
                ' relative polar. Absolute Cartesian input needs no conversion here.
                If Cartesian = 1 Then    'Polare <
                    Dim TmpAng As Double
                    Dim YTmp As Double
                    TmpAng = UAngToRad(CoordImp.x)
                    YTmp = CoordImp.y
                    CoordImp.x = YTmp * Sin(TmpAng)
                    CoordImp.y = YTmp * Cos(TmpAng)

                    ' X and Y have just moved, so the height lookup is repeated at the converted
                    ' position; the earlier one used the raw angle and distance.
                    If ActWind = ActiveWindowEnum.eCAD2DWindow Or ActWind = ActiveWindowEnum.eCAD3DWindow Then
                        CoordImp.z = Elevazione

                        If ModoQuota = 1 Then
                            QuotaDaFaccia3D(CoordImp, IdxModoQuota)
                        End If
                        If ModoQuota = 3 Then
                            QuotaDaDEMAttivo(CoordImp, IdxModoQuota)
                        End If
                        If ModoQuota = 4 Then
                            QuotaDaPianoAttivo(ActDoc, CoordImp, IdxModoQuota)
                        End If
                    ElseIf ActWind = ActiveWindowEnum.eCAD2DSheet Then
                        CoordImp.z = 0
                    End If

                ElseIf Cartesian = 2 Then   'Polare >
                    Dim TmpAng As Double
                    Dim YTmp As Double
                    TmpAng = UAngToRad(CoordImp.x) * -1
                    YTmp = CoordImp.y
                    CoordImp.x = YTmp * Sin(TmpAng)
                    CoordImp.y = YTmp * Cos(TmpAng)

                    If ActWind = ActiveWindowEnum.eCAD2DWindow Or ActWind = ActiveWindowEnum.eCAD3DWindow Then
                        CoordImp.z = Elevazione
                        If ModoQuota = 1 Then
                            QuotaDaFaccia3D(CoordImp, IdxModoQuota)
                        End If
                        If ModoQuota = 3 Then
                            QuotaDaDEMAttivo(CoordImp, IdxModoQuota)
                        End If
                        If ModoQuota = 4 Then
                            QuotaDaPianoAttivo(ActDoc, CoordImp, IdxModoQuota)
                        End If
                    ElseIf ActWind = ActiveWindowEnum.eCAD2DSheet Then
                        CoordImp.z = 0
                    End If
                End If
            End If

            '*************************
        Else  'Imposto Distanza
            ' A single value is a distance. It is returned in DistImp and applied from P1Click
            ' toward the cursor.
            Dim X_Dist As Double
            X_Dist = Val(StrEstr(0)) / UniMisDist
            DistImp = X_Dist

            Dim YX_TgpAtt As Double
            Dim Z_TgpAtt As Double

            ' The cursor is converted to real coordinates, passed with P1Click to
            ' ControlloDirezione, then made relative to P1Click so Azimut gives the direction
            ' angle.
            If ActWind = ActiveWindowEnum.eCAD2DWindow Then
                YX_TgpAtt = mCAD2DWindow.R2S2D.ScreenToRealX(PosCADMouse.X)
                Z_TgpAtt = mCAD2DWindow.R2S2D.ScreenToRealY(PosCADMouse.Y)
                mCAD2DWindow.ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, YX_TgpAtt, _
                                                Z_TgpAtt, CoordImp.z, 0)
                YX_TgpAtt = YX_TgpAtt - P1Click.x
                Z_TgpAtt = Z_TgpAtt - P1Click.y
                Dim ANG As Double
                Azimut(YX_TgpAtt, Z_TgpAtt, ANG)
                ' Sin for X and Cos for Y match the azimuth convention used by the polar branches.
                CoordImp.x = P1Click.x + X_Dist * Sin(ANG)
                CoordImp.y = P1Click.y + X_Dist * Cos(ANG)
            ElseIf ActWind = ActiveWindowEnum.eCAD3DWindow Then
                Dim TmpSinOri As Double
                Dim TmpCosOri As Double
                Dim TmpSinVert As Double
                Dim TmpCosVert As Double
                ' The view angles are turned into radians by π/200, treating them as gon (200 gon
                ' per half turn).
                TmpSinOri = Sin(mCAD3DWindow.R2S3D.AngOriz * PI / 200)
                TmpCosOri = Cos(mCAD3DWindow.R2S3D.AngOriz * PI / 200)
                TmpSinVert = Sin(mCAD3DWindow.R2S3D.AngVert * PI / 200)
                TmpCosVert = Cos(mCAD3DWindow.R2S3D.AngVert * PI / 200)
                ' The cursor is projected into the world at height Elevazione; the real X and Y
                ' are written to YX_TgpAtt and Z_TgpAtt, and Z to CoordImp.z.
                mCAD3DWindow.From2Dto3D(mCAD3DWindow.R2S3D.DistPtoVis, TmpSinOri, TmpSinVert, TmpCosOri, TmpCosVert, _
                                 mCAD3DWindow.R2S3D.ScreenToRealX3D(PosCADMouse.X), mCAD3DWindow.R2S3D.ScreenToRealY3D(PosCADMouse.Y), Elevazione, YX_TgpAtt, Z_TgpAtt, CoordImp.z)
                ' Even in the 3D view the direction is checked through the 2D window's
                ' ControlloDirezione.
                mCAD2DWindow.ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, YX_TgpAtt, Z_TgpAtt, CoordImp.z, 0)
                YX_TgpAtt = YX_TgpAtt - P1Click.x
                Z_TgpAtt = Z_TgpAtt - P1Click.y
                Dim ANG As Double

                Azimut(YX_TgpAtt, Z_TgpAtt, ANG)

                CoordImp.x = P1Click.x + X_Dist * Sin(ANG)
                CoordImp.y = P1Click.y + X_Dist * Cos(ANG)
            End If
        End If

        ' Created before the snap branches so both label paths share it, and disposed before
        ' returning. The table path exits earlier, so it never creates it.
        Dim font As New Font("Microsoft Sans Serif", 10, FontStyle.Regular)

        ' ValTipoSnap is reset first, so a stale caller value cannot count as a snap when no snap
        ' runs.
        If SnapOggetto = True Then
            ValTipoSnap = 0

            If ActWind = ActiveWindowEnum.eCAD2DWindow And SiSimboloOsnap() = True Then
                Dim PuntoRitorno As Integer
                Dim SecPuntoRitorno As Integer

                PuntoRitorno = 0
                SecPuntoRitorno = 0

                ' In 2D the snap search is centred on the screen position of the computed point,
                ' not on the real cursor. The 3D branch passes the cursor position unchanged.
                PosCADMouse.X = mCAD2DWindow.R2S2D.RealToScreenX(CoordImp.x)
                PosCADMouse.Y = mCAD2DWindow.R2S2D.RealToScreenY(CoordImp.y)

                mCAD2DWindow.CoordByOsnap(PuntoRitorno, SecPuntoRitorno, CoordImp, ValTipoSnap, True, PosCADMouse)

                ' Snap type 2 returns a topographic point index in PuntoRitorno, used here to
                ' fetch that point's name.
                If ValTipoSnap = 2 Then
                    Dim OutPto As CubeDoc.CubePuntoTopo
                    OutPto = GruppPunti.PointByIndex(PuntoRitorno)
                    NomePtoTopo = OutPto.Nome
                End If

            ElseIf ActWind = ActiveWindowEnum.eCAD3DWindow And SiSimboloOsnap() = True Then

                Dim PuntoRitorno As Integer
                Dim SecPuntoRitorno As Integer

                PuntoRitorno = 0
                SecPuntoRitorno = 0

                CoordByOsnap3D(PuntoRitorno, SecPuntoRitorno, CoordImp, ValTipoSnap, True, PosCADMouse)

                If ValTipoSnap = 2 Then
                    Dim OutPto As CubeDoc.CubePuntoTopo
                    OutPto = GruppPunti.PointByIndex(PuntoRitorno)
                    NomePtoTopo = OutPto.Nome
                End If

            End If

            ' The height-mode label is drawn only when no snap replaced the point and the plan
            ' view is active. It is placed 10 pixels right of and 15 pixels above the point.
            If ValTipoSnap = 0 AndAlso ActWind = ActiveWindowEnum.eCAD2DWindow Then

                Select Case IdxModoQuota
                    Case 1 'Faccia 
                        mCAD2DWindow.GBuffers.BufferGraphicPianta.DrawString(MsgLoaderImp.GetMsg(1663), font, Brushes.Cyan, mCAD2DWindow.R2S2D.RealToScreenX(CoordImp.x) + 10, mCAD2DWindow.R2S2D.RealToScreenY(CoordImp.y) - 15)
                    Case 2 'Faccia sterpe
                        mCAD2DWindow.GBuffers.BufferGraphicPianta.DrawString(MsgLoaderImp.GetMsg(1664), font, Brushes.Cyan, mCAD2DWindow.R2S2D.RealToScreenX(CoordImp.x) + 10, mCAD2DWindow.R2S2D.RealToScreenY(CoordImp.y) - 15)
                    Case 3 'DEM attivo 
                        mCAD2DWindow.GBuffers.BufferGraphicPianta.DrawString(MsgLoaderImp.GetMsg(1665), font, Brushes.Cyan, mCAD2DWindow.R2S2D.RealToScreenX(CoordImp.x) + 10, mCAD2DWindow.R2S2D.RealToScreenY(CoordImp.y) - 15)
                    Case 4 'Piano attivo 
                        mCAD2DWindow.GBuffers.BufferGraphicPianta.DrawString(MsgLoaderImp.GetMsg(1666), font, Brushes.Cyan, mCAD2DWindow.R2S2D.RealToScreenX(CoordImp.x) + 10, mCAD2DWindow.R2S2D.RealToScreenY(CoordImp.y) - 15)
                End Select

            End If
        Else
            ' With object snap off, the label is still drawn in the 2D window for the height mode
            ' that produced Z.
            ValTipoSnap = 0

            If ActWind = ActiveWindowEnum.eCAD2DWindow Then

                Select Case IdxModoQuota
                    Case 1 'Faccia 3D
                        mCAD2DWindow.GBuffers.BufferGraphicPianta.DrawString(MsgLoaderImp.GetMsg(1663), font, Brushes.Cyan, mCAD2DWindow.R2S2D.RealToScreenX(CoordImp.x) + 10, mCAD2DWindow.R2S2D.RealToScreenY(CoordImp.y) - 15)
                    Case 2 'Faccia sterpe
                        mCAD2DWindow.GBuffers.BufferGraphicPianta.DrawString(MsgLoaderImp.GetMsg(1664), font, Brushes.Cyan, mCAD2DWindow.R2S2D.RealToScreenX(CoordImp.x) + 10, mCAD2DWindow.R2S2D.RealToScreenY(CoordImp.y) - 15)
                    Case 3 'DEM attivo 
                        mCAD2DWindow.GBuffers.BufferGraphicPianta.DrawString(MsgLoaderImp.GetMsg(1665), font, Brushes.Cyan, mCAD2DWindow.R2S2D.RealToScreenX(CoordImp.x) + 10, mCAD2DWindow.R2S2D.RealToScreenY(CoordImp.y) - 15)
                    Case 4 'Piano attivo 
                        mCAD2DWindow.GBuffers.BufferGraphicPianta.DrawString(MsgLoaderImp.GetMsg(1666), font, Brushes.Cyan, mCAD2DWindow.R2S2D.RealToScreenX(CoordImp.x) + 10, mCAD2DWindow.R2S2D.RealToScreenY(CoordImp.y) - 15)
                End Select

            End If

        End If

        font.Dispose()
        EstraiCoordinate = True

    End Function

    ''' <summary>
    ''' Logs localized message 213, reverts the last action through undo, and then redraws. Project
    ''' auto-management is refreshed only when a 2D or 3D CAD window is active.
    ''' </summary>
    Friend Sub AnnullaComando()
        Dim WindowActive As ActiveWindowEnum 'Rinconosce qual'ultima finestra aperta e attiva
        WindowActive = getActiveWindow()

        UpdateLogComandi(MsgLoaderImp.GetMsg(213))

        Dim mUndo As New undo
        mUndo.annulla_azione()

        If WindowActive = ActiveWindowEnum.eCAD2DWindow Or WindowActive = ActiveWindowEnum.eCAD3DWindow Then AggiornaAutoGestioneProgetto()

        RigeneraGrafica(False)
        RitoRefreshScreen()

    End Sub

#End Region

#Region "Ufficio"
    ''' <summary>
    ''' Each toggle flips its flag and sets the matching label dark when on and back to system
    ''' defaults when off, so the label always shows the flag's state.
    ''' </summary>
    Private Sub PolarOnOff()
        If PuntPolare = True Then
            PuntPolare = False
            LblPolar.BackColor = System.Drawing.SystemColors.Control
            LblPolar.ForeColor = System.Drawing.SystemColors.ControlText
        ElseIf PuntPolare = False Then
            PuntPolare = True
            LblPolar.BackColor = System.Drawing.SystemColors.ControlDarkDark
            LblPolar.ForeColor = System.Drawing.SystemColors.ControlLightLight
        End If
    End Sub

    Private Sub OrtoOnOff()
        If Ortho = True Then
            Ortho = False
            LblOrto.BackColor = System.Drawing.SystemColors.Control
            LblOrto.ForeColor = System.Drawing.SystemColors.ControlText
        ElseIf Ortho = False Then
            Ortho = True
            LblOrto.BackColor = System.Drawing.SystemColors.ControlDarkDark
            LblOrto.ForeColor = System.Drawing.SystemColors.ControlLightLight
        End If
    End Sub

    Private Sub OsnapOnOff()
        If SnapOggetto = True Then
            SnapOggetto = False
            LblOsnap.BackColor = System.Drawing.SystemColors.Control
            LblOsnap.ForeColor = System.Drawing.SystemColors.ControlText
        ElseIf SnapOggetto = False Then
            SnapOggetto = True
            LblOsnap.BackColor = System.Drawing.SystemColors.ControlDarkDark
            LblOsnap.ForeColor = System.Drawing.SystemColors.ControlLightLight
        End If
    End Sub

    ''' <summary>
    ''' Unlike the polar, ortho and snap toggles, this one regenerates the graphics in both
    ''' directions, because line thickness changes what is drawn.
    ''' </summary>
    Private Sub SpessVideoOnOff()
        If SpessoriVideo = True Then
            SpessoriVideo = False
            lblSpessVideo.BackColor = System.Drawing.SystemColors.Control
            lblSpessVideo.ForeColor = System.Drawing.SystemColors.ControlText
            RigeneraGrafica(False)
        ElseIf SpessoriVideo = False Then
            SpessoriVideo = True
            lblSpessVideo.BackColor = System.Drawing.SystemColors.ControlDarkDark
            lblSpessVideo.ForeColor = System.Drawing.SystemColors.ControlLightLight
            RigeneraGrafica(False)
        End If
    End Sub

    ''' <summary>
    ''' Changing the flag alone does not add or remove the parametratura entities; the regeneration
    ''' redraws with the new setting.
    ''' </summary>
    Private Sub ParametraturaOnOff()

        If var_global.ParamOnOff = False Then
            var_global.ParamOnOff = True
            lblOpParam.BackColor = System.Drawing.SystemColors.ControlDarkDark
            lblOpParam.ForeColor = System.Drawing.SystemColors.ControlLightLight
            RigeneraGrafica(False)
        ElseIf var_global.ParamOnOff = True Then
            var_global.ParamOnOff = False
            lblOpParam.BackColor = System.Drawing.SystemColors.Control
            lblOpParam.ForeColor = System.Drawing.SystemColors.ControlText
            RigeneraGrafica(False)
        End If
    End Sub

    ''' <summary>
    ''' Reuses the kept-alive dialog instance when there is one. After the modal dialog closes,
    ''' confirming redraws the parametratura and sets the flag on. Choosing Cancella erases it and
    ''' sets the flag off. Cancelling without Cancella changes nothing.
    ''' </summary>
    Public Sub ParametraturaOptions()

        Dim frm_Para As frm_RefGrid = Nothing
        If IsNothing(frm_RefGrid.keepAliveFrmRefGrid) = False Then
            frm_Para = frm_RefGrid.keepAliveFrmRefGrid
        Else
            frm_Para = New frm_RefGrid
        End If

        frm_Para.ShowDialog()

        If frm_Para.Annulla = False Then

            ' Any parametratura already drawn is erased first, so confirming twice does not leave
            ' two sets of entities.
            If var_global.ParamOnOff = True Then
                CancellaParametratura()
                RigeneraGrafica(False)
            End If

            lblOpParam.BackColor = System.Drawing.SystemColors.ControlDarkDark
            lblOpParam.ForeColor = System.Drawing.SystemColors.ControlLightLight
            GrafPianta.DisegnaParametratura_1()
            var_global.ParamOnOff = True

        ElseIf frm_Para.Cancella Then

            CancellaParametratura()
            RigeneraGrafica(False)
            var_global.ParamOnOff = False
            lblOpParam.BackColor = System.Drawing.SystemColors.Control
            lblOpParam.ForeColor = System.Drawing.SystemColors.ControlText

        End If

        frm_Para.Close()
        frm_Para.Dispose()
    End Sub

    ''' <summary>
    ''' Entities are not removed from the list. Their EntityType becomes eliminato, so the indexes
    ''' of later entities stay valid during the scan.
    ''' </summary>
    Public Sub CancellaParametratura()

        Me.Cursor = Cursors.WaitCursor

        Dim RecByLay As CubeDoc.CubeEntDisPianta

        RecByLay = getActiveDocument.GetEntDisPianta()

        Dim Ct_Parametratura As Integer = 0

        ' The entity list is 1-based, so the scan runs from 1 to GetCount inclusive.
        For ctr_tmppar As Integer = 1 To RecByLay.GetCount()

            If RecByLay.EntDisPiantaByIndex(ctr_tmppar).StriNomi = "parametratura" Then

                Dim contpunti As Integer = 0
                ' Starting at the matching entity, it and the entities after it are marked, up to
                ' NumeroElementiParametratura in total or the end of the list. Example: with 3 and
                ' a match at index 10, entities 10, 11 and 12 are marked.
                For ctr_pto As Integer = ctr_tmppar To RecByLay.GetCount()
                    contpunti += 1
                    If contpunti > var_global.NumeroElementiParametratura Then Exit For
                    RecByLay.EntDisPiantaByIndex(ctr_pto).EntityType = CubeBase.EntityTypeEnum.eliminato
                Next

            End If

        Next

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Passes the extents to the cut-window dialog, shows it modally and disposes it when it
    ''' closes.
    ''' </summary>
    Public Sub ApreFinestraTaglio(ByVal MaxX As Double, ByVal MinX As Double, ByVal MaxY As Double, ByVal MinY As Double)
        Dim FTglio As New FinestraTaglio(MaxX, MinX, MaxY, MinY)
        FTglio.ShowDialog()
        FTglio.Dispose()

    End Sub

    ''' <summary>
    ''' SnapOggetto becomes True if any of the snap flags 1 to 14 is set, and the loop stops at the
    ''' first one found. Index 0 is never checked. If all are off, snap and its label are switched
    ''' off.
    ''' </summary>
    Private Sub AttivaDisattivaSnapOggetto()
        Dim ctr As Short
        For ctr = 1 To 14 Step 1
            If Osnap(ctr) = True Then
                SnapOggetto = True
                LblOsnap.BackColor = System.Drawing.SystemColors.ControlDarkDark
                LblOsnap.ForeColor = System.Drawing.SystemColors.ControlLightLight
                Exit Sub
            End If
        Next ctr
        SnapOggetto = False
        LblOsnap.BackColor = System.Drawing.SystemColors.Control
        LblOsnap.ForeColor = System.Drawing.SystemColors.ControlText
    End Sub

#End Region

End Class

' Runs two interactive raster-image commands as step machines keyed on CmdIS.VarCmdS, each call
' consuming one user input passed in StriCmd. RasterScala picks the image under a clicked point
' and then sets its X and Y scale factors. RasterGeoreferenzia picks an image, reads one number,
' then collects pairs of source points (CoordRel*) and target points (CoordAss*) in parallel
' arrays counted by NumVC, and hands them to frm_trasf_coord. State between calls lives in CmdIS,
' in the CmdExternalData local slots (integer slot 0 holds the image index, slot 1 a point index)
' and in the form-level arrays, so each step depends on the earlier steps having filled them. Undo
' data is stored before an image is changed, and each command's finishing path regenerates the
' graphics and returns to step 1.
Imports CubeDoc.Types
Imports CubeDoc
Imports CubeOfficeAppCore

Partial Public Class rito
    Inherits RibbonForm
    Implements RitoInterfaceDef

    'JOIN RASTER CON REF SU MAPPA
    'UNDO

#Region "Memorizza Dati Undo Picture"

#Region "Joint Picture to Document Coordinates"

    ''' <summary>
    ''' Step 1 picks an image and step 2 applies new factors to it. A click that hits no image
    ''' leaves VarCmdS at 1, so the next click simply tries again.
    ''' </summary>
    Friend Sub RasterScala(ByVal StriCmd As String)
        Dim curRaster As CubeDoc.CubeEntRaster = var_global.getActiveDocument().GetEntRaster()
        If CmdIS.VarCmdS = 1 Then
            Dim pto As New co3d
            Dim nps As Short
            Dim valNum As Double
            Dim ok As Boolean
            ok = EstraiCoordinate(StriCmd, pto, nps, valNum)
            If ok = True Then
                Dim xs As Single
                Dim ys As Single
                ' IndiceImmagine hit-tests in screen space, so the world point is first mapped
                ' through R2S2D; it returns -1 when no image lies under the point.
                xs = mCAD2DWindow.R2S2D.RealToScreenX(pto.x)
                ys = mCAD2DWindow.R2S2D.RealToScreenY(pto.y)
                Dim idImg As Short = mCAD2DWindow.IndiceImmagine(xs, ys)
                If idImg <> -1 Then
                    Dim ri As RasterImage = curRaster.EntRasterByIndex(idImg)
                    ' The index is kept in LocalVarInteger(0) because step 2 arrives in a separate
                    ' call and must know which image to change.
                    CmdExternalData.LocalVarInteger(0) = idImg
                    'EVIDENZIAZIONE RASTER
                    mCAD2DWindow.EvidenziaRaster(idImg, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                    ' The current X and Y factors, formatted with dec_coord decimals, are shown in
                    ' the prompt and also offered as the default input below, so confirming the
                    ' default leaves the scale as it was.
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1723) & " {" & AppSharedCS.NumFormat.MyOutFormat(ri.FattScalaX, var_global.dec_coord, 0) & "," & AppSharedCS.NumFormat.MyOutFormat(ri.FattScalaY, var_global.dec_coord, 0) & "}"
                    CmdIS.VarCmdS = 2
                    CmdIS.VarCmdOpDef = AppSharedCS.NumFormat.MyOutFormat(ri.FattScalaX, var_global.dec_coord, 0) & "," & AppSharedCS.NumFormat.MyOutFormat(ri.FattScalaY, var_global.dec_coord, 0)
                End If
            End If
        ElseIf CmdIS.VarCmdS = 2 Then
            Dim pto As New co3d
            Dim nps As Short
            Dim valNum As Double
            Dim ok As Boolean
            ok = EstraiCoordinate(StriCmd, pto, nps, valNum)
            If ok = True Then
                ' Both factors must be strictly positive. A zero or negative value shows a warning
                ' and returns with VarCmdS still 2, so the user is asked again for the same image.
                If pto.x <= 0 Or pto.y <= 0 Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1724), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                ' The undo snapshot is taken before the factors change, so undoing restores the
                ' old values.
                MemorizzaDatiUndoRaster(CmdExternalData.LocalVarInteger(0), False, undo.UndoCodeEnum.UndoJoinPictureToDocumentCoordinates)
                Dim ri As RasterImage
                ri = curRaster.EntRasterByIndex(CmdExternalData.LocalVarInteger(0))
                ' The x part of the entered pair becomes the X factor and the y part the Y factor;
                ' entering 2,0.5 gives FattScalaX = 2 and FattScalaY = 0.5.
                ri.FattScalaX = pto.x
                ri.FattScalaY = pto.y
                AggiornaAutoGestioneProgetto()
                RigeneraGrafica(False)
                LblIstruz.Text = MsgLoaderImp.GetMsg(1261)
                ' Returning to step 1 with an empty default lets the command go straight on to
                ' scale another image.
                CmdIS.VarCmdS = 1
                CmdIS.VarCmdOpDef = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Flow: step 1 picks the image, step 7 reads a number, step 3 is the point loop, step 4 reads
    ''' the target of a new point, and steps 5 and 6 edit an existing source or target point chosen
    ''' in the dialog. Each of steps 4, 5 and 6 returns to step 3.
    ''' </summary>
    Friend Sub RasterGeoreferenzia(ByVal StriCmd As String)

        ' The active window code is only used to construct frm_trasf_coord in step 3.
        Dim actWndCode = Me.getActiveWindow()
        Dim curRaster As CubeDoc.CubeEntRaster = var_global.getActiveDocument().GetEntRaster()
        Select Case CmdIS.VarCmdS
            Case 1
                Dim pto As New co3d
                Dim nps As Short
                Dim valNum As Double
                If EstraiCoordinate(StriCmd, pto, nps, valNum) = False Then Exit Sub
                Dim xs As Single
                Dim ys As Single
                xs = mCAD2DWindow.R2S2D.RealToScreenX(pto.x)
                ys = mCAD2DWindow.R2S2D.RealToScreenY(pto.y)
                Dim idImg As Short = mCAD2DWindow.IndiceImmagine(xs, ys)
                If idImg = -1 Then Exit Sub
                Dim ri As RasterImage = curRaster.EntRasterByIndex(idImg)
                ' A scale other than 1 on either axis only triggers a warning. The command still
                ' goes on with the same image.
                If ri.FattScalaX <> 1 Or ri.FattScalaY <> 1 Then
                    'POTREBBE ESSERE IN SCALA!
                    MessageBox.Show(MsgLoaderImp.GetMsg(1725), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                CmdExternalData.LocalVarInteger(0) = idImg
                'EVIDENZIAZIONE RASTER
                mCAD2DWindow.EvidenziaRaster(idImg, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                LblIstruz.Text = MsgLoaderImp.GetMsg(1730)
                CmdIS.VarCmdS = 7
                ' Step 7 is offered 100 as its default value.
                CmdIS.VarCmdOpDef = "100"
            Case 7
                ' An input equal to message 1731 first resets LocalVarSingle(0) to 0. The value is
                ' then parsed, and only a positive number survives: entering 100 stores 100.0,
                ' while entering -5 or 0 stores 0.
                If StriCmd = MsgLoaderImp.GetMsg(1731) Then
                    CmdExternalData.LocalVarSingle(0) = 0
                End If
                Dim pto As New co3d
                Dim nps As Short
                If Me.EstraiCoordinate(StriCmd, pto, nps, CmdExternalData.LocalVarDouble(0)) = False Then Exit Sub
                If CmdExternalData.LocalVarDouble(0) > 0 Then
                    CmdExternalData.LocalVarSingle(0) = CSng(CmdExternalData.LocalVarDouble(0))
                Else
                    CmdExternalData.LocalVarSingle(0) = 0
                End If
                ' The chosen value is later passed to NuoveCoordinateProposte each time a source
                ' point is added.
                LblIstruz.Text = MsgLoaderImp.GetMsg(1732)
                CmdIS.VarCmdS = 3
                CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(1733)
                ' ReDim to index 0 leaves one slot in each array. Points are stored from index 1,
                ' so after the first point NumVC = 1 and the arrays have two elements.
                NumVC = 0
                ReDim CoordAssX(NumVC), CoordAssY(NumVC), CoordAssZ(NumVC), CoordRelX(NumVC), CoordRelY(NumVC), CoordRelZ(NumVC), PesiPti(NumVC), VettPuntiCont(NumVC)
            Case 3
                ' Messages 825 and 1733 open the coordinate dialog, message 1064 with at least one
                ' point drops the last point, and any other input is parsed as a new source point.
                If StriCmd = MsgLoaderImp.GetMsg(825) Or StriCmd = MsgLoaderImp.GetMsg(1733) Then
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    Dim fCoord As New frm_trasf_coord(actWndCode)
                    fCoord.CaricaCoordinate(CoordRelX, CoordRelY, CoordRelZ, CoordAssX, CoordAssY, CoordAssZ, PesiPti, VettPuntiCont)
                    ' The georeference button and the image index go to the dialog only when the
                    ' command parameter VarCmdP equals message 1262.
                    If CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1262) Then
                        fCoord.BtnGeoref.Visible = True
                        fCoord.idImg = CmdExternalData.LocalVarInteger(0)
                        fCoord.Text = MsgLoaderImp.GetMsg(1735)
                    End If
                    Dim oCod As New undo
                    Dim cod As undo.UndoCodeEnum
                    ' A snapshot is recorded only if the last undo entry is not already a
                    ' georeference. Reopening the dialog several times therefore keeps the first
                    ' saved state rather than stacking new ones.
                    cod = oCod.LastCodeUndo.code
                    If cod <> undo.UndoCodeEnum.UndoGeoreferenziaRaster Then
                        MemorizzaDatiUndoRaster(CmdExternalData.LocalVarInteger(0), True, undo.UndoCodeEnum.UndoGeoreferenziaRaster)
                    End If
                    Dim procRaster As New CalcRaster
                    Dim ri As RasterImage = curRaster.EntRasterByIndex(CmdExternalData.LocalVarInteger(0))
                    ' Transparency is switched off and the alpha channel is removed from the
                    ' bitmap before the dialog opens.
                    If ri.TraspON = True Then
                        ri.TraspON = False
                        procRaster.RemoveAlphaChannel(ri.Bmp, ri.TraspColor)
                    End If
                    procRaster = Nothing
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    ' idPto and TipoOp are zeroed before ShowDialog, so a dialog that closes
                    ' without choosing an operation falls into the final Else branch and completes
                    ' the command.
                    fCoord.idPto = 0
                    fCoord.TipoOp = 0
                    fCoord.GeorefFast = My.Settings.GeorefFast
                    fCoord.ShowDialog()
                    ' When the dialog sets the global Annulla flag, the flag is cleared and the
                    ' method returns with VarCmdS still 3. The collected points are kept, so the
                    ' loop can go on.
                    If var_global.Annulla = True Then
                        var_global.Annulla = False
                        fCoord.Close()
                        fCoord.Dispose()
                        NZTri = 0
                        Exit Sub
                    End If
                    ' TipoOp chooses what happens next. Value 1 edits source point idPto in step 5
                    ' and value 2 edits its target in step 6, each zooming onto that point. Values
                    ' 3 and 4 return to the point loop, and any other value finishes the command.
                    If fCoord.TipoOp = 1 Then
                        CmdExternalData.LocalVarInteger(1) = fCoord.idPto
                        LblIstruz.Text = MsgLoaderImp.GetMsg(1062) & " " & CmdExternalData.LocalVarInteger(1).ToString.Trim & " " & MsgLoaderImp.GetMsg(1063)
                        CmdIS.VarCmdS = 5
                        CmdIS.VarCmdOpDef = ""
                        NZTri = 0
                        ' RitornaCoordinate copies the arrays and NumVC back from the dialog
                        ' before it is disposed, so any edits made there carry into the next step.
                        fCoord.RitornaCoordinate(NumVC, CoordRelX, CoordRelY, CoordRelZ, CoordAssX, CoordAssY, CoordAssZ, PesiPti, VettPuntiCont)
                        fCoord.Close()
                        fCoord.Dispose()
                        ZoomSuCoordinate(CoordRelX(CmdExternalData.LocalVarInteger(1)), CoordRelY(CmdExternalData.LocalVarInteger(1)), CoordRelZ(CmdExternalData.LocalVarInteger(1)))
                    ElseIf fCoord.TipoOp = 2 Then
                        CmdExternalData.LocalVarInteger(1) = fCoord.idPto
                        LblIstruz.Text = MsgLoaderImp.GetMsg(1062) & " " & CmdExternalData.LocalVarInteger(1).ToString.Trim & " " & MsgLoaderImp.GetMsg(1063)
                        CmdIS.VarCmdS = 6
                        CmdIS.VarCmdOpDef = ""
                        NZTri = 0
                        fCoord.RitornaCoordinate(NumVC, CoordRelX, CoordRelY, CoordRelZ, CoordAssX, CoordAssY, CoordAssZ, PesiPti, VettPuntiCont)
                        fCoord.Close()
                        fCoord.Dispose()
                        ZoomSuCoordinate(CoordAssX(CmdExternalData.LocalVarInteger(1)), CoordAssY(CmdExternalData.LocalVarInteger(1)), CoordAssZ(CmdExternalData.LocalVarInteger(1)))
                    ElseIf fCoord.TipoOp = 3 Then
                        fCoord.RitornaCoordinate(NumVC, CoordRelX, CoordRelY, CoordRelZ, CoordAssX, CoordAssY, CoordAssZ, PesiPti, VettPuntiCont)
                        LblIstruz.Text = MsgLoaderImp.GetMsg(1062) & " " & (NumVC + 1).ToString.Trim & " " & MsgLoaderImp.GetMsg(1065)
                        CmdIS.VarCmdS = 3
                        CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(825)
                        NZTri = 0
                        fCoord.Close()
                        fCoord.Dispose()
                    ElseIf fCoord.TipoOp = 4 Then
                        fCoord.RitornaCoordinate(NumVC, CoordRelX, CoordRelY, CoordRelZ, CoordAssX, CoordAssY, CoordAssZ, PesiPti, VettPuntiCont)
                        LblIstruz.Text = MsgLoaderImp.GetMsg(1062) & " " & (NumVC + 1).ToString.Trim & " " & MsgLoaderImp.GetMsg(1065)
                        CmdIS.VarCmdS = 3
                        CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(825)
                        Dim VZTri1() As Double = New Double() {0}
                        Dim VZTri2() As Double = New Double() {0}
                        ' VettCoord is rebuilt only when NZTri is positive, with NZTri*3 entries
                        ' filled from index 1 using VZTri1 for x and VZTri2 for y.
                        If NZTri > 0 Then
                            ReDim VettCoord(NZTri * 3)
                            Dim i As Short
                            For i = 1 To NZTri * 3
                                VettCoord(i).x = VZTri1(i)
                                VettCoord(i).y = VZTri2(i)
                            Next i
                        End If
                        VZTri1 = Nothing
                        VZTri2 = Nothing
                        fCoord.Close()
                        fCoord.Dispose()
                    Else
                        ' Finishing path: the project state and graphics are refreshed, the
                        ' command goes back to step 1, and all arrays shrink to a single element
                        ' so the next run starts empty.
                        AggiornaAutoGestioneProgetto()
                        RigeneraGrafica(False)
                        LblIstruz.Text = MsgLoaderImp.GetMsg(1263)
                        CmdIS.VarCmdS = 1
                        CmdIS.VarCmdOpDef = ""
                        NumVC = 0
                        NZTri = 0
                        ReDim CoordAssX(0), CoordAssY(0), CoordAssZ(0), CoordRelX(0), CoordRelY(0), CoordRelZ(0), PesiPti(0), VettPuntiCont(0), VettCoord(0)
                        fCoord.Close()
                        fCoord.Dispose()
                    End If
                ElseIf (StriCmd = MsgLoaderImp.GetMsg(1064)) And (NumVC >= 1) Then
                    ' The last pair is dropped while ReDim Preserve keeps the earlier ones; with
                    ' NumVC at 3 the count becomes 2 and each array keeps three elements.
                    NumVC = NumVC - 1
                    ReDim Preserve CoordAssX(NumVC), CoordAssY(NumVC), CoordAssZ(NumVC), CoordRelX(NumVC), CoordRelY(NumVC), CoordRelZ(NumVC), PesiPti(NumVC), VettPuntiCont(NumVC)
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1062) & " " & (NumVC + 1).ToString.Trim & " " & MsgLoaderImp.GetMsg(1065)
                    CmdIS.VarCmdS = 3
                    CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(825)
                Else
                    Dim pto As New co3d
                    Dim nps As Short
                    Dim ctxt As String = ""
                    ' When nps is 2, ctxt carries a text that becomes the point's label. Otherwise
                    ' the label is built from the count, for example GENERICO3 for the third
                    ' point.
                    If EstraiCoordinate(StriCmd, pto, nps, , ctxt) = False Then Exit Sub
                    NumVC = NumVC + 1
                    ReDim Preserve CoordAssX(NumVC), CoordAssY(NumVC), CoordAssZ(NumVC), CoordRelX(NumVC), CoordRelY(NumVC), CoordRelZ(NumVC), PesiPti(NumVC), VettPuntiCont(NumVC)
                    CoordRelX(NumVC) = pto.x
                    CoordRelY(NumVC) = pto.y
                    CoordRelZ(NumVC) = pto.z
                    If nps = 2 Then
                        VettPuntiCont(NumVC) = ctxt
                    Else
                        VettPuntiCont(NumVC) = "GENERICO" & NumVC.ToString.Trim
                    End If
                    ' Every new pair starts with a weight of 1.0.
                    PesiPti(NumVC) = 1.0
                    CmdExternalData.P1Click.x = CoordRelX(NumVC)
                    CmdExternalData.P1Click.y = CoordRelY(NumVC)
                    CmdExternalData.P1Click.z = CoordRelZ(NumVC)
                    ' Step 4 then waits for the target of this same index NumVC.
                    CmdIS.VarCmdS = 4
                    Dim oCalcRaster As New CalcRaster
                    ' NuoveCoordinateProposte receives the new point, all pairs so far and the
                    ' step-7 value. When it returns True, the prompt also shows the point's
                    ' formatted coordinates.
                    If oCalcRaster.NuoveCoordinateProposte(pto.x, pto.y, CoordRelX, CoordRelY, CoordAssX, CoordAssY, NumVC, CmdExternalData.LocalVarSingle(0)) = True Then
                        LblIstruz.Text = MsgLoaderImp.GetMsg(1736) & " " & NumVC.ToString.Trim & " / " & MsgLoaderImp.GetMsg(1737) & " / [" & AppSharedCS.NumFormat.MyOutFormat(pto.x, var_global.dec_coord, 0) & "," & AppSharedCS.NumFormat.MyOutFormat(pto.y, var_global.dec_coord, 0) & "]"
                    Else
                        LblIstruz.Text = MsgLoaderImp.GetMsg(1736) & " " & NumVC.ToString.Trim & " / " & MsgLoaderImp.GetMsg(1737)
                    End If
                    ' The default input, message 1738, lets step 4 fetch the target from the point
                    ' archive by the label stored in VettPuntiCont.
                    CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(1738)
                End If
            Case 4
                If StriCmd = MsgLoaderImp.GetMsg(1738) Then
                    Dim p1 As New co3d
                    ' If the archive lookup fails, the method returns and stays in step 4, so the
                    ' user can type the target instead.
                    If CoordinateDaArchivioPunti(VettPuntiCont(NumVC), p1, ArchPunti.ArchPuntiNew.enAPMode.ArchModeCAD2D) = False Then Exit Sub
                    CoordAssX(NumVC) = p1.x
                    CoordAssY(NumVC) = p1.y
                    CoordAssZ(NumVC) = p1.z
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1062) & " " & (NumVC + 1).ToString.Trim & " " & MsgLoaderImp.GetMsg(1065)
                    CmdIS.VarCmdS = 3
                    CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(825)
                ElseIf (StriCmd = MsgLoaderImp.GetMsg(1064)) Then
                    NumVC = NumVC - 1
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1062) & " " & (NumVC + 1).ToString.Trim & " " & MsgLoaderImp.GetMsg(1065)
                    CmdIS.VarCmdS = 3
                    CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(825)
                Else
                    ' A typed target fills the slot at NumVC, which completes the pair added in
                    ' step 3.
                    Dim P0 As New co3d
                    Dim nps As Short
                    If EstraiCoordinate(StriCmd, P0, nps) = False Then Exit Sub
                    CoordAssX(NumVC) = P0.x
                    CoordAssY(NumVC) = P0.y
                    CoordAssZ(NumVC) = P0.z
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1062) & " " & (NumVC + 1).ToString.Trim & " " & MsgLoaderImp.GetMsg(1065)
                    CmdIS.VarCmdS = 3
                    CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(825)
                End If
            Case 5
                ' The index of the point being edited was saved in LocalVarInteger(1) from the
                ' dialog's idPto. An input equal to message 1064 leaves the source point unchanged
                ' but still goes back to step 3.
                Dim P0 As New co3d
                Dim nps As Short
                If EstraiCoordinate(StriCmd, P0, nps) = False Then Exit Sub
                If StriCmd <> MsgLoaderImp.GetMsg(1064) Then
                    CoordRelX(CmdExternalData.LocalVarInteger(1)) = P0.x
                    CoordRelY(CmdExternalData.LocalVarInteger(1)) = P0.y
                    CoordRelZ(CmdExternalData.LocalVarInteger(1)) = P0.z
                End If
                LblIstruz.Text = MsgLoaderImp.GetMsg(1062) & " " & (NumVC + 1).ToString.Trim & " " & MsgLoaderImp.GetMsg(1065)
                CmdIS.VarCmdS = 3
                CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(825)
            Case 6
                ' This step mirrors step 5 for the target point, except that an unparsable input
                ' leaves VarCmdS at 6 and nothing changes.
                Dim P0 As New co3d
                Dim nps As Short
                If EstraiCoordinate(StriCmd, P0, nps) = True Then
                    If StriCmd <> MsgLoaderImp.GetMsg(1064) Then
                        CoordAssX(CmdExternalData.LocalVarInteger(1)) = P0.x
                        CoordAssY(CmdExternalData.LocalVarInteger(1)) = P0.y
                        CoordAssZ(CmdExternalData.LocalVarInteger(1)) = P0.z
                    End If
                    LblIstruz.Text = MsgLoaderImp.GetMsg(1062) & " " & (NumVC + 1).ToString.Trim & " " & MsgLoaderImp.GetMsg(1065)
                    CmdIS.VarCmdS = 3
                    CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(825)
                End If
        End Select
    End Sub

#End Region

#End Region

End Class

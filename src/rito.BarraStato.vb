' Event handlers for the form's status and command bar. Typing in the command line can forward the
' text to the 2D window, or paint it as a floating label near the cursor on the active CAD view.
' That label is drawn over a copy of the window's saved temp buffer. Clicks on status labels and
' context-menu items toggle drawing aids, send commands through InviaComando, or change the Sel
' flag of document entities, which RigeneraGrafica(False) then redraws. A final helper copies the
' DM* dimension settings into fixed vertex slots and strings of a Disegno entity.
Imports CubeDoc
Imports PRs = CubeOfficeAppCore.PRs
Imports System.Math
Imports CubeOfficeAppCore

Partial Public Class rito
    Inherits RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef
    'variabili barra dei messaggi

    Private Sub RigaComando_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RigaComando.TextChanged
        Dim modo As Integer
        modo = getActiveWindow()
        ' The text goes to the 2D window's dynamic-text routine only while the current command
        ' matches message 492 and its step VarCmdS is 4; the label drawing below is a separate
        ' check.
        If CmdIS.VarCmdP = MsgLoaderImp.GetMsg(492) And CmdIS.VarCmdS = 4 Then mCAD2DWindow.TextDinToGrafica(RigaComando.Text)

        Dim MyBitmap As Bitmap

        ' The label is painted only for InfoCursore values 2, 4, 5 and 7; any other value leaves
        ' the view untouched.
        If InfoCursore = 2 Or InfoCursore = 4 Or InfoCursore = 5 Or InfoCursore = 7 Then
            Dim MyFont As New Font("Arial", DimFontTB, FontStyle.Regular)
            Dim MyBrush As New SolidBrush(Color.FromArgb(192, 0, 0, 255))
            Dim MyPen As New Pen(Brushes.Gray)
            Dim MyGraphicsTempTD As System.Drawing.Graphics
            Dim Xsize As SizeF
            Dim point1 As Point
            MyPen.Width = 1
            ' The off-screen bitmap takes the size of the active picture box; any mode other than
            ' plan or 3D falls back to the 2D plan picture.
            Select Case modo
                Case AppWindowIDs.ActiveWindowEnum.CADpiano
                    Using gSize As Graphics = mCAD2DWindow.PicCADPianta.CreateGraphics()
                        MyBitmap = New Bitmap(mCAD2DWindow.PicCADPianta.Size.Width, mCAD2DWindow.PicCADPianta.Size.Height, gSize)
                    End Using
                Case AppWindowIDs.ActiveWindowEnum.CAD3D
                    Using gSize As Graphics = mCAD3DWindow.PicCAD3D.CreateGraphics()
                        MyBitmap = New Bitmap(mCAD3DWindow.PicCAD3D.Size.Width, mCAD3DWindow.PicCAD3D.Size.Height, gSize)
                    End Using
                Case Else
                    Using gSize As Graphics = mCAD2DWindow.PicCADPianta.CreateGraphics()
                        MyBitmap = New Bitmap(mCAD2DWindow.PicCADPianta.Size.Width, mCAD2DWindow.PicCADPianta.Size.Height, gSize)
                    End Using
            End Select
            MyGraphicsTempTD = Graphics.FromImage(MyBitmap)
            ' The temp buffer of the 3D window in the 3D view, else that of the 2D window, is copied
            ' in first, so each keystroke redraws the label over the saved frame instead of on top
            ' of the previous label.
            MyGraphicsTempTD.DrawImage(If(modo = AppWindowIDs.ActiveWindowEnum.CAD3D, mCAD3DWindow.GBuffers.BufferBitmapTemp, mCAD2DWindow.GBuffers.BufferBitmapTemp), 0, 0)
            ' point1 is set only for the plan and 3D views; in any other mode it keeps its default
            ' of (0,0) before the offset below.
            Select Case modo
                Case AppWindowIDs.ActiveWindowEnum.CADpiano
                    point1 = mCAD2DWindow.PicCADPianta.PointToClient(Cursor.Position)
                Case AppWindowIDs.ActiveWindowEnum.CAD3D
                    point1 = mCAD3DWindow.PicCAD3D.PointToClient(Cursor.Position)
            End Select
            ' On the desktop the label sits 10 px right of the cursor and 26 px above it: a cursor
            ' at (100,200) gives (110,174). In tablet mode it has a fixed spot: with DimFontTB 10
            ' and FD_IntGPS 1 that is (13,45).
            If var_global.TabletMode = False Then
                point1.X = point1.X + 10
                point1.Y = point1.Y - 26
            Else
                point1.X = 13
                point1.Y = CInt((25 + DimFontTB * 2) * FD_IntGPS)
            End If
            Xsize = MyGraphicsTempTD.MeasureString(RigaComando.Text, MyFont)
            ' The box starts 3 px left of and 2 px above the text and is 4 px wider and 3 px
            ' taller than the measured string. Text at (110,174) measuring 50×14 gets a box at
            ' (107,172) of 54×17, filled in blue at alpha 192 and outlined in gray.
            MyGraphicsTempTD.FillRectangle(MyBrush, CSng(point1.X - 3), CSng(point1.Y - 2), Xsize.Width + 4, Xsize.Height + 3)
            MyGraphicsTempTD.DrawRectangle(MyPen, CSng(point1.X - 3), CSng(point1.Y - 2), Xsize.Width + 4, Xsize.Height + 3)
            MyGraphicsTempTD.DrawString(RigaComando.Text, MyFont, Brushes.White, point1)

            ' The finished bitmap is copied to the screen only in the plan and 3D views. In the
            ' fallback mode it is built and then disposed without being shown.
            Select Case modo
                Case AppWindowIDs.ActiveWindowEnum.CADpiano
                    If MyBitmap IsNot Nothing Then
                        Using gView As Graphics = mCAD2DWindow.PicCADPianta.CreateGraphics()
                            gView.DrawImage(MyBitmap, 0, 0)
                        End Using
                    End If
                Case AppWindowIDs.ActiveWindowEnum.CAD3D
                    If MyBitmap IsNot Nothing Then
                        Using gView As Graphics = mCAD3DWindow.PicCAD3D.CreateGraphics()
                            gView.DrawImage(MyBitmap, 0, 0)
                        End Using
                    End If
            End Select
            MyFont.Dispose()
            MyBrush.Dispose()
            MyPen.Dispose()
            MyBitmap.Dispose()
            MyGraphicsTempTD.Dispose()
        End If
    End Sub

    Private Sub obsolete_TextDinToGrafica()

    End Sub

    ''' <summary>
    ''' Each new instruction text hides the old option buttons, clears the command log line and
    ''' builds buttons from the new text. Only tablet mode also forces a full screen refresh.
    ''' </summary>
    Private Sub LblIstruz_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblIstruz.TextChanged
        'reset messaggi
        NascondiPulsantiOpzione()
        UpdateLogComandi("")
        CreaPulsantiOpzione(LblIstruz.Text)
        If var_global.TabletMode Then
            RitoRefreshScreen()
        End If
    End Sub

    ''' <summary>
    ''' The status labels for ortho, polar, osnap, display thickness and parameter options each call
    ''' their own toggle or options routine; nothing is passed from the click.
    ''' </summary>
    Private Sub LblOrto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblOrto.Click
        OrtoOnOff()
    End Sub

    Private Sub LblPolar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblPolar.Click
        PolarOnOff()
    End Sub

    Private Sub LblOsnap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblOsnap.Click
        OsnapOnOff()
    End Sub

    Private Sub lblSpessVideo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSpessVideo.Click
        SpessVideoOnOff()
    End Sub

    Private Sub lblOpParam_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOpParam.Click
        ParametraturaOptions()
    End Sub

    ''' <summary>
    ''' Keys previewed on the status bar go to EventiTastieraPianta, so they get the same keyboard
    ''' handling as the plan view.
    ''' </summary>
    Private Sub BarraStato_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles BarraStato.PreviewKeyDown
        EventiTastieraPianta(e)
    End Sub

    ''' <summary>
    ''' Sends the command text of message 1518, passing True as InviaComando's second argument.
    ''' </summary>
    Private Sub LblElev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblElev.Click
        InviaComando(MsgLoaderImp.GetMsg(1518), True)
    End Sub

    ''' <summary>
    ''' The default option text is written into the command line first and then sent with False.
    ''' </summary>
    Private Sub ConfermaSelezioneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfermaSelezioneToolStripMenuItem.Click
        RigaComando.Text = CmdIS.VarCmdOpDef
        InviaComando(CmdIS.VarCmdOpDef, False)
    End Sub

    ''' <summary>
    ''' Flips Sel on every eligible item. In the plan and 3D views these are drawing entities that
    ''' are not Cancellazione and named topo points; in the 2D view they are profile-section
    ''' entities with TipoProg above zero. Items on hidden or locked layers are left as they are.
    ''' </summary>
    Private Sub AnnullaSelezioneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnnullaSelezioneToolStripMenuItem.Click
        Dim modo As Integer
        modo = getActiveWindow()
        Dim adoc As CubeDocument
        adoc = var_global.getActiveDocument()
        Dim Layers As CubeLayers
        Layers = adoc.GetLayers()

        Dim puntiTopo As CubePuntiTopo
        puntiTopo = adoc.GetPuntiTopo()

        Dim EntdisPianta As CubeEntDisPianta
        EntdisPianta = adoc.GetEntDisPianta()

        Dim EntProgSez As CubeEntProgSez
        EntProgSez = adoc.GetEntProgSez()

        Dim numEle, i As Integer
        Dim Dis As CubeDoc.Types.Disegno
        Dim PuntoT As CubePuntoTopo
        Dim PTLyr, DisLyr As CubeDoc.Types.Layer
        Dim ProgS As CubePoliProgSez

        If modo = AppWindowIDs.ActiveWindowEnum.CADpiano Or modo = AppWindowIDs.ActiveWindowEnum.CAD3D Then
            ' Drawing entities and topo points are read with indexes 1 to GetCount. An empty
            ' collection skips its loop.
            numEle = EntdisPianta.GetCount()
            For i = 1 To numEle
                Dis = EntdisPianta.EntDisPiantaByIndex(i)
                DisLyr = Layers.LayerByIndex(Dis.Layer)
                If DisLyr.Visibile And Not DisLyr.Bloccato And Dis.EntityType <> CubeDoc.Types.EntityTypeEnum.Cancellazione Then
                    If Dis.Sel = True Then
                        Dis.Sel = False
                    Else
                        Dis.Sel = True
                    End If
                End If
            Next

            numEle = puntiTopo.GetCount()
            For i = 1 To numEle
                PuntoT = puntiTopo.PointByIndex(i)
                PTLyr = Layers.LayerByIndex(PuntoT.Layer)
                If PTLyr.Visibile And Not PTLyr.Bloccato And PuntoT.Nome <> "" Then
                    If PuntoT.Sel = True Then
                        PuntoT.Sel = False
                    Else
                        PuntoT.Sel = True
                    End If
                End If
            Next
        ElseIf modo = AppWindowIDs.ActiveWindowEnum.CAD2D Then
            ' The profile-section collection is read from index 0 to GetCount - 1, unlike the two
            ' collections above.
            numEle = EntProgSez.GetCount() - 1
            For i = 0 To numEle
                ProgS = EntProgSez.ProgSezByIndex(i)
                DisLyr = Layers.LayerByIndex(ProgS.Layer)
                If DisLyr.Visibile And Not DisLyr.Bloccato And ProgS.TipoProg > 0 Then
                    If ProgS.Sel = True Then
                        ProgS.Sel = False
                    Else
                        ProgS.Sel = True
                    End If
                End If
            Next
        End If
        ' Only the Sel flags change above, so the views are regenerated to show the new selection.
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' Uses the same layer and type filters as the flip handler above but only sets Sel to True.
    ''' Items already selected on hidden or locked layers stay selected.
    ''' </summary>
    Private Sub SelezionaTuttoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelezionaTuttoToolStripMenuItem.Click
        Dim modo As Integer
        modo = getActiveWindow()
        Dim adoc As CubeDocument
        adoc = var_global.getActiveDocument()
        Dim Layers As CubeLayers
        Layers = adoc.GetLayers()

        Dim puntiTopo As CubePuntiTopo
        puntiTopo = adoc.GetPuntiTopo()

        Dim EntdisPianta As CubeEntDisPianta
        EntdisPianta = adoc.GetEntDisPianta()

        Dim EntProgSez As CubeEntProgSez
        EntProgSez = adoc.GetEntProgSez()

        Dim numEle, i As Integer
        Dim Dis As CubeDoc.Types.Disegno
        Dim PuntoT As CubePuntoTopo
        Dim PTLyr, DisLyr As CubeDoc.Types.Layer
        Dim ProgS As CubePoliProgSez

        If modo = AppWindowIDs.ActiveWindowEnum.CADpiano Or modo = AppWindowIDs.ActiveWindowEnum.CAD3D Then
            numEle = EntdisPianta.GetCount()
            For i = 1 To numEle
                Dis = EntdisPianta.EntDisPiantaByIndex(i)
                DisLyr = Layers.LayerByIndex(Dis.Layer)
                If DisLyr.Visibile And Not DisLyr.Bloccato And Dis.EntityType <> CubeDoc.Types.EntityTypeEnum.Cancellazione Then
                    Dis.Sel = True
                End If
            Next

            numEle = puntiTopo.GetCount()
            For i = 1 To numEle
                PuntoT = puntiTopo.PointByIndex(i)
                PTLyr = Layers.LayerByIndex(PuntoT.Layer)
                If PTLyr.Visibile And Not PTLyr.Bloccato And PuntoT.Nome <> "" Then
                    PuntoT.Sel = True
                End If
            Next
        ElseIf modo = AppWindowIDs.ActiveWindowEnum.CAD2D Then
            numEle = EntProgSez.GetCount() - 1
            For i = 0 To numEle
                ProgS = EntProgSez.ProgSezByIndex(i)
                DisLyr = Layers.LayerByIndex(ProgS.Layer)
                If DisLyr.Visibile And Not DisLyr.Bloccato And ProgS.TipoProg > 0 Then
                    ProgS.Sel = True
                End If
            Next
        End If
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' Calls ResetSelezione and nothing else.
    ''' </summary>
    Private Sub InvertiSelezioneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InvertiSelezioneToolStripMenuItem.Click
        ResetSelezione()
    End Sub

    ''' <summary>
    ''' Selection by properties runs only in the plan or 3D view. The 2D view shows the message 1669
    ''' warning, and other modes do nothing.
    ''' </summary>
    Private Sub SelezioneRapidaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelezioneRapidaToolStripMenuItem.Click
        Dim modo As Integer
        modo = getActiveWindow()
        If modo = AppWindowIDs.ActiveWindowEnum.CADpiano Or modo = AppWindowIDs.ActiveWindowEnum.CAD3D Then
            SelezioneConProprieta()
        ElseIf modo = AppWindowIDs.ActiveWindowEnum.CAD2D Then
            MessageBox.Show(MsgLoaderImp.GetMsg(1669), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub

    ''' <summary>
    ''' Checks SelezioneAttiva with 2, then 1, then 4, and sends the command for the first match.
    ''' With none active it sends message 1119, the same command as case 1.
    ''' </summary>
    Private Sub ProprietaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProprietaToolStripMenuItem.Click
        If SelezioneAttiva(2) Then
            InviaComando(MsgLoaderImp.GetMsg(1248), True)
        ElseIf SelezioneAttiva(1) Then
            InviaComando(MsgLoaderImp.GetMsg(1119), True)
        ElseIf SelezioneAttiva(4) Then
            InviaComando(MsgLoaderImp.GetMsg(1043), True)
        Else
            InviaComando(MsgLoaderImp.GetMsg(1119), True)
        End If
    End Sub

    ''' <summary>
    ''' Dimension settings are stored in fixed vertex slots. Vertex 0 holds offset 1 and 2 in X and
    ''' Y and the symbol in Z. Vertex 10 holds the text height divided by 1000 in X (2500 becomes
    ''' 2.5) and the precision in Y. Vertex 11 holds the position in Y and the suppression value in
    ''' Z.
    ''' </summary>
    Private Sub MemorizzaVariabiliQuotatura(ByRef EntCAD As Types.Disegno)
        EntCAD.SetVertexX(0, DMOffSet1)
        EntCAD.SetVertexY(0, DMOffSet2)
        EntCAD.SetVertexZ(0, DMSimb)
        EntCAD.SetVertexZ(11, DMSopprimi)
        EntCAD.StriNomi = DMFont
        EntCAD.TipoLin = DMTipoSimb
        EntCAD.SetVertexX(10, DMHText / 1000)
        EntCAD.SetVertexY(10, DMPrec)
        ' Prefix and suffix share one string joined by "·": a prefix "L=" and a suffix "m" are
        ' stored as "L=·m".
        EntCAD.Stri = DMPrefix & "·" & DMSuffix
        EntCAD.SetVertexY(11, DMPosQt)
    End Sub

End Class

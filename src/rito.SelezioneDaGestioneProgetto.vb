' Reacts to clicks in the project tree of the main form. A selection click marks and highlights a
' topographic point or contour, or runs the pending command on a DEM. A zoom click reframes the 2D
' or 3D view around a point. Both handlers decode the clicked node's Name, which is a prefix
' followed by ";"-separated fields, and pick the action from the prefix and from the count that
' estrai returns. The pending command text in CmdIS.VarCmdP decides what a DEM click does, and
' each handled branch ends with a redraw so the views match the changed document. The file also
' previews a map extract whose path is kept in a text file in the temp folder, and paints the
' header band of the tools tab.
Imports AppSharedCS.StringUtils
Imports AppSharedCS.GenericUtils
Imports System.IO
Imports CubeOfficeAppCore.AppReferences
Imports CubeOfficeAppCore.CmdInputState
Imports CubeOfficeAppCore.CmdInput
Imports CubeOffice.CmdExternalData
Imports ActivationCube
Imports CubeNativeUtilsInterop
Imports CubeOfficeAppCore.MsgLoaderImp
Imports CubeOfficeAppCore.ScriptClass
Imports CubeOfficeAppCore.var_global
Imports CubeOfficeAppCore.UtildxfImp
Imports CubeOfficeAppCore.InOutData
Imports CubeOfficeAppCore.ModGrid
Imports CubeOfficeAppCore.R2S
Imports CubeOfficeAppCore.BitmappaTopologicaImp
Imports CubeOfficeAppCore.Pegs
Imports CubeOfficeAppCore.RasterImp
Imports CubeOfficeAppCore.DatiRilevatiImp
Imports CubeOfficeAppCore.R3S
Imports CubeOfficeAppCore.PuntoTopoGrf
Imports CubeOfficeAppCore.ContornoGrf
Imports CubeOfficeAppCore.InOutImpExp
Imports CubeOfficeAppCore.InOut3DImp
Imports CubeOfficeAppCore.DEMSaver
Imports ArchPunti.ParametriPunti
Imports CaratteristichePuntiGPS.OpzSuriImp
Imports ThEditor.dlgEditTH
Imports AppShared.Registrazioni
Imports CubeOfficeAppCore.AppCache
Imports CubeOfficeAppCore.AppWindowIDs
Imports CubeOfficeAppCore.ComplexTypes
Imports CubeOfficeAppCore.pONTECateneImp
Imports CubeOfficeAppCore.OpzioniCatImp
Imports CubeOfficeAppCore.ImpCatasto
Imports CubeOfficeAppCore.frm_OpCalc
Imports CubeOfficeAppCore.CfgDefaults
Imports CubeOfficeAppCore.InOut3DDxfExp
Imports CubeOfficeAppCore.InOutMap
Imports CubeOfficeAppCore.InOutShape
Imports CubeOfficeAppCore.InOutBeo
Imports CubeOfficeAppCore.MeasureImp
Imports CubeOfficeAppCore.CfgGeneraleExp
Imports CubeOfficeAppCore.CfgGeneraleImp
Imports CubeOfficeAppCore.Elaborazioni
Imports CubeOfficeAppCore.UtildxfExp
Imports CubeOfficeAppCore.ImpRsbImp
Imports CubeOfficeAppCore.CalibrazioneGPS
Imports CubeOfficeAppCore.DatiStrAppImp
Imports CubeOfficeAppCore.DatiPath
Imports CubeOfficeAppCore.ComputerInfoImp
Imports CubeOfficeAppCore.DatiGlobaliSandBox
Imports CubeOfficeAppCore.ToolsTopologia
Imports CubeOfficeAppCore.DatiLIBImp
Imports CubeOfficeAppCore.GestLayerGrafica.GestLayerGrafica
Imports CubeOfficeAppCore.IstruzioniImp
Imports CubeOfficeAppCore.GestRegStdCmd
Imports CubeOfficeAppCore.Autosave
Imports CubeOfficeAppCore.AppMapInterop
Imports CubeOfficeAppCore.AppTaskMgr
Imports System.Drawing.Printing
Imports CubeOfficeAppCore.CalcoloAreeDoppie
Imports CubeOfficeAppCore.SimbologiaImp
Imports CubeOfficeAppCore.GestioneQuota
Imports CubeOfficeAppCore.ToolPuntoTopo
Imports CubeOfficeAppCore.ToolsOggettiTopo
Imports CubeOfficeAppCore.GestioneDocumenti
Imports CubeOfficeAppCore.OpzioniDiCalcolo
Imports CubeOfficeAppCore.RefSysManager
Imports CubeOfficeAppCore.GestionePregeo10
Imports CubeOfficeAppCore.Riferimento
Imports CubeOfficeAppCore.Rito_ResettaComandi
Imports CubeOfficeAppCore.rito_selezionaOggetti
Imports CubeOfficeAppCore.UtilityLicenze
Imports CubeOfficeAppCore.Print3D
Imports CubeOfficeAppCore.ProfiloImp
Imports CubeOfficeAppCore.ToolPunto
Imports CubeOfficeAppCore.Spezzata

Imports CubeNativeUtilsInterop.AppCubeManager
Imports CubeOfficeAppCore

Imports CubeAMInterop

Imports System.Drawing.Drawing2D
Imports CubeOfficeAppCore.AppBusyIndicator

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

 
#Region "Variabili calcolatrice"


#End Region

    'dimensioni finestra 3D
    'finestre di progetto (TABs)

    ' finestre di progetto (frames)


    ''' <summary>
    ''' Gestisce gli eventi MouseClick sullo TreeProject
    ''' </summary>
    ''' <param name="e"></param>
    Private Sub SelezioneDaGestioneProgetto(ByRef e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
        ' All collections are fetched from the active document before any prefix test, so every
        ' branch below works on the same document; these lookups run on every click, even one
        ' whose node matches no branch.
        Dim bb As CubeDoc.CubeBaseDocument = var_global.getActiveDocument()
        Dim Layers As CubeDoc.CubeLayers = bb.GetLayers()
        Dim puntitopo As CubeDoc.CubePuntiTopo = bb.GetPuntiTopo()
        Dim contorni As CubeDoc.CubeContorni = bb.GetContorni()
        Dim Dems As CubeDoc.CubeDEMs = bb.GetDEMs()


        ' Sets the image shown for the selected tree node to index 0 before the click is handled.
        TreeProject.SelectedImageIndex = 0
        ' Point nodes: when estrai reports 2, the point index is read from StrEstr(1). The
        ' prefixes tested in this method do not overlap, so at most one branch applies; if the
        ' point's layer is hidden the click falls through, nothing else matches, and nothing is
        ' selected or redrawn.
        If e.Node.Name.StartsWith("pts") Then
            Dim Trovato As Integer = estrai(";", e.Node.Name)
            If Trovato = 2 Then
                ' Convert.ToInt32 raises FormatException if the field is not integer text; the DEM
                ' branch further down uses Val instead, which yields 0 for non-numeric text.
                Dim pt As Integer = Convert.ToInt32(StrEstr(1))
                ' The index goes straight to PointByIndex, so it must be a valid position in the
                ' point collection.
                Dim currp As CubeDoc.CubePuntoTopo = puntitopo.PointByIndex(pt)
                ' Only objects on a visible layer can be selected, so a click never marks
                ' something the user cannot see in the drawing.
                If Layers.LayerByIndex(currp.Layer).Visibile Then
                    currp.Sel = True
                    ' Sel is set before the highlight call so the point's own flag and the
                    ' on-screen emphasis agree.
                    EvidenziaPuntoTopo(pt)
                    ' The notable-point markers are drawn into the plan buffer only when no
                    ' command is pending; while a command is running, the point is just selected
                    ' and highlighted.
                    If CmdIS.VarCmdP = "" Then
                        mCAD2DWindow.PuntiNotevoliPuntoTopo(pt, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                    End If
                    ' The window bitmap is refreshed after the flag and highlight are set so it
                    ' shows them; the early return then stops any later prefix test from running.
                    UpgradeWindowsBitmap()
                    Exit Sub
                End If
            End If
        End If
        ' Contour nodes: with 2 fields the contour whose index is in StrEstr(1) is selected. With
        ' 3 fields the node stands for a vertex, and the index in StrEstr(2) selects that
        ' topographic point instead of the contour.
        If e.Node.Name.StartsWith("cpprc") Then
            Dim Trovato As Integer = estrai(";", e.Node.Name)
            If Trovato = 2 Then
                Dim ct As Integer = Convert.ToInt32(StrEstr(1))
                ' Contour and layer lookups use the same visibility rule as points: a hidden layer
                ' means the click does nothing.
                Dim curr As CubeDoc.Contorno = contorni.ContornoByIndex(ct)
                If Layers.LayerByIndex(curr.layer).Visibile Then
                    curr.Sel = True
                    EvidenziaContorno(ct)
                    UpgradeWindowsBitmap()
                    Exit Sub
                End If
            ElseIf Trovato = 3 Then
                ' Vertex case, handled exactly like a point node, including the markers drawn only
                ' when no command is pending.
                Dim pt As Integer = Convert.ToInt32(StrEstr(2))
                Dim currp As CubeDoc.CubePuntoTopo = puntitopo.PointByIndex(pt)
                If Layers.LayerByIndex(currp.Layer).Visibile Then
                    currp.Sel = True
                    EvidenziaPuntoTopo(pt)
                    If CmdIS.VarCmdP = "" Then
                        mCAD2DWindow.PuntiNotevoliPuntoTopo(pt, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                    End If
                    UpgradeWindowsBitmap()
                    Exit Sub
                End If
            End If
        End If
        'controlla   pedologia 
        If e.Node.Name.StartsWith("cpedp") Or e.Node.Name.StartsWith("cpedf") _
        Or e.Node.Name.StartsWith("cpedi") Or e.Node.Name.StartsWith("cpeda") _
        Or e.Node.Name.StartsWith("cpeds") Or e.Node.Name.StartsWith("cpedl") Then
            ' The six prefixes tested above share the contour-or-vertex handling field for field:
            ' 2 fields select a contour, 3 fields select the point named in the third field.
            Dim Trovato As Integer = estrai(";", e.Node.Name)
            If Trovato = 2 Then
                ' Index of the contour in the document's contour collection.
                Dim ct As Integer = Convert.ToInt32(StrEstr(1))
                Dim curr As CubeDoc.Contorno = contorni.ContornoByIndex(ct)
                If Layers.LayerByIndex(curr.layer).Visibile Then
                    curr.Sel = True
                    EvidenziaContorno(ct)
                    UpgradeWindowsBitmap()
                    Exit Sub
                End If
            ElseIf Trovato = 3 Then
                ' Vertex point index, taken from the third field as in the other contour branches.
                Dim pt As Integer = Convert.ToInt32(StrEstr(2))
                Dim currp As CubeDoc.CubePuntoTopo = puntitopo.PointByIndex(pt)
                If Layers.LayerByIndex(currp.Layer).Visibile Then
                    currp.Sel = True
                    EvidenziaPuntoTopo(pt)
                    If CmdIS.VarCmdP = "" Then
                        mCAD2DWindow.PuntiNotevoliPuntoTopo(pt, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                    End If
                    UpgradeWindowsBitmap()
                    Exit Sub
                End If
            End If
        End If
        'condizione topografia cpdtv = contorni 3D
        If e.Node.Name.StartsWith("cpdtv") Or e.Node.Name.StartsWith("cpdte") Then
            ' The existing note marks cpdtv as 3D contours, but selection treats these two
            ' prefixes exactly like the other contour nodes.
            Dim Trovato As Integer = estrai(";", e.Node.Name)
            If Trovato = 2 Then
                ' Contour index; a hidden layer again leaves the click without effect.
                Dim ct As Integer = Convert.ToInt32(StrEstr(1))
                Dim curr As CubeDoc.Contorno = contorni.ContornoByIndex(ct)
                If Layers.LayerByIndex(curr.layer).Visibile Then
                    curr.Sel = True
                    EvidenziaContorno(ct)
                    UpgradeWindowsBitmap()
                    Exit Sub
                End If
            ElseIf Trovato = 3 Then
                ' Vertex of a 3D contour: the topographic point is selected, not the contour.
                Dim pt As Integer = Convert.ToInt32(StrEstr(2))
                Dim currp As CubeDoc.CubePuntoTopo = puntitopo.PointByIndex(pt)
                If Layers.LayerByIndex(currp.Layer).Visibile Then
                    currp.Sel = True
                    EvidenziaPuntoTopo(pt)
                    If CmdIS.VarCmdP = "" Then
                        mCAD2DWindow.PuntiNotevoliPuntoTopo(pt, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                    End If
                    UpgradeWindowsBitmap()
                    Exit Sub
                End If
            End If
        End If

        ' These three nodes are matched by exact name and do not return early, but none of them
        ' can also start with "dem;", so the method simply ends after the action.
        If e.Node.Name = "dpreltec" Then
            InviaComando("pregeorel", True)
        End If

        ' Exact-match node that opens the owner-data view through VisionaDittaEDM.
        If e.Node.Name = "dpditta" Then
            VisionaDittaEDM()
        End If

        ' Exact-match node that previews the map extract linked to the project; see AnteprimaEMP
        ' below.
        If e.Node.Name = "dpemp" Then
            AnteprimaEMP()
        End If


        'controlla dem
        If e.Node.Name.StartsWith("dem;") Then
            ' DEM nodes carry the DEM's position after the "dem;" prefix.
            Dim Trovato As Integer = estrai(";", e.Node.Name)
            If Trovato = 2 Then
                ' Val never throws here: non-numeric text gives 0, so DEM 0 is used.
                Dim ctd As Integer = Val(StrEstr(1))
                Dim currd As CubeDoc.CubeDEM = Dems.DEMByIndex(ctd)

                ' A DEM whose height data is not in memory must be loaded before any command can
                ' act on it. The user is asked first, and answering No leaves the method without
                ' running the pending command.
                If Not currd.Caricato Then


                    If MessageBox.Show(MsgLoaderImp.GetMsg(2466),
                                       MsgLoaderImp.GetMsg(2467),
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
                        = DialogResult.Yes Then
                        ' If the stored .tde path still exists, the DEM is reloaded from it under
                        ' a wait cursor and a follow-up command is sent.
                        If File.Exists(currd.FileTDE) Then
                            Cursor.Current = Cursors.WaitCursor
                            CaricaDEM(currd, currd.FileTDE)
                            InviaComando(MsgLoaderImp.GetMsg(1088), True)
                            Cursor.Current = Cursors.Default
                        Else
                            ' If the stored file is gone, the user may browse for a replacement;
                            ' declining this prompt removes the DEM from the project instead.
                            If MessageBox.Show(MsgLoaderImp.GetMsg(2468),
                                               MsgLoaderImp.GetMsg(458),
                                               MessageBoxButtons.YesNo,
                                               MessageBoxIcon.Question) = DialogResult.Yes Then
                                ' The filter label combines a message text with the program name,
                                ' which GetSetting reads from the registry and which falls back to
                                ' AppStartup.NomeProdotto when no value is stored.
                                Dim OFD As New OpenFileDialog With {
                                    .FileName = "",
                                    .Filter =
                                        MsgLoaderImp.GetMsg(1864) & " " &
                                        GetSetting(AppStartup.ChiaveRegistroN, "generale", "nomeprg", AppStartup.NomeProdotto) & _
                                        " (tde)|*.tde"
                                }

                                If OFD.ShowDialog() = DialogResult.OK Then
                                    Dim NomeFileDem As String = OFD.FileName
                                    Cursor.Current = Cursors.WaitCursor
                                    CaricaDEM(currd, NomeFileDem)
                                    ' FileTDE is updated only after CaricaDEM has run on the
                                    ' chosen file, so the DEM now points to the file it was loaded
                                    ' from.
                                    currd.FileTDE = NomeFileDem
                                    Cursor.Current = Cursors.Default
                                End If
                                ' The dialog is disposed whether or not a file was chosen; a
                                ' cancel leaves Caricato unchanged, which the check below catches.
                                OFD.Dispose()


                            Else
                                ' Dropping the DEM takes three steps: it is flagged as not loaded,
                                ' marked deleted, and its height matrix is released. The user is
                                ' then told, and the project tree is refreshed.
                                currd.Caricato = False
                                currd.MarkAsDeleted()
                                currd.FreeHeightMatrix()
                                MessageBox.Show(MsgLoaderImp.GetMsg(2469),
                                                MsgLoaderImp.GetMsg(458),
                                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                                AggiornaAutoGestioneProgetto()
                            End If
                        End If

                        ' Caricato is read again after every path above. A cancelled file dialog,
                        ' a declined search or a load that left the flag False all stop here,
                        ' before the pending command runs on data that is not loaded.
                        If Not currd.Caricato Then
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                End If

                ' From here on the DEM is loaded, and the pending command text, compared against
                ' entries of the message table, picks the action. If no case matches, the click
                ' does nothing beyond the possible load.
                Select Case CmdIS.VarCmdP
                    Case MsgLoaderImp.GetMsg(1298)
                        Dim framOpCalc As New frm_OpCalc
                        ' Properties case: the options dialog is opened for this DEM index. Only
                        ' when it returns True are the layer, name and transparency copied back
                        ' and the form closed and disposed.
                        If CubeOfficeAppCore.OpzioniDiCalcolo.OpzioniDiCalcolo(framOpCalc, 11, _
                            MsgLoaderImp.GetMsg(2470) _
                            , MsgLoaderImp.GetMsg(2471), ctd, Nothing) Then
                            Cursor.Current = Cursors.WaitCursor
                            ' The layer is looked up by the name shown in the dialog; the two
                            ' False arguments are passed to LayerByName as given.
                            currd.Layer = LayerByName(framOpCalc.LblLayerDEM.Text, False, False)
                            ' Pipe and double-quote characters in the name become underscores; for
                            ' example a|b"c is stored as a_b_c.
                            currd.Nome = framOpCalc.TxtNomeDEM.Text.Replace("|", "_").Replace("""", "_")
                            ' Convert.ToInt16 needs integer text in the range -32768 to 32767,
                            ' otherwise it throws.
                            Dim curv As Int16 = Convert.ToInt16(framOpCalc.ListTraspDEM.Text)
                            currd.Trasp = curv
                            framOpCalc.Close()
                            framOpCalc.Dispose()

                            ' The tree is refreshed before the graphics are regenerated, so the
                            ' new name and layer show in both.
                            AggiornaAutoGestioneProgetto()
                            RigeneraGrafica(False)
                            Cursor.Current = Cursors.Default

                        End If

                    Case MsgLoaderImp.GetMsg(1302)
                        ' Save case: the DEM is written in binary .tde form to the chosen path,
                        ' and that path is recorded in FileTDE so a later reload finds it.
                        Dim SVF As New SaveFileDialog
                        SVF.FileName = ""
                        SVF.Filter = MsgLoaderImp.GetMsg(1864) & " " & _
                            GetSetting(AppStartup.ChiaveRegistroN, "generale", "nomeprg", AppStartup.NomeProdotto) & _
                            " (tde)|*.tde"
                        If SVF.ShowDialog() = DialogResult.OK Then
                            Dim NomeFileDem As String = SVF.FileName
                            Cursor.Current = Cursors.WaitCursor
                            SalvaDEMbin(currd, NomeFileDem)
                            currd.FileTDE = NomeFileDem
                            Cursor.Current = Cursors.Default
                        End If
                        SVF.Dispose()
                        ' The command is reset whether the user saved or cancelled, so the save is
                        ' a one-shot action.
                        ResettaComandi()
                    Case MsgLoaderImp.GetMsg(1304)
                        ' Two-step command: only at step 1 does this click pick the DEM, and
                        ' clicks at any other step are ignored.
                        If CmdIS.VarCmdS = 1 Then
                            ' The DEM index is kept in LocalVarInteger(0) for the next step of the
                            ' command to use.
                            LocalVarInteger(0) = ctd
                            MessageBox.Show(MsgLoaderImp.GetMsg(2472),
                                            MsgLoaderImp.GetMsg(2473), _
                                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Moving the step counter to 2 keeps a second DEM click from
                            ' overwriting the stored choice; the instruction label and VarCmdOpDef
                            ' are updated for the next step.
                            CmdIS.VarCmdS = 2
                            LblIstruz.Text = MsgLoaderImp.GetMsg(2812)
                            CmdIS.VarCmdOpDef = ""
                        End If
                    Case MsgLoaderImp.GetMsg(1300)
                        ' Delete case: the confirmation text includes the DEM name. On Yes the DEM
                        ' goes through the same unload, mark-deleted and free sequence as a
                        ' declined reload, followed by a redraw and a tree refresh.
                        If MessageBox.Show(MsgLoaderImp.GetMsg(2474) & " " & currd.Nome & "? " & _
                                            MsgLoaderImp.GetMsg(2275), _
                                           MsgLoaderImp.GetMsg(2475), _
                                           MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            currd.Caricato = False
                            currd.MarkAsDeleted()
                            currd.FreeHeightMatrix()
                            RigeneraGrafica(False)
                            AggiornaAutoGestioneProgetto()
                        End If
                End Select

                ' A DEM click always returns here, whichever case ran.
                Exit Sub
            End If
        End If

    End Sub

    Private Sub ZoomDaGestioneProgetto(ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)

        ' The active window decides how the zoom is computed.
        Dim FinAtt As AppWindowIDs.ActiveWindowEnum = getActiveWindow()

        ' Zooming is refused with a warning in the topology and DEM windows. Other windows
        ' proceed, but only the 2D and 3D project views have their extents changed.
        If (FinAtt = AppWindowIDs.ActiveWindowEnum.topologia) Or (FinAtt = AppWindowIDs.ActiveWindowEnum.DEM) Then
            MessageBox.Show(MsgLoaderImp.GetMsg(1994), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

        Else


            ' Only layers and points are needed, because zooming always targets a point.
            Dim bb As CubeDoc.CubeBaseDocument = var_global.getActiveDocument()
            Dim Layers As CubeDoc.CubeLayers = bb.GetLayers()
            Dim puntitopo As CubeDoc.CubePuntiTopo = bb.GetPuntiTopo()

            TreeProject.SelectedImageIndex = 0
            ' Point nodes: unlike selection, there is no layer visibility check, so a point on a
            ' hidden layer can still be framed.
            If e.Node.Name.StartsWith("pts") Then
                Dim Trovato As Integer = estrai(";", e.Node.Name)
                If Trovato = 2 Then
                    Dim pt As Integer = Convert.ToInt32(StrEstr(1))
                    ' In the 2D view the extents become a square centred on the point, with a
                    ' half-side of three symbol sizes plus one unit. For Pos.x = 100 and DimSimb =
                    ' 2, X runs from 100 - 6 - 1 = 93 to 107.
                    If FinAtt = AppWindowIDs.ActiveWindowEnum.PJ2D Then
                        With mCAD2DWindow.R2S2D
                            Dim currpj As CubeDoc.CubePuntoTopo = puntitopo.PointByIndex(pt)
                            .vwpMinX = currpj.Pos.x - currpj.DimSimb * 3 - 1.0#
                            .vwpMaxX = currpj.Pos.x + currpj.DimSimb * 3 + 1.0#
                            .vwpMinY = currpj.Pos.y - currpj.DimSimb * 3 - 1.0#
                            .vwpMaxY = currpj.Pos.y + currpj.DimSimb * 3 + 1.0#
                            .FattoreScalaPixel(.vwpFinX, .vwpFinY, True)
                        End With
                    ElseIf FinAtt = AppWindowIDs.ActiveWindowEnum.PJ3D Then
                        With mCAD3DWindow.R2S3D
                            ' Angles are in gradians, so multiplying by PI/200 converts them to
                            ' radians; for example, 100 gon becomes PI/2, with a sine of 1 and a
                            ' cosine of 0.
                            Dim senAngO As Double = Math.Sin(.AngOriz * Math.PI / 200.0#)
                            Dim cosAngO As Double = Math.Cos(.AngOriz * Math.PI / 200.0#)
                            Dim senAngV As Double = Math.Sin(.AngVert * Math.PI / 200.0#)
                            Dim cosAngV As Double = Math.Cos(.AngVert * Math.PI / 200.0#)
                            Dim currpj As CubeDoc.CubePuntoTopo = puntitopo.PointByIndex(pt)
                            ' The same offset of the point from OrigineVista3D is passed to
                            ' From3Dto2DX and From3Dto2DY. Each result is widened by one DimSimb
                            ' on each side, a smaller margin than the 2D case uses.
                            .MinX3D = frm_CAD3D.From3Dto2DX( _
                                                        .DistPtoVis, senAngO, senAngV, _
                                                        cosAngO, cosAngV, _
                                                        (currpj.Pos.x - .OrigineVista3D.x), _
                                                        (currpj.Pos.y - .OrigineVista3D.y), _
                                                        (currpj.Pos.z - .OrigineVista3D.z) _
                                                        ) - currpj.DimSimb
                            .MaxX3D = frm_CAD3D.From3Dto2DX( _
                                                        .DistPtoVis, senAngO, senAngV, _
                                                        cosAngO, cosAngV, _
                                                        (currpj.Pos.x - .OrigineVista3D.x), _
                                                        (currpj.Pos.y - .OrigineVista3D.y), _
                                                        (currpj.Pos.z - .OrigineVista3D.z) _
                                                        ) + currpj.DimSimb
                            .MinY3D = frm_CAD3D.From3Dto2DY( _
                                                        .DistPtoVis, senAngO, senAngV, _
                                                        cosAngO, cosAngV, _
                                                        (currpj.Pos.x - .OrigineVista3D.x), _
                                                        (currpj.Pos.y - .OrigineVista3D.y), _
                                                        (currpj.Pos.z - .OrigineVista3D.z) _
                                                        ) - currpj.DimSimb
                            .MaxY3D = frm_CAD3D.From3Dto2DY( _
                                                        .DistPtoVis, senAngO, senAngV, _
                                                        cosAngO, cosAngV, _
                                                        (currpj.Pos.x - .OrigineVista3D.x), _
                                                        (currpj.Pos.y - .OrigineVista3D.y), _
                                                        (currpj.Pos.z - .OrigineVista3D.z) _
                                                        ) + currpj.DimSimb
                            ' The 3D scale call uses the form's FinX3D and FinY3D, while the 2D
                            ' call uses fields of R2S2D.
                            .FattoreScalaPixel(Me.FinX3D, Me.FinY3D)
                        End With
                    End If
                    ' The graphics are regenerated even when the active window is neither project
                    ' view; in that case nothing else has changed.
                    RigeneraGrafica(False)
                    Exit Sub
                End If
            End If
            ' Contour nodes: a 2-field name only parses the contour index and returns without
            ' changing the view. A 3-field name frames the vertex point from StrEstr(2), exactly
            ' as for point nodes.
            If e.Node.Name.StartsWith("cpprc") Then
                Dim Trovato As Integer = estrai(";", e.Node.Name)
                If Trovato = 2 Then
                    Dim ct As Integer = Convert.ToInt32(StrEstr(1))
                    Exit Sub
                ElseIf Trovato = 3 Then
                    ' The vertex index comes from the third field.
                    Dim pt As Integer = Convert.ToInt32(StrEstr(2))
                    If FinAtt = AppWindowIDs.ActiveWindowEnum.PJ2D Then
                        With mCAD2DWindow.R2S2D
                            Dim currpj As CubeDoc.CubePuntoTopo = puntitopo.PointByIndex(pt)
                            .vwpMinX = currpj.Pos.x - currpj.DimSimb * 3 - 1.0#
                            .vwpMaxX = currpj.Pos.x + currpj.DimSimb * 3 + 1.0#
                            .vwpMinY = currpj.Pos.y - currpj.DimSimb * 3 - 1.0#
                            .vwpMaxY = currpj.Pos.y + currpj.DimSimb * 3 + 1.0#
                            .FattoreScalaPixel(.vwpFinX, .vwpFinY, True)
                        End With
                    ElseIf FinAtt = AppWindowIDs.ActiveWindowEnum.PJ3D Then
                        With mCAD3DWindow.R2S3D
                            Dim senAngO As Double = Math.Sin(.AngOriz * Math.PI / 200.0#)
                            Dim cosAngO As Double = Math.Cos(.AngOriz * Math.PI / 200.0#)
                            Dim senAngV As Double = Math.Sin(.AngVert * Math.PI / 200.0#)
                            Dim cosAngV As Double = Math.Cos(.AngVert * Math.PI / 200.0#)
                            Dim currpj As CubeDoc.CubePuntoTopo = puntitopo.PointByIndex(pt)
                            .MinX3D = frm_CAD3D.From3Dto2DX( _
                                                        .DistPtoVis, senAngO, senAngV, _
                                                        cosAngO, cosAngV, _
                                                        (currpj.Pos.x - .OrigineVista3D.x), _
                                                        (currpj.Pos.y - .OrigineVista3D.y), _
                                                        (currpj.Pos.z - .OrigineVista3D.z) _
                                                        ) - currpj.DimSimb
                            .MaxX3D = frm_CAD3D.From3Dto2DX( _
                                                        .DistPtoVis, senAngO, senAngV, _
                                                        cosAngO, cosAngV, _
                                                        (currpj.Pos.x - .OrigineVista3D.x), _
                                                        (currpj.Pos.y - .OrigineVista3D.y), _
                                                        (currpj.Pos.z - .OrigineVista3D.z) _
                                                        ) + currpj.DimSimb
                            .MinY3D = frm_CAD3D.From3Dto2DY( _
                                                        .DistPtoVis, senAngO, senAngV, _
                                                        cosAngO, cosAngV, _
                                                        (currpj.Pos.x - .OrigineVista3D.x), _
                                                        (currpj.Pos.y - .OrigineVista3D.y), _
                                                        (currpj.Pos.z - .OrigineVista3D.z) _
                                                        ) - currpj.DimSimb
                            .MaxY3D = frm_CAD3D.From3Dto2DY( _
                                                        .DistPtoVis, senAngO, senAngV, _
                                                        cosAngO, cosAngV, _
                                                        (currpj.Pos.x - .OrigineVista3D.x), _
                                                        (currpj.Pos.y - .OrigineVista3D.y), _
                                                        (currpj.Pos.z - .OrigineVista3D.z) _
                                                        ) + currpj.DimSimb
                            .FattoreScalaPixel(Me.FinX3D, Me.FinY3D)
                        End With
                    End If
                    RigeneraGrafica(False)
                    Exit Sub
                End If
            End If

            If e.Node.Name.StartsWith("cpedp") Or e.Node.Name.StartsWith("cpedf") _
            Or e.Node.Name.StartsWith("cpedi") Or e.Node.Name.StartsWith("cpeda") _
            Or e.Node.Name.StartsWith("cpeds") Or e.Node.Name.StartsWith("cpedl") Then
                ' The six soil prefixes use the same 2-field and 3-field rule as the contour nodes
                ' above.
                Dim Trovato As Integer = estrai(";", e.Node.Name)
                If Trovato = 2 Then
                    Dim ct As Integer = Convert.ToInt32(StrEstr(1))
                    Exit Sub
                ElseIf Trovato = 3 Then
                    ' The vertex point is framed with the same 2D and 3D margins as a point node.
                    Dim pt As Integer = Convert.ToInt32(StrEstr(2))
                    If FinAtt = AppWindowIDs.ActiveWindowEnum.PJ2D Then
                        With mCAD2DWindow.R2S2D
                            Dim currpj As CubeDoc.CubePuntoTopo = puntitopo.PointByIndex(pt)
                            .vwpMinX = currpj.Pos.x - currpj.DimSimb * 3 - 1.0#
                            .vwpMaxX = currpj.Pos.x + currpj.DimSimb * 3 + 1.0#
                            .vwpMinY = currpj.Pos.y - currpj.DimSimb * 3 - 1.0#
                            .vwpMaxY = currpj.Pos.y + currpj.DimSimb * 3 + 1.0#
                            .FattoreScalaPixel(.vwpFinX, .vwpFinY, True)
                        End With
                    ElseIf FinAtt = AppWindowIDs.ActiveWindowEnum.PJ3D Then
                        With mCAD3DWindow.R2S3D
                            Dim senAngO As Double = Math.Sin(.AngOriz * Math.PI / 200.0#)
                            Dim cosAngO As Double = Math.Cos(.AngOriz * Math.PI / 200.0#)
                            Dim senAngV As Double = Math.Sin(.AngVert * Math.PI / 200.0#)
                            Dim cosAngV As Double = Math.Cos(.AngVert * Math.PI / 200.0#)
                            Dim currpj As CubeDoc.CubePuntoTopo = puntitopo.PointByIndex(pt)
                            .MinX3D = frm_CAD3D.From3Dto2DX( _
                                                        .DistPtoVis, senAngO, senAngV, _
                                                        cosAngO, cosAngV, _
                                                        (currpj.Pos.x - .OrigineVista3D.x), _
                                                        (currpj.Pos.y - .OrigineVista3D.y), _
                                                        (currpj.Pos.z - .OrigineVista3D.z) _
                                                        ) - currpj.DimSimb
                            .MaxX3D = frm_CAD3D.From3Dto2DX( _
                                                        .DistPtoVis, senAngO, senAngV, _
                                                        cosAngO, cosAngV, _
                                                        (currpj.Pos.x - .OrigineVista3D.x), _
                                                        (currpj.Pos.y - .OrigineVista3D.y), _
                                                        (currpj.Pos.z - .OrigineVista3D.z) _
                                                        ) + currpj.DimSimb
                            .MinY3D = frm_CAD3D.From3Dto2DY( _
                                                        .DistPtoVis, senAngO, senAngV, _
                                                        cosAngO, cosAngV, _
                                                        (currpj.Pos.x - .OrigineVista3D.x), _
                                                        (currpj.Pos.y - .OrigineVista3D.y), _
                                                        (currpj.Pos.z - .OrigineVista3D.z) _
                                                        ) - currpj.DimSimb
                            .MaxY3D = frm_CAD3D.From3Dto2DY( _
                                                        .DistPtoVis, senAngO, senAngV, _
                                                        cosAngO, cosAngV, _
                                                        (currpj.Pos.x - .OrigineVista3D.x), _
                                                        (currpj.Pos.y - .OrigineVista3D.y), _
                                                        (currpj.Pos.z - .OrigineVista3D.z) _
                                                        ) + currpj.DimSimb
                            .FattoreScalaPixel(Me.FinX3D, Me.FinY3D)
                        End With
                    End If
                    RigeneraGrafica(False)
                    Exit Sub
                End If
            End If

            If e.Node.Name.StartsWith("cpdtv") Or e.Node.Name.StartsWith("cpdte") Then
                ' The two 3D contour prefixes follow the same rule: only vertex nodes change the
                ' view.
                Dim Trovato As Integer = estrai(";", e.Node.Name)
                If Trovato = 2 Then
                    Dim ct As Integer = Convert.ToInt32(StrEstr(1))
                    Exit Sub
                ElseIf Trovato = 3 Then
                    Dim pt As Integer = Convert.ToInt32(StrEstr(2))
                    If FinAtt = AppWindowIDs.ActiveWindowEnum.PJ2D Then
                        With mCAD2DWindow.R2S2D
                            Dim currpj As CubeDoc.CubePuntoTopo = puntitopo.PointByIndex(pt)
                            .vwpMinX = currpj.Pos.x - currpj.DimSimb * 3 - 1.0#
                            .vwpMaxX = currpj.Pos.x + currpj.DimSimb * 3 + 1.0#
                            .vwpMinY = currpj.Pos.y - currpj.DimSimb * 3 - 1.0#
                            .vwpMaxY = currpj.Pos.y + currpj.DimSimb * 3 + 1.0#
                            .FattoreScalaPixel(.vwpFinX, .vwpFinY, True)
                        End With
                    ElseIf FinAtt = AppWindowIDs.ActiveWindowEnum.PJ3D Then
                        With mCAD3DWindow.R2S3D
                            Dim senAngO As Double = Math.Sin(.AngOriz * Math.PI / 200.0#)
                            Dim cosAngO As Double = Math.Cos(.AngOriz * Math.PI / 200.0#)
                            Dim senAngV As Double = Math.Sin(.AngVert * Math.PI / 200.0#)
                            Dim cosAngV As Double = Math.Cos(.AngVert * Math.PI / 200.0#)
                            Dim currpj As CubeDoc.CubePuntoTopo = puntitopo.PointByIndex(pt)
                            .MinX3D = frm_CAD3D.From3Dto2DX( _
                                                        .DistPtoVis, senAngO, senAngV, _
                                                        cosAngO, cosAngV, _
                                                        (currpj.Pos.x - .OrigineVista3D.x), _
                                                        (currpj.Pos.y - .OrigineVista3D.y), _
                                                        (currpj.Pos.z - .OrigineVista3D.z) _
                                                        ) - currpj.DimSimb
                            .MaxX3D = frm_CAD3D.From3Dto2DX( _
                                                        .DistPtoVis, senAngO, senAngV, _
                                                        cosAngO, cosAngV, _
                                                        (currpj.Pos.x - .OrigineVista3D.x), _
                                                        (currpj.Pos.y - .OrigineVista3D.y), _
                                                        (currpj.Pos.z - .OrigineVista3D.z) _
                                                        ) + currpj.DimSimb
                            .MinY3D = frm_CAD3D.From3Dto2DY( _
                                                        .DistPtoVis, senAngO, senAngV, _
                                                        cosAngO, cosAngV, _
                                                        (currpj.Pos.x - .OrigineVista3D.x), _
                                                        (currpj.Pos.y - .OrigineVista3D.y), _
                                                        (currpj.Pos.z - .OrigineVista3D.z) _
                                                        ) - currpj.DimSimb
                            .MaxY3D = frm_CAD3D.From3Dto2DY( _
                                                        .DistPtoVis, senAngO, senAngV, _
                                                        cosAngO, cosAngV, _
                                                        (currpj.Pos.x - .OrigineVista3D.x), _
                                                        (currpj.Pos.y - .OrigineVista3D.y), _
                                                        (currpj.Pos.z - .OrigineVista3D.z) _
                                                        ) + currpj.DimSimb
                            .FattoreScalaPixel(Me.FinX3D, Me.FinY3D)
                        End With
                    End If
                    ' The graphics are regenerated once, after whichever view's extents were set.
                    RigeneraGrafica(False)
                    Exit Sub
                End If
            End If
        End If
    End Sub

    Private Sub tbTree_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbTree.DoubleClick

    End Sub
    Private Sub TabProgetto_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabProgetto.DoubleClick
        ' Double-clicking the project tab puts the tree control back inside the tab and makes it
        ' visible, whatever parent it had before.
        tbTree.Parent = Me.TabProgetto
        tbTree.Visible = True
    End Sub

    Private Sub TabProgetto_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TabProgetto.Paint

    End Sub

    Private Sub AnteprimaEMP()
        ' The map extract's path is the first line of fileemp.tdl in the temp folder; if that file
        ' is missing, the method does nothing.
        If File.Exists(mStrTempFolder & "fileemp.tdl") Then
            Using Strm As New StreamReader(mStrTempFolder & "fileemp.tdl", System.Text.Encoding.Default)
                ' ReadLine returns Nothing for an empty file, and File.Exists(Nothing) is False,
                ' so that case also leads to the search prompt.
                Dim NomeFileEMP As String = Strm.ReadLine()
                Strm.Close()


                If File.Exists(NomeFileEMP) Then
                    ' The preview form is shown modally and disposed as soon as it closes.
                    Dim FramEMP As New Pregeo1060.frmAnteEDM()
                    FramEMP.FileEMP = NomeFileEMP
                    FramEMP.ShowDialog()
                    FramEMP.Dispose()


                Else

                    ' If the linked file is missing, the user may browse for it. Declining leaves
                    ' the old path stored in fileemp.tdl.
                    If MessageBox.Show("L'estratto di mappa digitale EMP associato al libretto attivo" & vbCrLf & NomeFileEMP & vbCrLf & _
                                   "non è più presente nel disco sul percorso indicato. Ricercare il file manualmente?", _
                                   "Estratto EMP", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        'apri save as
                        Using SFD As New OpenFileDialog()
                            SFD.FileName = ""
                            SFD.Filter = "Estratto di mappa digitale (emp)|*.emp"
                            If SFD.ShowDialog() = DialogResult.OK Then
                                ' The chosen file is previewed first, and only then recorded as
                                ' the new link.
                                Dim frm As New Pregeo1060.frmAnteEDM
                                NomeFileEMP = SFD.FileName
                                frm.FileEMP = NomeFileEMP
                                frm.ShowDialog()
                                frm.Dispose()
                                ' False opens the file for overwriting, so fileemp.tdl keeps just
                                ' the new path on its first line, which is where it is read above.
                                Using StrmW As New System.IO.StreamWriter(mStrTempFolder & "fileemp.tdl", False, System.Text.Encoding.Default)
                                    StrmW.WriteLine(NomeFileEMP)
                                    StrmW.Close()
                                End Using
                                ' Clearing var_global.Salvato flags the project as changed now
                                ' that its linked extract path has been replaced.
                                var_global.Salvato = False
                            End If
                        End Using
                    End If
                End If
            End Using

        End If
    End Sub

    Private Sub TabStrumenti_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TabStrumenti.Paint
        'Quest’ultima barra, nelle mie applicazioni è una label, 
        'quindi puoi benissimo non immettere la barra in Progettazione, ma solo disegnarla e scrivervi sopra 
        'ed è questo il codice + o - semplificato

        Dim r1 As Rectangle
        ' The header is 16 pixels tall and drawn as two 8-pixel bands at the full tab width.
        r1.Height = 8
        r1.Width = Me.TabStrumenti.Width
        r1.X = 0
        r1.Y = 0

        Dim b As LinearGradientBrush
        ' At 90 degrees the gradient runs vertically; the top band shades from ControlDark down to
        ' ControlDarkDark.
        b = New LinearGradientBrush(r1, SystemColors.ControlDark, SystemColors.ControlDarkDark, CSng(90.0), False)
        e.Graphics.FillRectangle(b, r1)
        b.Dispose()

        r1.Height = 8
        r1.Width = Me.TabStrumenti.Width
        r1.X = 0
        r1.Y = 8

        ' The lower band reverses the colours, so the darkest line falls where the two bands meet.
        ' The first brush was disposed above before b is reassigned here.
        b = New LinearGradientBrush(r1, SystemColors.ControlDarkDark, SystemColors.ControlDark, CSng(90.0), False)
        e.Graphics.FillRectangle(b, r1)

        ' The border rectangle covers both bands, from Y = 0 to 16.
        r1.Height = 16
        r1.Width = Me.TabStrumenti.Width
        r1.X = 0
        r1.Y = 0

        Dim p As Pen = New Pen(SystemColors.ActiveBorder)
        p.Width = 1
        e.Graphics.DrawRectangle(p, r1)
        ' The caption from the message table is drawn 3 pixels from the left at the top of the
        ' header, and the font and brush are released by Using.
        Using f As New Font("Tahoma", 9.0!, FontStyle.Regular), sb As New SolidBrush(SystemColors.ControlLightLight)
            e.Graphics.DrawString( _
                MsgLoaderImp.GetMsg(588), f, _
                sb, 3.0!, 0)
        End Using

        ' The pen and the second gradient brush are released here, at the end of the paint.
        p.Dispose()
        b.Dispose()
    End Sub

End Class

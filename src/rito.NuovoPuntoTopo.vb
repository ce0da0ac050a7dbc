' Handles topographic points in the drawing. NuovoPuntoTopo takes a clicked or typed coordinate,
' saves every existing point's coordinates to the undo stream, then adds a named point styled from
' the new-point settings and widens the drawing bounds. NomePuntoValido normalizes a typed name,
' and ValoriDefaultPuntiTopo fills style defaults that the settings then override.
' SelezionaSingoloPuntoTopo either opens the table picker or turns a coordinate into screen space
' and searches the 2D or 3D view. CercaPuntiNotevoliPuntiTopo and EvidenziaPuntiNotevoliTopo test
' the same three grips of a point (position, label, rotation handle) in the same priority order.
Imports System.Math
Imports CubeCust = CubeCustomComponents
Imports CubeOfficeAppCore
Imports CubeDoc
Imports CubeDoc.Types
Imports CubePCLCoreInterop

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

#Region "TOPOGRAFIA"
    ''' <summary>
    ''' Runs only while the command state VarCmdS is 1 and the command string parses as a
    ''' coordinate; otherwise it does nothing. It ends by setting VarCmdS back to 1, so each later
    ''' click or typed coordinate adds another point.
    ''' </summary>
    Friend Sub NuovoPuntoTopo(ByVal StriCmd As String) 'multivista
        Dim i As Integer
        Dim NumNewPto As Integer
        Dim cTipoSnap As Short
        Dim CoordImp As Types.co3d
        Dim NomeNuovoPunto As String
        Dim NuovoPunto As CubeDoc.CubePuntoTopo
        Dim NomeProposto As PointStdName

        Dim ca = getActiveWindow()
        Dim cad = getActiveDocument()
        Dim cadl = cad.GetLayers()
        Dim cadp = cad.GetPuntiTopo()

        If CmdIS.VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, CoordImp, cTipoSnap, 0, "") Then
                CmdExternalData.P1Click = CoordImp
                ' A cross is drawn only when the coordinate was not snapped (snap type 0).
                If cTipoSnap = 0 Then mCAD2DWindow.DisegnaCrocetta(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                ' Only a warning: the point is still created even when the active layer is hidden.
                If Not cadl.GetActiveLayer.Visibile Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1896), CubeOfficeAppCore.MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

                NumNewPto = cadp.GetCount()

                ' Undo record layout is tag 30, active window id, point count, then each existing
                ' point's coordinate data, in that order. Points are indexed from 1 to GetCount.
                ReindirFileUndo()
                MemUndo.Write(Convert.ToInt16(CShort(30)))
                MemUndo.Write(CType(ca, Int16))
                MemUndo.Write(NumNewPto)
                For i = 1 To NumNewPto
                    cadp.PointByIndex(i).WriteCoordsOriginDataToUndoStream(MemUndo)
                Next
                MemUndo.Close()

                ' From here NumNewPto is the old count plus one. It is the index handed to the
                ' symbol assignment and the buffer update.
                NumNewPto += 1
                NomeNuovoPunto = CubeOfficeAppCore.var_globalGPS.LocalVarStringNewPoint(0)
                NuovoPunto = cadp.AddNewPointWithUniqueName(NomeNuovoPunto, False, -1L)
                ' Defaults go first so that any field not overwritten below, or a symbol lookup
                ' that fails, keeps a usable value.
                ValoriDefaultPuntiTopo(NuovoPunto)
                With NuovoPunto
                    .Tipo = PuntoTopoTypeEnum.PtoTypePlano
                    .AddFixedCoords(False, CmdExternalData.P1Click)
                    .Descrizione = CubeOfficeAppCore.var_globalGPS.LocalVarStringNewPoint(3)
                    InfoRipetitiva = .Descrizione
                    .Code = CubeOfficeAppCore.var_globalGPS.LocalVarStringNewPoint(4)
                    .Layer = LayerByName(CubeOfficeAppCore.var_globalGPS.LocalVarStringNewPoint(7), False, False)
                    'Aggiorna simbolo
                    If Val(CubeOfficeAppCore.var_globalGPS.LocalVarStringNewPoint(2)) < 16 Then
                        ' A setting below 16 is used directly as the symbol number. Otherwise slot
                        ' 17 holds text such as "12]...", and the digits before "]" (12) pick the
                        ' symbol. If there is no "]", Substring gets -1 and throws, and the
                        ' default symbol is kept.
                        .Simbolo = CType(Val(CubeOfficeAppCore.var_globalGPS.LocalVarStringNewPoint(2)), Int16)
                    Else
                        Try 'la nuova gestione completa dei simboli è in Topografia.bas
                            Dim s As String = CubeOfficeAppCore.var_globalGPS.LocalVarStringNewPoint(17)
                            Dim libs As New CubeOfficeAppCore.PtiTopo
                            libs.LoadSimboli()
                            libs.AttribuisciSimboloPunto(NumNewPto, Convert.ToInt16(s.Substring(0, s.IndexOf("]"))))
                            libs.LoadSimboli()
                        Catch ex As Exception
                            'File sim non presente o altro errore
                            '2014.03.06
                            'Non mando a capo. 
                            'Lascio il simbolo (puro simbolo di rendering, non il numero intero), 
                            'precedentemente inizializzato da ValoriDefaultPuntiTopo() 
                            'in modo da rendere puntuale per richiamo "TableMode" SelectPointTo ad esempio
                        End Try
                    End If

                    'end Aggiorna simbolo
                    .NomeFont = CubeOfficeAppCore.var_globalGPS.LocalVarStringNewPoint(1)
                    ' Colours, sizes and offsets come from fixed slots of the new-point settings.
                    ' Val turns text that is not numeric into 0.
                    .ColoreSimb = CType(Val(CubeOfficeAppCore.var_globalGPS.LocalVarStringNewPoint(5)), Int16)
                    .ColoreTxt = CType(Val(CubeOfficeAppCore.var_globalGPS.LocalVarStringNewPoint(6)), Int16)
                    .DimSimb = CSng(Val(CubeOfficeAppCore.var_globalGPS.LocalVarStringNewPoint(9)))
                    .HFont = CSng(Val(CubeOfficeAppCore.var_globalGPS.LocalVarStringNewPoint(8)))

                    ' 2012.09.04 rotsimb is a property derived by theorical class Pto (Base coordinate model elemerit for Cube)
                    ' (CANNOT read/writein open/save methods, it's combined with other vars like resource name and symbol number)
                    .RotSimb = CSng(AppSharedCS.AngleUtils.GRD2RAD(Val(CubeOfficeAppCore.var_globalGPS.LocalVarStringNewPoint(10)))) 'uses PI/2*4 conversION from 400 GRAD TO RADIANT

                    .OffsetX = CSng(Val(CubeOfficeAppCore.var_globalGPS.LocalVarStringNewPoint(11)))
                    .OffsetY = CSng(Val(CubeOfficeAppCore.var_globalGPS.LocalVarStringNewPoint(12)))

                    UpgradeBufferPuntoTopo(NumNewPto)
                    AggiornaAutoGestioneProgetto()
                    My.Settings.LastPtoMis = .Nome
                    CmdIS.VarCmdS = 1
                    LblIstruz.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1218)
                    ' The name just used is turned into the next proposed name, which becomes the
                    ' default for the following insertion.
                    NomeProposto = New PointStdName(.Nome)
                    NomeProposto.MakeNext()
                    CubeOfficeAppCore.var_globalGPS.LocalVarStringNewPoint(0) = NomeProposto.ToString

                    ' The first point inserted sets both drawing corners to its own position.
                    ' Later points only widen the existing bounds.
                    If CubeOfficeAppCore.var_globalGPS.FattoMinMax = False Then
                        mCAD2DWindow.R2S2D.SetDwgMinXY(.Pos.x, .Pos.y)
                        mCAD2DWindow.R2S2D.SetDwgMaxXY(.Pos.x, .Pos.y)
                        CubeOfficeAppCore.var_globalGPS.FattoMinMax = True
                    Else
                        mCAD2DWindow.R2S2D.IncludeInDwgBounds(.Pos.as_co2d)
                    End If
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Normalizes NomePunto in place because it is passed ByRef. Example: "p 1.a" becomes "P_1_A".
    ''' Blank or whitespace-only input returns False and leaves the string unchanged. A name longer
    ''' than 30 characters returns False after a warning, but it has already been upper-cased.
    ''' </summary>
    Friend Function NomePuntoValido(ByRef NomePunto As String) As Boolean
        If NomePunto.Trim() = "" Then
            NomePuntoValido = False
        Else
            NomePunto = NomePunto.ToUpper().Replace(" ", "_")
            If NomePunto.Length > 30 Then 'rel 3.2.0 04/2007
                MessageBox.Show(MsgLoaderImp.GetMsg(1900), CubeOfficeAppCore.MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                NomePuntoValido = False
            Else

                ' Replacing dots and pipes keeps the length the same, so the earlier 30-character
                ' check still holds.
                NomePunto = NomePunto.Replace(".", "_").Replace("|", "_")
                NomePuntoValido = True

            End If
        End If
    End Function

    ''' <summary>
    ''' DimSimb and HFont must be set before the offsets, which are derived from them. With the
    ''' values here, OffsetX = 2 / 2 * 1.1 = 1.1 and OffsetY = 4 / 6 ≈ 0.667.
    ''' </summary>
    Friend Sub ValoriDefaultPuntiTopo(ByRef Punto As CubeDoc.CubePuntoTopo)
            Punto.ColoreSimb = 1
            Punto.ColoreTxt = var_global.ImpostDis(1)
            Punto.DimSimb = 2
            Punto.RotSimb = 0
            Punto.HFont = 4
            Punto.NomeFont = "Arial"
            Punto.OffsetX = Punto.DimSimb / 2 * 1.1F
            Punto.OffsetY = Punto.HFont / 6
            Punto.Risorsa = ""
            Punto.Simbolo = 1
            Punto.sqmE = 0
            Punto.sqmN = 0
            Punto.sqmZ = 0
            Punto.Etichetta = "[nome]" 'new 2013.01
    End Sub

    Private Sub obsolete_RicercaPuntiTopo2D(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer)
    End Sub

    Private Sub obsolete_RicercaPuntiTopo3D(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer)
    End Sub
    ''' <summary>
    ''' Returns in Snap_i the index chosen in the table dialog. In the external window it returns 0
    ''' and shows no dialog.
    ''' </summary>
    Private Sub SelezionaPuntoConTabella(ByRef Snap_i As Integer)
        If getActiveWindow() = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.ExternalWindow Then
            Snap_i = 0
        Else
            Dim frm_sel_pto As New CubeOfficeAppCore.frm_sel_pto
            frm_sel_pto.ShowDialog()
            Snap_i = frm_sel_pto.idxPto
            frm_sel_pto.Close()
            frm_sel_pto.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' If StriCmd equals the text of message 1070, the table picker is used, and the result is True
    ''' only for an index above 0. Otherwise the result is True whenever the coordinate parses, even
    ''' when no point lies near it; Snap_i is then whatever the view search set.
    ''' </summary>
    Public Function SelezionaSingoloPuntoTopo(ByVal StriCmd As String,
                                               ByRef CoordImp As Types.co3d,
                                               ByRef ValTipoSnap As Short,
                                               ByRef Snap_i As Integer) As Boolean
        Dim VSX As Single
        Dim VSY As Single
        Dim ca = getActiveWindow()
        If StriCmd = CubeOfficeAppCore.MsgLoaderImp.GetMsg(1070) Then
            SelezionaPuntoConTabella(Snap_i)
            If Snap_i <= 0 Then
                SelezionaSingoloPuntoTopo = False
            Else
                SelezionaSingoloPuntoTopo = True
            End If
        Else
            If Not EstraiCoordinate(StriCmd, CoordImp, ValTipoSnap, 0, "") Then
                SelezionaSingoloPuntoTopo = False
            Else
                ' Window 1 is searched in 2D screen space. Window 3 is searched in 3D screen space
                ' after subtracting the 3D view origin. Window 2 and any other id run no search,
                ' leaving Snap_i as passed in.
                If ca = 1 Then
                    VSX = mCAD2DWindow.R2S2D.RealToScreenX(CoordImp.x)
                    VSY = mCAD2DWindow.R2S2D.RealToScreenY(CoordImp.y)
                    mCAD2DWindow.RicercaPuntiTopo2D(VSX, VSY, Snap_i)
                ElseIf ca <> 2 Then
                    If ca = 3 Then
                        VSX = mCAD3DWindow.R2S3D.RealToScreenX3D(CoordImp.x - mCAD3DWindow.R2S3D.OrigineVista3D.x)
                        VSY = mCAD3DWindow.R2S3D.RealToScreenY3D(CoordImp.y - mCAD3DWindow.R2S3D.OrigineVista3D.y)
                        mCAD3DWindow.RicercaPuntiTopo3D(VSX, VSY, Snap_i)
                    End If
                End If
                SelezionaSingoloPuntoTopo = True
            End If
        End If
    End Function

    Private Sub obsolete_EvidenziaPuntoTopo3D(ByVal Snap_i As Integer,
                                              ByVal BufferGr As System.Drawing.Graphics)
    End Sub

    Private Sub obsolete_EvidenziaPuntoTopo2D(ByVal Snap_i As Integer,
                                              ByVal BufferGr As System.Drawing.Graphics)
    End Sub

    ''' <summary>
    ''' Draws a 10x10 red square centred on the first grip of the point that lies under the cursor.
    ''' Priority is position, then label (only when PtModoRil is False), then rotation handle. The
    ''' brush is disposed on every branch, including when nothing is hit.
    ''' </summary>
    Private Sub EvidenziaPuntiNotevoliTopo(ByVal Punto As CubeDoc.CubePuntoTopo,
                                           ByVal cdsx As Single, ByVal cdsy As Single,
                                           ByVal BufferGr As System.Drawing.Graphics)
        Dim BrushEvPunti As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 250, 0, 0))
        Dim VSX As Single
        Dim VSY As Single

        With Punto

            If SiPuntoSel(.Pos.x, .Pos.y, cdsx, cdsy) = True Then
                VSX = mCAD2DWindow.R2S2D.RealToScreenX(.Pos.x) - 5
                VSY = mCAD2DWindow.R2S2D.RealToScreenY(.Pos.y) - 5
                BufferGr.FillRectangle(BrushEvPunti, VSX, VSY, 10, 10)
                BrushEvPunti.Dispose()
            ElseIf PtModoRil = False AndAlso SiPuntoSel(.Pos.x + .OffsetX, .Pos.y + .OffsetY, cdsx, cdsy) = True Then
                ' The label grip sits at the point position shifted by OffsetX and OffsetY.
                VSX = mCAD2DWindow.R2S2D.RealToScreenX(.Pos.x + .OffsetX) - 5
                VSY = mCAD2DWindow.R2S2D.RealToScreenY(.Pos.y + .OffsetY) - 5
                BufferGr.FillRectangle(BrushEvPunti, VSX, VSY, 10, 10)
                BrushEvPunti.Dispose()
            ElseIf SiPuntoSel(.Pos.x + .DimSimb * 0.70710677F * Sin(PI / 4 + .RotSimb),
                              .Pos.y + .DimSimb * 0.70710677F * Cos(PI / 4 + .RotSimb), cdsx, cdsy) = True Then
                ' The rotation handle lies DimSimb * 0.70710677 away, in direction PI/4 + RotSimb
                ' measured with Sin for x and Cos for y. For example, with DimSimb 2 and RotSimb 0
                ' the handle is about (+1.0, +1.0) from the point.
                VSX = mCAD2DWindow.R2S2D.RealToScreenX(.Pos.x + .DimSimb * 0.70710677F * Sin(PI / 4 + .RotSimb)) - 5
                VSY = mCAD2DWindow.R2S2D.RealToScreenY(.Pos.y + .DimSimb * 0.70710677F * Cos(PI / 4 + .RotSimb)) - 5
                BufferGr.FillRectangle(BrushEvPunti, VSX, VSY, 10, 10)
                BrushEvPunti.Dispose()
            Else
                BrushEvPunti.Dispose()
            End If

        End With
    End Sub

    Private Sub obsolete_PuntiNotevoliPuntoTopo(ByVal Snap_i As Integer,
                                                ByVal BufferGr As System.Drawing.Graphics)
    End Sub

    Public Shared Sub obsolete_PuntiNotevoliPuntoTopo3D(ByVal Snap_i As Integer,
                                                        ByVal BufferGr As System.Drawing.Graphics)
    End Sub


    Private Sub obsolete_ModificaByGripsPuntoTopo(ByVal StriCmd As String, ByRef Punto As CubeDoc.CubePuntoTopo, ByVal From3D As Boolean)
    End Sub

    ''' <summary>
    ''' Scans points from index 1 upward and stops at the first selected, named point whose grip
    ''' lies under the cursor. It sets TipoGrips to the kind of grip, sets P1Click to that grip's
    ''' position, and sets Snap_i to the point index. If no grip is hit, all three are left
    ''' unchanged.
    ''' </summary>
    Private Sub CercaPuntiNotevoliPuntiTopo(ByRef Snap_i As Integer,
                                            ByVal cdsx As Single, ByVal cdsy As Single)
        Dim x As Integer
        Dim cad = getActiveDocument()
        Dim cadl = cad.GetLayers()
        Dim cadp = cad.GetPuntiTopo()
        Dim Punto As CubeDoc.CubePuntoTopo

        With cadp
            For x = 1 To .GetCount
                Punto = .PointByIndex(x)
                If Punto.Sel = True And Punto.Nome <> "" Then
                    If SiPuntoSel(Punto.Pos.x, Punto.Pos.y, cdsx, cdsy) = True Then
                        TipoGrips = Types.SelezioneTypeEnum.PuntiTopoSel
                        CmdExternalData.P1Click = Punto.Pos
                        Snap_i = x
                        Exit Sub
                    ElseIf PtModoRil = False AndAlso SiPuntoSel(Punto.Pos.x + Punto.OffsetX, Punto.Pos.y + Punto.OffsetY, cdsx, cdsy) = True Then
                        ' For a label grip, P1Click is moved to the label position but keeps the
                        ' point's z.
                        TipoGrips = Types.SelezioneTypeEnum.PuntiTopoTxt
                        CmdExternalData.P1Click.x = Punto.Pos.x + Punto.OffsetX
                        CmdExternalData.P1Click.y = Punto.Pos.y + Punto.OffsetY
                        CmdExternalData.P1Click.z = Punto.Pos.z
                        Snap_i = x
                        Exit Sub
                    ElseIf SiPuntoSel(Punto.Pos.x + Punto.DimSimb * 0.70710677F * Sin(PI / 4 + Punto.RotSimb),
                                      Punto.Pos.y + Punto.DimSimb * 0.70710677F * Cos(PI / 4 + Punto.RotSimb), cdsx, cdsy) = True Then
                        ' For a rotation grip, P1Click stays at the point position rather than at
                        ' the handle, presumably so the rotation is measured around the point.
                        TipoGrips = Types.SelezioneTypeEnum.PuntiTopoRot
                        CmdExternalData.P1Click = Punto.Pos
                        Snap_i = x
                        Exit Sub
                    End If
                End If
            Next x
        End With
    End Sub

    Private Sub obsolete_ModificaByGripsPuntoTopo(ByVal StriCmd As String, ByRef Punto As CubeDoc.CubePuntoTopo)
    End Sub

    Private Sub obsolete_DisegnoDinamicoPuntoTopo(ByVal Punto As CubeDoc.CubePuntoTopo, ByVal mouseX As Double,
                  ByVal mouseY As Double, ByVal BufferGr As System.Drawing.Graphics, ByVal SoloTesto As Boolean)
    End Sub


#End Region

End Class

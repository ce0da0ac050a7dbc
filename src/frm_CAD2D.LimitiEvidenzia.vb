' Provides the 2D plan routines of the CAD form: two-click commands that set view limits, a zoom
' around a point, highlighting of the selection and of a temporary contour, a live text preview,
' and a timer that triggers deferred regeneration. The corner commands are called once per
' command-line input and step through CmdIS.VarCmdS. A first corner is kept in
' CmdExternalData.P1Click until the second arrives, and then both are ordered into the R2S2D vwp
' limits. The drawing routines paint into the GBuffers bitmaps and then copy the plan buffer onto
' PicCADPianta, so they depend on R2S2D's current screen mapping.
Imports AppShared
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeOfficeAppCore
Imports CubeCustomComponents
Imports AppShared.GlobalColorTable.GlobalColorTable

Partial Public Class frm_CAD2D
    Inherits System.Windows.Forms.Form

#Region "CUBEFORM - Metodi riguardanti tutti gli spazi di lavoro 2D e 3D *******************"

    ''' <summary>
    ''' Runs one step of a two-click command that picks the cutting window from opposite corners.
    ''' The cancel text (message 601) resets the command and opens the window with all four limits
    ''' at zero. Any state other than 1 or 2 skips picking and opens the window with the current
    ''' view limits.
    ''' </summary>
    Friend Sub limitiFinestraTaglio(ByVal StriCmd As String)

        Dim P2 As co3d
        Dim TipoCoord As Short
        Dim vwpMaxX As Double
        Dim vwpMinX As Double
        Dim vwpMaxY As Double
        Dim vwpMinY As Double

        If StriCmd = MsgLoader.GetMsg(601) Then ' annulla
            vwpMaxX = 0
            vwpMinX = 0
            vwpMaxY = 0
            vwpMinY = 0
            CmdIS.Reset()
            rito.LblIstruz.Text = MsgLoader.GetMsg(124)
            rito.RigaComando.Text = ""
            rito.TipoGrips = 0
            rito.MemIdSel = 0
            GoTo Esci
        End If


        ' In step 1 the first corner is only stored, and the method returns before
        ' ApreFinestraTaglio, so nothing opens until the second corner. Input that cannot be
        ' parsed leaves the step unchanged so the user can type it again.
        If CmdIS.VarCmdS = 1 Then

            If rito.EstraiCoordinate(StriCmd, P2, TipoCoord) = False Then
                Exit Sub
            End If

            CmdExternalData.P1Click = P2

            CmdIS.VarCmdS = 2
            rito.LblIstruz.Text = MsgLoader.GetMsg(834)

            Exit Sub
        End If

        If CmdIS.VarCmdS = 2 Then

            If rito.EstraiCoordinate(StriCmd, P2, TipoCoord) = False Then
                Exit Sub
            End If

            ' ControlloDirezione receives both corners only when TipoCoord is 0; other coordinate
            ' types are used exactly as parsed.
            If TipoCoord = 0 Then
                ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, P2.x, P2.y, P2.z, 0)
            End If

            ' Coinciding corners would give a window of zero size, so a warning is shown and the
            ' step stays at 2, waiting for another second corner.
            If ThpCAD.PuntiCoincidenti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, P2.x, P2.y) Then
                MessageBox.Show(MsgLoader.GetMsg(490), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Corners are ordered per axis so that min ≤ max whatever the drag direction: a first
            ' corner (10, 2) and a second (4, 7) give X 4..10 and Y 2..7.
            If P2.x < CmdExternalData.P1Click.x Then
                R2S2D.vwpMinX = P2.x
                R2S2D.vwpMaxX = CmdExternalData.P1Click.x
            Else
                R2S2D.vwpMaxX = P2.x
                R2S2D.vwpMinX = CmdExternalData.P1Click.x
            End If

            If P2.y < CmdExternalData.P1Click.y Then
                R2S2D.vwpMinY = P2.y
                R2S2D.vwpMaxY = CmdExternalData.P1Click.y
            Else
                R2S2D.vwpMaxY = P2.y
                R2S2D.vwpMinY = CmdExternalData.P1Click.y
            End If

            CmdIS.Reset()
            rito.LblIstruz.Text = MsgLoader.GetMsg(124)
            rito.RigaComando.Text = ""
            rito.TipoGrips = 0
            rito.MemIdSel = 0

        End If

        ' The limits are read back from R2S2D here, so after a successful pick ApreFinestraTaglio
        ' receives the new window, and in any other state it receives the unchanged current view.
        vwpMaxX = R2S2D.vwpMaxX
        vwpMinX = R2S2D.vwpMinX
        vwpMaxY = R2S2D.vwpMaxY
        vwpMinY = R2S2D.vwpMinY

Esci:
        rito.ApreFinestraTaglio(vwpMaxX, vwpMinX, vwpMaxY, vwpMinY)

    End Sub

    ''' <summary>
    ''' Performs the same two-corner picking as limitiFinestraTaglio, but copies the ordered limits
    ''' into the var_global Param limits and opens the parametratura options. There is no cancel
    ''' branch here, and input that cannot be parsed jumps to Esci without changing state.
    ''' </summary>
    Friend Sub limitiparametratura(ByVal StriCmd As String)

        Dim P2 As co3d
        Dim TipoCoord As Short

        If CmdIS.VarCmdS = 1 Then

            If rito.EstraiCoordinate(StriCmd, P2, TipoCoord) = False Then
                GoTo Esci
            End If

            CmdExternalData.P1Click = P2

            CmdIS.VarCmdS = 2
            rito.LblIstruz.Text = MsgLoader.GetMsg(834)

            Exit Sub
        End If

        If CmdIS.VarCmdS = 2 Then

            If rito.EstraiCoordinate(StriCmd, P2, TipoCoord) = False Then
                GoTo Esci
            End If

            '------------------------------------------ 
            ' Coordinate end, fine parametratura
            '------------------------------------------
            If TipoCoord = 0 Then
                ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, P2.x, P2.y, P2.z, 0)
            End If

            ' Returning here skips the copy below, so ParametraturaOptions is not called for
            ' coinciding corners.
            If ThpCAD.PuntiCoincidenti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, P2.x, P2.y) Then
                MessageBox.Show(MsgLoader.GetMsg(490), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            If P2.x < CmdExternalData.P1Click.x Then
                R2S2D.vwpMinX = P2.x
                R2S2D.vwpMaxX = CmdExternalData.P1Click.x
            Else
                R2S2D.vwpMaxX = P2.x
                R2S2D.vwpMinX = CmdExternalData.P1Click.x
            End If

            If P2.y < CmdExternalData.P1Click.y Then
                R2S2D.vwpMinY = P2.y
                R2S2D.vwpMaxY = CmdExternalData.P1Click.y
            Else
                R2S2D.vwpMaxY = P2.y
                R2S2D.vwpMinY = CmdExternalData.P1Click.y
            End If

            CmdIS.Reset()
            rito.LblIstruz.Text = MsgLoader.GetMsg(124)
            rito.RigaComando.Text = ""
            rito.TipoGrips = 0
            rito.MemIdSel = 0

        End If

        ' Reached after a successful second corner and also whenever VarCmdS is neither 1 nor 2;
        ' in that case the current view limits become the parametratura limits.
        var_global.ParamMaxX = R2S2D.vwpMaxX
        var_global.ParamMinX = R2S2D.vwpMinX
        var_global.ParamMaxY = R2S2D.vwpMaxY
        var_global.ParamMinY = R2S2D.vwpMinY

        rito.ParametraturaOptions()

Esci:

    End Sub

#End Region

    ''' <summary>
    ''' Centres a square view window on (cx, cy) whose half side is four times var_global.CharFact,
    ''' then calls R2S2D.FattoreScalaPixel. For example, CharFact 2.5 gives a half side of 10, so
    ''' centre (100, 50) yields X 90..110 and Y 40..60.
    ''' </summary>
    Friend Sub ZoomSuCoordinate(ByVal cx As Double, ByVal cy As Double, ByVal cz As Double)

        Dim Larg As Single

        Larg = var_global.CharFact * 4
        R2S2D.vwpMinX = cx - Larg
        R2S2D.vwpMaxX = cx + Larg
        R2S2D.vwpMinY = cy - Larg
        R2S2D.vwpMaxY = cy + Larg
        R2S2D.FattoreScalaPixel(R2S2D.vwpFinX, R2S2D.vwpFinY, True)

    End Sub

    ''' <summary>
    ''' Marks every selected plan entity of the active document by drawing over it in
    ''' GBuffers.BufferGraphicPianta, then copies the whole buffer onto PicCADPianta. Most shapes
    ''' are traced with a 5-pixel dashed pen in the 2D background colour, which breaks the entity
    ''' into dashes. Texts get a gray dotted frame and filled line types a gray cross hatch. The
    ''' CmdIS parameter decides the rastergeoallin case, while the check at the end reads
    ''' rito.CmdIS.
    ''' </summary>
    Friend Sub EvidenziaSelezione2D(ByVal DimFontTB As Single, ByVal CmdIS As CmdInputState.CmdInputStateHolder)

        Dim i As Integer
        Dim RetColBackGround As System.Drawing.Color = GBuffers.BkColor2D
        Dim g As CubeOfficeAppCore.ExtendedGraphics = GBuffers.BufferGraphicPianta
        Dim PuntiPDF() As Point
        Dim crossPen As Pen
        Dim Rettango(4) As co2d
        Dim fontTB As New Font("Arial", DimFontTB, FontStyle.Regular)
        Dim penTagliente As Pen
        Dim x, y, L, H As Single
        Dim P As Integer
        Dim Ent As CubeDoc.CubeEntDisPianta = var_global.getActiveDocument.GetEntDisPianta

        crossPen = New Pen(RetColBackGround)
        crossPen.Width = 5
        crossPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        penTagliente = New Pen(System.Drawing.Color.Gray)
        penTagliente.Width = 1
        penTagliente.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot

        ' Entity indexes run from 1 to GetCount inclusive; the same index i is passed to the
        ' GrafPianta helpers.
        For i = 1 To Ent.GetCount

            Dim TempEnt As CubeDoc.Types.Disegno = Ent.EntDisPiantaByIndex(i)

            If TempEnt.Sel Then

                Try

                    Select Case TempEnt.EntityType

                        ' Both types are a single segment from vertex 1 to vertex 2, skipped when
                        ' OutOfScreen reports it off screen.
                        Case 1, 11 '--- punto o misura
                            x = R2S2D.RealToScreenX(TempEnt.VertexCoords(1).x)
                            y = R2S2D.RealToScreenY(TempEnt.VertexCoords(1).y)
                            L = R2S2D.RealToScreenX(TempEnt.VertexCoords(2).x)
                            H = R2S2D.RealToScreenY(TempEnt.VertexCoords(2).y)
                            If rito.OutOfScreen(x, y, L, H, True) = False Then
                                If CmdIS.VarCmdP = "rastergeoallin" And TempEnt.EntityType = EntityTypeEnum.Punto And CmdIS.VarCmdS = 3 Then
                                    '--- se sono in rastergeoallin allora stampo lunghezze al fianco del segno
                                    CubeOfficeAppCore.GrafPianta.LunghezzaLineeGeoref(i, rito.fCAD, DimFontTB, g)
                                End If
                                g.DrawLine(crossPen, x, y, L, H)
                            End If

                        Case 3 'Cerchio
                            ' Vertex 1 is the centre and the x of vertex 2 is the radius r. The
                            ' box starts at world (cx − r, cy + r) and is 2r times FattScreen wide
                            ' and high. Circles with a screen radius of 3 pixels or less are
                            ' skipped: r 0.5 at FattScreen 10 gives 5 and is drawn with a 10-pixel
                            ' diameter, while at FattScreen 4 it gives 2 and is skipped.
                            If TempEnt.VertexCoords(2).x * R2S2D.FattScreen > 3 Then g.DrawEllipse(crossPen, R2S2D.RealToScreenX(TempEnt.VertexCoords(1).x - TempEnt.VertexCoords(2).x), R2S2D.RealToScreenY(TempEnt.VertexCoords(1).y + TempEnt.VertexCoords(2).x), Convert.ToSingle(TempEnt.VertexCoords(2).x * 2 * R2S2D.FattScreen), Convert.ToSingle(TempEnt.VertexCoords(2).x * 2 * R2S2D.FattScreen))

                        Case 4 'Arco
                            ' Uses the same box and size rule as the circle. The y and z of vertex
                            ' 2 hold the start and sweep angles in radians, converted to the
                            ' degrees that DrawArc expects, so π/2 becomes 90.
                            If TempEnt.VertexCoords(2).x * R2S2D.FattScreen > 3 Then g.DrawArc(crossPen, R2S2D.RealToScreenX(TempEnt.VertexCoords(1).x - TempEnt.VertexCoords(2).x), R2S2D.RealToScreenY(TempEnt.VertexCoords(1).y + TempEnt.VertexCoords(2).x), Convert.ToSingle(TempEnt.VertexCoords(2).x * 2 * R2S2D.FattScreen), Convert.ToSingle(TempEnt.VertexCoords(2).x * 2 * R2S2D.FattScreen), Convert.ToSingle(TempEnt.VertexCoords(2).y * 180 / Math.PI), Convert.ToSingle(TempEnt.VertexCoords(2).z * 180 / Math.PI))

                        Case 5 'Griglia
                            ' A one-pixel diagonal stroke marks only the grid point itself.
                            g.DrawLine(crossPen, R2S2D.RealToScreenX(TempEnt.VertexCoords(1).x), R2S2D.RealToScreenY(TempEnt.VertexCoords(1).y), R2S2D.RealToScreenX(TempEnt.VertexCoords(1).x) + 1, R2S2D.RealToScreenY(TempEnt.VertexCoords(1).y) + 1)

                        Case 6 'Polilinea Curva
                            ' Vertices 1..Num fill a 0-based array of Num screen points, and
                            ' VertexCoords(0).x is passed as the curve tension.
                            ReDim PuntiPDF(TempEnt.Num - 1)
                            For P = 1 To TempEnt.Num
                                PuntiPDF(P - 1).X = CInt(R2S2D.RealToScreenX(TempEnt.VertexCoords(P).x))
                                PuntiPDF(P - 1).Y = CInt(R2S2D.RealToScreenY(TempEnt.VertexCoords(P).y))
                            Next
                            If TempEnt.Flags = 0 Then
                                g.DrawCurve(crossPen, PuntiPDF, TempEnt.VertexCoords(0).x)
                            Else
                                ' For a closed curve the last point is dropped, since
                                ' DrawClosedCurve joins the last and first points itself; with Num
                                ' 5, four points remain.
                                ReDim Preserve PuntiPDF(PuntiPDF.GetUpperBound(0) - 1)
                                g.DrawClosedCurve(crossPen, PuntiPDF, TempEnt.VertexCoords(0).x, Drawing.Drawing2D.FillMode.Alternate)
                            End If

                        Case 7 'Tipo Linea o Puntini
                            ' TipoLin 0, -1 and -2 fill the polygon through vertices 1..Num with a
                            ' gray cross hatch over an almost transparent background (alpha 1), so
                            ' the drawing stays visible. Other negative values draw nothing.
                            If TempEnt.TipoLin = 0 Or TempEnt.TipoLin = -1 Or TempEnt.TipoLin = -2 Then
                                ReDim PuntiPDF(TempEnt.Num - 1)
                                For P = 1 To TempEnt.Num
                                    PuntiPDF(P - 1).X = CInt(R2S2D.RealToScreenX(TempEnt.VertexCoords(P).x))
                                    PuntiPDF(P - 1).Y = CInt(R2S2D.RealToScreenY(TempEnt.VertexCoords(P).y))
                                Next
                                Dim NewHatchStyle As New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.Cross, System.Drawing.Color.Gray, System.Drawing.Color.FromArgb(1, 255, 255, 255))
                                g.FillPolygon(NewHatchStyle, PuntiPDF)
                                NewHatchStyle.Dispose()
                            ElseIf TempEnt.TipoLin > 0 Then 'asse

                                ' For a positive TipoLin, the vertices after Num are read as pairs
                                ' of segment ends, so Num 4 with 8 vertices draws 5–6 and 7–8.
                                For P = TempEnt.Num + 1 To TempEnt.GetVertexCount Step 2
                                    g.DrawLine(crossPen, R2S2D.RealToScreenX(TempEnt.VertexCoords(P).x), R2S2D.RealToScreenY(TempEnt.VertexCoords(P).y), R2S2D.RealToScreenX(TempEnt.VertexCoords(P + 1).x), R2S2D.RealToScreenY(TempEnt.VertexCoords(P + 1).y))
                                Next

                            End If

                        Case 8, 15 'Punti generici e Crocerosse
                            ' Consecutive vertices are joined, and each one is labelled with its
                            ' 1-based number 5 pixels right and 2 pixels down. Labels are drawn
                            ' even when their segment is off screen, and the last vertex has no
                            ' outgoing segment.
                            For P = 1 To TempEnt.Num

                                x = R2S2D.RealToScreenX(TempEnt.VertexCoords(P).x)
                                y = R2S2D.RealToScreenY(TempEnt.VertexCoords(P).y)

                                If P < TempEnt.Num Then
                                    L = R2S2D.RealToScreenX(TempEnt.VertexCoords(P + 1).x)
                                    H = R2S2D.RealToScreenY(TempEnt.VertexCoords(P + 1).y)
                                    If rito.OutOfScreen(x, y, L, H, True) = False Then
                                        g.DrawLine(crossPen, x, y, L, H)
                                    End If
                                End If
                                g.DrawString(P.ToString.Trim, fontTB, Brushes.Gray, x + 5, y + 2)
                            Next

                        Case 13, 14 'Helper e Livella
                            ' Draws Num − 1 segments between consecutive vertices, without closing
                            ' the shape.
                            For P = 1 To TempEnt.Num - 1
                                x = R2S2D.RealToScreenX(TempEnt.VertexCoords(P).x)
                                y = R2S2D.RealToScreenY(TempEnt.VertexCoords(P).y)
                                L = R2S2D.RealToScreenX(TempEnt.VertexCoords(P + 1).x)
                                H = R2S2D.RealToScreenY(TempEnt.VertexCoords(P + 1).y)
                                If rito.OutOfScreen(x, y, L, H, True) = False Then g.DrawLine(crossPen, x, y, L, H)
                            Next

                        Case 9 'Triangoli
                            ' The loop draws edges 1–2 and 2–3 and leaves L and H at vertex 3.
                            ' Resetting only x and y to vertex 1 makes the last call draw the
                            ' closing edge 3–1.
                            For P = 1 To 2
                                x = R2S2D.RealToScreenX(TempEnt.VertexCoords(P).x)
                                y = R2S2D.RealToScreenY(TempEnt.VertexCoords(P).y)
                                L = R2S2D.RealToScreenX(TempEnt.VertexCoords(P + 1).x)
                                H = R2S2D.RealToScreenY(TempEnt.VertexCoords(P + 1).y)
                                If rito.OutOfScreen(x, y, L, H, True) = False Then g.DrawLine(crossPen, x, y, L, H)
                            Next
                            x = R2S2D.RealToScreenX(TempEnt.VertexCoords(1).x)
                            y = R2S2D.RealToScreenY(TempEnt.VertexCoords(1).y)
                            If rito.OutOfScreen(x, y, L, H, True) = False Then g.DrawLine(crossPen, x, y, L, H)

                        Case 10 'Testo
                            ' RettangoloTesto fills Rettango(1..4) with the corners of the text,
                            ' and the fifth point repeats the first so that DrawLines closes the
                            ' frame.
                            CType(TempEnt, CubeDoc.Types.TextEntity).RettangoloTesto(Rettango)
                            ReDim PuntiPDF(4)
                            For P = 1 To 4
                                PuntiPDF(P - 1).X = CInt(R2S2D.RealToScreenX(Rettango(P).x))
                                PuntiPDF(P - 1).Y = CInt(R2S2D.RealToScreenY(Rettango(P).y))
                            Next
                            PuntiPDF(4) = PuntiPDF(0)
                            g.DrawLines(penTagliente, PuntiPDF)

                        Case 12 'Area Ortogonale
                            ' Vertices 1–2, 3–4 and 5–6 are drawn as three separate segments.
                            For P = 1 To 6 Step 2
                                g.DrawLine(crossPen, R2S2D.RealToScreenX(TempEnt.VertexCoords(P).x), R2S2D.RealToScreenY(TempEnt.VertexCoords(P).y), R2S2D.RealToScreenX(TempEnt.VertexCoords(P + 1).x), R2S2D.RealToScreenY(TempEnt.VertexCoords(P + 1).y))
                            Next

                    End Select

                Catch ex As Exception
                    ' A failing entity only shows an error box; the loop moves on to the next
                    ' entity, and PuntiNotevoliEnt below still runs for the failed one.
                    MessageBox.Show(ex.Message & vbCrLf & MsgLoader.GetMsg(475), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

                ' Notable points are added only when rito.CmdIS has no active command.
                If rito.CmdIS.VarCmdP = "" Then
                    CubeOfficeAppCore.GrafPianta.PuntiNotevoliEnt(i, g)
                End If

            End If

        Next

        crossPen.Dispose()
        penTagliente.Dispose()
        fontTB.Dispose()

        ' The buffer is copied in one piece, so all the highlights appear on screen together.
        If Not IsNothing(GBuffers.BufferBitmapPianta) Then
            Using gPic As Graphics = PicCADPianta.CreateGraphics
                gPic.DrawImage(GBuffers.BufferBitmapPianta, 0, 0)
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Draws contour number Numero of doc into the plan buffer. Each segment k→k+1 gets a pen
    ''' chosen by ColTl(k) and a 6×6 square centred on its starting vertex, so the final vertex gets
    ''' no square. When vv is true, every visible segment is then overdrawn with a 5-pixel dotted
    ''' pen in the background colour of the picture box. The buffer is then shown through
    ''' AppReferences.RitoIntf.
    ''' </summary>
    Friend Sub DisegnaSingoloContornoProvvisorio(ByVal doc As CubeDoc.CubeDocument, ByVal R2S As CalcR2S2D, ByVal Numero As Integer, ByVal vv As Boolean)

        Dim Layer As CubeDoc.CubeLayers = doc.GetLayers
        Dim Cont As CubeDoc.CubeContorni = doc.GetContorni
        Dim ColorPen As Pen = New Pen(ColorTable(40))
        Dim OneCont As CubeDoc.Contorno = Cont.ContornoByIndex(Numero)

        Dim vertex1X As Single
        Dim vertex1Y As Single
        Dim vertex2X As Single
        Dim vertex2Y As Single

        '--- Linee segmento ---

        For k = 1 To OneCont.NumV - 1

            ' A single pen is reused for all segments, so every case sets DashStyle again. Custom
            ' patterns are in multiples of the pen width: {8, 8} gives equal dashes and gaps, and
            ' {3, 8} gives short dots with long gaps. Unknown codes fall back to solid
            ' ColorTable(7).
            Select Case OneCont.ColTl(k)
                Case 1 'tono viola
                    ColorPen.Color = ColorTable(7)
                    ColorPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                Case 2 'tono rosso
                    ColorPen.Color = Drawing.Color.Red
                    ColorPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                Case 3 'tono verde
                    ColorPen.Color = Drawing.Color.Lime
                    ColorPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                Case 4 'tono viola tratteggiato semplice
                    ColorPen.Color = ColorTable(7)
                    ColorPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                    ColorPen.DashPattern = New Single() {8, 8}
                Case 5 'tono rosso tratteggiato semplice
                    ColorPen.Color = Drawing.Color.Red
                    ColorPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                    ColorPen.DashPattern = New Single() {8, 8}
                Case 6 'tono verde tratteggiato semplice
                    ColorPen.Color = Drawing.Color.Lime
                    ColorPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                    ColorPen.DashPattern = New Single() {8, 8}
                Case 7 'tono viola puntinato semplice
                    ColorPen.Color = ColorTable(7)
                    ColorPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                    ColorPen.DashPattern = New Single() {3, 8}
                Case 8 'tono rosso puntinato semplice
                    ColorPen.Color = Drawing.Color.Red
                    ColorPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                    ColorPen.DashPattern = New Single() {3, 8}
                Case 9 'tono verde puntinato semplice
                    ColorPen.Color = Drawing.Color.Lime
                    ColorPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                    ColorPen.DashPattern = New Single() {3, 8}
                Case 10 'tono blu
                    ColorPen.Color = Drawing.Color.Blue
                    ColorPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                Case 11 'tono magenta
                    ColorPen.Color = Drawing.Color.Magenta
                    ColorPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                Case Else 'tono viola default
                    ColorPen.Color = ColorTable(7)
                    ColorPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
            End Select

            vertex1X = R2S2D.RealToScreenX(OneCont.vertex(k).x)
            vertex1Y = R2S2D.RealToScreenY(OneCont.vertex(k).y)
            vertex2X = R2S2D.RealToScreenX(OneCont.vertex(k + 1).x)
            vertex2Y = R2S2D.RealToScreenY(OneCont.vertex(k + 1).y)
            ' A new clear pen is built and disposed on every pass, so no pen outlives the loop.
            Dim clearPen As Pen = New Pen(PicCADPianta.BackColor)
            clearPen.Width = 5
            clearPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot

            If rito.OutOfScreen(vertex1X, vertex1Y, vertex2X, vertex2Y, True) = False Then

                GBuffers.BufferGraphicPianta.DrawLine(ColorPen, vertex1X, vertex1Y, vertex2X, vertex2Y)
                GBuffers.BufferGraphicPianta.DrawRectangle(ColorPen, R2S2D.RealToScreenX(OneCont.vertex(k).x) - 3, R2S2D.RealToScreenY(OneCont.vertex(k).y) - 3, 6, 6)
                If vv Then
                    If rito.OutOfScreen(vertex1X, vertex1Y, vertex2X, vertex2Y, True) = False Then GBuffers.BufferGraphicPianta.DrawLine(clearPen, vertex1X, vertex1Y, vertex2X, vertex2Y)
                End If
            End If
            clearPen.Dispose()

        Next

        ColorPen.Dispose()

        If Not IsNothing(GBuffers.BufferBitmapPianta) Then AppReferences.RitoIntf.DrawImageOnPicCADPianta(GBuffers.BufferBitmapPianta, 0, 0)

    End Sub

    ''' <summary>
    ''' Previews the text being typed by drawing it into the temporary buffer. Nothing is drawn when
    ''' the refresh check fails or the text is empty.
    ''' </summary>
    Friend Sub TextDinToGrafica(ByVal StriOut As String)

        If rito.RitoRefreshScreen() = False Then Exit Sub
        If StriOut = "" Then
            Exit Sub
        End If

        Dim Layer As CubeDoc.CubeLayers = var_global.getActiveDocument.GetLayers()
        Dim LocLsize As Single
        Dim FontDataText As System.Drawing.Font
        Dim PennaDataText As New System.Drawing.SolidBrush(ColorTable(6))

        ' An ImpostDis(1) of -1 makes the brush take the colour of the active layer; any other
        ' value is used directly as a ColorTable index.
        If var_global.ImpostDis(1) = -1 Then
            Dim ActiveLayer As CubeDoc.Types.Layer = Layer.GetActiveLayer
            PennaDataText.Color = ColorTable(ActiveLayer.Colore)
        Else
            PennaDataText.Color = ColorTable(var_global.ImpostDis(1))
        End If
        ' The text height LocalVarSingle(0) times CharFact, scaled to screen by FattScreen,
        ' becomes the font size: height 2, CharFact 1 and FattScreen 5 give size 10. A result of
        ' zero or less makes the Font constructor throw.
        LocLsize = CmdExternalData.LocalVarSingle(0) * var_global.CharFact * R2S2D.FattScreen
        FontDataText = New System.Drawing.Font("Arial", LocLsize, FontStyle.Regular)
        Dim x As Single
        Dim y As Single

        ' The anchor is P1Click moved by 1.2 text heights along (sin a, cos a), where a is
        ' LocalVarDouble(0) in radians. At a = 0 it moves 1.2 heights along +Y, and at a = π/2
        ' along +X.
        x = R2S2D.RealToScreenX(CmdExternalData.P1Click.x + (CmdExternalData.LocalVarSingle(0) * var_global.CharFact * 1.2 * System.Math.Sin((CmdExternalData.LocalVarDouble(0)))))
        y = R2S2D.RealToScreenY(CmdExternalData.P1Click.y + (CmdExternalData.LocalVarSingle(0) * var_global.CharFact * 1.2 * System.Math.Cos((CmdExternalData.LocalVarDouble(0)))))
        ' The string is drawn at 0,0 after translating to the anchor and rotating by a in degrees.
        ' ResetTransform afterwards keeps later drawing on BufferGraphicTemp unrotated.
        GBuffers.BufferGraphicTemp.TranslateTransform(x, y)
        GBuffers.BufferGraphicTemp.RotateTransform(CmdExternalData.LocalVarDouble(0) * 180 / Math.PI)
        GBuffers.BufferGraphicTemp.DrawString(StriOut, FontDataText, PennaDataText, 0, 0)
        GBuffers.BufferGraphicTemp.ResetTransform()

        FontDataText.Dispose()
        PennaDataText.Dispose()

    End Sub

    ''' <summary>
    ''' Runs a pending regeneration once the mouse has settled. Both stored times are compared with
    ''' DateTime.Now.Ticks, which count 100-nanosecond units, so the 200-tick margin is 20
    ''' microseconds.
    ''' </summary>
    Private Sub RegenTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegenTimer.Tick

        Dim tmp_ticks As Long

        If RegenPending = True Then

            tmp_ticks = System.DateTime.Now.Ticks

            ' An expired mouse stop clears MouseStop and sets LastMouseStopTime to -1, so this
            ' test is skipped until a new positive stop time is stored.
            If LastMouseStopTime > 0 Then
                If LastMouseStopTime + 200 < tmp_ticks Then
                    MouseStop = False
                    LastMouseStopTime = -1
                End If
            End If

            ' Regeneration needs MouseStop to be false and LastRegenTime to be positive;
            ' RegenPending is not cleared in this handler.
            If MouseStop = False And LastRegenTime > 0 Then
                If LastRegenTime + 200 < tmp_ticks Then
                    Call RigeneraGrafica(False)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets the form caption from message 558, so the caption follows the loaded message set.
    ''' </summary>
    Friend Sub ApplicaMessaggi()
        Me.Text = MsgLoader.GetMsg(558)
    End Sub

End Class

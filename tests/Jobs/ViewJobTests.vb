Imports Xunit
Imports CubeOffice
Imports CubeDoc.Types

Namespace Jobs

    ' The plan and 3D views of the main window: redraw, clicks handed to the running command, snap,
    ' window selection, zooms, 3D projection and preset views.
    <Collection("rito"), Trait("Category", "Rito")>
    Public Class ViewJobTests
        ''' <summary>
        ''' The shared fixture owns the running main window and the command-line helper Digita, and
        ''' every test drives the application through it.
        ''' </summary>
        Private ReadOnly F As RitoFixture

        ''' <summary>
        ''' Each test starts with no command running and the plan window active; DoEvents lets the
        ''' activation be processed before any input is sent.
        ''' </summary>
        Public Sub New(f As RitoFixture)
            Me.F = f
            Rito_ResettaComandi.ResettaComandi()
            F.Main.mCAD2DWindow.Activate()
            Application.DoEvents()
        End Sub

        Private ReadOnly Property V As frm_CAD2D
            Get
                Return F.Main.mCAD2DWindow
            End Get
        End Property

        ' Raises the panel's mouse event as the window does (OnMouseDown/OnMouseUp/OnMouseWheel).
        Private Shared Sub Mouse(c As Control, evento As String, x As Integer, y As Integer, Optional delta As Integer = 0)
            ' Press and release carry the left button and no wheel movement, while a non-zero
            ' delta gives a wheel event with no button.
            Dim e As New MouseEventArgs(If(delta = 0, MouseButtons.Left, MouseButtons.None), 1, x, y, delta)
            ' The handlers are protected, so they are reached through reflection; invoking the
            ' Control method still dispatches to any override in the panel's class, so the
            ' window's own handling runs, and DoEvents then drains what it queued.
            GetType(Control).GetMethod(evento, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {e})
            Application.DoEvents()
        End Sub

        Private Function Sx(x As Double) As Integer
            ' Converts world to screen with the plan's current view and rounds to a whole pixel
            ' with CInt, so results must be taken again after any zoom or pan.
            Return CInt(V.R2S2D.RealToScreenX(x))
        End Function

        Private Function Sy(y As Double) As Integer
            Return CInt(V.R2S2D.RealToScreenY(y))
        End Function

        Private Sub Clicca(x As Double, y As Double)
            ' A press and a release at the same pixel, which the running command or the selection
            ' reads as one pick.
            Mouse(V.PicCADPianta, "OnMouseDown", Sx(x), Sy(y))
            Mouse(V.PicCADPianta, "OnMouseUp", Sx(x), Sy(y))
        End Sub

        ' Something other than the background within one pixel of (sx, sy).
        Private Shared Function Disegnato(bmp As Bitmap, sx As Integer, sy As Integer, sfondo As Color) As Boolean
            ' Checks the 3x3 block around the pixel so a one-pixel rounding between world and
            ' screen doesn't make a drawn line look absent; the pixel must lie at least one pixel
            ' inside the bitmap.
            For dx = -1 To 1
                For dy = -1 To 1
                    If bmp.GetPixel(sx + dx, sy + dy).ToArgb() <> sfondo.ToArgb() Then Return True
                Next
            Next
            Return False
        End Function

        Private Function NuovoPunto(nome As String, x As Double, y As Double, z As Double) As CubeDoc.CubePuntoTopo
            ' Adds a named survey point with the application's default attributes, puts it on the
            ' active layer and gives it fixed coordinates.
            Dim p = Doc.GetPuntiTopo().AddNewPoint(nome)
            F.Main.ValoriDefaultPuntiTopo(p)
            p.Layer = Doc.GetActiveLayerIndex()
            p.AddFixedCoords(False, x, y, z)
            Return p
        End Function

        <Fact>
        Public Sub PlanRedrawShowsEntitiesAndLabelledPointsWhereTheyAre()
            ' Each entry is typed into the command line in turn; the empty entry ends the line
            ' after one segment.
            F.Digita("linea", "100,100", "110,105", "")
            F.Digita("cerchioce", "120,100", "3")
            F.Digita("faccia3d", "126,100", "130,100", "130,104")
            ' The 3D face gets no closing entry, so the command is reset before the point is
            ' added.
            Rito_ResettaComandi.ResettaComandi()
            NuovoPunto("PV1", 105, 95, 0)
            F.Digita("zoomli")
            Dim bmp = V.GBuffers.BufferBitmapPianta, bg = V.PicCADPianta.BackColor
            ' (105,102.5) is the midpoint of (100,100)-(110,105); (123,100) lies on the circle of
            ' centre (120,100) and radius 3; (128,102) is the midpoint of the face edge from
            ' (126,100) to (130,104).
            Assert.True(Disegnato(bmp, Sx(105), Sy(102.5), bg))
            Assert.True(Disegnato(bmp, Sx(123), Sy(100), bg))
            Assert.True(Disegnato(bmp, Sx(128), Sy(102), bg))
            Assert.True(Disegnato(bmp, Sx(105), Sy(95), bg))
            ' An empty spot near the drawing must still show the background, so the checks can't
            ' pass on a buffer that is simply filled.
            Assert.False(Disegnato(bmp, Sx(115), Sy(95), bg))
        End Sub

        <Fact>
        Public Sub ClicksInThePlanGiveTheirPointsToTheRunningCommand()
            Dim ents = Doc.GetEntDisPianta()
            ' The view is fitted first so the clicks below, one and three units from the view's
            ' lower-left limits, land inside the visible plan.
            F.Digita("zoomli")
            Dim n = ents.GetCount()
            F.Digita("linea")
            Clicca(V.R2S2D.vwpMinX + 1, V.R2S2D.vwpMinY + 1)
            Clicca(V.R2S2D.vwpMinX + 3, V.R2S2D.vwpMinY + 2)
            F.Digita("")
            Assert.Equal(n + 1, ents.GetCount())
            ' Entities are numbered from 1, so the new line is at n+1, and VertexCoords(2) is its
            ' end point.
            Dim fine = ents.EntDisPiantaByIndex(n + 1).VertexCoords(2)
            ' Clicks are rounded to whole pixels, so the picked x may be off by one pixel, which
            ' is 1/FattScreen world units.
            Dim tol = 1 / V.R2S2D.FattScreen
            Assert.InRange(fine.x, V.R2S2D.vwpMinX + 3 - tol, V.R2S2D.vwpMinX + 3 + tol)
        End Sub

        <Fact>
        Public Sub SnapFindsTheEndpointNearTheCursor()
            F.Digita("linea", "200,200", "210,200", "")
            F.Digita("zoomfi", "195,195", "215,205")
            ' Snap modes are global; they are copied, narrowed to nearest point only, and copied
            ' back after the call so later tests see the old set.
            Dim prima = CType(F.Main.Osnap.Clone(), Boolean())
            Array.Clear(F.Main.Osnap, 0, F.Main.Osnap.Length)
            F.Main.Osnap(OsnapEnum.oSnapPuntoPiuVicino) = True
            Dim i As Integer, sub_i As Integer, c As co3d, tipo As Short
            ' The cursor sits 3 pixels left of and 2 pixels below the end (210,200) on screen; the
            ' snap must still return that end exactly.
            V.CoordByOsnap(i, sub_i, c, tipo, False, New Point(Sx(210) - 3, Sy(200) + 2))
            Array.Copy(prima, F.Main.Osnap, prima.Length)
            Assert.Equal(CShort(SnapTypeEnum.PuntoPiuVicino), tipo)
            Assert.Equal(210.0, c.x, 6)
            Assert.Equal(200.0, c.y, 6)
        End Sub

        <Fact>
        Public Sub WindowSelectionSelectsWhatItCovers()
            Dim ents = Doc.GetEntDisPianta(), n = ents.GetCount()
            F.Digita("zoomfi", "295,295", "315,305")
            F.Digita("linea", "300,300", "302,301", "")
            F.Digita("linea", "310,300", "312,301", "")
            Rito_ResettaComandi.ResettaComandi()
            Dim dentro = ents.EntDisPiantaByIndex(n + 1), fuori = ents.EntDisPiantaByIndex(n + 2)
            ' The drag from (299,299) to (305,303) contains all of (300,300)-(302,301) and none of
            ' (310,300)-(312,301); with no command running it makes a window selection.
            Mouse(V.PicCADPianta, "OnMouseDown", Sx(299), Sy(299))
            Mouse(V.PicCADPianta, "OnMouseUp", Sx(305), Sy(303))
            Assert.True(dentro.Sel)
            Assert.False(fuori.Sel)
            EvidenziaSelezione.Evidenzia(F.Main.DimFontTB, F.Main.CmdIS)
        End Sub

        <Fact>
        Public Sub ZoomCommandsAndWheelChangeTheViewLimits()
            Dim r = V.R2S2D
            ' A window from (0,0) to (20,10) must be centred on y 5; only the vertical centre is
            ' checked.
            F.Digita("zoomfi", "0,0", "20,10")
            Assert.Equal(5.0, (r.vwpMinY + r.vwpMaxY) / 2, 6)
            Dim w = r.vwpMaxX - r.vwpMinX
            F.Digita("zoompi")
            Assert.True(r.vwpMaxX - r.vwpMinX < w)
            ' Two zoom-outs after one zoom-in must end wider than the width recorded before the
            ' zoom-in.
            F.Digita("zoomme", "zoomme")
            Assert.True(r.vwpMaxX - r.vwpMinX > w)
            NuovoPunto("PZ1", 500, 400, 0)
            F.Digita("zoompt", "PZ1")
            Assert.Equal(500.0, (r.vwpMinX + r.vwpMaxX) / 2, 6)
            Assert.Equal(400.0, (r.vwpMinY + r.vwpMaxY) / 2, 6)
            w = r.vwpMaxX - r.vwpMinX
            ' The pixel of (501,401) is taken before the wheel turn so it can be converted back
            ' after it.
            Dim sx0 = Sx(501), sy0 = Sy(401)
            ' A wheel step of 120 zooms in around the cursor: the view narrows while the world x
            ' under that same pixel stays 501 to one decimal place.
            Mouse(V.PicCADPianta, "OnMouseWheel", sx0, sy0, 120)
            Assert.True(r.vwpMaxX - r.vwpMinX < w)
            Assert.Equal(501.0, r.ScreenToRealX(sx0), 1)
            Dim x0 = r.vwpMinX, y0 = r.vwpMinY
            ' A drag of +50 pixels in x and -20 in y must lower both view limits, e.g. vwpMinX
            ' becomes x0 - 50/FattScreen; after x is typed no command text may be left pending.
            F.Digita("pandin")
            Mouse(V.PicCADPianta, "OnMouseDown", 100, 100)
            Mouse(V.PicCADPianta, "OnMouseMove", 150, 80)
            Mouse(V.PicCADPianta, "OnMouseUp", 150, 80)
            F.Digita("x")
            Assert.Equal(x0 - 50 / r.FattScreen, r.vwpMinX, 6)
            Assert.Equal(y0 - 20 / r.FattScreen, r.vwpMinY, 6)
            Assert.Equal("", F.Main.CmdIS.VarCmdP)
            ' The overview command toggles: the first call shows its window, the second closes it
            ' and sets the global reference to Nothing.
            F.Digita("panoramica")
            Assert.True(CubeOfficeAppCore.var_global.frm_vistapanor.Visible)
            F.Digita("panoramica")
            Assert.Null(CubeOfficeAppCore.var_global.frm_vistapanor)
            F.Digita("zoomli")
            Dim lim = Doc.Get3DLimits()
            Assert.True(r.vwpMinX <= lim.Min.x AndAlso r.vwpMaxX >= lim.Max.x)
        End Sub

        <Fact>
        Public Sub View3DProjectsEntitiesTurnsAndGivesClicksToTheCommand()
            ' Its midpoint (405,402,0) is projected below to find a pixel that must be drawn.
            F.Digita("linea", "400,400", "410,404", "")
            Dim v3 = F.Main.mCAD3DWindow
            ' The 3D window is reused when already shown, otherwise opened by command; DoEvents
            ' lets it paint before its buffer is read.
            If v3.Visible Then v3.Activate() Else F.Digita("vista3d")
            Application.DoEvents()
            F.Digita("zoomli")
            Dim r = v3.R2S3D
            ' Angles are converted with PI/200, so 200 units are half a turn; these sines and
            ' cosines are what From3Dto2DX/Y take.
            Dim s1 = Math.Sin(r.AngOriz * Math.PI / 200), c1 = Math.Cos(r.AngOriz * Math.PI / 200)
            Dim s2 = Math.Sin(r.AngVert * Math.PI / 200), c2 = Math.Cos(r.AngVert * Math.PI / 200)
            Dim o = r.OrigineVista3D
            ' The world point is made relative to the view origin, projected, then mapped to
            ' pixels with the 3D view's scale.
            Dim px = CInt(r.RealToScreenX3D(frm_CAD3D.From3Dto2DX(r.DistPtoVis, s1, s2, c1, c2, 405 - o.x, 402 - o.y, -o.z)))
            Dim py = CInt(r.RealToScreenY3D(frm_CAD3D.From3Dto2DY(r.DistPtoVis, s1, s2, c1, c2, 405 - o.x, 402 - o.y, -o.z)))
            Assert.True(Disegnato(v3.GBuffers.BufferBitmap3D, px, py, v3.GBuffers.BkColor3D))

            Dim ents = Doc.GetEntDisPianta(), n = ents.GetCount()
            v3.btnSelezione3D.Checked = True
            F.Digita("linea")
            Mouse(v3.PicCAD3D, "OnMouseDown", px, py)
            Mouse(v3.PicCAD3D, "OnMouseUp", px, py)
            F.Digita("406,390", "")
            Assert.Equal(n + 1, ents.GetCount())
            ' Precision 0 rounds both values to whole units, so the clicked start must round to
            ' (405,402).
            Assert.Equal(405.0, ents.EntDisPiantaByIndex(n + 1).VertexCoords(1).x, 0)
            Assert.Equal(402.0, ents.EntDisPiantaByIndex(n + 1).VertexCoords(1).y, 0)

            Dim w = r.MaxX3D - r.MinX3D
            ' The wheel narrows the 3D view's x range, and zoom out then widens it again.
            Mouse(v3.PicCAD3D, "OnMouseWheel", px, py, 120)
            Dim w2 = r.MaxX3D - r.MinX3D
            Assert.True(w2 < w)
            F.Digita("zoomme")
            Assert.True(r.MaxX3D - r.MinX3D > w2)
            ' The preset for the view from above sets the vertical angle to 0.
            v3.AltoToolStripMenuItem.PerformClick()
            Assert.Equal(0.0, r.AngVert)
            ' With orbit on, a 60-pixel horizontal drag must leave a non-zero horizontal angle;
            ' orbit is switched off before the check.
            v3.btnOrbita3D.Checked = True
            Mouse(v3.PicCAD3D, "OnMouseDown", 300, 300)
            Mouse(v3.PicCAD3D, "OnMouseMove", 360, 300)
            Mouse(v3.PicCAD3D, "OnMouseUp", 360, 300)
            v3.btnOrbita3D.Checked = False
            Assert.NotEqual(0.0, r.AngOriz)
        End Sub
        ' Grips with no command running: a click selects the line, a click on its end grip (on the line: the
        ' pick box must cross it) then on a place moves
        ' that end, its middle grip moves it whole, Esc drops a picked grip; a survey point's grip moves the point.
        <Fact>
        Public Sub GripsMoveAnEndTheWholeLineOrAPoint()
            F.Digita("linea", "450,300", "460,304", "")
            Rito_ResettaComandi.ResettaComandi()
            F.Digita("zoomfi", "440,290", "480,320")
            Dim l = Doc.GetEntDisPianta().EntDisPiantaByIndex(Doc.GetEntDisPianta().GetCount())
            Dim tol = 1 / V.R2S2D.FattScreen
            Clicca(455, 302)
            Assert.True(l.Sel)
            ' (459.9,303.96) lies on the line, since y = 300 + 0.4·(x - 450), close to the end
            ' (460,304), so it picks that end's grip; the next click is where the end goes.
            Clicca(459.9, 303.96) : Clicca(462, 308)
            Assert.Equal(462.0, l.VertexCoords(2).x, tol) : Assert.Equal(308.0, l.VertexCoords(2).y, tol)
            ' (456,304) is the midpoint of (450,300)-(462,308); moving it to (456,314) shifts the
            ' line by (0,10), so the start becomes (450,310).
            Clicca(456, 304) : Clicca(456, 314)
            Assert.Equal(450.0, l.VertexCoords(1).x, tol) : Assert.Equal(310.0, l.VertexCoords(1).y, tol)
            ' Near the moved end (462,318) this picks a grip without placing it, so the grip state
            ' turns non-zero.
            Clicca(461.9, 317.96)
            Assert.NotEqual(0, CInt(F.Main.TipoGrips))
            V.PicCADPianta.GetType().GetMethod("OnPreviewKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(V.PicCADPianta, {New PreviewKeyDownEventArgs(Keys.Escape)})
            Assert.Equal(0, CInt(F.Main.TipoGrips))
            Assert.False(l.Sel)
            Dim p = NuovoPunto("PG1", 470, 295, 0)
            ' The first click selects the point, the second picks its grip, the third places it at
            ' (475,300).
            Clicca(470, 295) : Clicca(470, 295) : Clicca(475, 300)
            Assert.Equal(475.0, p.Pos.x, tol) : Assert.Equal(300.0, p.Pos.y, tol)
            F.Main.ResetSelezione()
        End Sub

        ' The plan's right-click menu: the item captioned "cancel selection" clears it, the other one inverts it.
        <Fact>
        Public Sub ContextMenuCancelSelectionClearsIt()
            F.Digita("linea", "400,424", "410,424", "")
            F.Digita("linea", "400,420", "410,420", "")
            Dim ents = Doc.GetEntDisPianta(), l = ents.EntDisPiantaByIndex(ents.GetCount())
            F.Main.ResetSelezione()
            l.Sel = True
            ' The right-click handling builds the selection menu; it is closed at once and its
            ' items are clicked directly.
            F.Main.TastoDestroMouse(New MouseEventArgs(MouseButtons.Right, 1, 10, 10, 0))
            F.Main.PopMenuSelez.Close()
            Dim voci = F.Main.PopMenuSelez.Items.OfType(Of ToolStripMenuItem)()
            ' Items are matched by caption in any of the three listed languages, so the test
            ' doesn't rest on the current language.
            voci.First(Function(v) {"Annulla selezione", "Cancel selection", "Cancelar seleção"}.Contains(v.Text)).PerformClick()
            Assert.False(l.Sel)
            Assert.Equal(0, ents.CountSelected())
            ' Inverting an empty selection selects every entity, the last line included.
            voci.First(Function(v) {"Inverti selezione", "Invert selection", "Inverter seleção"}.Contains(v.Text)).PerformClick()
            Assert.True(l.Sel)
            F.Main.ResetSelezione()
        End Sub

        ' Extension snap in the turned 3D view while a line runs from (430,340): with the cursor on
        ' the segment (420,350)-(440,350) at x 432, the ray from the first point through the cursor
        ' meets the segment's line at (432,350).
        <Fact>
        Public Sub View3DExtensionSnapMeetsTheSegmentUnderTheCursor()
            F.Digita("linea", "420,350", "440,350", "")
            Dim v3 = F.Main.mCAD3DWindow
            Dim r = v3.R2S3D
            ' Angles, limits and scale are saved here and written back at the end so later tests
            ' see the view unchanged.
            Dim vista = {r.AngOriz, r.AngVert, r.MinX3D, r.MinY3D, r.MaxX3D, r.MaxY3D, r.FattScreen3D}
            ' 50 is a quarter of the 200 that the conversion treats as half a turn, so both angles
            ' are an eighth of a turn.
            r.AngOriz = 50 : r.AngVert = 50
            Dim s1 = Math.Sin(r.AngOriz * Math.PI / 200), c1 = Math.Cos(r.AngOriz * Math.PI / 200)
            Dim s2 = Math.Sin(r.AngVert * Math.PI / 200), c2 = Math.Cos(r.AngVert * Math.PI / 200)
            Dim o = r.OrigineVista3D
            Dim vx = frm_CAD3D.From3Dto2DX(r.DistPtoVis, s1, s2, c1, c2, 432 - o.x, 350 - o.y, -o.z)
            Dim vy = frm_CAD3D.From3Dto2DY(r.DistPtoVis, s1, s2, c1, c2, 432 - o.x, 350 - o.y, -o.z)
            ' A 20-unit window centred on the projection of (432,350) puts that point mid-screen;
            ' FattoreScalaPixel then recomputes the pixel scale, which RealToScreenX3D/Y3D below
            ' depend on.
            r.MinX3D = vx - 10 : r.MinY3D = vy - 10 : r.MaxX3D = vx + 10 : r.MaxY3D = vy + 10
            r.FattoreScalaPixel(r.FinX3D, r.FinY3D)
            Dim prima = CType(F.Main.Osnap.Clone(), Boolean())
            Array.Clear(F.Main.Osnap, 0, F.Main.Osnap.Length)
            F.Main.Osnap(OsnapEnum.oSnapEstensione) = True
            ' The line command is left waiting for its second point, giving the snap a first point
            ' to extend from.
            F.Digita("linea", "430,340")
            Dim i As Integer, sub_i As Integer, c As co3d, tipo As Short
            v3.CoordByOsnap3D(i, sub_i, c, tipo, False, New Point(CInt(r.RealToScreenX3D(vx)), CInt(r.RealToScreenY3D(vy))))
            Array.Copy(prima, F.Main.Osnap, prima.Length)
            r.AngOriz = vista(0) : r.AngVert = vista(1) : r.MinX3D = vista(2) : r.MinY3D = vista(3) : r.MaxX3D = vista(4) : r.MaxY3D = vista(5) : r.FattScreen3D = vista(6)
            Rito_ResettaComandi.ResettaComandi()
            Assert.Equal(CShort(OsnapEnum.oSnapEstensione), tipo)
            Assert.Equal(432.0, c.x, 0)
            Assert.Equal(350.0, c.y, 0)
        End Sub

        ' A key pressed while the plan has focus joins the text already on the command line, the caret after it.
        <Fact>
        Public Sub KeyInThePlanJoinsTheCommandLineText()
            F.Main.RigaComando.Text = "estend"
            V.PicCADPianta.GetType().GetMethod("OnPreviewKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(V.PicCADPianta, {New PreviewKeyDownEventArgs(Keys.I)})
            Assert.Equal("estendi", F.Main.RigaComando.Text)
            Assert.Equal(7, F.Main.RigaComando.SelectionStart)
            Rito_ResettaComandi.ResettaComandi()
        End Sub

        ' A new job whose only content is a terrain map: zoom to limits fits the plan to the map.
        <Fact>
        Public Sub ZoomLimitsFitsAJobWithOnlyATerrainMap()
            ' Rispondi(DialogResult.No) stays in scope only while the new job is created.
            Using Rispondi(DialogResult.No) : F.Main.NuovoLavoroSub(True) : End Using
            ' Vertices are numbered from 1, so index 0 stays empty and NumV counts the three real
            ' ones, spanning x 1000..1040 and y 2000..2030.
            Doc.GetMappeTerreno().Items.Add(New CubeDoc.CubeMappaTerreno With {.NumV = 3, .Vertici = {Nothing, New co3d(1000, 2000, 0), New co3d(1040, 2000, 0), New co3d(1040, 2030, 0)}})
            F.Digita("zoomli")
            Dim r = V.R2S2D
            Assert.True(r.vwpMinX <= 1000 AndAlso r.vwpMaxX >= 1040 AndAlso r.vwpMinY <= 2000 AndAlso r.vwpMaxY >= 2030,
                        String.Format("{0} {1} {2} {3}", r.vwpMinX, r.vwpMinY, r.vwpMaxX, r.vwpMaxY))
        End Sub

        ' Text typed while the 3D view is active is shown over the 3D image, not over a copy of the plan.
        <Fact>
        Public Sub TypingIn3DShowsTheTextOverThe3DImage()
            Dim v3 = F.Main.mCAD3DWindow
            If v3.Visible Then v3.Activate() Else F.Digita("vista3d")
            Application.DoEvents()
            F.Main.RigeneraGrafica(False)
            ' The plan's temporary buffer is painted red, so a plan copy showing through would
            ' turn the screen pixel red.
            Using g = Graphics.FromImage(V.GBuffers.BufferBitmapTemp)
                g.Clear(Color.Red)
            End Using
            Dim info = F.Main.InfoCursore
            ' Cursor information mode 2 is set only while the command text changes, then put back.
            F.Main.InfoCursore = 2
            F.Main.RigaComando.Text = "linea"
            Application.DoEvents()
            F.Main.InfoCursore = info
            ' a corner of the view away from the label (drawn beside the cursor)
            Dim c = v3.PicCAD3D.PointToClient(Cursor.Position)
            ' Picks the pixel 5 from the edge in the halves opposite the cursor, then reads that
            ' one pixel from the real screen.
            Dim px = If(c.X > v3.PicCAD3D.Width \ 2, 5, v3.PicCAD3D.Width - 5), py = If(c.Y > v3.PicCAD3D.Height \ 2, 5, v3.PicCAD3D.Height - 5)
            Dim schermo As New Bitmap(1, 1)
            Using g = Graphics.FromImage(schermo)
                g.CopyFromScreen(v3.PicCAD3D.PointToScreen(New Point(px, py)), Point.Empty, New Size(1, 1))
            End Using
            ' The expected colour is the 3D window's own temporary buffer at that pixel; text and
            ' image are reset before asserting whatever the result.
            Dim atteso = v3.GBuffers.BufferBitmapTemp.GetPixel(px, py)
            F.Main.RigaComando.Text = ""
            F.Main.RigeneraGrafica(False)
            Assert.Equal(atteso.ToArgb(), schermo.GetPixel(0, 0).ToArgb())
        End Sub

    End Class

End Namespace

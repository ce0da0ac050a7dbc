' Part of the main ribbon form: it draws rotated ellipses and their axis lines as entities in the
' active document's plan collection, opens database dialogs, forwards ribbon clicks as text
' commands through InviaComando, and runs a two-stage startup in WndProc. Both drawing methods add
' entities, put them on the layer named by LayerEll, set that layer's visibility, give every
' vertex the same Z, and finish with UpgradeBuffer. Message 1123 closes the splash screen and
' checks protection, then posts message 1124 to the same window so the release notes open in a
' later message.
Imports AppShared
Imports CubeDoc.Types
Imports System.Reflection
Imports AppSharedCS
Imports CubeOfficeAppCore
Imports AppShared.General_def
Imports CubeCustomComponents
Imports System.Drawing.Drawing2D
Imports CubeAMInterop
Imports CubeDoc


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

    ''' <summary>
    ''' Builds one polyline approximating an ellipse centred at (cx, cy) with semi-axes wid and hgt,
    ''' both multiplied by FScalaEll. It samples the parametric angle and rotates each point by
    ''' angle degrees, turning it clockwise in a Y-up frame. Example: centre at the origin, wid=10,
    ''' hgt=5, angle=90 and scale 1 make the first point (10, 0) become (0, −10).
    ''' </summary>
    Friend Sub DrawRotatedEllipse(ByVal cx As Double _
                , ByVal cy As Double _
                , ByVal wid As Double _
                , ByVal hgt As Double _
                , ByVal angle As Double _
                , ByVal Quota As Double _
                , ByVal ColoreEllisse As Short _
                , ByVal LayerEll As String _
                , ByVal FScalaEll As Double _
                , ByVal EllissiAttive As Boolean)
        Dim cInterDegArco As Double
        Dim i As Double
        Dim x As Double
        Dim y As Double
        Dim X1 As Double
        Dim Y1 As Double
        Dim mCount As Integer
        Dim t() As Double
        Dim t1() As Double
        Dim ang_cos As Double
        Dim ang_sin As Double

        Dim mOggetto As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim mEntDisPianta As CubeDoc.CubeEntDisPianta = mOggetto.GetEntDisPianta

        mCount = mEntDisPianta.GetCount()

        Dim mEntita As Disegno = mEntDisPianta.AddNewEntityOfType_AutoUID(EntityTypeEnum.GEoPolyline)
        mEntita.Layer = InOutData.LayerByName(LayerEll, True, False)
        mOggetto.GetLayers.LayerByName(LayerEll).Visibile = EllissiAttive
        mEntita.Colore = ColoreEllisse
        mEntita.TipoLin = 0
        mEntita.Spessore = 1
        mEntita.Flags = 1

        angle = angle * Math.PI / 180.0

        'SI CALCOLANO IL SENO E IL COSENO FUORI ITERAZIONE

        ang_sin = Math.Sin(angle)
        ang_cos = Math.Cos(angle)

        ' 7.2° per step gives 50 steps per full turn.
        cInterDegArco = 7.2
        cInterDegArco = cInterDegArco * Math.PI / 180

        i = 0

        'CALCOLO DEL PRIMO VERTICE
        X1 = wid * Math.Cos(i) * FScalaEll
        Y1 = hgt * Math.Sin(i) * FScalaEll

        'ROTAZIONE DEL PUNTO ANGOLO rho
        x = cx + X1 * ang_cos + Y1 * ang_sin
        y = cy - X1 * ang_sin + Y1 * ang_cos

        ' The arrays start at index 1, matching the 1-based vertex indices passed to
        ' SetVertexX/Y/Z; element 0 is never read.
        mCount = 1

        ReDim Preserve t(mCount)
        ReDim Preserve t1(mCount)

        t(mCount) = x
        t1(mCount) = y

        ' i is summed in floating point, so the loop runs about 50 times and the final point falls
        ' on or very near the first one, closing the outline; rounding decides the exact vertex
        ' count.
        Do Until i >= 6.283185307179586

            i += cInterDegArco
            X1 = wid * Math.Cos(i) * FScalaEll
            Y1 = hgt * Math.Sin(i) * FScalaEll

            x = cx + X1 * ang_cos + Y1 * ang_sin
            y = cy - X1 * ang_sin + Y1 * ang_cos

            mCount += 1
            ReDim Preserve t(mCount)
            ReDim Preserve t1(mCount)

            t(mCount) = x
            t1(mCount) = y
        Loop


        mEntita.SetVertexCount(mCount, False)

        For w As Integer = 1 To mCount
            mEntita.SetVertexX(w, t(w))
            mEntita.SetVertexY(w, t1(w))
            ' Every vertex gets the same Z, so the ellipse lies flat at height Quota.
            mEntita.SetVertexZ(w, Quota)
        Next
        UpgradeBuffer(mEntita)
Esci:
        t = Nothing
        t1 = Nothing
    End Sub

    ''' <summary>
    ''' Adds two dashed lines through (cx, cy): the first reaches wid·FscalaEll each way at angle,
    ''' the second hgt·FscalaEll each way at angle + 90. Directions are measured clockwise from +Y
    ''' because X uses sine and Y uses cosine. With angle = 0 and scale 1, the lines run from (cx,
    ''' cy + wid) to (cx, cy − wid) and from (cx + hgt, cy) to (cx − hgt, cy).
    ''' </summary>
    Friend Sub LineeAssiEllisse(ByVal cx As Double, ByVal cy As Double, ByVal wid As Double, ByVal hgt As Double, ByVal angle As Double, ByVal quota As Double, ByVal ColoreAssi As Int16, ByVal LayerEll As String, ByVal FscalaEll As Double, ByVal EllissiAttive As Boolean)
        Dim coseno, seno As Double
        Dim mOggetto As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim mEntDisPianta As CubeDoc.CubeEntDisPianta = mOggetto.GetEntDisPianta
        Dim LineaAsse As Disegno = mEntDisPianta.AddNewEntityOfType_AutoUID(EntityTypeEnum.GeoLine)
        LineaAsse.Layer = InOutData.LayerByName(LayerEll, True, False)
        ' Visibility is set only here; the second line goes on the same layer.
        mOggetto.GetLayers.LayerByName(LayerEll).Visibile = EllissiAttive
        LineaAsse.Colore = ColoreAssi
        LineaAsse.TipoLin = 2
        LineaAsse.Spessore = 1
        Dim vertici As Integer = 2
        LineaAsse.SetVertexCount(vertici, False)
        Dim gradi As Double = angle
        coseno = Math.Cos(gradi * Math.PI / 180)
        seno = Math.Sin(gradi * Math.PI / 180)
        LineaAsse.SetVertexX(1, cx + wid * seno * FscalaEll)
        LineaAsse.SetVertexY(1, cy + wid * coseno * FscalaEll)
        LineaAsse.SetVertexZ(1, quota)
        ' Adding 180° negates both sine and cosine, so the second endpoint mirrors the first
        ' through the centre.
        gradi = gradi + 180
        ' Sin and cos do not need this wrap; it only keeps gradi inside 0–360.
        If gradi >= 360 Then
            gradi = gradi - 360
        End If
        coseno = Math.Cos(gradi * Math.PI / 180)
        seno = Math.Sin(gradi * Math.PI / 180)
        LineaAsse.SetVertexX(2, cx + wid * seno * FscalaEll)
        LineaAsse.SetVertexY(2, cy + wid * coseno * FscalaEll)
        LineaAsse.SetVertexZ(2, quota)
        UpgradeBuffer(LineaAsse)
        LineaAsse = mEntDisPianta.AddNewEntityOfType_AutoUID(EntityTypeEnum.GeoLine)
        LineaAsse.Layer = InOutData.LayerByName(LayerEll, True, False)
        LineaAsse.Colore = ColoreAssi
        LineaAsse.TipoLin = 2
        LineaAsse.Spessore = 1
        LineaAsse.SetVertexCount(vertici, False)
        gradi = angle + 90
        If gradi >= 360 Then
            gradi = gradi - 360
        End If
        coseno = Math.Cos(gradi * Math.PI / 180)
        seno = Math.Sin(gradi * Math.PI / 180)
        LineaAsse.SetVertexX(1, cx + hgt * seno * FscalaEll)
        LineaAsse.SetVertexY(1, cy + hgt * coseno * FscalaEll)
        LineaAsse.SetVertexZ(1, quota)
        gradi = gradi + 180
        If gradi >= 360 Then
            gradi = gradi - 360
        End If
        coseno = Math.Cos(gradi * Math.PI / 180)
        seno = Math.Sin(gradi * Math.PI / 180)
        LineaAsse.SetVertexX(2, cx + hgt * seno * FscalaEll)
        LineaAsse.SetVertexY(2, cy + hgt * coseno * FscalaEll)
        LineaAsse.SetVertexZ(2, quota)
        UpgradeBuffer(LineaAsse)
    End Sub

    Public Sub FormazioneDB() Implements RitoInterfaceDef.FormazioneDB
        Dim mForm As New GestioneDB.frm_GisAttributes
        ' "Data" is appended directly to mStrDataFolder, with no separator added.
        mForm.GetDataFolder = mStrDataFolder + "Data"
        mForm.ShowDialog()

    End Sub
    Public Sub CaricaModificaDB() Implements RitoInterfaceDef.CaricaModificaDB
        Dim mForm As GestioneDB.frm_SelezionaSchede
        mForm = New GestioneDB.frm_SelezionaSchede
        mForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' These handlers send command text looked up by numeric id from MsgLoaderImp, so the command
    ''' sent depends on the loaded message table.
    ''' </summary>
    Private Sub RibbonCalcoloVolumi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonCalcoloVolumi.Click
        InviaComando(CubeOfficeAppCore.MsgLoaderImp.GetMsg(100053), False)
    End Sub

    ''' <summary>
    ''' This sub has no Handles clause, so it runs only if AddHandler attaches it to an event.
    ''' </summary>
    Private Sub imp_Rito_RibbonButtonStaticoMultipla_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        InviaComando(CubeOfficeAppCore.MsgLoaderImp.GetMsg(2625), False)
    End Sub

    Private Sub imp_Rito_RibbonButtonCalcoloRete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        InviaComando(CubeOfficeAppCore.MsgLoaderImp.GetMsg(2605), False)
    End Sub

    Private Sub RibbonButtonPTtoGPS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPTtoGPS.Click
        InviaComando(CubeOfficeAppCore.MsgLoaderImp.GetMsg(30114), True)
    End Sub

    Private Sub RibbonButtonPTopo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPTopo.Click
        InviaComando("ptatopo", True)
    End Sub

    Private Sub RibbonButtonConverCoord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonConverCoord.Click
        InviaComando(CubeOfficeAppCore.MsgLoaderImp.GetMsg(2545), False)
    End Sub

    Private Sub RibbonButtonGestioneDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonGestioneDB.Click
        InviaComando(MsgLoaderImp.GetMsg(2604), False)
    End Sub

    Private Sub RibbonButtonCaricaDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCaricaDB.Click
        InviaComando(MsgLoaderImp.GetMsg(26040), False)
    End Sub

    Protected Overrides Sub WndProc(ByRef recWinMessage As Message)

        If recWinMessage.Msg = 1123L Then

            Try
                ' The splash screen may belong to another thread, so when InvokeRequired is true,
                ' Close runs through Invoke.
                If Not (IsNothing(frm_splash)) AndAlso frm_splash.Visible Then
                    Dim mInvoker As System.Windows.Forms.MethodInvoker
                    If My.Application.SplashScreen.InvokeRequired Then
                        mInvoker = AddressOf My.Application.SplashScreen.Close
                        My.Application.SplashScreen.Invoke(mInvoker)
                    Else
                        My.Application.SplashScreen.Close()
                    End If
                End If
                If ModuleAppID.isCubeManager Then
                    ' A non-zero result posts message 16 to this window and skips the rest of
                    ' startup; a zero result goes on to focus, command-line handling and the
                    ' follow-up message.
                    If CubeMgrProt.CheckProtCubeManager(False) <> 0 Then
                        AppSharedCS.WinAPI.PostMessageA(Handle, 16UI, IntPtr.Zero, IntPtr.Zero)
                    Else
                        mCAD2DWindow.PicCADPianta.Focus()
                        HandleCommandLineParams()
                        ' PostMessageA only queues the message, so the release-notes stage runs
                        ' after this message has been fully handled.
                        AppSharedCS.WinAPI.PostMessageA(Handle, 1124UI, IntPtr.Zero, IntPtr.Zero)
                    End If
                End If
            Catch ex As Exception
                ' Any exception during startup ends the process at once with exit code -1.
                System.Environment.Exit(-1)
            End Try

        ElseIf recWinMessage.Msg = 1124L Then
            Try
                If Not My.Settings.ReleaseNotesAlreadyShown Then
                    ' The flag is saved before the notes open, so a failure while showing them
                    ' does not bring them back on the next start; such exceptions are swallowed.
                    My.Settings.ReleaseNotesAlreadyShown = True
                    My.Settings.Save()
                    RibbonOrbRelNotes_Click(RibbonOrbRelNotes, Nothing)
                End If

            Catch ex As Exception
            End Try
        End If

        ' Both custom messages, like all others, still reach the base handler.
        MyBase.WndProc(recWinMessage)
    End Sub


End Class

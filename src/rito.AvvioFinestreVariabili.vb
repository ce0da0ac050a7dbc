' Starts and shuts down the main ribbon MDI form. At startup it copies resource files listed in
' initfile.lst from the data folder into the resource folder, creates four hidden child windows
' (3D, 2D, fieldbook, coordinate table) and resets global drawing, dimension and grid defaults. It
' also creates a fresh document with a base section and colours the status labels from the current
' toggles. Each child window reports its creation, close requests and final closing to its own
' handler, which keeps the matching window field up to date, and getActiveWindow maps the active
' MDI child back to an enum value. On closing it asks about unsaved work, closes the children,
' releases bitmaps, the undo buffer and the temp folder, and then saves the unit settings.
Imports CubePCLCoreInterop
Imports CubeOfficeAppCore.AppWindowIDs
Imports System.IO.Path
Imports CubeDoc
Imports CubeOfficeAppCore
Imports AppShared
Imports AppSharedCS


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

    ''' <summary>
    ''' Reads initfile.lst one line at a time. A "D" entry creates that subfolder under the resource
    ''' folder. An "F" entry copies a file, or every file matching a wildcard, from the data folder.
    ''' If the list is missing, the user is warned and the application ends.
    ''' </summary>
    Private Sub VerificaFileUtente()
        Dim pathsrc As String
        pathsrc = mStrDataFolder
        ' La cartella ResFolder esiste già nel caso della versione web, viene creata in
        ' inizializzaVarPath ma non in altri casi
        If Not System.IO.Directory.Exists(mStrResFolder) Then
            System.IO.Directory.CreateDirectory(mStrResFolder)
        End If
        ' The folder strings are joined directly to file names, so mStrDataFolder and
        ' mStrResFolder must already end with a path separator.
        If IO.File.Exists(mStrDataFolder & "initfile.lst") Then
            Dim SR0 As New System.IO.StreamReader(mStrDataFolder & "initfile.lst", System.Text.Encoding.Default)
            Try
                While SR0.EndOfStream = False
                    Dim L0 As String
                    L0 = SR0.ReadLine
                    ' After the split on ";", StrEstr(0) holds the entry kind, StrEstr(1) a path
                    ' relative to the data folder and StrEstr(2) an optional "fc" flag that forces
                    ' the copy.
                    estrai(";", L0)
                    If StrEstr(0) = "D" Then
                        If Not System.IO.Directory.Exists(mStrResFolder & StrEstr(1)) Then
                            System.IO.Directory.CreateDirectory(mStrResFolder & StrEstr(1))
                        End If
                    ElseIf StrEstr(0) = "F" Then
                        'Controllo se è presente il carattere jolly
                        If StrEstr(1).Contains("*") Then
                            ' The pattern is searched relative to pathsrc, so a leading separator
                            ' is removed first.
                            If StrEstr(1).StartsWith("/") Or StrEstr(1).StartsWith("\") Then StrEstr(1) = StrEstr(1).Substring(1)
                            Dim stringheFiles() As String
                            ' GetFiles searches only the folder named in the pattern, not its
                            ' subfolders. The copy below keeps only the file name, so
                            ' "F;sub\*.dat" puts sub\a.dat at the root of the resource folder as
                            ' a.dat.
                            stringheFiles = System.IO.Directory.GetFiles(pathsrc, StrEstr(1))
                            For Each sFile As String In stringheFiles
                                Dim fi As System.IO.FileInfo = New System.IO.FileInfo(sFile)
                                ' Wildcard matches always overwrite. A plain entry is copied only
                                ' when the target is missing or the third field is "fc".
                                fi.CopyTo(mStrResFolder + fi.Name, True)
                            Next
                        ElseIf Not System.IO.File.Exists(mStrResFolder & StrEstr(1)) Or StrEstr(2) = "fc" Then
                            'Controllo se è necessario forzare la copia
                            System.IO.File.Copy(pathsrc & StrEstr(1), mStrResFolder & StrEstr(1), True)
                        End If
                    End If
                End While
            Catch ex As Exception
                ' An exception stops the loop, so the remaining lines are skipped. The reader is
                ' still closed because Close comes after the Try block.
                MessageBox.Show(MsgLoaderImp.GetMsg(454) & vbNewLine & ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            SR0.Close()
            SR0.Dispose()
        Else
            ' End stops the process at once, so none of the startup steps after this call run.
            MessageBox.Show(MsgLoaderImp.GetMsg(459), MsgLoaderImp.GetMsg(460), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End
        End If
    End Sub

    ''' <summary>
    ''' Each child is created hidden with AllowClose False, so a user close arrives at its handler
    ''' as uaeidCloseForm and only hides the window. Both CAD windows share fCAD, and every window
    ''' gets a delegate so it can report its lifecycle back to this form.
    ''' </summary>
    Private Sub CreateInitialWindows()
        'finestra 3D
        mCAD3DWindow = New frm_CAD3D(Me, fCAD, AddressOf Me.HandleCAD3DUserAction)

        mCAD3DWindow.MdiParent = Me
        mCAD3DWindow.AllowClose = False
        mCAD3DWindow.Visible = False

        ' The button starts unchecked because clicking it later sets its state together with the
        ' window's visibility.
        btnV3D.Checked = False 'Il click assegna lo stato button

        'Finestra 2D
        mCAD2DWindow = New frm_CAD2D(Me, fCAD, AddressOf Me.HandleCAD2DUserAction)
        mCAD2DWindow.MdiParent = Me
        mCAD2DWindow.AllowClose = False
        mCAD2DWindow.Visible = False

        btnPianta.Checked = False 'Il click assegna lo stato button

        'finestra fieldbook
        mFieldbookWindow = New CubeOfficeAppCore.FbookEditor(AddressOf Me.HandleFBWndUserAction)
        mFieldbookWindow.MdiParent = Me
        mFieldbookWindow.AllowClose = False
        mFieldbookWindow.Visible = False

        btnFBook.Checked = False 'Il click assegna lo stato button

        'finestra table coordinate
        mTablePointView = New CubeOfficeAppCore.frm_Modeless_TabCoord(AddressOf Me.TBWndUserAction)
        mTablePointView.MdiParent = Me
        mTablePointView.AllowClose = False
        mTablePointView.Visible = False

        BtnTablePunti.Checked = False

        'Settaggio variabili globali temporanee per compatibilità col vecchio codice
        CmdExternalData.CAD2D = mCAD2DWindow
        ' Must run after both CAD windows exist, because it reads their R2S2D/R2S3D and GBuffers
        ' objects.
        CmdExternalData.CAD3D = mCAD3DWindow
        CmdExternalData.R2S2D = mCAD2DWindow.R2S2D
        CmdExternalData.R2S3D = mCAD3DWindow.R2S3D
        CmdExternalData.GBuffers2D = mCAD2DWindow.GBuffers
        CmdExternalData.GBuffers3D = mCAD3DWindow.GBuffers

    End Sub

    ''' <summary>
    ''' AllowClose is set to True first so that Close really closes the window instead of being
    ''' turned into a hide. Any exception is swallowed, and in that case the windows after the
    ''' failing one are left open.
    ''' </summary>
    Private Sub CloseInitialWindows()
        Try
            If Not IsNothing(mCAD3DWindow) Then
                mCAD3DWindow.AllowClose = True
                mCAD3DWindow.Close()

                ' Close can raise uaeidFormClosed, whose handler sets the field to Nothing, so the
                ' field is checked again before Dispose.
                If Not IsNothing(mCAD3DWindow) Then
                    mCAD3DWindow.Dispose()
                    mCAD3DWindow = Nothing
                End If
            End If

            If Not IsNothing(mCAD2DWindow) Then
                mCAD2DWindow.AllowClose = True
                mCAD2DWindow.Close()

                If Not IsNothing(mCAD2DWindow) Then
                    mCAD2DWindow.Dispose()
                    mCAD2DWindow = Nothing
                End If
            End If

            If Not IsNothing(mFieldbookWindow) Then
                mFieldbookWindow.AllowClose = True
                mFieldbookWindow.Close()

                If Not IsNothing(mFieldbookWindow) Then
                    mFieldbookWindow.Dispose()
                    mFieldbookWindow = Nothing
                End If
            End If

            If Not IsNothing(mTablePointView) Then
                mTablePointView.AllowClose = True
                mTablePointView.Close()

                If Not IsNothing(mTablePointView) Then
                    mTablePointView.Dispose()
                    mTablePointView = Nothing
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Matches the active MDI child by reference against the four window fields. Any other child,
    ''' or no child at all, gives wndNOOP.
    ''' </summary>
    Friend Function getActiveWindow() As ActiveWindowEnum
        Dim activeForm As Form = Me.ActiveMdiChild

        If Not IsNothing(activeForm) Then
            If ReferenceEquals(activeForm, mCAD2DWindow) Then
                Return ActiveWindowEnum.wndCAD2D
            ElseIf ReferenceEquals(activeForm, mCAD3DWindow) Then
                Return ActiveWindowEnum.wndCAD3D
            ElseIf ReferenceEquals(activeForm, mFieldbookWindow) Then
                Return ActiveWindowEnum.wndFBOOK
            ElseIf ReferenceEquals(activeForm, mTablePointView) Then
                Return ActiveWindowEnum.wndTPOINT
            Else
                Return ActiveWindowEnum.wndNOOP
            End If
        Else
            Return ActiveWindowEnum.wndNOOP
        End If
    End Function

    ''' <summary>
    ''' Passing wndNOOP returns True when none of the four known windows is active.
    ''' </summary>
    Friend Function isActiveWindow(ByVal wndId As ActiveWindowEnum) As Boolean
        Return getActiveWindow() = wndId
    End Function

    Friend Function isActiveWindow(ByVal wndId1 As ActiveWindowEnum, _
                                   ByVal wndId2 As ActiveWindowEnum) As Boolean
        Dim wCurr As ActiveWindowEnum = getActiveWindow()
        ' Or does not short-circuit, but both operands are plain comparisons, so this has no side
        ' effects.
        Return (wCurr = wndId1) Or (wCurr = wndId2)
    End Function

    Friend Function isActiveWindow(ByVal wndId1 As ActiveWindowEnum, _
                                   ByVal wndId2 As ActiveWindowEnum, _
                                   ByVal wndId3 As ActiveWindowEnum) As Boolean
        Dim wCurr As ActiveWindowEnum = getActiveWindow()
        Return (wCurr = wndId1) Or (wCurr = wndId2) Or (wCurr = wndId3)
    End Function

    ''' <summary>
    ''' FormCreated stores the form, CloseForm hides it, unchecks its ribbon button and re-lays out
    ''' the children, and FormClosed clears the field. The 2D, fieldbook and table handlers below
    ''' follow the same pattern with their own fields and buttons.
    ''' </summary>
    Private Sub HandleCAD3DUserAction(ByVal form As frm_CAD3D, _
                                      ByVal eventId As CAD3DUserActionEventId, _
                                      ByVal param As Object)
        Select Case eventId

            Case CAD3DUserActionEventId.uaeidFormCreated
                mCAD3DWindow = form

            Case CAD3DUserActionEventId.uaeidCloseForm
                ' Hiding keeps the window and its state alive so the ribbon button can show it
                ' again.
                form.Hide()
                btnV3D.Checked = False
                Me.SistemaLayoutFin()

            Case CAD3DUserActionEventId.uaeidFormClosed
                ' Clearing the field makes getActiveWindow and CloseInitialWindows treat this
                ' window as gone.
                mCAD3DWindow = Nothing
        End Select

    End Sub

    Private Sub HandleCAD2DUserAction(ByVal form As frm_CAD2D, _
                                      ByVal eventId As CAD2DUserActionEventId, _
                                      ByVal param As Object)
        Select Case eventId

            Case CAD2DUserActionEventId.uaeidFormCreated
                mCAD2DWindow = form

            Case CAD2DUserActionEventId.uaeidCloseForm
                form.Hide()
                btnPianta.Checked = False 'Il click assegna lo stato button
                Me.SistemaLayoutFin()

            Case CAD2DUserActionEventId.uaeidFormClosed
                mCAD2DWindow = Nothing

        End Select

    End Sub

    Private Sub HandleFBWndUserAction(ByVal form As FbookEditor, _
                                      ByVal eventId As FBWndUserActionEventId, _
                                      ByVal param As Object)
        Select Case eventId

            Case FBWndUserActionEventId.uaeidFormCreated
                mFieldbookWindow = form

            Case FBWndUserActionEventId.uaeidCloseForm
                form.Hide()
                btnFBook.Checked = False 'Il click assegna lo stato button
                Me.SistemaLayoutFin()

            Case FBWndUserActionEventId.uaeidFormClosed
                mFieldbookWindow = Nothing

        End Select

    End Sub

    Private Sub TBWndUserAction(ByVal form As CubeOfficeAppCore.frm_Modeless_TabCoord, _
                                ByVal eventID As CubeOfficeAppCore.TBWndUserActionEventId, _
                                ByVal param As Object)
        Select Case eventID
            Case CubeOfficeAppCore.TBWndUserActionEventId.uaeidFormCreated
                mTablePointView = form

            Case CubeOfficeAppCore.TBWndUserActionEventId.uaeidCloseForm
                form.Hide()
                BtnTablePunti.Checked = False
                Me.SistemaLayoutFin()

            Case CubeOfficeAppCore.TBWndUserActionEventId.uaeidFormClosed
                mTablePointView = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Takes the grid extents from the 2D viewport when that window exists, and uses ±10 otherwise.
    ''' Lengths are divided by UniMisDist, but font sizes and colour indexes are not. For example,
    ''' with UniMisDist 2, ParamPassoX is 50 and ParamMargineBasso is 10.
    ''' </summary>
    Private Sub UnitàMisuraDefault()
        ' Setta le unità di misura di Default
        'Grid
        If Not IsNothing(mCAD2DWindow) Then
            With mCAD2DWindow.R2S2D
                var_global.ParamMaxX = .vwpMaxX
                var_global.ParamMaxY = .vwpMaxY
                var_global.ParamMinX = .vwpMinX
                var_global.ParamMinY = .vwpMinY
            End With
        Else
            var_global.ParamMaxX = 10
            var_global.ParamMaxY = 10
            var_global.ParamMinX = -10
            var_global.ParamMinY = -10
        End If
        var_global.Parametratura = 1 'Lineare
        var_global.ParamCroce = 5 / UniMisDist
        var_global.ParamTacca = 2.5 / UniMisDist
        var_global.ParamScriveSuParametri = True
        var_global.ParamNomeLayer = "RefGrid"
        var_global.ParamLayer = 1

        var_global.ParamNomeFont = "Arial"
        var_global.ParamDmFont = 5
        var_global.ParamPassoX = 100 / UniMisDist
        var_global.ParamOnOff = False
        var_global.ParamMargine = 5 / UniMisDist
        var_global.ParamScriveSuAngoli = True
        var_global.ParamDmFontAngoli = 3
        var_global.ParamNomeFontAngoli = "Arial"
        var_global.ParamBordoEsterno = True
        var_global.ParamMargineSinistro = 10 / UniMisDist
        var_global.ParamMargineDestro = 10 / UniMisDist
        var_global.ParamMargineBasso = 20 / UniMisDist
        var_global.ParamMargineAlto = 10 / UniMisDist
        var_global.ParamTracciaScala = True
        var_global.ParamScalaDisegno = 1000
        var_global.ParamDmFontScala = 10
        var_global.ParamNomeFontScala = "Arial"
        var_global.ParamColoreRiquadro = 7
        var_global.ParamColoreAngoli = 7
        var_global.ParamColoreScala = 7
        var_global.ParamColoreBordo = 7
        var_global.ParamColoreCoord = 7
        var_global.ParamSpessore = 2

        ' VariabiliDefault calls CalcCurve.ResetToDefaults after this method, so any values that
        ' reset sets replace these zeros.
        CalcCurve.EquidistanzaNormali = 0
        CalcCurve.EquidistanzaPrincipali = 0
    End Sub

    ''' <summary>
    ''' Resets the editing, dimension and section globals, applies the grid defaults part of the way
    ''' through, closes any open panoramic view form and reloads the fieldbook schema variables from
    ''' settings.
    ''' </summary>
    Private Sub VariabiliDefault()
        var_globalGPS.FattoMinMax = False
        var_globalGPS.ContaRiserva = 0
        MinXSez = -10
        MinYSez = -10
        MaxXSez = 10
        MaxYSez = 10
        RotazAssi = 0
        IconaAssi = True
        Elevazione = 0
        ' π/4 radians, that is 45 degrees.
        PassoPuntPolare = 0.7853982  'rad45
        PuntPolare = False
        Ortho = False
        UniMisAngle = 0

        ' The string is compared with 0 through Visual Basic's implicit conversion, so a scale of
        ' 0 becomes 200 and any other value is kept. CharFact is then copied from the result.
        If ScalaPianta.ToString.Trim = 0 Then ScalaPianta = 200
        NascondiFacce3D = False 'Variabile che determina lo stato di visualizzazione delle facce 3D
        var_global.CharFact = ScalaPianta
        SpessoriVideo = False
        RasterBordo = True
        TriangleFill = True
        var_global.SistCat = False
        var_global.Salvato = True 'Variabile che controlla se il dis è stato salvato.. Se no chiede
        var_global.FileThpAperto = ""

        AspettaStringa = False 'Flag che sta ad indicare che è richiesto inserimento di un testo
        NoRegenGr = False 'Variabile che determina se fare regen dopo una modifica riguardante i grip
        DMOffSet1 = 1 ' Setta le variabili per le quote
        DMOffSet2 = 0.5
        DMTipoSimb = 1
        DMPrec = 2
        DMSopprimi = 0
        DMFont = "Tahoma"
        DMSimb = 0.4
        DMHText = 3
        DMPrefix = ""
        DMSuffix = ""
        DMPosQt = 0
        DMSimbQt = 2
        DMTpSimbQt = 1
        UnitàMisuraDefault()
        ModoQuota = 0
        ElemVista = 0
        idSezAttiva = -1
        ' Slots 1 to 3 get 1, 2 and 3, and slots 4 to 8 get 0. Slot 0 is left unchanged.
        PosFincSez(1) = 1
        PosFincSez(2) = 2
        PosFincSez(3) = 3
        PosFincSez(4) = 0
        PosFincSez(5) = 0
        PosFincSez(6) = 0
        PosFincSez(7) = 0
        PosFincSez(8) = 0
        PtModoRil = False
        PtDimEtic = 11
        ' The form is closed and disposed before the reference is dropped, so no stale panoramic
        ' window survives the reset.
        If Not IsNothing(var_global.frm_vistapanor) Then
            var_global.frm_vistapanor.Close()
            var_global.frm_vistapanor.Dispose()
            var_global.frm_vistapanor = Nothing
        End If
        var_global.VistaPanoramica = False

        ' Turns the schema off, empties it and then reloads its variables. VariabiliDiPartenza
        ' repeats the same three steps.
        mSchemaLibretto.schemaLibrettoOn = False
        mSchemaLibretto.Clear()
        mSchemaLibretto.variabiliSchemaLibretto.LoadFromSettings(My.Settings)

        CalcCurve.ResetToDefaults()
    End Sub

    ''' <summary>
    ''' Creates and activates a new document with layer 0, empties the global arrays, makes layer
    ''' index 1 active and adds a base section with id 1 as the active one. It then loads the
    ''' LineCad functions.
    ''' </summary>
    Private Sub VariabiliDiPartenza()
        'creazine del documento
        Dim vOptions As New CubeDoc.CubeDocument.CreateCubeDocumentOptions
        vOptions.createLayer0 = True

        var_global.createAndActivateDocument(vOptions)

        'Array primo punto progetto.....  Il primo indice nullo 
        Dim ActiveDoc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim layers As CubeDoc.CubeLayers = ActiveDoc.GetLayers()
        Dim progsez As CubeDoc.CubeProgettiSez = ActiveDoc.GetProgSez()

        ' ReDim with 0 throws away the old contents and leaves a single slot at index 0, which
        ' stays unused. Data therefore starts at index 1.
        ReDim var_globalGPS.GPSDataBase(0)
        ReDim var_globalGPS.GPSPhoto(0)
        ReDim DistProgSez(0)
        ReDim QtSez(0)
        ReDim NomiPSez(0)
        ReDim ZLivellette(0)
        ReDim idxLivellette(0)

        layers.SetActiveLayerIndex(1)

        'Sezione Base
        Dim sezBase As CubeDoc.CubeProgSez = progsez.AddNewProgSez()

        sezBase.Nome = MsgLoaderImp.GetMsg(461)
        sezBase.Tipo = 1
        sezBase.id = 1
        sezBase.Aree = True
        sezBase.DistParz = True
        sezBase.DistProg = False
        sezBase.QRosse = True
        sezBase.QProgetto = False
        sezBase.Pend = False
        sezBase.Disliv = False
        ' The id activated here must match sezBase.id above. Changing one means changing the
        ' other.
        progsez.SetIdProgSezAttivo(1)


        mSchemaLibretto.schemaLibrettoOn = False
        mSchemaLibretto.Clear()
        mSchemaLibretto.variabiliSchemaLibretto.LoadFromSettings(My.Settings)

        GetLineCAD() ' Istanzio le funzioni PD di LineCad
    End Sub

    ''' <summary>
    ''' Each toggle label is drawn dark with light text when its flag is on and in standard colours
    ''' when it is off. The labels reflect the globals as they are at call time, so the defaults
    ''' must be set before this runs.
    ''' </summary>
    Private Sub LayoutByVariabili()
        ' LAYOUT parte bassa
        If var_global.ParamOnOff = True Then
            lblOpParam.BackColor = System.Drawing.SystemColors.ControlDarkDark
            lblOpParam.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Else
            lblOpParam.BackColor = System.Drawing.SystemColors.Control
            lblOpParam.ForeColor = System.Drawing.SystemColors.ControlText
        End If
        If Ortho = False Then
            LblOrto.BackColor = System.Drawing.SystemColors.Control
            LblOrto.ForeColor = Drawing.SystemColors.ControlText
        Else
            LblOrto.BackColor = System.Drawing.SystemColors.ControlDarkDark
            LblOrto.ForeColor = Drawing.SystemColors.ControlLightLight
        End If
        If SnapOggetto = False Then
            LblOsnap.BackColor = System.Drawing.SystemColors.Control
            LblOsnap.ForeColor = Drawing.SystemColors.ControlText
        Else
            LblOsnap.BackColor = System.Drawing.SystemColors.ControlDarkDark
            LblOsnap.ForeColor = Drawing.SystemColors.ControlLightLight
        End If
        If PuntPolare = False Then
            LblPolar.BackColor = System.Drawing.SystemColors.Control
            LblPolar.ForeColor = Drawing.SystemColors.ControlText
        Else
            LblPolar.BackColor = System.Drawing.SystemColors.ControlDarkDark
            LblPolar.ForeColor = Drawing.SystemColors.ControlLightLight
        End If
        If SpessoriVideo = False Then
            lblSpessVideo.BackColor = System.Drawing.SystemColors.Control
            lblSpessVideo.ForeColor = Drawing.SystemColors.ControlText
        Else
            lblSpessVideo.BackColor = System.Drawing.SystemColors.ControlDarkDark
            lblSpessVideo.ForeColor = Drawing.SystemColors.ControlLightLight
        End If
        SetTextLbl(LblUniMis, UniMisDist)
        ' Elevazione is stored in meters and shown in the local unit with var_global.dec_coord
        ' decimals.
        LblElev.Text = MsgLoaderImp.GetMsg(236) & ValueFromMeterToLocalUnit(Elevazione, var_global.dec_coord, 0) 'Elevazione

        RibbonCheckBoxFbSchemaOnOff.Checked = False
    End Sub

    ''' <summary>
    ''' The order matters: messages and product name come first, then the working folder, then
    ''' project management, and then the branch for the loading mode. Each branch posts a message to
    ''' this window. PostMessageA only queues it, so its handling runs after Load has returned.
    ''' </summary>
    Private Sub imp_Rito_Load(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs)

        Me.Cursor = Cursors.WaitCursor 'Funzione che cambia stato al cursore del MOUSE
        ApplicaMessaggi() 'Applica messaggi alle voci di menu
        AppStartup.NomeProdotto = MsgLoaderImp.GetMsg(656) 'Custom
        If CubeDoc.ModuleAppID.isCubeLink Then
            FunzioniLink(False)
            AppStartup.NomeProdotto = MsgLoaderImp.GetMsg(425) 'Link
        End If

        Italiano_Altro() ' Gestione della traduzione del solo docuemnto
        ProgBar.Value = 0
        ProgBar.Visible = False

        var_global.CartellaLavoroAttuale = My.Settings.CartellaLavoroAttuale

        ' If the saved working folder no longer exists, the user's Documents folder is used for
        ' this session.
        If Not System.IO.Directory.Exists(var_global.CartellaLavoroAttuale) Then
            var_global.CartellaLavoroAttuale =
                    System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            My.Settings.Save()
        End If

        AggiornaGestioneProgetto()
        'Gestione variabili necessarie al post Loading...
        If CubeDoc.ModuleAppID.isCubeManager Then
            CubeMgrProt.ProtInit() 'Popola le varibili globali protezioni
            ' In the Manager branch, protections are initialised first and message 1123 is posted.
            ' The other branch posts 1124 instead.
            WinAPI.PostMessageA(Me.Handle, 1123, IntPtr.Zero, IntPtr.Zero) 'Messaggio usato per gestire il caricameno controllato 
        Else
            'Viene fatta nella configurazione del cada2d
            Me.mCAD2DWindow.PicCADPianta.Focus()

            ' The focus call just above dereferences mCAD2DWindow, so CreateInitialWindows must
            ' already have run.
            HandleCommandLineParams()

            WinAPI.PostMessageA(Me.Handle, 1124, IntPtr.Zero, IntPtr.Zero) 'Messaggio usato per gestire il caricameno controllato 
        End If

        ' The child layout is only marked as pending here rather than arranged during Load.
        mSistemaLayoutFinPending = True

        changeTheme()

        RibbonButtonImpGIS.Visible = False

        Me.Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Replaces the shared renderer colour table and repaints the ribbon and the form, so the new
    ''' colours show at once.
    ''' </summary>
    Private Sub changeTheme()
        System.Windows.Forms.Theme.Standard.RendererColorTable = New ComponentsColor()

        Ribbon1.Refresh()
        Me.Refresh()
    End Sub


    ''' <summary>
    ''' Loads the reference system from a fixed file under the common application data folder. If
    ''' reading fails, it offers the predefined system dialog. A confirmed choice is written back to
    ''' that file, so the next read succeeds and the prompt does not appear again.
    ''' </summary>
    Private Sub SelectPredefinedRefSys()
        Dim activeDoc As CubeDocument = var_global.getActiveDocument()
        Dim strFileRef As String = _
                    System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ObsatoSrl\CubeMgrRefSys.ini"
        Dim RS As CubeRefSys = activeDoc.GetRefSys()

        If Not RS.ReadFromFile(strFileRef) Then
            Dim ret As DialogResult = MessageBox.Show(MsgLoaderImp.GetMsg(2682), _
                                                       MsgLoaderImp.GetMsg(1379), _
                                                       MessageBoxButtons.YesNo, _
                                                       MessageBoxIcon.Information)

            If ret = DialogResult.Yes Then
                Dim GPSSelected As CubeRefSys.RefSysParams = New CubeRefSys.RefSysParams(CubeRefSys.RefSysTypeEnum.refsystypePredefined)
                Dim refDatumDlgParams As New Frm_refDatum.RefDatumDlgParams
                refDatumDlgParams.SistemaRiferimento = GPSSelected.gps_predef
                Dim dlgRefsys As New Frm_refDatum(refDatumDlgParams, True)

                dlgRefsys.ShowDialog()

                ' If the dialog is cancelled, nothing is stored and the file is not written, so
                ' the question comes back next time.
                If Not dlgRefsys.Annulla Then
                    GPSSelected.gps_predef = refDatumDlgParams.SistemaRiferimento
                    RS.SetRefSysParams(GPSSelected)
                    RS.WriteOnFile(strFileRef)
                End If
            End If
        End If

    End Sub

    Private Sub imp_Rito_FormClosing(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs)

        'controllo se il progetto è stato salvato 
        If Not var_global.Salvato Then
            If MessageBox.Show(MsgLoaderImp.GetMsg(463), _
                               MsgLoaderImp.GetMsg(464), _
                               MessageBoxButtons.YesNo, _
                               MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
                ' Answering No cancels the close and sends a command to the command line.
                ' Answering Yes continues and discards the unsaved changes.
                e.Cancel = True
                InviaComando(MsgLoaderImp.GetMsg(1383), True)
                Exit Sub
            End If
        End If

        Rito_ResettaComandi.ResettaComandi()
        SaveLayout()

        ' Fetched outside the Try, so an exception here is not caught by the handler below.
        Dim entRaster As CubeDoc.CubeEntRaster = var_global.getActiveDocument().GetEntRaster()

        Try
            'A questo punto libera tutte le bitmap caricate per sicurezza
            entRaster.DisposeAllBitmaps()

            CloseInitialWindows()

            ' Chiude il buffer delle modifiche
            var_global.MemUndo.Close()
            var_global.MemUndo.Dispose()

            Try
                ' The inner Try keeps a temp folder that cannot be deleted, for example one with
                ' files still in use, from skipping the release of fCAD and from showing the error
                ' box.
                If System.IO.Directory.Exists(mStrTempFolder) Then System.IO.Directory.Delete(mStrTempFolder, True) ' Cancella tutti i file temporei
                ' aggiunto con try per evitiare crash in chiusura
            Catch
            End Try

            ' Reached only if every earlier step in this block succeeded. Any other error is
            ' shown, and closing still goes on.
            fCAD = Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message & " ; " & MsgLoaderImp.GetMsg(465), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Gestione delle Cariabili di Configurazione
        My.Settings.UnitMisDist = UniMisDist
        ' The unit settings are saved whether or not the cleanup above succeeded.
        My.Settings.UniTemp = ModUniMeasure.UniTemp
        My.Settings.UniPress = ModUniMeasure.UniPress
        My.Settings.Save()

        e.Cancel = False ' SE NON LO IMPOSTO è IMPLICITAMENTE FALSE

    End Sub

End Class

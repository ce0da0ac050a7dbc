' Implements the RitoInterfaceDef contract on the main ribbon form, so other components can reach
' its CAD windows, runtime options and project routines through the interface instead of through
' the form itself. Most members forward straight to the form's own routines. The graphics
' accessors return Nothing, False or return early when the 2D or 3D CAD window does not exist.
' eseguePostprocessamentoStatico runs an input dialog that yields a survey, imports it as topo
' points, then redraws and refreshes layers and project state in that order.
' CostruisceLineeLibretto rebuilds the GPS and TPS line lists of mSchemaLibretto from the active
' document's fieldbook, using each point's average position as a line end.
Imports System.Runtime.InteropServices
Imports CubeAMInterop
Imports CubeCustomComponents
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeDoc.Types.Disegno
Imports CubeDoc.Actions
Imports CubeDoc.App
Imports CubeOfficeAppCore
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef
    'VARIABILI GLOBALI'

    'IMPLEMENTAZIONE RitoInterfaceDef'
    Friend Sub eseguePostprocessamentoStatico()
        ' The routine does anything only when at least one of the two module flags is enabled.
        ' With Or, not OrElse, both flags are evaluated every time.
        If ModuleAppID.isModuleEnabled_P_L1 Or ModuleAppID.isModuleEnabled_P_L2 Then

            Dim mDocAttivo As CubeDoc.CubeDocument
            Dim mCubeDocument As CubeDoc.CubeBaseDocument
            Dim mFieldBook As CubeDoc.CubeFieldbook
            Dim mSurveysCount As Integer
            getActiveWindow()
            mDocAttivo = var_global.getActiveDocument()
            mCubeDocument = mDocAttivo
            mFieldBook = mCubeDocument.GetFieldbook()
            mSurveysCount = mFieldBook.GetSurveyCount()

            ' The warning appears only when the fieldbook already holds surveys. Answering No
            ' returns before the dialog is built, so nothing changes. With a count of 0 the dialog
            ' opens directly.
            If mSurveysCount > 0 Then


                If MessageBox.Show(MsgLoaderImp.GetMsg(MsgLoaderCodes.wndPostprocess_WarningLosingAnalysis), MsgLoaderImp.GetMsg(MsgLoaderCodes.appCubeOffice), MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                    Return
                End If
            End If

            ' The dialog takes My.Settings and, once closed, exposes the survey it built through
            ' CreatedSurvey.
            Dim Posp1 As Postprocessing.frm_inputRinex = New Postprocessing.frm_inputRinex(My.Settings)
            Dim result As Windows.Forms.DialogResult = Posp1.ShowDialog()
            Dim mCubeSurvey As CubeDoc.CubeSurvey
            ' CreatedSurvey is read before Close and Dispose, so the survey reference stays usable
            ' afterwards. It is read whatever the dialog result, but it is used only when the
            ' result is OK.
            mCubeSurvey = Posp1.CreatedSurvey

            Posp1.Close()
            Posp1.Dispose()
            ' Only an OK result leads to the import. The survey is passed together with its
            ' fieldbook index, found by SurveyToSurveyIndex, so the new points are tied to that
            ' survey.
            If result = Windows.Forms.DialogResult.OK Then
                'RINEX'
                'REGISTRAZIONE DATI PUNTI TOPO'
                InOutData.importaGpsComePuntiTopo(mCubeSurvey, mFieldBook.SurveyToSurveyIndex(mCubeSurvey), False, True, False, False)
                ' The ribbon check box and the schemaLibretto flag are both switched on, so the
                ' control and the drawing state agree once the new points exist.
                Me.RibbonCheckBoxFbSchemaOnOff.Checked = True
                Me.mSchemaLibretto.schemaLibrettoOn = True

                ' Regeneration goes through AppReferences.RitoIntf, with False requesting the
                ' non-fast path. The layer list and the project panel are refreshed after it, so
                ' they include the newly imported data.
                CubeOfficeAppCore.AppReferences.RitoIntf.DoRigeneraGrafica(False)
                Me.PopolaListaLayer()
                Me.AggiornaAutoGestioneProgetto()


                Posp1.Close()
                Posp1.Dispose()
            End If
        End If
    End Sub

    Public Function GetVersion() As String Implements CubeOfficeAppCore.RitoInterfaceDef.GetVersion
        Return CubeOfficeAppCore.VersionCheck.getVersion
    End Function

    ''' <summary>
    ''' This and the three accessors below return Nothing when the matching CAD window has not been
    ''' created. Callers must check the result before using it.
    ''' </summary>
    Public Function GetGBuffers2D() As CubeOfficeAppCore.GraphicBuffers2D Implements CubeOfficeAppCore.RitoInterfaceDef.GetGBuffers2D
        If IsNothing(mCAD2DWindow) Then
            Return Nothing
        Else
            Return mCAD2DWindow.GBuffers
        End If
    End Function

    Public Function GetGBuffers3D() As CubeOfficeAppCore.GraphicBuffers3D Implements CubeOfficeAppCore.RitoInterfaceDef.GetGBuffers3D
        If IsNothing(mCAD3DWindow) Then
            Return Nothing
        Else
            Return mCAD3DWindow.GBuffers
        End If
    End Function

    Public Function GetR2S2D() As CubeOfficeAppCore.CalcR2S2D Implements CubeOfficeAppCore.RitoInterfaceDef.GetR2S2D
        If IsNothing(mCAD2DWindow) Then
            Return Nothing
        Else
            Return mCAD2DWindow.R2S2D
        End If
    End Function

    Public Function GetR2S3D() As CubeOfficeAppCore.CalcR2S3D Implements CubeOfficeAppCore.RitoInterfaceDef.GetR2S3D
        If IsNothing(mCAD3DWindow) Then
            Return Nothing
        Else
            Return mCAD3DWindow.R2S3D
        End If
    End Function

    ''' <summary>
    ''' Returns the form's own progress bar, so callers drive the shared progress display directly.
    ''' </summary>
    Public Function GetProgBar() As System.Windows.Forms.ToolStripProgressBar Implements CubeOfficeAppCore.RitoInterfaceDef.GetProgBar
        Return ProgBar
    End Function

    ''' <summary>
    ''' With keepViewport False and the 2D window hidden, ZoomFitPendingOnShow defers the fit until
    ''' the window is shown. The scale is still recomputed now from PicCADPianta's current width and
    ''' height.
    ''' </summary>
    Public Sub FattoreScalaPixel2D(Optional keepViewport As Boolean = True) Implements CubeOfficeAppCore.RitoInterfaceDef.FattoreScalaPixel2D
        If IsNothing(mCAD2DWindow) Then Return 'THERE COULD BE NO 2D CAD
        'SI VUOLE EFFETTUARE LO ZOOM IN FUNZIONE DELLA FINESTRA GRAFICA MOSTRATA ATTUALMENTE
        If keepViewport = False AndAlso mCAD2DWindow.Visible = False Then
            mCAD2DWindow.ZoomFitPendingOnShow = True
        End If
        Call mCAD2DWindow.R2S2D.FattoreScalaPixel(mCAD2DWindow.PicCADPianta.Width, mCAD2DWindow.PicCADPianta.Height, keepViewport)
        ' FattoMinMax is set after every scale computation that gets past the missing-window
        ' check.
        var_globalGPS.FattoMinMax = True
    End Sub

    Public Sub FattoreScalaPixel3D() Implements CubeOfficeAppCore.RitoInterfaceDef.FattoreScalaPixel3D
        If IsNothing(mCAD3DWindow) Then Return 'THERE COULD BE NO CAD
        Call mCAD3DWindow.R2S3D.FattoreScalaPixel(mCAD3DWindow.PicCAD3D.Width, mCAD3DWindow.PicCAD3D.Height)
    End Sub

    Public Sub SelfFocus() Implements CubeOfficeAppCore.RitoInterfaceDef.SelfFocus
        MyBase.Focus()
    End Sub

    ''' <summary>
    ''' DoRefreshScreen and RefreshScreen are two interface entries that share the same
    ''' RitoRefreshScreen result.
    ''' </summary>
    Public Function DoRefreshScreen() As Boolean Implements CubeOfficeAppCore.RitoInterfaceDef.DoRefreshScreen
        Return RitoRefreshScreen()
    End Function

    Public Sub DrawImageOnPicCADPianta(image As System.Drawing.Bitmap, x As Integer, y As Integer) Implements CubeOfficeAppCore.RitoInterfaceDef.DrawImageOnPicCADPianta
        If IsNothing(mCAD2DWindow) Then Return 'THERE COULD BE NO 2D CAD
        ' CreateGraphics paints straight onto the control surface. The image is not kept, so the
        ' next repaint of the picture box replaces it. The Using block disposes the Graphics
        ' object.
        Using g As System.Drawing.Graphics = Me.mCAD2DWindow.PicCADPianta.CreateGraphics()
            g.DrawImage(image, x, y)
        End Using
    End Sub

    Public Sub DrawImageOnPicCAD3D(image As System.Drawing.Bitmap, x As Integer, y As Integer) Implements CubeOfficeAppCore.RitoInterfaceDef.DrawImageOnPicCAD3D
        If IsNothing(mCAD3DWindow) Then Return 'THERE COULD BE NO CAD
        Using g As System.Drawing.Graphics = Me.mCAD3DWindow.PicCAD3D.CreateGraphics()
            g.DrawImage(image, x, y)
        End Using
    End Sub

    ''' <summary>
    ''' Returns True with value filled for each readable option. It returns False with value Nothing
    ''' for CurrentScale, for unknown ids, and for options whose 2D or 3D window is missing. For
    ''' example, ViewportBackColor with no 2D window gives Nothing and False.
    ''' </summary>
    Public Function GetRuntimeOption(optId As CubeOfficeAppCore.RitoRuntimeOptionEnum, ByRef value As Object) As Boolean Implements CubeOfficeAppCore.RitoInterfaceDef.GetRuntimeOption
        Select Case optId
            Case CubeOfficeAppCore.RitoRuntimeOptionEnum.NoRegenGr
                value = NoRegenGr
            Case CubeOfficeAppCore.RitoRuntimeOptionEnum.ViewportBackColor
                If IsNothing(mCAD2DWindow) Then
                    value = Nothing
                    Return False
                End If
                value = mCAD2DWindow.PicCADPianta.BackColor
            Case CubeOfficeAppCore.RitoRuntimeOptionEnum.CurrentScale
                ' CurrentScale can be written through SetRuntimeOption but never read here.
                value = Nothing
                Return False
            Case CubeOfficeAppCore.RitoRuntimeOptionEnum.LibrettoVariable
                ' LibrettoVariable hands out the mSchemaLibretto object itself, so callers see and
                ' change the form's live schema.
                value = mSchemaLibretto
            Case CubeOfficeAppCore.RitoRuntimeOptionEnum.WindowState
                value = MyBase.WindowState
            Case CubeOfficeAppCore.RitoRuntimeOptionEnum.WindowSize
                value = MyBase.Size
            Case CubeOfficeAppCore.RitoRuntimeOptionEnum.Ombre3D
                If IsNothing(mCAD3DWindow) Then
                    value = Nothing
                    Return False
                End If
                value = mCAD3DWindow.btnOmbre3D.Checked
            Case CubeOfficeAppCore.RitoRuntimeOptionEnum.OmbreBordo3D
                If IsNothing(mCAD3DWindow) Then
                    value = Nothing
                    Return False
                End If
                value = mCAD3DWindow.btnOmbreBordo3D.Checked
            Case Else
                value = Nothing
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' A Nothing value is rejected with False before any option is checked. For the cases handled,
    ''' CType and CBool raise an exception on a value of the wrong type instead of returning False.
    ''' </summary>
    Public Function SetRuntimeOption(optId As CubeOfficeAppCore.RitoRuntimeOptionEnum, value As Object) As Boolean Implements CubeOfficeAppCore.RitoInterfaceDef.SetRuntimeOption
        If IsNothing(value) Then Return False
        Select Case optId
            Case CubeOfficeAppCore.RitoRuntimeOptionEnum.NoRegenGr
                NoRegenGr = CType(value, Boolean)
            Case CubeOfficeAppCore.RitoRuntimeOptionEnum.ViewportBackColor
                If IsNothing(mCAD2DWindow) Then Return False
                mCAD2DWindow.PicCADPianta.BackColor = CType(value, System.Drawing.Color)
            Case CubeOfficeAppCore.RitoRuntimeOptionEnum.CurrentScale
                ' The scale is shown as a ratio, so a value of 500 puts "1:500" in ListScale.
                ListScale.Text = "1:" & CType(value, Single).ToString.Trim
            Case CubeOfficeAppCore.RitoRuntimeOptionEnum.LibrettoVariable
                ' LibrettoVariable and WindowSize are read-only through this interface and always
                ' report False.
                Return False
            Case CubeOfficeAppCore.RitoRuntimeOptionEnum.WindowState
                ' The Object value is converted to the form's WindowState enum by late conversion
                ' on assignment.
                MyBase.WindowState = value
            Case CubeOfficeAppCore.RitoRuntimeOptionEnum.WindowSize
                Return False
            Case CubeOfficeAppCore.RitoRuntimeOptionEnum.Ombre3D
                mCAD3DWindow.btnOmbre3D.Checked = CBool(value)
            Case CubeOfficeAppCore.RitoRuntimeOptionEnum.OmbreBordo3D
                mCAD3DWindow.btnOmbreBordo3D.Checked = CBool(value)
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Each call rebuilds the schema lines from scratch. It clears the schema, reloads its
    ''' variables from My.Settings so colours follow current settings, then scans every survey.
    ''' </summary>
    Public Sub CostruisceLineeLibretto() Implements CubeOfficeAppCore.RitoInterfaceDef.CostruisceLineeLibretto
        Dim mDocAttivo As CubeDoc.CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument
        Dim mPuntiTopo As CubePuntiTopo
        Dim mSurveyCount As Integer
        Dim mSurveyCalc As CubeDoc.CubeSurvey
        Dim mFieldBook As CubeDoc.CubeFieldbook
        Dim mCubeDocument As CubeDoc.CubeBaseDocument
        mCubeDocument = mDocAttivo
        mFieldBook = mCubeDocument.GetFieldbook
        mCubeDocument.GetRefSys()
        mSchemaLibretto.Clear()
        mSchemaLibretto.variabiliSchemaLibretto.LoadFromSettings(My.Settings)

        mSurveyCount = mFieldBook.GetSurveyCount


        ' Surveys, stations, baselines and measures are all indexed from 1. A zero count skips the
        ' loop.
        For i As Integer = 1 To mSurveyCount

            mSurveyCalc = mFieldBook.SurveyByIndex(i)
            mPuntiTopo = mCubeDocument.GetPuntiTopo

            ' The survey's TipoTrasfGPS decides which list is filled. PuntoLibero and
            ' InizializzazioneDinamica add GPS baseline lines, GPS adds TPS station lines, and
            ' NoGPS adds nothing.
            Select Case mSurveyCalc.TipoTrasfGPS
                Case CubeDoc.CubeSurvey.TipoTrasfGPSEnum.PuntoLibero, CubeDoc.CubeSurvey.TipoTrasfGPSEnum.InizializzazioneDinamica
                    'GPS REL
                    '=======

                    Dim mGpsStationCount As Integer = mSurveyCalc.GetGPSStationCount
                    For j = 1 To mGpsStationCount

                        Dim nomePunto As String
                        Dim mGpsStation As CubeGPSStation = mSurveyCalc.GPSStationByIndex(j)
                        ' A station adds no lines when its GPS coordinates are invalid, or when
                        ' its topo point is missing or deleted.
                        If mGpsStation.HasValidGPSCoords = False Then Continue For

                        nomePunto = mGpsStation.name
                        Dim bslineCount As Integer = mGpsStation.GetGPSBaselineCount
                        Dim ptopostaz As CubePuntoTopo = mPuntiTopo.PointByName(nomePunto)
                        If IsNothing(ptopostaz) OrElse ptopostaz.IsDeleted = True Then Continue For

                        For k = 1 To bslineCount
                            Dim bLine As CubeDoc.CubeGPSBaseline = mGpsStation.GPSBaselineByIndex(k)
                            ' Deleted baselines, and baselines whose name matches no topo point,
                            ' are skipped.
                            If bLine.IsDeleted Then Continue For
                            Dim ptopoNext As CubePuntoTopo = mPuntiTopo.PointByName(bLine.name)
                            If IsNothing(ptopoNext) Then Continue For
                            Dim mLineaLibretto As CubeOfficeAppCore.LineaSchemaLib

                            ' Each GPS line runs from the station point's avgPos to the baseline
                            ' target's avgPos and is drawn in ColoreGPS.
                            mLineaLibretto.Punto1 = ptopostaz.Nome
                            mLineaLibretto.Punto2 = ptopoNext.Nome
                            mLineaLibretto.StartL.x = ptopostaz.avgPos.x
                            mLineaLibretto.StartL.y = ptopostaz.avgPos.y
                            mLineaLibretto.StartL.z = ptopostaz.avgPos.z
                            mLineaLibretto.EndL.x = ptopoNext.avgPos.x
                            mLineaLibretto.EndL.y = ptopoNext.avgPos.y
                            mLineaLibretto.EndL.z = ptopoNext.avgPos.z
                            mLineaLibretto.Colore = mSchemaLibretto.variabiliSchemaLibretto.ColoreGPS

                            mSchemaLibretto.LineeSchemaLibrettoGPS.Add(mLineaLibretto)

                        Next
                    Next
                Case CubeDoc.CubeSurvey.TipoTrasfGPSEnum.NoGPS
                    'NON RILEVANTE PER LIBRET
                Case CubeDoc.CubeSurvey.TipoTrasfGPSEnum.GPS

                    'TPS
                    '===

                    Dim mNumeroStazioni As Integer = mSurveyCalc.GetTPSStationCount

                    'AGGIUNGI NOMI DI PUNTI CHE SONO STATI RICONOSCIUTI ESPLICITAMENTE COME STAZIONI TOTALI IN QST

                    Dim mPointStationsCollection As New System.Collections.Generic.Dictionary(Of String, Integer)
                    ' The dictionary maps each lowercased station name to its first index, so
                    ' duplicates keep the first occurrence. For example, stations "ST1" and "st1"
                    ' give the single key "st1" with value 1. Only key membership is used later.
                    For index = 1 To mNumeroStazioni
                        Dim sKey As String
                        sKey = mSurveyCalc.TPSStationByIndex(index).NomeStazione.ToLower
                        If mPointStationsCollection.ContainsKey(sKey) = False Then
                            mPointStationsCollection.Add(sKey, index)
                        End If
                    Next


                    For iStazioneTotale = 1 To mNumeroStazioni

                        'VISUALIZZA AL MASSIMO linea proveniente da stazione e linea dalla stazione verso il punto collegato
                        'COSTRUISCE LE LINEE VERSO I PUNTI ROSSI DIRETTI -- LINEA DALLA STAZIONE VERSO IL PUNTO
                        Dim mStazioneTotale As CubeDoc.CubeTPSStation = mSurveyCalc.TPSStationByIndex(iStazioneTotale)

                        Dim nomePuntoStazione As String = mStazioneTotale.NomeStazione
                        'DIRETTI'
                        Dim ptopoStazione As CubePuntoTopo = mPuntiTopo.PointByName(nomePuntoStazione)
                        ' When the station's own point is missing or deleted, all of that
                        ' station's measures are skipped.
                        If IsNothing(ptopoStazione) = True OrElse ptopoStazione.IsDeleted = True Then Continue For

                        Dim ptopoStazx As Double = ptopoStazione.avgPos.x
                        Dim ptopoStazy As Double = ptopoStazione.avgPos.y
                        Dim ptopoStazz As Double = ptopoStazione.avgPos.z


                        'DEVI RINTRACCIARE IL NOME DELLA STAZIONE IN LOWERCASE per vedere se e' piu' indietro di 
                        'un'altra stazione linkata


                        Dim mNumeroMisureTPS As Integer = mStazioneTotale.GetTPSMeasureCount
                        For j As Integer = 1 To mNumeroMisureTPS
                            Dim mMisuraTopo As CubeDoc.CubeTPSMeasure = mStazioneTotale.TPSMeasureByIndex(j)

                            Dim nomePuntoAttuale As String = mMisuraTopo.NomePunto
                            'DIRETTI'
                            Dim ptopo As CubePuntoTopo = mPuntiTopo.PointByName(nomePuntoAttuale)
                            ' A measure adds a line only when its point exists, is not deleted and
                            ' is not of type FalsoDiretto.
                            If Not IsNothing(ptopo) AndAlso Not ptopo.IsDeleted AndAlso Not mMisuraTopo._TipoPunto = CubeDoc.CubeTPSMeasure.PointTypeEnum.FalsoDiretto Then

                                ' The measured name is lowercased before the lookup, so station
                                ' matching ignores case: a measure to "P10" matches a station
                                ' named "p10".
                                Dim pStationisFoward As Boolean = mPointStationsCollection.ContainsKey(nomePuntoAttuale.ToLower)

                                Dim xpto1 As Double
                                Dim ypto1 As Double
                                Dim zpto1 As Double
                                xpto1 = ptopo.avgPos.x
                                ypto1 = ptopo.avgPos.y
                                zpto1 = ptopo.avgPos.z


                                Dim mLineaLibretto As CubeOfficeAppCore.LineaSchemaLib

                                mLineaLibretto.Punto1 = nomePuntoStazione
                                mLineaLibretto.Punto2 = nomePuntoAttuale
                                mLineaLibretto.StartL.x = ptopoStazx
                                mLineaLibretto.StartL.y = ptopoStazy
                                mLineaLibretto.StartL.z = ptopoStazz
                                mLineaLibretto.EndL.x = xpto1
                                mLineaLibretto.EndL.y = ypto1
                                mLineaLibretto.EndL.z = zpto1
                                ' A measured point that is itself a station in this survey gets
                                ' Colorestazioneavanti. Any other measured point gets
                                ' Colorepuntoorientamento.
                                If pStationisFoward Then
                                    mLineaLibretto.Colore = mSchemaLibretto.variabiliSchemaLibretto.Colorestazioneavanti
                                Else 'IT'S THE BACK STATION
                                    mLineaLibretto.Colore = mSchemaLibretto.variabiliSchemaLibretto.Colorepuntoorientamento
                                End If

                                mSchemaLibretto.LineeSchemaLibrettoTPS.Add(mLineaLibretto)

                            End If

                        Next


                    Next
            End Select
        Next

    End Sub

    Public Function RefreshScreen() As Boolean Implements CubeOfficeAppCore.RitoInterfaceDef.RefreshScreen
        Return RitoRefreshScreen()
    End Function

    Public Sub DoRigeneraGrafica(fast As Boolean) Implements CubeOfficeAppCore.RitoInterfaceDef.DoRigeneraGrafica
        RigeneraGrafica(fast)
    End Sub

    Public Sub dopopolalistalayer() Implements CubeOfficeAppCore.RitoInterfaceDef.dopopolalistalayer
        PopolaListaLayer()
    End Sub

    Public Sub doaggiornaautogestioneprogetto() Implements CubeOfficeAppCore.RitoInterfaceDef.doaggiornaautogestioneprogetto
        AggiornaAutoGestioneProgetto()
    End Sub

    Public Sub doAggiornaProgetto() Implements CubeOfficeAppCore.RitoInterfaceDef.doAggiornaProgetto
        AggiornaGestioneProgetto()
    End Sub

    Public Sub doSalvaLavoroconnome() Implements CubeOfficeAppCore.RitoInterfaceDef.doSalvaLavoroconnome
        SalvaLavoroConNome()
    End Sub
    ''' <summary>
    ''' The single suggested coordinate is wrapped in a one-element array, the form
    ''' SistemaPredefinitoEx accepts, and its Boolean result is passed back.
    ''' </summary>
    Public Function DefinePredefineRefSystem(ByRef suggestedLLH As CubeDoc.Types.co3g) As Boolean Implements CubeOfficeAppCore.RitoInterfaceDef.DefinePredefineRefSystem
        Return SistemaPredefinitoEx(New CubeDoc.Types.co3g() {suggestedLLH})
    End Function

    Public Sub doSvuotatutto() Implements CubeOfficeAppCore.RitoInterfaceDef.doSvuotatutto
        Svuotatutto()
    End Sub

    Public Sub doNuovoLavoroSub() Implements CubeOfficeAppCore.RitoInterfaceDef.doNuovoLavoroSub
        ' The interface call always passes True to NuovoLavoroSub.
        NuovoLavoroSub(True)
    End Sub

    Public Sub doInviaComando(S As String, flag As Boolean) Implements CubeOfficeAppCore.RitoInterfaceDef.doInviaComando
        InviaComando(S, flag)
    End Sub

    Public Function doStringaQuotatura(EntCAD As CubeDoc.Types.Disegno) As String Implements CubeOfficeAppCore.RitoInterfaceDef.doStringaQuotatura
        Return StringaQuotatura(EntCAD)
    End Function

    Public Sub DoMemorizzaDatiUndoPuntiTopo(ByRef kk As Integer, Punto As CubePuntoTopo, ptIndex As Integer) Implements CubeOfficeAppCore.RitoInterfaceDef.DoMemorizzaDatiUndoPuntiTopo
        MemorizzaDatiUndoPuntiTopo(kk, Punto, ptIndex)
    End Sub


    Public Sub exSalvaLavoro(FileLavoro As String, tipo As Short, doctosave As CubeDoc.CubeDocument) Implements CubeOfficeAppCore.RitoInterfaceDef.exSalvaLavoro
        ' SalvaLavoro receives False as its second argument and the caller's document as the one
        ' to save.
        SalvaLavoro(FileLavoro, False, tipo, doctosave)
    End Sub


    Public Sub DoPropPtoTopo(StriCmd As String) Implements CubeOfficeAppCore.RitoInterfaceDef.DoPropPtoTopo
        ' CmdIS.VarCmdS is set to 2 before PropPtoTopo runs, so that routine starts with this
        ' command state already in place.
        CmdIS.VarCmdS = 2
        PropPtoTopo(StriCmd)
    End Sub

    Public Sub doSistemaPredefinito() Implements CubeOfficeAppCore.RitoInterfaceDef.doSistemaPredefinito
        SistemaPredefinito()
    End Sub


    ''' <summary>
    ''' ok and ss are ByRef, so the outcome LeggeLavoro writes into them reaches the interface
    ''' caller.
    ''' </summary>
    Public Sub doLeggeLavoro(ff As String, i As Integer, ByRef ok As Boolean, ByRef ss As String) Implements CubeOfficeAppCore.RitoInterfaceDef.doLeggeLavoro
        LeggeLavoro(ff, i, ok, ss)
    End Sub

    Private Sub RibbonButtonrototrasla2d3d_Click(sender As Object, e As EventArgs) Handles RibbonButtonrototrasla2d3d.Click
        ' The button sends the command text loaded by its message code through InviaComando with
        ' the flag False, the same path used for typed commands.
        InviaComando(MsgLoaderImp.GetMsg(MsgLoaderCodes.AppComm_RotraslaComd), False)
    End Sub

End Class

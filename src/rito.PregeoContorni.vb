' Commands on the main ribbon form for an external cadastral program and its related tools, plus
' the interactive drawing and processing of contours. AvviaPregeo and GestioneLibrettiPregeo read
' registry settings under the "pregeo" key to find the installation and its variant.
' MarcaturaFileRinex copies GPS baselines into a dialog grid and a parallel array. DisegnaContorno
' is a step machine driven by CmdIS.VarCmdS across repeated calls. It shares the vertex buffers
' VettCoord, VettPuntiCont, VettColTl and the count NumVC with InserimentoIntervalloPunti, which
' adds a run of points and then returns control to step 3.
Imports System.Windows.Forms.Ribbon
Imports AppShared
Imports AppSharedCS
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeOfficeAppCore
Imports LibrettoMisure
Imports Postprocessing
Imports RefSystemDatum
Imports System.Windows.Forms

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

#Region " Windows Form Designer generated code "
#End Region

#Region "Avvio Pregeo"

    ''' <summary>
    ''' Brings an already open program window to the front, or else starts the executable. Flag = 1
    ''' sends an extra key sequence, and only for the national variant.
    ''' </summary>
    Friend Sub AvviaPregeo(Optional ByVal Flag As Short = 0)
        Dim StrFile As String
        Dim Tipo As Short
        'se del tipo Pregeo e NAZ, esegue pregeo.exe 
        'se del tipo Pregeo e RTAA, esegue siagpregeo.winforms.exe

        StrFile = GetSetting(AppReferences.AppStartup.ChiaveRegistro, "pregeo", "dir", "c:\pregeo")

        ' Any "tipo" value other than "RTAA", including a missing one, is treated as the national
        ' variant (1).
        Dim c As String = GetSetting(AppReferences.AppStartup.ChiaveRegistro, "pregeo", "tipo", "NAZ")
        Select Case c
            Case "NAZ"
                Tipo = 1
            Case "RTAA"
                Tipo = 2
            Case Else
                Tipo = 1
        End Select

        ' With the default settings, the national variant gives "c:\pregeo\exe\pregeo.exe". The
        ' other variant looks for its executable directly in the configured folder, with no "\exe"
        ' subfolder.
        If Tipo = 1 Then
            StrFile += "\exe\pregeo.exe"
        ElseIf Tipo = 2 Then
            StrFile += "\Siag.PGEO.WinForms.exe"
        End If

        If FileReady(StrFile, True) = False Then
            MessageBox.Show("Pregeo non installato o non trovato nel percorso configurato. (" & StrFile & ")", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            Try
                ' AppActivate throws ArgumentException when no window with that title exists, so
                ' the launch happens only inside that Catch. If the window is found, nothing is
                ' started.
                AppActivate("Pregeo")
            Catch Exc As ArgumentException
                Try
                    Dim pwin As New Process
                    pwin.StartInfo.FileName = StrFile
                    pwin.StartInfo.UseShellExecute = True
                    pwin.Start()
                    If Tipo = 1 Then
                        ' The keystrokes go to whichever window has focus, so the 500 ms pauses
                        ' give the new process time to show its window. Alt+P is sent first, then,
                        ' only when Flag = 1, Alt+M followed by R.
                        Threading.Thread.Sleep(500)
                        SendKeys.Send("%p")
                        If Flag = 1 Then
                            Threading.Thread.Sleep(500)
                            SendKeys.Send("%mr")
                        End If
                    Else
                    End If
                    ' Disposing the Process object releases only its handle; the started program
                    ' keeps running.
                    pwin.Dispose()
                Catch exp As Exception
                    MessageBox.Show("Errore inaspettato nell'avvio di Pregeo" & vbCrLf & exp.Message, "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            Catch exp As Exception
                MessageBox.Show("Errore inaspettato nell'avvio di Pregeo" & vbCrLf & exp.Message, "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub

#End Region
#Region "Apertura archivio libretti"

    ''' <summary>
    ''' Archive management is offered only for the "NAZ" variant. A missing "tipo" setting counts as
    ''' "NAZ".
    ''' </summary>
    Friend Sub GestioneLibrettiPregeo()
        Dim c As String = GetSetting(AppReferences.AppStartup.ChiaveRegistro, "pregeo", "tipo", "NAZ")
        If c <> "NAZ" Then
            MessageBox.Show("Il comando non è disponibile con Pregeo RTAA configurato. Avviare Pregeo e configurare i libretti dal suo interno.", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim Filename As String
        Filename = GetSetting(AppReferences.AppStartup.ChiaveRegistro, "pregeo", "dir", "c:\pregeo")
        ' Only version "10.60-G" is handled, and a missing "ver" setting defaults to it. Any other
        ' stored value shows the configuration message.
        Dim Ver As String = GetSetting(AppReferences.AppStartup.ChiaveRegistro, "pregeo", "ver", "10.60-G")

        If Ver = "10.60-G" Then
            Dim Pregeo As New Pregeo1060.PregeoCls
            ' With the default folder the archive path is "c:\pregeo\arch\arch2.db".
            Filename += "\arch\arch2.db"
            Pregeo.ThoposDirTemp = Me.mStrTempFolder
            Pregeo.ThoposDirRes = Me.mStrResFolder
            ' This read falls back to an empty string, while the archive path above falls back to
            ' "c:\pregeo".
            Pregeo.CartellaPregeo = GetSetting(AppReferences.AppStartup.ChiaveRegistro, "pregeo", "dir", "")
            Pregeo.GestioneLibretti(Filename)
            Pregeo.Dispose()
        Else
            MessageBox.Show("Pregeo non configurato correttamente. Andare su 'Importazioni programma' e configurare la versione corretta di Pregeo", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

#End Region
#Region "Connessione e scarico WEB Sister"

    ''' <summary>
    ''' Opens the web-service form modally at the URL stored in the application settings, laid over
    ''' the main window.
    ''' </summary>
    Friend Sub ConnettiSister()
        Dim Sister As New Pregeo1060.frm_sister
        Sister.SisterURL = My.Settings.SisterWWW
        Sister.WindowState = Me.WindowState
        ' Position and size are copied only in the Normal state; for a maximized or minimized
        ' window only the state itself is copied.
        If Me.WindowState = FormWindowState.Normal Then
            Sister.Top = Me.Top
            Sister.Left = Me.Left
            Sister.Height = Me.Height
            Sister.Width = Me.Width
        End If
        Sister.ShowDialog()
        Sister.Dispose()
    End Sub

#End Region
#Region "Firma digitale PDF"

    ''' <summary>
    ''' Shows the PDF signing form modally and frees it once it closes.
    ''' </summary>
    Friend Sub FirmaDigitalePDF()
        Dim Firma As New Pregeo1060.frm_firma
        Firma.ShowDialog()
        Firma.Dispose()
    End Sub

#End Region
#Region "Generazione file contorni Pregeo"

    Friend Sub GeneraContorniPregeo()
        Dim objPregeo As New cls_pregeo
        Dim StrContornoPR As String = ""
        ' The result is checked only after the call, so this relies on CreaContorniPregeo filling
        ' StrContornoPR.
        objPregeo.CreaContorniPregeo(StrContornoPR)
        ' Text that is empty or only whitespace counts as no contour and leads to the warning.
        If StrContornoPR.Trim <> "" Then
            'apre l'editor
            Dim StrName As String = mStrTempFolder & "contprg.txt"
            ' Encoding.Default writes the text in the system ANSI code page, and False overwrites
            ' any earlier contprg.txt.
            Dim filew As New System.IO.StreamWriter(StrName, False, System.Text.Encoding.Default)
            filew.WriteLine(StrContornoPR)
            filew.Close()
            With New ThEditor.ShowEditor
                Dim params As New ThEditor.ShowEditor.VisualizzaEditorParams
                params.Filename = StrName
                params.Tipo = 1
                .VisualizzaEditor(params)
            End With
        Else
            MessageBox.Show("Nessun contorno Pregeo creato", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub

#End Region

#Region "MarcaturaFileRinex"
    ''' <summary>
    ''' Lists every non-deleted baseline of non-deleted stations in surveys whose transformation
    ''' type is ENU_GPS_RINEX, then opens the marking dialog. Surveys of other types add nothing.
    ''' </summary>
    Public Sub MarcaturaFileRinex() Implements RitoInterfaceDef.MarcaturaFileRinex
        Dim doc As CubeDocument = var_global.getActiveDocument()
        Dim L As CubeFieldbook = doc.GetFieldbook()
        If L.GetSurveyCount() = 0 Then
            MessageBox.Show(MsgLoaderImp.GetMsg(1614), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            doc.GetLayers()
            Me.Cursor = Cursors.WaitCursor
            ' Annulla is reset before the dialog opens, so a cancel left over from an earlier
            ' command cannot leak into this one.
            var_global.Annulla = False
            Dim maxpunt As Integer = 0

            Dim M2 As New frm_marcaturaFileRinex
            M2.DataGridViewListaPunti.Rows.Clear()

            For i As Integer = 1 To L.GetSurveyCount()
                Dim P As CubeSurvey = L.SurveyByIndex(i)
                Select Case P.TipoTrasfGPS
                    Case CubeSurvey.TipoTrasfGPSEnum.ENU_GPS_RINEX
                        For ii As Integer = 1 To P.GetGPSStationNotDeletedCount
                            Dim PG As CubeGPSStation = P.GPSStationByIndexSkipDeleted(ii)
                            ' maxpunt only counts the baselines that get rows. It decides below
                            ' whether the dialog is shown at all.
                            maxpunt += PG.GetGPSBaselineNotDeletedCount()
                            ' The loop runs over all baselines, deleted ones included, so the
                            ' IsDeleted test is what keeps the grid matching maxpunt.
                            For iii As Integer = 1 To PG.GetGPSBaselineCount()
                                Dim PGV As CubeGPSBaseline = PG.GPSBaselineByIndex(iii)
                                ' Deleted baselines take no row, as they are not counted in maxpunt.
                                If PGV.IsDeleted Then Continue For
                                Dim StrName As String = PGV.name
                                Dim _HAntenna As Double = PGV.antennaHeight
                                Dim _CoordGeod As co3g
                                PGV.GetGeogDegAtGround(_CoordGeod)
                                Dim _VetG As co3d
                                PGV.GetECEFAtGround(_VetG)
                                Dim _Lat As String = DataConverter.ConverteInSessagesimale(_CoordGeod.Lat, 4)
                                Dim _Long As String = DataConverter.ConverteInSessagesimale(_CoordGeod.Lon, 4)
                                Dim _StartWeek As Short = PGV.startWeek
                                Dim _EndWeek As Short = PGV.endWeek
                                Dim _StartSeconds As Double = PGV.startSeconds
                                Dim _EndSeconds As Double = PGV.endSeconds
                                Dim Giorno As Integer
                                Dim Mese As Integer
                                Dim Anno As Integer
                                Dim Ora As Integer
                                Dim Minuti As Integer
                                Dim Secondi As Double
                                Dim _Start_Letto As String
                                Dim _End_Letto As String

                                ' Converts the GPS week and seconds of week into calendar fields,
                                ' which are then formatted as dd-MM-yyyy/HH:mm:ss.fffffff.
                                Geodesia.CalcolaData(PGV.startWeek, PGV.startSeconds, Anno, Mese, Giorno, Ora, Minuti, Secondi)
                                ' The seconds field is padded to 10 characters, so 5.5 becomes
                                ' "5.5000000" and then "05.5000000", keeping the time columns
                                ' aligned.
                                _Start_Letto = Giorno.ToString.PadLeft(2, "0") & "-" & Mese.ToString.PadLeft(2, "0") & "-" & Anno.ToString & "/" & Ora.ToString.PadLeft(2, "0") & ":" & Minuti.ToString.PadLeft(2, "0") & ":" & NumFormat.MyOutFormat(Secondi, "0.0000000").PadLeft(10, "0")

                                Geodesia.CalcolaData(PGV.endWeek, PGV.endSeconds, Anno, Mese, Giorno, Ora, Minuti, Secondi)
                                _End_Letto = Giorno.ToString.PadLeft(2, "0") & "-" & Mese.ToString.PadLeft(2, "0") & "-" & Anno.ToString & "/" & Ora.ToString.PadLeft(2, "0") & ":" & Minuti.ToString.PadLeft(2, "0") & ":" & NumFormat.MyOutFormat(Secondi, "0.0000000").PadLeft(10, "0")

                                ' Rows.Add returns the zero-based index of the new row. The same
                                ' index is used for MarcaPunto, so row n and MarcaPunto(n) always
                                ' describe the same baseline.
                                Dim _Riga As Integer = M2.DataGridViewListaPunti.Rows.Add()
                                ' A gpsAttivo of 0 shows as a ticked box. Any other value shows it
                                ' unticked.
                                Dim _Attivo As Boolean = If(PGV.gpsAttivo = 0, True, False)
                                M2.DataGridViewListaPunti.Rows(_Riga).Cells(0).Value = _Attivo
                                M2.DataGridViewListaPunti.Rows(_Riga).Cells(1).Value = StrName
                                M2.DataGridViewListaPunti.Rows(_Riga).Cells(2).Value = ValueFromMeterToLocalUnit(_HAntenna)        'h antenna
                                M2.DataGridViewListaPunti.Rows(_Riga).Cells(3).Value = _Lat               'lat sessagesimale
                                M2.DataGridViewListaPunti.Rows(_Riga).Cells(4).Value = _Long              'lon sessagesimale
                                M2.DataGridViewListaPunti.Rows(_Riga).Cells(5).Value = ValueFromMeterToLocalUnit(_CoordGeod.Alt)        'alt
                                M2.DataGridViewListaPunti.Rows(_Riga).Cells(6).Value = _Start_Letto       'inizio sol. di prec.
                                M2.DataGridViewListaPunti.Rows(_Riga).Cells(7).Value = _End_Letto         'fine sol. di prec.

                                ' ReDim Preserve grows the array to _Riga + 1 entries and keeps
                                ' the earlier ones. Heights stay in meters here, while the grid
                                ' shows local units.
                                ReDim Preserve M2.MarcaPunto(_Riga)
                                M2.MarcaPunto(_Riga).NomePunto = StrName
                                ' Attivo follows the same coding as gpsAttivo: 0 when the box is
                                ' ticked, 1 otherwise.
                                M2.MarcaPunto(_Riga).Attivo = 0
                                M2.MarcaPunto(_Riga).HAntenna = _HAntenna
                                If _Attivo = False Then
                                    M2.MarcaPunto(_Riga).Attivo = 1
                                End If
                                M2.MarcaPunto(_Riga).Geocentriche = _VetG
                                M2.MarcaPunto(_Riga).StartWeek = _StartWeek
                                M2.MarcaPunto(_Riga).StartSecondi = _StartSeconds
                                M2.MarcaPunto(_Riga).EndWeek = _EndWeek
                                M2.MarcaPunto(_Riga).EndSecondi = _EndSeconds

                            Next
                            M2.DataGridViewListaPunti.ClearSelection()
                        Next

                End Select
            Next


            ' With no eligible baselines, the unshown form is freed and the cursor restored before
            ' returning. Both exit paths reset the cursor.
            If maxpunt = 0 Then
                M2.Close()
                M2.Dispose()
                Me.Cursor = Cursors.Default
                MessageBox.Show("Nessun libretto GPS presente nel lavoro", MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            M2.ShowDialog()
            M2.Dispose()
            Me.Cursor = Cursors.Default
        End If

    End Sub

#End Region

#Region "Menu contorni disegna"
    ''' <summary>
    ''' One step of contour drawing, called once per user input. VarCmdS selects the step: 1 reads
    ''' the name, 2 takes the first vertex, 3 adds vertices or closes, and 4 fills in a run of
    ''' points.
    ''' </summary>
    Friend Sub DisegnaContorno(ByVal StriCmd As String)
        Dim ActiveWindow As AppWindowIDs.ActiveWindowEnum = Me.getActiveWindow
        Dim Doc As CubeDocument = var_global.getActiveDocument
        Doc.GetLayers()
        Dim P As CubePuntiTopo = Doc.GetPuntiTopo()
        Dim C As CubeContorni = Doc.GetContorni()

        If Me.CmdIS.VarCmdS = 1 Then
            If StriCmd.Trim = "" Then Exit Sub
            ' Names are limited to 20 characters after trimming.
            If StriCmd.Trim.Length > 20 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1944), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' "|" separates vertex names in StriPunti, so it is swapped out of the contour name.
            StriCmd = StriCmd.Replace("|", "_")
            LocalVarString(1) = StriCmd.Trim
            Me.CmdIS.VarCmdS = 2
            LblIstruz.Text = MsgLoaderImp.GetMsg(1945)
            Me.CmdIS.VarCmdOpDef = ""
            Exit Sub

        ElseIf Me.CmdIS.VarCmdS = 2 Then
            Dim VCL As co3d
            Dim TipoSnap As Short
            Dim Snap_i As Integer
            If SelezionaSingoloPuntoTopo(StriCmd, VCL, TipoSnap, Snap_i) = False Then Exit Sub
            ' A Snap_i of zero or less means no topographic point was hit, so the step stays the
            ' same and waits for another pick.
            If Snap_i <= 0 Then Exit Sub
            NumVC = 1
            ' The buffers are one-based: index 0 is left unused and vertex 1 is the first point.
            ReDim VettCoord(1)
            ReDim VettPuntiCont(1)
            ReDim VettColTl(1)
            Dim P1 As CubePuntoTopo = P.PointByIndex(Snap_i)
            VettCoord(1) = P1.Pos
            VettPuntiCont(1) = P1.Nome
            VettColTl(1) = LocalVarInteger(0)
            P1Click = P1.Pos
            Me.CmdIS.VarCmdS = 3
            LblIstruz.Text = MsgLoaderImp.GetMsg(1069)
            Me.CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(825)
            Exit Sub

        ElseIf Me.CmdIS.VarCmdS = 3 Then
            ' The close command is the same localized string that step 2 sets as the default
            ' option, so pressing the default closes the contour.
            If StriCmd = MsgLoaderImp.GetMsg(825) Then 'Chiudi contorno
                If NumVC < 2 Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1946), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                ' Types 2, 3, 4, 5, 6 and 11 must be closed rings: at least three vertices, with
                ' the same first and last point name. For example, A, B, C, A is accepted but A,
                ' B, C is not.
                If LocalVarInteger(1) = 2 Or LocalVarInteger(1) = 3 Or LocalVarInteger(1) = 4 Or LocalVarInteger(1) = 5 Or LocalVarInteger(1) = 6 Or LocalVarInteger(1) = 11 Then 'Contorno chiuso
                    If NumVC < 3 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1947), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    If VettPuntiCont(1) <> VettPuntiCont(NumVC) Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1948), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                End If
                Dim NC As Integer = C.GetCount()
                var_global.ReindirFileUndo()
                ' The undo record holds code 41, the active window and the contour count before
                ' the add. The record is written before the contour is created.
                var_global.MemUndo.Write(Convert.ToInt16(41S))
                var_global.MemUndo.Write(CType(ActiveWindow, Short))
                var_global.MemUndo.Write(NC)
                var_global.MemUndo.Close()
                Dim ii As Short
                ' The last vertex gets its value only on closing, because every earlier one was
                ' filled when the vertex after it was picked.
                VettColTl(NumVC) = LocalVarInteger(0)
                ' NC now holds the one-based index of the new contour, which is the one
                ' UpgradeBufferContorno refreshes.
                NC += 1
                Dim Con As Contorno = C.AddNewContorno_AutoUID() 'aggiunge contorno al vettore
                Con.Nome = LocalVarString(1)
                Con.Tipo = LocalVarInteger(1)
                Con.Qualita = ""
                Con.NumV = NumVC
                Con.idLibretto = LocalVarInteger(2)
                ReDim Con.vertex(NumVC)
                ReDim Con.ColTl(NumVC)
                Dim StriPunti As String = ""
                For ii = 1 To NumVC
                    ' Vertices A, B, C, A give StriPunti = "A|B|C|A|", with a trailing separator.
                    StriPunti += VettPuntiCont(ii) & "|"
                    Con.vertex(ii) = VettCoord(ii)
                    Con.ColTl(ii) = VettColTl(ii)
                Next
                Con.StriPunti = StriPunti
                UpgradeBufferContorno(NC)
                AggiornaAutoGestioneProgetto()
                LblIstruz.Text = MsgLoaderImp.GetMsg(1949)
                ' Going back to step 1 with AspettaStringa set makes the next input a new contour
                ' name. The buffers are emptied so no vertices carry over.
                Me.CmdIS.VarCmdS = 1
                Erase VettCoord
                Erase VettPuntiCont
                Erase VettColTl
                NumVC = 0
                StriPunti = ""
                Me.AspettaStringa = True
                Exit Sub

            ElseIf StriCmd = "intpti" Then
                Me.CmdIS.VarCmdS = 4
                LblIstruz.Text = MsgLoaderImp.GetMsg(1950)
                Me.CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(1070)
                Exit Sub

            Else
                Dim VCL As co3d
                Dim TipoSnap As Short
                Dim Snap_i As Integer
                If SelezionaSingoloPuntoTopo(StriCmd, VCL, TipoSnap, Snap_i) = False Then Exit Sub
                If Snap_i <= 0 Then Exit Sub
                Dim P1 As CubePuntoTopo = P.PointByIndex(Snap_i)
                ' Picking the same point as the last vertex again is ignored; names are compared
                ' without regard to case.
                If String.Compare(Me.VettPuntiCont(NumVC), P1.Nome, True) = 0 Then Exit Sub
                NumVC += 1
                ReDim Preserve Me.VettCoord(NumVC)
                ReDim Preserve Me.VettPuntiCont(NumVC)
                ReDim Preserve Me.VettColTl(NumVC)
                Me.VettCoord(NumVC) = P1.Pos
                Me.VettPuntiCont(NumVC) = P1.Nome
                ' The current value is stored on the previous vertex, so each entry holds the
                ' value in force when the following vertex was picked.
                Me.VettColTl(NumVC - 1) = LocalVarInteger(0)
                P1Click = P1.Pos
                Exit Sub
            End If

        ElseIf Me.CmdIS.VarCmdS = 4 Then 'Inserimento intervallo punti
            Dim VCL As co3d
            Dim TipoSnap As Short
            Dim Snap_i As Integer
            If SelezionaSingoloPuntoTopo(StriCmd, VCL, TipoSnap, Snap_i) = False Then Exit Sub
            If Snap_i <= 0 Then Exit Sub
            Dim PD As CubePuntoTopo = P.PointByIndex(Snap_i) 'recupera il punto selezionato
            ' The picked point is the end of the run; the run starts from the current last vertex.
            InserimentoIntervalloPunti(Snap_i)

        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Walks the proposed successor names from the last vertex and adds each point found, until it
    ''' reaches the point at idLast or no proposal comes back. For example, last vertex "10" and
    ''' target "13" add 11, 12 and 13.
    ''' </summary>
    Private Sub InserimentoIntervalloPunti(ByVal idLast As Integer)
        Dim idPrima As Integer
        Dim Doc As CubeDocument = var_global.getActiveDocument
        Doc.GetLayers()
        Dim P As CubePuntiTopo = Doc.GetPuntiTopo()
        Dim NomeC As String = VettPuntiCont(NumVC)
        Dim id As Integer = idLast
        Do
            ' NomePuntoProposto reads the current name from LocalVarString(0), so it is set on
            ' each pass before asking for the next proposal.
            LocalVarString(0) = NomeC
            NomeC = NomePuntoProposto(4, idPrima) 'ultimo parametro, punto iniziale del vettore se richiesto
            Dim P1 As CubePuntoTopo = P.PointByIndex(idLast)
            Dim PI As CubePuntoTopo 'punto di inizio

            ' The target is reached: its vertex is added and the walk ends.
            If String.Compare(NomeC, P1.Nome, True) = 0 Then
                NumVC += 1
                ReDim Preserve Me.VettCoord(NumVC)
                ReDim Preserve Me.VettPuntiCont(NumVC)
                ReDim Preserve Me.VettColTl(NumVC)
                PI = P.PointByIndex(idPrima)
                Me.VettCoord(NumVC) = PI.Pos
                Me.VettPuntiCont(NumVC) = P1.Nome
                Me.VettColTl(NumVC - 1) = LocalVarInteger(0)
                P1Click = PI.Pos
                Exit Do
            ElseIf NomeC <> "" And idPrima > 0 Then
                NumVC += 1
                ReDim Preserve Me.VettCoord(NumVC)
                ReDim Preserve Me.VettPuntiCont(NumVC)
                ReDim Preserve Me.VettColTl(NumVC)
                PI = P.PointByIndex(idPrima)
                Me.VettCoord(NumVC) = PI.Pos
                Me.VettPuntiCont(NumVC) = PI.Nome
                Me.VettColTl(NumVC - 1) = LocalVarInteger(0)
                id = idPrima
            Else
                ' No usable proposal: P1Click goes to the last point added, or to the picked point
                ' if none was added.
                P1Click = P.PointByIndex(id).Pos
                Exit Do
            End If
        Loop
        ' Control returns to step 3, so more vertices can be picked or the contour closed.
        Me.CmdIS.VarCmdS = 3
        LblIstruz.Text = MsgLoaderImp.GetMsg(1071)
        Me.CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(825)
    End Sub
#End Region

    ''' <summary>
    ''' Runs ElaboraContorno by one-based index on every contour that has a name and is not deleted.
    ''' Unnamed and deleted entries keep their place in the numbering but are skipped.
    ''' </summary>
    Public Sub ElaboraTuttiContorni() Implements RitoInterfaceDef.ElaboraTuttiContorni
        '2012-03-27
        Dim Doc As CubeDocument = var_global.getActiveDocument
        Dim C As CubeContorni = Doc.GetContorni()
        For i As Integer = 1 To C.GetCount()
            Dim Con As Contorno = C.ContornoByIndex(i)
            If (Con.Nome <> "") And (Not Con.IsDeleted()) Then
                CalcDTM.ElaboraContorno(i)
            End If
        Next

    End Sub


    ''' <summary>
    ''' Returns only the first named, non-deleted contour with a vertex on the point, even if others
    ''' also use it. Returns Nothing when none does.
    ''' </summary>
    Public Function ElaboraContornoSePuntoCoinvolto(P As CubePuntoTopo) As Contorno Implements RitoInterfaceDef.ElaboraContornoSePuntoCoinvolto
        'dato un punto (non deve aver ancora la modifica del punto)
        'controlla se è elemento del contorno

        '2012-03-27
        Dim Doc As CubeDocument = var_global.getActiveDocument
        Dim C As CubeContorni = Doc.GetContorni()
        For i As Integer = 1 To C.GetCount()
            Dim Con As Contorno = C.ContornoByIndex(i)
            If (Con.Nome <> "") And (Not Con.IsDeleted()) Then
                If Con.HasAVertexOnTopoPts(P) Then
                    Return Con
                End If
            End If
        Next
        Return Nothing
    End Function

    Public Sub obsolete_SelezionaContorno(cdsx As Single, cdsy As Single, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer)
        Return
    End Sub

    Public Sub obsolete_SelezionaContorno3D(cdsx As Single, cdsy As Single, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer)
        Return
    End Sub

    Private Sub EvidenziaContorno(ByVal Snap_i As Integer)
        ' The highlight goes to each view that is open, so both get it when both exist.
        If IsNothing(mCAD2DWindow) = False Then mCAD2DWindow.EvidenziaContorno2D(Snap_i, Nothing)
        If IsNothing(mCAD3DWindow) = False Then mCAD3DWindow.EvidenziaContorno3D(Snap_i, Nothing)
    End Sub

    Public Sub obsolete_EvidenziaContorno2D(ByVal Snap_i As Integer, ByVal BufferGr As System.Drawing.Graphics)
        Return

    End Sub

    ''' <summary>
    ''' Returns False only when StriCmd cannot be read as coordinates. Otherwise it returns True,
    ''' and the caller learns whether a contour was hit only from Snap_i and Snap_Sub_i.
    ''' </summary>
    Private Function SelezionaSingoloContorno(ByVal StriCmd As String, ByRef ValTipoSnap As Short, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, ByRef CoordImp As co3d) As Boolean
        Dim ActiveWindow As AppWindowIDs.ActiveWindowEnum = Me.getActiveWindow
        Dim ErrM As String = ""
        If EstraiCoordinate(StriCmd, CoordImp, ValTipoSnap, , ErrM) = False Then
            Return False
        End If
        Dim scx As Single
        Dim scy As Single
        If ActiveWindow = AppWindowIDs.ActiveWindowEnum.CAD2D Then
            scx = mCAD2DWindow.R2S2D.RealToScreenX(CoordImp.x)
            scy = mCAD2DWindow.R2S2D.RealToScreenY(CoordImp.y)
            mCAD2DWindow.SelezionaContorno(scx, scy, Snap_i, Snap_Sub_i)
        ElseIf ActiveWindow = AppWindowIDs.ActiveWindowEnum.CAD3DMapXtreme Then
        ElseIf ActiveWindow = AppWindowIDs.ActiveWindowEnum.CAD3D Then
            ' The 3D screen conversion works on coordinates relative to the view origin, so the
            ' origin is subtracted first.
            scx = mCAD3DWindow.R2S3D.RealToScreenX3D(CoordImp.x - mCAD3DWindow.R2S3D.OrigineVista3D.x)
            scy = mCAD3DWindow.R2S3D.RealToScreenY3D(CoordImp.y - mCAD3DWindow.R2S3D.OrigineVista3D.y)
            mCAD3DWindow.SelezionaContorno3D(scx, scy, Snap_i, Snap_Sub_i)
        End If
        Return True
    End Function



    Public Sub obsolete_EvidenziaContorno3D(ByVal Snap_i As Integer, ByVal BufferGr As Graphics)
        Return

    End Sub

End Class

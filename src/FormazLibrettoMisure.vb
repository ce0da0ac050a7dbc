' Imports a survey fieldbook into the active document through a dialog, then creates or updates
' topographic points from the coordinates that dialog returns. Control runs one way: snapshot and
' reset point state, fill frm_leggeFileLibretto with folders, existing survey names and live
' layers, and show it. If the user confirms and asks for insertion, the routine writes an undo
' record and parses the file named by FileLibretto into a CubeSurvey with its stations and
' measures. It then deletes that file, merges the dialog's CoordP array into the point collection,
' and registers each point with CommonPtsMgr. A common-points dialog may then run before view
' bounds, fieldbook lines and graphics are rebuilt. No state is kept in the module; everything
' goes through var_global, var_globalGPS, rito and the document objects.
Imports System.IO
Imports AppShared
Imports AppSharedCS
Imports CubeOfficeAppCore
Imports LibrettoMisure

''' <summary>
''' Holds one entry routine; every value it reads or writes lives in shared globals, the active
''' document or the dialogs it opens.
''' </summary>
Module FormazLibrettoMisure

    ''' <summary>
    ''' Read from an ascii file a list of survey points and measures and import them in the active document.
    ''' This routine execute the following steps:
    ''' User choose a file, convert the survey data in a standard format that can be processed by MAIN PROGRAM, call a routine of the MAIN program that process the data in the standard format.
    ''' At this point if the survey is not empty, we collect all the points measured and compile a list of common points usefull for geodetic compensation
    ''' </summary>
    Sub FormazioneLibrettoMisure(ByVal TipoOperazione As String, Optional ByVal calledFromDATPregeo As Boolean = False)
        ' The active window is captured before the dialog opens so the undo record written later
        ' stores the window that was current when the import began.
        Dim aw As AppWindowIDs.ActiveWindowEnum = rito.getActiveWindow()
        Dim datapath As String = AppParameterSet.GetDataFolder()
        Dim tempfolder As String = AppParameterSet.GetTempFolder()
        Dim doc1 As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim layers1 As CubeDoc.CubeLayers = doc1.GetLayers()
        Dim points As CubeDoc.CubePuntiTopo = doc1.GetPuntiTopo()
        Dim fbook As CubeDoc.CubeFieldbook = doc1.GetFieldbook()


        ' The same routine is also handed to the dialog as a delegate below, so it can run both
        ' here and from inside the dialog.
        rito.SalvaTopoPoint()

        'reset common points manager array of information
        CommonPtsMgr.Clear()

        'resets the origin fields such as OriginLat, OriginLon, OriginEll etc... in all the CubePuntoTopo objects in the collection, so the properties
        'CubePuntiTopo.IsAnyPointWithOrigin() and CubePuntiTopo.IsAnyPointWithOriginDifferentFrom() will be false until some points will any origin is set
        points.ResetOriginNewFlags()

        ' salvo le coordinate dei punti topografici per verificare se devo ricostruire la matrice delle superfici di inviluppo.
        points.SaveCurrentCoords(Nothing)

        ' The dialog receives the active document directly; everything else it needs is pushed
        ' through the properties set below before ShowDialog.
        Dim myform As New frm_leggeFileLibretto(doc1)
        myform.ritoIntf_SaveKnownPtsToTemporaryFile = AddressOf rito.SalvaTopoPoint

        myform.CartellaLavoroAttuale = var_global.CartellaLavoroAttuale
        myform.TipoOperazione = TipoOperazione
        myform.ThpTempDir = tempfolder
        myform.DefaultResDir = datapath
        myform.NomeProdotto = AppReferences.AppStartup.NomeProdotto
        myform.CartellaFoto = var_global.CartellaFoto
        myform.CartellaDB = var_global.CartellaDB

        ' Passed on so the dialog sees the same mode; below, this flag also skips layer creation
        ' and the common-points step.
        myform.calledFromDATPregeo = calledFromDATPregeo

        ' incrementa il numero dei libretti
        Dim tmptotelib As Integer = fbook.GetSurveyCount()
        ' NomeLib is zero-based while SurveyByIndex is one-based: with 3 surveys NomeLib(0..2) is
        ' filled from surveys 1..3. With 0 surveys ReDim NomeLib(-1) gives an empty array and the
        ' loop does not run.
        myform.TotLibretti = tmptotelib
        ReDim myform.NomeLib(tmptotelib - 1)

        For i = 1 To tmptotelib
            Dim temp_lib As CubeDoc.CubeSurvey = fbook.SurveyByIndex(i)
            ' memorizza il nome del libretto nella look-up table
            myform.NomeLib(i - 1) = temp_lib.Titolo
        Next

        ' Aggiorna la lista dei nomi dei Layer Attivi
        myform.ListBoxLayer.Items.Clear()
        ' Layer indexes start at 1, and each list item keeps its document index as ID. Deleted
        ' layers are skipped but still counted, so with layers 1, 2, 3 and layer 2 deleted the
        ' items carry IDs 1 and 3.
        For i = 1 To layers1.GetCount()
            Dim strato As CubeDoc.Types.Layer = layers1.LayerByIndex(i)
            If Not strato.IsDeleted() Then
                myform.ListBoxLayer.Items.Add(New CubeDoc.Types.ListBoxItemWithID(strato.Nome, i))
            End If
        Next

        ' MOSTRA FINESTRA DI DIALOGO
        Dim ris As DialogResult = myform.ShowDialog()

        ' On any result other than OK nothing is imported, but the earlier steps (CommonPtsMgr
        ' cleared, origin flags reset, coordinates saved) are not reverted.
        If ris <> DialogResult.OK Then
            ' BYE BYE
            myform.Close()
            myform.Dispose()
            Exit Sub
        End If

        ' The working folder chosen in the dialog is copied back both to the global and to the
        ' user settings.
        var_global.CartellaLavoroAttuale = myform.CartellaLavoroAttuale
        My.Settings.CartellaLavoroAttuale = var_global.CartellaLavoroAttuale

        ' *** IMPORTA DATI
        If myform.InserisciInLavoro Then
            Dim totpt As Integer
            Dim inizio As Integer
            Dim i As Integer
            Dim ris_dist As Double
            Dim ris_azim As Double
            Dim ris_dev1 As Double

            ' Point count before any import; it sizes the undo record below.
            totpt = points.GetCount()

            Dim finelibretto As String = myform.FileLibretto

            ' salvo su undo stream indice ultimo punto precedente la formazione libretto
            var_global.ReindirFileUndo()
            ' The undo record is written in this fixed order: the Short tag 50, the active window
            ' as a Short, the Integer point count, then one coordinate/origin block per existing
            ' point. Whatever reads it back must use the same order.
            var_global.MemUndo.Write(50S)
            var_global.MemUndo.Write(CType(aw, Short))
            var_global.MemUndo.Write(totpt)

            For i = 1 To totpt
                points.PointByIndex(i).WriteCoordsOriginDataToUndoStream(var_global.MemUndo)
            Next

            ' The stream is closed once the last point block is written; ReindirFileUndo above is
            ' called first, before any Write.
            var_global.MemUndo.Close()

            Dim esiste As Boolean = True

            ' An empty path and a missing file are treated alike: the whole fieldbook parse and
            ' the file deletion are skipped, and only the dialog's CoordP points are merged.
            If finelibretto = "" Then
                esiste = False
            Else
                If Not File.Exists(finelibretto) Then
                    esiste = False
                End If
            End If

            ' The three target layers are looked up by name with creation enabled, so they exist
            ' before points are assigned to them; a DATPregeo caller skips this.
            If calledFromDATPregeo = False Then
                'Create the layer in which the points measured in the survey will be inserted, if they doesn't already exists
                InOutData.LayerByName(myform.LayerPuntiStazione, True, False)
                InOutData.LayerByName(myform.LayerPuntiDet, True, False)
                InOutData.LayerByName(myform.LayerPuntiNoti, True, False)
            End If

            ' These keep their initial values when no file exists, so the survey-specific steps
            ' near the end (ReplacedSurvey, survey bounds) are skipped.
            Dim idSur As Integer = -1
            Dim sur As CubeDoc.CubeSurvey = Nothing

            ' *** IMPORTA IL FILEBOOK
            If esiste = True Then
                ' apre il file di testo e lo legge riga per riga

                ' se il flag e' true e se ho scelto di attendere l'inserimento del nome libretto ...
                ' verifica il nome del libretto ...
                ' CASO LIBRETTO OBSOLETO: ESISTE NELL'ARCHIVIO DEI TPS UN LIBRETTO CON LO STESSO NOME
                ' propone nome alternativo e verifica che non sia gia' usato
                If myform.DuplicateFieldbookName Then

                    ' Poiche' l'utente ha dato un libretto gia' esistente ...
                    ' ... propone uno nuovo e verifica uniqueness
                    myform.NomeLibretto = fbook.FindUniqueSurveyDuplicateName(myform.NomeLibretto)

                ElseIf TipoOperazione = "fromfieldbook" Then
                    ' Reimporting from a fieldbook reuses the survey last picked in
                    ' frm_selezionaLibretto. When it is found, the points' previous status is
                    ' saved before the survey is cleared, and Rimpiazzato then steers the
                    ' fixed-coordinate handling and the ReplacedSurvey call further down.
                    sur = fbook.SurveyByName(frm_selezionaLibretto.lastSelectedSurveyName, -1)
                    If Not IsNothing(sur) Then
                        points.SavePreviusStatusOfPts()
                        sur.Clear()
                        sur.Rimpiazzato = True
                    End If
                End If

                ' A new survey is appended in every case where no existing survey was reused: a
                ' renamed duplicate, an ordinary import, or a fromfieldbook lookup that found
                ' nothing.
                If IsNothing(sur) Then
                    ' Add the new survey
                    tmptotelib = tmptotelib + 1
                    sur = fbook.AddNewSurvey(myform.NomeLibretto, -1)
                End If

                ' The survey's own position in the fieldbook becomes its idLibretto, for both
                ' newly added and reused surveys.
                idSur = fbook.SurveyToSurveyIndex(sur)

                ' INSERISCI I DATI TECNICI SPECIFICI DEL LIBRETTO
                sur.idLibretto = idSur
                ' Every technical field is reset, so a reused survey carries nothing over;
                ' unused_FattScala is set to 1 and the translation to 0, giving an identity
                ' transform.
                sur.Elaborato = False
                sur.TipoTrasfGPS = CubeDoc.CubeSurvey.TipoTrasfGPSEnum.nessuna
                sur.unused_FusoUTM = 0
                sur.flgHidden = False
                sur.unused_Param2 = 0
                sur.unused_Param3 = 0
                sur.unused_Param4 = 0
                sur.unused_Param5 = 0
                sur.unused_Param6 = 0
                sur.unused_Param7 = 0
                sur.unused_TipoAltiGPS = 0
                sur.unused_FattScala = 1
                sur.unused_Rotazione = 0
                sur.unused_Traslazione.x = 0
                sur.unused_Traslazione.y = 0
                sur.unused_Traslazione.z = 0
                sur.FileGrid = ""
                sur.unused_idLibPregeo = 0
                sur.unused_DirImmagini = ""
                sur.Annotazioni = ""

                ' Only a reimport from an existing fieldbook clears the reprocess flag; other
                ' operation types leave it as it was.
                If TipoOperazione = "fromfieldbook" Then
                    sur.daRielaborare = False
                End If


                ' The file is read with the system default encoding, so characters outside that
                ' code page are not preserved.
                Dim tx_dati As New StreamReader(finelibretto, System.Text.Encoding.Default)

                Dim psbool As Char
                Dim linea As String

                ' Chr(1) is the field separator passed to StringUtils.estrai; fields are then read
                ' by position through StrEstr, starting at 0.
                psbool = Chr(1)
                linea = tx_dati.ReadLine()
                ' The first line must be exactly "[filedbook]". Otherwise nothing more is read,
                ' and the survey created or cleared above stays empty but is still kept.
                If linea = "[filedbook]" Then
                    ' importa le annotazioni
                    linea = tx_dati.ReadLine()
                    ' The estrai result chooses how the second line is used: 0 stores the whole
                    ' line as annotations, 1 stores field 0, and anything larger leaves
                    ' Annotazioni empty and reads the angle mode from field 15.
                    Dim tmpppoint As Integer = StringUtils.estrai(psbool, linea)
                    If tmpppoint = 0 Then
                        sur.Annotazioni = linea
                    ElseIf tmpppoint = 1 Then
                        sur.Annotazioni = StringUtils.StrEstr(0)
                    Else
                        ' verifica se si tratta di un segno meno
                        Dim valdx As Boolean = (tmpppoint < 15)
                        ' Below 15 the field 15 is treated as absent. For example, field 15 "1"
                        ' selects degrees-minutes-seconds; "7" falls to Case Else; "abc" fails
                        ' TryParse; the last two both give grads.
                        Dim valsx As Boolean = Integer.TryParse(StringUtils.StrEstr(15), var_globalGPS.ComeRappresento)
                        If valdx Or Not valsx Then var_globalGPS.ComeRappresento = 0

                        Select Case var_globalGPS.ComeRappresento
                            Case 0
                                var_globalGPS.RappresentazioneAngolare = "Grads (g)"
                            Case 1
                                var_globalGPS.RappresentazioneAngolare = "GG° MM' SS.SSSS"""
                            Case Else
                                var_globalGPS.RappresentazioneAngolare = "Grads (g)"
                        End Select
                        ' The chosen angle representation is global and persisted to the user
                        ' settings immediately, so it outlives this import.
                        My.Settings.RappresentazioneAngolare = var_globalGPS.RappresentazioneAngolare
                        My.Settings.Save()

                    End If
                    ' legge il dimensionamento
                    linea = tx_dati.ReadLine()
                    ' The dimension line must give exactly two fields, "dm" and the station count;
                    ' any other shape skips all station blocks.
                    tmpppoint = StringUtils.estrai(psbool, linea)
                    If tmpppoint = 2 Then
                        If StringUtils.StrEstr(0) = "dm" Then
                            ' Val stops at the first character it cannot parse, so "12abc" gives
                            ' 12 and an empty field gives 0.
                            Dim dimensione_libretto As Integer = Val(StringUtils.StrEstr(1))
                            Dim dimensione_misure As Integer
                            ' The loop variable i is the procedure-level one declared above; it is
                            ' reused later for the CoordP loop, which is safe only because this
                            ' loop has finished by then.
                            For i = 1 To dimensione_libretto
                                linea = tx_dati.ReadLine()
                                ' Each iteration expects one block: "[misurefieldbook]", a "dm"
                                ' line with the measure count, a "ds" station line, that many
                                ' measure lines, then one trailing line. If a header does not
                                ' match, that iteration reads nothing further, so the remaining
                                ' blocks shift.
                                If linea = "[misurefieldbook]" Then
                                    linea = tx_dati.ReadLine()
                                    tmpppoint = StringUtils.estrai(psbool, linea)
                                    If StringUtils.StrEstr(0) = "dm" Then
                                        dimensione_misure = Val(StringUtils.StrEstr(1))
                                        ' LEGGE DATI STAZIONE
                                        linea = tx_dati.ReadLine()
                                        tmpppoint = StringUtils.estrai(psbool, linea)
                                        If StringUtils.StrEstr(0) = "ds" Then
                                            Dim Station As CubeDoc.CubeTPSStation
                                            ' Field 1 is the station name; stations are appended
                                            ' in file order, which fixes the station index that
                                            ' CoordP's IndS refers to later.
                                            Station = sur.AddNewTPStation(StringUtils.StrEstr(1), -1)

                                            'coordinate del punto
                                            ris_dist = Val(Replace(StringUtils.StrEstr(6), ",", "."))
                                            ' These three variables are reused as scratch for the
                                            ' station X, Y, Z read from fields 6, 7 and 8.
                                            ris_azim = Val(Replace(StringUtils.StrEstr(7), ",", "."))
                                            ris_dev1 = Val(Replace(StringUtils.StrEstr(8), ",", "."))

                                            ' Commas are swapped for dots because Val only accepts
                                            ' a dot as decimal separator: "1,55" becomes 1.55,
                                            ' while Val("1,55") alone would give 1.
                                            Station.HsStazione = Val(Replace(StringUtils.StrEstr(2), ",", "."))
                                            Station.InfoStazione = StringUtils.StrEstr(3)
                                            Station.CodiceStazione = StringUtils.StrEstr(4)
                                            Station.TipoStazione = StringUtils.StrEstr(5)
                                            Station.CoordinateStazione.x = ris_dist
                                            Station.CoordinateStazione.y = ris_azim
                                            Station.CoordinateStazione.z = ris_dev1
                                            Station.GeograficheStazione.Lat = Val(Replace(StringUtils.StrEstr(9), ",", "."))
                                            Station.GeograficheStazione.Lon = Val(Replace(StringUtils.StrEstr(10), ",", "."))
                                            Station.GeograficheStazione.Alt = Val(Replace(StringUtils.StrEstr(11), ",", "."))
                                            ' Integer and colour fields skip the comma replacement
                                            ' since they carry no decimals.
                                            Station.AttivoStazione = Val(StringUtils.StrEstr(12))
                                            Station.LayerStazione = Val(StringUtils.StrEstr(13))
                                            Station.ColoreSimbStazione = Val(StringUtils.StrEstr(14))
                                            Station.ColoreTxtStazione = Val(StringUtils.StrEstr(15))
                                            Station.DimSimbStazione = Val(Replace(StringUtils.StrEstr(16), ",", "."))
                                            Station.RotSimbStazione = Val(Replace(StringUtils.StrEstr(17), ",", "."))
                                            Station.HFontStazione = Val(Replace(StringUtils.StrEstr(18), ",", "."))
                                            Station.NomeFontStazione = StringUtils.StrEstr(19)
                                            Station.OffsetStazione.x = Val(Replace(StringUtils.StrEstr(20), ",", "."))
                                            Station.OffsetStazione.y = Val(Replace(StringUtils.StrEstr(21), ",", "."))
                                            Station.SimboloStazione = Val(StringUtils.StrEstr(22))
                                            ' elabora le misure
                                            For u = 1 To dimensione_misure
                                                ' Exactly dimensione_misure lines are consumed
                                                ' whatever their tag; a line not tagged "mi" is read
                                                ' and dropped, so the count must include such lines.
                                                linea = tx_dati.ReadLine()
                                                tmpppoint = StringUtils.estrai(psbool, linea)
                                                If StringUtils.StrEstr(0) = "mi" Then

                                                    Dim Measure As CubeDoc.CubeTPSMeasure
                                                    ' Measures are appended in file order, which fixes
                                                    ' the measure index that CoordP's IndP refers to
                                                    ' later.
                                                    Measure = Station.AddNewTPSMeasure(StringUtils.StrEstr(1), -1)

                                                    ' Measure coordinates sit at fields 28–30, after the
                                                    ' angle, distance and environment fields 5–27.
                                                    ris_dist = Val(Replace(StringUtils.StrEstr(28), ",", "."))
                                                    ris_azim = Val(Replace(StringUtils.StrEstr(29), ",", "."))
                                                    ris_dev1 = Val(Replace(StringUtils.StrEstr(30), ",", "."))

                                                    Measure.HpPunto = Val(Replace(StringUtils.StrEstr(2), ",", "."))
                                                    Measure.InfoPunto = StringUtils.StrEstr(3)
                                                    Measure.CodicePunto = StringUtils.StrEstr(4)
                                                    Measure.LOdiritta = Val(Replace(StringUtils.StrEstr(5), ",", "."))
                                                    Measure.LOrovescia = Val(Replace(StringUtils.StrEstr(6), ",", "."))
                                                    Measure.LOmedia = Val(Replace(StringUtils.StrEstr(7), ",", "."))
                                                    Measure.LOcorretta = Val(Replace(StringUtils.StrEstr(8), ",", "."))
                                                    Measure.LOcalcolo = Val(Replace(StringUtils.StrEstr(9), ",", "."))
                                                    Measure.LVdiritta = Val(Replace(StringUtils.StrEstr(10), ",", "."))
                                                    Measure.LVrovescia = Val(Replace(StringUtils.StrEstr(11), ",", "."))
                                                    Measure.LVmedia = Val(Replace(StringUtils.StrEstr(12), ",", "."))
                                                    Measure.LVcorretta = Val(Replace(StringUtils.StrEstr(13), ",", "."))
                                                    Measure.LVcalcolo = Val(Replace(StringUtils.StrEstr(14), ",", "."))
                                                    Measure.DTdiritta = Val(Replace(StringUtils.StrEstr(15), ",", "."))
                                                    Measure.DTrovescia = Val(Replace(StringUtils.StrEstr(16), ",", "."))
                                                    Measure.DTmedia = Val(Replace(StringUtils.StrEstr(17), ",", "."))
                                                    Measure.DTcorretta = Val(Replace(StringUtils.StrEstr(18), ",", "."))
                                                    Measure.DTcalcolo = Val(Replace(StringUtils.StrEstr(19), ",", "."))
                                                    Measure.DTorizzontale = Val(Replace(StringUtils.StrEstr(20), ",", "."))
                                                    Measure.Dislivello = Val(Replace(StringUtils.StrEstr(21), ",", "."))
                                                    Measure.Temperatura = Val(Replace(StringUtils.StrEstr(22), ",", "."))
                                                    Measure.Pressione = Val(Replace(StringUtils.StrEstr(23), ",", "."))
                                                    Measure.ECCtrasversale = Val(Replace(StringUtils.StrEstr(24), ",", "."))
                                                    Measure.ECCorizzontale = Val(Replace(StringUtils.StrEstr(25), ",", "."))
                                                    Measure.CostantePrisma = Val(Replace(StringUtils.StrEstr(26), ",", "."))
                                                    ' Field 27 goes through Val and is assigned to
                                                    ' _TipoPunto.
                                                    Measure._TipoPunto = Val(StringUtils.StrEstr(27))
                                                    Measure.CoordinatePunto.x = ris_dist
                                                    Measure.CoordinatePunto.y = ris_azim
                                                    Measure.CoordinatePunto.z = ris_dev1
                                                    Measure.GeografichePunto.Lat = Val(Replace(StringUtils.StrEstr(31), ",", "."))
                                                    Measure.GeografichePunto.Lon = Val(Replace(StringUtils.StrEstr(32), ",", "."))
                                                    Measure.GeografichePunto.Alt = Val(Replace(StringUtils.StrEstr(33), ",", "."))
                                                    Measure.SchedaPunto = Val(StringUtils.StrEstr(34))
                                                    Measure.PhotoPunto = Val(StringUtils.StrEstr(35))
                                                    Measure.StratoPunto = Val(StringUtils.StrEstr(36))
                                                    Measure.AttivoPunto = Val(StringUtils.StrEstr(37))
                                                    Measure.LayerPunto = Val(StringUtils.StrEstr(38))
                                                    Measure.ColoreSimbPunto = Val(StringUtils.StrEstr(39))
                                                    Measure.ColoreTxtPunto = Val(StringUtils.StrEstr(40))
                                                    Measure.DimSimbPunto = Val(Replace(StringUtils.StrEstr(41), ",", "."))
                                                    Measure.RotSimbPunto = Val(Replace(StringUtils.StrEstr(42), ",", "."))
                                                    Measure.HFontPunto = Val(Replace(StringUtils.StrEstr(43), ",", "."))
                                                    Measure.NomeFontPunto = StringUtils.StrEstr(44)
                                                    Measure.OffsetPunto.x = Val(Replace(StringUtils.StrEstr(45), ",", "."))
                                                    Measure.OffsetPunto.y = Val(Replace(StringUtils.StrEstr(46), ",", "."))
                                                    Measure.SimboloPunto = Val(StringUtils.StrEstr(47))
                                                    ' Field 48 is stored as raw text with no numeric
                                                    ' conversion.
                                                    Measure.TempoMisura = StringUtils.StrEstr(48)

                                                End If
                                            Next u
                                            ' The line after the last measure is read and
                                            ' discarded; it closes the station block so the next
                                            ' iteration starts on the next "[misurefieldbook]"
                                            ' header.
                                            linea = tx_dati.ReadLine()
                                        End If
                                    End If
                                End If
                            Next i
                        End If
                    End If
                End If

                'close data file
                tx_dati.Close()
                ' The reader is closed and disposed before deletion, since File.Delete fails on a
                ' file that is still open.
                tx_dati.Dispose()

                ' qui e' indispensabile che il file sia cancellato!
                Try
                    ' Any failure to delete is swallowed, so the import continues even if the file
                    ' stays on disk.
                    File.Delete(finelibretto)
                Catch ex As Exception

                End Try
            End If

            Dim numelem As Integer
            ' When the dialog left CoordP as Nothing, reading Length throws and the count falls
            ' back to 0, so no points are merged.
            Try
                numelem = myform.CoordP.Length
            Catch
                numelem = 0
            End Try

            ' inizio marks the point count before new points are appended; cancelling the
            ' common-points dialog deletes everything after this index.
            inizio = points.GetCount()
            totpt = inizio

            ' R2SB di riferimento
            Dim R2SB As CalcR2S2D = rito.mCAD2DWindow.R2S2D
            Dim Bounds As CubeDoc.Types.coRect2d    'limiti della finestra, totali oppure del libretto appena inserito
            Bounds.SetAllNaNs()

            ' Point additions are bracketed by NotifyBeginAddingNew and NotifyEndAddingNew below;
            ' keep new add paths inside this pair.
            points.NotifyBeginAddingNew()

            For i = 1 To numelem

                ' Entries whose Stato is -10 are skipped entirely: no point, no coordinate source,
                ' no bounds contribution.
                If myform.CoordP(i - 1).Stato <> -10 Then

                    ' Points are matched by name, so an existing point is updated in place and
                    ' only unknown names are appended.
                    Dim point As CubeDoc.CubePuntoTopo = points.PointByName(myform.CoordP(i - 1).Nome)

                    If IsNothing(point) Then
                        totpt = totpt + 1
                        point = points.AddNewPoint(myform.CoordP(i - 1).Nome, -1)
                    End If

                    ' The coordinate assembled here is what measure points and reference points
                    ' use; station points use the station's parsed coordinates instead.
                    ris_dist = myform.CoordP(i - 1).Cx
                    ris_azim = myform.CoordP(i - 1).Cy
                    Dim coord As CubeDoc.Types.co3d
                    coord.x = ris_dist
                    coord.y = ris_azim
                    coord.z = myform.CoordP(i - 1).Cz

                    point.Descrizione = myform.CoordP(i - 1).Info
                    point.Code = ""
                    ' Every point this routine touches gets Tipo 2 and an empty code, whichever
                    ' branch it takes.
                    point.Tipo = 2

                    Dim ind_stazione As Integer = myform.CoordP(i - 1).IndS
                    Dim ind_punto As Integer = myform.CoordP(i - 1).IndP

                    ' IndS = 0 with IndP = 0 marks a reference point styled from the dialog's "_1"
                    ' settings. Fixed coordinates are added only when the point has no coordinate
                    ' source yet, so an existing point keeps its sources.
                    If ind_stazione = 0 And ind_punto = 0 Then
                        ' punto di riferimento
                        point.Layer = myform.LayerPunto_1
                        point.Risorsa = ""
                        point.NomeFont = myform.NomeFontPunto_1
                        point.HFont = myform.HFontPunto_1
                        point.OffsetX = myform.offDxp_1
                        point.OffsetY = myform.offDyp_1
                        point.ColoreTxt = myform.ColoreTxtPunto_1
                        point.ColoreSimb = myform.ColoreSimbPunto_1
                        point.DimSimb = myform.DimSimbPunto_1
                        point.RotSimb = myform.RotSimbPunto_1
                        point.Simbolo = myform.SimboloPunto_1

                        If point.HasAnyCoordSources() = False Then
                            point.AddFixedCoords(True, coord)
                        End If

                    Else
                        ' punto letto in stazione
                        ' LEGGI LAYER E RISORSA E FONT E SECC.3 HEADER (X,Y,Z,LAT,LONG,ALT), FILE GBL
                        Dim Station As CubeDoc.CubeTPSStation = sur.TPSStationByIndex(ind_stazione)

                        ' IndP = 0 with a station index means the point is the station itself,
                        ' styled and positioned from the station parsed above.
                        If ind_punto = 0 Then
                            point.Layer = Station.LayerStazione
                            point.Risorsa = ""
                            point.NomeFont = Station.NomeFontStazione
                            point.HFont = Station.HFontStazione
                            point.OffsetX = Station.OffsetStazione.x
                            point.OffsetY = Station.OffsetStazione.y
                            point.ColoreTxt = Station.ColoreTxtStazione
                            point.ColoreSimb = Station.ColoreSimbStazione
                            point.DimSimb = Station.DimSimbStazione
                            point.RotSimb = Station.RotSimbStazione
                            point.Simbolo = Station.SimboloStazione

                            ' Both branches add the station coordinate source. The only difference
                            ' is that a point without fixed coordinates before the clear also gets
                            ' fixed coordinates, and only when the station type is 2.
                            If point.BeforeClearHadFixedCoord Then
                                'adds the coordinates from measure source
                                point.AddCoordSource(True, CubeDoc.PointCoordSourceType.PointCoordSourceTPSStat, Station.GetUIDValue(), Station.CoordinateStazione)
                            Else
                                'adds the coordinates from measure source
                                point.AddCoordSource(True, CubeDoc.PointCoordSourceType.PointCoordSourceTPSStat, Station.GetUIDValue(), Station.CoordinateStazione)

                                'add fixed coordatines only for reference station type
                                If Station.TipoStazione = 2 Then
                                    point.AddFixedCoords(False, Station.CoordinateStazione)
                                End If
                            End If

                            ' Station points are registered with the station's own coordinates,
                            ' matching the source added just above.
                            CommonPtsMgr.RegisterAsImportedPoint(CubeDoc.PointCoordSourceType.PointCoordSourceTPSStat, Station.GetUIDValue(), point.Nome, Station.CoordinateStazione)
                        Else
                            'In this case the point has been detected together with a measure

                            ' LEGGI LAYER E RISORSA E FONT E SECC.3 HEADER (X,Y,Z,LAT,LONG,ALT), DATI GBL DA MISURA
                            Dim Measure As CubeDoc.CubeTPSMeasure = Station.TPSMeasureByIndex(ind_punto)

                            ' Otherwise IndP selects the measure within the station IndS, and both
                            ' indexes follow the file order used when they were appended.
                            point.Layer = Measure.LayerPunto
                            point.Risorsa = ""
                            point.NomeFont = Measure.NomeFontPunto
                            point.HFont = Measure.HFontPunto
                            point.OffsetX = Measure.OffsetPunto.x
                            point.OffsetY = Measure.OffsetPunto.y
                            point.ColoreTxt = Measure.ColoreTxtPunto
                            point.ColoreSimb = Measure.ColoreSimbPunto
                            point.DimSimb = Measure.DimSimbPunto
                            point.RotSimb = Measure.RotSimbPunto
                            point.Simbolo = Measure.SimboloPunto

                            ' Both branches add the measure source with the dialog's coordinate.
                            ' When the point had no fixed coordinates before the clear and the
                            ' survey was replaced, any fixed coordinates are then removed.
                            If point.BeforeClearHadFixedCoord Then
                                'adds the coordinates from measure source
                                point.AddCoordSource(True, CubeDoc.PointCoordSourceType.PointCoordSourceTPSMeas, Measure.GetUIDValue(), coord)
                            Else
                                'adds the coordinates from measure source
                                point.AddCoordSource(True, CubeDoc.PointCoordSourceType.PointCoordSourceTPSMeas, Measure.GetUIDValue(), coord)

                                'Remove all fixed coordatines only if the files already existed and have been "Rimpiazzato"
                                If sur.Rimpiazzato Then
                                    point.RemoveFixedCoords()
                                End If
                            End If

                            ' Measure points are registered with the dialog's coordinate, the same
                            ' value added as their source.
                            CommonPtsMgr.RegisterAsImportedPoint(CubeDoc.PointCoordSourceType.PointCoordSourceTPSMeas, Measure.GetUIDValue(), point.Nome, coord)
                        End If

                    End If

                    ' memorizza gli scarti quadratici medi del punto
                    point.sqmE = myform.CoordP(i - 1).dx
                    ' The dialog's dx, dy, dz become the point's east, north and height standard
                    ' deviations.
                    point.sqmN = myform.CoordP(i - 1).dy
                    point.sqmZ = myform.CoordP(i - 1).dz

                    point.Sel = False
                    ' Each merged point is deselected and labelled with the "[nome]" template
                    ' before its position widens Bounds.
                    point.Etichetta = "[nome]"
                    Bounds.Add(coord.as_co2d)
                End If
            Next

            points.NotifyEndAddingNew()


            ' *** IMPORTA PUNTI CONOSCIUTI
            If Not calledFromDATPregeo AndAlso (CommonPtsMgr.RemoveNonCommonPoints() > 0 Or CommonPtsMgr.AreThereExistingTopoPoints) Then
                ' Because Or does not short-circuit, RemoveNonCommonPoints runs whenever the
                ' caller is not DATPregeo. The dialog opens when it removed any entry or when
                ' existing topo points are involved.
                Dim frm_conunpt As New frm_TabellaPuntiComuni()
                frm_conunpt.ShowDialog()

                ' Cancelling removes only points appended after inizio; the survey records and
                ' edits to pre-existing points stay.
                If var_global.Annulla = True Then
                    ' Cancel command add point
                    points.DeleteAllPointsAfterIndex(inizio)
                    frm_conunpt.Close()
                    frm_conunpt.Dispose()
                    myform.Close()
                    myform.Dispose()
                    Exit Sub
                End If
                frm_conunpt.Close()
                frm_conunpt.Dispose()
            End If

            If Not IsNothing(sur) AndAlso sur.Rimpiazzato Then
                ' A reused survey is reported to the fieldbook as replaced only after the points
                ' and common points are settled.
                fbook.ReplacedSurvey(sur)
            End If

            'aggiorna campo Field book limits by loaded files
            Dim BoundLib As CubeDoc.Types.coRect3d = doc1.Get3DLimits() 'la funzione che calcola da GetLimits torna valori 3D con z=0
            ' The viewport uses the survey's own extent when a survey was imported; otherwise it
            ' keeps the extent of the merged points.
            If Not IsNothing(sur) Then
                Bounds = sur.CalcSurveyBounds(True).as_coRect2D
            End If

            ' The drawing bounds come from the whole document and the viewport from the import, so
            ' the view zooms to the new data within the full drawing extent.
            R2SB.SetDwgRealBounds(BoundLib.as_coRect2D())
            R2SB.SetViewportBounds(Bounds)

            ' ricostruisce le linee del libretto
            rito.CostruisceLineeLibretto()

            ' The pixel scale is recomputed after the bounds change and before the graphics are
            ' regenerated.
            var_globalGPS.FattoreScalaPixel2D(True)

            rito.RigeneraGrafica(False)

            ' Aggiorna la lista dei nomi dei Layer Attivi
            rito.PopolaListaLayer()

            ' AGGIORNA AUTOGESTIONE PROGETTO
            rito.AggiornaAutoGestioneProgetto()

        End If

        ' Reached on the import path and when insertion was not requested; the early exits above
        ' close and dispose the dialog themselves.
        myform.Close()
        myform.Dispose()
    End Sub

End Module

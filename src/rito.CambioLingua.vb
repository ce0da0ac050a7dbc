' Handles several main-form tasks: reapplying translated texts after a language change, opening a
' work file passed on the command line, clearing temporary files and writing an info file, loading
' line types from a text resource, and applying the units dialog. Each routine reads and writes
' shared globals, such as the active document, the temp and resource folders, `ModUniMeasure` and
' `My.Settings`, rather than passing data between the routines. The command-line opener hands
' three parameter objects to `CubeProjectLoader.ApriFileLavoro` and copies the outputs back into
' form globals. The opener then redraws and refreshes lists whether or not the load succeeded.
Imports System.Text
Imports System.Runtime.Interopservices
Imports AppShared.FileUtils
Imports CubeDoc
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.AppReferences
Imports CubeOfficeAppCore.var_global

Imports AppShared
Imports System.Runtime.InteropServices.Marshal
Imports CubeOfficeAppCore.CubeProjectLoader.SerialMisure
Imports System.Windows.Forms
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

    ''' <summary>
    ''' Refreshes only the texts that depend on the current message table and are not rebuilt
    ''' elsewhere: the first section project's name, the unit label, and the first entry of the
    ''' colour and thickness lists.
    ''' </summary>
    Sub ApplicaCambioLingua() Implements CubeOfficeAppCore.RitoInterfaceDef.ApplicaCambioLingua
        Dim mDocument As CubeDoc.CubeDocument
        mDocument = getActiveDocument()
        With mDocument
            Dim mLayers As CubeDoc.CubeLayers = mDocument.GetLayers
            Dim mProgSez As CubeDoc.CubeProgettiSez = mDocument.GetProgSez

            'Rinomina progetto sezione preimpostato dopo cambio lingua
            Dim ProgSezPredef As CubeDoc.CubeProgSez = Nothing
            ' The first section project is renamed only when at least one exists; with an empty
            ' collection the renaming is skipped.
            If mProgSez.GetCount > 0 Then
                ProgSezPredef = mProgSez.ProgSezByIndex(0)
            End If
            If Not IsNothing(ProgSezPredef) Then
                ProgSezPredef.Nome = MsgLoaderImp.GetMsg(461)
            End If

            ' Rewrites the unit label from the current `UniMisDist`, so the label follows the new
            ' language without changing the unit.
            ModUniMeasure.SetTextLbl(LblUniMis, ModUniMeasure.UniMisDist)

            'Cambia testo dei combrox colore e spessore
            ListColor.Items(0) = MsgLoaderImp.GetMsg(567)
            ' The thickness entry shows the active layer's `Spessore` divided by 10 with two
            ' decimals, so a `Spessore` of 35 is shown as 3.50 after the translated prefix.
            ListSpess.Items(0) = MsgLoaderImp.GetMsg(567) & ": " & AppSharedCS.NumFormat.MyOutFormat(mLayers.GetActiveLayer.Spessore / 10, "0.00", 0)
        End With
    End Sub

    '************************************************************************
    '*  SUB : HandleCommandLineParams                                       *
    '*  Inizializzazione programma                                          *
    '*  Creata il 07/05/2007                                                *
    '************************************************************************
    Private Sub HandleCommandLineParams()   '**** Sub aggiunta versione 1.1.6
        'controllo se è stato passato un file al programma
        If My.Application.CommandLineArgs.Count > 0 Then
            'retrieving the last command line arg
            Dim lastCmdLineArg As String = My.Application.CommandLineArgs.Item(My.Application.CommandLineArgs.Count - 1).Trim.ToLower
            ' The switch is compared trimmed and lower-cased, so " -RESET" also matches; it resets
            ' the layout and opens no file.
            If lastCmdLineArg = "-reset" Then
                'inizializzazione layout
                GetLayout(True)
                Exit Sub
            Else
                ' Any other last argument is taken as a file path after the normal layout is
                ' loaded.
                GetLayout(False)
            End If

            'Apri file in doppio click dell'utente
            Dim f As String = My.Application.CommandLineArgs.Item(My.Application.CommandLineArgs.Count - 1)

            ' The path uses the argument as given, without the trim and lower-casing applied for
            ' the switch test. If the file is not ready, the routine leaves before the wait cursor
            ' is set, so no cursor restore is needed.
            If Not FileReady(f, True) Then Exit Sub

            Dim myBackupFile As String
            Cursor.Current = Cursors.WaitCursor     '**** Agg 1.1.22

            ' The loader takes three objects: inputs (the file), values it may both read and
            ' change (the autosave minutes), and outputs that are copied into the form only on
            ' success.
            Dim paramsA As New CubeProjectLoader.ApriFileLavoroInParams()
            paramsA.FileLavoro = f

            Dim paramsB As New CubeProjectLoader.ApriFileLavoroInOutParams()
            paramsB.MinAutosave = MinAutosave
            Dim paramsC As New CubeProjectLoader.ApriFileLavoroOutParams()
            Dim result As Boolean
            result = CubeProjectLoader.ApriFileLavoro(paramsA, paramsB, paramsC)
            If result Then
                MinAutosave = paramsB.MinAutosave

                ' The drawing settings below are copied only when the load succeeds; on failure
                ' the globals keep their earlier values.
                ScalaPianta = paramsC.ScalaPianta
                SpessoriVideo = paramsC.SpessoriVideo

                'variabili DIMENSIONE lineare
                DMOffSet1 = paramsC.DMOffSet1
                DMOffSet2 = paramsC.DMOffSet2
                DMTipoSimb = paramsC.DMTipoSimb
                DMPrec = paramsC.DMPrec
                DMSopprimi = paramsC.DMSopprimi
                DMSimb = paramsC.DMSimb
                DMHText = paramsC.DMHText
                DMPosQt = paramsC.DMPosQt
                DMFont = paramsC.DMFont
                DMPrefix = paramsC.DMPrefix
                DMSuffix = paramsC.DMSuffix
                DMTpSimbQt = paramsC.DMTpSimbQt
                DMSimbQt = paramsC.DMSimbQt

                Elevazione = paramsC.Elevazione

                ModoQuota = paramsC.ModoQuota

                ' Copies exactly 8 elements, so both the output array and the form's `PosFincSez`
                ' must have at least 8 slots, or `Array.Copy` throws.
                Array.Copy(paramsC.PosFincSez, PosFincSez, 8)

                'variabili PUNTO singolo
                PtModoRil = paramsC.PtModoRil
                PtDimEtic = paramsC.PtDimEtic
            End If

            If result Then
                'creazione backup file thp:
                myBackupFile = System.IO.Path.ChangeExtension(f, AppStartup.backupExtens)
                ' The backup sits beside the opened file with the backup extension and overwrites
                ' any earlier backup; it is made only after a successful load.
                System.IO.File.Copy(f, myBackupFile, True)
            End If

            ' Redraw, command echo, layer list and command reset run on both outcomes so the form
            ' reflects whatever document is now active.
            RigeneraGrafica(False)
            InviaComando(MsgLoaderImp.GetMsg(1088), False)     '**** Agg 1.0.1
            PopolaListaLayer()
            Rito_ResettaComandi.ResettaComandi()

            Salvato = True
            If result Then
                FileThpAperto = f
                Salvato = True

                Dim NomeProdotto = AppStartup.NomeProdotto
                Me.Text = NomeProdotto & " - [" & FileThpAperto & "]"
                AggiornaLavoriRecenti()
            Else
                ' On failure the title falls back to a message text, and the scale list and
                ' `CharFact` use `ScalaPianta`, which still holds its previous value because the
                ' outputs were not copied.
                FileThpAperto = ""
                Salvato = False
                Me.Text = MsgLoaderImp.GetMsg(430)
                ListScale.Text = "1:" & ScalaPianta.ToString.Trim
                CharFact = ScalaPianta
            End If
            AggiornaAutoGestioneProgetto()
            Cursor.Current = Cursors.Default     ' cursor

        Else    'altrimenti imposto file nuovo
            GetLayout(False)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the temp folder's working files, disposes raster bitmaps, recreates an empty undo
    ''' file, and then always writes a small info file. An error in the cleanup shows a message and
    ''' skips the remaining deletions, but the info file is still written.
    ''' </summary>
    Private Sub CancellaFileTemp()  '**** Sub aggiunta versione 1.1.8
        Dim entRaster As CubeDoc.CubeEntRaster = getActiveDocument.GetEntRaster
        Dim j As Short 'contatore
        Dim myfile As String
        Dim ErrStr As String

        Try
            'cancellazione dei file temporanei del raster
            MemUndo.Close()
            ' `mStrTempFolder` is joined to file names by plain concatenation below, so it must
            ' end with a path separator.
            Dim di As New System.IO.DirectoryInfo(mStrTempFolder)
            Dim aryFi As System.IO.FileInfo() = di.GetFiles("*.tmp")
            Dim fi As System.IO.FileInfo
            For Each fi In aryFi
                System.IO.File.Delete(fi.FullName)
            Next fi
            Dim mImageRaster As CubeDoc.Types.RasterImage
            ' Raster entries are read from index 1 up to `GetCount`; only rasters whose `Layer` is
            ' above 0 are handled.
            For j = 1 To entRaster.GetCount       'ciclo per ogni raster
                mImageRaster = entRaster.EntRasterByIndex(j)   '**** Agg 1.3.02
                If mImageRaster.Layer > 0 Then  '**** Agg 1.3.02
                    mImageRaster.Bmp.Dispose()
                    ' The temp copy name is the character length of the raster's full path
                    ' followed by its file name. For example, "C:\img\a.bmp" has 12 characters and
                    ' gives "12a.bmp" in the temp folder.
                    myfile = mStrTempFolder & mImageRaster.FileRaster.Length.ToString.Trim & System.IO.Path.GetFileName(mImageRaster.FileRaster)
                    If FileReady(myfile, True) Then System.IO.File.Delete(myfile)
                End If          '**** Agg 1.3.02
            Next
            ' Recreates the first undo file holding one Int16 zero (2 bytes), so the undo data
            ' starts from an empty state.
            MemUndo = New System.IO.BinaryWriter(System.IO.File.Open(mStrTempFolder & "cubeundo1.tmp", System.IO.FileMode.Create))
            MemUndo.Write(Convert.ToInt16(0))       '**** Agg 1.1.9
            MemUndo.Close()

            'Cancella tutti i file tdl e rep
            aryFi = di.GetFiles("*.tdl")
            For Each fi In aryFi
                System.IO.File.Delete(fi.FullName)
            Next fi

            aryFi = di.GetFiles("*.rep")
            For Each fi In aryFi
                System.IO.File.Delete(fi.FullName)
            Next fi

            ' Every *.txt in the temp folder is deleted here, before the info file below is
            ' created, so the new file is not removed.
            aryFi = di.GetFiles("*.txt")
            For Each fi In aryFi
                System.IO.File.Delete(fi.FullName)
            Next

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message & MsgLoaderImp.GetMsg(466), MsgLoaderImp.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        ' Runs outside the Try, so the info file is written even when the cleanup failed; its name
        ' comes from the message table with a .txt extension.
        ErrStr = mStrTempFolder & MsgLoaderImp.GetMsg(1400) & ".txt"
        Dim sw As New System.IO.StreamWriter(ErrStr, False, System.Text.Encoding.Default)
        sw.WriteLine("*************************************************************************")
        sw.WriteLine(AppStartup.NomeProdotto & " version " & GetVersion())
        sw.WriteLine("Copyright © 2017-2020 - Example Survey Labs   ")
        sw.WriteLine("*************************************************************************")
        ' The composite format keeps the space after the colon, so the date and time are written
        ' with a leading space after the message text.
        sw.WriteLine(MsgLoaderImp.GetMsg(456) & String.Format("{0: dd/MM/yyyy}", Now))
        sw.WriteLine(MsgLoaderImp.GetMsg(457) & String.Format("{0: HH:mm:ss}", Now))
        sw.Close()
        sw.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds the document's line-type table from "linepatt-utf8.txt" in the resource folder, one
    ''' type per accepted line of semicolon-separated fields.
    ''' </summary>
    Private Sub GetLineCAD()  '<- was Sub LineeCAD mod. Settembre 2015
        Dim mLineTable As CubeDoc.CubeLineTable = getActiveDocument.GetLineTable
        ' A missing pattern file shows a message and then `End` terminates the whole application,
        ' because the routine cannot work without the file.
        If Not System.IO.File.Exists(mStrResFolder & "linepatt-utf8.txt") Then
            MessageBox.Show(MsgLoaderImp.GetMsg(467), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End
        End If
        ' Reads the file as UTF-8 and lets a byte-order mark override the encoding.
        Dim fd As New System.IO.StreamReader(mStrResFolder & "linepatt-utf8.txt", System.Text.Encoding.UTF8, True)
        Dim sText As String
        Dim curCount As Short = 0
        ' Clears the table first, so types added by an earlier call are not duplicated. If an
        ' exception stops the loop, types already added stay in the table.
        mLineTable.Clear()
        Try
            While fd.EndOfStream = False
                sText = fd.ReadLine
                ' numCampi is the field count. Fields 0 to 3 are header fields, and fields 4 to
                ' numCampi-1 are the pattern values.
                Dim numCampi As Int16 = AppShared.StringUtils.estrai(";", sText)
                ' Lines with 4 or fewer fields have no pattern value and are skipped without a
                ' message.
                If numCampi > 4 Then
                    ' For "p" lines the number of pattern values must be a multiple of 4. For
                    ' example, numCampi = 12 (8 values) is accepted, while numCampi = 10 (6 values) shows a
                    ' message and skips the line.
                    If AppShared.StringUtils.StrEstr(2) = "p" And (numCampi - 4) Mod 4 <> 0 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(468), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        ' The new type is added to the table before its fields are filled; the
                        ' remaining assignments then complete that entry.
                        Dim mNewLineType As Types.TipoLinea = mLineTable.AddNewLineType()
                        ' An upper bound of numCampi-5 gives numCampi-4 elements. For example, numCampi = 10
                        ' gives Pattern(0 To 5).
                        ReDim mNewLineType.Pattern(numCampi - 5)
                        Dim i As Short
                        'Modifiche apportate in occasione della traduzione in inglese e della internazionalizzazione
                        If CType(AppShared.StringUtils.StrEstr(0), Double) > 16 Then    'se pattern custom o cantiere
                            Select Case AppShared.StringUtils.StrEstr(1)
                                Case "Linea bosco (abeti)"
                                    AppShared.StringUtils.StrEstr(1) = MsgLoaderImp.GetMsg(1504)
                                Case "Linea dir. (frecce)"
                                    AppShared.StringUtils.StrEstr(1) = MsgLoaderImp.GetMsg(1505)
                                Case "Palude"
                                    AppShared.StringUtils.StrEstr(1) = MsgLoaderImp.GetMsg(1506)
                                Case "Linea elettrica"
                                    AppShared.StringUtils.StrEstr(1) = MsgLoaderImp.GetMsg(1507)
                                Case "Gasdotto"
                                    AppShared.StringUtils.StrEstr(1) = MsgLoaderImp.GetMsg(1508)
                                Case "Ferrovia"
                                    AppShared.StringUtils.StrEstr(1) = MsgLoaderImp.GetMsg(1509)
                                Case "Onde"
                                    AppShared.StringUtils.StrEstr(1) = MsgLoaderImp.GetMsg(1510)
                                Case "Zig Zag"
                                    AppShared.StringUtils.StrEstr(1) = MsgLoaderImp.GetMsg(1511)
                                Case "Muro in muratura"
                                    AppShared.StringUtils.StrEstr(1) = MsgLoaderImp.GetMsg(1512)
                                Case "Muro a secco"
                                    AppShared.StringUtils.StrEstr(1) = MsgLoaderImp.GetMsg(1513)
                                Case "Muro di sostegno"
                                    AppShared.StringUtils.StrEstr(1) = MsgLoaderImp.GetMsg(1514)
                                Case "Rete metallica"
                                    AppShared.StringUtils.StrEstr(1) = MsgLoaderImp.GetMsg(1515)
                                Case "Siepe"
                                    AppShared.StringUtils.StrEstr(1) = MsgLoaderImp.GetMsg(1516)
                                Case Else
                                    AppShared.StringUtils.StrEstr(1) = AppShared.StringUtils.StrEstr(1)
                            End Select
                        End If
                        mNewLineType.Nome = AppShared.StringUtils.StrEstr(1)
                        ' `Convert.ToInt16` throws on a code that is not a whole number, such as
                        ' "17.5", which ends the loop through the Catch and shows the read-error
                        ' message.
                        mNewLineType.Tipo = Convert.ToInt16(AppShared.StringUtils.StrEstr(0))
                        ' Field 2 set to "p" marks the type as `MultiCaps`; this is the same flag
                        ' that requires the multiple-of-4 pattern count above.
                        If AppShared.StringUtils.StrEstr(2) = "p" Then
                            mNewLineType.MultiCaps = True
                        Else
                            mNewLineType.MultiCaps = False
                        End If
                        mNewLineType.TipoRacc = Convert.ToInt16(AppShared.StringUtils.StrEstr(3))
                        For i = 0 To (numCampi - 5)
                            ' Commas are turned into periods because `Val` reads only a period as
                            ' the decimal point, whatever the culture; "2,5" becomes 2.5, and text
                            ' that is not a number gives 0.
                            mNewLineType.Pattern(i) = CType(Val(AppShared.StringUtils.StrEstr(i + 4).Replace(",", ".")), Single)
                        Next

                        curCount += 1
                    End If
                End If
            End While
        Catch ex As Exception
            MessageBox.Show(MsgLoaderImp.GetMsg(469), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        fd.Close()
        fd.Dispose()
    End Sub

    ''' <summary>
    ''' Shows the units dialog and, unless it was cancelled, applies the chosen distance unit,
    ''' temperature, pressure, angle unit and decimal counts to the globals and to `My.Settings`,
    ''' then relays out the form.
    ''' </summary>
    Friend Sub ImpostaUnitàMisura()
        Dim unita_di_misura As New FrmUnitàMisure
        Dim unita_di_misura_old As String = ModUniMeasure.UniMisDist
        With unita_di_misura
            .ShowDialog()

            ' `Annulla` is a shared flag checked after the dialog closes; it is reset here so the
            ' next call starts uncancelled, and nothing is applied.
            If Annulla = True Then  '**** Agg 1.4.0
                Annulla = False
                unita_di_misura.Close()     'inserita settembre 2015
                unita_di_misura.Dispose()       '**** Agg 1.3.0 
                Exit Sub
            End If

            ' The distance settings and `UnitàMisuraDefault` are reapplied only when the dialog's
            ' unit text differs from the stored value; the other settings below are always
            ' applied.
            If unita_di_misura_old <> unita_di_misura.ListUniMis.Text Then
                Select Case unita_di_misura.ListUniMis.SelectedIndex
                    Case 0
                        ' For the metric cases `UniMisDist` is the number of units in one metre
                        ' (1, 100, 1000), and millimetres are the small unit with factor 1.
                        ModUniMeasure.UniMisDist = 1.0
                        ModUniMeasure.UnitDistSymb = "m"
                        ModUniMeasure.UnitAreaSymb = "mq"
                        ModUniMeasure.UnitVolumeSymb = "mc"
                        ModUniMeasure.UnitDistSymbMM = "mm"
                        ModUniMeasure.UniMisDistMM = 1
                    Case 1
                        ModUniMeasure.UniMisDist = 100.0
                        ModUniMeasure.UnitDistSymb = "cm"
                        ModUniMeasure.UnitAreaSymb = "cmq"
                        ModUniMeasure.UnitVolumeSymb = "cmc"
                        ModUniMeasure.UnitDistSymbMM = "mm"
                        ModUniMeasure.UniMisDistMM = 1
                    Case 2
                        ModUniMeasure.UniMisDist = 1000.0
                        ModUniMeasure.UnitDistSymb = "mm"
                        ModUniMeasure.UnitAreaSymb = "mmq"
                        ModUniMeasure.UnitVolumeSymb = "mmc"
                        ModUniMeasure.UnitDistSymbMM = "mm"
                        ModUniMeasure.UniMisDistMM = 1
                    Case 3
                        ModUniMeasure.UniMisDist = ModUniMeasure.FootInternational
                        ModUniMeasure.UnitDistSymb = "ft"
                        ModUniMeasure.UnitAreaSymb = "ftq"
                        ModUniMeasure.UnitVolumeSymb = "ftc"
                        ' For feet and inches the small unit is the inch, and its factor is 12
                        ' times the foot constant divided by 1000.
                        ModUniMeasure.UniMisDistMM = 12 * ModUniMeasure.FootInternational / 1000
                        ModUniMeasure.UnitDistSymbMM = "in"
                        '************************************************************
                        'implementazione aggiunta da settembre 2009
                    Case 4
                        ModUniMeasure.UniMisDist = 12 * ModUniMeasure.FootInternational
                        ModUniMeasure.UnitDistSymb = "in"
                        ModUniMeasure.UnitAreaSymb = "inq"
                        ModUniMeasure.UnitVolumeSymb = "inc"
                        ModUniMeasure.UnitDistSymbMM = "in"
                        ModUniMeasure.UniMisDistMM = 12 * ModUniMeasure.FootInternational / 1000
                        '************************************************************
                    Case 5
                        ModUniMeasure.UniMisDist = ModUniMeasure.FootUSA
                        ModUniMeasure.UnitDistSymb = "ftU"
                        ModUniMeasure.UnitAreaSymb = "ftq"
                        ModUniMeasure.UnitVolumeSymb = "ftc"
                        ModUniMeasure.UnitDistSymbMM = "in"
                        ModUniMeasure.UniMisDistMM = 12 * ModUniMeasure.FootUSA / 1000
                        '************************************************************
                    Case 6
                        ModUniMeasure.UniMisDist = 12 * ModUniMeasure.FootUSA
                        ModUniMeasure.UnitDistSymb = "inU"
                        ModUniMeasure.UnitAreaSymb = "inq"
                        ModUniMeasure.UnitVolumeSymb = "inc"
                        ModUniMeasure.UnitDistSymbMM = "in"
                        ModUniMeasure.UniMisDistMM = 12 * ModUniMeasure.FootUSA / 1000
                End Select
                UnitàMisuraDefault()
            End If

            ' Temperature and pressure symbols are rebuilt from the chosen texts through the
            ' `ModUniMeasure` helpers, which fill the symbol variables.
            ModUniMeasure.UniTemp = .ListUniTemp.Text
            ModUniMeasure.GetMisTempLocale(ModUniMeasure.UniTemp, ModUniMeasure.UnitTempSimb)

            ModUniMeasure.UniPress = .ListUniPress.Text
            ModUniMeasure.GetMisPressLocale(ModUniMeasure.UniPress, ModUniMeasure.UnitPresSimb)

            ModUniMeasure.UniMisAngle = .ListUniAng.SelectedIndex
            ' Each decimal count is stored both in its global and in `My.Settings`; the settings
            ' are saved once after all of them are assigned.
            dec_mis = .ListDecMis.Text
            My.Settings.dec_mis = dec_mis
            dec_ang = .ListDecAng.Text
            My.Settings.dec_ang = dec_ang
            dec_coord = .ListDecCoord.Text
            My.Settings.dec_coord = dec_coord
            dec_coordScreen = .ListDecCoordScreen.Text
            My.Settings.dec_coordScreen = dec_coordScreen
            dec_quota = .ListDecQuota.Text
            My.Settings.dec_quota = dec_quota
            dec_quotaScreen = .ListDecQuotaScreen.Text
            My.Settings.dec_quotaScreen = dec_quotaScreen
            dec_angSessag = .listDecAngSessag.Text      '**** Agg 1.8.4.6
            My.Settings.dec_angSessag = dec_angSessag
            dec_scarti = .ListDecScarti.Text            '**** Agg 1.8.5
            My.Settings.dec_scarti = dec_scarti
            My.Settings.Save()
            .Close()        'inserita settembre 2015
            .Dispose()      '**** Agg 1.3.0
        End With
        ' Runs only on the non-cancelled path, after the dialog is disposed, so the layout reads
        ' the newly set variables.
        LayoutByVariabili()
    End Sub

End Class

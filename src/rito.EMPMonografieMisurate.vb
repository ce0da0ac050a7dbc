' Handles importing EMP files into the active document and the commands that work on fiducial
' points, meaning points whose name starts with "PF". ImportaEMP picks a file and, when certain
' layers already exist, asks whether to import with a letter prefix from PrefissoPuntoEDM. It then
' hands off to ImportaFileEMP, which delegates to InOutData and refreshes contours and the layer
' list. The two distance-comparison commands are two-click state machines driven by CmdIS.VarCmdS.
' Step 1 stores the first point in CmdExternalData, and step 2 takes the second point, compares
' their horizontal distance with archived data, and returns to step 1.
Imports CubeDoc
Imports System.Drawing.Printing
Imports System.IO
Imports System.Math
Imports AppSharedCS
Imports AppShared
Imports CubeOfficeAppCore
Imports Pregeo1060
Imports ConversioneCoordinate


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

#Region "ACQUISIZIONE DATI"

    ''' <summary>
    ''' Returns the first letter of the sequence A–I, L–N, P–V, Z that no point name containing "%"
    ''' starts with. The scan restarts from the first point each time the candidate changes, because
    ''' an earlier point may use the new letter. For example, with points "A%1" and "B%2", A is
    ''' taken, the scan restarts, B is taken, the scan restarts again, and "C" is returned. If Z is
    ''' also taken, "J" is returned at once.
    ''' </summary>
    Private Function PrefissoPuntoEDM() As String

        Dim myCombo As String = "A"

        Dim myPuntiTopo As CubePuntiTopo
        Dim myPuntoTopo As CubePuntoTopo

        Dim I As Integer

        Dim myDocument As CubeDocument = var_global.getActiveDocument()
        Dim ListaLayer = myDocument.GetLayers()
        myPuntiTopo = myDocument.GetPuntiTopo

        I = 1
        Do While I <= myPuntiTopo.GetCount
            myPuntoTopo = myPuntiTopo.PointByIndex(I)
            ' Only names with "%" after the first character count, because IndexOf > 0 skips a "%"
            ' at index 0 and names without "%".
            If myPuntoTopo.Nome.IndexOf("%") > 0 Then
                If myPuntoTopo.Nome.StartsWith(myCombo) Then
                    If myCombo = "A" Then
                        myCombo = "B"
                        I = 0
                    ElseIf myCombo = "B" Then
                        myCombo = "C"
                        I = 0
                    ElseIf myCombo = "C" Then
                        myCombo = "D"
                        I = 0
                    ElseIf myCombo = "D" Then
                        myCombo = "E"
                        I = 0
                    ElseIf myCombo = "E" Then
                        myCombo = "F"
                        I = 0
                    ElseIf myCombo = "F" Then
                        myCombo = "G"
                        I = 0
                    ElseIf myCombo = "G" Then
                        myCombo = "H"
                        I = 0
                    ElseIf myCombo = "H" Then
                        myCombo = "I"
                        I = 0
                    ElseIf myCombo = "I" Then
                        myCombo = "L"
                        I = 0
                    ElseIf myCombo = "L" Then
                        myCombo = "M"
                        I = 0
                    ElseIf myCombo = "M" Then
                        myCombo = "N"
                        I = 0
                    ElseIf myCombo = "N" Then
                        myCombo = "P"
                        I = 0
                    ElseIf myCombo = "P" Then
                        myCombo = "Q"
                        I = 0
                    ElseIf myCombo = "Q" Then
                        myCombo = "R"
                        I = 0
                    ElseIf myCombo = "R" Then
                        myCombo = "S"
                        I = 0
                    ElseIf myCombo = "S" Then
                        myCombo = "T"
                        I = 0
                    ElseIf myCombo = "T" Then
                        myCombo = "U"
                        I = 0
                    ElseIf myCombo = "U" Then
                        myCombo = "V"
                        I = 0
                    ElseIf myCombo = "V" Then
                        myCombo = "Z"
                        I = 0
                    Else
                        ' Reached only when the candidate is already Z and a point uses it, so no
                        ' letter from the list is free.
                        Return "J"
                    End If
                End If
            End If
            I += 1
        Loop

        Return myCombo

    End Function

    ''' <summary>
    ''' Shows a file dialog for *.emp files and imports the chosen file if it exists. If none of the
    ''' three layers is found, the import runs with an empty prefix. If one is found, answering Yes
    ''' passes the PrefissoPuntoEDM letter and No passes an empty prefix. In every case it processes
    ''' the file with idLib 0 and NoElab False.
    ''' </summary>
    Friend Sub ImportaEMP()
        Dim InFileEMP As String
        Dim fd As New OpenFileDialog

        fd.FileName = ""
        fd.Filter = MsgLoaderImp.GetMsg(1938) & " (emp)|*.emp"
        If fd.ShowDialog = DialogResult.OK Then
            InFileEMP = fd.FileName
            If File.Exists(InFileEMP) = True Then
                ' LayerByName returning -1 is treated as "layer absent". Or, unlike OrElse,
                ' evaluates all three lookups even when the first one matches.
                If InOutData.LayerByName(MsgLoaderImp.GetMsg(1939), False, False) <> -1 Or InOutData.LayerByName(MsgLoaderImp.GetMsg(1940), False, False) <> -1 Or InOutData.LayerByName(MsgLoaderImp.GetMsg(1941), False, False) <> -1 Then
                    If MessageBox.Show(MsgLoaderImp.GetMsg(1942), MsgLoaderImp.GetMsg(1943), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ' The wait cursor set in each branch is put back to the default once the
                        ' import returns.
                        Cursor.Current = Cursors.WaitCursor
                        ImportaFileEMP(InFileEMP, PrefissoPuntoEDM, False, 0, False)
                    Else
                        Cursor.Current = Cursors.WaitCursor
                        ImportaFileEMP(InFileEMP, "", False, 0, False)
                    End If
                Else
                    Cursor.Current = Cursors.WaitCursor
                    ImportaFileEMP(InFileEMP, "", False, 0, False)
                End If

                Cursor.Current = Cursors.Default
            End If
        End If
        ' The dialog is disposed whether or not a file was chosen.
        fd.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the InOutData import and then, unless idLib is -1 after that call, the follow-up work.
    ''' When NoElab is False it reprocesses all contours, sends a command and updates project
    ''' auto-management. originalIdLib keeps the caller's value, so the layer-list refresh depends
    ''' on what was passed in and not on idLib after the import.
    ''' </summary>
    Private Sub ImportaFileEMP(ByVal FileEMP As String, ByVal Pref As String, ByVal NoElab As Boolean, ByVal idLib As Short, ByVal NoRifPregeo As Boolean)
        Dim originalIdLib As Short = idLib

        InOutData.ImportaFileEMP(FileEMP, Pref, idLib, NoRifPregeo)

        If idLib <> -1 Then
            If NoElab = False Then
                ' Callers that pass NoElab True skip contour processing, the command and the
                ' auto-management update, but still get the layer refresh when they pass idLib 0.
                ElaboraTuttiContorni()

                InviaComando(MsgLoaderImp.GetMsg(1088), True)

                'In realtà il rifrimento si utilizza solo successivamente alle aggiunte di Punti topo per cui direi di lanciarlo comunque
                AggiornaAutoGestioneProgetto()
            End If


            ' Se idLib passato è 0 significa che è chiamato dall'utente senza passare in parametro un numero libretta
            If originalIdLib = 0 Then
                PopolaListaLayer()
            End If
        End If

    End Sub

#End Region

#Region "STANDARD"
#End Region

#Region "ELEMENTI"

    ''' <summary>
    ''' Works only at command step 1. When the selected point has an index above 0 and a name
    ''' starting with "PF", it opens the point's web monograph through PregeoCls, using the resource
    ''' folder and the StriPFWeb setting. Otherwise it warns. It never changes VarCmdS, so each
    ''' selection is handled on its own.
    ''' </summary>
    Friend Sub MonografiePF(ByVal StriCmd As String)
        Dim myPuntiTopo As CubePuntiTopo
        Dim myPuntoTopo As CubePuntoTopo

        Dim ptTmp As CubeDoc.Types.co3d
        Dim FlagTmp As Short

        Dim IdPuntoPF As Integer

        Dim myDocument As CubeDocument = var_global.getActiveDocument()
        Dim ListaLayer = myDocument.GetLayers()
        myPuntiTopo = myDocument.GetPuntiTopo

        Dim myPregeo As PregeoCls
        Dim strPF As String

        If Me.CmdIS.VarCmdS = 1 Then
            If Me.SelezionaSingoloPuntoTopo(StriCmd, ptTmp, FlagTmp, IdPuntoPF) Then
                If IdPuntoPF > 0 Then
                    myPuntoTopo = myPuntiTopo.PointByIndex(IdPuntoPF)
                    If myPuntoTopo.Nome.StartsWith("PF") Then
                        myPregeo = New PregeoCls
                        myPregeo.ThoposDirRes = Me.mStrResFolder
                        strPF = myPuntoTopo.Nome
                        ' The full point name, including any "/" parts, is what is passed to
                        ' MonografiaWEB.
                        myPregeo.MonografiaWEB(strPF, My.Settings.StriPFWeb)
                        myPregeo = Nothing
                    Else
                        MessageBox.Show("Selezionare un Punto Fiduciale", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the measurement-archive form modally, giving it the temp and resource folders, and
    ''' drops the reference after the form closes.
    ''' </summary>
    Friend Sub GestioneArchiviMisurate()
        Dim frm_Mis_Web As New Pregeo1060.frmMisurateWeb
        frm_Mis_Web.ThoposTempDir = mStrTempFolder
        frm_Mis_Web.ThoposResDir = mStrResFolder
        frm_Mis_Web.ShowDialog()
        frm_Mis_Web = Nothing
    End Sub

    ''' <summary>
    ''' Two-click command. Step 1 stores the first PF. Step 2 takes the second PF, lets the user
    ''' pick an archive file under the resource folder's "misurate" subfolder, and scans it for
    ''' records that link the two PF names. It then writes a printable report to listmis.prt in the
    ''' temp folder, comparing each archived distance with the current horizontal distance, and
    ''' opens the report in the editor. Unlike ConfrontaDistPFTAF, this step 2 does not reject
    ''' picking the same point twice.
    ''' </summary>
    Friend Sub ConfrontaDistPFMisurate(ByVal StriCmd As String)

        Dim myPuntiTopo As CubePuntiTopo
        Dim myPuntoTopo As CubePuntoTopo
        Dim myPuntoTopoPrimo As CubePuntoTopo

        Dim ptTmp As CubeDoc.Types.co3d
        Dim FlagTmp As Short

        Dim IdPuntoPF As Integer

        Dim myDocument As CubeDocument = var_global.getActiveDocument()
        Dim ListaLayer = myDocument.GetLayers()
        myPuntiTopo = myDocument.GetPuntiTopo

        Dim myFORM As frm_OpCalc
        Dim StriPath As String

        If Me.CmdIS.VarCmdS = 1 Then
            If Me.SelezionaSingoloPuntoTopo(StriCmd, ptTmp, FlagTmp, IdPuntoPF) Then
                If IdPuntoPF > 0 Then
                    myPuntoTopo = myPuntiTopo.PointByIndex(IdPuntoPF)
                    If Not myPuntoTopo.Nome.StartsWith("PF") Then
                        MessageBox.Show("Selezionare un punto fiduciale!", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    ' The first point's index is kept in LocalVarInteger(0) and read back in step
                    ' 2, and VarCmdS = 2 routes the next selection to the ElseIf branch.
                    CmdExternalData.P1Click = myPuntoTopo.Pos
                    CmdExternalData.LocalVarInteger(0) = IdPuntoPF
                    Me.CmdIS.VarCmdS = 2
                    LblIstruz.Text = "Secondo PF ({tab}ella)"
                    Me.CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(1070) 'Tabella
                End If
            End If
        ElseIf Me.CmdIS.VarCmdS = 2 Then
            If Me.SelezionaSingoloPuntoTopo(StriCmd, ptTmp, FlagTmp, IdPuntoPF) Then
                If IdPuntoPF > 0 Then
                    myPuntoTopo = myPuntiTopo.PointByIndex(IdPuntoPF)
                    If Not myPuntoTopo.Nome.StartsWith("PF") Then
                        MessageBox.Show("Selezionare un punto fiduciale!", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    CmdExternalData.LocalVarInteger(1) = IdPuntoPF

                    myFORM = New frm_OpCalc
                    ' If the options dialog returns False, nothing below runs and the command
                    ' stays at step 2.
                    If OpzioniDiCalcolo.OpzioniDiCalcolo(myFORM, 1, "Distanza PF con Misurate", "Seleziona l'archivio delle misurate", 0, Nothing) = True Then

                        ' Exactly one archive must be selected. Zero or several selections close
                        ' the form and return the command to step 1.
                        If myFORM.ListDis.SelectedItems.Count = 1 Then
                            StriPath = mStrResFolder & "misurate\" & myFORM.ListDis.SelectedItems.Item(0).Text
                        Else
                            MessageBox.Show("Seleziona l'archivio delle misurate da utilizzare per il confronto", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            myFORM.Close()
                            myFORM.Dispose()
                            Me.CmdIS.VarCmdS = 1
                            LblIstruz.Text = "Primo PF ({tab}ella)"
                            Me.CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(1070) 'Tabella
                            Exit Sub
                        End If

                        Me.Cursor = Cursors.WaitCursor

                        'chiudo i forms
                        myFORM.Close()
                        myFORM.Dispose()

                        Dim DistanzaRidotta As Single        'distanza ridotta tra i due PF
                        Dim myDistanzaMedia As Double
                        Dim z As Short

                        Dim inestr As String
                        Dim mynompfusa As String
                        Dim oldnompfusa As String
                        Dim myNomePFUsa As String

                        Dim myNomeOpUsa As String
                        Dim appoPFdaElaborare As String

                        Dim FlagInizialeOp As String
                        Dim FlagInizialeOp2 As String
                        Dim NumOp As String
                        Dim NumOp2 As String
                        Dim ProtOp As String
                        Dim ProtOp2 As String

                        Dim StriCode As String
                        Dim StriCodeFi As String

                        Dim StriDirMis As String = StriPath

                        ' The reader and writer are opened before the PF names are checked, so
                        ' each early exit below closes both of them.
                        Dim File_read1 As StreamReader = New StreamReader(StriDirMis)
                        Dim File_write3 As StreamWriter = New StreamWriter(mStrTempFolder & "listmis.prt")

                        mynompfusa = ""
                        oldnompfusa = ""

                        myPuntoTopoPrimo = myPuntiTopo.PointByIndex(CmdExternalData.LocalVarInteger(0))
                        appoPFdaElaborare = myPuntoTopoPrimo.Nome

                        ' The name must split into exactly three "/"-separated parts, the same
                        ' shape the archive lines are rebuilt into below, for example
                        ' "PF03/0070/12".
                        If StringUtils.estrai("/", appoPFdaElaborare) = 3 Then
                            StriCodeFi = StringUtils.StrEstr(2)
                        Else
                            MessageBox.Show("Nome del PF non valido. Il nome deve essere comprensivo del codice Comune", MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Me.Cursor = Cursors.Default
                            File_read1.Close()
                            File_write3.Close()
                            Exit Sub
                        End If

                        myPuntoTopo = myPuntiTopo.PointByIndex(CmdExternalData.LocalVarInteger(1))
                        appoPFdaElaborare = myPuntoTopo.Nome
                        If StringUtils.estrai("/", appoPFdaElaborare) = 3 Then
                            StriCode = StringUtils.StrEstr(2)
                        Else
                            MessageBox.Show("Nome del PF non valido. Il nome deve essere comprensivo del codice Comune", MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Me.Cursor = Cursors.Default
                            File_read1.Close()
                            File_write3.Close()
                            Exit Sub
                        End If

                        'distanza ridotta tra i due PF
                        DistanzaRidotta = Sqrt(((myPuntoTopoPrimo.Pos.x - myPuntoTopo.Pos.x) ^ 2) + ((myPuntoTopoPrimo.Pos.y - myPuntoTopo.Pos.y) ^ 2))

                        ' Header lines of the .prt report: page size and margins as plain values,
                        ' followed by formatted text rows written through FormattedText and
                        ' EmptyRow.
                        File_write3.WriteLine("PAGESIZE")
                        File_write3.WriteLine("210")
                        File_write3.WriteLine("297")
                        File_write3.WriteLine("PAGEMARGIN")
                        File_write3.WriteLine("15")
                        File_write3.WriteLine("15")
                        File_write3.WriteLine("10")
                        File_write3.WriteLine("15")
                        FormattedText(File_write3, "DISTANZA TRA 2 PF RICAVATA DALLE MISURATE", "Verdana", 16, "&HFF0000FF", "&HFFFFFFFF", cFont.Bold, 0, 0, 2)
                        EmptyRow(File_write3, 16)
                        FormattedText(File_write3, "Distanza tra " & myPuntoTopoPrimo.Nome & " e " & myPuntoTopo.Nome, "Courier New", 10, "&HFF000000", "&HFFFFFFFF", cFont.None, 0, 0, 1)

                        FormattedText(File_write3, "Misurata nel rilievo attuale :", "Courier New", 10, "&HFF000000", "&HFFFFFFFF", cFont.None, 0, 0, 1)
                        FormattedText(File_write3, "   Ridotta = " & NumFormat.MyOutFormat(CDbl(DistanzaRidotta), var_global.dec_mis, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", cFont.None, 0, 0, 1)
                        FormattedText(File_write3, "   Dislivello = " & NumFormat.MyOutFormat(CDbl(myPuntoTopoPrimo.Pos.z - myPuntoTopo.Pos.z), var_global.dec_mis, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", cFont.None, 0, 0, 1)
                        EmptyRow(File_write3, 10)

                        ' z counts matching archive lines and is the divisor for the average.
                        ' myDistanzaMedia adds up distances, not height differences.
                        z = 0

                        myDistanzaMedia = 0

                        'File_read1 apre lo storico delle misurate vecchie
                        Do Until File_read1.EndOfStream

                            ' Each archive line uses fixed columns (Mid is 1-based): 1–5 first
                            ' point name, 7–10 protocol, 12 flag, 14–17 PF number. Columns 19–23,
                            ' 25–28, 30 and 32–35 hold the same fields for the second point. Then
                            ' come 37–40 year, 41–50 book protocol, 51–64 distance, and 65 onward
                            ' sqm.
                            inestr = File_read1.ReadLine

                            NumOp = Trim(Mid(inestr, 14, 4))
                            NumOp2 = Trim(Mid(inestr, 32, 4))
                            ProtOp = Trim(Mid(inestr, 7, 4))
                            ProtOp2 = Trim(Mid(inestr, 25, 4))
                            FlagInizialeOp = Trim(Mid(inestr, 12, 1))
                            FlagInizialeOp2 = Trim(Mid(inestr, 30, 1))           'flag di elaborazione di nome

                            ' A blank flag becomes "0", so the rebuilt protocol always ends with a
                            ' flag character.
                            If FlagInizialeOp = "" Then
                                FlagInizialeOp = "0"
                            End If
                            If FlagInizialeOp2 = "" Then
                                FlagInizialeOp2 = "0"
                            End If


                            myNomeOpUsa = Trim(Mid(inestr, 1, 5))
                            myNomePFUsa = Trim(Mid(inestr, 19, 5))

                            'costruisco il primo nomepf
                            If Len(NumOp) = 1 Then
                                mynompfusa = "PF0" & NumOp & "/"
                            End If
                            If Len(NumOp) = 2 Then
                                mynompfusa = "PF" & NumOp & "/"
                            End If

                            ' The protocol is padded to three characters and the flag is appended,
                            ' so "7" with flag "0" gives "0070". A four-character protocol
                            ' starting "10", "11" or "12" becomes A, B or C plus its last two
                            ' characters and the flag, so "1045" with flag "1" gives "A451". Other
                            ' four-character values are kept without a flag.
                            If Len(ProtOp) = 1 Then                     'ricompone l'ID del numero di Protocollo
                                ProtOp = "00" & ProtOp & FlagInizialeOp
                            ElseIf Len(ProtOp) = 2 Then
                                ProtOp = "0" & ProtOp & FlagInizialeOp
                            ElseIf Len(ProtOp) = 3 Then
                                ProtOp = ProtOp & FlagInizialeOp
                            ElseIf Len(ProtOp) = 4 Then
                                If Strings.Left(ProtOp, 2) = "10" Then
                                    ProtOp = "A" & Mid(ProtOp, 3) & FlagInizialeOp
                                End If
                                If Strings.Left(ProtOp, 2) = "11" Then
                                    ProtOp = "B" & Mid(ProtOp, 3) & FlagInizialeOp
                                End If
                                If Strings.Left(ProtOp, 2) = "12" Then
                                    ProtOp = "C" & Mid(ProtOp, 3) & FlagInizialeOp
                                End If
                            End If

                            ' For example, PF number "3", protocol "0070" and name "12" give
                            ' "PF03/0070/12", which is compared with the document's point names.
                            mynompfusa = mynompfusa & ProtOp & "/" & myNomeOpUsa

                            ' The second PF on the line is rebuilt with the same padding rules as
                            ' the first.
                            If Len(NumOp2) = 1 Then
                                oldnompfusa = "PF0" & NumOp2 & "/"
                            End If
                            If Len(NumOp2) = 2 Then
                                oldnompfusa = "PF" & NumOp2 & "/"
                            End If
                            'costruisco il secondo nomepf
                            If Len(ProtOp2) = 1 Then                     'ricompone l'ID del numero di Protocollo
                                ProtOp2 = "00" & ProtOp2 & FlagInizialeOp2
                            ElseIf Len(ProtOp2) = 2 Then
                                ProtOp2 = "0" & ProtOp2 & FlagInizialeOp2
                            ElseIf Len(ProtOp2) = 3 Then
                                ProtOp2 = ProtOp2 & FlagInizialeOp2
                            ElseIf Len(ProtOp2) = 4 Then
                                If Strings.Left(ProtOp2, 2) = "10" Then
                                    ProtOp2 = "A" & Mid(ProtOp2, 3) & FlagInizialeOp2
                                End If
                                If Strings.Left(ProtOp2, 2) = "11" Then
                                    ProtOp2 = "B" & Mid(ProtOp2, 3) & FlagInizialeOp2
                                End If
                                If Strings.Left(ProtOp2, 2) = "12" Then
                                    ProtOp2 = "C" & Mid(ProtOp2, 3) & FlagInizialeOp2
                                End If
                            End If
                            oldnompfusa = oldnompfusa & ProtOp2 & "/" & myNomePFUsa

                            ' In VB, And binds tighter than Or, so a line matches when its two
                            ' names equal the selected pair in either order.
                            If (mynompfusa = myPuntoTopoPrimo.Nome) And (oldnompfusa = myPuntoTopo.Nome) Or (mynompfusa = myPuntoTopo.Nome) And (oldnompfusa = myPuntoTopoPrimo.Nome) Then

                                z = z + 1

                                ' The shared StrEstr array is resized and refilled with this
                                ' record's fields at indexes 1–4, which discards the parts left by
                                ' the earlier name split.
                                ReDim StringUtils.StrEstr(4)
                                StringUtils.StrEstr(1) = Trim(Mid(inestr, 51, 14))
                                StringUtils.StrEstr(2) = Trim(Mid(inestr, 65))
                                StringUtils.StrEstr(3) = Trim(Mid(inestr, 37, 4))
                                StringUtils.StrEstr(4) = Trim(Mid(inestr, 41, 10))

                                Dim ff As Single

                                ' Val reads the leading number with "." as the decimal separator
                                ' whatever the culture, and gives 0 when the text does not start
                                ' with a number.
                                ff = Val(StringUtils.StrEstr(1))
                                myDistanzaMedia = myDistanzaMedia + ff
                                FormattedText(File_write3, "Corrispondenza num. " & Trim(Str(z)), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", cFont.None, 0, 0, 1)
                                FormattedText(File_write3, "   Libretto con protocollo " & StringUtils.StrEstr(4), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", cFont.None, 0, 0, 1)
                                FormattedText(File_write3, "   Presentato nell'anno " & StringUtils.StrEstr(3), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", cFont.None, 0, 0, 1)
                                FormattedText(File_write3, "   Distanza misurata " & StringUtils.StrEstr(1), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", cFont.None, 0, 0, 1)

                                FormattedText(File_write3, "   Sqm = " & StringUtils.StrEstr(2), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", cFont.None, 0, 0, 1)
                                FormattedText(File_write3, "   Differenza = " & NumFormat.MyOutFormat(CDbl(ff - DistanzaRidotta), var_global.dec_mis, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", cFont.None, 0, 0, 1)
                                ' A gap above 0.2 in either direction adds a highlighted warning
                                ' row. For example, an archived 125.48 against a current 125.21
                                ' differs by 0.27 and is flagged.
                                If Abs(ff - DistanzaRidotta) > 0.2 Then
                                    FormattedText(File_write3, "     ATTENZIONE: Differenza oltre i 20 cm", "Courier New", 10, "&HFF000000", "&HFFFF0000", cFont.None, 0, 0, 1)
                                End If
                                FormattedText(File_write3, "=========================================", "Courier New", 10, "&HFF000000", "&HFFFFFFFF", cFont.None, 0, 0, 1)
                            End If
                        Loop

                        ' The average is computed only when at least one record matched, so z is
                        ' never zero here. For example, matches of 100.10 and 100.30 average
                        ' 100.20, and a current distance of 100.05 then shows -0.15.
                        If z > 0 Then
                            myDistanzaMedia = myDistanzaMedia / z

                            FormattedText(File_write3, "Media delle distanze trovate = " & NumFormat.MyOutFormat(myDistanzaMedia, var_global.dec_mis, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", cFont.None, 0, 0, 1)
                            FormattedText(File_write3, "Differenza tra misura rilevata e la media calcolata = " & NumFormat.MyOutFormat(DistanzaRidotta - myDistanzaMedia, var_global.dec_mis, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", cFont.None, 0, 0, 1)
                            FormattedText(File_write3, "=========================================", "Courier New", 10, "&HFF000000", "&HFFFFFFFF", cFont.None, 0, 0, 1)
                        Else
                            FormattedText(File_write3, "Nessuna corrispondenza trovata", "Courier New", 10, "&HFF000000", "&HFFFFFFFF", cFont.None, 0, 0, 1)
                            FormattedText(File_write3, "=========================================", "Courier New", 10, "&HFF000000", "&HFFFFFFFF", cFont.None, 0, 0, 1)
                        End If
                        ' The writer must be closed before the editor opens listmis.prt, so that
                        ' all the report lines are on disk.
                        File_write3.Close()
                        File_write3.Dispose()
                        File_read1.Close()
                        File_read1.Dispose()
                        Me.Cursor = Cursors.Default

                        'visualizzo il file listmis.prt
                        Using NewEditor As New ThEditor.ShowEditor
                            Dim Params As New ThEditor.ShowEditor.VisualizzaEditorParams
                            Params.Filename = mStrTempFolder & "listmis.prt"
                            Params.Tipo = 2
                            NewEditor.VisualizzaEditor(Params)
                        End Using

                        ' After a completed comparison the command returns to step 1 and its
                        ' prompt, ready for a new pair.
                        Me.CmdIS.VarCmdS = 1
                        LblIstruz.Text = "Primo PF ({tab}ella)"
                        Me.CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(1070) 'Tabella
                    End If
                End If
            End If


        End If

    End Sub

    ''' <summary>
    ''' Two-click command that compares the measured horizontal distance between two PFs with the
    ''' distance from the coordinates ArchPunti returns for each of them. It shows the measured
    ''' distance, the archive distance, their difference, and both height differences in a message
    ''' box. Step 2 refuses a non-PF point or the same point as step 1, and both refusals leave the
    ''' command at step 2.
    ''' </summary>
    Friend Sub ConfrontaDistPFTAF(ByVal StriCmd As String)

        Dim myPuntiTopo As CubePuntiTopo
        Dim myPuntoTopo As CubePuntoTopo

        Dim ptTmp As CubeDoc.Types.co3d
        Dim FlagTmp As Short

        Dim IdPuntoPF As Integer

        Dim myDocument As CubeDocument = var_global.getActiveDocument()
        Dim ListaLayer = myDocument.GetLayers()
        myPuntiTopo = myDocument.GetPuntiTopo

        Dim myArchPunti As New ArchPunti.GestArch
        Dim CubeXyzTaf(1) As CubeDoc.Types.co3d  'coordinate dei PF ricavate da TAF
        Dim myNomePt As String
        Dim DistanzaRidotta As Double        'distanza ridotta tra i due PF
        Dim DistanzaTAF As Double        'distanza tra i due PF ricavata da TAF
        Dim ProtTaf(1) As String

        If Me.CmdIS.VarCmdS = 1 Then
            If Me.SelezionaSingoloPuntoTopo(StriCmd, ptTmp, FlagTmp, IdPuntoPF) Then
                If IdPuntoPF > 0 Then
                    myPuntoTopo = myPuntiTopo.PointByIndex(IdPuntoPF)
                    If Not myPuntoTopo.Nome.StartsWith("PF") Then
                        MessageBox.Show("Selezionare un punto fiduciale!", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    CmdExternalData.P1Click = myPuntoTopo.Pos
                    CmdExternalData.LocalVarInteger(0) = IdPuntoPF
                    Me.CmdIS.VarCmdS = 2
                    LblIstruz.Text = "Secondo PF ({tab}ella)"
                    Me.CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(1070) 'Tabella
                End If
            End If
        ElseIf Me.CmdIS.VarCmdS = 2 Then
            If Me.SelezionaSingoloPuntoTopo(StriCmd, ptTmp, FlagTmp, IdPuntoPF) Then
                If IdPuntoPF > 0 Then
                    myPuntoTopo = myPuntiTopo.PointByIndex(IdPuntoPF)
                    If Not myPuntoTopo.Nome.StartsWith("PF") Then
                        MessageBox.Show("Selezionare un punto fiduciale!", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    ' Picking the first point again would give a zero distance on both sides, so
                    ' it is refused here.
                    If CmdExternalData.LocalVarInteger(0) = IdPuntoPF Then
                        MessageBox.Show("Selezionare un punto diverso dal primo!", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    CmdExternalData.LocalVarInteger(1) = IdPuntoPF

                    myArchPunti.ThpResDir = Me.mStrResFolder
                    ProtTaf(0) = ""
                    ProtTaf(1) = ""

                    'primo PF
                    myPuntoTopo = myPuntiTopo.PointByIndex(CmdExternalData.LocalVarInteger(0))
                    ' The text after the last "/" is the lookup name, so "PF03/0070/12" gives
                    ' "12". A name without "/" yields the whole name, because LastIndexOf returns
                    ' -1. Only a name ending in "/" yields an empty string.
                    myNomePt = myPuntoTopo.Nome.Substring(myPuntoTopo.Nome.LastIndexOf("/") + 1)
                    If myNomePt <> "" Then
                        ' A True result is what allows CubeXyzTaf(0) and ProtTaf(0) to be used. A
                        ' False result ends with the "not found" message for the first PF.
                        If myArchPunti.RicavaCoordPunto(myPuntoTopo.Nome, myNomePt, CubeXyzTaf(0).x, CubeXyzTaf(0).y, CubeXyzTaf(0).z, ProtTaf(0)) Then

                            'secondo PF
                            myPuntoTopo = myPuntiTopo.PointByIndex(IdPuntoPF)
                            myNomePt = myPuntoTopo.Nome.Substring(myPuntoTopo.Nome.LastIndexOf("/") + 1)
                            If myNomePt <> "" Then
                                If myArchPunti.RicavaCoordPunto(myPuntoTopo.Nome, myNomePt, CubeXyzTaf(1).x, CubeXyzTaf(1).y, CubeXyzTaf(1).z, ProtTaf(1)) Then

                                    ' The measured distance uses P1Click saved in step 1 and the
                                    ' second point's position, and the archive distance uses the
                                    ' two looked-up coordinates. Both use only x and y.
                                    DistanzaRidotta = Sqrt(((CmdExternalData.P1Click.x - myPuntoTopo.Pos.x) ^ 2) + ((CmdExternalData.P1Click.y - myPuntoTopo.Pos.y) ^ 2))
                                    DistanzaTAF = Sqrt(((CubeXyzTaf(0).x - CubeXyzTaf(1).x) ^ 2) + ((CubeXyzTaf(0).y - CubeXyzTaf(1).y) ^ 2))


                                    ' myNomePt is reused here as the text of the result message.
                                    myNomePt = "Distanza tra " & myPuntiTopo.PointByIndex(CmdExternalData.LocalVarInteger(0)).Nome & " e " & myPuntoTopo.Nome

                                    myNomePt = myNomePt & vbCrLf & "Distanza misurata = " & _
                                    NumFormat.MyOutFormat(DistanzaRidotta, var_global.dec_mis, 0)

                                    myNomePt = myNomePt & vbCrLf & "Distanza ricavata da TAF = " _
                                    & NumFormat.MyOutFormat(DistanzaTAF, var_global.dec_mis, 0)

                                    myNomePt = myNomePt & vbCrLf & "Differenza = " _
                                    & NumFormat.MyOutFormat(DistanzaRidotta - DistanzaTAF, var_global.dec_mis, 0)

                                    myNomePt = myNomePt & vbCrLf & "Dislivello misurato = " _
                                    & NumFormat.MyOutFormat(CDbl(CmdExternalData.P1Click.z - myPuntoTopo.Pos.z), var_global.dec_mis, 0)

                                    myNomePt = myNomePt & vbCrLf & "Dislivello da TAF = " _
                                    & NumFormat.MyOutFormat(CDbl(CubeXyzTaf(0).z - CubeXyzTaf(1).z), var_global.dec_mis, 0)

                                    MessageBox.Show(myNomePt, "Distanza tra PF con TAF", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ' The label is hidden while it holds the result. The text is
                                    ' then replaced by the step-1 prompt below before the label is
                                    ' made visible again.
                                    LblIstruz.Visible = False
                                    LblIstruz.Text = myNomePt
                                Else
                                    MessageBox.Show("In archivio non trovo le coordinate del secondo PF", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                End If
                            Else
                                MessageBox.Show("Nome del secondo PF non valido. Il nome deve essere comprensivo del codice Comune", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                        Else
                            MessageBox.Show("In archivio non trovo le coordinate del primo PF", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Else
                        MessageBox.Show("Nome del PF non valido. Il nome deve essere comprensivo del codice Comune", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    ' Every path that gets past the step-2 checks, whether it succeeded or not,
                    ' ends here and returns the command to step 1.
                    myArchPunti = Nothing

                    Me.CmdIS.VarCmdS = 1
                    LblIstruz.Text = "Primo PF ({tab}ella)"
                    Me.CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(1070) 'Tabella

                    LblIstruz.Visible = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens dittaedm.tdl from the temp folder in the editor with Tipo 1 (the report above uses
    ''' Tipo 2), and only if FileUtils.FileReady accepts the file. Otherwise it does nothing.
    ''' </summary>
    Private Sub VisionaDittaEDM()
        If FileUtils.FileReady(Me.mStrTempFolder & "dittaedm.tdl", True) Then
            Using NewEditor As New ThEditor.ShowEditor
                Dim Params As New ThEditor.ShowEditor.VisualizzaEditorParams
                Params.Filename = Me.mStrTempFolder & "dittaedm.tdl"
                Params.Tipo = 1
                NewEditor.VisualizzaEditor(Params)
            End Using
        End If
    End Sub

#End Region

End Class

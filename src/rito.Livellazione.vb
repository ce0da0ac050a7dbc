' Loads height-difference measurements for a levelling network adjustment and passes them to the
' adjustment form, along with a few ribbon actions for levelling and GPS bases. Livellazione reads
' either a field-book file or a semicolon-separated CSV. It sorts each point into known or unknown
' heights on the form and fills the form's grid and coefficient list with one row per measurement.
' It then checks that there are enough equations and shows the form modally. ScaricaLivello opens
' a serial download dialog, SetReteGPS opens a base-selection dialog on the active document, and
' CercaValore looks up a value across two parallel string lists. Both parsing branches update the
' form's counters and arrays in the same order, and var_global supplies the active document, the
' working folder and the number of height decimals.
Imports System.Text
Imports AppShared.StringUtils
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.ExtensionMethods
Imports AppSharedCS

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef


    ''' <summary>
    ''' Shows a file dialog whose filter depends on tipo: 0 expects a .cubefbk field book and 1
    ''' expects a .csv list. The chosen file is parsed into frm_CompensazioneAltimetrica, which is
    ''' shown modally and disposed afterwards. With tipo 0, a cancelled dialog ends the method. With
    ''' tipo 1, the user may instead open the form with no measurements. Any other tipo value fails
    ''' the test below and only disposes the dialog.
    ''' </summary>
    Public Sub Livellazione(ByVal tipo As Short) Implements RitoInterfaceDef.Livellazione
        Dim strEstensione As String = ""
        Dim openDlg As New OpenFileDialog
        openDlg.FileName = ""
        ' The filter is a description text from the message catalog followed by the file pattern,
        ' so only one file type can be chosen.
        Select Case tipo
            Case 0
                strEstensione = " (*.cubefbk)|*.cubefbk"
                openDlg.Filter = MsgLoaderImp.GetMsg(40070) & strEstensione
            Case 1
                strEstensione = " (*.csv)|*.csv"
                openDlg.Filter = MsgLoaderImp.GetMsg(40467) & strEstensione
        End Select
        openDlg.FilterIndex = 0
        Dim selezionato As String = ""
        ' The result is stored once because the branch test, the CSV branch and the final
        ' validation all depend on it.
        Dim dialogOk As Boolean = openDlg.ShowDialog() = DialogResult.OK
        ' And binds tighter than Or, so this reads (tipo = 0 And dialogOk) Or tipo = 1. A CSV
        ' import continues even when the dialog was cancelled, but a field-book import does not.
        If tipo = 0 And dialogOk Or tipo = 1 Then
            If dialogOk Then
                selezionato = openDlg.FileName
                openDlg.Dispose()

                ' Records the chosen file's folder, with a trailing backslash, as the current
                ' working folder.
                var_global.CartellaLavoroAttuale = System.IO.Path.GetDirectoryName(selezionato) & "\"
                Dim nomeTesto As String = System.IO.Path.GetFileNameWithoutExtension(System.IO.Path.GetFileName(selezionato))
            End If

            ' The adjustment form is built on the active document, so a document must be open
            ' before this runs.
            Dim ld As CubeDoc.CubeDocument = var_global.getActiveDocument

            Dim FrmComp As New LibrettoMisure.frm_CompensazioneAltimetrica(ld)
            With FrmComp
                ' Starts from NumeroRigheFisse blank rows. Rows are filled from index 0, and one
                ' row is added each time the loaded count reaches that number. With
                ' NumeroRigheFisse = 3, the fourth row appears when the third measurement is
                ' written, which keeps a blank row at the bottom.
                .DataGridViewMisure.Rows.Clear()
                For ind As Integer = 1 To .NumeroRigheFisse
                    .DataGridViewMisure.Rows.Add()
                Next

                ' righeCaricate counts the rows actually written to the grid and to
                ' ListaCoefficienti. indice_1 and indice_2 hold the 1-based position of A and B in
                ' PuntiIncogniti, or 0 when that point is known.
                Dim righeCaricate As Integer = 0
                ' The parsers only ever increment these form counters, so they must start at zero
                ' here.
                .NumeroNoti = 0
                .NumeroIncogniti = 0
                .NumeroEquazioni = 0
                Dim indice_1 As Integer = 0
                Dim indice_2 As Integer = 0
                Select Case tipo
                    Case 0
                        ' The file is read with the system's default ANSI code page.
                        Dim sr As New IO.StreamReader(selezionato, System.Text.Encoding.Default)
                        Dim str As String
                        Dim DimCampirif As Integer
                        Dim campo_0 As Char
                        Dim NomePuntoA As String
                        Dim NomePuntoB As String
                        Dim QuotaA As Double
                        Dim QuotaB As Double
                        Dim QuotaRisoltaA As Double
                        Dim QuotaRisoltaB As Double
                        Dim Dislivello As Double
                        Dim Distanza As Double
                        Dim statoQuotaA As Short
                        Dim statoQuotaB As Short
                        ' Field-book records separate their fields with the control character
                        ' Chr(1).
                        campo_0 = Chr(1)

                        Me.Cursor = Cursors.WaitCursor
                        str = sr.ReadLine
                        ' Expected layout: a [filedbook] line, then two lines of which the second
                        ' must be a dm record giving the number of sections. Each section has a
                        ' [misurefieldbook] line, a dm record with its measurement count, a ds
                        ' station record and then that many records. A header that does not match
                        ' skips all parsing, while a section line that does not match only uses up
                        ' one iteration of the section loop.
                        If str = "[filedbook]" Then
                            str = sr.ReadLine
                            str = sr.ReadLine
                            ' estrai fills StrEstr with the fields of str, and the header record
                            ' here must yield exactly two.
                            If estrai(campo_0, str) = 2 Then
                                If StrEstr(0) = "dm" Then
                                    DimCampirif = Val(StrEstr(1))
                                    ' VB evaluates a For upper bound once, so setting DimCampirif
                                    ' to the section's measurement count inside the body does not
                                    ' change how many sections are read.
                                    For ind = 1 To DimCampirif
                                        str = sr.ReadLine
                                        If str = "[misurefieldbook]" Then
                                            str = sr.ReadLine
                                            estrai(campo_0, str)
                                            If StrEstr(0) = "dm" Then
                                                DimCampirif = Val(StrEstr(1))
                                                str = sr.ReadLine
                                                estrai(campo_0, str)
                                                If StrEstr(0) = "ds" Then
                                                    ' The ds record is the station: it is point A for
                                                    ' every measurement in this section, with field 5 as
                                                    ' its height status and field 8 as its height.
                                                    NomePuntoA = StrEstr(1)
                                                    statoQuotaA = Val(StrEstr(5))
                                                    ' Commas become dots because Val only accepts a dot
                                                    ' as the decimal separator. For example, "12,345"
                                                    ' becomes 12.345, while Val would stop at the comma
                                                    ' and give 12.
                                                    QuotaA = Val(Replace(StrEstr(8), ",", "."))

                                                    'determina gli stati delle quote

                                                    For ind_DM = 1 To DimCampirif
                                                        str = sr.ReadLine
                                                        estrai(campo_0, str)
                                                        If StrEstr(0) = "mi" Then
                                                            ' Each mi record supplies point B, measured from
                                                            ' station A.
                                                            NomePuntoB = StrEstr(1)

                                                            ' Field 30 is B's height, field 20 the distance and
                                                            ' field 21 the height difference placed in the
                                                            ' equation. Field 14 is only used in the acceptance
                                                            ' test below.
                                                            QuotaB = Val(Replace(StrEstr(30), ",", "."))
                                                            Dim dislivello2 As Double = Val(Replace(StrEstr(14), ",", "."))
                                                            Distanza = Val(Replace(StrEstr(20), ",", "."))
                                                            Dislivello = Val(Replace(StrEstr(21), ",", "."))

                                                            statoQuotaB = Val(StrEstr(27))
                                                            ' Only records with field 14 greater than -1 and a
                                                            ' positive distance become equations; the others are
                                                            ' read and dropped. NumeroEquazioni counts every
                                                            ' accepted record, including ones later skipped
                                                            ' because both ends are known, and is overwritten
                                                            ' with righeCaricate before the form is shown.
                                                            If dislivello2 > -1 And Distanza > 0 Then
                                                                .NumeroEquazioni += 1
                                                                indice_1 = 0
                                                                indice_2 = 0

                                                                Dim trovato As Boolean
                                                                ' Status 2 puts the point in PuntiNoti, and any
                                                                ' other status puts it in PuntiIncogniti. The first
                                                                ' occurrence of a name fixes its height, and later
                                                                ' records reuse the stored height and ignore the
                                                                ' file's value. If station S1 is first read at
                                                                ' 100.000 and later at 100.050, both equations use
                                                                ' 100.000.
                                                                If statoQuotaA = 2 Then
                                                                    trovato = False
                                                                    For ind_puntonoto = 1 To .NumeroNoti
                                                                        If .PuntiNoti(ind_puntonoto - 1).Nome = NomePuntoA Then
                                                                            QuotaRisoltaA = .PuntiNoti(ind_puntonoto - 1).Quota
                                                                            trovato = True
                                                                            Exit For
                                                                        End If
                                                                    Next
                                                                    ' ReDim Preserve grows the array by one element for
                                                                    ' each new name and keeps the earlier entries.
                                                                    If Not trovato Then
                                                                        .NumeroNoti += 1
                                                                        ReDim Preserve .PuntiNoti(.NumeroNoti - 1)
                                                                        .PuntiNoti(.NumeroNoti - 1).Nome = NomePuntoA
                                                                        .PuntiNoti(.NumeroNoti - 1).Quota = QuotaA
                                                                        QuotaRisoltaA = QuotaA
                                                                    End If
                                                                Else
                                                                    trovato = False
                                                                    For ind_puntonoto = 1 To .NumeroIncogniti
                                                                        If .PuntiIncogniti(ind_puntonoto - 1).Nome = NomePuntoA Then
                                                                            QuotaRisoltaA = .PuntiIncogniti(ind_puntonoto - 1).Quota
                                                                            ' The position is 1-based, so the first unknown gets
                                                                            ' 1 and the value 0 stays free to mean a known
                                                                            ' point.
                                                                            indice_1 = ind_puntonoto
                                                                            trovato = True
                                                                            Exit For
                                                                        End If
                                                                    Next
                                                                    If Not trovato Then
                                                                        .NumeroIncogniti += 1
                                                                        ReDim Preserve .PuntiIncogniti(.NumeroIncogniti - 1)
                                                                        .PuntiIncogniti(.NumeroIncogniti - 1).Nome = NomePuntoA
                                                                        .PuntiIncogniti(.NumeroIncogniti - 1).Quota = QuotaA
                                                                        QuotaRisoltaA = QuotaA
                                                                        indice_1 = .NumeroIncogniti
                                                                    End If
                                                                End If
                                                                ' Same lookup for B. A name is matched only within
                                                                ' the list its status selects, so a name with status
                                                                ' 2 in one record and another status elsewhere ends
                                                                ' up in both lists.
                                                                If statoQuotaB = 2 Then
                                                                    trovato = False
                                                                    For ind_puntonoto = 1 To .NumeroNoti
                                                                        If .PuntiNoti(ind_puntonoto - 1).Nome = NomePuntoB Then
                                                                            QuotaRisoltaB = .PuntiNoti(ind_puntonoto - 1).Quota
                                                                            trovato = True
                                                                            Exit For
                                                                        End If
                                                                    Next
                                                                    If Not trovato Then
                                                                        .NumeroNoti += 1
                                                                        ReDim Preserve .PuntiNoti(.NumeroNoti - 1)
                                                                        .PuntiNoti(.NumeroNoti - 1).Nome = NomePuntoB
                                                                        .PuntiNoti(.NumeroNoti - 1).Quota = QuotaB
                                                                        QuotaRisoltaB = QuotaB
                                                                    End If

                                                                Else
                                                                    trovato = False
                                                                    For ind_puntonoto = 1 To .NumeroIncogniti
                                                                        If .PuntiIncogniti(ind_puntonoto - 1).Nome = NomePuntoB Then
                                                                            QuotaRisoltaB = .PuntiIncogniti(ind_puntonoto - 1).Quota
                                                                            indice_2 = ind_puntonoto
                                                                            trovato = True
                                                                            Exit For
                                                                        End If
                                                                    Next
                                                                    If Not trovato Then
                                                                        .NumeroIncogniti += 1
                                                                        ReDim Preserve .PuntiIncogniti(.NumeroIncogniti - 1)
                                                                        .PuntiIncogniti(.NumeroIncogniti - 1).Nome = NomePuntoB
                                                                        .PuntiIncogniti(.NumeroIncogniti - 1).Quota = QuotaB
                                                                        QuotaRisoltaB = QuotaB
                                                                        indice_2 = .NumeroIncogniti
                                                                    End If
                                                                End If
                                                                ' The row is skipped only when both A and B are
                                                                ' known (indice_1 = 0 and indice_2 = 0), since such
                                                                ' a measure has no unknown.
                                                                If indice_1 <> 0 Or indice_2 <> 0 Then
                                                                    righeCaricate += 1
                                                                    If righeCaricate >= .NumeroRigheFisse Then
                                                                        .DataGridViewMisure.Rows.Add()

                                                                    End If
                                                                    ' Grid columns: 0 is the enabled check box, 1 and 2
                                                                    ' are the point names, and 3 is the height
                                                                    ' difference with four decimals. Column 4 is the
                                                                    ' distance divided by 1000 with three decimals (1250
                                                                    ' becomes 1.250), and columns 5 and 6 are the
                                                                    ' heights with var_global.dec_quota decimals.
                                                                    .DataGridViewMisure.Rows(righeCaricate - 1).Cells(0).Value = True
                                                                    .DataGridViewMisure.Rows(righeCaricate - 1).Cells(1).Value = NomePuntoA
                                                                    .DataGridViewMisure.Rows(righeCaricate - 1).Cells(2).Value = NomePuntoB
                                                                    .DataGridViewMisure.Rows(righeCaricate - 1).Cells(3).Value = NumFormat.MyOutFormat(Dislivello, "0.0000", 0)
                                                                    .DataGridViewMisure.Rows(righeCaricate - 1).Cells(4).Value = NumFormat.MyOutFormat(Distanza / 1000, "0.000", 0)
                                                                    .DataGridViewMisure.Rows(righeCaricate - 1).Cells(5).Value = NumFormat.MyOutFormat(QuotaRisoltaA, var_global.dec_quota, 0)

                                                                    ' Known heights are coloured with ColoreQuotaNota so
                                                                    ' they stand apart from the unknown heights, which
                                                                    ' the form can adjust.
                                                                    If statoQuotaA = 2 Then .DataGridViewMisure.Rows(righeCaricate - 1).Cells(5).Style.BackColor = .ColoreQuotaNota
                                                                    .DataGridViewMisure.Rows(righeCaricate - 1).Cells(6).Value = NumFormat.MyOutFormat(QuotaRisoltaB, var_global.dec_quota, 0)
                                                                    If statoQuotaB = 2 Then .DataGridViewMisure.Rows(righeCaricate - 1).Cells(6).Style.BackColor = .ColoreQuotaNota

                                                                    ' Row i of ListaCoefficienti matches grid row i.
                                                                    ' Mat1 = -1 and Mat2 = +1 are the coefficients of
                                                                    ' A's and B's heights in hB - hA = Dislivello. Each
                                                                    ' is zeroed for a known point, whose height then
                                                                    ' acts as a constant. The original and new indices
                                                                    ' start out equal.
                                                                    ReDim Preserve .ListaCoefficienti(righeCaricate - 1)
                                                                    .ListaCoefficienti(righeCaricate - 1).IndOriginale_1 = indice_1
                                                                    .ListaCoefficienti(righeCaricate - 1).indOriginale_2 = indice_2
                                                                    .ListaCoefficienti(righeCaricate - 1).IndNuovo_1 = indice_1
                                                                    .ListaCoefficienti(righeCaricate - 1).indNuovo_2 = indice_2
                                                                    .ListaCoefficienti(righeCaricate - 1).Mat1 = -1
                                                                    If indice_1 = 0 Then .ListaCoefficienti(righeCaricate - 1).Mat1 = 0
                                                                    .ListaCoefficienti(righeCaricate - 1).Mat2 = 1
                                                                    If indice_2 = 0 Then .ListaCoefficienti(righeCaricate - 1).Mat2 = 0

                                                                    ' Tn is the misclosure from the current heights.
                                                                    ' QuotaA 100.000, QuotaB 101.000 and Dislivello
                                                                    ' 1.020 give Tn = 101.000 - 100.000 - 1.020 =
                                                                    ' -0.020.
                                                                    .ListaCoefficienti(righeCaricate - 1).Tn = QuotaRisoltaB - QuotaRisoltaA - Dislivello
                                                                    .ListaCoefficienti(righeCaricate - 1).Dislivello = Dislivello
                                                                    .ListaCoefficienti(righeCaricate - 1).Distanza = Distanza
                                                                    .ListaCoefficienti(righeCaricate - 1).Valido = 0

                                                                End If
                                                            End If
                                                        End If
                                                    Next
                                                    ' Consumes the line after the section's measurement
                                                    ' records before the next section header is
                                                    ' expected.
                                                    str = sr.ReadLine
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        ' The reader is closed and the form's file names are set even when the
                        ' header tests failed. NomeLibretto records the field book and FileQuote
                        ' is cleared.
                        sr.Close()
                        sr.Dispose()
                        .NomeLibretto = selezionato
                        .FileQuote = ""
                    Case 1
                        If dialogOk Then
                            ' Reached only when a CSV file was chosen; the cancelled case is
                            ' handled in the Else below.
                            Dim sr As New IO.StreamReader(selezionato, System.Text.Encoding.Default)
                            Dim str As String
                            Dim NomePuntoA As String
                            Dim NomePuntoB As String
                            Dim QuotaA As Double
                            Dim DislivelloQuotaA As Double
                            Dim QuotaB As Double
                            Dim Dislivello As Double
                            Dim DislivelloQuotaB As Double
                            Dim Distanza As Double
                            Dim statoQuotaA As Short
                            Dim statoQuotaB As Short

                            ' Each line is A;B;height difference;distance;height A;height B;status
                            ' A;status B. The comma-to-dot replacement works for decimals only
                            ' because the field separator is a semicolon.
                            Do Until sr.EndOfStream
                                str = sr.ReadLine

                                estrai(";", str)
                                ' An exception while handling a line abandons that line and moves
                                ' on to the next, so one bad line does not stop the import.
                                Try
                                    NomePuntoA = StrEstr(0)
                                    NomePuntoB = StrEstr(1)
                                    Dislivello = Val(StrEstr(2).Replace(",", "."))
                                    Distanza = Val(StrEstr(3).Replace(",", "."))
                                    QuotaA = Val(StrEstr(4).Replace(",", "."))
                                    QuotaB = Val(StrEstr(5).Replace(",", "."))
                                    statoQuotaA = Val(StrEstr(6))
                                    statoQuotaB = Val(StrEstr(7))

                                    ' Unlike the field book, no distance or difference filter
                                    ' applies here, so every parsed line counts as an equation.
                                    .NumeroEquazioni += 1
                                    indice_1 = 0
                                    indice_2 = 0

                                    Dim trovato As Boolean
                                    ' Same known/unknown lookup as the field-book branch.
                                    ' DislivelloQuotaA and DislivelloQuotaB hold the point heights
                                    ' used in the grid and in Tn, and the first stored height
                                    ' again wins.
                                    If statoQuotaA = 2 Then
                                        trovato = False
                                        For ind_puntonoto = 1 To .NumeroNoti
                                            If .PuntiNoti(ind_puntonoto - 1).Nome = NomePuntoA Then
                                                DislivelloQuotaA = .PuntiNoti(ind_puntonoto - 1).Quota
                                                trovato = True
                                                Exit For
                                            End If
                                        Next
                                        If Not trovato Then
                                            .NumeroNoti += 1
                                            ReDim Preserve .PuntiNoti(.NumeroNoti - 1)
                                            .PuntiNoti(.NumeroNoti - 1).Nome = NomePuntoA
                                            .PuntiNoti(.NumeroNoti - 1).Quota = QuotaA
                                            DislivelloQuotaA = QuotaA
                                        End If
                                    Else
                                        trovato = False
                                        For ind_puntonoto = 1 To .NumeroIncogniti
                                            If .PuntiIncogniti(ind_puntonoto - 1).Nome = NomePuntoA Then
                                                DislivelloQuotaA = .PuntiIncogniti(ind_puntonoto - 1).Quota
                                                indice_1 = ind_puntonoto
                                                trovato = True
                                                Exit For
                                            End If
                                        Next
                                        If Not trovato Then
                                            .NumeroIncogniti += 1
                                            ReDim Preserve .PuntiIncogniti(.NumeroIncogniti - 1)
                                            .PuntiIncogniti(.NumeroIncogniti - 1).Nome = NomePuntoA
                                            .PuntiIncogniti(.NumeroIncogniti - 1).Quota = QuotaA
                                            DislivelloQuotaA = QuotaA
                                            indice_1 = .NumeroIncogniti
                                        End If
                                    End If
                                    If statoQuotaB = 2 Then
                                        trovato = False
                                        For ind_puntonoto = 1 To .NumeroNoti
                                            If .PuntiNoti(ind_puntonoto - 1).Nome = NomePuntoB Then
                                                DislivelloQuotaB = .PuntiNoti(ind_puntonoto - 1).Quota
                                                trovato = True
                                                Exit For
                                            End If
                                        Next
                                        If Not trovato Then
                                            .NumeroNoti += 1
                                            ReDim Preserve .PuntiNoti(.NumeroNoti - 1)
                                            .PuntiNoti(.NumeroNoti - 1).Nome = NomePuntoB
                                            .PuntiNoti(.NumeroNoti - 1).Quota = QuotaB
                                            DislivelloQuotaB = QuotaB
                                        End If
                                    Else
                                        trovato = False
                                        For ind_puntonoto = 1 To .NumeroIncogniti
                                            If .PuntiIncogniti(ind_puntonoto - 1).Nome = NomePuntoB Then
                                                DislivelloQuotaB = .PuntiIncogniti(ind_puntonoto - 1).Quota
                                                indice_2 = ind_puntonoto
                                                trovato = True
                                                Exit For
                                            End If
                                        Next
                                        If Not trovato Then
                                            .NumeroIncogniti += 1
                                            ReDim Preserve .PuntiIncogniti(.NumeroIncogniti - 1)
                                            .PuntiIncogniti(.NumeroIncogniti - 1).Nome = NomePuntoB
                                            .PuntiIncogniti(.NumeroIncogniti - 1).Quota = QuotaB
                                            DislivelloQuotaB = QuotaB
                                            indice_2 = .NumeroIncogniti
                                        End If
                                    End If
                                    ' Same test as for the field book. The row is skipped only
                                    ' when indice_1 and indice_2 are both zero.
                                    If indice_1 <> 0 Or indice_2 <> 0 Then
                                        righeCaricate += 1
                                        If righeCaricate >= .NumeroRigheFisse Then
                                            .DataGridViewMisure.Rows.Add()

                                        End If
                                        .DataGridViewMisure.Rows(righeCaricate - 1).Cells(0).Value = True
                                        .DataGridViewMisure.Rows(righeCaricate - 1).Cells(1).Value = NomePuntoA
                                        .DataGridViewMisure.Rows(righeCaricate - 1).Cells(2).Value = NomePuntoB
                                        .DataGridViewMisure.Rows(righeCaricate - 1).Cells(3).Value = NumFormat.MyOutFormat(Dislivello, "0.0000", 0)
                                        .DataGridViewMisure.Rows(righeCaricate - 1).Cells(4).Value = NumFormat.MyOutFormat(Distanza / 1000, "0.000", 0)
                                        .DataGridViewMisure.Rows(righeCaricate - 1).Cells(5).Value = NumFormat.MyOutFormat(DislivelloQuotaA, var_global.dec_quota, 0)

                                        If statoQuotaA = 2 Then .DataGridViewMisure.Rows(righeCaricate - 1).Cells(5).Style.BackColor = .ColoreQuotaNota

                                        .DataGridViewMisure.Rows(righeCaricate - 1).Cells(6).Value = NumFormat.MyOutFormat(DislivelloQuotaB, var_global.dec_quota, 0)
                                        If statoQuotaB = 2 Then .DataGridViewMisure.Rows(righeCaricate - 1).Cells(6).Style.BackColor = .ColoreQuotaNota

                                        ReDim Preserve .ListaCoefficienti(righeCaricate - 1)
                                        .ListaCoefficienti(righeCaricate - 1).IndOriginale_1 = indice_1
                                        .ListaCoefficienti(righeCaricate - 1).indOriginale_2 = indice_2
                                        .ListaCoefficienti(righeCaricate - 1).IndNuovo_1 = indice_1
                                        .ListaCoefficienti(righeCaricate - 1).indNuovo_2 = indice_2
                                        .ListaCoefficienti(righeCaricate - 1).Mat1 = -1
                                        If indice_1 = 0 Then .ListaCoefficienti(righeCaricate - 1).Mat1 = 0
                                        .ListaCoefficienti(righeCaricate - 1).Mat2 = 1
                                        If indice_2 = 0 Then .ListaCoefficienti(righeCaricate - 1).Mat2 = 0

                                        .ListaCoefficienti(righeCaricate - 1).Tn = DislivelloQuotaB - DislivelloQuotaA - Dislivello
                                        .ListaCoefficienti(righeCaricate - 1).Dislivello = Dislivello
                                        .ListaCoefficienti(righeCaricate - 1).Distanza = Distanza
                                        .ListaCoefficienti(righeCaricate - 1).Valido = 0

                                    End If
                                Catch ex As Exception

                                End Try

                            Loop
                            sr.Close()
                            sr.Dispose()
                        Else
                            ' Reached only for tipo 1 with a cancelled dialog. A Yes/No prompt
                            ' follows: No disposes the form and leaves, and Yes opens the form
                            ' empty with FileQuote marked as unknown.
                            Me.Cursor = Cursors.Default
                            If MessageBox.Show(MsgLoaderImp.GetMsg(40468), MsgLoaderImp.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                .Dispose()
                                Exit Sub
                            End If
                            .FileQuote = "Sconosciuto"
                            righeCaricate = 0
                        End If
                        ' A CSV import has no field-book name, and FileQuote keeps the marker set
                        ' above when no file was chosen.
                        .NomeLibretto = ""
                        If dialogOk Then .FileQuote = selezionato

                End Select


                ' Restores the cursor set to wait during field-book parsing before any message box
                ' or the form appears.
                Me.Cursor = Cursors.Default
                ' Checks run only when a file was read. They require at least one known point, at
                ' least one loaded row and one unknown, and no fewer rows than unknowns. For
                ' example, 3 unknowns with 2 rows is rejected, while 3 with 3 is accepted. Each
                ' failure shows a warning and disposes the form.
                If dialogOk Then
                    If .NumeroNoti = 0 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(40469), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        .Dispose()
                        Exit Sub
                    ElseIf (righeCaricate = 0) Or (.NumeroIncogniti = 0) Or righeCaricate < .NumeroIncogniti Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(40413), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        .Dispose()
                        Exit Sub
                    End If

                End If
                ' Replaces the count of accepted records with the number of rows actually loaded.
                ' For example, 5 accepted records of which 1 joins two known points gives 4.
                .NumeroEquazioni = righeCaricate
                .ThpTempDir = Me.mStrTempFolder
                .ShowDialog()


                ' The form is closed and disposed once its modal dialog returns, and any error
                ' from this cleanup is ignored.
                Try
                    .Close()
                    .Dispose()
                Catch ex As Exception

                End Try

            End With

        Else
            openDlg.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Configures a modal serial download dialog with a window title and a save-dialog filter from
    ''' the message catalog and two end-of-data markers. It shows the dialog and disposes it when it
    ''' closes.
    ''' </summary>
    Public Sub ScaricaLivello() Implements RitoInterfaceDef.ScaricaLivello
        Dim dp As New LibrettoMisure.frm_SimpleSerialDownload.SimpleDownloadParams()
        dp.windowTitle = MsgLoaderImp.GetMsg(2678)
        dp.eofMarker1 = "?"
        dp.eofMarker2 = Chr(26)
        dp.saveDlgFilter = MsgLoaderImp.GetMsg(2677)
        Dim frmDownl As New LibrettoMisure.frm_SimpleSerialDownload(dp)

        frmDownl.ShowDialog()
        frmDownl.Dispose()
    End Sub

    Private Sub RibbonButtonDataBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDataBase.Click

    End Sub

    ''' <summary>
    ''' Each of these two ribbon buttons forwards a command text from the message catalog to
    ''' InviaComando, with False as the second argument.
    ''' </summary>
    Private Sub RibbonButtonCurveLivello_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCurveLivello.Click
        InviaComando(MsgLoaderImp.GetMsg(2412), False)
    End Sub

    Private Sub RibbonButtonArrotondamentoCurve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonArrotondamentoCurve.Click
        InviaComando(MsgLoaderImp.GetMsg(1294), False)
    End Sub

    ''' <summary>
    ''' Refreshes the layers and topographic points of the active document, then stops with a
    ''' warning if its field book already holds surveys. Otherwise it shows the base-selection form
    ''' modally. When that form reports Memorizza_e_basta, the field-book schema is switched on in
    ''' both the ribbon check box and mSchemaLibretto, and the graphics are regenerated.
    ''' </summary>
    Public Sub SetReteGPS()
        Dim cdoc As CubeDoc.CubeDocument = var_global.getActiveDocument
        With cdoc
            ' Layers and points are loaded before the survey count is read, so the check sees the
            ' document's current state.
            .GetLayers()
            .GetPuntiTopo()
            If .GetFieldbook.GetSurveyCount > 0 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(63378), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            Dim Basi As New Postprocessing.frm_selezioneBasi
            ' The selection form is shown modally, so its result flag is final when it is read on
            ' the next line.
            Basi.ShowDialog()
            If Basi.Memorizza_e_basta Then
                Me.RibbonCheckBoxFbSchemaOnOff.Checked = True
                mSchemaLibretto.schemaLibrettoOn = True
                AppReferences.RitoIntf.DoRigeneraGrafica(False)
            End If
            Basi.Close()
            Basi.Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Looks up CosaCercare in Lista_1. On the first equal entry, it copies the element at the same
    ''' position in Lista_2 to Valore and returns True. The lists are parallel, so Lista_2 needs an
    ''' item at the matching position. An index beyond Lista_2, or a Nothing list, throws, which is
    ''' caught and returns False with Valore unchanged.
    ''' </summary>
    Public Function CercaValore(ByVal Lista_1 As List(Of String), ByVal Lista_2 As List(Of String), _
                          ByVal CosaCercare As String, ByRef Valore As String) As Boolean

        Try
            For Ind As Integer = 1 To Lista_1.Count
                If Lista_1(Ind - 1) = CosaCercare Then
                    Valore = Lista_2(Ind - 1)
                    Return True
                End If
            Next
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

End Class

' Estimates seven datum-transformation parameters (a scale, three rotations and three
' translations) between WGS84 geographic points and the same points in a local grid, then offers
' them for a new reference system. CaricaFile fills PuntiCalcolo and the grid rows from a
' geographic file. It then matches grid coordinates from a second file by point name and ticks the
' matched rows. An optional least-squares affine fit on the ticked points gives a rounded origin
' and false east and north. Calcolo7Parametri makes the form's local projection the document's
' active system for the duration of the fit, solves normal equations held in the shared
' LibrettoMisure arrays, shows the parameters and per-point residuals, and then restores the
' original system. btn_creaSistema passes the fitted values on, and it is enabled only after a
' calculation has finished.
Option Explicit On

Imports CubeOfficeAppCore
Imports CubeDoc.Types
Imports CubeDoc
Imports ArchPunti
Imports RefSystemDatum
Imports LibrettoMisure
Imports CubeReports

Public Class Frm_Calcolo7Parametri

    ''' <summary>
    ''' One control point, with the name that links the two input files. Geografiche holds latitude
    ''' and longitude in decimal degrees and a height in metres, as read from the geographic file.
    ''' Cartesiane holds grid east, north and height, and is assigned only when a grid line with the
    ''' same name is loaded.
    ''' </summary>
    Structure Punti
        Dim Nome As String
        Dim Geografiche As co3g
        Dim Cartesiane As co3d
    End Structure

#Region "Dichiarazioni pubbliche"

    ''' <summary>
    ''' Element i matches grid row i, and ContaLinee counts both. Every loop here therefore runs 1
    ''' To ContaLinee and reads element k - 1 together with row k - 1. The tick in cell 0 of a row
    ''' decides whether that point enters each fit.
    ''' </summary>
    Public PuntiCalcolo() As Punti
    Public ContaLinee As Integer

    ''' <summary>
    ''' Per-point geocentric coordinates in metres for the Helmert run. GeocentricaG comes from the
    ''' WGS84 geographic point. GeocentricaC comes from the grid point, converted through the local
    ''' system.
    ''' </summary>
    Private Structure Helmert
        Dim GeocentricaG As co3d
        Dim GeocentricaC As co3d
    End Structure

    ''' <summary>
    ''' Per-point geographic pair for the Molodensky run. GeograficaG is the point as read from the
    ''' geographic file. GeograficaC is the grid point converted to geographic coordinates, carrying
    ''' the height from the grid file.
    ''' </summary>
    Private Structure Molodensky
        Dim GeograficaG As co3g
        Dim GeograficaC As co3g
    End Structure

    ''' <summary>
    ''' Each run resizes these to ContaLinee entries, and only the ticked rows are filled.
    ''' </summary>
    Private CalcoloHelmert() As Helmert
    Private CalcoloMolodensky() As Molodensky

    ' Definizione parametri ellissoide maggiore e minore per WGS84
    Private Shared AsseMaggioreWGS As Double = 6378137.0#
    Private Shared AsseMinoreWGS As Double = 6356752.31424518
    ''' <summary>
    ''' Squared first eccentricity, e² = (a² − b²)/a², which is about 0.0066944 with these two axes.
    ''' Every call that takes an eccentricity gets this squared form, and EllipseExc (Ecc squared)
    ''' gives the local ellipsoid the same form.
    ''' </summary>
    Private Shared eWGS As Double = (AsseMaggioreWGS * AsseMaggioreWGS - AsseMinoreWGS * AsseMinoreWGS) / _
        (AsseMaggioreWGS * AsseMaggioreWGS)

#End Region

#Region "Dichiarazioni private"

#Region "Variabili"

    ''' <summary>
    ''' Origin of the local system in decimal degrees, and its false east and north in metres.
    ''' btn_impostaFalseOrigine computes these values. Without that step, Calcolo7Parametri copies
    ''' Lat0, Long0, Est0 and Nord0 from the active system instead. btn_creaSistema passes the
    ''' latitude and longitude on.
    ''' </summary>
    Private LatitudineUtente, LongitudineUtente As Double
    Private EstUtente, NordUtente As Double
    ''' <summary>
    ''' Set from the import dialog. When it is True, CaricaFile reads and discards the first line. A
    ''' single flag serves both files, so the choice made in the most recent dialog applies to
    ''' whichever file is loaded next.
    ''' </summary>
    Private intestazione As Boolean
    ''' <summary>
    ''' Separator used by the current read or write. CaricaFile resets it from SeparatoreG or
    ''' SeparatoreC on every load, so ScriveFile overwriting it with the export separator does not
    ''' affect later loads.
    ''' </summary>
    Private Separatore As String
    Private SeparatoreG, SeparatoreC As String
    ''' <summary>
    ''' Last fitted parameters, shared by the residual loop and btn_creaSistema. FacsT is a
    ''' multiplier of the form 1 + ppm × 1e-6, the rotations are in radians and the translations in
    ''' metres. They become ppm, arcseconds and local length units only when shown.
    ''' </summary>
    Private FacsT, Rx, Ry, Rz, Tx, Ty, Tz As Double
    ''' <summary>
    ''' Set to True once btn_impostaFalseOrigine completes, after which Calcolo7Parametri uses the
    ''' user origin rather than the active system's origin. btn_predef sets it back to False.
    ''' </summary>
    Private FalsaOrigineEseguita As Boolean = False
    ''' <summary>
    ''' The local system of the last calculation, as it was active while the parameters were fitted.
    ''' btn_creaSistema offers its projection, ellipsoid, meridian and scale factor.
    ''' </summary>
    Private SistemaCalcolato As CubeRefSys.SistemaRiferimento

#End Region

#End Region

    ''' <summary>
    ''' Prepares the form: hides the separator panel and both export buttons, fills the ellipsoid,
    ''' projection and meridian lists, then lets Testiref write the active system's names into those
    ''' lists. Calcolo7Parametri later searches the loaded lists for the text of these controls.
    ''' </summary>
    Private Sub Frm_Calcolo7Parametri_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ApplicaMessaggi()
        pnl_Separatore.Visible = False
        pnl_Separatore.Location = New Point(348, 57)
        btnMemoGeografiche.Visible = False
        btnMemoCartesiane.Visible = False
        ' Enabled only when a Helmert or Molodensky run reaches its end.
        btn_creaSistema.Enabled = False
        ' Caricamento delle combobox ellissoide, trasformazione e meridiano 
        RefSystemDatum.RefSysDatumDB.EllipsoidList_LoadComboBox(cmb_ellissoide, True)
        RefSystemDatum.RefSysDatumDB.ProjectionList_LoadComboBox(ComboBoxTrasformazione)
        RefSystemDatum.RefSysDatumDB.MeridianList_LoadComboBox(list_Meridiano)
        Call Testiref()
        ' CaricaFile parses the latitude and longitude fields with AnalisiLatLong only when this
        ' button or rdb_Sessadec is checked. rdb_Verto and rdb_GGA select the other two parsers.
        rdb_Sessagesimali.Checked = True
    End Sub

    ''' <summary>
    ''' Copies the active document's reference-system parameters into the form. Names go into
    ''' txt_info and the three lists. Lengths (false east and north, translations) are converted
    ''' from metres to the local unit. Angles and the scale factor are written with plain ToString.
    ''' Calcolo7Parametri reads the projection, meridian, ellipsoid and scale factor back from these
    ''' controls, so whatever is shown here becomes the local system unless the user changes it.
    ''' </summary>
    Sub Testiref()
        Dim varRefSys As CubeRefSys = CubeOfficeAppCore.var_global.getActiveDocument().GetRefSys()
        Dim rp As CubeRefSys.RefSysParams = varRefSys.GetRefSysParams(True)
        txt_info.Text = rp.gps_predef.NomePaese + " - " + rp.gps_predef.Proiezione + " - " + rp.gps_predef.Datum
        cmb_ellissoide.Text = rp.gps_predef.Ellissoide
        ComboBoxTrasformazione.Text = rp.gps_predef.ProiezioneR.NomeTrasformazione
        list_Meridiano.Text = rp.gps_predef.ProiezioneR.Meridiano
        txt_ModuloDeformazione.Text = rp.gps_predef.ProiezioneR.FattoreScala.ToString
        ' The scale factor stays locked until btn_impostaFalseOrigine unlocks it.
        txt_ModuloDeformazione.ReadOnly = True
        txt_FalsoEst.Text = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(rp.gps_predef.ProiezioneR.Est0, "0.0000", 0)
        txt_FalsoNord.Text = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(rp.gps_predef.ProiezioneR.Nord0, "0.0000", 0)
        txt_lonOrigine.Text = rp.gps_predef.ProiezioneR.Long0.ToString
        txt_LatOrigine.Text = rp.gps_predef.ProiezioneR.Lat0.ToString
        txt_LatPnord.Text = rp.gps_predef.ProiezioneR.Pnord.ToString
        txt_LatPsud.Text = rp.gps_predef.ProiezioneR.Psud.ToString
        txt_Azimuth.Text = rp.gps_predef.ProiezioneR.Az.ToString
        txt_rectGrid.Text = rp.gps_predef.ProiezioneR.RectG.ToString

        txt_FattoreScala.Text = rp.gps_predef.DatumR.Fs_ppm.ToString
        txt_Tx.Text = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(rp.gps_predef.DatumR.Tx, "0.0000", 0)
        txt_Ty.Text = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(rp.gps_predef.DatumR.Ty, "0.0000", 0)
        txt_Tz.Text = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(rp.gps_predef.DatumR.Tz, "0.0000", 0)
        txt_Rx.Text = rp.gps_predef.DatumR.Rx_arcsec.ToString
        txt_Ry.Text = rp.gps_predef.DatumR.Ry_arcsec.ToString
        txt_Rz.Text = rp.gps_predef.DatumR.Rz_arcsec.ToString
    End Sub

    ''' <summary>
    ''' Closing and disposing drops PuntiCalcolo and any fitted values. The active system is not
    ''' touched here.
    ''' </summary>
    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        Me.Close()
        Me.Dispose()
    End Sub

#Region "Comando"

    ''' <summary>
    ''' Enables or disables all input areas as one group. The separator panel is shown with flag
    ''' False, and btn_file and btn_annullafile call this with True when they close the panel.
    ''' </summary>
    Sub PnlOFFOn(ByVal flag As Boolean)
        pnl_alto.Enabled = flag
        pnl_comandi.Enabled = flag
        Pnl_Prop.Enabled = flag
        DataGridViewPunti.Enabled = flag
        grb_origineGeografiche.Enabled = flag
        grb_origineNoti.Enabled = flag
        btnAnnulla.Enabled = flag
    End Sub

    ''' <summary>
    ''' Covers the disabled form with the separator panel. Nothing is written in this handler.
    ''' </summary>
    Private Sub btnMemoGeografiche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMemoGeografiche.Click
        Call PnlOFFOn(False)
        pnl_Separatore.Visible = True
        pnl_Separatore.BringToFront()
    End Sub

    ''' <summary>
    ''' Uses least squares on the ticked points to fit two affine models: grid East = a1·Lat +
    ''' a2·Lon + a5 and North = a3·Lat + a4·Lon + a6, with angles in decimal degrees. It then takes
    ''' the mean ticked latitude and longitude, rounds both to whole seconds, uses them as the local
    ''' origin, and evaluates the models there to obtain false east and north. On success it enables
    ''' both calculation buttons, sets FalsaOrigineEseguita and unlocks the scale factor. Any
    ''' exception is caught and discarded, so the form keeps whatever had been set before the
    ''' failure.
    ''' </summary>
    Private Sub btn_impostaFalseOrigine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_impostaFalseOrigine.Click

        Dim NumeroPiani As Integer

        Dim Est, Nord As Double
        Dim EstC, NordC As Double
        ' Indexed from 1, so element 0 of each array stays unused. Only rows and columns 1 to 6
        ' take part in the solve.
        Dim matrixLinKin(8, 8), vettoreTermNoti(8) As Double
        Dim Risultato(6) As Double
        Dim ContaPuntiSelezionati As Integer
        Dim TransEst, TransNord As Double
        Dim i, h, k, Conta, pp, cc, r, c, kk, rr As Integer
        Dim SommaMatriceLinKin As Double
        Dim Lati, Longi As String
        Dim OraG, OraL, PrimiS, SecondiS As String
        Dim Dlongitu As Double

        Try

            ' Inizializzazione variabili
            For i = 1 To NumeroPiani
                vettoreTermNoti(i) = 0 : Risultato(i) = 0.0#
                For h = 1 To NumeroPiani
                    matrixLinKin(i, h) = 0
                Next
            Next
            ContaPuntiSelezionati = 0
            TransEst = 0.0# : TransNord = 0.0#

            ' Riempimento delle matrici lineari cinematiche
            For pp = 1 To ContaLinee
                If CBool(DataGridViewPunti.Rows.Item(pp - 1).Cells(0).Value) Then
                    EstC = PuntiCalcolo(pp - 1).Geografiche.Lat : NordC = PuntiCalcolo(pp - 1).Geografiche.Lon
                    ContaPuntiSelezionati += 1
                    Est = PuntiCalcolo(pp - 1).Cartesiane.x : Nord = PuntiCalcolo(pp - 1).Cartesiane.y
                    ' The grid coordinates of the first ticked point become the offset taken off
                    ' every point. This keeps the sums small and limits rounding in the products.
                    ' TransEst and TransNord are added back where the false origin is computed, so
                    ' both places must use the same offset.
                    If ContaPuntiSelezionati = 1 Then
                        TransEst = Est : TransNord = Nord
                    End If
                    Est -= TransEst : Nord -= TransNord
                    vettoreTermNoti(5) = vettoreTermNoti(5) + Est : vettoreTermNoti(6) = vettoreTermNoti(6) + Nord
                    matrixLinKin(1, 1) = matrixLinKin(1, 1) + EstC * EstC
                    matrixLinKin(1, 2) = matrixLinKin(1, 2) + EstC * NordC
                    matrixLinKin(1, 5) = matrixLinKin(1, 5) + EstC
                    matrixLinKin(2, 2) = matrixLinKin(2, 2) + NordC * NordC
                    matrixLinKin(2, 5) = matrixLinKin(2, 5) + NordC
                    vettoreTermNoti(1) = vettoreTermNoti(1) + Est * EstC
                    vettoreTermNoti(2) = vettoreTermNoti(2) + Est * NordC
                    vettoreTermNoti(3) = vettoreTermNoti(3) + Nord * EstC
                    vettoreTermNoti(4) = vettoreTermNoti(4) + Nord * NordC
                End If
            Next

            ' Completes the symmetric 6×6 matrix from the sums above. The East unknowns (1, 2, 5)
            ' and the North unknowns (3, 4, 6) share the same Lat/Lon sums and never couple, so
            ' the 3-4-6 block repeats the 1-2-5 block. The point count sits at (5,5) and (6,6);
            ' with three ticked points, both entries are 3.
            matrixLinKin(3, 3) = matrixLinKin(1, 1)
            matrixLinKin(5, 1) = matrixLinKin(1, 5) : matrixLinKin(3, 6) = matrixLinKin(1, 5)
            matrixLinKin(6, 3) = matrixLinKin(1, 5) : matrixLinKin(5, 5) = ContaPuntiSelezionati
            matrixLinKin(6, 6) = ContaPuntiSelezionati : matrixLinKin(2, 1) = matrixLinKin(1, 2)
            matrixLinKin(3, 4) = matrixLinKin(1, 2) : matrixLinKin(4, 3) = matrixLinKin(1, 2)
            matrixLinKin(4, 4) = matrixLinKin(2, 2) : matrixLinKin(5, 2) = matrixLinKin(2, 5)
            matrixLinKin(4, 6) = matrixLinKin(2, 5) : matrixLinKin(6, 4) = matrixLinKin(2, 5)
            ' Sets the system size for the decomposition and the substitution loops below.
            NumeroPiani = 6

            ' Performs an in-place LU decomposition without pivoting. For each pivot cc, the first
            ' loop reduces row cc to its upper-factor row. The second loop turns column cc below
            ' the diagonal into multipliers divided by the pivot. The lower factor has an implied
            ' unit diagonal, so both factors fit in one array. A singular matrix, for example when
            ' every ticked point has the same latitude, gives a zero pivot, and the Double
            ' division then produces infinite or NaN values rather than an exception.
            For cc = 1 To NumeroPiani
                For r = cc To NumeroPiani
                    SommaMatriceLinKin = 0.0#
                    For c = 1 To cc - 1
                        SommaMatriceLinKin = SommaMatriceLinKin + matrixLinKin(cc, c) * matrixLinKin(c, r)
                    Next
                    matrixLinKin(cc, r) = matrixLinKin(cc, r) - SommaMatriceLinKin
                Next

                For r = (cc + 1) To NumeroPiani
                    SommaMatriceLinKin = 0.0#
                    For c = 1 To cc - 1
                        SommaMatriceLinKin = SommaMatriceLinKin + matrixLinKin(r, c) * matrixLinKin(c, cc)
                    Next
                    matrixLinKin(r, cc) = (matrixLinKin(r, cc) - SommaMatriceLinKin) / matrixLinKin(cc, cc)
                Next
            Next
            ' Forward substitution with the unit lower factor, overwriting the right-hand side
            ' with the intermediate vector.
            For kk = 1 To NumeroPiani
                SommaMatriceLinKin = 0.0#
                For rr = 1 To kk - 1
                    SommaMatriceLinKin = SommaMatriceLinKin + matrixLinKin(kk, rr) * vettoreTermNoti(rr)
                Next
                vettoreTermNoti(kk) = vettoreTermNoti(kk) - SommaMatriceLinKin
            Next
            ' Back substitution with the upper factor. Afterwards vettoreTermNoti(1) to (6) hold
            ' a1 to a6.
            For kk = NumeroPiani To 1 Step -1
                SommaMatriceLinKin = 0.0#
                For rr = kk + 1 To NumeroPiani
                    SommaMatriceLinKin = SommaMatriceLinKin + matrixLinKin(kk, rr) * vettoreTermNoti(rr)
                Next
                vettoreTermNoti(kk) = (vettoreTermNoti(kk) - SommaMatriceLinKin) / matrixLinKin(kk, kk)
            Next

            'definisce le latitudini e longitudini medie utente
            Conta = 0
            ' Averages the latitude and longitude of the ticked points. For example, ticked
            ' latitudes 45.10, 45.20 and 45.30 give 45.20.
            LatitudineUtente = 0 : LongitudineUtente = 0
            For k = 1 To ContaLinee
                If CBool(DataGridViewPunti.Rows.Item(k - 1).Cells(0).Value) Then
                    Conta += 1
                    LatitudineUtente += PuntiCalcolo(k - 1).Geografiche.Lat
                    LongitudineUtente += PuntiCalcolo(k - 1).Geografiche.Lon
                End If
            Next
            LatitudineUtente /= Conta : LongitudineUtente /= Conta
            Lati = ""
            Longi = "" : OraG = "" : OraL = "" : PrimiS = "" : SecondiS = ""
            Dlongitu = 0.0#

            ' Calcolo della Latitudine origine del sistema utente 
            Call RefSystemDatum.Geodesia.EstraeStringheLatitudine(LatitudineUtente, OraG, OraL, PrimiS, SecondiS, 4)
            ' Replace lets Val read a decimal comma, and Int(x + 0.5) rounds to the nearest whole
            ' second.
            Dlongitu = Int(Val(SecondiS.Replace(",", ".")) + 0.5)
            LatitudineUtente = Val(OraL) + (Val(PrimiS) + Dlongitu / 60.0#) / 60.0#
            If OraG = "S" Then LatitudineUtente *= -1.0#
            ' Display form of the rounded origin, for example 45°12'38"N, with minutes and seconds
            ' padded to width 2.
            Lati = OraL.ToString & "°" & PrimiS.ToString.PadLeft(2) & "'" & Dlongitu.ToString.PadLeft(2) & """" & OraG

            ' Calcolo della Longitudine origine del sistema utente 
            Call RefSystemDatum.Geodesia.EstraeStringheLongitudine(LongitudineUtente, OraG, OraL, PrimiS, SecondiS, 4)
            Dlongitu = Int(Val(SecondiS.Replace(",", ".")) + 0.5)
            LongitudineUtente = Val(OraL) + (Val(PrimiS) + Dlongitu / 60.0#) / 60.0#
            If OraG = "W" Then LongitudineUtente *= -1.0#
            Longi = OraL.ToString & "°" & PrimiS.ToString.PadLeft(2) & "'" & Dlongitu.ToString.PadLeft(2) & """" & OraG

            'visualizza le latitudine origine utente
            txt_LatOrigine.Text = Lati
            txt_lonOrigine.Text = Longi

            'calcola le false origini 
            Est = LatitudineUtente : Nord = LongitudineUtente
            ' Evaluates the fitted affine model at the rounded origin and adds back the offset taken
            ' off in the point loop. The result is the grid coordinate of the origin, used as false
            ' east and north.
            EstUtente = (vettoreTermNoti(1) * Est + vettoreTermNoti(2) * Nord + _
                        vettoreTermNoti(5) + TransEst)
            NordUtente = (vettoreTermNoti(3) * Est + vettoreTermNoti(4) * Nord + _
                        vettoreTermNoti(6) + TransNord)

            txt_FalsoEst.Text = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(EstUtente, "0.0000", 0)
            txt_FalsoNord.Text = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(NordUtente, "0.0000", 0)
            ' Enables both calculation buttons, which need the false origin or at least the
            ' fallback to the active system's values.
            btn_Helmert.Enabled = True : btn_Molodensky.Enabled = True
            FalsaOrigineEseguita = True
            ' Clears txt_info and unlocks the scale factor. The unlocked text is what
            ' Calcolo7Parametri writes into the local system as its scale factor.
            txt_info.Text = "" : txt_ModuloDeformazione.ReadOnly = False

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Tipo 0 selects the Helmert model on geocentric coordinates.
    ''' </summary>
    Private Sub btn_Helmert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Helmert.Click
        Call Calcolo7Parametri(0)
    End Sub

    ''' <summary>
    ''' Estimates the seven parameters with the model that Tipo selects. Tipo 0 is a linearised
    ''' Helmert transformation between geocentric coordinates. Tipo 1 is a Molodensky-style model on
    ''' differences of latitude, longitude and height. Both paths need three or more ticked points,
    ''' make the form's local system active, accumulate 7×7 normal equations in
    ''' LibrettoMisure.VarGlobal.Uda and Udl, and solve them. Both then show the parameters,
    ''' recompute each ticked grid point from its WGS84 point to show residuals, and write back
    ''' every saved parameter of the active system.
    ''' </summary>
    Sub Calcolo7Parametri(ByVal Tipo As Short)

        Dim FiW, LamW, ZiW As Double
        Dim CayW, CaxW, CazW As Double
        Dim Xs, Ys, Zs As Double
        Dim XsW, YsW, ZsW As Double
        Dim varRefSys As CubeRefSys
        Dim rp As CubeRefSys.RefSysParams
        Dim Nome_Trasformazione As String     'nome della proiezione
        Dim Num_proiezione As Integer     'numero della proiezione
        Dim Meridiano As String     'nome del meridiano centrale
        Dim MeridianoLong As Double     'longitudine del meridiano centrale/della proiezione
        Dim Proiezione As String
        Dim Datum As String
        Dim Ellisso As String
        Dim ElliAxisA As Double
        Dim ElliAxisB As Double
        Dim Ecc As Double
        Dim Flatt As Double
        Dim LatOrigine As Double
        Dim LongOrigine As Double
        Dim Est0 As Double
        Dim Nord0 As Double
        Dim TraslX As Double
        Dim TraslY As Double
        Dim TraslZ As Double
        Dim RotaX As Double
        Dim RotaY As Double
        Dim RotaZ As Double
        Dim Lat_Parallelo_Sud As Double
        Dim Lat_Parallelo_Nord As Double
        Dim Az As Double
        Dim Ang_lin_grid As Double
        Dim FattoreScala As Double
        Dim ProiezioneStringa As String
        Dim GrigliatoPaese As String
        Dim NumProie As Integer
        Dim Elliss, Meridian As String
        Dim ValMeridian, aApeBe, flatX, LongMer As Double
        Dim Fi0W, Lam0W As Double
        Dim NumeroPiani As Integer
        Dim Scala As Double
        Dim pc1, pc2 As Integer
        Dim dlta1, dlta2 As Double
        Dim EllipseExc, EllipseExcC As Double
        Dim Raz_m, Raz_n, RhoSec As Double
        Dim Coeff() As Double
        Dim Fi0C, Ella, Ellb, Ellbc As Double
        Dim Lam, Fi, Zi, Lams, Fis, Zis, F1, F As Double
        Dim AsseAAttivo, AsseBAttivo As Double
        Dim GeografW As co3g
        Dim PuntoGeodIN As co3g, PuntoGeodOUT As co3g, PuntoGridOUT As co3d
        Dim k, h, r As Integer

        ' Returns before the reference system or any array is touched when fewer than three rows
        ' are ticked.
        If AnalisiPunti() = False Then Exit Sub

        varRefSys = CubeOfficeAppCore.var_global.getActiveDocument().GetRefSys
        rp = varRefSys.GetRefSysParams(True)

        ' ReDim without Preserve discards the previous run's per-point data.
        Select Case Tipo
            Case 0
                ReDim CalcoloHelmert(ContaLinee - 1)
            Case 1
                ReDim CalcoloMolodensky(ContaLinee - 1)
        End Select

        ' Saves every parameter that the block below overwrites, so that the restore after the
        ' residual loop can put each one back.
        Nome_Trasformazione = rp.gps_predef.ProiezioneR.NomeTrasformazione
        Num_proiezione = rp.gps_predef.ProiezioneR.NumeroProiezione
        Meridiano = rp.gps_predef.ProiezioneR.Meridiano
        MeridianoLong = rp.gps_predef.ProiezioneR.MeridianoLong
        Proiezione = rp.gps_predef.Proiezione
        Datum = rp.gps_predef.Datum
        Ellisso = rp.gps_predef.Ellissoide
        ElliAxisA = rp.gps_predef.DatumR.AsseA
        ElliAxisB = rp.gps_predef.DatumR.AsseB
        Ecc = rp.gps_predef.DatumR.Ecc
        Flatt = rp.gps_predef.DatumR.Flat
        LatOrigine = rp.gps_predef.ProiezioneR.Lat0
        LongOrigine = rp.gps_predef.ProiezioneR.Long0
        Est0 = rp.gps_predef.ProiezioneR.Est0
        Nord0 = rp.gps_predef.ProiezioneR.Nord0
        TraslX = rp.gps_predef.DatumR.Tx
        TraslY = rp.gps_predef.DatumR.Ty
        TraslZ = rp.gps_predef.DatumR.Tz
        RotaX = rp.gps_predef.DatumR.Rx_arcsec
        RotaY = rp.gps_predef.DatumR.Ry_arcsec
        RotaZ = rp.gps_predef.DatumR.Rz_arcsec
        Lat_Parallelo_Sud = rp.gps_predef.ProiezioneR.Psud
        Lat_Parallelo_Nord = rp.gps_predef.ProiezioneR.Pnord
        Az = rp.gps_predef.ProiezioneR.Az
        Ang_lin_grid = rp.gps_predef.ProiezioneR.RectG
        FattoreScala = rp.gps_predef.ProiezioneR.FattoreScala
        ' Without a false-origin run, the local system keeps the active system's own origin and
        ' false coordinates.
        If Not FalsaOrigineEseguita Then
            LatitudineUtente = LatOrigine : LongitudineUtente = LongOrigine
            EstUtente = Est0 : NordUtente = Nord0
        End If
        ' Recupera il numero della proiezione corrispondente a quella scelta dall'utente
        For k = 1 To RefSysDatumDB.ProjectionList.Count
            If RefSysDatumDB.ProjectionList.Item(k - 1).name.ToString = ComboBoxTrasformazione.Text Then
                NumProie = RefSysDatumDB.ProjectionList.Item(k - 1).number : Exit For
            End If
        Next k
        ' Recupera la latitudine del meridiano scelto dall'utente
        For k = 1 To RefSysDatumDB.MeridianList.Count
            If RefSysDatumDB.MeridianList.Item(k - 1).name.ToString = list_Meridiano.Text Then
                Meridian = RefSysDatumDB.MeridianList.Item(k - 1).name
                ' This entry's latDeg is the value that becomes MeridianoLong below.
                ValMeridian = RefSysDatumDB.MeridianList.Item(k - 1).latDeg
                Exit For
            End If
        Next k
        ' Recupera gli assi e lo schiacciamento dell'ellissoide scelto dall'utente
        For k = 1 To RefSysDatumDB.EllipsoidList.Count
            If RefSysDatumDB.EllipsoidList.Item(k - 1).name.ToString = cmb_ellissoide.Text Then
                Elliss = RefSysDatumDB.EllipsoidList.Item(k - 1).name
                aApeBe = RefSysDatumDB.EllipsoidList.Item(k - 1).axis
                flatX = RefSysDatumDB.EllipsoidList.Item(k - 1).flat
                Exit For
            End If
        Next k
        LongMer = ValMeridian
        ' si pone il sistema locale come attivo
        rp.gps_predef.ProiezioneR.MeridianoLong = LongMer
        rp.gps_predef.ProiezioneR.NumeroProiezione = NumProie
        rp.gps_predef.DatumR.AsseA = aApeBe 'cambia raggio
        rp.gps_predef.DatumR.Flat = flatX
        rp.gps_predef.Ellissoide = Elliss
        rp.gps_predef.ProiezioneR.Meridiano = Meridian
        rp.gps_predef.ProiezioneR.NomeTrasformazione = ComboBoxTrasformazione.Text
        rp.gps_predef.ProiezioneR.Lat0 = LatitudineUtente
        rp.gps_predef.ProiezioneR.Long0 = LongitudineUtente
        rp.gps_predef.ProiezioneR.Est0 = EstUtente
        rp.gps_predef.ProiezioneR.Nord0 = NordUtente
        ' CDbl reads the text with the current culture and throws on a value that is not a number,
        ' before SetRefSysParams is reached.
        rp.gps_predef.ProiezioneR.FattoreScala = CDbl(txt_ModuloDeformazione.Text)
        ' These strings are saved before they are cleared, so the restore can put them back.
        ProiezioneStringa = rp.gps_predef.ProiezioneCatastoItaliano
        GrigliatoPaese = rp.gps_predef.GrigliatoPaese
        rp.gps_predef.ProiezioneCatastoItaliano = ""
        rp.gps_predef.GrigliatoPaese = ""
        Proiezione = rp.gps_predef.Proiezione
        Datum = rp.gps_predef.Datum
        rp.gps_predef.Proiezione = ""
        rp.gps_predef.Datum = ""
        ' From here until the restore at the end of this Sub the document's active reference system
        ' holds the user's local projection and ellipsoid. ConvertGridToGPSLLH and
        ' ConvertGPSLLHToGrid rely on that. The original values are saved in locals first and
        ' written back at the end. Any exit between these points leaves the local system active.
        varRefSys.SetRefSysParams(rp)
        ' SceltaProiezione is called with the same parameters after each SetRefSysParams, both
        ' here and at the restore.
        RefSystemDatum.Geodesia.SceltaProiezione(rp.gps_predef)
        ' Holds the local system as it was at the moment of activation, for btn_creaSistema.
        SistemaCalcolato = rp.gps_predef
        ' si punta all'elissoide di riferimento e se ne determinano i parametri 
        EllipseExc = rp.gps_predef.DatumR.Ecc * rp.gps_predef.DatumR.Ecc
        ' Inizio della Raccolta delle equazioni 
        NumeroPiani = 7
        ' Geocentric coordinates of about 6.4e6 m become about 6.4. Normal-matrix entries are then
        ' near 40 rather than 4e13. Scale and rotations are unitless, so they are not affected.
        ' The translations come out scaled and are divided by Scala when read back.
        Scala = 0.000001
        ' Uda and Udl are shared globals that CalcoloMatrice solves. Coeff holds the seven
        ' coefficients of one Molodensky equation at a time.
        ReDim LibrettoMisure.VarGlobal.Uda(NumeroPiani - 1, NumeroPiani - 1), LibrettoMisure.VarGlobal.Udl(NumeroPiani - 1), Coeff(6)
        ' Number of arcseconds in one radian.
        RhoSec = (206264.80624709636)
        ' SEMI DIFFERENZE 
        Ella = AsseMaggioreWGS
        Ellb = aApeBe
        Ellbc = Ella * Ella
        dlta1 = Ellb - Ella
        dlta2 = (EllipseExc - eWGS) / (2.0# * (1.0# - eWGS))
        ' Zeroes the 7×7 system before accumulation, because Uda and Udl are shared with other
        ' code.
        For k = 1 To NumeroPiani
            LibrettoMisure.VarGlobal.Udl(k - 1) = 0.0#
            For r = 1 To NumeroPiani
                LibrettoMisure.VarGlobal.Uda(k - 1, r - 1) = 0.0#
            Next r
        Next k


        ' Costruzione delle matrici lineari cinematiche e di verifica
        For h = 1 To ContaLinee
            ' Clears the residual cells of every row, ticked or not, so a row the user has since
            ' unticked shows no residual from an earlier run.
            DataGridViewPunti.Rows.Item(h - 1).Cells(8).Value = "" : DataGridViewPunti.Rows.Item(h - 1).Cells(9).Value = ""
            DataGridViewPunti.Rows.Item(h - 1).Cells(10).Value = ""
            If CBool(DataGridViewPunti.Rows.Item(h - 1).Cells(0).Value) Then

                Select Case Tipo
                    Case 0 ' caso Helmert
                        ' WGS84 point to geocentric coordinates on the WGS84 ellipsoid. Degrees
                        ' become radians first, since the geodesy routine works in radians.
                        FiW = PuntiCalcolo(h - 1).Geografiche.Lat * Math.PI / 180.0# : LamW = PuntiCalcolo(h - 1).Geografiche.Lon * Math.PI / 180.0#
                        ZiW = PuntiCalcolo(h - 1).Geografiche.Alt
                        Call RefSystemDatum.Geodesia.Da_Geografiche_a_Geocentriche(FiW, LamW, ZiW, Xs, Ys, Zs, AsseMaggioreWGS, eWGS)
                        CalcoloHelmert(h - 1).GeocentricaG.x = Xs : CalcoloHelmert(h - 1).GeocentricaG.y = Ys
                        CalcoloHelmert(h - 1).GeocentricaG.z = Zs
                        ' The grid point is turned into geographic coordinates with the local
                        ' system activated above. The file height replaces the computed one.
                        Call varRefSys.ConvertGridToGPSLLH(PuntiCalcolo(h - 1).Cartesiane, PuntoGeodOUT, True)
                        FiW = PuntoGeodOUT.Lat * Math.PI / 180.0# : LamW = PuntoGeodOUT.Lon * Math.PI / 180.0# : ZiW = _
                            PuntiCalcolo(h - 1).Cartesiane.z
                        ' Geocentric coordinates of the grid point on the local ellipsoid, using
                        ' the active major axis and EllipseExc.
                        Call RefSystemDatum.Geodesia.Da_Geografiche_a_Geocentriche(FiW, LamW, ZiW, XsW, YsW, ZsW, _
                            rp.gps_predef.DatumR.Active_AsseMaggiore, EllipseExc)
                        CalcoloHelmert(h - 1).GeocentricaC.x = XsW : CalcoloHelmert(h - 1).GeocentricaC.y = YsW
                        CalcoloHelmert(h - 1).GeocentricaC.z = ZsW
                        ' Scaling comes after the CalcoloHelmert assignments, so the stored values
                        ' stay in metres.
                        Xs *= Scala : Ys *= Scala : Zs *= Scala
                        XsW *= Scala : YsW *= Scala : ZsW *= Scala
                        ' Normal equations of the linearised Helmert model used for the residuals,
                        ' summed over the X, Y and Z equations of each point. Unknowns in order: 0
                        ' scale, 1 Rx, 2 Ry, 3 Rz, 4 Tx, 5 Ty, 6 Tz. Only the upper triangle is
                        ' filled, and the copy after the point loop mirrors it. The (0,1) and (0,2)
                        ' terms added here cancel with those of the Z equation below, so both
                        ' entries sum to zero.
                        LibrettoMisure.VarGlobal.Uda(0, 0) += (Xs * Xs + Ys * Ys)
                        ' The X and Y equations above follow X' = X·scale − Z·Ry + Y·Rz + Tx and
                        ' Y' = Y·scale + Z·Rx − X·Rz + Ty, the model the residual loop applies.
                        ' XsW, YsW and ZsW play the role of X', Y' and Z'.
                        LibrettoMisure.VarGlobal.Uda(0, 1) += -Ys * Zs
                        LibrettoMisure.VarGlobal.Uda(0, 2) += Xs * Zs
                        LibrettoMisure.VarGlobal.Uda(0, 4) += Xs
                        LibrettoMisure.VarGlobal.Uda(0, 5) += Ys
                        LibrettoMisure.VarGlobal.Uda(1, 1) += (Zs * Zs)
                        LibrettoMisure.VarGlobal.Uda(1, 2) += -Xs * Ys
                        LibrettoMisure.VarGlobal.Uda(1, 3) += -Xs * Zs
                        LibrettoMisure.VarGlobal.Uda(1, 5) += Zs
                        LibrettoMisure.VarGlobal.Uda(2, 2) += (Zs * Zs)
                        LibrettoMisure.VarGlobal.Uda(2, 3) += -Ys * Zs
                        LibrettoMisure.VarGlobal.Uda(2, 4) += -Zs
                        LibrettoMisure.VarGlobal.Uda(3, 3) += (Xs * Xs + Ys * Ys)
                        LibrettoMisure.VarGlobal.Uda(3, 4) += Ys
                        LibrettoMisure.VarGlobal.Uda(3, 5) += -Xs
                        ' Each point adds one X, one Y and one Z equation, so the translation
                        ' diagonals grow by 1 per point.
                        LibrettoMisure.VarGlobal.Uda(4, 4) += 1
                        LibrettoMisure.VarGlobal.Uda(5, 5) += 1
                        LibrettoMisure.VarGlobal.Udl(0) += (Xs * XsW + Ys * YsW)
                        LibrettoMisure.VarGlobal.Udl(1) += Zs * YsW
                        LibrettoMisure.VarGlobal.Udl(2) += -Zs * XsW
                        LibrettoMisure.VarGlobal.Udl(3) += (Ys * XsW - Xs * YsW)
                        LibrettoMisure.VarGlobal.Udl(4) += XsW
                        LibrettoMisure.VarGlobal.Udl(5) += YsW
                        ' Terms of the Z equation of the same point, Z' = Z·scale − Y·Rx + X·Ry +
                        ' Tz, added to the same normal matrix and right-hand side.
                        LibrettoMisure.VarGlobal.Uda(0, 0) += Zs * Zs
                        LibrettoMisure.VarGlobal.Uda(0, 1) += Ys * Zs
                        LibrettoMisure.VarGlobal.Uda(0, 2) += -Xs * Zs
                        LibrettoMisure.VarGlobal.Uda(0, 6) += Zs
                        LibrettoMisure.VarGlobal.Uda(1, 1) += (Ys * Ys)
                        LibrettoMisure.VarGlobal.Uda(1, 6) += -Ys
                        LibrettoMisure.VarGlobal.Uda(2, 2) += (Xs * Xs)
                        LibrettoMisure.VarGlobal.Uda(2, 6) += Xs
                        LibrettoMisure.VarGlobal.Uda(6, 6) += 1
                        LibrettoMisure.VarGlobal.Udl(0) += Zs * ZsW
                        LibrettoMisure.VarGlobal.Udl(1) += -Ys * ZsW
                        LibrettoMisure.VarGlobal.Udl(2) += Xs * ZsW
                        LibrettoMisure.VarGlobal.Udl(6) += ZsW
                    Case 1 ' caso Molodensky
                        ' Keeps the WGS84 point, and the grid point turned into geographic
                        ' coordinates through the local system, with its height replaced by the
                        ' grid file height.
                        CalcoloMolodensky(h - 1).GeograficaG = PuntiCalcolo(h - 1).Geografiche
                        Call varRefSys.ConvertGridToGPSLLH(PuntiCalcolo(h - 1).Cartesiane, PuntoGeodOUT, True)
                        PuntoGeodOUT.Alt = PuntiCalcolo(h - 1).Cartesiane.z
                        CalcoloMolodensky(h - 1).GeograficaC = PuntoGeodOUT
                        Fi = PuntiCalcolo(h - 1).Geografiche.Lat * Math.PI / 180.0# : Lam = PuntiCalcolo(h - 1).Geografiche.Lon * Math.PI / 180.0#
                        Zi = PuntiCalcolo(h - 1).Geografiche.Alt : Fis = PuntoGeodOUT.Lat * Math.PI / 180.0#
                        Lams = PuntoGeodOUT.Lon * Math.PI / 180.0# : Zis = PuntoGeodOUT.Alt
                        ' Observed differences, local minus WGS84: latitude and longitude in
                        ' radians and height in metres. The three equations below must explain
                        ' these differences.
                        CayW = Fis - Fi : CaxW = Lams - Lam : CazW = Zis - Zi
                        ' F1 is the meridian radius of curvature a(1 − e²)/W³, where W = √(1 − e²
                        ' sin²φ), computed with the axis aApeBe and eWGS. F is then reused as the
                        ' prime-vertical radius a/W with the WGS84 axis. Raz_m and Raz_n add the
                        ' point height to each radius.
                        Fi0C = aApeBe * (1.0# - eWGS)
                        EllipseExcC = 1.0# - eWGS * (Math.Sin(Fi)) * (Math.Sin(Fi))
                        EllipseExcC = Math.Sqrt(EllipseExcC)
                        F = EllipseExcC * EllipseExcC * EllipseExcC
                        F1 = Fi0C / F
                        F = AsseMaggioreWGS / EllipseExcC
                        Raz_m = F1 + Zi
                        Raz_n = F + Zi
                        ' Coefficients of the latitude equation for the unknowns in the order
                        ' translations 0 to 2, rotations 3 to 5 and scale 6. Coefficient 5 is zero
                        ' because a rotation about Z does not change latitude.
                        Coeff(0) = (Math.Sin(Fi) * Math.Cos(Lam)) / Raz_m
                        Coeff(1) = (Math.Sin(Fi) * Math.Sin(Lam)) / Raz_m
                        Coeff(2) = -(Math.Cos(Fi)) / Raz_m
                        Coeff(3) = (Ellbc / F + Zi) / Raz_m * Math.Sin(Lam)
                        Coeff(4) = -(Ellbc / F + Zi) / Raz_m * Math.Cos(Lam)
                        Coeff(5) = 0 : Coeff(6) = eWGS * F / Raz_m * Math.Cos(Fi) * Math.Sin(Fi)
                        ' Fi0W is the latitude change predicted from the axis change dlta1 and the
                        ' shape change dlta2 alone. Subtracting it leaves only the part that the
                        ' seven parameters must explain.
                        Fi0W = eWGS * F / Raz_m * Math.Cos(Fi) * Math.Sin(Fi) * dlta1 / Ella
                        Fi0W += (F1 + (1.0# - eWGS) * F) / Raz_m * Math.Cos(Fi) * Math.Sin(Fi) * dlta2
                        YsW = CayW - Fi0W
                        For pc1 = 0 To 6
                            ' Converts the coefficients from radians to arcseconds so they match
                            ' YsW once it is converted below.
                            Coeff(pc1) *= RhoSec
                        Next
                        ' Multiplying both sides of the equation by RhoSec leaves its solution
                        ' unchanged but sets its weight against the height equation, which stays
                        ' in metres. For example, at 45° latitude a 1 m Z translation gives a
                        ' coefficient of about −0.7071/6.37e6 ≈ −1.11e-7 radians, or about −0.0229
                        ' after scaling.
                        YsW *= RhoSec
                        For pc1 = 0 To 6
                            LibrettoMisure.VarGlobal.Udl(pc1) += (Coeff(pc1) * YsW)
                            For pc2 = pc1 To 6
                                LibrettoMisure.VarGlobal.Uda(pc1, pc2) += (Coeff(pc1) * Coeff(pc2))
                                If pc2 <> pc1 Then
                                    LibrettoMisure.VarGlobal.Uda(pc2, pc1) = LibrettoMisure.VarGlobal.Uda(pc1, pc2)
                                End If
                            Next
                        Next
                        ' Longitude equation. Tz and scale do not enter it, a rotation about Z
                        ' enters with coefficient 1, and no ellipsoid-change term is removed, so
                        ' the observation is the raw longitude difference.
                        Coeff(0) = Math.Sin(Lam) / (Raz_n * Math.Cos(Fi)) : Coeff(1) = _
                            -(Math.Cos(Lam)) / (Raz_n * Math.Cos(Fi)) : Coeff(2) = 0
                        Coeff(3) = -(((1.0# - eWGS) * F + Zi) / Raz_n) * Math.Tan(Fi) * Math.Cos(Lam)
                        Coeff(4) = -(((1.0# - eWGS) * F + Zi) / Raz_n) * Math.Tan(Fi) * Math.Sin(Lam)
                        Coeff(5) = 1.0# : Coeff(6) = 0 : YsW = CaxW
                        For pc1 = 0 To 6
                            Coeff(pc1) *= RhoSec
                        Next
                        YsW *= RhoSec
                        For pc1 = 0 To 6
                            LibrettoMisure.VarGlobal.Udl(pc1) += (Coeff(pc1) * YsW)
                            For pc2 = pc1 To 6
                                LibrettoMisure.VarGlobal.Uda(pc1, pc2) += (Coeff(pc1) * Coeff(pc2))
                                If pc2 <> pc1 Then
                                    LibrettoMisure.VarGlobal.Uda(pc2, pc1) = LibrettoMisure.VarGlobal.Uda(pc1, pc2)
                                End If
                            Next
                        Next
                        ' Height equation, left in metres. Scale enters through −(a·W + h), since
                        ' Ellbc / F equals a·W.
                        Coeff(0) = -(Math.Cos(Fi)) * Math.Cos(Lam)
                        Coeff(1) = -(Math.Cos(Fi)) * (Math.Sin(Lam)) : Coeff(2) = -(Math.Sin(Fi))
                        Coeff(3) = eWGS * F * Math.Sin(Fi) * Math.Cos(Fi) * Math.Sin(Lam)
                        Coeff(4) = -eWGS * F * Math.Sin(Fi) * Math.Cos(Fi) * Math.Cos(Lam)
                        Coeff(5) = 0 : Coeff(6) = -(Ellbc / F + Zi)
                        ' Height change predicted from dlta1 and dlta2 alone, removed from the
                        ' observed difference in the same way as for latitude.
                        Fi0W = -Ella / F * dlta1 + (1.0# - eWGS) * F * Math.Sin(Fi) * Math.Sin(Fi) * dlta2
                        YsW = CazW - Fi0W
                        For pc1 = 0 To 6
                            LibrettoMisure.VarGlobal.Udl(pc1) += (Coeff(pc1) * YsW)
                            For pc2 = pc1 To 6
                                LibrettoMisure.VarGlobal.Uda(pc1, pc2) += (Coeff(pc1) * Coeff(pc2))
                                If pc2 <> pc1 Then
                                    LibrettoMisure.VarGlobal.Uda(pc2, pc1) = LibrettoMisure.VarGlobal.Uda(pc1, pc2)
                                End If
                            Next
                        Next
                End Select
            End If
        Next

        ' Helmert fills only the upper triangle, so this copies it to the lower one. Because k
        ' runs first, each lower cell takes the upper value before its mirror is visited.
        ' Molodensky mirrors as it accumulates, so it needs nothing here.
        Select Case Tipo
            Case 0
                For k = 1 To NumeroPiani
                    For r = 1 To NumeroPiani
                        LibrettoMisure.VarGlobal.Uda(r - 1, k - 1) = LibrettoMisure.VarGlobal.Uda(k - 1, r - 1)
                    Next
                Next
            Case 1
        End Select

        ' Solves the shared Uda and Udl arrays. Udl is read back as the solution vector, so
        ' nothing may touch the LibrettoMisure globals between this call and the read-back below.
        Call LibrettoMisure.VarGlobal.CalcoloMatrice(NumeroPiani)

        ' The unknown order differs by method. Helmert: scale, three rotations, three translations.
        ' Molodensky: three translations, three rotations, then scale. Molodensky values are
        ' negated, and its scale is stored as 1 - Udl(6), so both end in the form the residual loop
        ' expects.
        Select Case Tipo
            Case 0
                FacsT = LibrettoMisure.VarGlobal.Udl(0)
                Rx = LibrettoMisure.VarGlobal.Udl(1)
                Ry = LibrettoMisure.VarGlobal.Udl(2)
                Rz = LibrettoMisure.VarGlobal.Udl(3)
                Tx = LibrettoMisure.VarGlobal.Udl(4) / Scala
                Ty = LibrettoMisure.VarGlobal.Udl(5) / Scala
                Tz = LibrettoMisure.VarGlobal.Udl(6) / Scala
            Case 1
                FacsT = 1.0# - LibrettoMisure.VarGlobal.Udl(6)
                Rx = -LibrettoMisure.VarGlobal.Udl(3) : Ry = -LibrettoMisure.VarGlobal.Udl(4) : Rz = -LibrettoMisure.VarGlobal.Udl(5)
                Tx = -LibrettoMisure.VarGlobal.Udl(0) : Ty = -LibrettoMisure.VarGlobal.Udl(1) : Tz = -LibrettoMisure.VarGlobal.Udl(2)
        End Select

        ' Shows scale in ppm and rotations in arcseconds. For example, FacsT = 1.0000025 shows as
        ' 2.5000000, and Rx = 1e-6 radians shows as about 0.2062648.
        txt_FattoreScala.Text = AppSharedCS.NumFormat.MyOutFormat((FacsT - 1.0#) * 1000000.0#, "0.0000000", 0)
        txt_Rx.Text = AppSharedCS.NumFormat.MyOutFormat(Rx * 180.0# / Math.PI * 3600.0#, "0.0000000", 0)
        txt_Ry.Text = AppSharedCS.NumFormat.MyOutFormat(Ry * 180.0# / Math.PI * 3600.0#, "0.0000000", 0)
        txt_Rz.Text = AppSharedCS.NumFormat.MyOutFormat(Rz * 180.0# / Math.PI * 3600.0#, "0.0000000", 0)
        txt_Tx.Text = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(Tx, "0.0000", 0)
        txt_Ty.Text = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(Ty, "0.0000", 0)
        txt_Tz.Text = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(Tz, "0.0000", 0)


        ' Calcolo del Modulo di differenza
        AsseAAttivo = rp.gps_predef.DatumR.Active_AsseMaggiore
        AsseBAttivo = rp.gps_predef.DatumR.Active_AsseMinore
        EllipseExc = rp.gps_predef.DatumR.Ecc * rp.gps_predef.DatumR.Ecc

        ' For each ticked point, applies the fitted parameters to the WGS84 geocentric
        ' coordinates, converts the result to local geographic and then to grid coordinates, and
        ' shows file minus computed values in cells 8 to 10. For example, a file east of 1000.050
        ' against a computed 1000.020 shows 0.0300 in metres.
        For h = 1 To ContaLinee
            If CBool(DataGridViewPunti.Rows.Item(h - 1).Cells(0).Value) Then
                FiW = PuntiCalcolo(h - 1).Geografiche.Lat * Math.PI / 180.0# : LamW = PuntiCalcolo(h - 1).Geografiche.Lon * Math.PI / 180.0#
                ZiW = PuntiCalcolo(h - 1).Geografiche.Alt
                RefSystemDatum.Geodesia.Da_Geografiche_a_Geocentriche(FiW, LamW, ZiW, XsW, YsW, ZsW, AsseMaggioreWGS, eWGS)
                ' The same model serves both Tipo values. The sign and order changes made at the
                ' read-back of the Molodensky solution are what let it use these formulas.
                Xs = XsW * FacsT - ZsW * Ry + YsW * Rz + Tx
                Ys = YsW * FacsT + ZsW * Rx - XsW * Rz + Ty
                Zs = ZsW * FacsT - YsW * Rx + XsW * Ry + Tz

                ' GeografW.Alt receives the computed ellipsoidal height. PuntoGridOUT.z takes it as
                ' the grid height, so dQuota compares it with the file height.
                RefSystemDatum.Geodesia.Da_Geocentriche_a_Geografiche(Xs, Ys, Zs, Fi0W, Lam0W, GeografW.Alt, EllipseExc, AsseBAttivo, AsseAAttivo)
                PuntoGeodIN.Lat = Fi0W * 180 / Math.PI
                PuntoGeodIN.Lon = Lam0W * 180 / Math.PI
                ' Converts through the local projection, because the active system has not yet
                ' been restored at this point.
                Call varRefSys.ConvertGPSLLHToGrid(PuntoGeodIN, PuntoGridOUT, True)
                PuntoGridOUT.z = GeografW.Alt
                DataGridViewPunti.Rows.Item(h - 1).Cells(8).Value = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(PuntiCalcolo(h - 1).Cartesiane.x - PuntoGridOUT.x, "0.0000", 0)
                DataGridViewPunti.Rows.Item(h - 1).Cells(9).Value = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(PuntiCalcolo(h - 1).Cartesiane.y - PuntoGridOUT.y, "0.0000", 0)
                DataGridViewPunti.Rows.Item(h - 1).Cells(10).Value = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(PuntiCalcolo(h - 1).Cartesiane.z - PuntoGridOUT.z, "0.0000", 0)

            End If
        Next h

        ' Restores the saved system field by field and makes it active again. FacsT, the
        ' rotations, the translations and SistemaCalcolato keep the fitted results for
        ' btn_creaSistema.
        rp.gps_predef.Proiezione = Proiezione
        rp.gps_predef.Datum = Datum
        rp.gps_predef.ProiezioneCatastoItaliano = ProiezioneStringa
        rp.gps_predef.GrigliatoPaese = GrigliatoPaese
        rp.gps_predef.ProiezioneR.NomeTrasformazione = Nome_Trasformazione
        rp.gps_predef.ProiezioneR.NumeroProiezione = Num_proiezione
        rp.gps_predef.ProiezioneR.Meridiano = Meridiano
        rp.gps_predef.ProiezioneR.MeridianoLong = MeridianoLong
        rp.gps_predef.Proiezione = Proiezione
        rp.gps_predef.Datum = Datum
        rp.gps_predef.Ellissoide = Ellisso
        rp.gps_predef.DatumR.AsseA = ElliAxisA
        rp.gps_predef.DatumR.AsseB = ElliAxisB
        rp.gps_predef.DatumR.Ecc = Ecc
        rp.gps_predef.DatumR.Flat = Flatt
        rp.gps_predef.ProiezioneR.Lat0 = LatOrigine
        rp.gps_predef.ProiezioneR.Long0 = LongOrigine
        rp.gps_predef.ProiezioneR.Est0 = Est0
        rp.gps_predef.ProiezioneR.Nord0 = Nord0
        rp.gps_predef.DatumR.Tx = TraslX
        rp.gps_predef.DatumR.Ty = TraslY
        rp.gps_predef.DatumR.Tz = TraslZ
        rp.gps_predef.DatumR.Rx_arcsec = RotaX
        rp.gps_predef.DatumR.Ry_arcsec = RotaY
        rp.gps_predef.DatumR.Rz_arcsec = RotaZ
        rp.gps_predef.ProiezioneR.Psud = Lat_Parallelo_Sud
        rp.gps_predef.ProiezioneR.Pnord = Lat_Parallelo_Nord
        rp.gps_predef.ProiezioneR.Az = Az
        rp.gps_predef.ProiezioneR.RectG = Ang_lin_grid
        rp.gps_predef.ProiezioneR.FattoreScala = FattoreScala
        varRefSys.SetRefSysParams(rp)
        Call RefSystemDatum.Geodesia.SceltaProiezione(rp.gps_predef)
        btn_creaSistema.Enabled = True
    End Sub

    ''' <summary>
    ''' Counts the ticked rows and refuses fewer than three. Three points already give nine
    ''' equations, enough for the seven unknowns.
    ''' </summary>
    Function AnalisiPunti() As Boolean

        Dim ContaPuntiSelezionati As Integer

        ContaPuntiSelezionati = 0
        For h = 1 To ContaLinee
            If CBool(DataGridViewPunti.Rows.Item(h - 1).Cells(0).Value) = True Then
                ContaPuntiSelezionati += 1
            End If
        Next
        If ContaPuntiSelezionati < 3 Then
            MessageBox.Show(AppShared.MsgLoader.GetMsg(80008), AppShared.MsgLoader.GetMsg(458), _
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Loads the localised text of every control by message number. Labels for lengths append the
    ''' distance unit symbol, so they match the values that ValueFromMeterToLocalUnit writes.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        lbl_RectGrid.Text = AppShared.MsgLoader.GetMsg(10362)
        lbl_Proiezione.Text = AppShared.MsgLoader.GetMsg(10380)
        LabelTrasformazione.Text = AppShared.MsgLoader.GetMsg(10369)
        lbl_LatPsud.Text = AppShared.MsgLoader.GetMsg(10368)
        lbl_LatPnord.Text = AppShared.MsgLoader.GetMsg(10379)
        lbl_Meridiano.Text = AppShared.MsgLoader.GetMsg(10361)
        lbl_Tx.Text = AppShared.MsgLoader.GetMsg(10360) + " (" + AppShared.ModUniMeasure.UnitDistSymb + ")"
        lbl_Ty.Text = AppShared.MsgLoader.GetMsg(10359) + " (" + AppShared.ModUniMeasure.UnitDistSymb + ")"
        lbl_Tz.Text = AppShared.MsgLoader.GetMsg(10364) + " (" + AppShared.ModUniMeasure.UnitDistSymb + ")"
        lbl_Rx.Text = AppShared.MsgLoader.GetMsg(10371)
        lbl_Rz.Text = AppShared.MsgLoader.GetMsg(10373)
        lbl_Ry.Text = AppShared.MsgLoader.GetMsg(10370)
        AppShared.GUIUtils.SetLabelTextAndAutoSizeIt(lbl_istruz_noti, AppShared.MsgLoader.GetMsg(10426))
        AppShared.GUIUtils.SetLabelTextAndAutoSizeIt(lbl_istruz, AppShared.MsgLoader.GetMsg(10427))
        ColonnaStazione.HeaderText = AppShared.MsgLoader.GetMsg(10428)
        ColonnaHstazione.HeaderText = AppShared.MsgLoader.GetMsg(10429)
        Column6.HeaderText = AppShared.MsgLoader.GetMsg(10430)
        Column1.HeaderText = AppShared.MsgLoader.GetMsg(10431) + " (" + AppShared.ModUniMeasure.UnitDistSymb + ")"
        Column2.HeaderText = AppShared.MsgLoader.GetMsg(10432) + " (" + AppShared.ModUniMeasure.UnitDistSymb + ")"
        Column3.HeaderText = AppShared.MsgLoader.GetMsg(10433) + " (" + AppShared.ModUniMeasure.UnitDistSymb + ")"
        Quota.HeaderText = AppShared.MsgLoader.GetMsg(10434) + " (" + AppShared.ModUniMeasure.UnitDistSymb + ")"
        Column4.HeaderText = AppShared.MsgLoader.GetMsg(10435) + " (" + AppShared.ModUniMeasure.UnitDistSymb + ")"
        Column5.HeaderText = AppShared.MsgLoader.GetMsg(10436) + " (" + AppShared.ModUniMeasure.UnitDistSymb + ")"
        dQuota.HeaderText = AppShared.MsgLoader.GetMsg(10437) + " (" + AppShared.ModUniMeasure.UnitDistSymb + ")"
        grb_origineGeografiche.Text = AppShared.MsgLoader.GetMsg(10438)
        btn_confermaPuntiRoto.Text = AppShared.MsgLoader.GetMsg(10439)
        grb_origineNoti.Text = AppShared.MsgLoader.GetMsg(10440)
        btn_confermaPuntiNoti.Text = AppShared.MsgLoader.GetMsg(10442)
        ToolTip1.SetToolTip(pcb_inversioneEstNord, AppShared.MsgLoader.GetMsg(10443))
        ToolTip1.SetToolTip(pcb_inversioneLatLon, AppShared.MsgLoader.GetMsg(80010))
        btn_impostaFalseOrigine.Text = AppShared.MsgLoader.GetMsg(10444)
        btn_Helmert.Text = AppShared.MsgLoader.GetMsg(10445)
        btn_Molodensky.Text = AppShared.MsgLoader.GetMsg(10446)
        btn_creaSistema.Text = AppShared.MsgLoader.GetMsg(10447)
        btnAnnulla.Text = AppShared.MsgLoader.GetMsg(10351)
        btn_predef.Text = AppShared.MsgLoader.GetMsg(75078)
        Text = AppShared.MsgLoader.GetMsg(10448)
        lbl_ellissoide.Text = AppShared.MsgLoader.GetMsg(10357)
        lbl_FattoreScala.Text = AppShared.MsgLoader.GetMsg(10365)
        lbl_FalsoNord.Text = AppShared.MsgLoader.GetMsg(10372) + " (" + AppShared.ModUniMeasure.UnitDistSymb + ")"
        lbl_moduloDeformazione.Text = AppShared.MsgLoader.GetMsg(10374)
        lbl_LatOrigine.Text = AppShared.MsgLoader.GetMsg(10375)
        lbl_FalsoEst.Text = AppShared.MsgLoader.GetMsg(10376) + " (" + AppShared.ModUniMeasure.UnitDistSymb + ")"
        lbl_LonOrigine.Text = AppShared.MsgLoader.GetMsg(10378)
        rdb_GGA.Text = AppShared.MsgLoader.GetMsg(75005)
        rdb_Sessagesimali.Text = AppShared.MsgLoader.GetMsg(75006)
        rdb_Verto.Text = AppShared.MsgLoader.GetMsg(75007)
        rdb_Sessadec.Text = AppShared.MsgLoader.GetMsg(75008)
        lbl_Azimuth.Text = AppShared.MsgLoader.GetMsg(10366)
        op_sep7.Text = AppShared.MsgLoader.GetMsg(10520)
        op_sep6.Text = AppShared.MsgLoader.GetMsg(10521)
        op_sep5.Text = AppShared.MsgLoader.GetMsg(10522)
        op_sep4.Text = AppShared.MsgLoader.GetMsg(10523)
        op_sep2.Text = AppShared.MsgLoader.GetMsg(10525)
        op_sep1.Text = AppShared.MsgLoader.GetMsg(10526)
        lbl_separatore.Text = AppShared.MsgLoader.GetMsg(10568)
        op_sep3.Text = AppShared.MsgLoader.GetMsg(10524)
        op_sep9.Text = AppShared.MsgLoader.GetMsg(10569)
    End Sub

    Private Sub btn_Molodensky_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Molodensky.Click
        Call Calcolo7Parametri(1)
    End Sub

    ''' <summary>
    ''' Opens the add-system form prefilled with the fitted parameters. Projection, ellipsoid,
    ''' meridian, meridian longitude, scale factor and axis come from SistemaCalcolato, the local
    ''' system used by the fit. Standard parallels, azimuth, grid angle and names come from the
    ''' active system, which has already been restored.
    ''' </summary>
    Private Sub btn_creaSistema_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_creaSistema.Click
        Dim Frm_AggSist As New Frm_AggiungeSistema

        Frm_AggSist.DadoveViene = "calcolo7parametri"
        Dim varRefSys As CubeRefSys = CubeOfficeAppCore.var_global.getActiveDocument().GetRefSys()
        Dim rp As CubeRefSys.RefSysParams = varRefSys.GetRefSysParams(True)
        Frm_AggSist.txt_info.Text = rp.gps_predef.NomePaese + " - " + rp.gps_predef.Proiezione + " - " + rp.gps_predef.Datum

        ' Caricamento delle combobox ellissoide, trasformazione e meridiano
        RefSysDatumDB.ProjectionList_LoadComboBox(Frm_AggSist.ComboBoxTrasformazione)
        RefSysDatumDB.EllipsoidList_LoadComboBox(Frm_AggSist.ComboBoxEllissoidi, True)
        RefSysDatumDB.MeridianList_LoadComboBox(Frm_AggSist.list_Meridiano)
        Frm_AggSist.ComboBoxTrasformazione.Text = SistemaCalcolato.ProiezioneR.NomeTrasformazione
        Frm_AggSist.ComboBoxEllissoidi.Text = SistemaCalcolato.Ellissoide
        Frm_AggSist.list_Meridiano.Text = SistemaCalcolato.ProiezioneR.Meridiano
        ' Replace(",", ".") makes every number use a decimal point whatever the culture.
        Frm_AggSist.txt_ModuloDeformazione.Text = SistemaCalcolato.ProiezioneR.FattoreScala.ToString.Replace(",", ".")
        Frm_AggSist.txt_FalsoEst.Text = txt_FalsoEst.Text.Replace(",", ".")
        Frm_AggSist.txt_FalsoNord.Text = txt_FalsoNord.Text.Replace(",", ".")

        ' Either the origin computed by btn_impostaFalseOrigine or the active system's Lat0 and
        ' Long0, which Calcolo7Parametri copied into these fields.
        Frm_AggSist.txt_LatOrigine.Text = LatitudineUtente.ToString.Replace(",", ".")
        Frm_AggSist.txt_lonOrigine.Text = LongitudineUtente.ToString.Replace(",", ".")
        Frm_AggSist.txt_LatPnord.Text = rp.gps_predef.ProiezioneR.Pnord.ToString.Replace(",", ".")
        Frm_AggSist.txt_LatPsud.Text = rp.gps_predef.ProiezioneR.Psud.ToString.Replace(",", ".")
        Frm_AggSist.txt_Azimuth.Text = rp.gps_predef.ProiezioneR.Az.ToString.Replace(",", ".")
        Frm_AggSist.txt_rectGrid.Text = rp.gps_predef.ProiezioneR.RectG.ToString.Replace(",", ".")
        Frm_AggSist.txt_longMeridiano.Text = SistemaCalcolato.ProiezioneR.MeridianoLong.ToString.Replace(",", ".")
        ' Shown in ppm. For example, FacsT = 0.999998 gives -2.
        Frm_AggSist.txt_FattoreScala.Text = ((FacsT - 1.0#) * 1000000.0#).ToString.Replace(",", ".")
        Frm_AggSist.txt_Tx.Text = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(Tx, "0.0000", 0)
        Frm_AggSist.txt_Ty.Text = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(Ty, "0.0000", 0)
        Frm_AggSist.txt_Tz.Text = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(Tz, "0.0000", 0)
        Frm_AggSist.txt_Rx.Text = (Rx * 180.0# / Math.PI * 3600.0#).ToString.Replace(",", ".")
        Frm_AggSist.txt_Ry.Text = (Ry * 180.0# / Math.PI * 3600.0#).ToString.Replace(",", ".")
        Frm_AggSist.txt_Rz.Text = (Rz * 180.0# / Math.PI * 3600.0#).ToString.Replace(",", ".")
        Frm_AggSist.txt_AsseMaggiore.Text = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(SistemaCalcolato.DatumR.Active_AsseMaggiore, "0.0000", 0)
        Frm_AggSist.Txt_Schiacciamento.Text = SistemaCalcolato.DatumR.Flat.ToString.Replace(",", ".")
        Frm_AggSist.txt_NuovoPaese.Text = rp.gps_predef.NomePaese
        Frm_AggSist.txt_nuovaProiezione.Text = rp.gps_predef.Proiezione
        Frm_AggSist.txt_nuovoDatum.Text = rp.gps_predef.Datum
        ' The add-system form is modal. Once it closes, this form closes and disposes, and the
        ' loaded points and fitted values are discarded.
        Me.Hide()
        Frm_AggSist.ShowDialog()
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub btnSelFileCartesiane_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelFileCartesiane.Click
        Call LeggeFilePunti(1)
    End Sub
    Private Sub btnSelFileGeografiche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelFileGeografiche.Click
        Call LeggeFilePunti(0)
    End Sub

    ''' <summary>
    ''' Lets the user pick a file and its options, stores the path in a text box, and stores the
    ''' separator for the geographic file (cosa 0) or the grid file (cosa 1). The file is read only
    ''' when the matching confirm button is clicked. Returns False if the dialog is cancelled.
    ''' </summary>
    Function LeggeFilePunti(ByVal cosa As Short) As Boolean
        Dim frmFileIN As New ArchPunti.frmImpFileTesto

        frmFileIN.InputCosa = "filepuntiroto"
        frmFileIN.CartellaLavoroAttuale = var_global.CartellaLavoroAttuale

        If frmFileIN.ShowDialog() <> DialogResult.OK Then
            frmFileIN.Close()
            frmFileIN.Dispose()
            Return False
        End If

        Dim fileDaConvertire As String = frmFileIN.FileTesto
        Separatore = frmFileIN.Separatore
        intestazione = frmFileIN.Intestazione
        Dim filePunti As String = frmFileIN.FileTesto

        frmFileIN.Close()
        frmFileIN.Dispose()
        ' Only the separator is kept per file. The header flag was written to the single
        ' intestazione field above.
        Select Case cosa
            Case 0
                txt_filedaRototraslare.Text = filePunti
                SeparatoreG = Separatore
            Case 1
                txt_filenoti.Text = filePunti
                SeparatoreC = Separatore

        End Select
        Return True
    End Function

    ''' <summary>
    ''' Parses one latitude (Tipo 0) or longitude (Tipo 1) field into decimal degrees in Valore, and
    ''' rewrites Elemento in d°m's"H display form. Three input shapes are accepted: space-separated
    ''' parts, the degree, minute and second symbols, or a plain decimal number.
    ''' </summary>
    Sub AnalisiLatLong(ByVal Tipo As Short, ByRef Elemento As String, ByRef Valore As Double)
        Dim Gradi, Primi As Integer
        Dim Secondi As Double
        Dim Orario As String = ""
        Dim Lunghe As Integer

        ' Splitting on a space overwrites the shared StrEstr fields, which CaricaFile relies on,
        ' so the caller has to split its line again afterwards.
        Lunghe = AppShared.StringUtils.estrai(" ", Elemento)

        'se il carattere di separazione è lo spazio
        If Lunghe >= 2 Then
            Gradi = Val(AppShared.StringUtils.StrEstr(0))                 ' gradi
            Primi = Val(AppShared.StringUtils.StrEstr(1))                 ' primi
            Secondi = Val(AppShared.StringUtils.StrEstr(2).Replace(",", "."))                 ' secondi
            Orario = AppShared.StringUtils.StrEstr(3)              ' orario
            Elemento = Gradi.ToString & "°" & Primi.ToString & "'" & _
                Secondi.ToString & """" & Orario
            ' For example, "45 12 30.5 N" gives 45 + (12 + 30.5/60)/60 = 45.208472. Abs keeps a
            ' leading minus from being applied twice, so "-45 12 30.5" gives -45.208472.
            Valore = Math.Abs(Gradi) + (Primi + Secondi / 60) / 60
            If Orario = "S" Or Orario = "W" Or AppShared.StringUtils.StrEstr(0).StartsWith("-") Then Valore *= -1.0#
            Exit Sub
        End If

        'se viene usato il simbolo
        If Lunghe <= 1 Then
            Dim Pos1 As Short = InStr(Elemento, "°")
            Dim Pos2 As Short = InStr(Elemento, "'")
            Dim Pos3 As Short = InStr(Elemento, """")

            'se presente simbolo, analizza gradi primi e secondi e calcola il valore sessadecimale, altrimenti legge come valore sessadecimale
            If Pos1 > 0 And Pos2 > Pos1 And Pos3 > Pos2 Then
                Dim StrTemp As String = Elemento
                Gradi = Val(Mid(StrTemp, 1, Pos1 - 1))
                StrTemp = Mid(StrTemp, Pos1 + 1)
                Pos2 = Pos2 - Pos1
                Pos3 = Pos3 - Pos1
                Primi = Val(Mid(StrTemp, 1, Pos2 - 1))
                StrTemp = Mid(StrTemp, Pos2 + 1)
                Pos3 = Pos3 - Pos2
                Secondi = Val(Mid(StrTemp, 1, Pos3 - 1))
                Valore = Math.Abs(Gradi) + (Primi + Secondi / 60) / 60
                If Elemento.StartsWith("-") Or Elemento.EndsWith("S") Or Elemento.EndsWith("W") Then Valore *= -1.0#
            Else
                ' Val reads the leading number, so a value such as 45.2085 is taken as decimal
                ' degrees and only the display text is built from it.
                Valore = Val(Elemento)
                Dim GradiS As String = "", PrimiS As String = "", SecondiS As String = ""
                Select Case Tipo
                    Case 0
                        Call RefSystemDatum.Geodesia.EstraeStringheLatitudine(Valore, Orario, GradiS, PrimiS, SecondiS, 4)
                    Case 1
                        Call RefSystemDatum.Geodesia.EstraeStringheLongitudine(Valore, Orario, GradiS, PrimiS, SecondiS, 4)
                End Select
                Elemento = GradiS.ToString & "°" & PrimiS.ToString & "'" & SecondiS.ToString & """" & Orario
            End If
        End If

    End Sub

    ''' <summary>
    ''' Parses the current line in ddd.mmss form from the StrEstr fields already split by
    ''' CaricaFile: field 1 is latitude, field 2 longitude and field 3 height. For example, 45.1230
    ''' gives 45 degrees, 12 minutes and 30 seconds, which is 45.208333. Fix keeps the sign on every
    ''' part, so -45.1230 gives -45.208333.
    ''' </summary>
    Sub VertoLatLon(ByRef Latitudine As Double, ByRef Longitudine As Double, ByRef Altitudine As Double, ByRef Lati As String, ByRef Longi As String)
        Dim Gradi, Primi As Short
        Dim Secondi As Double
        Dim Orario As String = "", Gradi1 As String = "", Primi1 As String = "", Secondi1 As String = ""

        ' ESTRAZIONI DI LATITUDINE
        Dim Valore As Double = Val(AppShared.StringUtils.StrEstr(1).Replace(",", "."))
        Gradi = Fix(Valore)
        Valore -= Fix(Valore)
        Primi = Fix(Valore * 100.0#)
        Secondi = (Valore * 100.0# - Fix(Valore * 100.0#)) * 100.0#
        Latitudine = Gradi + (Primi + Secondi / 60) / 60
        Call RefSystemDatum.Geodesia.EstraeStringheLatitudine(Latitudine, Orario, Gradi1, Primi1, Secondi1, 4)
        Lati = Gradi1.ToString & "°" & Primi1.ToString & "'" & Secondi1.ToString & """" & Orario

        ' ESTRAZIONI DI LONGITUDINE
        Valore = Val(AppShared.StringUtils.StrEstr(2).Replace(",", "."))
        Gradi = Fix(Valore)
        Valore -= Fix(Valore)
        Primi = Fix(Valore * 100.0#)
        Secondi = (Valore * 100.0# - Fix(Valore * 100.0#)) * 100.0#
        Longitudine = Gradi + (Primi + Secondi / 60) / 60
        Call RefSystemDatum.Geodesia.EstraeStringheLongitudine(Longitudine, Orario, Gradi1, Primi1, Secondi1, 4)
        Longi = Gradi1.ToString & "°" & Primi1.ToString & "'" & _
                Secondi1.ToString & """" & Orario
        Altitudine = Val(AppShared.StringUtils.StrEstr(3).Replace(",", "."))
    End Sub

    ''' <summary>
    ''' Reads a GGA sentence of the NMEA 0183 standard from the StrEstr fields: latitude in field 2
    ''' as ddmm.mmmm with the hemisphere in field 3, longitude in field 4 as dddmm.mmmm with E or W
    ''' in field 5, and altitude in field 9. If field 0 is not a GGA sentence, every ByRef argument
    ''' is left as passed.
    ''' </summary>
    Sub GGALatLon(ByRef Latitudine As Double, ByRef Longitudine As Double, ByRef Altitudine As Double, ByRef Lati As String, ByRef Longi As String)

        Dim Gradi, Primi As Short
        Dim Secondi As Double
        Dim Orario As String = "", Gradi1 As String = "", Primi1 As String = "", Secondi1 As String = ""
        Dim StrTemp As String

        If (Mid(AppShared.StringUtils.StrEstr(0), 1, 1) = "$") And AppShared.StringUtils.StrEstr(0).EndsWith("GGA") Then
            ' ESTRAZIONI DI LATITUDINE
            StrTemp = AppShared.StringUtils.StrEstr(2).Replace(",", ".")
            ' Mid from position 5 takes the fractional minutes, which become seconds when
            ' multiplied by 60. For example, 4512.5083 gives 45°12' and 0.5083 × 60 = 30.498
            ' seconds, which is 45.208472.
            Secondi = Val(Mid(StrTemp, 5)) * 60.0#            ' secondi LAT
            Gradi = Val(Mid(StrTemp, 1, 2))
            Primi = Val(Mid(StrTemp, 3, 2))
            Latitudine = Gradi + (Primi + Secondi / 60) / 60
            If AppShared.StringUtils.StrEstr(3) = "S" Then Latitudine *= -1.0#
            Call RefSystemDatum.Geodesia.EstraeStringheLatitudine(Latitudine, Orario, Gradi1, Primi1, Secondi1, 4)
            Lati = Gradi1.ToString & "°" & Primi1.ToString & "'" & _
                Secondi1.ToString & """" & Orario

            ' ESTRAZIONI DI LONGITUDINE
            StrTemp = AppShared.StringUtils.StrEstr(4).Replace(",", ".")
            Secondi = Val(Mid(StrTemp, 6)) * 60.0#            ' secondi LONG.
            Gradi = Val(Mid(StrTemp, 1, 3))
            Primi = Val(Mid(StrTemp, 4, 2))
            Longitudine = Gradi + (Primi + Secondi / 60) / 60
            If AppShared.StringUtils.StrEstr(5) = "W" Then Longitudine *= -1.0#
            Call RefSystemDatum.Geodesia.EstraeStringheLongitudine(Longitudine, Orario, Gradi1, Primi1, Secondi1, 4)
            Longi = Gradi1.ToString & "°" & Primi1.ToString & "'" & _
                Secondi1.ToString & """" & Orario
            Altitudine = Val(AppShared.StringUtils.StrEstr(9).Replace(",", "."))
        End If
    End Sub

    ''' <summary>
    ''' Loads one text file into the form. Tipo 0 replaces all points from a geographic file, adding
    ''' one unticked row per line. Tipo 1 finds each grid line's point by name, stores the grid
    ''' coordinates and ticks that row. Any exception while reading shows a message and returns
    ''' False, keeping the points read up to that line.
    ''' </summary>
    Function CaricaFile(ByVal FileTesto As String, ByVal Tipo As Short) As Boolean
        Dim y, x, z As Double
        Dim Lunghe As Integer
        Dim Lati, Longi As String
        Dim Nome As String = ""
        Dim provv As Integer = 0
        Dim Trovato As Boolean

        ' Picks the separator saved for this file type by LeggeFilePunti.
        Separatore = SeparatoreC
        If Tipo = 0 Then
            DataGridViewPunti.Rows.Clear()
            ContaLinee = 0
            Separatore = SeparatoreG
        End If
        Dim srIN As IO.StreamReader = New IO.StreamReader(FileTesto, System.Text.Encoding.Default)
        Lunghe = 0
        Dim stringalettura As String
        Lati = "" : Longi = ""
        Cursor = Cursors.WaitCursor
        Try
            If intestazione = True Then
                stringalettura = srIN.ReadLine()
            End If

            While (srIN.EndOfStream <> True)
                stringalettura = srIN.ReadLine()
                ' analisi della riga solo se il carattere separatore è presente 
                Lunghe = AppShared.StringUtils.estrai(Separatore, stringalettura)
                ' Lines with fewer than four fields are skipped without a message.
                If Lunghe >= 4 Then
                    ' memorizzazione identificativo e lat-long
                    Nome = AppShared.StringUtils.StrEstr(0).Trim
                    Select Case Tipo
                        Case 0  ' punto in Geografica
                            ContaLinee += 1
                            ' Height from field 3. rdb_Verto and rdb_GGA overwrite it with their
                            ' own height field.
                            z = Val(AppShared.StringUtils.StrEstr(3).Trim.Replace(",", "."))
                            If (rdb_Sessadec.Checked = True) Or (rdb_Sessagesimali.Checked = True) Then
                                Lati = AppShared.StringUtils.StrEstr(1).Trim.Replace(",", ".")
                                Call AnalisiLatLong(0, Lati, y)
                                ' AnalisiLatLong has just split its own string on a space, so the
                                ' line is split again before field 2 is read.
                                Lunghe = AppShared.StringUtils.estrai(Separatore, stringalettura)
                                Longi = AppShared.StringUtils.StrEstr(2).Trim.Replace(",", ".")
                                Call AnalisiLatLong(1, Longi, x)
                            End If
                            If rdb_Verto.Checked = True Then
                                ' VertoLatLon and GGALatLon read the current line's fields
                                ' directly from StrEstr, as split by the estrai call above.
                                VertoLatLon(y, x, z, Lati, Longi)
                            End If
                            If rdb_GGA.Checked = True Then
                                GGALatLon(y, x, z, Lati, Longi)
                            End If
                            ' Grows the array by one for each accepted line, keeping it the same
                            ' length as the grid row count.
                            ReDim Preserve PuntiCalcolo(ContaLinee - 1)
                            PuntiCalcolo(ContaLinee - 1).Nome = Nome
                            PuntiCalcolo(ContaLinee - 1).Geografiche.Lat = y
                            PuntiCalcolo(ContaLinee - 1).Geografiche.Lon = x
                            PuntiCalcolo(ContaLinee - 1).Geografiche.Alt = z
                            DataGridViewPunti.Rows.Add()
                            ' A new geographic point starts unticked and is ticked only when a
                            ' grid file supplies its coordinates.
                            DataGridViewPunti.Rows.Item(ContaLinee - 1).Cells(0).Value = False
                            DataGridViewPunti.Rows.Item(ContaLinee - 1).Cells(1).Value = Nome
                            DataGridViewPunti.Rows.Item(ContaLinee - 1).Cells(2).Value = Lati
                            DataGridViewPunti.Rows.Item(ContaLinee - 1).Cells(3).Value = Longi
                            DataGridViewPunti.Rows.Item(ContaLinee - 1).Cells(4).Value = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(z, "0.0000", 0)

                        Case 1  ' punto nel sistema metrico proiettivo, nord est quota
                            'controlla che il nome coincida con un punto già caricato
                            Trovato = False
                            ' The first point with the same name gets the grid coordinates, and a
                            ' later duplicate name in the geographic file is never matched. Grid
                            ' names with no geographic point are ignored. This load needs
                            ' ContaLinee > 0 (checked in btn_confermaPuntiNoti_Click).
                            For k = 1 To ContaLinee
                                If Nome = PuntiCalcolo(k - 1).Nome Then
                                    provv = k
                                    Trovato = True
                                    Exit For
                                End If
                            Next
                            If Trovato = True Then
                                PuntiCalcolo(provv - 1).Cartesiane.x = Val(AppShared.StringUtils.StrEstr(1).Replace(",", "."))
                                PuntiCalcolo(provv - 1).Cartesiane.y = Val(AppShared.StringUtils.StrEstr(2).Replace(",", "."))
                                PuntiCalcolo(provv - 1).Cartesiane.z = Val(AppShared.StringUtils.StrEstr(3).Replace(",", "."))
                                DataGridViewPunti.Rows.Item(provv - 1).Cells(0).Value = True
                                DataGridViewPunti.Rows.Item(provv - 1).Cells(5).Value = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(PuntiCalcolo(provv - 1).Cartesiane.x, "0.0000", 0)
                                DataGridViewPunti.Rows.Item(provv - 1).Cells(6).Value = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(PuntiCalcolo(provv - 1).Cartesiane.y, "0.0000", 0)
                                DataGridViewPunti.Rows.Item(provv - 1).Cells(7).Value = AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(PuntiCalcolo(provv - 1).Cartesiane.z, "0.0000", 0)
                            End If
                    End Select
                End If
            End While
        Catch
            Cursor = Cursors.Default
            MessageBox.Show(AppShared.MsgLoader.GetMsg(63159), AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
        Cursor = Cursors.Default
        srIN.Close()
        srIN.Dispose()
        Return True
    End Function

    ''' <summary>
    ''' A blank path is ignored. Loading replaces every point and clears all previously matched grid
    ''' data.
    ''' </summary>
    Private Sub btn_confermaPuntiRoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_confermaPuntiRoto.Click
        Dim FileInIN As String
        FileInIN = txt_filedaRototraslare.Text.Trim
        If FileInIN <> "" Then
            Call CaricaFile(FileInIN, 0)
        End If
    End Sub

    ''' <summary>
    ''' Grid points can only attach to geographic points that are already loaded, so the geographic
    ''' file has to come first.
    ''' </summary>
    Private Sub btn_confermaPuntiNoti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_confermaPuntiNoti.Click
        Dim FileInIN As String
        If ContaLinee = 0 Then
            MessageBox.Show(AppShared.MsgLoader.GetMsg(80009), AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        FileInIN = txt_filenoti.Text.Trim
        If FileInIN <> "" Then
            Call CaricaFile(FileInIN, 1)
        End If
    End Sub

    Private Sub btnMemoCartesiane_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMemoCartesiane.Click
        Call PnlOFFOn(False)
        pnl_Separatore.Visible = True
        pnl_Separatore.BringToFront()
    End Sub

    ''' <summary>
    ''' Exports the loaded points with the separator the export dialog returns. Tipo 0 writes name,
    ''' latitude, longitude and height for every point, and Tipo 1 writes name, east, north and
    ''' height for rows that have grid data. Decimal commas are turned into points. An exception
    ''' inside the loop stops writing, but the file is still closed and the success message is still
    ''' shown.
    ''' </summary>
    Sub ScriveFile(ByVal Tipo As Short)
        If ContaLinee = 0 Then Exit Sub

        Dim AppoggioNome As String
        Dim frm_EsportaF As New frm_esportaASCII

        frm_EsportaF.FileTesto = ""
        If frm_EsportaF.ShowDialog <> DialogResult.OK Then
            frm_EsportaF.Close()
            frm_EsportaF.Dispose()
            Exit Sub
        End If

        Separatore = frm_EsportaF.Separatore
        Dim percorso As String = frm_EsportaF.FileTesto
        AppoggioNome = frm_EsportaF.FileTesto
        frm_EsportaF.Close()
        frm_EsportaF.Dispose()
        If frm_EsportaF.FileTesto.Trim = "" Then Exit Sub

        '  creazione dell'oggetto stream writer per il file di testo 
        Dim srout As IO.StreamWriter
        Try
            srout = New System.IO.StreamWriter(percorso, False, System.Text.Encoding.Default)
        Catch ex As Exception
            MessageBox.Show(AppShared.MsgLoader.GetMsg(1578) + vbCrLf + ex.Message, AppShared.MsgLoader.GetMsg(458), _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        ' stream writer sul file di testo 
        Cursor = Cursors.WaitCursor
        Try

            For k = 1 To ContaLinee
                Select Case Tipo
                    Case 0
                        srout.WriteLine(PuntiCalcolo(k - 1).Nome & Separatore & _
                                PuntiCalcolo(k - 1).Geografiche.Lat.ToString.Replace(",", ".") & Separatore & _
                                PuntiCalcolo(k - 1).Geografiche.Lon.ToString.Replace(",", ".") & Separatore & _
                                PuntiCalcolo(k - 1).Geografiche.Alt.ToString.Replace(",", "."))
                    Case 1
                        ' Cell 5 holds the formatted east value, which is set only when a grid
                        ' point has been matched to this row.
                        If DataGridViewPunti.Rows.Item(k - 1).Cells(5).Value <> "" Then
                            srout.WriteLine(PuntiCalcolo(k - 1).Nome & Separatore & _
                                      PuntiCalcolo(k - 1).Cartesiane.x.ToString.Replace(",", ".") & Separatore & _
                                      PuntiCalcolo(k - 1).Cartesiane.y.ToString.Replace(",", ".") & Separatore & _
                                      PuntiCalcolo(k - 1).Cartesiane.z.ToString.Replace(",", "."))
                        End If
                End Select
            Next k
        Catch ex As Exception
        End Try

        ' scarica il buffer dello stream writer 
        Cursor = Cursors.Default
        srout.Close()
        srout.Dispose()
        MessageBox.Show(String.Format(AppShared.MsgLoader.GetMsg(1397), percorso), AppShared.MsgLoader.GetMsg(2459), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' Swaps east and north, both in PuntiCalcolo and in cells 5 and 6, for every row that has grid
    ''' data. This covers grid files written in the other axis order. Heights are left unchanged.
    ''' </summary>
    Private Sub pcb_inversione_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pcb_inversioneEstNord.Click
        Dim x, y As Double
        Dim xA, yA As String

        Cursor = Cursors.WaitCursor
        For k = 1 To ContaLinee
            If DataGridViewPunti.Rows.Item(k - 1).Cells(5).Value <> "" Then
                x = PuntiCalcolo(k - 1).Cartesiane.x : y = PuntiCalcolo(k - 1).Cartesiane.y
                xA = DataGridViewPunti.Rows.Item(k - 1).Cells(5).Value
                yA = DataGridViewPunti.Rows.Item(k - 1).Cells(6).Value
                PuntiCalcolo(k - 1).Cartesiane.x = y : PuntiCalcolo(k - 1).Cartesiane.y = x

                DataGridViewPunti.Rows.Item(k - 1).Cells(5).Value = yA
                DataGridViewPunti.Rows.Item(k - 1).Cells(6).Value = xA
            End If
        Next
        Cursor = Cursors.Default
    End Sub
    Private Sub btn_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_file.Click
        Call PnlOFFOn(True)
        pnl_Separatore.Visible = False
    End Sub
    Private Sub btn_annullafile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_annullafile.Click
        Call PnlOFFOn(True)
        pnl_Separatore.Visible = False
    End Sub

    ''' <summary>
    ''' Swaps latitude and longitude, both in PuntiCalcolo and in cells 2 and 3, for every row that
    ''' has a latitude text. The display strings are swapped as they are, hemisphere letters
    ''' included.
    ''' </summary>
    Private Sub pcb_inversioneLatLon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pcb_inversioneLatLon.Click
        Dim Lat, Lon As Double
        Dim Lati, Longi As String

        Cursor = Cursors.WaitCursor
        For k = 1 To ContaLinee
            If DataGridViewPunti.Rows.Item(k - 1).Cells(2).Value <> "" Then
                Lat = PuntiCalcolo(k - 1).Geografiche.Lat : Lon = PuntiCalcolo(k - 1).Geografiche.Lon
                Lati = DataGridViewPunti.Rows.Item(k - 1).Cells(2).Value
                Longi = DataGridViewPunti.Rows.Item(k - 1).Cells(3).Value
                PuntiCalcolo(k - 1).Geografiche.Lat = Lon : PuntiCalcolo(k - 1).Geografiche.Lon = Lat

                DataGridViewPunti.Rows.Item(k - 1).Cells(2).Value = Longi
                DataGridViewPunti.Rows.Item(k - 1).Cells(3).Value = Lati
            End If
        Next
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reloads the form from the active system after SistemaPredefinito, and clears
    ''' FalsaOrigineEseguita so the next calculation uses that system's own origin and false
    ''' coordinates.
    ''' </summary>
    Private Sub btn_predef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_predef.Click
        My.Forms.rito.SistemaPredefinito()
        Call Testiref()
        FalsaOrigineEseguita = False
    End Sub

#End Region

End Class

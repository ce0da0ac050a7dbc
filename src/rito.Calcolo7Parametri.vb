' This partial form class resets the program to an empty document. It also gathers GPS baselines
' that pair with same-named survey points for a seven-parameter calculation, and opens a dialog
' prefilled from the current default reference system. Svuotatutto creates and activates a new
' document before it reads layers and section progressions, so every later step acts on that new
' document. Calcolo7Parametri fills the dialog grid and its PuntiCalcolo array side by side, so a
' row index and an array index always refer to the same baseline. The two ribbon handlers do not
' call these methods directly; they pass a message text to InviaComando.
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.Declarations
Imports CubeDoc
Imports CubeDoc.CubeDocument
Imports System.Drawing.Drawing2D
Imports CubePCLCoreInterop
Imports CubeNativeUtilsInterop
Imports AppShared
Imports CubeDoc.Types
Imports RefSystemDatum

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

#Region "Variabili COMUNI"

    'variabili utili ( comuni ad entrambe le parti di codice del form )

#End Region

#Region "Gestione FORM NEW, OPEN, SAVE, PRINT from APPStart"


    ''' <summary>
    ''' The fonts are copied from the settings and the old windows are closed before the new
    ''' document exists. The document is then created and activated first, because every lookup
    ''' below goes through getActiveDocument and must see the new one.
    ''' </summary>
    Public Sub Svuotatutto() Implements RitoInterfaceDef.Svuotatutto
        'CODICE SVUOTA TUTTO 
        AppShared.ModDimensioneFont.FontSpseudoSection = var_global.Impostazioni.FontSezTrasv
        AppShared.ModDimensioneFont.Font3DFarfalla = var_global.Impostazioni.FontModWireFrame
        CloseInitialWindows()

        Dim opts As New CubeDoc.CubeDocument.CreateCubeDocumentOptions
        opts.createLayer0 = True
        var_global.createAndActivateDocument(opts)

        Dim doc = var_global.getActiveDocument
        Dim layers = doc.GetLayers
        Dim entRaster = doc.GetEntRaster
        Dim progSez = doc.GetProgSez

        ' Each array is cut down to a single element at index 0. This drops earlier contents while
        ' still leaving a real array for code that reads index 0.
        ReDim DistProgSez(0 To 0)
        ReDim QtSez(0 To 0)
        ReDim NomiPSez(0 To 0)
        ReDim ZLivellette(0 To 0)
        ReDim idxLivellette(0 To 0)

        VariabiliDefault()
        GetLineCAD()
        ' These are set after VariabiliDefault and GetLineCAD, so entries 1 to 3 end at -1
        ' whatever those calls left in them.
        var_global.ImpostDis(1) = -1
        var_global.ImpostDis(2) = -1
        var_global.ImpostDis(3) = -1
        ' Layer 0 was requested through createLayer0 above; index 1 is the one made active.
        layers.SetActiveLayerIndex(1)
        ' The new progression gets id 1, and SetIdProgSezAttivo(1) below selects it by that same
        ' id, so the two values must stay equal. Aree, DistParz and QRosse are switched on;
        ' DistProg, QProgetto and Pend are switched off.
        Dim firstProg = progSez.AddNewProgSez
        firstProg.Nome = MsgLoaderImp.GetMsg(461)
        firstProg.Tipo = 1
        firstProg.id = 1
        firstProg.Aree = True
        firstProg.DistParz = True
        firstProg.DistProg = False
        firstProg.QRosse = True
        firstProg.QProgetto = False
        firstProg.Pend = False
        progSez.SetIdProgSezAttivo(1)
        My.Settings.Limiti3DCalc = False
        CancellaFileTemp()
        PopolaListaLayer()
        Rito_ResettaComandi.ResettaComandi()
        LayoutByVariabili()
        CreateInitialWindows()

        AggiornaAutoGestioneProgetto()
        Me.Text = MsgLoaderImp.GetMsg(430)
        GestioneViste(MsgLoaderImp.GetMsg(1383))
        ' Graphics are regenerated last, once all document, layer and window state is in place.
        RigeneraGrafica(False)
    End Sub

#End Region

#Region "Calcolo parametri di trasformazione GPS e aggiunta predefinita al geodetico corrente"

    Public Sub Calcolo7Parametri()

        Dim Frm As New Frm_Calcolo7Parametri
        Dim d = var_global.getActiveDocument
        Dim layers = d.GetLayers
        ' The wait cursor stays on through the whole scan of surveys and points and is restored
        ' just before the dialog opens.
        Me.Cursor = Cursors.WaitCursor


        Dim PuntiTopo = d.GetPuntiTopo 'tutti punti topo CORRENTI DEL BUFFER RIDOTTO

        Frm.DataGridViewPunti.Rows.Clear()
        ' Twenty blank rows are made up front. Extra rows are added only once the counter passes
        ' 20, so row io - 1 always exists when it is written.
        For C As Integer = 1 To 20
            Frm.DataGridViewPunti.Rows.Add()
        Next
        Dim Npunti As Integer = PuntiTopo.GetCount
        Dim fbk = d.GetFieldbook 'dati di campagna
        Dim NumCampagne As Integer = fbk.GetSurveyCount
        Dim od As String = ""
        Dim oa As String = ""

        ' io counts accepted baselines; io - 1 is both the grid row and the PuntiCalcolo index for
        ' the current one.
        Dim io As Integer = 0
        For ind_C = 1 To NumCampagne
            Dim S As CubeSurvey = fbk.SurveyByIndex(ind_C)
            ' Only surveys whose transformation type is one of these three are scanned. The empty
            ' Case lets them fall through to the station loop, and every other type skips to the
            ' next survey.
            Select Case S.TipoTrasfGPS

                Case CubeSurvey.TipoTrasfGPSEnum.Non_Georif, _
                     CubeSurvey.TipoTrasfGPSEnum.Assoluto_WGS84, _
                     CubeSurvey.TipoTrasfGPSEnum.GPS_3_param

                Case Else
                    Continue For 'salta le altre campagne
            End Select

            For ind_St As Integer = 1 To S.GetGPSStationCount
                Dim st As CubeGPSStation = S.GPSStationByIndex(ind_St)
                'se è una stazione GPS e ha un punto topografico associato, E NON CANCELLATO
                'riporta longitudine,latitudine e distanza dall'origine(zero ellips)
                '***************** Stazioni GPS
                For ind_BL As Integer = 1 To st.GetGPSBaselineCount
                    Dim BL As CubeGPSBaseline = st.GPSBaselineByIndex(ind_BL)
                    ' Deleted baselines are skipped before the counter moves, so they take no row.
                    If BL.IsDeleted Then Continue For
                    Dim CoordGeodetiche As co3g
                    BL.GetGeogDegAtGround(CoordGeodetiche)


                    ' The counter is raised before a matching point is known, and the baseline's
                    ' name and coordinates are written straight away. If no point matches, io is
                    ' lowered again and the next baseline writes over the same row and slot.
                    ' Example: the third baseline has no match, so io goes 3 then back to 2, and
                    ' the fourth baseline fills row 2 again.
                    io = io + 1
                    'inserisce una nuova riga nel DataGrid se il contatore punti di linea , supera le righe
                    If io > 20 Then Frm.DataGridViewPunti.Rows.Add()
                    Frm.DataGridViewPunti.Rows(io - 1).Cells(0).Value = True
                    'inserice il nome punto GPS
                    Frm.DataGridViewPunti.Rows(io - 1).Cells(1).Value = BL.name

                    ' Latitude and longitude text come back through od and oa, which are reused
                    ' for each baseline.
                    Geodesia.EstraeStringheLatLong(CoordGeodetiche.Lat, od, CoordGeodetiche.Lon, oa)

                    Frm.DataGridViewPunti.Rows(io - 1).Cells(2).Value = od
                    Frm.DataGridViewPunti.Rows(io - 1).Cells(3).Value = oa
                    ' Height is converted from meters to the local unit and formatted with four
                    ' decimals, as are the plane coordinates below.
                    Frm.DataGridViewPunti.Rows(io - 1).Cells(4).Value = ModUniMeasure.ValueFromMeterToLocalUnit(CoordGeodetiche.Alt, "0.0000", 0)
                    ' The array grows by one slot, keeping earlier entries, so its upper bound
                    ' follows io.
                    ReDim Preserve Frm.PuntiCalcolo(0 To (io - 1))
                    Frm.PuntiCalcolo(io - 1).Nome = BL.name
                    Frm.PuntiCalcolo(io - 1).Geografiche = CoordGeodetiche
                    'adesso devo trovare le coordinate piane associate
                    Dim trovato As Boolean = False
                    ' This is a linear search by name. The first point that is not deleted and has
                    ' Tipo above -1 is taken, and Exit For ignores any later point with the same
                    ' name.
                    For c = 1 To Npunti
                        Dim PuntoCorr = PuntiTopo.PointByIndex(c)
                        layers.LayerByIndex(PuntoCorr.Layer)
                        If PuntoCorr.IsDeleted = False And PuntoCorr.Tipo > -1 And PuntoCorr.Nome = BL.name Then
                            'riporta nella terz'ultima colonna della DataGrid le coordinate piane
                            Frm.DataGridViewPunti.Rows(io - 1).Cells(5).Value = ModUniMeasure.ValueFromMeterToLocalUnit(PuntoCorr.Pos.x, "0.0000", 0)
                            Frm.DataGridViewPunti.Rows(io - 1).Cells(6).Value = ModUniMeasure.ValueFromMeterToLocalUnit(PuntoCorr.Pos.y, "0.0000", 0)
                            Frm.DataGridViewPunti.Rows(io - 1).Cells(7).Value = ModUniMeasure.ValueFromMeterToLocalUnit(PuntoCorr.Pos.z, "0.0000", 0)
                            trovato = True
                            'in corrispondenza di ogni punto
                            ' dal nome punto in griglia trovo le  coordinate punto
                            Frm.PuntiCalcolo(io - 1).Cartesiane.x = PuntoCorr.Pos.x
                            Frm.PuntiCalcolo(io - 1).Cartesiane.y = PuntoCorr.Pos.y
                            Frm.PuntiCalcolo(io - 1).Cartesiane.z = PuntoCorr.Pos.z
                            Exit For
                        End If
                    Next
                    If Not trovato Then
                        io = io - 1
                    End If


                Next
                '***************************ALTRE   STAZI 
            Next
            ' '*****************************altre campagne

        Next
        Me.Cursor = Cursors.Default

        ' ContaLinee tells the dialog how many leading rows and PuntiCalcolo entries hold matched
        ' pairs.
        Frm.ContaLinee = io
        Frm.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' after it returns.
        Frm.Dispose()

    End Sub

#End Region

#Region "Aggiunta Nuovo Sistema di riferimento"


    ''' <summary>
    ''' The click is routed through InviaComando with message 2542 rather than calling
    ''' Calcolo7Parametri directly.
    ''' </summary>
    Private Sub RibbonButton7Parametri_Click(sender As Object, e As EventArgs) Handles RibbonButton7Parametri.Click
        InviaComando(MsgLoaderImp.GetMsg(2542), False)
    End Sub

    ''' <summary>
    ''' The parameters of the current reference system are read once, and every field below takes
    ''' its value from gps_predef.
    ''' </summary>
    Public Sub AggiungeNuovoSistema() Implements RitoInterfaceDef.AggiungeNuovoSistema
        Dim NuovoSistema As New Frm_AggiungeSistema
        Dim rs = var_global.getActiveDocument.GetRefSys
        Dim Params = rs.GetRefSysParams(True)

        NuovoSistema.txt_info.Text = Params.gps_predef.NomePaese & " - " & Params.gps_predef.Proiezione & " - " & Params.gps_predef.Datum

        'carica tutte le proiezioni
        RefSysDatumDB.ProjectionList_LoadComboBox(NuovoSistema.ComboBoxTrasformazione)
        ' The lists are loaded before their Text is set, so the current projection, ellipsoid and
        ' meridian can match loaded items.
        RefSysDatumDB.EllipsoidList_LoadComboBox(NuovoSistema.ComboBoxEllissoidi, True)
        RefSysDatumDB.MeridianList_LoadComboBox(NuovoSistema.list_Meridiano)

        NuovoSistema.ComboBoxTrasformazione.Text = Params.gps_predef.ProiezioneR.NomeTrasformazione
        NuovoSistema.ComboBoxEllissoidi.Text = Params.gps_predef.Ellissoide
        NuovoSistema.list_Meridiano.Text = Params.gps_predef.ProiezioneR.Meridiano

        ' Each number is turned into text and any comma is replaced with a dot, so the fields show
        ' a dot separator even under a comma culture.
        NuovoSistema.txt_ModuloDeformazione.Text = Params.gps_predef.ProiezioneR.FattoreScala.ToString.Replace(",", ".")
        NuovoSistema.txt_FalsoEst.Text = Params.gps_predef.ProiezioneR.Est0.ToString.Replace(",", ".")
        NuovoSistema.txt_FalsoNord.Text = Params.gps_predef.ProiezioneR.Nord0.ToString.Replace(",", ".")
        NuovoSistema.txt_lonOrigine.Text = Params.gps_predef.ProiezioneR.Long0.ToString.Replace(",", ".")
        NuovoSistema.txt_LatOrigine.Text = Params.gps_predef.ProiezioneR.Lat0.ToString.Replace(",", ".")
        NuovoSistema.txt_LatPnord.Text = Params.gps_predef.ProiezioneR.Pnord.ToString.Replace(",", ".")
        NuovoSistema.txt_LatPsud.Text = Params.gps_predef.ProiezioneR.Psud.ToString.Replace(",", ".")
        NuovoSistema.txt_Azimuth.Text = Params.gps_predef.ProiezioneR.Az.ToString.Replace(",", ".")
        NuovoSistema.txt_rectGrid.Text = Params.gps_predef.ProiezioneR.RectG.ToString.Replace(",", ".")
        NuovoSistema.txt_longMeridiano.Text = Params.gps_predef.ProiezioneR.MeridianoLong.ToString.Replace(",", ".")

        ' The datum values follow the same dot-separator rule as the projection values above.
        NuovoSistema.txt_FattoreScala.Text = Params.gps_predef.DatumR.Fs_ppm.ToString.Replace(",", ".")
        NuovoSistema.txt_Tx.Text = Params.gps_predef.DatumR.Tx.ToString.Replace(",", ".")
        NuovoSistema.txt_Ty.Text = Params.gps_predef.DatumR.Ty.ToString.Replace(",", ".")
        NuovoSistema.txt_Tz.Text = Params.gps_predef.DatumR.Tz.ToString.Replace(",", ".")
        NuovoSistema.txt_Rx.Text = Params.gps_predef.DatumR.Rx_arcsec.ToString.Replace(",", ".")
        NuovoSistema.txt_Ry.Text = Params.gps_predef.DatumR.Ry_arcsec.ToString.Replace(",", ".")
        NuovoSistema.txt_Rz.Text = Params.gps_predef.DatumR.Rz_arcsec.ToString.Replace(",", ".")
        NuovoSistema.txt_AsseMaggiore.Text = Params.gps_predef.DatumR.Active_AsseMaggiore.ToString.Replace(",", ".")
        NuovoSistema.Txt_Schiacciamento.Text = Params.gps_predef.DatumR.Flat.ToString.Replace(",", ".")

        ' The fields for the new country, projection and datum start as copies of the current
        ' names, for the user to edit.
        NuovoSistema.txt_NuovoPaese.Text = Params.gps_predef.NomePaese
        NuovoSistema.txt_nuovaProiezione.Text = Params.gps_predef.Proiezione
        NuovoSistema.txt_nuovoDatum.Text = Params.gps_predef.Datum

        NuovoSistema.ShowDialog()
    End Sub
    ''' <summary>
    ''' The click goes through InviaComando with message 2546, the same route as the seven-parameter
    ''' button.
    ''' </summary>
    Private Sub RibbonButtonAggiungeSistema_Click(sender As Object, e As EventArgs) Handles RibbonButtonAggiungeSistema.Click
        InviaComando(MsgLoaderImp.GetMsg(2546), False)
    End Sub

#End Region

End Class

Imports CubeDoc
Imports CubeDoc.Types
Imports RefSystemDatum

Namespace ConversioneCoordinate

    ''' <summary>
    ''' Converts the job's points into another reference system. The caller lists the grid points
    ''' (RisultatiCartesiane, in the job's system) and the GPS points (RisultatiGeografiche, WGS84).
    ''' Converti turns every grid point into WGS84 (CoordinateProvvisorie) and then into the chosen
    ''' system (CoordinateModificate), and projects the GPS points into it; OK hands back the choice
    ''' of replacing the job's coordinates or starting a new job.
    ''' </summary>
    Public Class Frm_ConversioneCoordinate
        Inherits Form

        Public Structure PuntoCartesiano
            Public Nome As String
            Public Info As String
            Public Coordinate As co3d
        End Structure

        Public Structure PuntoGeografico
            Public Nome As String
            Public Info As String
            Public Coordinate As co3g
        End Structure

        ''' <summary>
        ''' One grid point. The caller fills CoordinateOrigine, and Converti fills
        ''' CoordinateProvvisorie and CoordinateModificate.
        ''' </summary>
        Public Structure RisultatoCartesiano
            Public Nome As String
            Public Info As String
            Public CoordinateOrigine As co3d
            Public CoordinateModificate As co3d
            ''' <summary>WGS84 latitude, longitude (degrees) and ellipsoidal height.</summary>
            Public CoordinateProvvisorie As co3g
            Public isBaseStation As Boolean
        End Structure

        ''' <summary>
        ''' One GPS point. CoordinateOrigine, in WGS84, comes from the caller, and Converti writes
        ''' CoordinateProvvisorie as its grid position in the destination system. No code in this
        ''' form sets CoordinateModificate.
        ''' </summary>
        Public Structure RisultatoGeografico
            Public Nome As String
            Public Info As String
            Public CoordinateOrigine As co3g
            Public CoordinateModificate As co3g
            ''' <summary>Grid coordinates in the destination system.</summary>
            Public CoordinateProvvisorie As co3d
        End Structure

        Public LineeGrigliaBaseGeog As Integer = 20
        Public LineeGrigliaBaseCart As Integer = 20
        ''' <summary>
        ''' These count the points in RisultatiCartesiane and RisultatiGeografiche and the rows in
        ''' the grids. Converti and the Converti click loop from 0 to count - 1, so both arrays and
        ''' both grids need at least that many entries.
        ''' </summary>
        Public LineeGrigliaGeografiche As Integer
        Public LineeGrigliaCartesiane As Integer
        Public RisultatiCartesiane() As RisultatoCartesiano
        Public RisultatiGeografiche() As RisultatoGeografico
        Public ArrayCartesiane() As PuntoCartesiano
        Public ArrayGeografiche() As PuntoGeografico
        ''' <summary>Latitude and longitude of the first GPS point, degrees.</summary>
        Public LatRif, LonRif As Double
        Public CartellaLavoroAttuale As String = ""
        ''' <summary>
        ''' These are outputs read after the dialog ends with OK. The two flags come from a pair of
        ''' radio buttons on the form, so exactly one of them is True.
        ''' </summary>
        Public SostituisceLavoro As Boolean
        Public Nuovolavoro As Boolean
        Public NomeNuovoLibretto As String = ""
        ''' <summary>
        ''' Set again from the selector on every Converti click, so after OK it describes the system
        ''' the shown results were converted to.
        ''' </summary>
        Public SistemaRiferimentoDestinazione As New CubeRefSys
        Public cpGPS As New CaratteristichePuntiGPS.CaratteristichePuntiGPSData

        ''' <summary>
        ''' The grids are read-only and their rows are added from outside. Mostra writes by column
        ''' index, so the column lists in the constructor decide where the converted values appear.
        ''' </summary>
        Public DataGridViewCartesiane As New DataGridView With {.AllowUserToAddRows = False, .ReadOnly = True}
        Public DataGridViewGeografiche As New DataGridView With {.AllowUserToAddRows = False, .ReadOnly = True}
        Public lbl_conteggioCartesiane As New Label With {.AutoSize = True}
        Public lbl_conteggioGeografiche As New Label With {.AutoSize = True}
        Public txt_filecartesiane As New TextBox With {.ReadOnly = True}
        Public txt_filegeografiche As New TextBox With {.ReadOnly = True}

        Private ReadOnly selettore As New SelettoreSistema
        Private ReadOnly rdb_Sostituisce As New RadioButton With {.Text = "Sostituisci le coordinate nel lavoro", .Checked = True, .AutoSize = True}
        Private ReadOnly rdb_Nuovo As New RadioButton With {.Text = "Nuovo lavoro, libretto GPS:", .AutoSize = True}
        Private ReadOnly txt_NomeLibretto As New TextBox With {.Text = "Conversione"}
        Private WithEvents btn_Converti As New Button With {.Text = "Converti"}
        ''' <summary>
        ''' Stays disabled until a conversion has run, so OK can't hand back results that were never
        ''' converted.
        ''' </summary>
        Private WithEvents btn_OK As New Button With {.Text = "OK", .Enabled = False}
        Private ReadOnly btn_Annulla As New Button With {.Text = "Annulla", .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Text = "Conversione coordinate"
            ClientSize = New Size(1000, 640)
            ' Columns 7-9 (Est/Nord/Quota conv.) receive the converted grid values through Mostra.
            For Each h In {"Stato", "N°", "Punto", "Est", "Nord", "Quota", "Codice", "Est conv.", "Nord conv.", "Quota conv."}
                DataGridViewCartesiane.Columns.Add(h, h)
            Next
            ' Here the converted values go to columns 8-10, one place further right because of the
            ' extra Rilievo column.
            For Each h In {"Stato", "N°", "Punto", "Latitudine", "Longitudine", "Altezza", "Codice", "Rilievo", "Est conv.", "Nord conv.", "Quota conv."}
                DataGridViewGeografiche.Columns.Add(h, h)
            Next
            txt_filecartesiane.SetBounds(10, 10, 400, 22) : lbl_conteggioCartesiane.Location = New Point(420, 13)
            DataGridViewCartesiane.SetBounds(10, 38, 980, 200)
            txt_filegeografiche.SetBounds(10, 246, 400, 22) : lbl_conteggioGeografiche.Location = New Point(420, 249)
            DataGridViewGeografiche.SetBounds(10, 274, 980, 150)
            Controls.Add(New Label With {.Text = "Sistema di destinazione", .Location = New Point(10, 432), .AutoSize = True})
            selettore.Location = New Point(10, 452)
            rdb_Sostituisce.Location = New Point(450, 452)
            rdb_Nuovo.Location = New Point(450, 480) : txt_NomeLibretto.SetBounds(640, 478, 200, 22)
            btn_Converti.SetBounds(450, 600, 110, 28)
            btn_OK.SetBounds(760, 600, 110, 28)
            btn_Annulla.SetBounds(880, 600, 110, 28)
            Controls.AddRange({txt_filecartesiane, lbl_conteggioCartesiane, DataGridViewCartesiane, txt_filegeografiche, lbl_conteggioGeografiche,
                               DataGridViewGeografiche, selettore, rdb_Sostituisce, rdb_Nuovo, txt_NomeLibretto, btn_Converti, btn_OK, btn_Annulla})
            CancelButton = btn_Annulla
        End Sub

        ''' <summary>Converts every listed point from the job's system (source) into dest.</summary>
        Public Sub Converti(sorgente As CubeRefSys, dest As CubeRefSys)
            ' Conversion goes in two steps through WGS84. The second call reads the
            ' CoordinateProvvisorie that the first call fills, so the two calls can't be swapped.
            For k = 0 To LineeGrigliaCartesiane - 1
                sorgente.ConvertGridToGPSLLH(RisultatiCartesiane(k).CoordinateOrigine, RisultatiCartesiane(k).CoordinateProvvisorie)
                dest.ConvertGPSLLHToGrid(RisultatiCartesiane(k).CoordinateProvvisorie, RisultatiCartesiane(k).CoordinateModificate)
            Next
            For k = 0 To LineeGrigliaGeografiche - 1
                ' GPS points are already in WGS84, so one call takes them to the destination grid.
                dest.ConvertGPSLLHToGrid(RisultatiGeografiche(k).CoordinateOrigine, RisultatiGeografiche(k).CoordinateProvvisorie)
            Next
        End Sub

        Private Sub btn_Converti_Click(sender As Object, e As EventArgs) Handles btn_Converti.Click
            If Not selettore.HaSistema Then
                MessageBox.Show("Scegliere il sistema di destinazione.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            ' The predefined system (CS_PREDEF) picked in the selector becomes the destination.
            ' Without a choice, the click stops before anything is converted.
            Dim p As New CubeRefSys.RefSysParams(CubeRefSys.RefSysTypeEnum.CS_PREDEF) With {.gps_predef = selettore.Sistema}
            SistemaRiferimentoDestinazione.SetRefSysParams(p)
            ' The source is the active document's own reference system.
            Converti(CubeOfficeAppCore.var_global.getActiveDocument().GetRefSys(), SistemaRiferimentoDestinazione)
            ' Row k of each grid shows result k.
            For k = 0 To LineeGrigliaCartesiane - 1
                Mostra(DataGridViewCartesiane.Rows(k), 7, RisultatiCartesiane(k).CoordinateModificate)
            Next
            For k = 0 To LineeGrigliaGeografiche - 1
                Mostra(DataGridViewGeografiche.Rows(k), 8, RisultatiGeografiche(k).CoordinateProvvisorie)
            Next
            btn_OK.Enabled = True
        End Sub

        ''' <summary>
        ''' Marks column 0 as converted and writes x, y and z into three cells starting at colonna,
        ''' with three decimals in the current culture.
        ''' </summary>
        Private Shared Sub Mostra(riga As DataGridViewRow, colonna As Integer, c As co3d)
            riga.Cells(0).Value = "convertito"
            riga.Cells(colonna).Value = c.x.ToString("0.000")
            riga.Cells(colonna + 1).Value = c.y.ToString("0.000")
            riga.Cells(colonna + 2).Value = c.z.ToString("0.000")
        End Sub

        Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click
            SostituisceLavoro = rdb_Sostituisce.Checked
            Nuovolavoro = rdb_Nuovo.Checked
            NomeNuovoLibretto = txt_NomeLibretto.Text.Trim
            ' The name is checked only for a new job, and an empty name keeps the dialog open.
            If Nuovolavoro AndAlso NomeNuovoLibretto = "" Then
                MessageBox.Show("Indicare il nome del libretto GPS del nuovo lavoro.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            ' Closes the modal dialog; SostituisceLavoro, Nuovolavoro and NomeNuovoLibretto now
            ' hold the choice.
            DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace

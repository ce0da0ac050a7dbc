Namespace CubeOfficeAppCore

    ' The surveys (libretti) of the active job's fieldbook, 1-based as SurveyByIndex.
    Friend Module ElencoLibretti
        ''' <summary>
        ''' Builds a new list on each call. Position 0 holds survey 1, so a list index plus 1 is the
        ''' fieldbook index. Callers that call it more than once assume the fieldbook did not change
        ''' in between.
        ''' </summary>
        Friend Function Libretti() As List(Of CubeDoc.CubeSurvey)
            Dim l As New List(Of CubeDoc.CubeSurvey)
            Dim fb = var_global.getActiveDocument().GetFieldbook()
            For i = 1 To fb.GetSurveyCount()
                l.Add(fb.SurveyByIndex(i))
            Next
            Return l
        End Function
    End Module

    ' The job's surveys, one of which can be deleted (CancellaLibretto, LibrettoSelezionato = its index).
    Public Class frm_controlloLavori
        Inherits Dialogo

        ''' <summary>
        ''' Set only by Elimina, together with LibrettoSelezionato (1-based). Nothing is deleted
        ''' here; the caller acts on these fields.
        ''' </summary>
        Public CancellaLibretto As Boolean
        Public LibrettoSelezionato As Integer
        Private lst As New ListBox With {.Width = 360, .Height = 220}

        Public Sub New()
            Text = "Libretti del lavoro"
            RigaIntera(lst)
            Dim btnElimina As New Button With {.Text = "Elimina libretto", .AutoSize = True}
            Barra.Controls.Add(btnElimina)
            AddHandler btnElimina.Click, AddressOf Elimina
            ' Rows are in fieldbook order, so list row k is survey k + 1.
            For Each s In Libretti()
                lst.Items.Add(s.Titolo & "  (" & s.GetTPSStationCount() & " stazioni TPS, " & s.GetGPSStationCount() & " stazioni GPS)")
            Next
            If lst.Items.Count > 0 Then lst.SelectedIndex = 0
        End Sub

        Private Sub Elimina(sender As Object, e As EventArgs)
            If lst.SelectedIndex < 0 Then Return
            ' The title is fetched again through Libretti() at the selected position. Any answer
            ' other than Yes leaves the fields untouched and the dialog open.
            If MessageBox.Show("Eliminare il libretto " & Libretti()(lst.SelectedIndex).Titolo & "?", MsgLoaderImp.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            CancellaLibretto = True
            ' The +1 turns the 0-based list index into the 1-based index that SurveyByIndex takes.
            LibrettoSelezionato = lst.SelectedIndex + 1
            DialogResult = DialogResult.OK
        End Sub
    End Class

    ' Choice of one survey from ListBoxLibretti (filled by the caller with ListElement items);
    ' Procede keeps its title in lastSelectedSurveyName.
    Public Class frm_selezionaLibretto
        Inherits Dialogo

        ''' <summary>
        ''' An item for ListBoxLibretti. ToString returns Testo, which is what the ListBox shows.
        ''' Indice is the fieldbook index that Procede passes to SurveyByIndex.
        ''' </summary>
        Public Class ListElement
            Public ReadOnly Testo As String
            Public ReadOnly Indice As Integer

            Public Sub New(ByVal testo As String, ByVal indice As Integer)
                Me.Testo = testo
                Me.Indice = indice
            End Sub

            Public Overrides Function ToString() As String
                Return Testo
            End Function
        End Class

        ''' <summary>
        ''' Shared, so the last chosen title outlives the dialog instance.
        ''' </summary>
        Public Shared lastSelectedSurveyName As String = ""
        Public ListBoxLibretti As New ListBox With {.Width = 360, .Height = 220}

        Public Sub New()
            Text = "Seleziona libretto"
            RigaIntera(ListBoxLibretti)
            ' A double click works like pressing OK.
            AddHandler ListBoxLibretti.DoubleClick, Sub() BtnOK.PerformClick()
        End Sub

        Public Sub Procede()
            Dim el = TryCast(ListBoxLibretti.SelectedItem, ListElement)
            ' The title is read again from the fieldbook by Indice, not taken from Testo, so the
            ' stored name can differ from the shown text.
            If el IsNot Nothing Then lastSelectedSurveyName = var_global.getActiveDocument().GetFieldbook().SurveyByIndex(el.Indice).Titolo
        End Sub

        ''' <summary>
        ''' With nothing selected it returns False, and lastSelectedSurveyName keeps its previous
        ''' value.
        ''' </summary>
        Protected Overrides Function Conferma() As Boolean
            If ListBoxLibretti.SelectedItem Is Nothing Then Return False
            Procede()
            Return True
        End Function
    End Class

    ' Ticks the surveys to export: the GPS ones and the terrestrial ones go back separately by index.
    Public Class frm_selezionaTuttiLibretti
        Inherits Dialogo

        Public InputCosa As String = ""
        ''' <summary>
        ''' NumGPS, NumTopo, indGPS and indTopo are written only by Conferma and hold 1-based
        ''' fieldbook indices. They stay as initialised if Conferma never succeeds.
        ''' </summary>
        Public NumGPS As Short
        Public NumTopo As Short
        Public indGPS() As Integer = {}
        Public indTopo() As Integer = {}
        Private lst As New CheckedListBox With {.Width = 360, .Height = 220, .CheckOnClick = True}
        ''' <summary>
        ''' Maps each row of lst to its 1-based fieldbook index. The map is needed because surveys
        ''' of other TipoTrasfGPS kinds get no row, so row and fieldbook positions differ.
        ''' </summary>
        Private mIndici As New List(Of Integer)

        Public Sub New()
            Text = "Seleziona i libretti"
            RigaIntera(lst)
        End Sub

        ''' <summary>
        ''' Two TipoTrasfGPS values count as GPS: BaseGPS and BaseGPSnotRover.
        ''' </summary>
        Private Shared Function IsGPS(s As CubeDoc.CubeSurvey) As Boolean
            Return s.TipoTrasfGPS = CubeDoc.CubeSurvey.TipoTrasfGPSEnum.BaseGPS Or s.TipoTrasfGPS = CubeDoc.CubeSurvey.TipoTrasfGPSEnum.BaseGPSnotRover
        End Function

        Protected Overrides Sub OnLoad(e As EventArgs)
            Dim l = Libretti()
            For i = 0 To l.Count - 1
                ' Only GPS and NonTrasf surveys are listed, and each starts ticked.
                If IsGPS(l(i)) Or l(i).TipoTrasfGPS = CubeDoc.CubeSurvey.TipoTrasfGPSEnum.NonTrasf Then
                    mIndici.Add(i + 1)
                    lst.Items.Add(l(i).Titolo & If(IsGPS(l(i)), " (GPS)", ""), True)
                End If
            Next
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Function Conferma() As Boolean
            Dim l = Libretti()
            Dim g As New List(Of Integer), t As New List(Of Integer)
            For Each k As Integer In lst.CheckedIndices
                ' With survey 1 GPS, survey 2 of another kind and survey 3 NonTrasf, mIndici is
                ' {1, 3}. Ticking both rows gives indGPS {1} and indTopo {3}.
                If IsGPS(l(mIndici(k) - 1)) Then g.Add(mIndici(k)) Else t.Add(mIndici(k))
            Next
            ' With nothing ticked it returns False and the previous arrays are kept.
            If g.Count + t.Count = 0 Then Return False
            indGPS = g.ToArray() : NumGPS = CShort(g.Count)
            indTopo = t.ToArray() : NumTopo = CShort(t.Count)
            Return True
        End Function
    End Class

    ' Which points to export: all, the selected ones, or those of the ticked surveys (one grid row
    ' per survey, in fieldbook order).
    Public Class frm_SelezionaPuntiTopo
        Inherits Dialogo

        Public RadioBtnTuttiPt As New RadioButton With {.Text = "Tutti i punti", .AutoSize = True, .Checked = True}
        Public RadioBtnSoloSelezionati As New RadioButton With {.Text = "Solo i punti selezionati", .AutoSize = True}
        Public RadioBtnDaLibretto As New RadioButton With {.Text = "I punti dei libretti:", .AutoSize = True}
        ''' <summary>
        ''' Row i is survey i + 1, in fieldbook order. Column 0 gets a Boolean, and column 1 (the
        ''' title) is made read-only below, so only the tick can be changed.
        ''' </summary>
        Public DataGridViewLibretti As DataGridView = Griglia(360, 160, "[x]", "Libretto")

        Public Sub New()
            Text = "Seleziona punti"
            RigaIntera(RadioBtnTuttiPt)
            RigaIntera(RadioBtnSoloSelezionati)
            RigaIntera(RadioBtnDaLibretto)
            RigaIntera(DataGridViewLibretti)
            DataGridViewLibretti.Columns(1).ReadOnly = True
            DataGridViewLibretti.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            For Each s In Libretti()
                DataGridViewLibretti.Rows.Add(False, s.Titolo)
            Next
        End Sub
    End Class

End Namespace

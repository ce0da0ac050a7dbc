Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ' The profiles as tables of progressive distance and height. DaDove tells where it is opened from:
    ' "NewProfile" (typed by the user and drawn as a polyline on OK), "ExistingProfile" (the selected
    ' polyline's points, written back on OK under an undo record of the polyline as it was) and
    ' "MultiProfile" (the names of the profiles just built, NomeRadice & n for the ContaAccumuloEnt axes
    ' in Accumulaent).
    Public Class frm_GestioneProfilo
        Inherits Dialogo

        ''' <summary>
        ''' Any value other than "ExistingProfile" and "MultiProfile" behaves as a new profile.
        ''' </summary>
        Public DaDove As String = "NewProfile"
        Public ContaAccumuloEnt As Integer
        ''' <summary>
        ''' 0-based; it must hold at least ContaAccumuloEnt values.
        ''' </summary>
        Public Accumulaent() As Integer
        Public NomeRadice As String = ""

        Private ReadOnly Tabella As DataGridView = Griglia(300, 300, "Progressiva", "Quota")
        ''' <summary>
        ''' Profilo stays Nothing for a new profile, and Conferma uses that to decide whether to
        ''' create or overwrite.
        ''' </summary>
        Private Profilo As Disegno, IdxProfilo As Integer

        Public Sub New()
            Text = "Gestione profilo"
            RigaIntera(Tabella)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            Dim ents = var_global.getActiveDocument().GetEntDisPianta()
            Select Case DaDove
                Case "ExistingProfile"
                    ' A result of 0 or less means nothing is selected. That case, like a selected
                    ' entity that is not a polyline, warns with message 1677 and cancels before
                    ' the base OnLoad runs.
                    IdxProfilo = ents.GetFirstSelected(Profilo)
                    If IdxProfilo <= 0 OrElse Profilo.Tipo <> EntityTypeEnum.Polilinea Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1677), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        DialogResult = DialogResult.Cancel
                        Return
                    End If
                    Dim p0 = Profilo.VertexCoords(1)
                    For i = 1 To Profilo.Num
                        ' Progressive is the vertex x minus the first vertex x, and height is the
                        ' vertex y. Vertices at x 1000, 1025 and 1060 give 0, 25 and 60.
                        Tabella.Rows.Add(Profilo.VertexCoords(i).x - p0.x, Profilo.VertexCoords(i).y)
                    Next
                Case "MultiProfile"
                    ' The second column shows values from Accumulaent, not heights, so its header
                    ' is blanked.
                    Tabella.Columns(1).HeaderText = ""
                    For n = 1 To ContaAccumuloEnt
                        ' Row n shows NomeRadice & n next to Accumulaent(n - 1). With root "Asse",
                        ' the first row is "Asse1".
                        Tabella.Rows.Add(NomeRadice & n, Accumulaent(n - 1))
                    Next
                    Tabella.ReadOnly = True
                Case Else
                    Tabella.AllowUserToAddRows = True
            End Select
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Function Conferma() As Boolean
            ' The multi-profile list is only shown; nothing is written.
            If DaDove = "MultiProfile" Then Return True
            Dim punti As New List(Of co3d)
            For Each r As DataGridViewRow In Tabella.Rows
                ' The blank row for adding new entries is skipped.
                If r.IsNewRow Then Continue For
                If Not NumeroValido(r.Cells(0).Value) OrElse Not NumeroValido(r.Cells(1).Value) Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(1403), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
                ' Progressive becomes x and height becomes y; z is 0.
                punti.Add(New co3d(Numero(r.Cells(0).Value), Numero(r.Cells(1).Value), 0))
            Next
            ' Fewer than two rows cannot make a profile, so the dialog stays open with message
            ' 1403.
            If punti.Count < 2 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1403), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            Dim ents = var_global.getActiveDocument().GetEntDisPianta()
            Dim x0 As Double = 0
            If Profilo Is Nothing Then
                ' The undo record stores the entity count before the new polyline is added.
                var_global.ReindirFileUndo()
                var_global.MemUndo.Write(CShort(UndoIds.UndoCreaNuovoDisegno))
                var_global.MemUndo.Write(CShort(ActiveWindowModule.getActiveWindow()))
                var_global.MemUndo.Write(ents.GetCount())
                var_global.MemUndo.Close()
                Profilo = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.Polilinea)
            Else
                var_global.ReindirFileUndo()
                ' The polyline's current data is stored before SetVertexCount and the loop below
                ' change it. Storing it afterwards would record the new shape instead of the old
                ' one.
                var_global.MemUndo.Write(3S)
                var_global.MemUndo.Write(CShort(ActiveWindowModule.getActiveWindow()))
                var_global.MemUndo.Write(1)
                var_global.MemorizzaDatiUndoCAD(0, Profilo, IdxProfilo)
                var_global.MemUndo.Close()
                ' Keeps the profile at its old starting x. With x0 = 1000, progressives 0 and 25
                ' become x 1000 and 1025. A new profile starts at x 0.
                x0 = Profilo.VertexCoords(1).x
            End If
            Profilo.SetVertexCount(punti.Count, False)
            For j = 1 To punti.Count
                Profilo.VertexCoords(j) = New co3d(x0 + punti(j - 1).x, punti(j - 1).y, 0)
            Next
            ' The graphics are regenerated so the rewritten polyline shows at once.
            AppReferences.RitoIntf.DoRigeneraGrafica(False)
            Return True
        End Function

    End Class

End Namespace

Imports Xunit
Imports CubeOffice

Namespace Jobs

    ' The main window as the program starts it, shared by the job tests (trait Rito: test.sh runs them in a
    ' process of their own, so the window's timers don't reach the other tests).
    Public Class RitoFixture
        Implements IDisposable

        Public ReadOnly Main As rito

        Public Sub New()
            CubeOffice.My.MySettings.Default.ReleaseNotesAlreadyShown = True
            Main = CubeOffice.My.MyProject.Forms.rito
            Main.Show()
            Application.DoEvents()
        End Sub

        ' Sends each line to the command line as if typed and confirmed.
        Public Sub Digita(ParamArray righe() As String)
            For Each r In righe
                Rito_InviaComando.InviaComando(r)
                Application.DoEvents()
            Next
        End Sub

        ' Disposed without closing: closing asks whether to save the job.
        Public Sub Dispose() Implements IDisposable.Dispose
            Main.Dispose()
        End Sub
    End Class

    ' Job-test classes that type points: object snap off (at the window's scale it pulls a typed point onto a
    ' drawn one nearby), put back after each test.
    Public MustInherit Class SenzaSnap
        Implements IDisposable
        Protected ReadOnly F As RitoFixture
        Private ReadOnly Snap As Boolean

        Protected Sub New(f As RitoFixture)
            Me.F = f
            Snap = f.Main.SnapOggetto
            f.Main.SnapOggetto = False
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            F.Main.SnapOggetto = Snap
        End Sub
    End Class

    ' What the job tests share: the active document, and timers answering the message boxes and dialogs a job
    ' shows as a user would while the job waits on them.
    Public Module RitoAiuti

        Public ReadOnly Property Doc As CubeDoc.CubeDocument
            Get
                Return CubeOfficeAppCore.var_global.getActiveDocument()
            End Get
        End Property

        Public ReadOnly Property Ents As CubeDoc.CubeEntDisPianta
            Get
                Return Doc.GetEntDisPianta()
            End Get
        End Property

        ' Answers the next dialogs in turn: a message box or other form with the button or option reading the
        ' answer, a file dialog with the answer as its file (or "|N": its file type N chosen first). The timer
        ' stops once all are answered.
        Public Function Rispondi(ParamArray risposte() As String) As Timer
            Dim coda As New Queue(Of String)(risposte)
            Dim t As New Timer With {.Interval = 100}
            AddHandler t.Tick,
                Sub()
                    Dim fm = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal)
                    If fm Is Nothing Then Return
                    Dim nome = NomeFile(fm)
                    If nome IsNot Nothing AndAlso coda.Peek().StartsWith("|") Then
                        fm.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDownList).SelectedIndex = CInt(coda.Dequeue().Substring(1)) - 1
                        Return
                    End If
                    Dim b = Bottoni(fm).FirstOrDefault(Function(x) (nome Is Nothing AndAlso x.Text.Replace("&", "") = coda.Peek()) OrElse (nome IsNot Nothing AndAlso (x.Text = "Open" OrElse x.Text = "Save")))
                    If b Is Nothing Then Return
                    Dim r = coda.Dequeue()
                    If coda.Count = 0 Then t.Dispose()
                    If nome IsNot Nothing Then
                        ScegliFile(fm, r)
                        ' A full interval to the next answer: the dialog closes only once this tick has returned.
                        If coda.Count > 0 Then t.Stop() : t.Start()
                    Else
                        fm.BeginInvoke(New Action(Sub() If TypeOf b Is RadioButton Then CType(b, RadioButton).PerformClick() Else CType(b, Button).PerformClick()))
                    End If
                End Sub
            t.Start()
            Return t
        End Function

        ' Answers every message box with risposta until the timer is disposed, adding their texts to testi (Mono's
        ' box keeps its text in msgbox_text); every other modal form is handed to altri, and the next tick waits a
        ' full interval (a timer that ran late ticks again at once, while the form handled may still be open).
        Public Function Rispondi(risposta As DialogResult, Optional testi As List(Of String) = Nothing, Optional altri As Action(Of Form) = Nothing) As Timer
            Dim t As New Timer With {.Interval = 100}
            AddHandler t.Tick,
                Sub()
                    For Each fm In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                        Dim c = fm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        If c IsNot Nothing Then
                            If testi IsNot Nothing Then testi.Add(CStr(c.GetValue(fm)))
                            fm.DialogResult = risposta
                        ElseIf altri IsNot Nothing Then
                            altri(fm)
                            t.Stop() : t.Start()
                        End If
                    Next
                End Sub
            t.Start()
            Return t
        End Function

        ' Runs azione closing every message box it shows; returns their texts.
        Public Function Messaggi(azione As Action) As List(Of String)
            Dim testi As New List(Of String)
            Using Rispondi(DialogResult.Cancel, testi)
                azione()
            End Using
            Return testi
        End Function

        ' Chooses file in Mono's file dialog fm: typed in its name box, then Open (or Save). The dialog lists its
        ' folder and makes its image previews on threads of its own: they are let finish first (closing the dialog
        ' under them can end the process, and the listing can clear the typed name).
        Public Sub ScegliFile(fm As Form, file As String)
            Dim fine = Date.Now.AddSeconds(1)
            Do While Date.Now < fine : Application.DoEvents() : Threading.Thread.Sleep(20) : Loop
            NomeFile(fm).Text = file
            Dim b = Bottoni(fm).OfType(Of Button)().First(Function(x) x.Text = "Open" OrElse x.Text = "Save")
            fm.BeginInvoke(New Action(AddressOf b.PerformClick))
        End Sub

        ' Fills the next dialog of type T with azione, then confirms it with OK.
        Public Function Compila(Of T As Form)(azione As Action(Of T)) As Timer
            Dim tm As New Timer With {.Interval = 100}
            AddHandler tm.Tick,
                Sub()
                    Dim fm = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                    If fm Is Nothing OrElse Not fm.Visible Then Return
                    tm.Dispose()
                    azione(fm)
                    fm.DialogResult = DialogResult.OK
                End Sub
            tm.Start()
            Return tm
        End Function

        ' The file name box of a file dialog (its one drop-down box with typing), else Nothing.
        Private Function NomeFile(fm As Form) As ComboBox
            Return fm.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
        End Function

        Private Function Bottoni(c As Control) As IEnumerable(Of ButtonBase)
            Return c.Controls.OfType(Of ButtonBase)().Concat(c.Controls.Cast(Of Control)().SelectMany(Function(x) Bottoni(x)))
        End Function
    End Module

    <CollectionDefinition("rito")>
    Public Class RitoCollection
        Implements ICollectionFixture(Of RitoFixture)
    End Class

    <Collection("rito"), Trait("Category", "Rito")>
    Public Class TypedCommandTests
        Private ReadOnly F As RitoFixture

        Public Sub New(f As RitoFixture)
            Me.F = f
        End Sub

        <Fact>
        Public Sub LineaTypedWithTwoPointsAddsALine()
            Dim ents = CubeOfficeAppCore.var_global.getActiveDocument().GetEntDisPianta()
            Dim prima = ents.GetCount()
            F.Digita("linea", "0,0", "10,5", "")
            Assert.Equal(prima + 1, ents.GetCount())
            Dim l = ents.EntDisPiantaByIndex(prima + 1)
            Assert.Equal(10.0, l.VertexCoords(2).x, 6)
            Assert.Equal(5.0, l.VertexCoords(2).y, 6)
        End Sub

        ' Registered commands prompt with a catalogue text, not the "#id" of a missing one.
        <Fact>
        Public Sub RegisteredCommandsPromptWithCatalogueTexts()
            For Each c In {"cancella", "arrotcurve", "demin"}
                F.Digita(c)
                Assert.Equal(c, F.Main.CmdIS.VarCmdP)
                Assert.DoesNotMatch("#\d", F.Main.LblIstruz.Text)
                Rito_ResettaComandi.ResettaComandi()
            Next
        End Sub
    End Class

End Namespace

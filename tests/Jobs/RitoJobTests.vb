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

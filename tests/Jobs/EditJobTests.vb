Imports Xunit
Imports CubeOffice
Imports CubeOfficeAppCore

Namespace Jobs

    ' The edit commands typed on the command line, each followed by undo.
    <Collection("rito"), Trait("Category", "Rito")>
    Public Class EditJobTests
        Private ReadOnly F As RitoFixture

        Public Sub New(f As RitoFixture)
            Me.F = f
        End Sub

        Private Shared ReadOnly Property Ents As CubeDoc.CubeEntDisPianta
            Get
                Return var_global.getActiveDocument().GetEntDisPianta()
            End Get
        End Property

        ' A left click on the drawing at x,y as the 2D view sends it: the pixel into ScrClick, the point typed.
        Private Sub Clic(x As Double, y As Double)
            Dim r = F.Main.mCAD2DWindow.R2S2D
            F.Main.ScrClick = New Point(CInt(r.RealToScreenX(x)), CInt(r.RealToScreenY(y)))
            F.Digita(x.ToString(Globalization.CultureInfo.InvariantCulture) & "," & y.ToString(Globalization.CultureInfo.InvariantCulture))
        End Sub

        Private Function Linea(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As CubeDoc.Types.Disegno
            F.Digita("linea", x1 & "," & y1, x2 & "," & y2, "")
            Return Ents.EntDisPiantaByIndex(Ents.GetCount())
        End Function

        <Fact>
        Public Sub SpostaMovesTheSelectedLineAndAnnullaPutsItBack()
            Dim l = Linea(0, 0, 10, 0)
            F.Digita("sposta")
            Clic(5, 0)
            F.Digita("ins", "0,0", "3,4")
            Assert.Equal(13.0, l.VertexCoords(2).x, 6)
            Assert.Equal(4.0, l.VertexCoords(2).y, 6)
            F.Digita("", "annulla")
            l = Ents.EntDisPiantaByIndex(Ents.GetCount())
            Assert.Equal(10.0, l.VertexCoords(2).x, 6)
            Assert.Equal(0.0, l.VertexCoords(2).y, 6)
        End Sub
    End Class

End Namespace

Imports Xunit
Imports CubeOffice
Imports CubeOfficeAppCore

Namespace Jobs

    ' The edit commands typed on the command line, each followed by undo.
    <Collection("rito"), Trait("Category", "Rito")>
    Public Class EditJobTests
        Inherits SenzaSnap

        Public Sub New(f As RitoFixture)
            MyBase.New(f)
        End Sub

        ' A left click on the drawing at x,y as the 2D view sends it (zoomed to the limits so it is on screen).
        Private Sub Clic(x As Double, y As Double)
            ' Zooming to the limits first fixes the view, so the screen point worked out next
            ' matches what the view shows when the command reads it; a point outside the current
            ' view would otherwise give pixels outside the window.
            Cmd_zoomli.ZoomLimits()
            Dim r = F.Main.mCAD2DWindow.R2S2D
            ' The pixel goes into ScrClick and the same point is typed as text, so the command
            ' receives both, as a click from the view would give them.
            F.Main.ScrClick = New Point(CInt(r.RealToScreenX(x)), CInt(r.RealToScreenY(y)))
            ' Invariant culture keeps the decimal point a dot: with 21.5, a culture writing 21,5
            ' would add a third comma-separated field to the x,y entry.
            F.Digita(x.ToString(Globalization.CultureInfo.InvariantCulture) & "," & y.ToString(Globalization.CultureInfo.InvariantCulture))
        End Sub

        ''' <summary>
        ''' Draws one line with the linea command, the empty last entry ending it, and returns the
        ''' entity at the last index of the 1-based list, the one just added; with 7 entities
        ''' before, it returns index 8.
        ''' </summary>
        Private Function Linea(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As CubeDoc.Types.Disegno
            F.Digita("linea", x1 & "," & y1, x2 & "," & y2, "")
            Return Ents.EntDisPiantaByIndex(Ents.GetCount())
        End Function

        ' Starts cmd, picks the entity at x,y and confirms the selection.
        Private Sub Seleziona(cmd As String, x As Double, y As Double)
            F.Digita(cmd)
            Clic(x, y)
            F.Digita("ins")
        End Sub

        ''' <summary>
        ''' The leading empty entry closes whatever command is still waiting for input, so annulla
        ''' runs as a command of its own and takes back the latest undo record.
        ''' </summary>
        Private Sub Annulla()
            F.Digita("", "annulla")
        End Sub

        ''' <summary>
        ''' Collects TextBoxes depth-first: those directly in c come before those inside its child
        ''' containers, so First() on the result gives a top-level box whenever c has one.
        ''' </summary>
        Private Shared Function Campi(c As Control) As IEnumerable(Of TextBox)
            Return c.Controls.OfType(Of TextBox)().Concat(c.Controls.Cast(Of Control)().SelectMany(AddressOf Campi))
        End Function

        ''' <summary>
        ''' Vertex indices start at 1 (1 is the start of a line, 2 its end); both coordinates must
        ''' match to 6 decimal places.
        ''' </summary>
        Private Shared Sub AssertVertice(l As CubeDoc.Types.Disegno, i As Integer, x As Double, y As Double)
            Assert.Equal(x, l.VertexCoords(i).x, 6)
            Assert.Equal(y, l.VertexCoords(i).y, 6)
        End Sub

        <Fact>
        Public Sub SpostaMovesTheSelectedLineAndAnnullaPutsItBack()
            ' Picking at 5,0 hits the middle of the line; moving from 0,0 to 3,4 shifts it by
            ' (3,4), so the end at 10,0 goes to 13,4.
            Dim l = Linea(0, 0, 10, 0)
            Seleziona("sposta", 5, 0)
            F.Digita("0,0", "3,4")
            AssertVertice(l, 2, 13, 4)
            Annulla()
            ' After the undo the entity is read again by index rather than through l, and l is
            ' fetched again below, so the checks run on what the list now holds.
            AssertVertice(Ents.EntDisPiantaByIndex(Ents.GetCount()), 2, 10, 0)

            ' With a survey point in the selection, Yes moves it too, under an undo record of its own.
            Dim pt = var_global.getActiveDocument().GetPuntiTopo().AddNewPoint("EJM")
            pt.AddFixedCoords(True, 2, -8, 0)
            l = Ents.EntDisPiantaByIndex(Ents.GetCount())
            ' Clicking 5,0 and then 2,-8 puts both the line and the survey point in the selection
            ' before ins confirms it.
            F.Digita("sposta") : Clic(5, 0) : Clic(2, -8)
            F.Digita("ins", "0,0")
            ' The answer is queued before the second point is typed, so it is ready for the
            ' question the move raises about the selected point.
            Rispondi("Yes")
            F.Digita("3,4")
            AssertVertice(l, 2, 13, 4)
            ' The point at 2,-8 gets the same (3,4) shift: 2+3 = 5 and -8+4 = -4.
            Assert.Equal(5.0, pt.Pos.x, 6)
            Assert.Equal(-4.0, pt.Pos.y, 6)
            ' The point's undo record is on top: the first undo brings it back to -8 and leaves
            ' the line moved, the second brings the line back to 10,0.
            Annulla()
            Assert.Equal(-8.0, pt.Pos.y, 6)
            AssertVertice(l, 2, 13, 4)
            Annulla()
            AssertVertice(l, 2, 10, 0)
        End Sub

        <Fact>
        Public Sub CopiaRuotaScalaSpecchioAndTheirUndo()
            Dim l = Linea(0, 20, 10, 20)
            Dim n = Ents.GetCount()
            Seleziona("copia", 5, 20)
            ' Base 0,0 with two target points makes two copies, shifted by (0,5) and (0,8), so the
            ' end at 10,20 lands on 10,25 and 10,28 while the original stays.
            F.Digita("0,0", "0,5", "0,8")
            Assert.Equal(n + 2, Ents.GetCount())
            AssertVertice(Ents.EntDisPiantaByIndex(n + 1), 2, 10, 25)
            AssertVertice(Ents.EntDisPiantaByIndex(n + 2), 2, 10, 28)
            AssertVertice(l, 2, 10, 20)
            ' Each copy has its own undo record: one undo removes one copy, the second removes the
            ' other.
            Annulla()
            Assert.Equal(n + 1, Ents.GetCount())
            Annulla()
            Assert.Equal(n, Ents.GetCount())
            AssertVertice(l, 2, 10, 20)

            Seleziona("ruota", 5, 20)
            ' Rotating about 0,20 carries the far end, 10 units right of the centre, to 10 units
            ' below it at 0,10.
            F.Digita("0,20", "10,20")
            ' The rotated line keeps the slot of the original, index n.
            l = Ents.EntDisPiantaByIndex(n)
            AssertVertice(l, 2, 0, 10)
            Annulla()
            AssertVertice(Ents.EntDisPiantaByIndex(n), 2, 10, 20)

            Seleziona("scala", 5, 20)
            ' Scaling from 0,20 by 2 doubles the end's distance from the base: 10,20 goes to
            ' 0+2*10, 20, that is 20,20.
            F.Digita("0,20", "2")
            AssertVertice(Ents.EntDisPiantaByIndex(n), 2, 20, 20)
            Annulla()
            AssertVertice(Ents.EntDisPiantaByIndex(n), 2, 10, 20)

            Seleziona("specchio", 5, 20)
            ' The axis through 0,0 and 0,10 is the y axis, so the mirror of 10,20 is -10,20; it is
            ' added as a new last entity, and the original stays at index n, as the count falling
            ' back to n after undo shows.
            F.Digita("0,0", "0,10")
            AssertVertice(Ents.EntDisPiantaByIndex(Ents.GetCount()), 2, -10, 20)
            Annulla()
            Assert.Equal(n, Ents.GetCount())
            AssertVertice(Ents.EntDisPiantaByIndex(n), 2, 10, 20)
        End Sub

        <Fact>
        Public Sub CancellaRemovesTheLineAndAnnullaRestoresIt()
            Linea(0, 40, 10, 40)
            Dim n = Ents.GetCount()
            Seleziona("cancella", 5, 40)
            ' A deleted entity keeps its slot in the list with EntityType 0, so the count does not
            ' drop and index n still reaches it for the undo check.
            Assert.Equal(0, CInt(Ents.EntDisPiantaByIndex(n).EntityType))
            Annulla()
            Assert.Equal(CubeDoc.Types.EntityTypeEnum.Linea, Ents.EntDisPiantaByIndex(n).EntityType)
            AssertVertice(Ents.EntDisPiantaByIndex(n), 1, 0, 40)

            ' A survey point with nothing depending on it goes without a question, and comes back unselected.
            Dim pt = var_global.getActiveDocument().GetPuntiTopo().AddNewPoint("EJC")
            pt.AddFixedCoords(True, 20, 40, 0)
            ' The point at 20,40 is picked on its own, and no answer is queued for cancella.
            Seleziona("cancella", 20, 40)
            Assert.True(pt.IsDeleted())
            Annulla()
            Assert.False(pt.IsDeleted())
            Assert.False(pt.Sel)
        End Sub

        <Fact>
        Public Sub RaggruppaSeparaOrdineEsplodiAndTheirUndo()
            Dim a = Linea(0, 60, 10, 60), b = Linea(0, 62, 10, 62)
            Dim n = Ents.GetCount()
            F.Digita("raggruppa")
            ' Both lines are clicked before the selection is confirmed; the OK is queued for a
            ' message raised on the way.
            Clic(5, 60) : Clic(5, 62)
            Rispondi("OK")
            F.Digita("ins", "")
            ' A nonzero NumBlocco shared by both lines marks the new group.
            Dim gruppo = a.NumBlocco
            Assert.NotEqual(0, CInt(gruppo))
            Assert.Equal(gruppo, b.NumBlocco)
            Seleziona("separa", 5, 60)
            Assert.Equal(0, CInt(a.NumBlocco))
            Annulla()
            ' a is at n-1 and b at n, since a was drawn first; the first undo takes back separa
            ' and restores the group number, the second takes back raggruppa and leaves 0.
            Assert.Equal(gruppo, Ents.EntDisPiantaByIndex(n - 1).NumBlocco)
            Annulla()
            Assert.Equal(0, CInt(Ents.EntDisPiantaByIndex(n - 1).NumBlocco))

            a = Ents.EntDisPiantaByIndex(n - 1)
            Seleziona("ordinedispr", 5, 60)
            ' ordinedispr moves the entity to the last index, shifting b down to n-1, and
            ' ordinedisse moves it to index 1; each undo puts it back at n-1. Assert.Same checks
            ' the very object, not an equal one.
            Assert.Same(a, Ents.EntDisPiantaByIndex(n))
            Annulla()
            Assert.Same(a, Ents.EntDisPiantaByIndex(n - 1))
            Seleziona("ordinedisse", 5, 60)
            Assert.Same(a, Ents.EntDisPiantaByIndex(1))
            Annulla()
            Assert.Same(a, Ents.EntDisPiantaByIndex(n - 1))

            ' Three vertices make a polyline of two segments.
            F.Digita("polilinea", "0,66", "10,66", "10,70", "f", "")
            n = Ents.GetCount()
            Seleziona("esplodi", 5, 66)
            ' One line per segment is added after the polyline's own slot, which stays counted:
            ' n+2, the second ending at 10,70.
            Assert.Equal(n + 2, Ents.GetCount())
            AssertVertice(Ents.EntDisPiantaByIndex(n + 2), 2, 10, 70)
            Annulla()
            Assert.Equal(n, Ents.GetCount())
        End Sub

        <Fact>
        Public Sub TagliaEstendiSpezzaRaccordaAndTheirUndo()
            Linea(5, 80, 5, 90)
            Dim t = Linea(0, 85, 10, 85)
            ' 5,88 picks the vertical line at x=5 as the cutting edge; 8,85 picks t on its right,
            ' so that part is cut away and t now ends on the edge at 5,85.
            F.Digita("taglia") : Clic(5, 88) : Clic(8, 85) : F.Digita("")
            AssertVertice(t, 2, 5, 85)
            Annulla()
            AssertVertice(t, 2, 10, 85)

            Linea(20, 80, 20, 90)
            Dim e = Linea(12, 85, 15, 85)
            ' The line at x=20 is the boundary, confirmed with ins; picking at 14,85 is nearer the
            ' end at 15,85, which is the one stretched to the boundary at 20,85.
            F.Digita("estendi") : Clic(20, 88) : Clic(14, 85) : F.Digita("ins", "")
            AssertVertice(e, 2, 20, 85)
            Annulla()
            AssertVertice(e, 2, 15, 85)

            Dim s = Linea(25, 85, 35, 85)
            Dim n = Ents.GetCount()
            ' The click picks s, then the two typed points bound the gap: s keeps 25 to 28 and a
            ' new line from 31 to 35 is added.
            F.Digita("spezza") : Clic(28, 85) : F.Digita("28,85", "31,85", "")
            AssertVertice(s, 2, 28, 85)
            AssertVertice(Ents.EntDisPiantaByIndex(n + 1), 1, 31, 85)
            Annulla()
            Assert.Equal(n, Ents.GetCount())
            AssertVertice(s, 2, 35, 85)

            Dim a = Linea(40, 80, 50, 80), b = Linea(50, 80, 50, 90)
            n = Ents.GetCount()
            ' a is picked at 45,80 and b at 50,85, both ending at the corner 50,80; a radius of 2
            ' pulls each end back by 2, to 48,80 and 50,82, and the arc between them is the one
            ' new entity.
            F.Digita("raccorda") : Clic(45, 80) : Clic(50, 85) : F.Digita("2", "")
            Assert.Equal(n + 1, Ents.GetCount())
            AssertVertice(a, 2, 48, 80)
            AssertVertice(b, 2, 50, 82)
            Annulla()
            Assert.Equal(n, Ents.GetCount())
            AssertVertice(a, 2, 50, 80)
        End Sub

        <Fact>
        Public Sub OffsetAllineaCimaAndTheirUndo()
            Linea(0, 100, 10, 100)
            Dim n = Ents.GetCount()
            ' Distance 2 on the side of 5,105, above the line at y=100, so the copy runs along
            ' y=102.
            F.Digita("offset", "2") : Clic(5, 100) : F.Digita("5,105", "")
            Assert.Equal(n + 1, Ents.GetCount())
            AssertVertice(Ents.EntDisPiantaByIndex(n + 1), 2, 10, 102)
            Annulla()
            Assert.Equal(n, Ents.GetCount())

            Dim l = Linea(0, 110, 10, 110)
            Seleziona("allinea", 5, 110)
            ' Source 0,110 goes to 0,120 and source 10,110 to 0,130: the horizontal line of length
            ' 10 is turned upright and moved, with both pairs 10 apart so its length is kept.
            F.Digita("0,110", "0,120", "10,110", "0,130", "")
            AssertVertice(l, 1, 0, 120)
            AssertVertice(l, 2, 0, 130)
            Annulla()
            AssertVertice(l, 2, 10, 110)

            Dim a = Linea(0, 140, 8, 140)
            Linea(10, 142, 10, 150)
            ' The two lines do not meet, since a stops at x=8 and the other starts at y=142; cima
            ' stretches a to where their extensions cross, 10,140.
            F.Digita("cima") : Clic(4, 140) : Clic(10, 146) : F.Digita("")
            AssertVertice(a, 2, 10, 140)
            Annulla()
            AssertVertice(a, 2, 8, 140)
        End Sub

        <Fact>
        Public Sub ProprietaThenCopiapropWithUndo()
            Dim a = Linea(0, 160, 10, 160), b = Linea(0, 164, 10, 164)
            Dim prima = b.Colore
            F.Digita("proprieta") : Clic(5, 160)
            ' When frm_prop opens, the first text box Campi finds gets 5, which becomes a's colour
            ' once ins confirms.
            Compila(Of frm_prop)(Sub(fm) Campi(fm).First().Text = "5")
            F.Digita("ins")
            Assert.Equal(5, CInt(a.Colore))
            ' VarCmdS 0 shows the command has finished and no step is waiting.
            Assert.Equal(0, F.Main.CmdIS.VarCmdS)

            ' a, picked first, is the source and b the target; ins confirms the target and the
            ' empty entry ends the command.
            F.Digita("copiaprop") : Clic(5, 160) : Clic(5, 164) : F.Digita("ins", "")
            Assert.Equal(5, CInt(b.Colore))
            Annulla()
            ' prima, read before any change, is the colour the undo must bring back.
            Assert.Equal(prima, b.Colore)
        End Sub

        <Fact>
        Public Sub ContautomBuildsTheBoundaryAndSelinterniSelectsThePointsInside()
            Dim doc = var_global.getActiveDocument()
            Dim dentro = doc.GetPuntiTopo().AddNewPoint("EJ1"), fuori = doc.GetPuntiTopo().AddNewPoint("EJ2")
            dentro.AddFixedCoords(True, 5, 205, 0)
            fuori.AddFixedCoords(True, 25, 205, 0)
            ' Four lines close the square 0..10 by 200..210, which holds 5,205 and not 25,205.
            Linea(0, 200, 10, 200) : Linea(10, 200, 10, 210) : Linea(10, 210, 0, 210)
            Dim l = Linea(0, 210, 0, 200), strato = l.Layer
            Dim n = doc.GetContorni().GetCount()
            ' Yes is queued for the command's question, and frm_PropCont is left as it opens.
            Rispondi("Yes")
            Compila(Of frm_PropCont)(Sub(fm) Return)
            F.Digita("contautom", "5,205")
            Dim c = doc.GetContorni().ContornoByIndex(n + 1)
            Assert.Equal(n + 1, doc.GetContorni().GetCount())
            ' NumV 5 is the four corners plus the first one repeated to close the boundary.
            Assert.Equal(5, CInt(c.NumV))
            Assert.False(doc.GetLayers().LayerByIndex(l.Layer).Visibile)
            ' The lines used end on a hidden layer; two undo records take the job back, after
            ' which l is again on its original layer strato.
            Annulla() : Annulla()
            Assert.Equal(strato, l.Layer)

            ' The boundary picked (as in the project tree) before the command, which then starts at its second step.
            c.Sel = True
            F.Digita("selinterni")
            ' Only the point inside the picked boundary is selected: 5,205 lies in the square,
            ' 25,205 does not.
            Assert.True(dentro.Sel)
            Assert.False(fuori.Sel)
            F.Digita("")
            ' The selection is cleared so the survey point does not stay selected for later
            ' commands on this document.
            doc.GetPuntiTopo().UnselectAll()
        End Sub

        <Fact>
        Public Sub WrongAnswersAreRefusedAndTheStepKept()
            Dim l = Linea(0, 180, 10, 180)
            ' Confirming an empty selection warns and goes back to selecting.
            F.Digita("sposta")
            Rispondi("OK")
            ' VarCmdS 1 is the selection step, where the command stays after the warning.
            F.Digita("ins")
            Assert.Equal(1, F.Main.CmdIS.VarCmdS)
            ' A negative scale factor warns and waits for another factor.
            F.Digita("", "scala") : Clic(5, 180) : F.Digita("ins", "0,180")
            Rispondi("OK")
            F.Digita("-2")
            ' Step 4, the factor prompt, is kept after -2, and the line is unchanged.
            Assert.Equal(4, F.Main.CmdIS.VarCmdS)
            AssertVertice(l, 2, 10, 180)
            ' A fillet radius of zero warns and keeps both lines picked for another radius.
            Linea(10, 180, 10, 190)
            ' The new line meets l at the corner 10,180; l is picked at 5,180 and the new one at
            ' 10,185.
            F.Digita("", "raccorda") : Clic(5, 180) : Clic(10, 185)
            Rispondi("OK")
            F.Digita("0")
            ' Step 3 is the radius prompt, and l keeps its end at 10,180.
            Assert.Equal(3, F.Main.CmdIS.VarCmdS)
            AssertVertice(l, 2, 10, 180)
            ' The empty entry ends raccorda so no command is left open.
            F.Digita("")
        End Sub

        <Fact>
        Public Sub CopiaserieTakesRowsAndColumnsAsItsPromptsAskThem()
            Linea(30, 10, 40, 10)
            Dim n = Ents.GetCount()
            Seleziona("copiaserie", 35, 10)
            ' Base 0,0 to 0,20 moves the first copy up from y=10 to y=30.
            F.Digita("0,0", "0,20")
            ' Each answer as its prompt reads: 2 rows 10 apart, 3 columns 5 apart.
            For i = 1 To 4
                Dim p = F.Main.LblIstruz.Text
                ' The answer is chosen from the prompt text, so the test holds whatever order the
                ' four prompts come in: a count prompt gets 2 or 3, a spacing prompt 10 or 5.
                F.Digita(If(p.Contains("Numero"), If(p.Contains("righe"), "2", "3"), If(p.Contains("righe"), "10", "5")))
            Next
            ' Six copies, 2 rows by 3 columns, start from the shifted place 30,30 and fill a row
            ' before the next: n+1 to n+3 start at x 30, 35, 40 on y 30, and n+4 begins the second
            ' row at 30,40.
            Assert.Equal(n + 6, Ents.GetCount())
            AssertVertice(Ents.EntDisPiantaByIndex(n + 3), 1, 40, 30)
            AssertVertice(Ents.EntDisPiantaByIndex(n + 4), 1, 30, 40)
            Annulla()
            Assert.Equal(n, Ents.GetCount())
        End Sub

        <Fact>
        Public Sub EsplodiTurnsA3DFaceIntoItsThreeEdges()
            F.Digita("faccia3d", "16,46", "20,46", "20,50")
            Dim n = Ents.GetCount()
            ' VertexCoords starts at index 0 while vertices count from 1, so Skip(1) leaves the
            ' face's corners at v(0), v(1), v(2).
            Dim v = Ents.EntDisPiantaByIndex(n).VertexCoords.Skip(1).ToArray()
            Seleziona("esplodi", 18, 46)
            Assert.Equal(n + 3, Ents.GetCount())
            For k = 0 To 2
                ' Edge k runs from corner k to corner k+1; Mod 3 wraps the last edge, k=2, back to
                ' v(0), closing the triangle.
                AssertVertice(Ents.EntDisPiantaByIndex(n + 1 + k), 1, v(k).x, v(k).y)
                AssertVertice(Ents.EntDisPiantaByIndex(n + 1 + k), 2, v((k + 1) Mod 3).x, v((k + 1) Mod 3).y)
            Next
            Annulla()
            Assert.Equal(n, Ents.GetCount())
        End Sub

        <Fact>
        Public Sub AllineaLeavesTheUnselectedSurveyPointsWhereTheyAre()
            Dim l = Linea(15, 64, 25, 64)
            Dim dentro = Doc.GetPuntiTopo().AddNewPoint("EJA1"), fuori = Doc.GetPuntiTopo().AddNewPoint("EJA2")
            dentro.AddFixedCoords(True, 20, 67, 0)
            fuori.AddFixedCoords(True, 27, 74, 0)
            ' The line and the point at 20,67 are picked; the point at 27,74 is not.
            F.Digita("allinea") : Clic(20, 64) : Clic(20, 67)
            F.Digita("ins")
            Using Rispondi("Yes", "OK")
                ' Source points 15,64 and 25,64 go to 16,66 and 26,66, with the same length and
                ' direction, so a pure shift of (1,2).
                F.Digita("15,64", "16,66", "25,64", "26,66", "")
            End Using
            AssertVertice(l, 2, 26, 66)
            ' The selected point shifts too, 20,67 becoming 21,69, while the unselected one stays
            ' at 27,74.
            Assert.Equal(21.0, dentro.Pos.x, 6)
            Assert.Equal(69.0, dentro.Pos.y, 6)
            Assert.Equal(27.0, fuori.Pos.x, 6)
            Assert.Equal(74.0, fuori.Pos.y, 6)
            ' Two undo records, one for the point and one for the line.
            Annulla() : Annulla()
            AssertVertice(l, 2, 25, 64)
        End Sub

        <Fact>
        Public Sub TagliaKeepsTheWholeTailOfAPolylinePickedBeforeTheCut()
            Linea(24, 50, 24, 60)
            ' Vertices 15,52, 20,52, 20,56, 28,56, 28,60; only the segment from 20,56 to 28,56
            ' crosses the cut line x=24, at 24,56.
            F.Digita("polilinea", "15,52", "20,52", "20,56", "28,56", "28,60", "f", "")
            Dim p = Ents.EntDisPiantaByIndex(Ents.GetCount())
            ' The click at 21.5,56 lies left of the cut, on the side of the first vertex; that
            ' part goes and the tail from 24,56 on is kept whole.
            F.Digita("taglia") : Clic(24, 51) : Clic(21.5, 56) : F.Digita("")
            ' Num 3 is the cut point 24,56 and the two tail vertices 28,56 and 28,60.
            Assert.Equal(3, p.Num)
            AssertVertice(p, 1, 24, 56)
            AssertVertice(p, 2, 28, 56)
            AssertVertice(p, 3, 28, 60)
            Annulla()
            ' After undo the last entity has its 5 vertices again, ending at 28,60.
            AssertVertice(Ents.EntDisPiantaByIndex(Ents.GetCount()), 5, 28, 60)
        End Sub

        ' A closed polyline repeats its first vertex at the end: removing the last picked vertex keeps it closed.
        <Fact>
        Public Sub RimverticeSullUltimoVerticePiccatoLasciaChiusaLaPolilinea()
            ' Four corners, closed with c.
            F.Digita("polilinea", "30,130", "40,130", "40,140", "30,140", "c")
            Dim l = Ents.EntDisPiantaByIndex(Ents.GetCount())
            F.Digita("rimvertice")
            ' 35,130 picks the polyline, 30,140 its last corner as the vertex to remove.
            Clic(35, 130)
            Clic(30, 140)
            ' The count drops to 4, the three corners left plus the repeated first one, and Flags
            ' is checked against 1.
            Assert.Equal(4, l.Num)
            Assert.Equal(1S, l.Flags)
            F.Digita("")
        End Sub
    End Class

End Namespace

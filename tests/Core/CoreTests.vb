Imports Xunit
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.CmdInputState
Imports W = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum

Namespace Core
    Public Class CoreTests

        ' ClsCmd.EseguiComandoInviato as InviaComando's Case Else calls it.
        Private Shared Function Invia(ByVal testo As String, ByVal cmd As CmdInputStateHolder, ByRef prompt As String, ByRef isc As Short) As Boolean
            ' Every call runs as if typed in the 2D CAD window; the flags and numVC are local
            ' throwaways, and the tests read only what the call writes back into the holder,
            ' prompt and isc.
            Dim inizia, aspetta As Boolean
            Dim numVC As Integer = 5
            Return New ClsCmd().EseguiComandoInviato(W.wndCAD2D, testo, cmd.VarCmdP, prompt, cmd.VarCmdS, cmd.VarCmdOpDef, cmd.CmdTrasp, isc, inizia, aspetta, numVC)
        End Function

        <Fact>
        Public Sub TypedMoveGoesThroughCmdIS()
            Dim cmd As New CmdInputStateHolder("test")
            Dim prompt As String = "", isc As Short
            ' The command's own name on a fresh holder starts it: the call returns True and fills
            ' step 1, the default option, isc and the prompt checked below.
            Assert.True(Invia(ClsCmd.GetCmdName(1105), cmd, prompt, isc))
            Assert.Equal(ClsCmd.GetCmdName(1105), cmd.VarCmdP)
            Assert.Equal(1, cmd.VarCmdS)
            Assert.Equal(ClsCmd.GetCmdName(601), cmd.VarCmdOpDef)
            Assert.Equal(3S, isc)
            Assert.Equal(MsgLoaderImp.GetMsg(1151), prompt)

            ' INS moves it to step 2; a transparent zoom window keeps it aside and gives it back.
            cmd.VarCmdS += 1
            ' StdToMem snapshots the running command, now at step 2, before the transparent
            ' command overwrites every field.
            cmd.StdToMem()
            cmd.VarCmdP = ClsCmd.GetCmdName(1089) : cmd.VarCmdS = 1 : cmd.VarCmdOpDef = "" : cmd.CmdTrasp = True
            ' MemToStd brings the snapshot back whole, so the transparent command's CmdTrasp =
            ' True does not survive the restore.
            cmd.MemToStd()
            Assert.Equal(ClsCmd.GetCmdName(1105), cmd.VarCmdP)
            Assert.Equal(2, cmd.VarCmdS)
            Assert.Equal(ClsCmd.GetCmdName(601), cmd.VarCmdOpDef)
            Assert.False(cmd.CmdTrasp)
        End Sub

        <Fact>
        Public Sub InputThatNamesNoCommandIsLeftToTheRunningOne()
            Dim cmd As New CmdInputStateHolder("test")
            Dim prompt As String = "", isc As Short
            Invia(ClsCmd.GetCmdName(24), cmd, prompt, isc)
            cmd.VarCmdS = 2
            ' Coordinate text names no command, so the call returns False and neither the running
            ' command nor its step changes.
            Assert.False(Invia("10,20", cmd, prompt, isc))
            Assert.Equal(ClsCmd.GetCmdName(24), cmd.VarCmdP)
            Assert.Equal(2, cmd.VarCmdS)
        End Sub

        <Fact>
        Public Sub OtherNameOfACommandBecomesItsVarCmdP()
            ' selectPoly tells the closed profile from the open one by VarCmdP.
            Dim cmd As New CmdInputStateHolder("test")
            Dim prompt As String = "", isc As Short
            ' The text comes from the message table, not from GetCmdName, and is stored as it is
            ' in VarCmdP.
            Assert.True(Invia(MsgLoaderImp.GetMsg(2609), cmd, prompt, isc))
            Assert.Equal(MsgLoaderImp.GetMsg(2609), cmd.VarCmdP)
        End Sub

        <Fact>
        Public Sub CommandsAreValidOnlyInTheirWindows()
            Dim c As New ClsCmd
            ' The same name passes in the 2D CAD window and fails in the 3D one, and the fieldbook
            ' window refuses a command name but accepts plain coordinates.
            Assert.True(c.ComandoValido(W.wndCAD2D, ClsCmd.GetCmdName(890)))
            Assert.False(c.ComandoValido(W.wndCAD3D, ClsCmd.GetCmdName(890)))
            Assert.False(c.ComandoValido(W.wndFBOOK, ClsCmd.GetCmdName(24)))
            Assert.True(c.ComandoValido(W.wndFBOOK, "10,20"))
            Assert.False(ClsCmd.ComandoAttivo(" "))
        End Sub

        ' A document with n two-vertex lines, entity i from (i,0) to (i,1).
        Private Shared Function Documento(ByVal n As Integer) As CubeEntDisPianta
            ' Replaces the globally active document; the undo object takes no document argument,
            ' so these tests rely on the entities being those of the active document.
            var_global.createAndActivateDocument(New CubeDocument.CreateCubeDocumentOptions With {.createLayer0 = True})
            Dim ents As CubeEntDisPianta = var_global.getActiveDocument().GetEntDisPianta()
            For i As Integer = 1 To n
                Dim d As Disegno = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.T_PLINE)
                d.SetVertexCount(2)
                ' Giving entity i the x value i lets the reorder test read the order back from the
                ' first vertex.
                d.set_VertexCoords(1, New co3d(i, 0, 0))
                d.set_VertexCoords(2, New co3d(i, 1, 0))
            Next
            Return ents
        End Function

        <Fact>
        Public Sub LineRecordIsUndone()
            ' The record Cmd_line writes before adding a segment: code 1, window, count before.
            Dim ents As CubeEntDisPianta = Documento(2)
            ' Called before writing each record; the header fields below are written in a fixed
            ' order and width: Short code, Short window, then the count.
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(1S)
            var_global.MemUndo.Write(CShort(W.wndCAD2D))
            var_global.MemUndo.Write(ents.GetCount)
            var_global.MemUndo.Close()
            ' The guarded action happens after the record is closed, raising the count from 2 to
            ' 3; the undo cuts it back to the recorded 2.
            ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.T_PLINE)

            Dim u As New undo
            u.annulla_azione()
            Assert.Equal(2, ents.GetCount)
            Assert.Equal(CType(0, undo.UndoCodeEnum), u.LastCodeUndo().code)
        End Sub

        <Fact>
        Public Sub MovedEntityComesBack()
            ' Code 3 with one record laid out as rito.MemorizzaDatiUndoCAD writes it.
            Dim ents As CubeEntDisPianta = Documento(1)
            Dim d As Disegno = ents.EntDisPiantaByIndex(1)
            d.Colore = 5
            var_global.ReindirFileUndo()
            With var_global.MemUndo
                .Write(3S) : .Write(CShort(W.wndCAD2D)) : .Write(1)
                ' Each record starts with the entity's index, then its attributes; order and types
                ' must match what the restore reads, since the values are written one after
                ' another with no names.
                .Write(1) : .Write(CShort(d.EntityType)) : .Write(d.Colore) : .Write(d.Flags) : .Write(d.Layer)
                .Write(d.Num) : .Write(d.NumBlocco) : .Write(d.Spessore) : .Write(d.TipoLin) : .Write(d.Stri) : .Write(d.StriNomi)
                .Write(d.GetVertexCount)
                ' The loop runs from slot 0 through GetVertexCount, so count + 1 coordinate
                ' triples follow the count.
                For j As Integer = 0 To d.GetVertexCount
                    .Write(d.get_VertexCoords(j).x) : .Write(d.get_VertexCoords(j).y) : .Write(d.get_VertexCoords(j).z)
                Next
                .Close()
            End With
            d.TranslateVertices(10, 0, 0)
            d.Colore = 2
            ' With a code 3 record on top, StringaAnnulla gives GetCmdName(1105), the name the
            ' typed-move test starts.
            Assert.Equal(ClsCmd.GetCmdName(1105), New ClsCmd().StringaAnnulla())

            Call New undo().annulla_azione()
            Assert.Equal(1.0, d.get_VertexCoords(1).x)
            Assert.Equal(5, d.Colore)
        End Sub

        <Fact>
        Public Sub ReorderIsUndoneBackwards()
            ' Cmd_backorder with 2 and 3 selected swaps (2,1) then (3,2): order 2,3,1.
            Dim ents As CubeEntDisPianta = Documento(3)
            var_global.ReindirFileUndo()
            With var_global.MemUndo
                ' Code 28 record: pair count 2, then the swapped index pairs (2,1) and (3,2) in
                ' the order they were applied.
                .Write(28S) : .Write(CShort(W.wndCAD2D)) : .Write(2) : .Write(2) : .Write(1) : .Write(3) : .Write(2)
                .Close()
            End With
            ents.SwapEntities(2, 1)
            ents.SwapEntities(3, 2)

            ' Undo must replay the pairs backwards: from 2,3,1, swapping (3,2) gives 2,1,3 and
            ' then (2,1) gives 1,2,3; replaying forwards would end at 3,1,2.
            Call New undo().annulla_azione()
            For i As Integer = 1 To 3
                Assert.Equal(CDbl(i), ents.EntDisPiantaByIndex(i).get_VertexCoords(1).x)
            Next
        End Sub

    End Class
End Namespace

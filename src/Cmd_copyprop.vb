' Copies display properties from one chosen CAD entity onto a set of other selected entities, as a
' three-state command driven by CmdIS.VarCmdS and the text of each input. State 1 picks the source
' and keeps its index in LocalVarInteger(0). State 2 hands inputs to the shared selection routine.
' State 3, on the confirm text, writes an undo record, copies properties for each
' source-and-target type pair, and resets the command. Which properties move depends on both
' entity types: most pairs get layer and colour, many also get thickness and line type, and
' several same-type pairs also copy vertex data or names and rebuild the target.
Imports CubeDoc
Imports AppShared
Imports AppSharedCS
Imports CubeOfficeAppCore

Class Cmd_copyprop
    Inherits CmdBaseClass

    ''' <summary>
    ''' Called once per command input, with StriCmd holding the typed or clicked input. Progress
    ''' between calls lives in CmdIS.VarCmdS and LocalVarInteger(0), not in locals, so each call
    ''' depends on that shared state being left as the previous call set it.
    ''' </summary>
    Public Shared Sub CopiaPropCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim i As Integer
        Dim z As Short
        Dim idEnt As Integer
        Dim idVert As Integer
        Dim punto As CubeDoc.Types.co3d = Nothing
        '----------------------------------------------
        Dim Doc As CubeDoc.CubeDocument
            Doc = var_global.getActiveDocument()
        ' pt is fetched on every call but used only at the very end of state 3, to clear the point
        ' selection it holds.
        Dim pt As CubePuntiTopo = Doc.GetPuntiTopo()
        If CmdIS.VarCmdS = 1 Then
            ' The picked entity's index comes back through idEnt. When that index is 0 or less,
            ' nothing happens and the state stays at 1, so the user can pick again.
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, z, idEnt, idVert, punto) Then
                If idEnt > 0 Then
                    ' LocalVarInteger(0) is the only link between this pick and state 3, which
                    ' reads it back to fetch the source entity.
                    LocalVarInteger(0) = idEnt
                    ' evidenziazione dell'oggetto selezionato
                    entGrafiche.EntDisPiantaByIndex(idEnt).Sel = True
                    EvidenziaSelezione.Evidenzia(DimFontTB, CmdIS)
                    ' Moving to state 2 and setting the default option makes later inputs go to
                    ' target selection, with the confirm text ready as the default.
                    CmdIS.VarCmdS = 2
                    SetLblIstruz(MsgLoader.GetMsg(1764)) '1764  "Seleziona entità da cui copiare proprieta' (INS=Fine)") 
                    CmdIS.VarCmdOpDef = MsgLoader.GetMsg(601) '''INS

                End If
            End If
        Else

            ' In state 2 every input goes to SelezionaSoloCAD. The apply step runs only when the
            ' state is 3 and the input equals the same message text set as the default option in
            ' state 1.
            If CmdIS.VarCmdS = 2 Then
                SelezionaSoloCAD(StriCmd, entGrafiche, 0)
            ElseIf CmdIS.VarCmdS = 3 And StriCmd = MsgLoader.GetMsg(601) Then ''INS
                ' evidenziazione dell'oggetto selezionato
                Dim appEnt As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
                ' The source was flagged as selected in state 1 for highlighting. Clearing that
                ' flag before the loop keeps the source out of the targets, so it is neither
                ' copied onto itself nor recorded for undo.
                appEnt.Sel = False
                ' ====================================================
                ' predispone il file di Undo
                ' ====================================================
                    ' Undo header: a Short operation code (37), then ThpFinCAD as a Short, then a
                    ' 4-byte slot. If Write emits two bytes per Short, the slot starts at offset
                    ' 4, which is where the closing block seeks back to. Changing the header sizes
                    ' means changing that offset too.
                    var_global.ReindirFileUndo()
                    var_global.MemUndo.Write(CShort(37))
                    var_global.MemUndo.Write(CShort(ThpFinCAD))          ' salva ThpFinCAD
                    var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)          ' salta ThpIniCAD
                ' ====================================================
                Dim idEntUndo As Integer = 0
                ' The loop takes entity indices from 1 to GetCount inclusive, the same indexing
                ' used for the source index stored in state 1.
                Dim cntEnt As Integer = entGrafiche.GetCount()
                For i = 1 To cntEnt
                    Dim e As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                    ' Only entities still flagged as selected are touched. Each one is recorded
                    ' for undo before any property is overwritten, and each is then deselected,
                    ' even when no case below matches. For example, a source of type 2 or 6 has no
                    ' outer case, so its targets change in nothing but their selection.
                    If e.Sel = True Then
                        ' ====================================================
                        ' memorizza le entita da modificare
                        ' ====================================================
                        MemorizzaDatiUndoCAD(idEntUndo, e, i)
                        ' =========================================
                        Select Case appEnt.EntityType
                            ' Sources of type 1, 3, 4, 5, 8 and 9 share one rule set. General-list
                            ' targets get layer, colour, thickness and line type; hatches (7) get
                            ' all of these except line type; type 10 gets only layer and colour;
                            ' types 12 and 14 get layer, colour and thickness. Of these sources,
                            ' only type 1 also covers a type 0 target.
                            Case 1
                                Select Case e.EntityType
                                    ' Target types that no inner case lists, such as 2 and 6, keep
                                    ' every property whatever the source is.
                                    Case 1, 3, 4, 5, 8, 9, 11, 13, 15
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                    Case 7 ' HatchEntity
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    Case 10
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                    ' With a type 1 source, targets of type 0, 12 and 14 get
                                    ' layer, colour and thickness.
                                    Case 0, 12, 14
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                End Select
                            ' Same rules as a type 1 source, except that a type 0 target is left
                            ' unchanged.
                            Case 3
                                Select Case e.EntityType
                                    Case 1, 3, 4, 5, 8, 9, 11, 13, 15
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                    Case 7 ' HatchEntity
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    Case 10
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                    Case 12, 14
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                End Select
                            ' Same rules as a type 3 source.
                            Case 4
                                Select Case e.EntityType
                                    Case 1, 3, 4, 5, 8, 9, 11, 13, 15
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                    Case 7 ' HatchEntity
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    Case 10
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                    Case 12, 14
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                End Select
                            ' Same rules as a type 3 source.
                            Case 5
                                Select Case e.EntityType
                                    Case 1, 3, 4, 5, 8, 9, 11, 13, 15
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                    Case 7 ' HatchEntity
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    Case 10
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                    Case 12, 14
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                End Select
                            ' With a hatch source, none of the targets in the first list
                            ' receive the line type.
                            Case 7 ' HatchEntity
                                Select Case e.EntityType
                                    Case 1, 3, 4, 5, 8, 9, 11, 13, 15
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    ' For a hatch-to-hatch copy, fill data moves only when both
                                    ' hatches have TipoLin above 0. With source TipoLin 3 and
                                    ' target 2, line type, Flags and vertex 0 are copied and the
                                    ' fill is regenerated. With both at 0 or below, Flags and
                                    ' vertex 0 are copied without regeneration. With source 3 and
                                    ' target 0, only layer, colour and thickness change.
                                    Case 7 ' HatchEntity
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        ' The two checks run in sequence, and the second reads
                                        ' e.TipoLin after the first may have set it. The first
                                        ' only ever copies a value above 0, so a target that
                                        ' passed the first check cannot also pass the second.
                                        If e.TipoLin > 0 And appEnt.TipoLin > 0 Then
                                            e.TipoLin = appEnt.TipoLin
                                            e.Flags = appEnt.Flags
                                            e.VertexCoords(0) = appEnt.VertexCoords(0)
                                            ' Runs after the line type, Flags and vertex 0 are
                                            ' copied, so the fill is rebuilt from the new values.
                                            GeneraCampitura(e)
                                        End If
                                        If e.TipoLin <= 0 And appEnt.TipoLin <= 0 Then
                                            e.Flags = appEnt.Flags
                                            e.VertexCoords(0) = appEnt.VertexCoords(0)
                                        End If
                                    Case 10
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                    Case 12, 14
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                End Select
                            ' Same rules as a type 3 source.
                            Case 8
                                Select Case e.EntityType
                                    Case 1, 3, 4, 5, 8, 9, 11, 13, 15
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                    Case 7 ' HatchEntity
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    Case 10
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                    Case 12, 14
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                End Select
                            ' Same rules as a type 3 source.
                            Case 9
                                Select Case e.EntityType
                                    Case 1, 3, 4, 5, 8, 9, 11, 13, 15
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                    Case 7 ' HatchEntity
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    Case 10
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                    Case 12, 14
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                End Select
                            ' A type 10 source gives every other listed type only layer and
                            ' colour, with no thickness or line type. Only another type 10 also
                            ' takes vertex 2 data, thickness, line type, Flags and StriNomi.
                            Case 10
                                Select Case e.EntityType
                                    Case 1, 3, 4, 5, 8, 9, 11, 13, 15
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                    Case 7 ' HatchEntity
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                    Case 10
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        ' Only the x and z components of vertex 2 are copied, so
                                        ' the target's own y for that vertex is kept.
                                        e.SetVertexX(2, appEnt.VertexCoords(2).x)
                                        e.SetVertexZ(2, appEnt.VertexCoords(2).z)
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                        e.Flags = appEnt.Flags
                                        e.StriNomi = appEnt.StriNomi
                                    Case 12, 14
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                End Select
                            ' Types 11 and 13 are left out of the general list here because they
                            ' have their own branches, which also copy vertex data and StriNomi.
                            Case 11
                                Select Case e.EntityType
                                    Case 1, 3, 4, 5, 8, 9, 15
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                    Case 7 ' HatchEntity
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    Case 10
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                    Case 11
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                        ' From the source, only the x of vertex 3 and the whole of
                                        ' vertex 0 are taken; the target's other vertices keep
                                        ' their values.
                                        e.SetVertexX(3, appEnt.VertexCoords(3).x)
                                        e.VertexCoords(0) = appEnt.VertexCoords(0)
                                        e.StriNomi = appEnt.StriNomi
                                    Case 12, 14
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    Case 13
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                        ' For a type 13 target, the x value read from source
                                        ' vertex 3 is written at the target's own vertex Num + 1,
                                        ' so where it lands depends on the target's Num.
                                        e.SetVertexX(e.Num + 1, appEnt.VertexCoords(3).x)
                                        e.VertexCoords(0) = appEnt.VertexCoords(0)
                                        e.StriNomi = appEnt.StriNomi
                                End Select
                            ' A type 12 source passes thickness but no line type to other kinds.
                            ' Only another type 12 receives line type, names and vertex data,
                            ' after which it is rebuilt.
                            Case 12
                                Select Case e.EntityType
                                    Case 1, 3, 4, 5, 8, 9, 11, 13, 15
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    Case 7 ' HatchEntity
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    Case 10
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                    Case 12
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                        e.StriNomi = appEnt.StriNomi
                                        ' The copy takes all of vertex 0, x and y of vertex 10,
                                        ' and y and z of vertex 11. The target's other geometry
                                        ' stays, and the rebuild below then works from this mix of
                                        ' copied and kept values.
                                        e.SetVertexCoords(0, appEnt.VertexCoords(0))
                                        e.SetVertexX(10, appEnt.VertexCoords(10).x)
                                        e.SetVertexY(10, appEnt.VertexCoords(10).y)
                                        e.SetVertexY(11, appEnt.VertexCoords(11).y)
                                        e.SetVertexZ(11, appEnt.VertexCoords(11).z)
                                        ' CType throws InvalidCastException if the object is not
                                        ' actually a DimensionEntity at run time.
                                        CostruisciQuotatura(CType(e, CubeDoc.Types.DimensionEntity))
                                    Case 14
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                End Select
                            ' As with a type 11 source, types 11 and 13 get their own branches
                            ' here. A type 11 target receives vertex 0 and StriNomi but, unlike
                            ' with a type 11 source, no vertex 3 x value.
                            Case 13
                                Select Case e.EntityType
                                    Case 1, 3, 4, 5, 8, 9, 15
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                    Case 7 ' HatchEntity
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    Case 10
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                    Case 11
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                        e.VertexCoords(0) = appEnt.VertexCoords(0)
                                        e.StriNomi = appEnt.StriNomi
                                    Case 12, 14
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    Case 13
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                        ' The source vertex is read at the source's Num + 1 and
                                        ' written to the target vertex at the target's Num + 1.
                                        e.SetVertexX(e.Num + 1, appEnt.VertexCoords(appEnt.Num + 1).x)
                                        e.SetVertexCoords(0, appEnt.VertexCoords(0))
                                        e.StriNomi = appEnt.StriNomi
                                End Select
                            ' A type 14 source gives no line type to other kinds; a type 12 target
                            ' gets layer, colour and thickness.
                            Case 14
                                Select Case e.EntityType
                                    Case 1, 3, 4, 5, 8, 9, 11, 13, 15
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    Case 7 ' HatchEntity
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    Case 10
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                    Case 12
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    ' Line type, StriNomi and vertex 0 come from the source. The
                                    ' target is then rebuilt with its own Stri, which is never
                                    ' copied from the source.
                                    Case 14
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                        e.StriNomi = appEnt.StriNomi
                                        e.VertexCoords(0) = appEnt.VertexCoords(0)
                                        e.VertexCoords(0) = appEnt.VertexCoords(0)
                                        CostruisciQuotaturaAltim(e, e.Stri)
                                End Select
                            ' Type 15 is left out of the general list here, so a same-type target
                            ' also receives vertex 0 and StriNomi.
                            Case 15
                                Select Case e.EntityType
                                    Case 1, 3, 4, 5, 8, 9, 11, 13
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                    Case 7 ' HatchEntity
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    Case 10
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                    Case 12, 14
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                    Case 15
                                        e.Layer = appEnt.Layer
                                        e.Colore = appEnt.Colore
                                        e.Spessore = appEnt.Spessore
                                        e.TipoLin = appEnt.TipoLin
                                        e.VertexCoords(0) = appEnt.VertexCoords(0)
                                        e.StriNomi = appEnt.StriNomi
                                End Select
                        End Select
                        ' Because each target is deselected as it is processed, no selection is
                        ' left behind once the copy finishes.
                        e.Sel = False
                    End If
                Next
                ' ====================================================
                ' completa il file di Undo
                ' ====================================================
                    ' Fills the slot reserved after the 2 + 2 byte header with whatever value
                    ' idEntUndo holds after the loop.
                    var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
                    ' Written as an Integer, so it occupies exactly the 4 bytes skipped over when
                    ' the header was written.
                    var_global.MemUndo.Write(idEntUndo)
                    var_global.MemUndo.Close()

                ' ====================================================
                If SelezioneAttiva(CubeOfficeAppCore.SelezioneTypes.SelezioneTypeEnum.SelPTOPO_Only) Then pt.UnselectAll()
                ' The display is regenerated before the prompt changes, so the copied properties
                ' show at once.
                RigeneraGrafica(False, False)
                SetLblIstruz(MsgLoader.GetMsg(1172))
                ' Returning to state 1 with no default option means the next input starts a fresh
                ' source pick.
                CmdIS.VarCmdS = 1
                CmdIS.VarCmdOpDef = ""
            End If
        End If
    End Sub
End Class

' Imports a block saved as a sectioned text file into the active drawing in two clicks, adding its
' layers, CAD entities and survey points. On the first pick it records an undo entry and reads the
' file named in LocalVarString(0) line by line; a section header switches which Select Case branch
' handles the following data lines. Entities and points are shifted by the pick minus the stored
' block origin and left selected. On the second pick every selected entity and point is moved
' again by the distance from the first pick, then deselected. CmdIS.VarCmdS carries the step (1,
' then 3), and P1Click/P2Click carry the points between calls.
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.InOutData
Imports CubeDoc
Imports AppShared
Imports AppShared.StringUtils

''' <summary>
''' Runs as a command whose only entry point is the shared import routine below, called once per
''' user pick.
''' </summary>
Friend Class Cmd_impblock
    Inherits CmdBaseClass
    ''' <summary>
    ''' StriCmd is the raw pick text that EstraiCoordinate turns into a point, and entGrafiche is
    ''' the entity collection that receives the imported geometry. Each call runs exactly one of the
    ''' two steps, chosen by CmdIS.VarCmdS.
    ''' </summary>
    Public Shared Sub ImportaBloccoTHP(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim NumDatoCorr As Short, i As Integer, Pto As Types.co3d, Radice As Types.co3d
        ' p counts the records read in the current section and is reset by each header, Stato
        ' becomes 1 once a section's "dm" line is seen, and Vert holds the highest vertex index of
        ' the current record.
        Dim n As Short, NumDato As Short, Stato As Short, d As Double, c As String, p As Integer, Vert As Integer
        Dim QtaEnt As Integer, QtaPunti As Integer, Qta As Integer, Codifica As Short, RinCod As Long

        With getActiveDocument()
            Dim lP As CubeLayers = .GetLayers()
            Dim colP As CubePuntiTopo = .GetPuntiTopo()
            ' Every imported entity gets this block number, so the whole import is tagged as one
            ' block.
            Dim BlTHPFinCAD As Integer = fCAD.FreeBlock(ThpFinCAD, 1)
            ' Step 1 needs a valid pick, and a pick that does not parse leaves VarCmdS at 1 so the
            ' next pick is tried again.
            If CmdIS.VarCmdS = 1 Then
                ' This flag is cleared here and read at the end of step 3 to decide whether to
                ' show the closing warning.
                LocalVarBoolean = False
                If EstraiCoordinate(StriCmd, Pto, n, d, c) Then
                    ' P2Click becomes the insertion point that is paired with the file's
                    ' OrigineBlocco to compute the placement offset.
                    P2Click = Pto
                    ' The undo record is written before the file is read: a record code, the block
                    ' number, and the entity, point and layer counts as they stand before anything
                    ' is added.
                    ReindirFileUndo()
                    MemUndo.Write(CShort(36))
                    MemUndo.Write(CShort(ThpFinCAD))
                    QtaEnt = entGrafiche.GetCount
                    MemUndo.Write(QtaEnt)
                    QtaPunti = colP.GetCount
                    MemUndo.Write(QtaPunti)
                    Qta = lP.GetCount
                    MemUndo.Write(Qta)
                    MemUndo.Close()
                    ' Lines are decoded with the system default ANSI encoding, so the file must
                    ' have been saved with a matching code page.
                    Dim sr As New System.IO.StreamReader(LocalVarString(0), System.Text.Encoding.Default)
                    ' vv is 1-based and index 0 stays unused; it is resized by the "dm" line of
                    ' the [layer] section.
                    Dim vv(0) As Types.Layer
                    Dim RinSuffisso As String = ""
                    Try
                        While Not sr.EndOfStream
                            c = sr.ReadLine
                            ' The code treats the return as the number of Chr(1)-separated fields
                            ' and reads the fields from StrEstr; a single field is taken as a
                            ' section header, and more than one as a data record.
                            NumDato = estrai("" & Chr(1) & "", c)
                            If NumDato = 1 Then
                                c = StrEstr(0)
                                ' Every header resets Stato and p, so each section must repeat its
                                ' own "dm" line before any record lines.
                                If c = "[variabili]" Then
                                    NumDatoCorr = 1
                                    Stato = 0
                                    p = 0
                                ElseIf c = "[layer]" Then
                                    NumDatoCorr = 2
                                    Stato = 0
                                    p = 0
                                ElseIf c = "[entcad]" Then
                                    NumDatoCorr = 3
                                    Stato = 0
                                    p = 0
                                ElseIf c = "[puntitopo]" Then
                                    NumDatoCorr = 5
                                    Stato = 0
                                    p = 0
                                    ' Point renaming is asked once, when the [puntitopo] header is
                                    ' reached. Cancelling the dialog keeps the original names
                                    ' (Codifica 0).
                                    Using Form As New frm_OpCalc
                                    If OpzioniDiCalcolo.OpzioniDiCalcolo(Form, 6, MsgLoader.GetMsg(596) & " " & AppReferences.AppStartup.NomeProdotto, MsgLoader.GetMsg(597) & vbCrLf & MsgLoader.GetMsg(598), 0, Nothing) Then
                                        If Form.OpRinomNessuna.Checked Then
                                            Codifica = 0
                                        ElseIf Form.OpRinomAnte.Checked Then
                                            Codifica = 1
                                            RinSuffisso = Form.TxtRinomAnte.Text.Trim.ToUpper
                                            RinSuffisso = RinSuffisso.Replace(" ", "_").Replace("|", "_").Replace(".", "_")
                                        ElseIf Form.OpRinomPoste.Checked Then
                                            Codifica = 2
                                            RinSuffisso = Form.TxtRinomAnte.Text.Trim.ToUpper
                                            RinSuffisso = RinSuffisso.Replace(" ", "_").Replace("|", "_").Replace(".", "_")
                                        ElseIf Form.OpRinomSeq.Checked Then
                                            Codifica = 3
                                            RinSuffisso = Form.TxtRinomSeq.Text.Trim.ToUpper
                                            ' The value is stored one less than entered because it
                                            ' is incremented before each use; entering 100 names
                                            ' the points 100, 101, 102 and so on. Text that is not
                                            ' a number throws and ends the import through the
                                            ' outer handler.
                                            RinCod = Convert.ToInt64(RinSuffisso) - 1
                                        End If
                                        Form.Close()
                                        Form.Dispose()
                                    Else
                                        Codifica = 0
                                    End If
                                    End Using
                                End If
                            ElseIf NumDato > 1 Then
                                Select Case NumDatoCorr
                                    Case 1  '================ VARIABILI ================
                                        If StrEstr(0) = "VersioneFile" Then
                                            ' A file version above 1009 stops the import with a
                                            ' warning. Anything added by earlier sections stays in
                                            ' the drawing.
                                            If Val(StrEstr(1)) > 1009 Then
                                                MessageBox.Show(MsgLoader.GetMsg(1848), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                sr.Close()
                                                sr.Dispose()
                                                Exit Sub
                                            End If
                                        End If
                                        ' OrigineBlocco is the base point saved with the block. It
                                        ' is subtracted from the pick, so a value of (10,5,0) with
                                        ' a pick at (100,50,0) gives an offset of (90,45,0).
                                        If StrEstr(0) = "OrigineBlocco" Then
                                            P1Click.x = Val(StrEstr(1))
                                            P1Click.y = Val(StrEstr(2))
                                            P1Click.z = Val(StrEstr(3))
                                        End If
                                    Case 2  '================ LAYER ================
                                        If StrEstr(0) = "dm" Then
                                            ' The "dm" count sizes vv and fills it with
                                            ' placeholder layers. If there are more layer records
                                            ' than this count, the index goes past the array and
                                            ' the exception reaches the outer handler.
                                            ReDim vv(Integer.Parse(StrEstr(1)))
                                            For k As Integer = 1 To UBound(vv)
                                                vv(k) = New Types.Layer(Nothing)
                                                vv(k).Nome = k
                                            Next k
                                            Stato = 1
                                        ElseIf StrEstr(0) = "eob" Then
                                            ' Only the p layers actually read are considered, and
                                            ' a layer whose name already exists in the drawing is
                                            ' skipped, so the existing definition wins.
                                            For i = 1 To p
                                                If lP.LayerExists(vv(i).Nome) = False Then
                                                    lP.AddThisLayer(vv(i).Clone)
                                                End If
                                            Next i
                                            NumDatoCorr = 0
                                        Else
                                            ' A record that arrives before "dm" in this section is
                                            ' rejected as a malformed file, with the message
                                            ' tagged (1).
                                            If Stato = 1 Then
                                                p = p + 1
                                                vv(p) = New Types.Layer(Nothing)
                                                vv(p).Bloccato = Convert.ToBoolean(StrEstr(0))
                                                vv(p).Colore = Short.Parse(StrEstr(1))
                                                vv(p).LineTypeScale = Val(StrEstr(2))
                                                vv(p).No_print = Convert.ToBoolean(StrEstr(3))
                                                vv(p).Nome = StrEstr(4)
                                                vv(p).Spessore = Integer.Parse(StrEstr(5))
                                                vv(p).Tipo_linea = Short.Parse(StrEstr(6))
                                                vv(p).Visibile = Convert.ToBoolean(StrEstr(7))
                                                vv(p).NomiOFF = Convert.ToBoolean(StrEstr(8))
                                                vv(p).SimbOFF = Convert.ToBoolean(StrEstr(9))
                                            Else
                                                MessageBox.Show(MsgLoader.GetMsg(1849) & " (1)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                sr.Close()
                                                sr.Dispose()
                                                Exit Sub
                                            End If
                                        End If
                                    Case 3  '============================== ENTITA CAD ================================
                                        If StrEstr(0) = "dm" Then
                                            ' The "dm" line only sets Stato here; the entity count
                                            ' it refreshes is not used afterwards in this step.
                                            QtaEnt = entGrafiche.GetCount
                                            Stato = 1
                                        ElseIf StrEstr(0) = "eob" Then
                                            NumDatoCorr = 0
                                        Else
                                            If Stato = 1 Then
                                                ' Entity records must start with "ec". Any other tag
                                                ' aborts the import with message (2), and a record
                                                ' that comes before "dm" aborts with message (3).
                                                If StrEstr(0) = "ec" Then
                                                    p = p + 1
                                                    ' Field 1 gives the entity type, and the new entity
                                                    ' receives its UID automatically. Fields 4 and 6 are
                                                    ' not read.
                                                    Dim Ent As Types.Disegno = entGrafiche.AddNewEntityOfType_AutoUID(Val(StrEstr(1)))
                                                    Ent.Colore = Val(StrEstr(2))
                                                    Ent.Flags = Val(StrEstr(3))
                                                    Ent.SetVertexCount(Val(StrEstr(5)), True)
                                                    Ent.NumBlocco = BlTHPFinCAD
                                                    Ent.Spessore = Val(StrEstr(7))
                                                    Ent.Stri = StrEstr(8)
                                                    Ent.StriNomi = StrEstr(9)
                                                    Ent.TipoLin = Val(StrEstr(10))
                                                    Ent.Sel = True
                                                    ' Field 11 is the highest vertex index. The vertex
                                                    ' array is grown to it only if field 5 allocated
                                                    ' fewer vertices.
                                                    Vert = CInt(Val(StrEstr(11)))
                                                    If Vert > Ent.GetVertexCount Then Ent.SetVertexCount(Vert, True)
                                                    Dim layer As Short
                                                    ' Layers are matched by name, which resolves to a
                                                    ' layer that may just have been added from [layer].
                                                    ' An unknown name falls back to layer 1.
                                                    layer = LayerByName(StrEstr(12), False, False)
                                                    If layer = -1 Then
                                                        layer = 1
                                                    End If
                                                    Ent.Layer = layer
                                                    Dim vert3d As Types.co3d
                                                    ' Vert+1 vertices with indices 0 to Vert follow the
                                                    ' record, three lines each (x, y, z), read directly
                                                    ' from the stream outside the field splitter.
                                                    For i = 0 To Vert
                                                        c = sr.ReadLine
                                                        vert3d.x = Val(c)
                                                        c = sr.ReadLine
                                                        vert3d.y = Val(c)
                                                        c = sr.ReadLine
                                                        vert3d.z = Val(c)
                                                        Ent.SetVertexCoords(i, vert3d)
                                                    Next
                                                    ' The offset is pick minus origin; with the example
                                                    ' above, a vertex at (12,7,0) ends up at (102,52,0).
                                                    Dim v_x As Double, v_y As Double, v_z As Double
                                                    v_x = P2Click.x - P1Click.x
                                                    v_y = P2Click.y - P1Click.y
                                                    v_z = P2Click.z - P1Click.z
                                                    Ent.TranslateVertices(v_x, v_y, v_z)
                                                Else
                                                    MessageBox.Show(MsgLoader.GetMsg(1849) & " (2)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                    sr.Close()
                                                    sr.Dispose()
                                                    Exit Sub
                                                End If
                                            Else
                                                MessageBox.Show(MsgLoader.GetMsg(1849) & " (3)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                sr.Close()
                                                sr.Dispose()
                                                Exit Sub
                                            End If
                                        End If
                                    Case 5  '================ PUNTI TOPO ================
                                        If StrEstr(0) = "dm" Then
                                            QtaPunti = colP.GetCount
                                            Stato = 1
                                        ElseIf StrEstr(0) = "eob" Then
                                            NumDatoCorr = 0
                                        Else
                                            ' Any failure while building a point, such as a
                                            ' missing field or non-numeric text in a Convert call,
                                            ' is reported as (6) and ends the import.
                                            Try
                                                If Stato = 1 Then
                                                    ' Prefix (1) and suffix (2) are applied to the
                                                    ' stored name, and sequential numbering (3) replaces
                                                    ' it entirely; Codifica 0 keeps the name.
                                                    Select Case Codifica
                                                        Case 1
                                                            StrEstr(1) = RinSuffisso & StrEstr(1)
                                                        Case 2
                                                            StrEstr(1) = StrEstr(1) & RinSuffisso
                                                        Case 3
                                                            RinCod = RinCod + 1
                                                            StrEstr(1) = RinCod.ToString.Trim
                                                    End Select
                                                    Dim stri As String = StrEstr(1)
                                                    p = p + 1
                                                    ' Field 1, after renaming, is the requested name;
                                                    ' the collection's unique-name call decides the name
                                                    ' the point finally gets.
                                                    Dim NPto As CubePuntoTopo = colP.AddNewPointWithUniqueName(stri, True, -1L)
                                                    NPto.Tipo = PuntoTopoTypeEnum.Osservazione
                                                    Dim posPto As Types.co3d
                                                    ' Fields 3 to 5 hold the stored E, N and Z values,
                                                    ' shifted by the same pick-minus-origin offset as
                                                    ' the entities.
                                                    posPto.x = Val(StrEstr(3)) + P2Click.x - P1Click.x
                                                    posPto.y = Val(StrEstr(4)) + P2Click.y - P1Click.y
                                                    posPto.z = Val(StrEstr(5)) + P2Click.z - P1Click.z
                                                    NPto.AddFixedCoords(False, posPto)
                                                    NPto.OffsetX = Val(StrEstr(6))
                                                    NPto.OffsetY = Val(StrEstr(7))
                                                    NPto.Simbolo = Convert.ToInt16(StrEstr(8))
                                                    NPto.DimSimb = Val(StrEstr(9))
                                                    NPto.RotSimb = Val(StrEstr(10))
                                                    NPto.HFont = Val(StrEstr(11))
                                                    NPto.sqmE = Val(StrEstr(12))
                                                    NPto.sqmN = Val(StrEstr(13))
                                                    NPto.sqmZ = Val(StrEstr(14))
                                                    NPto.ColoreTxt = Convert.ToInt16(StrEstr(15))
                                                    NPto.ColoreSimb = Convert.ToInt16(StrEstr(16))
                                                    NPto.Layer = Convert.ToInt16(StrEstr(17))
                                                    NPto.Descrizione = StrEstr(19)
                                                    NPto.Code = StrEstr(20)
                                                    NPto.Risorsa = StrEstr(21)
                                                    NPto.NomeFont = StrEstr(22)
                                                    Dim layer As Short
                                                    ' The layer set from field 17 is overwritten here by
                                                    ' a name lookup on field 23, with layer 1 used when
                                                    ' the name is unknown.
                                                    layer = LayerByName(StrEstr(23), False, False)
                                                    If layer = -1 Then
                                                        layer = 1
                                                    End If
                                                    NPto.Layer = layer
                                                    ' The label is on the line after the record, with
                                                    ' line breaks stored as Chr(1) and turned back into
                                                    ' CRLF.
                                                    c = sr.ReadLine
                                                    c = c.Replace(Chr(1), vbCrLf)
                                                    NPto.Etichetta = c
                                                    ' Symbol codes above 100 are followed by a vertex
                                                    ' count and then Vert+1 pairs of X/Y lines
                                                    ' describing the symbol's outline.
                                                    If NPto.Simbolo > 100 Then
                                                        c = sr.ReadLine
                                                        Vert = Convert.ToInt32(c)
                                                        ReDim NPto.VertSimb(Vert)
                                                        For i = 0 To Vert
                                                            c = sr.ReadLine
                                                            NPto.VertSimb(i).X = Val(c)
                                                            c = sr.ReadLine
                                                            NPto.VertSimb(i).Y = Val(c)
                                                        Next i
                                                    End If
                                                    NPto.Sel = True
                                                End If
                                            Catch ex As Exception
                                                ' Returning here, like every error exit, skips the
                                                ' redraw and leaves VarCmdS at 1.
                                                MessageBox.Show(MsgLoader.GetMsg(1850) & " (6)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                sr.Close()
                                                sr.Dispose()
                                                Exit Sub
                                            End Try
                                        End If
                                End Select
                            End If
                        End While
                    Catch ex As Exception
                        ' This catches errors from anywhere in the read loop that the point
                        ' handler does not catch, including layer overflow and renaming
                        ' conversion, and shows the exception text together with message (4).
                        MessageBox.Show(ex.Message & vbCrLf & MsgLoader.GetMsg(1849) & " (4)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        sr.Close()
                        sr.Dispose()
                        Exit Sub
                    End Try
                    sr.Close()
                    sr.Dispose()
                    vv = Nothing
                    ' The redraw and layer list refresh happen only after a complete read, so the
                    ' new entities and layers show up together.
                    RigeneraGrafica(False, False)
                    PopolaListaLayer()
                    SetLblIstruz(MsgLoader.GetMsg(1851))
                    ' The first pick becomes the base for step 3, so the second pick moves the
                    ' block relative to where it was first placed.
                    P1Click = P2Click
                    CmdIS.VarCmdS = 3
                End If
            ElseIf CmdIS.VarCmdS = 3 Then
                ' A pick that does not parse leaves the command in step 3 so the user can pick
                ' again.
                If EstraiCoordinate(StriCmd, Pto, n, d, c) Then
                    ' When EstraiCoordinate returns n as 0, ControlloDirezione is called with the
                    ' base point and the pick before the offset is taken.
                    If n = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pto.x, Pto.y, Pto.z, 0)
                    Dim v_x As Double, v_y As Double, v_z As Double
                    v_x = Pto.x - P1Click.x
                    v_y = Pto.y - P1Click.y
                    v_z = Pto.z - P1Click.z
                    QtaEnt = entGrafiche.GetCount
                    ' Collections are walked from index 1 to their count. Selection is the only
                    ' marker of what was imported, so anything selected before the command also
                    ' moves.
                    For p = 1 To QtaEnt
                        Dim Ent As Types.Disegno = entGrafiche.EntDisPiantaByIndex(p)
                        If Ent.Sel Then
                            Ent.TranslateVertices(v_x, v_y, v_z)
                            Ent.Sel = False
                        End If
                    Next p
                    QtaPunti = colP.GetCount
                    ' Points are moved by writing their current Pos plus the offset back as new
                    ' fixed coordinates, and are then deselected.
                    For p = 1 To QtaPunti
                        Dim pt As CubePuntoTopo = colP.PointByIndex(p)
                        If pt.Sel Then
                            Radice.x = pt.Pos.x + v_x
                            Radice.y = pt.Pos.y + v_y
                            Radice.z = pt.Pos.z + v_z
                            pt.AddFixedCoords(False, Radice)
                            pt.Sel = False
                        End If
                    Next p
                    RigeneraGrafica(False, False)
                    ResettaComandi()
                    AggiornaAutoGestioneProgetto()
                    ' The warning appears only when LocalVarBoolean has become True at some point
                    ' after step 1 cleared it.
                    If LocalVarBoolean Then
                        MessageBox.Show(MsgLoader.GetMsg(1852), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            End If
        End With
    End Sub
End Class

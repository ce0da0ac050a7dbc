' Edits topographic points through two step-driven commands, each advanced by repeated calls that
' read and move CmdIS.VarCmdS. PropPtoTopo summarises the selection with
' AnalizzaSelezionePuntiTopo and shows frm_propPto. It then writes an undo record and copies each
' changed field onto every selected, non-deleted point. ModificaOffSetToponimi collects two
' clicked points and gives every selected point their difference as label offset. Both write to
' MemUndo: a header, a reserved count, then one index-prefixed block per point from
' MemorizzaDatiUndoPuntiTopo.
Imports System.IO
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.runtime.interopServices
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.var_global
Imports CubeOfficeAppCore.InOutData
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

    ''' <summary>
    ''' Handles the properties command in steps. With step 1 it delegates to SelezionePuntiTopo.
    ''' With step 2 and the select command text it requires a selection, shows the dialog prefilled
    ''' from the selection summary, and applies the dialog's values to every selected point.
    ''' </summary>
    Public Sub PropPtoTopo(ByVal StriCmd As String) Implements RitoInterfaceDef.PropPtoTopo
        Dim wichWin As AppWindowIDs.ActiveWindowEnum
        Dim doc As CubeDoc.CubeDocument
        Dim PuntiTopo As CubeDoc.CubePuntiTopo
        Dim EntDisPianta As CubeDoc.CubeEntDisPianta
        Dim cs As CubeDoc.Types.co3d
        Dim QuestaVoltaAttivoCADonPuntoTopo As Boolean = False
        Dim NuovoNome As String
        Dim TotalHeight As Double
        ' ps_Info carries the selection summary into the dialog and, after it closes, the chosen
        ' layer, colours and sizes; -10 in Layer or a colour field means each point keeps its own
        ' value.
        Dim ps_Info As PointsSelectionInfo = New PointsSelectionInfo

        wichWin = getActiveWindow()
        doc = getActiveDocument()
        doc.GetLayers()
        PuntiTopo = doc.GetPuntiTopo()
        EntDisPianta = doc.GetEntDisPianta()
        doc.GetFieldbook()
        ps_Info.reset()

        If (CmdIS.VarCmdS = 1) Then
            SelezionePuntiTopo(StriCmd)
        ElseIf (CmdIS.VarCmdS = 2) And (StriCmd = MsgLoaderImp.GetMsg(601)) Then      'Forza 1-Selezione 
            If SelezioneAttiva(2) = False Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1396), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Steps back to the selection step so the next call lets the user pick points
                ' again.
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Exit Sub
            End If

            ' analyzing selection

            AnalizzaSelezionePuntiTopo(ps_Info)
            ' When nothing is selected AnalizzaSelezionePuntiTopo leaves NumSel as the reset left
            ' it, and the command stops here without resetting.
            If ps_Info.NumSel = 0 Then Exit Sub

            ' instantiating the window
            Dim psParams As frm_propPto.PropPuntoParams

            ' IdSel is the lowest index among selected points, so with several points the dialog
            ' is prefilled from that one plus the mixed-value markers in selInfo.
            psParams.topoPoint = PuntiTopo.PointByIndex(ps_Info.IdSel)
            psParams.isSingleSelection = (ps_Info.NumSel = 1)
            psParams.selInfo = ps_Info

            Dim repForm = New frm_propPto(psParams)

            With repForm
                ' Only OK continues to the edit loop; any other result disposes the dialog and
                ' returns the command to the selection step before any undo data is written.
                If .ShowDialog() = DialogResult.OK Then

                Else
                    .Close()
                    .Dispose()
                    'annullato
                    LblIstruz.Text = MsgLoaderImp.GetMsg(652)
                    CmdIS.VarCmdS = 1
                    CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)    '"Seleziona"
                    Rito_ResettaComandi.ResettaComandi()
                    ResetSelezione()
                    Exit Sub
                End If

                ' inizializing ps_Info caption and color values

                If .lbl_layer.Text = MsgLoaderImp.GetMsg(10253) Then                           '  "layer corrente"
                    ' -10 keeps each point's layer; it is also used when LayerByName returns -1
                    ' for an unknown name, so an unknown layer changes nothing.
                    ps_Info.Layer = -10
                Else
                    ps_Info.Layer = LayerByName(.lbl_layer.Text, False, False)
                    If ps_Info.Layer = -1 Then
                        ps_Info.Layer = -10
                    End If
                End If

                ' Three cases: the "current" text gives -10 (keep), the "layer colour" text gives
                ' -1, anything else reads the colour index from the label's Tag.
                If .lbl_colore_simb.Text = MsgLoaderImp.GetMsg(10253) Then                     '  "colore corrente"
                    ps_Info.ColoreSimb = -10
                ElseIf .lbl_colore_simb.Text = MsgLoaderImp.GetMsg(10327) Then                 '"colore layer" Then
                    ps_Info.ColoreSimb = -1
                Else
                    Try
                        ' If Tag cannot be converted, ColoreSimb keeps the value from
                        ' AnalizzaSelezionePuntiTopo: the common colour of the selection, or -10
                        ' when the points differed.
                        ps_Info.ColoreSimb = CShort(.lbl_colore_simb.Tag)
                    Catch ex As Exception
                    End Try
                End If

                If .lbl_colore.Text = MsgLoaderImp.GetMsg(10253) Then                          '  "colore corrente"
                    ps_Info.ColoreTxt = -10
                ElseIf .lbl_colore.Text = MsgLoaderImp.GetMsg(10327) Then                      '"colore layer" Then
                    ps_Info.ColoreTxt = -1
                Else
                    Try
                        ps_Info.ColoreTxt = CShort(.lbl_colore.Tag)
                    Catch ex As Exception
                    End Try
                End If

                ' Undo header: a Short record code 31 and a Short window id take 4 bytes, and the
                ' Seek skips 4 more bytes that later receive the Integer point count, written at
                ' offset 4 after the loop.
                ReindirFileUndo()
                MemUndo.Write(CShort(31))
                MemUndo.Write(CShort(wichWin))
                MemUndo.Seek(4, IO.SeekOrigin.Current)

                Dim NumPtInUndo As Integer = 0
                Me.Cursor = Cursors.WaitCursor

                ' Set when a moved point has CAD entities at its old position.
                Dim ElaboraDirezioniCAD As Boolean = False
                Dim GestioneFixedCord As Boolean = False        'gestione FixedCord La gestione non  stata abilitata
                ' Set whenever fixed coordinates are added, changed or removed; after the loop it
                ' triggers survey recalculation, GPS re-import and fieldbook line rebuild.
                Dim AnalisiFixCoo As Boolean = False          'gestiane di FixedCoord modificate per Analisi 

                Dim NumPtTopo As Integer = PuntiTopo.GetCount
                ' Points are addressed 1-based up to GetCount; deleted and unselected points are
                ' skipped, and each processed point is unselected at the end of its pass.
                For IdIns As Integer = 1 To NumPtTopo
                    Dim Punto As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(IdIns)

                    If (Punto.IsDeleted() = True) Then Continue For

                    If (Punto.Sel = True) Then
                        ' When the previous pass closed MemUndo before modifying CAD entities, a
                        ' fresh record with the same header is opened so later points are still
                        ' recorded.
                        If QuestaVoltaAttivoCADonPuntoTopo Then

                            QuestaVoltaAttivoCADonPuntoTopo = False
                            'aggiorna undo 
                            ReindirFileUndo()
                            MemUndo.Write(CShort(31))
                            MemUndo.Write(CShort(wichWin))
                            MemUndo.Seek(4, IO.SeekOrigin.Current)
                            NumPtInUndo = 0
                        End If

                        'Punto selezionato non marcato per la cancellazione
                        ' inserimento dati undo punto Topo  
                        MemorizzaDatiUndoPuntiTopo(NumPtInUndo, Punto, IdIns)

                        If (.txt_nome_punto.Enabled = True) Then
                            If (.txt_nome_punto.Text.Trim <> "") Then

                                ' The new name is applied only when non-blank and not used by
                                ' another point; contours and images are renamed first because
                                ' those calls receive Punto.Nome, which is overwritten right
                                ' after.
                                NuovoNome = .txt_nome_punto.Text.Trim

                                'verifica presenza NuovoNome in PuntiTopo se non stesso punto
                                If PuntiTopo.PointExistsByNameExcludeOne(NuovoNome, ps_Info.IdSel) = False Then
                                    'non esiste punto con stesso nome quindi lo modifica
                                    RinominaPuntoSuContorni(Punto.Nome, NuovoNome)
                                    RinominaPuntoSuImmagini(repForm, Punto, Punto.Nome, NuovoNome)
                                    Punto.Nome = NuovoNome
                                Else

                                    ' A duplicate name keeps the old one and shows a warning; the
                                    ' other properties are still applied.
                                    MessageBox.Show(MsgLoaderImp.GetMsg(654), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                End If
                            End If
                        End If

                        'inseriamento descrizione punto
                        If Not (.txt_informazione.Text = MsgLoaderImp.GetMsg(650)) _
                        And .txt_informazione.Text.Trim <> "" Then      '"<molteplici>"
                            'la stringa per definizione non deve essere nulla ne uguale a molteplici
                            Dim Nuova_DescPunto As String = .txt_informazione.Text
                            ' Applied only when the text is neither blank nor the multiple-values
                            ' text (message 650), so a mixed selection keeps each point's own
                            ' description.
                            Punto.Descrizione = Nuova_DescPunto
                            Punto.UpdateOriginsInfoFollowingPT(Nuova_DescPunto)

                        End If

                        If Not (.list_code.Text = MsgLoaderImp.GetMsg(650)) _
                        And Not (.list_code.Text.Trim = "") Then
                            ' Same rule for the code: blank or the multiple-values text leaves
                            ' each point's code unchanged.
                            Punto.Code = .list_code.Text
                        End If

                        ' Holds a contour affected by a coordinate change so its TIN can be
                        ' rebuilt once the fixed coordinates are stored.
                        Dim MemorizzaContornoRif As CubeDoc.Contorno = Nothing
                        If (.ckb_FixedCoord.Checked = True) Then
                            cs = Punto.Pos

                            ' pp starts as the current position and each enabled, non-blank box
                            ' replaces one component; VB.Val reads digits up to the first invalid
                            ' character and takes only '.' as decimal separator, so "12,5" gives
                            ' 12.
                            Dim pp As CubeDoc.Types.co3d = cs
                            If .txt_coord_x.Enabled Then
                                If .txt_coord_x.Text.Trim <> "" Then
                                    pp.x = VB.Val(.txt_coord_x.Text)
                                End If
                            End If
                            If .txt_coord_y.Enabled Then
                                If .txt_coord_y.Text.Trim <> "" Then
                                    pp.y = VB.Val(.txt_coord_y.Text)
                                End If
                            End If
                            If .txt_coord_z.Enabled Then
                                If .txt_coord_z.Text.Trim <> "" Then
                                    pp.z = VB.Val(.txt_coord_z.Text)
                                End If
                            End If
                            ' Moves up to 0.0001 in 3D distance count as no change; from
                            ' (100,200,50) to (100,200,50.00005) nothing is reprocessed.
                            If pp.Dist3D(Punto.Pos) > 0.0001 Then
                                MemorizzaContornoRif = ElaboraContornoSePuntoCoinvolto(Punto)
                            End If

                            ' A point without fixed coordinates always gets them, even when
                            ' unmoved; one that has them is updated only if pp moved beyond the
                            ' tolerance.
                            If Not (Punto.HasFixedCoords()) Then
                                Punto.AddFixedCoords(False, pp)
                                AnalisiFixCoo = True      'gestiane di FixedCoord modificate per Analisi 
                            Else
                                If pp.Dist3D(Punto.Pos()) > 0.0001 Then
                                    Punto.AddFixedCoords(False, pp)
                                    ' The flag is set whenever the fixed coordinates are
                                    ' changed.
                                    AnalisiFixCoo = True
                                End If
                            End If

                            If pp.Dist3D(Punto.Pos) > 0.0001 Then
                                ' The CAD check uses cs, the position before the change.
                                If EntCadOnPuntoTopo(cs) Then
                                    If (ElaboraDirezioniCAD = False) Then
                                        ElaboraDirezioniCAD = True
                                    End If

                                    If (GestioneFixedCord = True) Then
                                        'Undo Update
                                        MemUndo.Seek(4, IO.SeekOrigin.Begin)
                                        MemUndo.Write(NumPtInUndo)
                                        MemUndo.Close()
                                        QuestaVoltaAttivoCADonPuntoTopo = True
                                        ModificaCADonPuntiTopo(cs, Punto.Pos())
                                    End If

                                End If
                            End If
                        Else
                            ' Unchecking removes fixed coordinates only when the point has more
                            ' than one coordinate source, so a point whose only source is its
                            ' fixed coordinates keeps them.
                            If Punto.HasFixedCoords() Then
                                If Punto.GetCoordSourcesCount() > 1 Then
                                    Punto.RemoveFixedCoords()
                                    AnalisiFixCoo = True      'gestiane di FixedCoord modificate per Analisi 
                                End If
                            End If
                        End If
                        If IsNothing(MemorizzaContornoRif) = False Then
                            ' The stored contour reference is turned back into its current index
                            ' for the TIN-only reprocessing.
                            CalcDTM.ElaboraContornoForTINOnly(doc.GetContorni.ContornoIndexByContornoRef(MemorizzaContornoRif))
                        End If

                        'aggiornamento della nuova proprieta  del punto topografico
                        'font simbolo colore  stile

                        If Not (.lbl_font.Text = MsgLoaderImp.GetMsg(650)) _
                            Then                                    '"<molteplici>"
                            Punto.NomeFont = .lbl_font.Text
                        End If

                        If Not (.ListSimboli.Text = MsgLoaderImp.GetMsg(650)) _
                        Then       '"<molteplici>"
                            ' The first 16 list entries are built-in symbols stored by list index;
                            ' later entries carry a symbol number before the first ']', so an item
                            ' "23]..." gives 23, assigned through fTopo to point IdIns.
                            If .ListSimboli.SelectedIndex < 16 Then
                                Punto.Simbolo = .ListSimboli.SelectedIndex
                            Else
                                Dim NomeSimbolo As String = .ListSimboli.SelectedItem.ToString()
                                .fTopo.AttribuisciSimboloPunto(IdIns, Convert.ToInt16(NomeSimbolo.Substring(0, NomeSimbolo.IndexOf("]"))))
                            End If
                        End If
                        ' Colours and layer are written only when not -10; -1 (layer colour) is
                        ' written like any other value.
                        If ps_Info.ColoreSimb <> -10 Then
                            Punto.ColoreSimb = ps_Info.ColoreSimb
                        End If
                        If ps_Info.ColoreTxt <> -10 Then
                            Punto.ColoreTxt = ps_Info.ColoreTxt
                        End If
                        'inserimento layer
                        If ps_Info.Layer <> -10 Then
                            Punto.Layer = ps_Info.Layer
                        End If

                        'inserimento dimensione font
                        If Not (.txt_dim_font.Text = MsgLoaderImp.GetMsg(650)) _
                            Then                                    '"<molteplici>"
                            ' Font height and symbol size accept only positive values; blank text
                            ' (Val gives 0) or negative input leave the point unchanged.
                            ps_Info.HFont = val(.txt_dim_font.Text)
                            If ps_Info.HFont > 0 Then
                                Punto.HFont = ps_Info.HFont
                            End If
                        End If

                        'inserimento dim simbolo
                        If Not (.txt_dim_simb.Text = MsgLoaderImp.GetMsg(650)) _
                            Then                                    '"<molteplici>"
                            ps_Info.DimSimb = val(.txt_dim_simb.Text)
                            If ps_Info.DimSimb > 0 Then Punto.DimSimb = ps_Info.DimSimb
                        End If

                        '"etichetta" Then
                        If (.txt_etichetta.Modified = True AndAlso .txt_etichetta.Text.ToLower() <> MsgLoaderImp.GetMsg(655)) Then
                            ' The label is rewritten only when the box was edited and differs from
                            ' the message-655 text; it is lowercased, any message-655 line is
                            ' removed, and the localized field names become the [nome],
                            ' [descrizione], [codice] and [quota] tokens.
                            ps_Info.Etichetta = LCase(.txt_etichetta.Text)
                            ps_Info.Etichetta = ps_Info.Etichetta.Replace(MsgLoaderImp.GetMsg(655) & vbCrLf, "")
                            If (ps_Info.Etichetta <> "") Then
                                '"nome","descrizione","codice","quota"
                                ps_Info.Etichetta = ps_Info.Etichetta.Replace(MsgLoaderImp.GetMsg(10265), "[nome]")
                                ps_Info.Etichetta = ps_Info.Etichetta.Replace(MsgLoaderImp.GetMsg(10267), "[descrizione]")
                                ps_Info.Etichetta = ps_Info.Etichetta.Replace(MsgLoaderImp.GetMsg(10268), "[codice]")
                                ps_Info.Etichetta = ps_Info.Etichetta.Replace(MsgLoaderImp.GetMsg(10266), "[quota]")

                                Punto.Etichetta = ps_Info.Etichetta

                                'Controllo e correzione della distanza per OffsetY in caso di distanza non assegnata
                                Try
                                    Dim NumLineEtichetta As Integer = Split(Trim(ps_Info.Etichetta), vbCrLf).Length
                                    If NumLineEtichetta = 0 Then NumLineEtichetta = 1
                                    Select Case NumLineEtichetta
                                        Case 1
                                            TotalHeight = ps_Info.DimSimb / 3
                                        Case 2
                                            TotalHeight = ps_Info.DimSimb * 2 / 3
                                        Case 3
                                            TotalHeight = ps_Info.DimSimb * 5 / 6
                                        Case 4
                                            TotalHeight = ps_Info.DimSimb * 4 / 3
                                    End Select

                                    If .txt_offsety.Text.Trim = "" Then
                                        ' Defaults fill only empty offset boxes, with ',' turned
                                        ' into '.' so the VB.Val reads below parse the decimals.
                                        .txt_offsety.Text = TotalHeight.ToString().Replace(",", ".")
                                    End If
                                    If .txt_offsetx.Text.Trim = "" Then
                                        .txt_offsetx.Text = CStr(ps_Info.DimSimb / 2 * (1.1)).Replace(",", ".")
                                    End If
                                Catch ex As Exception
                                End Try

                            Else

                                ' A label that is empty after cleanup is stored as empty, clearing
                                ' the point's label.
                                Punto.Etichetta = ps_Info.Etichetta
                            End If

                        End If

                        'inserimento rotazione simbolo
                        If (.txt_rotaz_simb.Text.ToLower() <> MsgLoaderImp.GetMsg(655)) Then
                            ps_Info.RotSimb = VB.Val(.txt_rotaz_simb.Text)
                            ' Rotation is read in user angle units and stored in radians; values
                            ' outside 0 to below 400 are ignored.
                            If (ps_Info.RotSimb >= 0 And ps_Info.RotSimb < 400) Then Punto.RotSimb = UAngToRad(ps_Info.RotSimb) ' valore gradi assegnato da tastiera in UA
                        End If
                        'inserimento OffsetX OffsetY simboli
                        If (.txt_offsetx.Text.ToLower() <> MsgLoaderImp.GetMsg(655)) Then Punto.OffsetX = VB.Val(.txt_offsetx.Text)

                        ' Offsets and sqm values are written whenever the box differs from the
                        ' message-655 text; VB.Val turns blank text into 0.
                        If (.txt_offsety.Text.ToLower() <> MsgLoaderImp.GetMsg(655)) Then Punto.OffsetY = VB.Val(.txt_offsety.Text)

                        'sqm 
                        If (.txt_sqmx.Text.ToLower() <> MsgLoaderImp.GetMsg(655)) Then Punto.sqmE = VB.Val(.txt_sqmx.Text)
                        If (.txt_sqmy.Text.ToLower() <> MsgLoaderImp.GetMsg(655)) Then Punto.sqmN = VB.Val(.txt_sqmy.Text)

                        If (.txt_sqmz.Text.ToLower() <> MsgLoaderImp.GetMsg(655)) Then Punto.sqmZ = VB.Val(.txt_sqmz.Text)
                        ' Unselecting here leaves the selection empty after the command.
                        Punto.Sel = False


                    End If
                Next

                Me.Cursor = Cursors.Default
                ' If the last pass already closed MemUndo for CAD edits it is not closed again;
                ' otherwise the final count goes into the 4 reserved bytes at offset 4.
                If (QuestaVoltaAttivoCADonPuntoTopo = False) Then
                    MemUndo.Seek(4, IO.SeekOrigin.Begin)
                    MemUndo.Write(NumPtInUndo)
                    MemUndo.Close()
                End If

                If AnalisiFixCoo = True Then
                    ' Fixed-coordinate changes reach the fieldbook: surveys are recalculated, GPS
                    ' surveys re-imported as topographic points and fieldbook lines rebuilt.
                    doc.GetFieldbook().RecalcSurveys(Nothing)
                    InOutData.ImportAllGPSSurveysAsTopoPoints(False, True, True, True)
                    CostruisceLineeLibretto()
                End If

                .Close()
                .Dispose()

            End With

            If (SelezioneAttiva(1) = True) Then
                ' Plan entities are unselected only in the 2D topographic window.
                If wichWin = AppWindowIDs.ActiveWindowEnum.fTopo_2DWin Then EntDisPianta.UnselectAll()
            End If

            RigeneraGrafica(False)
            AggiornaAutoGestioneProgetto()

            LblIstruz.Text = MsgLoaderImp.GetMsg(652)      'finali settaggio
            CmdIS.VarCmdS = 1
            CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)    '"Seleziona"
        End If

        ' Reached by the selection step as well as by a completed edit; the cancel path and the
        ' two early exits leave before this.
        Rito_ResettaComandi.ResettaComandi()
        ResetSelezione()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Renames point references in every contour with a non-empty name through
    ''' undo.CambiaNomePuntoContorno, one call per contour, contours addressed 1-based.
    ''' </summary>
    Private Sub RinominaPuntoSuContorni(ByVal OldName As String, ByVal NewName As String)
        Dim CubeContorni As CubeDoc.CubeContorni = getActiveDocument().GetContorni
        Dim undo As undo = New undo

        For idx As Integer = 1 To CubeContorni.GetCount
            If CubeContorni.ContornoByIndex(idx).Nome <> "" Then
                undo.CambiaNomePuntoContorno(idx, OldName, NewName)
            End If
        Next

        undo = Nothing

    End Sub

    Private Sub RinominaPuntoSuImmagini(ByVal frm_propPto As frm_propPto, ByRef Pto As CubeDoc.CubePuntoTopo, ByVal OldName As String, ByVal NewName As String)
        Dim undo As undo
        Dim NewRes As String

        ' Acts only when FileThpAperto and the point's Risorsa are both non-empty.
        If (FileThpAperto <> "") AndAlso (Pto.Risorsa <> "") Then
            'la nuova risorsa deve includere gia il path completo
            undo = New undo

            If Pto.Risorsa <> "" Then
                Dim NomeImgMinimap As String = ""
                ' NomeImgMinimap starts empty; if the call leaves it non-empty, that image is
                ' appended to Risorsa with '|' as separator, so "a.jpg" becomes "a.jpg|b.jpg", and
                ' the dialog's resource box shows only its file name.
                undo.CambiaNomePuntoSuImmagini(OldName, NewName, NomeImgMinimap)

                If NomeImgMinimap <> "" Then
                    If Pto.Risorsa <> "" Then Pto.Risorsa &= "|"
                    Pto.Risorsa = Pto.Risorsa & NomeImgMinimap

                    If Not IsNothing(frm_propPto) Then
                        NewRes = NomeImgMinimap
                        frm_propPto.cmb_risorsa.Text = Path.GetFileName(NewRes)
                    End If
                End If
            End If
            undo = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The first selected point in index order supplies every field and IdSel; each later selected
    ''' point increments NumSel and replaces a differing value with "[xxx]" for text or -10 for
    ''' numbers.
    ''' </summary>
    Public Sub AnalizzaSelezionePuntiTopo(ByRef psInfo As PointsSelectionInfo)
        Dim doc As CubeDoc.CubeDocument = getActiveDocument()
        doc.GetLayers()
        Dim PuntiTopo As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo

        Dim IdInserimento_ptTopografici As Integer
        Dim NumPtTopo As Integer

        Dim FirstIdSel As Integer = 0

        NumPtTopo = PuntiTopo.GetCount

        ' la ricerca di un punto selezionato deve essere sempre effettuata dall' alto
        ' il primo punto selezionato si prende come riferimento
        ' il riferimento viene usato per tutti gli altri punti selezionati

        For IdInserimento_ptTopografici = 1 To NumPtTopo
            Dim Punto As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(IdInserimento_ptTopografici)

            With Punto
                If (.Sel = True) Then
                    psInfo.NumSel = 1 'Selezionato

                    psInfo.NomeFont = .NomeFont
                    psInfo.Simbolo = .Simbolo
                    ' Null text fields are stored as "" so later comparisons work on strings.
                    If Not IsNothing(.Descrizione) Then
                        psInfo.Descrizione = .Descrizione
                    Else
                        psInfo.Descrizione = ""
                    End If
                    If Not IsNothing(.Code) Then
                        psInfo.Code = .Code
                    Else
                        psInfo.Code = ""
                    End If

                    psInfo.ColoreSimb = .ColoreSimb
                    psInfo.ColoreTxt = .ColoreTxt
                    psInfo.Layer = .Layer
                    psInfo.HFont = .HFont
                    If Not IsNothing(.Etichetta) Then
                        psInfo.Etichetta = .Etichetta
                    Else
                        psInfo.Etichetta = ""
                    End If

                    psInfo.DimSimb = .DimSimb
                    psInfo.RotSimb = .RotSimb

                    psInfo.survey = .GetLastReferencedSurvey()
                    psInfo.IdSel = IdInserimento_ptTopografici
                    FirstIdSel = IdInserimento_ptTopografici
                    Exit For
                End If
            End With

        Next

        ' With no selected point NumSel and IdSel keep what the caller set, and the second pass is
        ' skipped.
        If (FirstIdSel = 0) Then Exit Sub
        'Cerca Altri punti selezionati .Sel = True
        For IdInserimento_ptTopografici = FirstIdSel + 1 To PuntiTopo.GetCount
            Dim Punto As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(IdInserimento_ptTopografici)

            With Punto
                If (.Sel = True) Then
                    psInfo.NumSel += 1
                    ' here I am certain there is more than one selected point
                    If (psInfo.NomeFont <> .NomeFont) Then psInfo.NomeFont = "[xxx]"
                    If (psInfo.Simbolo <> .Simbolo) Then psInfo.Simbolo = -10
                    ' A later point with null description, code or label never marks that field as
                    ' mixed.
                    If Not IsNothing(.Descrizione) Then
                        If (psInfo.Descrizione <> .Descrizione) Then psInfo.Descrizione = "[xxx]"
                    End If
                    If Not IsNothing(.Code) Then
                        If (psInfo.Code <> .Code) Then psInfo.Code = "[xxx]"
                    End If

                    If (psInfo.ColoreSimb <> .ColoreSimb) Then psInfo.ColoreSimb = -10
                    If (psInfo.ColoreTxt <> .ColoreTxt) Then psInfo.ColoreTxt = -10
                    If (psInfo.Layer <> .Layer) Then psInfo.Layer = -10
                    If (psInfo.HFont <> .HFont) Then psInfo.HFont = -10
                    If Not IsNothing(.Etichetta) Then
                        If (psInfo.Etichetta <> .Etichetta) Then psInfo.Etichetta = "[xxx]"
                    End If
                    If (psInfo.DimSimb <> .DimSimb) Then psInfo.DimSimb = -10
                    If (psInfo.RotSimb <> .RotSimb) Then psInfo.RotSimb = -10

                    Dim selsurvey As CubeDoc.CubeSurvey = .GetLastReferencedSurvey()
                    ' The survey is kept only when every selected point references the same survey
                    ' object; otherwise it becomes Nothing.
                    If (Not ReferenceEquals(psInfo.survey, selsurvey)) Then psInfo.survey = Nothing

                End If
            End With

        Next

    End Sub

    ''' <summary>
    ''' Each undo block is the Integer point index followed by the point's own data; kk counts the
    ''' blocks and the caller writes it into the record header.
    ''' </summary>
    Public Sub MemorizzaDatiUndoPuntiTopo(ByRef kk As Integer, ByVal Punto As CubeDoc.CubePuntoTopo, ByVal ptIndex As Integer)
        kk += 1

        With Punto
            MemUndo.Write(ptIndex)
            .WriteDataToUndoStream(MemUndo)
        End With

    End Sub

    Private Sub obsolete_DisegnoDinamicoOffSetToponimi(ByVal gr As System.Drawing.Graphics, ByVal mouseX As Double, ByVal mouseY As Double)

    End Sub


    '************************************************************************************************
    ' inizio codice offset dei toponimi
    Friend Sub ModificaOffSetToponimi(ByVal StriCmd As String)
        ' Steps: 1 selects, 2 checks the selection and asks for the start point, 3 stores the
        ' start point, 4 takes the end point and applies the offset.
        Dim wichWin As AppWindowIDs.ActiveWindowEnum
        Dim doc As CubeDoc.CubeDocument
        Dim PuntiTopo As CubeDoc.CubePuntiTopo

        Dim cs As CubeDoc.Types.co3d
        Dim TipoCoord As Short = 0
        Dim NumPtTopo As Integer

        wichWin = getActiveWindow()
        doc = getActiveDocument()
        doc.GetLayers()
        PuntiTopo = doc.GetPuntiTopo()

        If (CmdIS.VarCmdS = 1) Then
            SelezionePuntiTopo(StriCmd)
        ElseIf (CmdIS.VarCmdS = 2) And (StriCmd = MsgLoaderImp.GetMsg(601)) Then      'Forza 1-Selezione 
            If SelezioneAttiva(2) = False Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1396), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Exit Sub
            End If

            ' Moves straight to step 3; no undo data is written before step 4.
            CmdIS.VarCmdS = 3
            LblIstruz.Text = MsgLoaderImp.GetMsg(1901)
            'Offset di un punto topografico - Acquisizione punto iniziale

        ElseIf (CmdIS.VarCmdS = 3) Then
            ' If StriCmd does not yield coordinates the step is unchanged, so the next input is
            ' tried again.
            If EstraiCoordinate(StriCmd, cs, TipoCoord) Then
                CmdExternalData.P1Click = cs
                CmdIS.VarCmdS = 4
                LblIstruz.Text = MsgLoaderImp.GetMsg(1902)
                'Offset di un punto topografico - Acquisizione punto finale
            End If

        ElseIf (CmdIS.VarCmdS = 4) Then
            Dim IdInserimento_ptTopografici As Integer
            Dim xx As Double
            Dim yy As Double

            If EstraiCoordinate(StriCmd, cs, TipoCoord) Then
                ' ControlloDirezione is called only when EstraiCoordinate returns TipoCoord 0 for
                ' this input.
                If (TipoCoord = 0) Then
                    mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, cs.x, cs.y, cs.z, 0)
                End If

                ' The offset is end minus start and replaces existing offsets: start (10,5), end
                ' (12.5,4) gives OffsetX 2.5 and OffsetY -1 on every selected point; Z is ignored.
                xx = cs.x - CmdExternalData.P1Click.x
                yy = cs.y - CmdExternalData.P1Click.y

                ReindirFileUndo()
                ' Same undo layout as the properties command, with record code 54.
                MemUndo.Write(CShort(54))
                MemUndo.Write(CShort(wichWin))
                MemUndo.Seek(4, IO.SeekOrigin.Current)

                Dim NumPtInUndo As Integer = 0

                NumPtTopo = PuntiTopo.GetCount
                For IdInserimento_ptTopografici = 1 To NumPtTopo
                    Dim Punto As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(IdInserimento_ptTopografici)

                    With Punto
                        If (.IsDeleted() = True) Then Continue For
                        If (.Sel = True) Then
                            'Punto selezionato non marcato per la cancellazione
                            MemorizzaDatiUndoPuntiTopo(NumPtInUndo, Punto, IdInserimento_ptTopografici)
                            'inserimento OffsetSimbolo 
                            Punto.OffsetX = xx
                            Punto.OffsetY = yy

                            .Sel = False
                        End If
                    End With
                Next
                ' The count goes into the 4 bytes reserved after the 2+2 byte header.
                MemUndo.Seek(4, IO.SeekOrigin.Begin)
                MemUndo.Write(NumPtInUndo)
                MemUndo.Close()

                RigeneraGrafica(False)

                LblIstruz.Text = MsgLoaderImp.GetMsg(652)       'Operazione effettuata 

                CmdIS.VarCmdS = 1
                CmdIS.VarCmdOpDef = MsgLoaderImp.GetMsg(601)    '"Seleziona"
            End If

        End If


    End Sub

End Class

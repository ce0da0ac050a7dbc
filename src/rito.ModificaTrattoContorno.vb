' Implements two contour commands on the ribbon form: deleting the selected contours and changing
' one segment of a contour. Deletion is staged by CmdIS.VarCmdS: in stage 1 each pick selects and
' highlights one contour, and in stage 2, on the confirming message, every selected contour is
' written to the undo stream, marked Deleted, and the graphics are rebuilt. Segment editing picks
' a contour, stores its index and segment in CmdExternalData.LocalVarInteger(1) and (2), and opens
' the contour popup menu. EseguiModificaTrattoContorno later applies LocalVarInteger(0) to that
' segment's ColTl entry.
Imports CubeDoc.Types
Imports CubeDoc
Imports CubeOfficeAppCore

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Costruzione Contorni"

#Region "Cancella Contorno"
    Friend Sub CancellaContorno(ByVal StriCmd As String)
        Dim ActiveWnd As AppWindowIDs.ActiveWindowEnum
        ActiveWnd = getActiveWindow()
        Dim ADoc As CubeDocument = var_global.getActiveDocument
        Dim ALayers As CubeLayers
        ALayers = ADoc.GetLayers
        Dim APtri As CubePuntiTopo
        APtri = ADoc.GetPuntiTopo
        Dim AContorni As CubeContorni
        AContorni = ADoc.GetContorni
        Dim AEntDisPianta As CubeEntDisPianta
        AEntDisPianta = ADoc.GetEntDisPianta

        Dim NDCo As Types.co3d
        Dim Ind As Integer
        Dim CodeLayer As Short
        Dim NrLay As Integer
        ' Stage 1 is the picking phase: each successful pick adds one contour to the selection.
        If CmdIS.VarCmdS = 1 Then
            If SelezionaSingoloContorno(StriCmd, CodeLayer, NrLay, Ind, NDCo) Then
                CmdExternalData.P1Click = NDCo
                ' NrLay greater than zero means a contour was hit. Otherwise the pick point is
                ' kept and SelFin ends the selection.
                If NrLay > 0 Then
                    Dim AContorno As Contorno
                    AContorno = AContorni.ContornoByIndex(NrLay)
                    AContorno.Sel = True
                    If ActiveWnd = AppWindowIDs.ActiveWindowEnum.CAD2D Then
                        mCAD2DWindow.EvidenziaContorno2D(NrLay, mCAD2DWindow.GBuffers.BufferGraphicPianta)
                    ElseIf ActiveWnd = AppWindowIDs.ActiveWindowEnum.CAD3D Then
                        mCAD3DWindow.EvidenziaContorno3D(NrLay, mCAD3DWindow.GBuffers.BufferGraphic3D)
                    End If
                Else
                    If ActiveWnd = AppWindowIDs.ActiveWindowEnum.CAD2D Then
                        CmdExternalData.P1Click = NDCo
                    ElseIf ActiveWnd = AppWindowIDs.ActiveWindowEnum.CADListino Then
                    ElseIf ActiveWnd = AppWindowIDs.ActiveWindowEnum.CAD3D Then
                        ' In the 3D view the click is stored relative to the view origin. For
                        ' example, a pick at x = 120 with origin x = 20 stores 100.
                        CmdExternalData.P1Click.x = NDCo.x - mCAD3DWindow.R2S3D.OrigineVista3D.x
                        CmdExternalData.P1Click.y = NDCo.y - mCAD3DWindow.R2S3D.OrigineVista3D.y
                    End If
                    SelFin = True
                    Exit Sub
                End If
            End If
        ElseIf CmdIS.VarCmdS = 2 And (StriCmd = MsgLoaderImp.GetMsg(601)) Then
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(System.Convert.ToInt16((Types.FunctionsInterCode.ModificaStatoContorni)))
            var_global.MemUndo.Write(CShort(ActiveWnd))
            ' The undo header is two Int16 values (4 bytes). The next 4 bytes are skipped to
            ' reserve a slot that is filled with the record count after the loop.
            var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
            Dim stack As Integer
            stack = 0

            Dim NContorni As Integer
            Dim AContorno As Contorno
            NContorni = AContorni.GetCount
            ' Contours are indexed from 1 to GetCount inclusive.
            For Ind = 1 To NContorni
                AContorno = AContorni.ContornoByIndex(Ind)
                If AContorno.Sel Then
                    var_global.MemorizzaDatiUndoContorno(stack, AContorno, Ind)
                    ' Contours are flagged Deleted rather than removed, so the indices used by the
                    ' loop and by the undo records stay valid.
                    AContorno.Tipo = Types.TipoContorno.Deleted
                    AContorno.Sel = False
                End If
            Next
            ' Offset 4 is the slot reserved after the header. The final value of stack, as left by
            ' MemorizzaDatiUndoContorno, is written there.
            var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
            var_global.MemUndo.Write(stack)
            var_global.MemUndo.Close()

            ' eliminazione selezioni attive sui punti topo e le entità disegnate pianta
            If SelezioneAttiva(1) Then AEntDisPianta.UnselectAll()
            If SelezioneAttiva(2) Then APtri.UnselectAll()

            RigeneraGrafica(False)

            ' The command returns to stage 1 so the next pick starts a new selection.
            CmdIS.VarCmdS = 1

            ' aggiorna l'autosalvataggio del progetto
            AggiornaAutoGestioneProgetto()

        End If
    End Sub

#End Region

#Region "Modifica Tratto Contorno"
    Friend Sub ModificaTrattoContorno(ByVal StriCmd As String)

        ' Acts only in the picking stage.
        If CmdIS.VarCmdS <> 1 Then Exit Sub

        Dim NDCo As Types.co3d
        Dim Ind As Integer
        Dim CodeLayer As Short
        Dim NrLay As Integer
        If SelezionaSingoloContorno(StriCmd, CodeLayer, NrLay, Ind, NDCo) Then
            CmdExternalData.P1Click = NDCo
            If NrLay > 0 Then
                ' Slots 1 and 2 carry the contour index and the segment index to
                ' EseguiModificaTrattoContorno.
                CmdExternalData.LocalVarInteger(1) = NrLay
                CmdExternalData.LocalVarInteger(2) = Ind
                ' These tracing-only items are disabled before the shared contour popup is shown
                ' at the cursor.
                Me.AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Enabled = False
                Me.FineTracciamentoContornoToolStripMenuItem.Enabled = False
                Me.SequenzaPuntiToolStripMenuItem.Enabled = False
                Me.PopMenuContorni.Show(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
            Else
                Exit Sub
            End If
        End If

    End Sub

    Private Sub EseguiModificaTrattoContorno()
        Dim ActiveWnd As AppWindowIDs.ActiveWindowEnum
        ActiveWnd = getActiveWindow()

        Dim AContorni As CubeContorni
        AContorni = var_global.getActiveDocument.GetContorni

        ' Only values from 1 to 9 are applied. Any other value leaves the contour and the undo
        ' stream unchanged, but the view buffer is still refreshed.
        If CmdExternalData.LocalVarInteger(0) > 0 And CmdExternalData.LocalVarInteger(0) < 10 Then
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(System.Convert.ToInt16((Types.FunctionsInterCode.ModificaStatoContorni)))
            var_global.MemUndo.Write(CShort(ActiveWnd))
            var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
            Dim stack As Integer
            stack = 0
            Dim AContorno As Contorno
            AContorno = AContorni.ContornoByIndex(CmdExternalData.LocalVarInteger(1))
            var_global.MemorizzaDatiUndoContorno(stack, AContorno, CmdExternalData.LocalVarInteger(1))
            var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
            var_global.MemUndo.Write(stack)
            var_global.MemUndo.Close()
            ' The change is made after the undo record is closed, so the record holds the contour
            ' as it was before the edit.
            AContorno.ColTl(CmdExternalData.LocalVarInteger(2)) = CmdExternalData.LocalVarInteger(0)
        End If

        ' Only the edited contour's buffer in the active view is rebuilt. The CADListino view
        ' needs no update.
        If ActiveWnd = AppWindowIDs.ActiveWindowEnum.CAD2D Then
            mCAD2DWindow.UpgradeBufferContorno2D(CmdExternalData.LocalVarInteger(1))
        ElseIf ActiveWnd = AppWindowIDs.ActiveWindowEnum.CADListino Then
        ElseIf ActiveWnd = AppWindowIDs.ActiveWindowEnum.CAD3D Then
            mCAD3DWindow.UpgradeBufferContorno3D(CmdExternalData.LocalVarInteger(1))
        End If

    End Sub
#End Region

#End Region
End Class

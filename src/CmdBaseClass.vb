' Gives command classes Shared helpers that pass their work on to other parts of the program. Most
' methods forward their arguments unchanged to rito, to its mCAD2DWindow or mCAD3DWindow member,
' or, for ContornoChiuso, to CalcDTM, and return that call's result. The class inherits
' CmdExternalData, so a command deriving from it can use both these helpers and the shared input
' state and click points without qualification. ByRef parameters are passed straight through, so
' values the target writes reach the caller. The class declares no fields and keeps no state of
' its own.
Imports CubeOfficeAppCore
Imports CubeDoc

Public Class CmdBaseClass
    Inherits CmdExternalData

    ''' <summary>
    ''' Reads a point from the command string. Cmd_3dface and Cmd_align test the Boolean result
    ''' before they accept a click and move to their next step. DistImp and NomePtoTopo are optional
    ''' ByRef arguments, so a caller that omits them discards whatever the callee writes there.
    ''' </summary>
    Public Shared Function EstraiCoordinate(ByVal StriCmd As String, ByRef CoordImp As Types.co3d, ByRef ValTipoSnap As Short, Optional ByRef DistImp As Double = 0, Optional ByRef NomePtoTopo As String = "") As Boolean
        Return rito.EstraiCoordinate(StriCmd, CoordImp, ValTipoSnap, DistImp, NomePtoTopo)
    End Function

    ''' <summary>
    ''' The first point is passed by value and the second by reference, so only the second point can
    ''' come back changed. The commands below call this only when the snap type is 0, and always
    ''' against their first click.
    ''' </summary>
    Public Shared Sub ControlloDirezione(ByVal xlin1 As Double, ByVal ylin1 As Double, ByVal zlin1 As Double, ByRef xlin2 As Double, ByRef ylin2 As Double, ByRef zlin2 As Double, Optional ByVal flag As Integer = 0)
        rito.mCAD2DWindow.ControlloDirezione(xlin1, ylin1, zlin1, xlin2, ylin2, zlin2, flag)
    End Sub

    ''' <summary>
    ''' Updates the buffers for one entity through rito. Cmd_3dface calls it right after building a
    ''' face.
    ''' </summary>
    Public Shared Sub UpgradeBuffer(ByVal ED As CubeDoc.Types.Disegno)
        rito.UpgradeBuffer(ED)
    End Sub

    ''' <summary>
    ''' Goes to the 2D window instead, and draws into the graphics buffer the caller supplies.
    ''' </summary>
    Public Shared Sub UpgradeBuffer2D(ED As Types.Disegno, ByVal BufferGr As ExtendedGraphics)
        rito.mCAD2DWindow.UpgradeBuffer2D(ED, BufferGr)
    End Sub


    Public Shared Sub AggiornaAutoGestioneProgetto()
        rito.AggiornaAutoGestioneProgetto()
    End Sub

    ''' <summary>
    ''' Sets the instruction label text directly. The commands call this on each step change to
    ''' prompt for the next input.
    ''' </summary>
    Public Shared Sub SetLblIstruz(ByVal S As String)
        rito.LblIstruz.Text = S
    End Sub

    ''' <summary>
    ''' The two extra arguments are fixed at 1 and 0. A caller that needs other values must call
    ''' rito directly.
    ''' </summary>
    Public Shared Sub SelezioneGenerale(ByVal StriCmd As String)
        rito.SelezioneGenerale(StriCmd, 1, 0)
    End Sub

    Public Shared Function SelezioneAttiva(ByVal Flag As Short) As Boolean
        Return rito.SelezioneAttiva(Flag)
    End Function

    ''' <summary>
    ''' The screen refresh runs after regeneration, and only when refreshScreen is True. Cmd_align
    ''' passes Fast = False and leaves refreshScreen at its default.
    ''' </summary>
    Public Shared Sub RigeneraGrafica(ByVal Fast As Boolean, Optional refreshScreen As Boolean = False)
        rito.RigeneraGrafica(Fast)
        If refreshScreen Then
            rito.RefreshScreen()
        End If
    End Sub

    ''' <summary>
    ''' kk is ByRef. A caller starts it at 0 and passes the same variable for every entity it
    ''' records. Afterwards it writes kk's final value into the undo record, as Cmd_align does.
    ''' </summary>
    Public Shared Sub MemorizzaDatiUndoCAD(ByRef kk As Integer, ByVal EntCAD As Types.Disegno, ByVal ii As Integer)
        rito.MemorizzaDatiUndoCAD(kk, EntCAD, ii)
    End Sub

    Public Shared Sub MemorizzaDatiUndoPuntiTopo(ByRef kk As Integer, ByVal Punto As CubeDoc.CubePuntoTopo, ByVal ii As Integer)
        rito.MemorizzaDatiUndoPuntiTopo(kk, Punto, ii)
    End Sub

    Public Shared Sub CostruisciQuotaturaAltim(ByRef EntCAD As Types.Disegno, ByVal StriQt As String)
        rito.CostruisciQuotaturaAltim(EntCAD, StriQt)
    End Sub


    Public Shared Sub ElaboraTuttiContorni()
        rito.ElaboraTuttiContorni()
    End Sub

    Public Shared Sub DisegnaCrocetta(ByVal posX As Double, ByVal posY As Double)
        ' The third argument is always Nothing, so no graphics buffer is supplied from this side.
        rito.mCAD2DWindow.DisegnaCrocetta(posX, posY, Nothing)
    End Sub

    Public Shared Function SelezionaSingoloPuntoTopo(ByVal StriCmd As String, ByRef CoordImp As Types.co3d, ByRef ValTipoSnap As Short, ByRef Snap_i As Integer) As Boolean
        Return rito.SelezionaSingoloPuntoTopo(StriCmd, CoordImp, ValTipoSnap, Snap_i)
    End Function

    Public Shared Function SelezionaSingolaEntCAD(ByVal entGrafiche As CubeEntDisPianta, ByVal StriCmd As String, ByRef ValTipoSnap As Short, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, ByRef CoordImp As Types.co3d) As Boolean
        Return rito.SelezionaSingolaEntCAD(entGrafiche, StriCmd, ValTipoSnap, Snap_i, Snap_Sub_i, CoordImp)
    End Function

    Public Shared Sub SelezioneCAD(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, Optional ByVal TipoSel As Short = 0)
        rito.mCAD2DWindow.SelezioneCAD(cdsx, cdsy, Snap_i, Snap_Sub_i, TipoSel)
    End Sub

    Public Shared Sub SelezionaSoloCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta, Optional ByVal TipoEnt As Short = 0)
        rito.SelezionaSoloCAD(StriCmd, entGrafiche, TipoEnt)
    End Sub

    Public Shared Sub SelezionaContorno(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer)
        rito.mCAD2DWindow.SelezionaContorno(cdsx, cdsy, Snap_i, Snap_Sub_i)
    End Sub

    Public Shared Sub SelezionaContorno3D(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer)
        rito.mCAD3DWindow.SelezionaContorno3D(cdsx, cdsy, Snap_i, Snap_Sub_i)
    End Sub

    Public Shared Sub SelezioneConProprieta()
        rito.SelezioneConProprieta()
    End Sub

    Public Shared Sub SelezioneCAD3D(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, Optional ByVal TipoSel As Short = 0)
        rito.mCAD3DWindow.SelezioneCAD3D(cdsx, cdsy, Snap_i, Snap_Sub_i, TipoSel)
    End Sub

    Public Shared Sub SelezionaBlocco(ByVal entGrafiche As CubeEntDisPianta, ByVal CodeBlocco As Short)
        rito.SelezionaBlocco(entGrafiche, CodeBlocco)
    End Sub

    Public Shared Sub ToglieSelezioneBlocco(ByVal entGrafiche As CubeEntDisPianta, ByVal CodeBlocco As Short)
        rito.ToglieSelezioneBlocco(entGrafiche, CodeBlocco)
    End Sub

    ''' <summary>
    ''' Unlike the other helpers, this one goes to CalcDTM rather than to rito.
    ''' </summary>
    Public Shared Function ContornoChiuso(ByVal idCont As Integer) As Boolean
        Return CalcDTM.ContornoChiuso(idCont)
    End Function

    Public Shared Function GetPicCADPiantaBackColor() As System.Drawing.Color
        ' PicCADPianta is cast to Control before BackColor is read. PicCADPiantaPointToScreen uses
        ' the same cast, while the 3D picture's PointToScreen is called directly.
        Return CType(rito.mCAD2DWindow.PicCADPianta, Control).BackColor
    End Function

    ''' <summary>
    ''' All four coordinates are ByRef, so the segment ends may come back changed, depending on Clip
    ''' in the callee.
    ''' </summary>
    Public Shared Function OutOfScreen(ByRef Xpar As Single, ByRef Ypar As Single, ByRef Xfin As Single, ByRef Yfin As Single, ByVal Clip As Boolean) As Boolean
        Return rito.OutOfScreen(Xpar, Ypar, Xfin, Yfin, Clip)
    End Function

    Public Shared Sub ProprietaContorni(ByVal StriCmd As String, ByRef eseguito As Boolean)
        rito.ProprietaContorni(StriCmd, eseguito)
    End Sub

    ''' <summary>
    ''' AddToEntityList is passed through, so the caller decides whether the copy also goes into the
    ''' entity list.
    ''' </summary>
    Public Shared Function CreaCopiaEntCAD(ByVal EntORIG As Types.Disegno, ByVal NewEntType As Types.EntityTypeEnum, ByVal AddToEntityList As Boolean) As Types.Disegno
        Return rito.CreaCopiaEntCAD(EntORIG, NewEntType, AddToEntityList)
    End Function

    ''' <summary>
    ''' OldBlock and NewBlock are ByRef, so MemoryBlock can replace the arrays themselves.
    ''' NewBlockNumber takes the same two array types ByVal and maps Block through them.
    ''' </summary>
    Public Shared Sub MemoryBlock(ByVal entGrafiche As CubeEntDisPianta, ByRef OldBlock() As Short, ByRef NewBlock() As Short)
        rito.MemoryBlock(entGrafiche, OldBlock, NewBlock)
    End Sub

    Public Shared Function NewBlockNumber(ByVal Block As Short, ByVal OldBlock() As Short, ByVal NewBlock() As Short) As Short
        Return rito.NewBlockNumber(Block, OldBlock, NewBlock)
    End Function

    Public Shared Sub PopolaListaLayer()
        rito.PopolaListaLayer()
    End Sub

    Public Shared Sub GeneraCampitura(ByVal ED As Types.HatchEntity)
        rito.GeneraCampitura(ED)
    End Sub

    Public Shared Function PicCADPiantaPointToScreen(ByVal p As System.Drawing.Point) As System.Drawing.Point
        Return CType(rito.mCAD2DWindow.PicCADPianta, Control).PointToScreen(p)
    End Function

    Public Shared Function PicCAD3DPointToScreen(ByVal p As System.Drawing.Point) As System.Drawing.Point
        Return rito.mCAD3DWindow.PicCAD3D.PointToScreen(p)
    End Function

    Public Shared Sub TrovaEstremiReali()
        rito.TrovaEstremiReali()
    End Sub

    Public Shared Sub TrovaMaxMin(ByVal Dove As Short)
        rito.TrovaMaxMin(Dove)
    End Sub

    Public Shared Sub CostruisciQuotatura(ByRef EntCAD As Types.DimensionEntity)
        rito.CostruisciQuotatura(EntCAD)
    End Sub

    Public Shared Function StringaQuotatura(ByVal EntCAD As Types.Disegno) As String
        Return rito.StringaQuotatura(EntCAD)
    End Function

    ''' <summary>
    ''' The 2D and 3D highlight methods both draw into the buffer the caller supplies, each through
    ''' its own window.
    ''' </summary>
    Public Shared Sub EvidenziaContorno2D(ByVal Snap_i As Integer, ByVal BufferGr As ExtendedGraphics)
        rito.mCAD2DWindow.EvidenziaContorno2D(Snap_i, BufferGr)
    End Sub

    Public Shared Sub EvidenziaContorno3D(ByVal Snap_i As Integer, ByVal BufferGr As ExtendedGraphics)
        rito.mCAD3DWindow.EvidenziaContorno3D(Snap_i, BufferGr)
    End Sub

End Class

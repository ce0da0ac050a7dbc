Namespace CubeOfficeAppCore

    ''' <summary>What the main window offers to the libraries: rito implements it, AppReferences.RitoIntf holds it.</summary>
    Public Interface RitoInterfaceDef
        Sub UpgradeBuffer(ED As CubeDoc.Types.Disegno)
        Function RitoRefreshScreen() As Boolean
        Function GetMdiClientWindow() As System.Windows.Forms.MdiClient
        Sub PropPtoTopo(ByVal StriCmd As String)
        ''' <summary>
        ''' Read-only: callers reach the holder but cannot put another one in its place.
        ''' </summary>
        ReadOnly Property CmdIS() As CubeOfficeAppCore.CmdInputState.CmdInputStateHolder
        Sub MarcaturaFileRinex()
        Sub ElaboraTuttiContorni()
        Function ElaboraContornoSePuntoCoinvolto(P As CubeDoc.CubePuntoTopo) As CubeDoc.Contorno
        Sub Rito_New()
        Sub RicercaLibrettoMisure(ByVal calledFromDATPregeo As Boolean)
        Sub MissioneDrone(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Sub FunzioniLink(ByVal vv As Boolean)
        Sub rototrasla2d3d()
        Sub Svuotatutto()
        Sub AggiungeNuovoSistema()
        Sub Livellazione(ByVal tipo As Short)
        Sub ScaricaLivello()
        Sub FormazioneDB()
        Sub CaricaModificaDB()
        Sub ApplicaCambioLingua()
        Sub TastoDestroMouse(e As System.Windows.Forms.MouseEventArgs)
        Function GetVersion() As String
        Function GetGBuffers2D() As CubeOfficeAppCore.GraphicBuffers2D
        Function GetGBuffers3D() As CubeOfficeAppCore.GraphicBuffers3D
        Function GetR2S2D() As CubeOfficeAppCore.CalcR2S2D
        Function GetR2S3D() As CubeOfficeAppCore.CalcR2S3D
        Function GetProgBar() As System.Windows.Forms.ToolStripProgressBar
        ''' <summary>
        ''' A call without the argument passes True; the 3D counterpart takes no argument.
        ''' </summary>
        Sub FattoreScalaPixel2D(Optional keepViewport As Boolean = True)
        Sub FattoreScalaPixel3D()
        Sub SelfFocus()
        Function DoRefreshScreen() As Boolean
        ''' <summary>
        ''' The bitmap is drawn at x, y on the plan view here and on the 3D view by the next member,
        ''' which takes the same arguments.
        ''' </summary>
        Sub DrawImageOnPicCADPianta(image As System.Drawing.Bitmap, x As Integer, y As Integer)
        Sub DrawImageOnPicCAD3D(image As System.Drawing.Bitmap, x As Integer, y As Integer)
        ''' <summary>
        ''' The value comes back through the ByRef argument as Object, so callers convert it to the
        ''' option's own type; the Boolean result is separate from it.
        ''' </summary>
        Function GetRuntimeOption(optId As CubeOfficeAppCore.RitoRuntimeOptionEnum, ByRef value As Object) As Boolean
        Function SetRuntimeOption(optId As CubeOfficeAppCore.RitoRuntimeOptionEnum, value As Object) As Boolean
        Sub CostruisceLineeLibretto()
        Function RefreshScreen() As Boolean
        Sub DoRigeneraGrafica(fast As Boolean)
        Sub dopopolalistalayer()
        Sub doaggiornaautogestioneprogetto()
        Sub doAggiornaProgetto()
        Sub doSalvaLavoroconnome()
        ''' <summary>
        ''' suggestedLLH is ByRef, so the implementation may replace the caller's coordinates.
        ''' </summary>
        Function DefinePredefineRefSystem(ByRef suggestedLLH As CubeDoc.Types.co3g) As Boolean
        Sub doSvuotatutto()
        Sub doNuovoLavoroSub()
        Sub doInviaComando(S As String, flag As Boolean)
        Function doStringaQuotatura(EntCAD As CubeDoc.Types.Disegno) As String
        ''' <summary>
        ''' kk is ByRef, so the implementation can change the caller's variable while storing the
        ''' point's data.
        ''' </summary>
        Sub DoMemorizzaDatiUndoPuntiTopo(ByRef kk As Integer, Punto As CubeDoc.CubePuntoTopo, ptIndex As Integer)
        ''' <summary>
        ''' The document to save is passed in, so it need not be the active one.
        ''' </summary>
        Sub exSalvaLavoro(FileLavoro As String, tipo As Short, doctosave As CubeDoc.CubeDocument)
        Sub DoPropPtoTopo(StriCmd As String)
        Sub doSistemaPredefinito()
        ''' <summary>
        ''' ok and ss are ByRef, so the implementation hands values back through them; ff and i are
        ''' inputs only.
        ''' </summary>
        Sub doLeggeLavoro(ff As String, i As Integer, ByRef ok As Boolean, ByRef ss As String)
    End Interface

End Namespace

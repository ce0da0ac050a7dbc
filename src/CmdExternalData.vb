' Holds the Shared state that every command class reaches through inheritance: the command input
' state CmdIS, window and buffer references, scratch arrays and the click points P1Click and
' P2Click. Nothing here belongs to an instance, so a value set by one command step stays visible
' to later calls and to other commands until it is overwritten. SelFin, ThpFinCAD, DimFontTB and
' the key-state properties read through to rito.
Imports CubeDoc

Public Class CmdExternalData

    ''' <summary>
    ''' This starts as Nothing. The commands read CmdIS.VarCmdS without checking it, so it must be
    ''' assigned before any command method runs.
    ''' </summary>
    Public Shared CmdIS As CubeOfficeAppCore.CmdInputState.CmdInputStateHolder = Nothing

    Public Shared Property SelFin() As Boolean
        Get
            Return rito.SelFin
        End Get
        Set(ByVal value As Boolean)
            rito.SelFin = value
        End Set
    End Property

    Public Shared Property ThpFinCAD As CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum
        Get
            ' The active window is read from rito on each access. The commands write it into their
            ' undo records as a Short.
            Return rito.getActiveWindow()
        End Get
        Set(ByVal value As CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum)
        End Set
    End Property

    Public Shared CAD2D As frm_CAD2D = Nothing

    Public Shared CAD3D As frm_CAD3D = Nothing


    Public Shared R2S2D As CubeOfficeAppCore.CalcR2S2D = Nothing
    Public Shared R2S3D As CubeOfficeAppCore.CalcR2S3D = Nothing
    Public Shared GBuffers2D As CubeOfficeAppCore.GraphicBuffers2D = Nothing
    Public Shared GBuffers3D As CubeOfficeAppCore.GraphicBuffers3D = Nothing

    ''' <summary>
    ''' An upper bound of 64 gives 65 elements, with indices 0 to 64.
    ''' </summary>
    Public Shared LocalVarDouble(64) As Double
    Public Shared LocalVarSingle(64) As Single
    Public Shared LocalVarInteger(64) As Integer
    Public Shared LocalVarString(64) As String
    Public Shared LocalVarBoolean As Boolean = False
    ''' <summary>
    ''' These keep their values between calls. Cmd_3dface holds its first two vertices here while it
    ''' waits for the third click.
    ''' </summary>
    Public Shared P1Click As Types.co3d
    Public Shared P2Click As Types.co3d
    Public Shared ReadOnly Property DimFontTB As Single
        Get
            Return rito.DimFontTB
        End Get
    End Property

    Public Shared ReadOnly Property ShiftPress As Boolean
        Get
            Return rito.ShiftPress
        End Get
    End Property
    Public Shared ReadOnly Property CtrlPress As Boolean
        Get
            Return rito.CtrlPress
        End Get
    End Property

    Public Shared fCAD As CubeOfficeAppCore.ThpCAD = Nothing

End Class

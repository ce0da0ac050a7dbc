Namespace CubeOfficeAppCore.CmdInputState

    ' The state of the command being typed: its name (VarCmdP), its step (VarCmdS, 0 = idle or one-shot),
    ' the option an empty line sends (VarCmdOpDef) and whether a transparent command (zoom, pan) has
    ' interrupted it. StdToMem keeps the interrupted command, MemToStd puts it back.
    Public Class CmdInputStateHolder

        Public ReadOnly Name As String
        Public VarCmdP As String = ""
        Public Property VarCmdS As Integer
        Public VarCmdOpDef As String = ""
        Public CmdTrasp As Boolean
        Public IstruzMem As String = ""

        Private mVarCmdP As String = ""
        Private mVarCmdS As Integer
        Private mVarCmdOpDef As String = ""
        Private mCmdTrasp As Boolean

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public Sub StdToMem()
            mVarCmdP = VarCmdP
            mVarCmdS = VarCmdS
            mVarCmdOpDef = VarCmdOpDef
            mCmdTrasp = CmdTrasp
        End Sub

        Public Sub MemToStd()
            VarCmdP = mVarCmdP
            VarCmdS = mVarCmdS
            VarCmdOpDef = mVarCmdOpDef
            CmdTrasp = mCmdTrasp
        End Sub

        Public Sub Reset()
            VarCmdP = ""
            VarCmdS = 0
            VarCmdOpDef = ""
            CmdTrasp = False
        End Sub

    End Class

End Namespace

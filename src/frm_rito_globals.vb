''' <summary>
''' Keeps shared state for the module: a command input holder and two calculator objects, all
''' Nothing until Initialize creates them, so Initialize must run before any code uses them. It also
''' suggests the next point name and selects and focuses a command box.
''' </summary>
Module frm_rito_globals

    Public CmdIS As CubeOfficeAppCore.CmdInputState.CmdInputStateHolder = Nothing

    Public globalR2S2D As CubeOfficeAppCore.CalcR2S2D = Nothing
    Public globalR2S3D As CubeOfficeAppCore.CalcR2S3D = Nothing

    Public Sub Initialize()
        globalR2S2D = New CubeOfficeAppCore.CalcR2S2D()
        globalR2S3D = New CubeOfficeAppCore.CalcR2S3D()
        CmdIS = New CubeOfficeAppCore.CmdInputState.CmdInputStateHolder("frm_rito_globals")
    End Sub

    Function HintNextName() As String

        Dim ptt As CubeDoc.CubePuntiTopo = CType(CubeOfficeAppCore.var_global.getActiveDocument(), CubeDoc.CubeBaseDocument).GetPuntiTopo
        Dim lastname As String = ""
        Try
            Dim NN As Integer = ptt.GetCount
            If NN > 0 Then
                ' Reads the point at index NN, the count; an empty list or any exception falls
                ' back to "0".
                lastname = ptt.PointByIndex(NN).Nome
            Else
                lastname = "0"
            End If
        Catch ex As Exception
            lastname = "0"
        End Try
        ' The last name is parsed, and MakeNext advances it to the suggested name.
        Dim NextPtName As CubeDoc.PointStdName = New CubeDoc.PointStdName(lastname)
        NextPtName.MakeNext()
        lastname = NextPtName.ToString

        Return lastname

    End Function

    Public Sub ForceFocus(ByVal rigacomando As ToolStripTextBox)

        ' Selecting all the text lets the next typing replace it.
        rigacomando.SelectionStart = 0
        rigacomando.SelectionLength = rigacomando.Text.Length
        rigacomando.Focus()

    End Sub

End Module

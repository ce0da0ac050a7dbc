' Resets command state at the end of a command cycle. For the two multi-step commands it steps the
' sub-step counter back and re-sends the command. Any other command is fully cleared, along with
' the prompt, grips, selection, pending input and coordinate buffers held on rito.
Imports CubeOfficeAppCore

Module Rito_ResettaComandi

    ''' <summary>
    ''' Built from the embedded resource on the first reset with a window open, then reused.
    ''' </summary>
    Private mCursoreSelNorm As Windows.Forms.Cursor

    '''<summary>
    ''' resetta il comando eseguito nel ciclo precedente.
    ''' da usare p.es. quando si è finito una determinata serie di operazione e si vuole avere un nuovo comando.
    ''' </summary>
    Public Sub ResettaComandi()


        With rito.CmdIS
            If .VarCmdP = ClsCmd.GetCmdName(ALEvents.BoundaryTL) Or .VarCmdP = "gridlimits" Then 'boundarytl
                ' Sub-step 2 becomes 1 and 1 becomes 0; any other value is left unchanged.
                If .VarCmdS = 2 Then
                    .VarCmdS = 1
                ElseIf .VarCmdS = 1 Then
                    .VarCmdS = 0
                End If

                If .VarCmdP = ClsCmd.GetCmdName(ALEvents.BoundaryTL) Then 'boundarytl
                    InviaComando(ClsCmd.GetCmdName(ALEvents.BoundaryTL), False)
                ElseIf .VarCmdP = "gridlimits" Then
                    ' Step 0 ends gridlimits: instead of re-sending it, the default prompt is
                    ' restored and ParametraturaOptions is called.
                    If .VarCmdS = 0 Then
                        rito.LblIstruz.Text = MsgLoaderImp.GetMsg(124)
                        rito.RigaComando.Text = ""
                        rito.ParametraturaOptions()
                    Else
                        InviaComando("gridlimits", False)
                    End If
                End If
            Else
                .Reset()
                rito.LblIstruz.Text = MsgLoaderImp.GetMsg(124)
                rito.RigaComando.Text = ""
                rito.TipoGrips = 0
                rito.MemIdSel = 0
                rito.AspettaStringa = False
                ' The cursor is only changed when the CAD window exists.
                If Not IsNothing(rito.mCAD2DWindow) Then
                    If IsNothing(mCursoreSelNorm) Then mCursoreSelNorm = New Windows.Forms.Cursor(New IO.MemoryStream(My.Resources.sel_norm))
                    rito.mCAD2DWindow.PicCADPianta.Cursor = mCursoreSelNorm
                End If
                rito.PanDin = False
                rito.NumVC = 0
                rito.NZTri = 0
                ' Clearing these buffers means the next command starts with no stored coordinates
                ' or points.
                rito.CoordAssX = Nothing
                rito.CoordAssY = Nothing
                rito.CoordAssZ = Nothing
                rito.CoordRelX = Nothing
                rito.CoordRelY = Nothing
                rito.CoordRelZ = Nothing
                rito.VettPuntiCont = Nothing
                rito.VettCoord = Nothing
                rito.VettColTl = Nothing
                rito.NascondiPulsantiOpzione()
            End If
        End With

    End Sub
End Module

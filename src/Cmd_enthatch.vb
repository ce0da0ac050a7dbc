' Creates a hatch entity either from a picked polygon or from a closed contour found at the picked
' position. A single call in step 1 does all the work: the selection result decides the path, and
' an undo record holding the entity count before the addition is written first. The new HATCH
' takes colour and thickness from ImpostDis, line type and flags from Var_global.PubInteger(0) and
' (1), and its vertex 0 from PubPoint.
Imports CubeOfficeAppCore.AppWindowIDs
Imports AppShared
Imports CubeDoc

Class Cmd_enthatch
    Inherits CmdBaseClass
    Public Shared Sub DisegnaCampituraDaPoli(ByVal StriCmd As String _
                                             , ByVal entGrafiche As CubeEntDisPianta _
                                             )
        Dim dbCon As CubeContorni = _
        CubeOfficeAppCore.Var_global.getActiveDocument().GetContorni()
        Dim numdis As Integer
        Dim TempVert As Types.co3d
        Dim TempTipomouse As Int16
        Dim indice As Integer
        Dim Contorno As Integer
        Dim TempXS As Single
        Dim TempYS As Single
        If CmdIS.VarCmdS = 1 Then
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, TempTipomouse, indice, Contorno, TempVert) Then  'STD
                ' A positive index means a drawing entity was hit. Otherwise the pick position is
                ' used to look for a contour.
                If indice > 0 Then
                    Dim dd As Types.Disegno
                    dd = entGrafiche.EntDisPiantaByIndex(indice)
                    ' Only polygons with at least three vertices can be hatched; anything else
                    ' gets a warning and nothing is created.
                    If dd.EntityType <> Types.EntityTypeEnum.POLIGONO Then
                        MessageBox.Show(MsgLoader.GetMsg(1677), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ElseIf dd.num < 3 Then
                        MessageBox.Show(MsgLoader.GetMsg(1687), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        numdis = entGrafiche.GetCount()
                        CubeOfficeAppCore.Var_global.ReindirFileUndo()
                        CubeOfficeAppCore.Var_global.MemUndo.Write(Convert.ToInt16(TipoComandoUndo.ComandoSingolo))
                        CubeOfficeAppCore.Var_global.MemUndo.Write(CShort(ThpFinCAD))
                        CubeOfficeAppCore.Var_global.MemUndo.Write(numdis)
                        CubeOfficeAppCore.Var_global.MemUndo.Close()
                        numdis += 1 'Aggiornamento grafica 2D
                        ' The hatch is a copy of the polygon converted to type HATCH, so it keeps
                        ' the polygon's vertices; its style is then overwritten.
                        Dim newdisH As CubeDoc.Types.HatchEntity = CreaCopiaEntCAD(entGrafiche.EntDisPiantaByIndex(indice), CubeDoc.Types.EntityTypeEnum.HATCH, True)
                        newdisH.Colore = CubeOfficeAppCore.Var_global.ImpostDis(1)
                        newdisH.TipoLin = CubeOfficeAppCore.Var_global.PubInteger(0)
                        newdisH.spessore = CubeOfficeAppCore.Var_global.ImpostDis(3)
                        newdisH.Flags = CubeOfficeAppCore.Var_global.PubInteger(1)
                        ' Vertex 0, outside the 1-based outline, holds the point taken from
                        ' PubPoint.
                        newdisH.SetVertexX(0, CubeOfficeAppCore.Var_global.PubPoint.x)
                        newdisH.SetVertexY(0, CubeOfficeAppCore.Var_global.PubPoint.y)
                        newdisH.SetVertexZ(0, CubeOfficeAppCore.Var_global.PubPoint.z)
                        If newdisH.TipoLin > 0 Then '0=campitura invisibile
                            GeneraCampitura(newdisH)
                        End If
                        UpgradeBuffer(newdisH)
                    End If
                    ' The polygon path ends here whether or not a hatch was made.
                    Exit Sub
                Else
                    ' The contour search works in the screen coordinates of the active window, and
                    ' in 3D the point is first shifted by the view origin. The section window has
                    ' no search, so indice stays non-positive and nothing is created.
                    If ThpFinCAD = ActiveWindowEnum.W2Dwin Then  'STD
                        TempXS = R2S2D.RealToScreenX(TempVert.x)
                        TempYS = R2S2D.RealToScreenY(TempVert.y)
                        SelezionaContorno(TempXS, TempYS, indice, Contorno)   'STD
                    ElseIf ThpFinCAD = ActiveWindowEnum.WSezwin Then
                    ElseIf ThpFinCAD = ActiveWindowEnum.W3Dwin Then
                        TempXS = R2S3D.RealToScreenX3D(TempVert.x - R2S3D.OrigineVista3D.x)
                        TempYS = R2S3D.RealToScreenY3D(TempVert.y - R2S3D.OrigineVista3D.y)
                        SelezionaContorno3D(TempXS, TempYS, indice, Contorno)   'STD
                    End If
                End If
                If indice > 0 Then
                    ' An open contour gets a warning instead of a hatch.
                    If ContornoChiuso(indice) Then
                        numdis = entGrafiche.GetCount()
                        CubeOfficeAppCore.Var_global.ReindirFileUndo()
                        CubeOfficeAppCore.Var_global.MemUndo.Write(Convert.ToInt16(TipoComandoUndo.ComandoSingolo))
                        CubeOfficeAppCore.Var_global.MemUndo.Write(CShort(ThpFinCAD))
                        CubeOfficeAppCore.Var_global.MemUndo.Write(numdis)
                        CubeOfficeAppCore.Var_global.MemUndo.Close()
                        numdis += 1 'Aggiornamento grafica 2D
                        Dim newdis2 As CubeDoc.Types.Disegno
                        newdis2 = entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum.HATCH)
                        Dim newCon As CubeDoc.Contorno = dbCon.ContornoByIndex(indice)
                        ' The hatch outline copies the contour's vertices 1 to NumV one by one.
                        newdis2.SetVertexCount(newCon.NumV, True)
                        For i As Int32 = 1 To newdis2.Num
                            newdis2.VertexCoords(i) = newCon.vertex(i)
                        Next
                        newdis2.Colore = CubeOfficeAppCore.Var_global.ImpostDis(1)
                        newdis2.TipoLin = CubeOfficeAppCore.Var_global.PubInteger(0)
                        newdis2.spessore = CubeOfficeAppCore.Var_global.ImpostDis(3)
                        newdis2.Flags = CubeOfficeAppCore.Var_global.PubInteger(1)
                        newdis2.SetVertexX(0, CubeOfficeAppCore.Var_global.PubPoint.x)
                        newdis2.SetVertexY(0, CubeOfficeAppCore.Var_global.PubPoint.y)
                        newdis2.SetVertexZ(0, CubeOfficeAppCore.Var_global.PubPoint.z)
                        If newdis2.TipoLin > 0 Then '0=campitura invisibile
                            GeneraCampitura(newdis2)
                        End If
                        UpgradeBuffer(newdis2)
                    Else
                        MessageBox.Show(MsgLoader.GetMsg(1688), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If
            End If
        End If
    End Sub
End Class

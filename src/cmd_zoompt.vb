' Centres the view on the topographic point whose name matches the typed text, ignoring case and
' surrounding blanks, and sizes the window around its symbol. Only the first match is used. When
' no point matches, or the command is not at step 1, nothing changes. After a match the graphics
' are redrawn and the stored prompt is restored.
Imports CubeOfficeAppCore

Friend Class Cmd_zoompt
    Inherits CmdBaseClass

    Public Shared Sub ZoomPuntoTopo(ByVal StriCmd As String)
        Dim ipt As Integer, Cos1 As Double, Cos2 As Double, Sin1 As Double, Sin2 As Double

        Dim thisDocument As CubeDoc.CubeDocument

        thisDocument = CubeOfficeAppCore.var_global.getActiveDocument()

        Dim PuntiTopo As CubeDoc.CubePuntiTopo

        PuntiTopo = thisDocument.GetPuntiTopo()
        If CmdIS.VarCmdS = 1 Then
            For ipt = 1 To PuntiTopo.GetCount()
                Dim itempt As CubeDoc.CubePuntoTopo
                itempt = PuntiTopo.PointByIndex(ipt)
                ' Points without a name are skipped. The first match ends the search through Exit
                ' Sub.
                If Not IsNothing(itempt.Nome) AndAlso (String.Compare(itempt.Nome, StriCmd.Trim, True) = 0) Then
                    If ThpFinCAD = AppWindowIDs.ActiveWindowEnum.RilievoPlanoAltimetrico Then
                        ' The 2D window reaches three symbol sizes plus one unit past the point on
                        ' each side: DimSimb 2 at x 100 gives 93 to 107.
                        R2S2D.vwpMinX = itempt.Pos.x - itempt.DimSimb * 3 - 1
                        R2S2D.vwpMaxX = itempt.Pos.x + itempt.DimSimb * 3 + 1
                        R2S2D.vwpMinY = itempt.Pos.y - itempt.DimSimb * 3 - 1
                        R2S2D.vwpMaxY = itempt.Pos.y + itempt.DimSimb * 3 + 1
                        R2S2D.FattoreScalaPixel(R2S2D.vwpFinX, R2S2D.vwpFinY, True)
                    ElseIf ThpFinCAD = AppWindowIDs.ActiveWindowEnum.TopografiaTridimensionale Then
                        ' Angles are multiplied by pi and divided by 200, so they are taken in gon
                        ' (400 per turn) and converted to radians.
                        Sin1 = Math.Sin(R2S3D.AngOriz * Math.PI / 200)
                        Cos1 = Math.Cos(R2S3D.AngOriz * Math.PI / 200)
                        Sin2 = Math.Sin(R2S3D.AngVert * Math.PI / 200)
                        Cos2 = Math.Cos(R2S3D.AngVert * Math.PI / 200)
                        ' The point, taken relative to the 3D view origin, is projected to
                        ' screen-plane coordinates. The window is that projection plus or minus
                        ' one symbol size.
                        R2S3D.MinX3D = frm_CAD3D.From3Dto2DX(R2S3D.DistPtoVis, Sin1, Sin2, Cos1, Cos2, itempt.Pos.x - R2S3D.OrigineVista3D.x, itempt.Pos.y - R2S3D.OrigineVista3D.y, itempt.Pos.z - R2S3D.OrigineVista3D.z) - itempt.DimSimb
                        R2S3D.MaxX3D = frm_CAD3D.From3Dto2DX(R2S3D.DistPtoVis, Sin1, Sin2, Cos1, Cos2, itempt.Pos.x - R2S3D.OrigineVista3D.x, itempt.Pos.y - R2S3D.OrigineVista3D.y, itempt.Pos.z - R2S3D.OrigineVista3D.z) + itempt.DimSimb
                        R2S3D.MinY3D = frm_CAD3D.From3Dto2DY(R2S3D.DistPtoVis, Sin1, Sin2, Cos1, Cos2, itempt.Pos.x - R2S3D.OrigineVista3D.x, itempt.Pos.y - R2S3D.OrigineVista3D.y, itempt.Pos.z - R2S3D.OrigineVista3D.z) - itempt.DimSimb
                        R2S3D.MaxY3D = frm_CAD3D.From3Dto2DY(R2S3D.DistPtoVis, Sin1, Sin2, Cos1, Cos2, itempt.Pos.x - R2S3D.OrigineVista3D.x, itempt.Pos.y - R2S3D.OrigineVista3D.y, itempt.Pos.z - R2S3D.OrigineVista3D.z) + itempt.DimSimb
                        R2S3D.FattoreScalaPixel(rito.FinX3D, rito.FinY3D)
                    End If
                    ' RilievoAltimetrico also reaches this line, but it has no branch above, so
                    ' that window is only redrawn.
                    RigeneraGrafica(False, False)
                    SetLblIstruz(CmdIS.IstruzMem)
                    CmdIS.MemToStd()
                    Exit Sub
                End If
            Next
        End If
    End Sub
End Class

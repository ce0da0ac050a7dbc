' Computes the extents of everything visible in the 3D view and writes them, re-expressed around a
' new view origin, into the R2S3D value obtained from the 3D window. It also routes drawing,
' highlighting and buffer-refresh requests to this form's 2D and 3D CAD windows, and supplies
' small screen and 3D geometry helpers. The extents routine reads the active document's layers and
' its entity, point, cloud, DEM, terrain-map and raster collections, so it needs an active
' document and a set mCAD3DWindow. OutOfScreen reads the 2D window's viewport size and uses
' ScreenIntersection against each viewport edge to reject segments that miss it. When asked, it
' then bounds the kept segments with ClipLine. Font selection and the plane and dot-product
' helpers work on their arguments alone.
Option Strict Off
Option Explicit On
Imports AxESRI
Imports CubeDoc.Types
Imports CubeCustomComponents
Imports CubeOfficeAppCore.var_global
Imports CubeDoc
Imports CubeOfficeAppCore


Imports System.Drawing.Imaging.ImageAttributes
Imports CubeOffice.GestioneFinestre
Imports System.Collections.Generic


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

    'determina gli estremi reali di vista 3d
    Friend Sub TrovaEstremiReali()


        ' Every collection is fetched from the active document once, up front. Items are merged
        ' into the extents below only when their layer is visible according to lyrs.
        Dim d = getActiveDocument()
        Dim lyrs = d.GetLayers()
        Dim ptTopo = d.GetPuntiTopo()
        Dim entRaster = d.GetEntRaster()
        Dim entCad = d.GetEntDisPianta()
        Dim clouds = d.GetPointClouds()
        Dim dems = d.GetDEMs()
        Dim mapps = d.GetMappeTerreno()

        'determina estremi delle visibilità
        Dim R2S3D = mCAD3DWindow.R2S3D

        With R2S3D
            ' Min fields start at a huge positive value and max fields at a huge negative one, so
            ' the first coordinate met on each axis replaces both. The same literals are tested
            ' again at the end to find axes nothing touched.
            .MinX_V3D = 9999999999999999999000000.0#
            .MinY_V3D = 9999999999999999999000000.0#
            .MaxX_V3D = -9999999999999999999000000.0#
            .MaxY_V3D = -9999999999999999999000000.0#
            .MinZ_V3D = 9999999999999999999000000.0#
            .MaxZ_V3D = -9999999999999999999000000.0#
            Dim NumPti, NumEnt, TipoEnt As Integer
            Dim EntDis As Disegno

            'determina estremi delle entita di disegno
            NumEnt = entCad.GetCount
            ' Drawing entities are indexed from 1 to GetCount, unlike the clouds, DEMs and terrain
            ' maps below, which are 0-based.
            For i = 1 To NumEnt
                EntDis = entCad.EntDisPiantaByIndex(i)
                If lyrs.IsLayerVisible(EntDis.Layer) Then
                    TipoEnt = EntDis.EntityType
                    Select Case TipoEnt
                        'gestione poligonali aperte e chiuse
                        Case 1, 5, 6, 7, 8, 9, 11, 13, 14, 15
                            ' These types are treated as vertex lists: each of the Num vertices,
                            ' indexed from 1, widens the box on all three axes.
                            NumPti = EntDis.Num
                            For j = 1 To NumPti
                                If EntDis.VertexCoords(j).x < .MinX_V3D Then
                                    .MinX_V3D = EntDis.VertexCoords(j).x
                                End If
                                If EntDis.VertexCoords(j).x > .MaxX_V3D Then
                                    .MaxX_V3D = EntDis.VertexCoords(j).x
                                End If
                                If EntDis.VertexCoords(j).y < .MinY_V3D Then
                                    .MinY_V3D = EntDis.VertexCoords(j).y
                                End If
                                If EntDis.VertexCoords(j).y > .MaxY_V3D Then
                                    .MaxY_V3D = EntDis.VertexCoords(j).y
                                End If
                                If EntDis.VertexCoords(j).z < .MinZ_V3D Then
                                    .MinZ_V3D = EntDis.VertexCoords(j).z
                                End If
                                If EntDis.VertexCoords(j).z > R2S3D.MaxZ_V3D Then
                                    .MaxZ_V3D = EntDis.VertexCoords(j).z
                                End If
                            Next
                            'gestione cerchio
                        Case 3, 4
                            ' Types 3 and 4 read vertex 1 as the centre and the x of vertex 2 as
                            ' the radius, applied to both X and Y; Z uses the centre only.
                            ' Example: centre (10,20,5) with radius 3 gives X 7..13, Y 17..23, Z
                            ' 5..5.
                            If EntDis.VertexCoords(1).x - EntDis.VertexCoords(2).x < .MinX_V3D Then
                                .MinX_V3D = EntDis.VertexCoords(1).x - EntDis.VertexCoords(2).x
                            End If
                            If EntDis.VertexCoords(1).x + EntDis.VertexCoords(2).x > .MaxX_V3D Then
                                .MaxX_V3D = EntDis.VertexCoords(1).x + EntDis.VertexCoords(2).x
                            End If
                            If EntDis.VertexCoords(1).y - EntDis.VertexCoords(2).x < .MinY_V3D Then
                                .MinY_V3D = EntDis.VertexCoords(1).y - EntDis.VertexCoords(2).x
                            End If
                            If EntDis.VertexCoords(1).y + EntDis.VertexCoords(2).x > .MaxY_V3D Then
                                .MaxY_V3D = EntDis.VertexCoords(1).y + EntDis.VertexCoords(2).x
                            End If
                            If EntDis.VertexCoords(1).z < .MinZ_V3D Then
                                .MinZ_V3D = EntDis.VertexCoords(1).z
                            End If
                            If EntDis.VertexCoords(1).z > .MaxZ_V3D Then
                                .MaxZ_V3D = EntDis.VertexCoords(1).z
                            End If
                            'gestione testi
                        Case 12
                            ' Text entities always contribute exactly nine stored vertices,
                            ' whatever their Num.
                            For j = 1 To 9
                                If EntDis.VertexCoords(j).x < .MinX_V3D Then
                                    .MinX_V3D = EntDis.VertexCoords(j).x
                                End If
                                If EntDis.VertexCoords(j).x > .MaxX_V3D Then
                                    .MaxX_V3D = EntDis.VertexCoords(j).x
                                End If
                                If EntDis.VertexCoords(j).y < .MinY_V3D Then
                                    .MinY_V3D = EntDis.VertexCoords(j).y
                                End If
                                If EntDis.VertexCoords(j).y > .MaxY_V3D Then
                                    .MaxY_V3D = EntDis.VertexCoords(j).y
                                End If
                                If EntDis.VertexCoords(j).z < .MinZ_V3D Then
                                    .MinZ_V3D = EntDis.VertexCoords(j).z
                                End If
                                If EntDis.VertexCoords(j).z > .MaxZ_V3D Then
                                    .MaxZ_V3D = EntDis.VertexCoords(j).z
                                End If
                            Next
                    End Select
                End If
            Next

            'punti
            Dim NumPt As Integer = ptTopo.GetCount()
            ' Topographic points are 1-based. A point counts only when its layer is visible and
            ' its Nome is not empty.
            For i = 1 To NumPt
                Dim PTop = ptTopo.PointByIndex(i)
                If lyrs.IsLayerVisible(PTop.Layer) And Not PTop.Nome = "" Then
                    If PTop.Pos.x < .MinX_V3D Then
                        .MinX_V3D = PTop.Pos.x
                    End If

                    If PTop.Pos.x > .MaxX_V3D Then
                        .MaxX_V3D = PTop.Pos.x
                    End If

                    If PTop.Pos.y < .MinY_V3D Then
                        .MinY_V3D = PTop.Pos.y
                    End If

                    If PTop.Pos.y > .MaxY_V3D Then
                        .MaxY_V3D = PTop.Pos.y
                    End If

                    If PTop.Pos.z < .MinZ_V3D Then
                        .MinZ_V3D = PTop.Pos.z
                    End If

                    If PTop.Pos.z > .MaxZ_V3D Then
                        .MaxZ_V3D = PTop.Pos.z
                    End If
                End If
            Next i

            ' Clouds are 0-based, so the upper bound is count minus one. An empty collection gives
            ' -1 and the loop does not run.
            NumPt = clouds.GetCount() - 1
            For i = 0 To NumPt
                Dim PTopCloud = clouds.PointCloudByIndex_Base0(i)
                Dim R3Dt As Types.coRect3d
                If lyrs.IsLayerVisible(PTopCloud.Layer) And PTopCloud.Caricata Then
                    ' A cloud contributes only when it is loaded and Get3DLimits reports success.
                    ' Its whole min/max box is merged, not its individual points.
                    If PTopCloud.Get3DLimits(R3Dt) Then
                        If R3Dt.min.x < .MinX_V3D Then
                            .MinX_V3D = R3Dt.min.x
                        End If

                        If R3Dt.max.x > .MaxX_V3D Then
                            .MaxX_V3D = R3Dt.max.x
                        End If

                        If R3Dt.min.y < .MinY_V3D Then
                            .MinY_V3D = R3Dt.min.y
                        End If

                        If R3Dt.max.y > .MaxY_V3D Then
                            .MaxY_V3D = R3Dt.max.y
                        End If

                        If R3Dt.min.z < .MinZ_V3D Then
                            .MinZ_V3D = R3Dt.min.z
                        End If

                        If R3Dt.max.z > .MaxZ_V3D Then
                            .MaxZ_V3D = R3Dt.max.z
                        End If
                    End If
                End If
            Next i

            'determina estremi dem
            NumPt = dems.GetCount() - 1
            For i = 0 To NumPt
                Dim DEMC = dems.DEMByIndex(i)
                ' A DEM counts only when it is loaded. It spans from Origine to Origine plus cell
                ' count times cell size on each horizontal axis, and from quotaMIN to quotaMAX
                ' vertically.
                If lyrs.IsLayerVisible(DEMC.Layer) And DEMC.Caricato Then
                    If DEMC.Origine.x < .MinX_V3D Then
                        .MinX_V3D = DEMC.Origine.x
                    End If
                    If DEMC.Origine.y < .MinY_V3D Then
                        .MinY_V3D = DEMC.Origine.y
                    End If

                    If DEMC.quotaMAX > .MaxZ_V3D Then
                        .MaxZ_V3D = DEMC.quotaMAX
                    End If

                    ' The origin is compared only with the minima and the far corner only with the
                    ' maxima. Example: origin (1000,2000) with 50 columns of 2 and 40 rows of 2.5
                    ' gives X 1000..1100 and Y 2000..2100.
                    If DEMC.Origine.x + DEMC.NColonne * DEMC.magliaX > .MaxX_V3D Then
                        .MaxX_V3D = DEMC.Origine.x + DEMC.NColonne * DEMC.magliaX
                    End If
                    If DEMC.Origine.y + DEMC.NRighe * DEMC.magliaY > .MaxY_V3D Then
                        .MaxY_V3D = DEMC.Origine.y + DEMC.NRighe * DEMC.magliaY
                    End If
                    If DEMC.quotaMIN < .MinZ_V3D Then
                        .MinZ_V3D = DEMC.quotaMIN
                    End If
                End If
            Next

            'determina estremi mesh poligonali
            If mapps.GetCount() > 0 And lyrs.IsLayerVisible(mapps.GetLayer()) Then
                ' All terrain maps share one layer, checked once in the If above. When it is
                ' visible, each vertex of each map is merged, using 0-based vertex indices up to
                ' NumV - 1.
                NumPt = mapps.GetCount() - 1
                For i = 0 To NumPt
                    Dim mp As CubeDoc.CubeMappaTerreno = mapps.MappaByIndex(i)
                    Dim NumV As Integer = mp.NumV - 1
                    For j = 0 To NumV
                        Dim V As Types.co3d = mp.Vertex(j)

                        If V.x < .MinX_V3D Then
                            .MinX_V3D = V.x
                        End If
                        If V.x > .MaxX_V3D Then
                            .MaxX_V3D = V.x
                        End If
                        If V.y < .MinY_V3D Then
                            .MinY_V3D = V.y
                        End If
                        If V.y > .MaxY_V3D Then
                            .MaxY_V3D = V.y
                        End If
                        If V.z < .MinZ_V3D Then
                            .MinZ_V3D = V.z
                        End If
                        If V.z > .MaxZ_V3D Then
                            .MaxZ_V3D = V.z
                        End If
                    Next
                Next
            End If

            'determina estremi raster
            NumPt = entRaster.GetCount()
            ' Rasters are 1-based and are skipped when their Layer is 0 or less, before the
            ' visibility test.
            For i = 1 To NumPt
                Dim rst As Types.RasterImage = entRaster.EntRasterByIndex(i)
                If rst.Layer > 0 AndAlso lyrs.IsLayerVisible(rst.Layer) Then
                    If rst.Origine.x < .MinX_V3D Then
                        .MinX_V3D = rst.Origine.x
                    End If
                    If rst.Origine.x > .MaxX_V3D Then
                        .MaxX_V3D = rst.Origine.x
                    End If
                    ' The origin and the far edge (origin plus bitmap pixels times scale) are both
                    ' tested against min and max. A negative scale that puts the far edge before
                    ' the origin still lands correctly. Example: origin x 500, width 200 px, scale
                    ' -0.5 gives x 400..500.
                    If rst.Origine.x + rst.Bmp.Width * rst.FattScalaX < .MinX_V3D Then
                        .MinX_V3D = rst.Origine.x + rst.Bmp.Width * rst.FattScalaX
                    End If
                    If rst.Origine.x + rst.Bmp.Width * rst.FattScalaX > .MaxX_V3D Then
                        .MaxX_V3D = rst.Origine.x + rst.Bmp.Width * rst.FattScalaX
                    End If
                    If rst.Origine.y < .MinY_V3D Then
                        .MinY_V3D = rst.Origine.y
                    End If
                    If rst.Origine.y > .MaxY_V3D Then
                        .MaxY_V3D = rst.Origine.y
                    End If
                    If rst.Origine.y + rst.Bmp.Height * rst.FattScalaY < .MinY_V3D Then
                        .MinY_V3D = rst.Origine.y + rst.Bmp.Height * rst.FattScalaY
                    End If
                    If rst.Origine.y + (rst.Bmp.Height * rst.FattScalaY) > .MaxY_V3D Then
                        .MaxY_V3D = rst.Origine.y + rst.Bmp.Height * rst.FattScalaY
                    End If
                End If
            Next i

            'limiti di default in caso di valori estremi rimasti invariati
            If .MinX_V3D = 9999999999999999999000000.0# Then .MinX_V3D = -10
            ' As with MinX just above, each remaining axis still at its starting literal falls
            ' back on its own to -10 or 10. With nothing visible, the box is -10..10 on every
            ' axis.
            If .MinY_V3D = 9999999999999999999000000.0# Then .MinY_V3D = -10
            If .MaxX_V3D = -9999999999999999999000000.0# Then .MaxX_V3D = 10
            If .MaxY_V3D = -9999999999999999999000000.0# Then .MaxY_V3D = 10
            If .MinZ_V3D = 9999999999999999999000000.0# Then .MinZ_V3D = -10
            If .MaxZ_V3D = -9999999999999999999000000.0# Then .MaxZ_V3D = 10

            ' The view origin is the box centre. It is computed before the widening below, which
            ' adds 5 on both sides and so leaves the centre unchanged.
            .OrigineVista3D.x = (.MaxX_V3D + .MinX_V3D) / 2.0#
            .OrigineVista3D.y = (.MaxY_V3D + .MinY_V3D) / 2.0#
            .OrigineVista3D.z = (.MaxZ_V3D + .MinZ_V3D) / 2.0#

            ' A zero-width X or Y range, for example a single visible point, is opened to 10
            ' units. Z is not widened, so a flat scene keeps MinZ equal to MaxZ.
            If .MinX_V3D = .MaxX_V3D Then
                .MinX_V3D -= 5
                .MaxX_V3D += 5
            End If

            If .MinY_V3D = .MaxY_V3D Then
                .MinY_V3D -= 5
                .MaxY_V3D += 5
            End If

            ' Extents are stored relative to OrigineVista3D. Example: X from 100 to 300 gives
            ' origin 200 and extents -100..100; a lone point at x 50 gives origin 50 and extents
            ' -5..5.
            .MaxX_V3D = .MaxX_V3D - .OrigineVista3D.x
            .MinX_V3D = .MinX_V3D - .OrigineVista3D.x
            .MaxY_V3D = .MaxY_V3D - .OrigineVista3D.y
            .MinY_V3D = .MinY_V3D - .OrigineVista3D.y
            .MaxZ_V3D = .MaxZ_V3D - .OrigineVista3D.z
            .MinZ_V3D = .MinZ_V3D - .OrigineVista3D.z
        End With
    End Sub



    Public Sub obsolete_MakePenBrush(ByRef Penna As Pen, ByRef BrushGen As SolidBrush, _
                            ByVal EntCAD As Disegno, ByVal NumLine As Short, ByRef idLine As Short, _
                            ByRef ESpess As Short, ByRef EClr As Short, ByRef ETl As Short)

    End Sub

    ''' <summary>
    ''' Sends a line-pattern draw to the 2D window when Dove is 1 and to the 3D window when Dove is
    ''' 3; any other value draws nothing. All other arguments, including HFinc, pass through
    ''' unchanged.
    ''' </summary>
    Friend Sub DisegnaMotivoLinea(ptoLin As co2d, idLine As Short, ScalaTL As Single, az As Double, gr As CubeOfficeAppCore.ExtendedGraphics, Penna As Pen, Dove As Short, Optional ByVal HFinc As Short = 0)
        If Dove = 1 Then   ' su 2d
            mCAD2DWindow.DisegnaMotivoLinea(ptoLin, idLine, ScalaTL, az, gr, Penna, HFinc)
        ElseIf Dove = 3 Then             ' su 3d
            mCAD3DWindow.DisegnaMotivoLinea(ptoLin, idLine, ScalaTL, az, gr, Penna, HFinc)
        End If
    End Sub

    Private Sub obsolete_DisegnaCursore2D(ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, _
                                  ByVal c2 As Double, ByVal csx As Integer, ByVal csy As Integer, _
                                  ByVal PosSnap As co3d, ByVal ValTipoSnap As Short)

    End Sub

    Friend Function obsolete_RealToScreenClippedLine(ByVal clipper As CubeNativeUtils.Clipper2D, ByRef xy() As Double) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Forwards the highlight to whichever of the 2D and 3D windows exist, to both when both do,
    ''' passing Nothing as the second argument. With neither window set, the call does nothing.
    ''' </summary>
    Friend Sub EvidenziaPuntoTopo(ByVal Snap_i As Integer)
        If Not IsNothing(mCAD2DWindow) Then

            mCAD2DWindow.EvidenziaPuntoTopo2D(Snap_i, Nothing)
        End If
        If Not IsNothing(mCAD3DWindow) Then

            mCAD3DWindow.EvidenziaPuntoTopo3D(Snap_i, Nothing)
        End If

    End Sub


    ''' <summary>
    ''' Uses the same fan-out as EvidenziaPuntoTopo: the point index goes to the buffer update of
    ''' each existing window.
    ''' </summary>
    Private Sub UpgradeBufferPuntoTopo(ByVal idxP As Integer)
        If Not IsNothing(mCAD2DWindow) Then

            mCAD2DWindow.UpgradeBufferPuntoTopo2D(idxP)

        End If
        If Not IsNothing(mCAD3DWindow) Then

            mCAD3DWindow.UpgradeBufferPuntoTopo3D(idxP)
        End If


    End Sub



    ''' <summary>
    ''' The contour index is fanned out the same way to each existing window.
    ''' </summary>
    Private Sub UpgradeBufferContorno(ByVal idxC As Integer)


        If Not IsNothing(mCAD2DWindow) Then
            mCAD2DWindow.UpgradeBufferContorno2D(idxC)
        End If
        If Not IsNothing(mCAD3DWindow) Then

            mCAD3DWindow.UpgradeBufferContorno3D(idxC)
        End If

    End Sub



    Public Sub obsolete_DisegnaCrocetta(ByVal posX As Double, ByVal posY As Double, ByVal gr As Graphics)


    End Sub


    Private Sub obsolete_DisegnoDinamicoSingolaEnt(ByVal EntCAD As Disegno, ByVal gr As Graphics, _
                                           ByVal mouseX As Double, ByVal mouseY As Double)
    End Sub

    Public Sub obsolete_ControlloDirezione(ByVal xlin1 As Double, ByVal ylin1 As Double, _
                                   ByVal zlin1 As Double, ByRef xlin2 As Double, _
                                   ByRef ylin2 As Double, ByRef zlin2 As Double, Optional ByVal flag As Integer = 0)

    End Sub

    Private Sub obsolete_DisegnaGrafica(ByVal BufferGraphic As Graphics, ByVal Fast As Boolean, ByVal NoVideo As Boolean)

    End Sub
    Private Sub obsolete_DisegnaSimboloPunto(ByVal Punto As CubeDoc.CubePuntoTopo, ByVal Penna As Pen, ByVal PosX As Double, ByVal PosY As Double, ByVal BufferGraphic As Graphics)

    End Sub

    ''' <summary>
    ''' Delegates directly to the 2D window with the same arguments.
    ''' </summary>
    Friend Sub DisegnaTerminazioniQuotatura(ByVal EntCAD As Disegno, ByVal BrushGen As SolidBrush, ByVal Penna As Pen, ByVal BufferGraphic As CubeOfficeAppCore.ExtendedGraphics)
        mCAD2DWindow.DisegnaTerminazioniQuotatura(EntCAD, BrushGen, Penna, BufferGraphic)

    End Sub

    ''' <summary>
    ''' Delegates directly to the 2D window with the same arguments.
    ''' </summary>
    Friend Sub DisegnaLineeConMotivo(ByVal BufferGraphic As CubeOfficeAppCore.ExtendedGraphics, ByVal EntCad As Types.Disegno, ByVal Penna As Pen, ByVal idLine As Short)
        mCAD2DWindow.DisegnaLineeConMotivo(BufferGraphic, EntCad, Penna, idLine)
    End Sub

    ''' <summary>
    ''' Spessore 1 adds Bold, TipoLin 1 adds Underline and Flags 1 adds Italic; all three at 0 give
    ''' Regular. The family name comes from StriNomi. Example: Spessore 1, TipoLin 0, Flags 1 yields
    ''' Bold Or Italic. Only 0/1 combinations have a branch, so any other value leaves FontGen,
    ''' passed ByRef, as it was on entry.
    ''' </summary>
    Friend Sub ImpostaFont(ByRef FontGen As Font, ByVal EntCAD As Disegno, ByVal FontDim As Single)
        If EntCAD.Spessore = 0 And EntCAD.TipoLin = 0 And EntCAD.Flags = 0 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Regular)
        ElseIf EntCAD.Spessore = 1 And EntCAD.TipoLin = 1 And EntCAD.Flags = 1 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Underline Or FontStyle.Bold Or FontStyle.Italic)
        ElseIf EntCAD.Spessore = 0 And EntCAD.TipoLin = 1 And EntCAD.Flags = 1 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Underline Or FontStyle.Italic)
        ElseIf EntCAD.Spessore = 1 And EntCAD.TipoLin = 0 And EntCAD.Flags = 1 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Bold Or FontStyle.Italic)
        ElseIf EntCAD.Spessore = 1 And EntCAD.TipoLin = 1 And EntCAD.Flags = 0 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Underline Or FontStyle.Bold)
        ElseIf EntCAD.Spessore = 0 And EntCAD.TipoLin = 0 And EntCAD.Flags = 1 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Italic)
        ElseIf EntCAD.Spessore = 1 And EntCAD.TipoLin = 0 And EntCAD.Flags = 0 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Bold)
        ElseIf EntCAD.Spessore = 0 And EntCAD.TipoLin = 1 And EntCAD.Flags = 0 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Underline)
        End If

    End Sub


    Public Sub obsolete_UpgradeBuffer2D(ByVal ED As Types.Disegno, ByVal BufferGr As Graphics)

    End Sub

    Private Sub obsolete_UpgradeBufferPuntoTopo2D(ByVal idxP As Integer)

    End Sub

    Private Sub obsolete_UpgradeBufferContorno2D(ByVal idxC As Integer)

    End Sub
    Private Sub obsolete_PuntiNotevoliEnt(ByVal EntCad As Disegno, ByVal BufferGr As Graphics)

    End Sub


    Private Sub obsolete_EvidenziaRaster(ByVal idImg As Short, ByVal BufferGr As Graphics)

    End Sub

    Private Sub obsolete_EvidenziaDin(ByVal Snap_i As Integer)

    End Sub

    Friend Sub obsolete_DisegnaSimboloSnap(ByVal TipoSnap As Short, ByVal CurPosX As Double, ByVal CurPosY As Double, ByVal BufferGr As Graphics)

    End Sub

    Private Sub DisegnaRaster(ByVal BufferGraphic As Graphics, ByVal Fast As Boolean)


    End Sub

    ''' <summary>
    ''' Reports whether segment p1-p2 meets segment p3-p4. The two infinite lines are intersected
    ''' from their slopes, and the point is then checked against both segments' bounding boxes,
    ''' widened by Teta. Example: (0,0)-(10,10) against (0,10)-(10,0) has slopes 1 and -1 and meets
    ''' at (5,5), which lies in both boxes, so the result is True.
    ''' </summary>
    Friend Function ScreenIntersection(ByVal xp1 As Single, ByVal yp1 As Single, ByVal xp2 As Single, ByVal yp2 As Single, ByVal xp3 As Single, ByVal yp3 As Single, ByVal xp4 As Single, ByVal yp4 As Single) As Boolean
        Dim x1, y1, x2, y2 As Single
        Dim x11, x22 As Single
        Dim y11, y22 As Single
        Dim X, Y As Single
        Dim MZeroPId, MZeroSegno As Double  ' coeff angolari

        Dim xtmp As Single
        Dim ytmp As Single
        MZeroPId = 9.0E+15
        MZeroSegno = 9.0E+15
        ' With Option Strict Off, a non-zero Single difference converts to True. The slope is
        ' therefore computed only for non-vertical segments; vertical ones keep 9.0E+15.
        If (xp2 - xp1) Then MZeroPId = (yp2 - yp1) / (xp2 - xp1)
        If (xp4 - xp3) Then MZeroSegno = (yp4 - yp3) / (xp4 - xp3)

        ' Slopes within Teta of each other, meaning parallel or both vertical, are reported as
        ' intersecting without checking where the segments lie.
        If Math.Abs(MZeroPId - MZeroSegno) < Teta Then
            ScreenIntersection = True
        Else

            X = ((xp1 * MZeroPId - yp1 - xp3 * MZeroSegno + yp3) / (MZeroPId - MZeroSegno))
            Y = X * MZeroPId - xp1 * MZeroPId + yp1
            ' caso particolare pendenza 0
            If Math.Abs(xp2 - xp1) < Teta Then X = xp1
            If Math.Abs(xp4 - xp3) < Teta Then X = xp3
            If Math.Abs(yp2 - yp1) < Teta Then Y = yp1
            If Math.Abs(yp4 - yp3) < Teta Then Y = yp3


            ' Two segments with the same endpoints, in either order, are reported as not
            ' intersecting.
            If (Math.Abs(xp1 - xp3) < Teta And Math.Abs(yp1 - yp3) < Teta And Math.Abs(xp2 - xp4) < Teta And Math.Abs(yp2 - yp4) < Teta) _
                Or (Math.Abs(xp1 - xp4) < Teta And Math.Abs(yp1 - yp4) < Teta And Math.Abs(xp2 - xp3) < Teta And Math.Abs(yp2 - yp3) < Teta) Then

                ScreenIntersection = False
            Else
                ' The endpoints are copied and then swapped so that x1,y1 and x11,y11 hold each
                ' segment's larger coordinates and x2,y2 and x22,y22 its smaller ones. These form
                ' the bounding boxes for the final test.
                x1 = xp1
                x2 = xp2
                y1 = yp1
                y2 = yp2

                x11 = xp3
                x22 = xp4
                y11 = yp3
                y22 = yp4
                ' è un trapezio

                If x2 > x1 Then
                    xtmp = x2
                    x2 = x1
                    x1 = xtmp
                End If

                If y2 > y1 Then
                    ytmp = y2
                    y2 = y1
                    y1 = ytmp
                End If

                If x22 > x11 Then
                    xtmp = x22
                    x22 = x11
                    x11 = xtmp
                End If

                If y22 > y11 Then
                    ytmp = y22
                    y22 = y11
                    y11 = ytmp
                End If

                ' The point must fall within Teta of both boxes. AndAlso skips the second box when
                ' the first already fails.
                If (X >= x2 - Teta And X <= x1 + Teta And Y >= y2 - Teta And Y <= y1 + Teta) _
            AndAlso (X >= x22 - Teta And X <= x11 + Teta And Y >= y22 - Teta And Y <= y11 + Teta) Then
                    ScreenIntersection = True
                Else
                    ScreenIntersection = False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Decides whether a screen segment lies wholly outside the 2D viewport, which spans 0..vwpFinX
    ''' by 0..vwpFinY. With no 2D window, the segment is always out. When the segment is kept and
    ''' Clip is True, ClipLine rewrites the ByRef endpoints in place.
    ''' </summary>
    Public Function OutOfScreen(ByRef Xpar As Single, ByRef Ypar As Single, _
                                ByRef Xfin As Single, ByRef Yfin As Single, ByVal Clip As Boolean) As Boolean
        Dim R2S2D As CalcR2S2D
        If IsNothing(mCAD2DWindow) Then
            Return True
        End If

        ' Both endpoints beyond the same viewport edge means the segment cannot be visible.
        ' Example: with vwpFinX 800, (-10,-5) to (-20,100) is rejected because both x values are
        ' below 0.
        R2S2D = mCAD2DWindow.R2S2D

        ' Verifica che il segmento sia non visibile totalmente
        If (Xpar < 0 And Xfin < 0) Or (Ypar < 0 And Yfin < 0) Or (Xpar > R2S2D.vwpFinX And Xfin > R2S2D.vwpFinX) _
        Or (Ypar > R2S2D.vwpFinY And Yfin > R2S2D.vwpFinY) Then
            OutOfScreen = True
            Exit Function
        Else
            ' When any endpoint is off screen, the segment is kept only if it crosses one of the
            ' four viewport edges: top, right, bottom, then left. Segments fully inside skip this
            ' test.
            If Xpar < 0 Or Xpar > R2S2D.vwpFinX Or Xfin < 0 Or Xfin > R2S2D.vwpFinX Or Ypar < 0 Or Ypar > R2S2D.vwpFinY Or Yfin < 0 _
            Or Yfin > R2S2D.vwpFinY Then
                If Not ScreenIntersection(Xpar, Ypar, Xfin, Yfin, 0, 0, R2S2D.vwpFinX, 0) _
                And Not ScreenIntersection(Xpar, Ypar, Xfin, Yfin, R2S2D.vwpFinX, 0, R2S2D.vwpFinX, R2S2D.vwpFinY) _
                And Not ScreenIntersection(Xpar, Ypar, Xfin, Yfin, R2S2D.vwpFinX, R2S2D.vwpFinY, 0, R2S2D.vwpFinY) _
                And Not ScreenIntersection(Xpar, Ypar, Xfin, Yfin, 0, R2S2D.vwpFinY, 0, 0) Then
                    OutOfScreen = True
                    Exit Function
                End If
            End If
        End If
        If Clip Then
            ClipLine(Xpar, Ypar, Xfin, Yfin)
        End If
        OutOfScreen = False
    End Function


    ''' <summary>
    ''' Pulls each endpoint coordinate beyond ±10000 back to exactly ±10000 and recomputes the other
    ''' coordinate on the same line. Intercetta and yIntercetta keep the original start point, so
    ''' later steps still use the unchanged line after Xpar or Ypar moves. Example: (0,0) to
    ''' (20000,10000) has slope 0.5, so Xfin becomes 10000 and Yfin becomes 10000 * 0.5 = 5000.
    ''' </summary>
    Friend Sub ClipLine(ByRef Xpar As Single, ByRef Ypar As Single, ByRef Xfin As Single, ByRef Yfin As Single)
        Dim Intercetta As Single = Xpar
        Dim yIntercetta As Single = Ypar
        Dim ValMaxE As Single = 10000  'valore massimo entità da clippare

        ' The slope defaults to 9.0E+30 for a vertical segment, and the inverse slope to 9.0E+30
        ' for a horizontal one. The recomputations below use these values as they are.
        Dim Pendenza As Double = 9.0E+30
        'se esiste pendenza
        If Xfin - Xpar <> 0 Then Pendenza = (Yfin - Ypar) / (Xfin - Xpar)

        Dim PendenzaInversa As Double 'coeff angolare inverso 
        PendenzaInversa = 9.0E+30
        If Pendenza <> 0 Then PendenzaInversa = 1 / Pendenza


        ' The start point is corrected on X first, then on Y. A point far out on both axes
        ' therefore ends with Y clamped and X taken from the line at that Y.
        If Xpar > ValMaxE Or Xpar < -ValMaxE Then
            Xpar = ValMaxE * Math.Sign(Xpar)
            Ypar = ((Xpar - Intercetta) * Pendenza) + yIntercetta

        End If
        If Ypar > ValMaxE Or Ypar < -ValMaxE Then
            Ypar = ValMaxE * Math.Sign(Ypar)
            Xpar = ((Ypar - yIntercetta) * PendenzaInversa) + Intercetta

        End If

        ' The end point follows the same X-then-Y order.
        If Xfin > ValMaxE Or Xfin < -ValMaxE Then

            Xfin = ValMaxE * Math.Sign(Xfin)
            Yfin = ((Xfin - Intercetta) * Pendenza) + yIntercetta

        End If
        If Yfin > ValMaxE Or Yfin < -ValMaxE Then

            Yfin = ValMaxE * Math.Sign(Yfin)
            Xfin = ((Yfin - yIntercetta) * PendenzaInversa) + Intercetta

        End If
    End Sub

    Private Function obsolete_OutOfLimit2D(ByVal PosX As Double, ByVal PosY As Double) As Boolean


    End Function

    Private Function obsolete_OutOfLimit2D(ByVal P As CubeDoc.CubePuntoTopo) As Boolean


    End Function

    ''' <summary>
    ''' Returns True when either coordinate exceeds 9999999 in magnitude. The bounds are exclusive,
    ''' so exactly ±9999999 counts as inside.
    ''' </summary>
    Friend Function PointOutGDI(ByVal ScreenPoint As PointF) As Boolean
        If ScreenPoint.X > 9999999.0# Or ScreenPoint.Y > 9999999.0# _
        Or ScreenPoint.X < _
            -9999999.0# Or ScreenPoint.Y < -9999999.0# Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Area text is drawn only when the 2D window is the active one; otherwise the call does
    ''' nothing.
    ''' </summary>
    Private Sub DisegnaTestoValoreArea(ByVal idPoli As Integer, ByVal BufferGraphic As CubeOfficeAppCore.ExtendedGraphics)
        If getActiveWindow() = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.CAD2D Then
            mCAD2DWindow.DisegnaTestoValoreArea(idPoli, BufferGraphic)
        End If

    End Sub


    Friend Sub obsolete_DisegnaCursore3D(ByVal crx As Double, ByVal cry As Double, ByVal PosSnap As co3d, ByVal ValTipoSnap As Short)


    End Sub

    Public Function obsolete_From3Dto2DX(ByVal dpv As Double, ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double, ByVal cpX As Double, ByVal cpY As Double, ByVal cpZ As Double) As Double

        Return 0

    End Function


    Public Function obsolete_From3Dto2DY(ByVal dpv As Double, ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double, ByVal cpX As Double, ByVal cpY As Double, ByVal cpZ As Double) As Double
        Return 0

    End Function

    Friend Sub obsolete_From2Dto3D(ByVal dpv As Double, ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double, ByVal X2d As Double, ByVal Y2d As Double, ByVal Zc As Double, ByRef X3d As Double, ByRef Y3d As Double, ByRef Z3d As Double)

    End Sub


    Private Sub obsolete_UpgradeBuffer3D(ByVal ED As Types.Disegno, ByVal BufferGr As Graphics)


    End Sub


    Private Sub obsolete_UpgradeBufferPuntoTopo3D(ByVal idxP As Integer)

    End Sub


    Private Sub obsolete_UpgradeBufferContorno3D(ByVal idxC As Integer)


    End Sub

    Private Sub obsolete_DrawFieldbookSchemaLines3D(ByVal G As Graphics, ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double, ByVal list As System.Collections.Generic.List(Of LineaSchemaLib))

    End Sub

    Private Sub obsolete_DisegnaGrafica3D(ByVal BufferGraphic As Graphics, ByVal Fast As Boolean, ByVal NoVideo As Boolean)

    End Sub
    ''' <summary>
    ''' Example: (1,2,3) dot (4,5,6) = 4 + 10 + 18 = 32.
    ''' </summary>
    Friend Shared Function DotProduct(ByVal a As co3d, ByVal b As co3d) As Double
        Return (a.x * b.x) + (a.y * b.y) + (a.z * b.z)
    End Function

    ''' <summary>
    ''' Fits the plane z = c1*x + c2*y + c3 through three points. Each slope is solved from the edge
    ''' vectors p2-p1 and p3-p1 by Cramer's rule, then c3 from p1. Example: p1 (0,0,0), p2 (1,0,1),
    ''' p3 (0,1,2) give c1 = -1/-1 = 1, c2 = 2/1 = 2 and c3 = 0. If a denominator is zero, that
    ''' coefficient becomes 1.0E+30, the others 0, and the method returns early.
    ''' </summary>
    Public Shared Sub Piano3Pti(ByVal p1 As co3d, ByVal p2 As co3d, ByVal p3 As co3d, ByRef c1 As Double, ByRef c2 As Double, ByRef c3 As Double)

        'ax=x, by=y, c=c3: trovare a n.b b n.b c n.b.!!! 
        Dim Num As Double
        Dim Den As Double
        Num = (p3.z - p1.z) * (p2.y - p1.y) - (p2.z - p1.z) * (p3.y - p1.y)
        Den = (p3.x - p1.x) * (p2.y - p1.y) - (p2.x - p1.x) * (p3.y - p1.y)
        ' On this single-line If, every statement after Else, Exit Sub included, runs only when
        ' Den is zero.
        If Den <> 0 Then c1 = (Num) / (Den) Else c1 = 1.0E+30 : c2 = 0 : c3 = 0 : Exit Sub
        Num = (p3.z - p1.z) * (p2.x - p1.x) - (p2.z - p1.z) * (p3.x - p1.x)
        Den = (p3.y - p1.y) * (p2.x - p1.x) - (p2.y - p1.y) * (p3.x - p1.x)
        If Den <> 0 Then c2 = (Num) / (Den) Else c1 = 0 : c2 = 1.0E+30 : c3 = 0 : Exit Sub
        c3 = p1.z - (c1 * p1.x) - (c2 * p1.y)

    End Sub

End Class

Imports System.Drawing
Imports CubeDoc.Types
Imports CubeOfficeAppCore
Imports Xunit

Namespace Draw
    ''' <summary>Drawing of document entities: needs CubeDoc (and AppShared's colour table).</summary>
    Public Class DrawDocTests

        <Fact>
        Public Sub LineEntityIsDrawnIntoThe3DBufferSeenFromAbove()
            Dim ent As New Disegno
            ' A horizontal line at y = 50 from x 0 to 100 with colour index 1.
            ent.Tipo = EntityTypeEnum.Linea : ent.Colore = 1
            ent.SetVertexCount(2)
            ent.SetVertexCoords(1, 0, 50, 0)
            ent.SetVertexCoords(2, 100, 50, 0)
            Dim g3 As New Graf3D(50, 50, 0, 0, 0, 1000000000.0, 1, 110, 110, -55, -55)
            Using buf As New GraphicBuffers3D
                buf.Init3D(110, 110, Color.White, Nothing, 0, 0)
                g3.UpgradeBuffer3D(ent, buf.BufferGraphic3D, Color.White, False, False)
                ' The expected colour is entry 1 of the shared colour table, the entity's Colore.
                Dim atteso As Integer = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(1).ToArgb()
                Assert.Equal(atteso, buf.BufferBitmap3D.GetPixel(55, 55).ToArgb())
                Assert.Equal(Color.White.ToArgb(), buf.BufferBitmap3D.GetPixel(20, 55).ToArgb())
            End Using
        End Sub

        <Fact>
        Public Sub HatchOfASquareGivesOneLinePerStepInside()
            Dim h As New HatchData
            Dim x() As Double = {0, 0, 10, 10, 0}, y() As Double = {0, 0, 0, 10, 10}
            Dim f As New fillPolygon With {.angle_pattern = 0, .scale_pattern = 2}
            f.fill_polygon(1, x, y, 4, 0, h)
            Assert.Equal(5, h.used)
            Assert.Equal(0.0, h.getLine(0).x1, 9)
            Assert.Equal(10.0, h.getLine(0).x2, 9)
            Assert.Equal(8.0, h.getLine(4).y1, 9)
        End Sub

        <Fact>
        Public Sub FilletReplacesTheCornerOnlyWhenTheRadiusFits()
            ' The fillet gets no reference to the polyline, so the polyline is reached through the
            ' active document created here.
            var_global.createAndActivateDocument(New CubeDoc.CubeDocument.CreateCubeDocumentOptions())
            Dim pl As Disegno = var_global.getActiveDocument().GetEntDisPianta().AddNewEntityOfType_AutoUID(EntityTypeEnum.POLIGONO)
            pl.SetVertexCount(3)
            pl.SetVertexCoords(1, 0, 10, 0)
            pl.SetVertexCoords(2, 0, 0, 0)
            pl.SetVertexCoords(3, 10, 0, 0)
            Dim racc As New cls_raccordi
            ' Radius 50 does not fit on legs of length 10: the call returns False and the polyline
            ' keeps 3 vertices.
            Assert.False(racc.RaccordoCircolarePlanim(1, 2, 50, 3))
            Assert.Equal(3, pl.Num)
            ' Radius 2 fits: the corner (0,0) becomes the tangent points (0,2) and (2,0), with the
            ' arc midpoint of centre (2,2) between them at (2 - √2, 2 - √2), 5 vertices in all.
            Assert.True(racc.RaccordoCircolarePlanim(1, 2, 2, 3))
            Assert.Equal(5, pl.Num)
            Assert.Equal(2.0, pl.VertexCoords(2).y, 9)
            Assert.Equal(2 - Math.Sqrt(2), pl.VertexCoords(3).x, 9)
            Assert.Equal(2.0, pl.VertexCoords(4).x, 9)
        End Sub

    End Class
End Namespace

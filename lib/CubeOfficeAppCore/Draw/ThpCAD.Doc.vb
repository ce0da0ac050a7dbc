Namespace CubeOfficeAppCore

    Partial Public Class ThpCAD

        ''' <summary>The lowest block number from primo up that no entity of the active drawing uses.</summary>
        Public Function FreeBlock(ByVal finestra As Integer, ByVal primo As Integer) As Integer
            Dim ents As CubeDoc.CubeEntDisPianta = var_global.getActiveDocument().GetEntDisPianta()
            Dim usati As New HashSet(Of Integer)
            For i As Integer = 1 To ents.GetCount()
                usati.Add(ents.EntDisPiantaByIndex(i).NumBlocco)
            Next
            Dim n As Integer = primo
            While usati.Contains(n)
                n += 1
            End While
            Return n
        End Function

        ''' <summary>Clips a segment in plan-view pixels to the view's panel; False when it lies wholly outside.</summary>
        Public Function DrawClipLine(ByRef x1 As Single, ByRef y1 As Single, ByRef x2 As Single, ByRef y2 As Single) As Boolean
            Dim r As CalcR2S2D = AppReferences.RitoIntf.GetR2S2D()
            Dim cl As New CubeNativeUtils.Clipper2D
            cl.SetClipBounds(0, 0, r.vwpFinX, r.vwpFinY)
            Return cl.ClipLine(x1, y1, x2, y2)
        End Function

    End Class

End Namespace

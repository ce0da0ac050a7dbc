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

    End Class

End Namespace

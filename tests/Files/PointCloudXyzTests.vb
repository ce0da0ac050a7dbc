Imports Xunit
Imports CubePCLCoreInterop

Namespace FilesTests
    Public Class PointCloudXyzTests

        ''' <summary>
        ''' Writes the text to a temp path with the given extension and loads it into a new cloud
        ''' returned through nuvola. It then deletes the written file and returns LoadFromFile's
        ''' code, where 0 means success.
        ''' </summary>
        Private Shared Function Carica(ByVal estensione As String, ByVal testo As String, ByRef nuvola As StxPointCloud) As Integer
            Dim f As String = IO.Path.ChangeExtension(IO.Path.GetTempFileName(), estensione)
            IO.File.WriteAllText(f, testo)
            nuvola = New StxPointCloud
            Dim esito As Integer = nuvola.LoadFromFile(f, 0)
            IO.File.Delete(f)
            Return esito
        End Function

        <Fact>
        Public Sub ReadsXyzWithAnySeparatorAndExtraColumns()
            Dim nuvola As StxPointCloud = Nothing
            ' A '#' line and an empty line are skipped. Spaces, commas, tabs and semicolons all
            ' separate values, columns past the third are ignored, and 9e1 reads as 90. Index 2
            ' (0-based) is the third point.
            Assert.Equal(0, Carica(".xyz", "# x y z" & vbLf & "1.5 2 -3" & vbLf & vbLf & "4,5,6,255,0,0" & vbLf & "7" & vbTab & "8;9e1" & vbLf, nuvola))
            Assert.Equal(3, nuvola.GetNumP())
            Dim x, y, z As Double
            nuvola.GetPoint_Base0(2, x, y, z)
            Assert.Equal({7.0, 8.0, 90.0}, {x, y, z})
        End Sub

        <Fact>
        Public Sub RefusesLineWithoutThreeNumbers()
            Dim nuvola As StxPointCloud = Nothing
            ' One line with only two numbers makes the whole load fail and leaves no points, not
            ' even the valid first one.
            Assert.NotEqual(0, Carica(".xyz", "1 2 3" & vbLf & "4 5" & vbLf, nuvola))
            Assert.Equal(0, nuvola.GetNumP())
        End Sub

        <Fact>
        Public Sub LasIsNotSupported()
            Dim nuvola As StxPointCloud = Nothing
            Assert.Equal(StxPointCloud.LOAD_FORMATO_NON_SUPPORTATO, Carica(".las", "1 2 3", nuvola))
        End Sub

    End Class
End Namespace

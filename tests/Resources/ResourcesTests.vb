Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports System.Text.RegularExpressions
Imports Xunit

Public Class ResourcesTests

    <Fact>
    Public Sub EveryMyResourcesNameGivesItsDeclaredType()
        ' The ResourceManager and Culture properties are skipped, leaving one property per
        ' resource.
        Dim props = GetType(CubeOffice.My.Resources.Resources).GetProperties(BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public)
        Dim n = 0
        For Each p In props.Where(Function(x) x.PropertyType IsNot GetType(ResourceManager) AndAlso x.PropertyType IsNot GetType(Globalization.CultureInfo))
            Dim v = p.GetValue(Nothing)
            Assert.True(v IsNot Nothing, p.Name)
            Assert.IsType(p.PropertyType, v)
            ' Byte-array resources are loaded as cursors and must each be 32 by 32 pixels.
            If TypeOf v Is Byte() Then
                Using c As New Cursor(New MemoryStream(DirectCast(v, Byte())))
                    Assert.Equal(New Size(32, 32), c.Size)
                End Using
            End If
            n += 1
        Next
        ' Pins the number of resources, so adding or removing one must change this count.
        Assert.Equal(134, n)
    End Sub

    <Fact>
    Public Sub EveryKeyAFormDesignerReadsIsInItsResx()
        ' The source folder is four levels above the test assembly's folder.
        Dim src = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(ResourcesTests).Assembly.Location), "..", "..", "..", "..", "src"))
        Dim asm = GetType(CubeOffice.My.MySettings).Assembly
        ' Group 1 takes the form type of a designer's ComponentResourceManager, selecting the set
        ' "CubeOffice.<type>"; groups 2 and 3 take each key read with GetObject and its cast type.
        ' Each file must open its manager before its first GetObject.
        Dim re As New Regex("ComponentResourceManager\(GetType\((\w+)\)\)|CType\(resources\.GetObject\(""([^""]+)""\), ([\w.]+)\)")
        Dim n = 0
        For Each f In Directory.GetFiles(src, "*.vb")
            Dim rm As ResourceManager = Nothing
            For Each m As Match In re.Matches(File.ReadAllText(f))
                If m.Groups(1).Success Then
                    rm = New ResourceManager("CubeOffice." & m.Groups(1).Value, asm)
                Else
                    Dim v = rm.GetObject(m.Groups(2).Value)
                    Assert.True(v IsNot Nothing, Path.GetFileName(f) & ": " & m.Groups(2).Value)
                    ' The cast type is looked up in the drawing assembly first, then in the
                    ' Windows Forms one.
                    Assert.IsAssignableFrom(If(GetType(Image).Assembly.GetType(m.Groups(3).Value), GetType(Form).Assembly.GetType(m.Groups(3).Value)), v)
                    n += 1
                End If
            Next
        Next
        ' Over 1000 keys, so a pattern that stops matching fails here.
        Assert.True(n > 1000)
        Dim il As New ImageList()
        il.ImageStream = DirectCast(New ResourceManager("CubeOffice.rito", asm).GetObject("ImageList.ImageStream"), ImageListStreamer)
        Assert.Equal(64, il.Images.Count)
        Assert.Equal(DockStyle.Fill, New ResourceManager("CubeOffice.frm_CAD2D", asm).GetObject("PicCADPianta.Dock"))
    End Sub

    <Fact>
    Public Sub EverySettingHasAUsableDefault()
        Dim s = CubeOffice.My.MySettings.Default
        For Each p In s.Properties.Cast(Of Configuration.SettingsProperty)()
            Assert.True(s(p.Name) IsNot Nothing, p.Name)
        Next
    End Sub

    <Fact>
    Public Sub ASavedSettingReadsBackAfterReload()
        Dim s = CubeOffice.My.MySettings.Default
        Dim old = s.LastPtoAux
        Try
            ' A unique value, so an earlier saved value can't pass; Reload must discard the
            ' in-memory change and bring back the saved one, and the old value is restored and
            ' saved whatever happens.
            s.LastPtoAux = "T" & Guid.NewGuid().ToString("N")
            Dim saved = s.LastPtoAux
            s.Save()
            s.LastPtoAux = "changed"
            s.Reload()
            Assert.Equal(saved, s.LastPtoAux)
        Finally
            s.LastPtoAux = old
            s.Save()
        End Try
    End Sub
End Class

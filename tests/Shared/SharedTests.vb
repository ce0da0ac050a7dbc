Imports System.Globalization
Imports System.Threading
Imports AppShared
Imports CubeOfficeAppCore
Imports Xunit

Namespace SharedParts

    Public Class StringUtilsTests

        <Fact>
        Public Sub EstraiFillsZeroBasedFieldsAndClearsTheRest()
            ' The first call leaves three fields, so the second, with two, shows the old third
            ' field cleared.
            Assert.Equal(3, AppShared.StringUtils.estrai(";", "F;name;fc"))
            Assert.Equal(2, AppShared.StringUtils.estrai(";", "pts;7"))
            ' Fields are numbered from 0 and read through the AppShared module, the AppSharedCS
            ' class and the imported name, which must agree.
            Assert.Equal("pts", AppShared.StringUtils.StrEstr(0))
            Assert.Equal("7", AppSharedCS.StringUtils.StrEstr(1))
            Assert.Equal("", StrEstr(2))
        End Sub

        <Fact>
        Public Sub EstraiCountsEmptyAndTrailingFields()
            ' Empty text has no fields, text without a separator has one, and a trailing separator
            ' adds an empty field, so "1|2|" has 3; a two-character separator works the same.
            Assert.Equal(0, estrai("|", ""))
            Assert.Equal(1, estrai("|", "sezione"))
            Assert.Equal(3, estrai("|", "1|2|"))
            Assert.Equal(2, estrai(vbCrLf, "riga1" & vbCrLf & "riga2"))
        End Sub

        <Fact>
        Public Sub SplitStrToArrayGivesNothingForEmptyText()
            ' Empty text gives Nothing rather than an empty array.
            Assert.Null(AppSharedCS.StringUtils.SplitStrToArray(";", ""))
            Assert.Equal(New String() {"cp", "3", "4"}, AppSharedCS.StringUtils.SplitStrToArray(";", "cp;3;4"))
        End Sub

        <Fact>
        Public Sub CompactstringKeepsTheFileName()
            Using f As New Font(FontFamily.GenericSansSerif, 9)
                Dim lungo As String = "/home/utente/lavori/cartella/molto/lunga/rilievo.thp"
                ' At 120 pixels the path is shortened and ends with "...\rilievo.thp"; a name that
                ' fits in 500 pixels comes back unchanged.
                Dim corto As String = AppSharedCS.StringUtils.Compactstring(lungo, 120, f, TextFormatFlags.PathEllipsis)
                Assert.EndsWith("...\rilievo.thp", corto)
                Assert.True(corto.Length < lungo.Length)
                Assert.Equal("a.thp", AppSharedCS.StringUtils.Compactstring("a.thp", 500, f, TextFormatFlags.PathEllipsis))
            End Using
        End Sub

    End Class

    Public Class NumFormatTests

        <Fact>
        Public Sub MyOutFormatUsesADotInAnyCulture()
            Dim prima As CultureInfo = Thread.CurrentThread.CurrentCulture
            Try
                ' Italian culture uses a decimal comma, so these checks show the output ignores
                ' the current culture; Finally restores it.
                Thread.CurrentThread.CurrentCulture = New CultureInfo("it-IT")
                ' Two decimals, no group separator: 1234.5678 gives 1234.57.
                Assert.Equal("1234.57", AppSharedCS.NumFormat.MyOutFormat(1234.5678, 2, 0))
                Assert.Equal("2.500", AppShared.NumFormat.MyOutFormat(2.5, "0.000"))
                Assert.Equal("3.14", (3.14159F).MyOutFormat("0.00"))
                Assert.Equal("7", CShort(7).MyOutFormat(0))
            Finally
                Thread.CurrentThread.CurrentCulture = prima
            End Try
        End Sub

    End Class

    Public Class ModUniMeasureTests

        <Fact>
        Public Sub ConvertsBetweenMetersAndTheUserUnit()
            Try
                ' With feet as unit, 0.3048 m gives 1.0000; an explicit unit argument overrides
                ' it, so 1.5 m in centimetres is 150.0.
                ModUniMeasure.UniMisDist = ModUniMeasure.FootInternational
                Assert.Equal("1.0000", ModUniMeasure.ValueFromMeterToLocalUnit(0.3048, 4, 0))
                Assert.Equal("150.0", ModUniMeasure.ValueFromMeterToLocalUnit(1.5, "0.0", ModUniMeasure.centimeter))
                ModUniMeasure.UniMisDist = ModUniMeasure.centimeter
                ' Areas use the squared factor: 2 m² is 20000 cm², and the comma in "250,5" reads
                ' as a decimal, giving 2.505 m.
                Assert.Equal("20000", ModUniMeasure.AreaFromMeterToLocalUnit(2, 0))
                Using t As New TextBox With {.Text = "250,5"}
                    Assert.Equal(2.505, ModUniMeasure.ValueFromLocalUnittoMeter(t), 9)
                End Using
            Finally
                ' The unit is global, so it is put back to metres whatever happens.
                ModUniMeasure.UniMisDist = ModUniMeasure.meter
            End Try
        End Sub

        <Fact>
        Public Sub StringFromMeterToLocalUnitRewritesTheNumberOfEachPart()
            Try
                ModUniMeasure.UniMisDist = ModUniMeasure.millimeter
                ' Each number is converted and rewritten with the given decimals while the text
                ' around it is kept: 1.500 m becomes 1500.0 mm.
                Assert.Equal("X: 1500.0 ; Y: -2000.0", ModUniMeasure.StringFromMeterToLocalUnit("X: 1.500 ; Y: -2.000", 1, ";"))
                Assert.Equal(" ; Z 3000", ModUniMeasure.StringFromMeterToLocalUnit(" ; Z 3.000", 0, ""))
            Finally
                ModUniMeasure.UniMisDist = ModUniMeasure.meter
            End Try
        End Sub

        <Fact>
        Public Sub UnitSymbols()
            Dim simbolo As String = ""
            ' Symbols come back through the ByRef argument; an empty pressure name gives mbar.
            ModUniMeasure.GetMisTempLocale("Fahrenheit", simbolo)
            Assert.Equal("°F", simbolo)
            ModUniMeasure.GetMisPressLocale("", simbolo)
            Assert.Equal("mbar", simbolo)
            Dim lbl As New ToolStripStatusLabel()
            ModUniMeasure.SetTextLbl(lbl, ModUniMeasure.FootUSA * 12)
            Assert.Equal("inU", lbl.Text)
        End Sub

    End Class

    Public Class GlobalColorTableTests

        <Fact>
        Public Sub BothPathsReachOnePalette()
            Try
                ' After loading palette 0 both paths must hold the same array, so a write through
                ' one shows through the other.
                AppShared.GlobalColorTable.LoadColorTableFromFile(0)
                Assert.Same(AppShared.GlobalColorTable.ColorTable, AppShared.GlobalColorTable.GlobalColorTable.ColorTable)
                Assert.Equal(Color.White.ToArgb(), AppShared.GlobalColorTable.ColorTable(7).ToArgb())
                AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7) = Color.Black
                Assert.Equal(Color.Black.ToArgb(), AppShared.GlobalColorTable.ColorTable(7).ToArgb())
                ' The palette has 256 entries; entry 10 is pure red, 11 is (255,127,127) and 255
                ' is white.
                Assert.Equal(256, AppShared.GlobalColorTable.ColorTable.Length)
                Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), AppShared.GlobalColorTable.ColorTable(10).ToArgb())
                Assert.Equal(Color.FromArgb(255, 127, 127).ToArgb(), AppShared.GlobalColorTable.ColorTable(11).ToArgb())
                Assert.Equal(Color.White.ToArgb(), AppShared.GlobalColorTable.ColorTable(255).ToArgb())
                ' After loading with 255, entry 7 reads black; Finally reloads palette 0 for later
                ' tests.
                AppShared.GlobalColorTable.LoadColorTableFromFile(255)
                Assert.Equal(Color.Black.ToArgb(), AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7).ToArgb())
            Finally
                AppShared.GlobalColorTable.LoadColorTableFromFile(0)
            End Try
        End Sub

    End Class

    Public Class FileAndFolderTests

        <Fact>
        Public Sub FileReadyIsFalseWhileAnotherHolderWritesTheFile()
            Dim f As String = IO.Path.GetTempFileName()
            Try
                ' A free file is ready; while open for writing with no sharing it is not; a
                ' missing file is not ready with True as second argument.
                Assert.True(FileUtils.FileReady(f, False))
                Using IO.File.Open(f, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.None)
                    Assert.False(FileReady(f, False))
                End Using
                Assert.False(FileUtils.FileReady(f & ".manca", True))
            Finally
                IO.File.Delete(f)
            End Try
        End Sub

        <Fact>
        Public Sub FoldersExistAndEndWithASeparator()
            ' Each folder must exist and end with the directory separator.
            For Each cartella As String In {AppSharedCS.AppParameterSet.GetTempFolder(), AppSharedCS.AppParameterSet.GetResFolder(), AppSharedCS.AppParameterSet.GetDataFolder()}
                Assert.True(IO.Directory.Exists(cartella), cartella)
                Assert.True(cartella.EndsWith(IO.Path.DirectorySeparatorChar), cartella)
            Next
        End Sub

    End Class

    Public Class WinAPITests

        Private Class FormaMessaggi
            Inherits Form
            Public Ricevuti As New List(Of Integer)
            Protected Overrides Sub WndProc(ByRef m As Message)
                ' Only numbers 1123 and up are recorded, covering both that the test uses; base
                ' handling still runs.
                If m.Msg >= 1123 Then Ricevuti.Add(m.Msg)
                MyBase.WndProc(m)
            End Sub
        End Class

        <Fact>
        Public Sub PostQueuesAndSendDeliversAtOnce()
            Using f As New FormaMessaggi()
                Dim h As IntPtr = f.Handle
                ' Posting only queues, so nothing is recorded until DoEvents; sending is handled
                ' before SendMessageA returns, so 1124 lands before 1123.
                Assert.True(AppSharedCS.WinAPI.PostMessageA(h, 1123UI, IntPtr.Zero, IntPtr.Zero))
                Assert.Empty(f.Ricevuti)
                AppSharedCS.WinAPI.SendMessageA(h, 1124UI, IntPtr.Zero, IntPtr.Zero)
                Assert.Equal({1124}, f.Ricevuti)
                Application.DoEvents()
                Assert.Equal({1124, 1123}, f.Ricevuti)
            End Using
            ' Posting to a zero handle must report failure.
            Assert.False(AppSharedCS.WinAPI.PostMessageA(IntPtr.Zero, 16UI, IntPtr.Zero, IntPtr.Zero))
        End Sub

    End Class

End Namespace

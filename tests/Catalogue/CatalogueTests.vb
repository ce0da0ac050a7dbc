Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit
Imports AppShared
Imports AppShared.LanguageIDs
Imports CubeOfficeAppCore

Namespace Catalogue
    Public Class CatalogueTests

        ' Ids the code compares with the lowercased typed input: command names, then typed options.
        Private Shared ReadOnly CmdIds() As Integer = {
            4, 5, 8, 9, 10, 11, 12, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, _
            27, 28, 29, 30, 31, 401, 491, 492, 493, 494, 496, 497, 498, 601, 803, 825, 867, 868, 872, _
            876, 880, 884, 887, 890, 893, 900, 904, 907, 912, 923, 925, 945, 1028, 1031, 1035, 1037, 1040, 1043, 1046, _
            1049, 1052, 1055, 1058, 1067, 1078, 1079, 1081, 1082, 1083, 1084, 1085, 1086, 1087, 1088, 1089, 1090, 1091, 1092, 1094, _
            1095, 1096, 1098, 1099, 1100, 1101, 1102, 1103, 1104, 1105, 1106, 1107, 1108, 1109, 1110, 1111, 1112, 1113, 1114, 1115, _
            1116, 1117, 1118, 1119, 1120, 1121, 1122, 1123, 1124, 1125, 1126, 1127, 1128, 1129, 1130, 1131, 1134, 1141, 1174, 1176, _
            1178, 1180, 1182, 1187, 1188, 1189, 1192, 1195, 1197, 1199, 1200, 1202, 1203, 1204, 1206, 1212, 1213, 1214, 1215, 1226, _
            1228, 1229, 1230, 1231, 1232, 1233, 1235, 1237, 1239, 1246, 1248, 1249, 1250, 1252, 1254, 1256, 1258, 1262, 1272, 1274, _
            1276, 1278, 1282, 1284, 1286, 1288, 1290, 1294, 1296, 1298, 1300, 1302, 1304, 1306, 1307, 1308, 1309, 1310, 1345, 1346, _
            1347, 1348, 1349, 1380, 1382, 1383, 1384, 1385, 1418, 1419, 1420, 1421, 1441, 1442, 1443, 1444, 1445, 1446, 1447, 1448, _
            1517, 1518, 1615, 1998, 1999, 2000, 2001, 2002, 2003, 2004, 2005, 2006, 2007, 2008, 2009, 2010, 2011, 2012, 2013, 2014, _
            2015, 2016, 2024, 2025, 2026, 2028, 2029, 2030, 2031, 2032, 2033, 2034, 2035, 2036, 2037, 2038, 2040, 2045, 2363, 2364, _
            2368, 2369, 2371, 2373, 2376, 2378, 2380, 2381, 2382, 2383, 2384, 2385, 2386, 2387, 2388, 2389, 2390, 2391, 2392, 2393, _
            2394, 2395, 2396, 2397, 2398, 2399, 2400, 2401, 2402, 2403, 2404, 2405, 2406, 2407, 2408, 2409, 2410, 2411, 2412, 2479, _
            2498, 2499, 2502, 2520, 2542, 2543, 2544, 2545, 2546, 2578, 2596, 2602, 2603, 2604, 2605, 2606, 2609, 2611, 2612, 2625, _
            2626, 2653, 2683, 2705, 2711, 2723, 2726, 2763, 2765, 2769, 2786, 2787, 26040, 30114, 63194, 63195, 63337, 100053, 108062, 108100, _
            109000}
        ''' <summary>
        ''' These are option words the code reads as typed. Each must exist and be lowercase in
        ''' every language, but they are not checked for uniqueness.
        ''' </summary>
        Private Shared ReadOnly OptionIds() As Integer = {
            828, 1064, 1070, 1138, 1618, 1619, 1622, 1623, 1624, 1625, 1626, 1731, 1733, 1738, 1769, 2585, 2586, 2627, 2628, 2790, _
            2791, 10265, 10266, 10267, 10268}
        ' Command words the dispatchers test as literals.
        Private Shared ReadOnly LiteralCmds() As String = {
            "archmisurate", "archpunti", "cancpvpd", "collegagps", "collegastaz", "contornonc", "contornonp", "contornont", "contornorc", "contornorp", _
            "contornort", "contornovc", "contornovp", "contornovt", "dislincostr", "disprof", "dissez", "dissezmul", "distpfmis", "distpftaf", _
            "droneruota", "dtmpiatto", "dtmpp", "empin", "expgsi16", "expgsi8", "expr1plus", "expr2lplus", "expr2plus", "expr2plusraw", _
            "expr2plusrw5", "expr2wcsv", "firmapdf", "gestlibp", "gpsptinq", "gridlimits", "marker", "monografiapf", "nuovagps", "nuovalivell", _
            "nuovastaz", "nuovoallin", "nuvgeoref", "nuvsposta", "offset3d", "open2dwnd", "open3dwnd", "openfbwnd", "orientalib", "polrap", _
            "pregeoexp", "pregeopd", "pregeopv", "pregeostart", "prgcontout", "ptatopo", "r1plus", "r2/r2splus", "r20", "r2lplus", _
            "r2wam", "r2wfg", "r2wsc", "r5/r6", "risolsnap", "risolvideo", "sisterout", "sisterwww", "stripfweb", "var"}

        <Fact>
        Public Sub TypedCommandNamesAreLowercaseAndUnique()
            For Each lang In {LanguageID.ita, LanguageID.eng, LanguageID.por}
                MsgLoaderImp.SelectLanguage(lang)
                ' The dictionary is seeded with the literal command words mapped to id 0. A
                ' catalogue name equal to a literal then fails the uniqueness check and reports id
                ' 0.
                Dim seen As New Dictionary(Of String, Integer)(LiteralCmds.ToDictionary(Function(s) s, Function(s) 0))
                For Each id In CmdIds
                    Dim name As String = ClsCmd.GetCmdName(id)
                    ' An unknown id comes back as "#" plus the number, as
                    ' GetMsgFollowsSelectedLanguage shows. So an empty name or a leading "#" marks
                    ' a name missing in that language.
                    Assert.False(name = "" OrElse name.StartsWith("#"), $"{lang} {id} missing")
                    ' Typed input is lowercased before comparison, so a name with capitals or
                    ' surrounding spaces could never be matched.
                    Assert.True(name = name.ToLower() AndAlso name = name.Trim(), $"{lang} {id} '{name}'")
                    ' The message string is built even when the assertion passes. The If therefore
                    ' guards seen(name), which would throw for a missing key.
                    Assert.False(seen.ContainsKey(name), $"{lang} {id} '{name}' also id {If(seen.ContainsKey(name), seen(name), 0)}")
                    seen(name) = id
                Next
                For Each id In OptionIds
                    Dim word As String = MsgLoaderImp.GetMsg(id)
                    Assert.True(word <> "" AndAlso word = word.ToLower(), $"{lang} {id} '{word}'")
                Next
            Next
            ' The selected language is shared state, so Italian is restored for the other tests.
            MsgLoaderImp.SelectLanguage(LanguageID.ita)
        End Sub

        <Fact>
        Public Sub PromptsThatSharedAnIdShowTheirOwnText()
            ' New id, then the id its place shared (the other place keeps that one).
            Dim coppie(,) As Integer = {{2803, 840}, {2804, 1777}, {2805, 2584}, {2806, 1689}, {2807, 1060}, {2808, 1528}, {2809, 2465}, {2810, 1670}, {2811, 1822}, {2812, 1193}}
            For Each lang In {LanguageID.ita, LanguageID.eng, LanguageID.por}
                MsgLoaderImp.SelectLanguage(lang)
                For i = 0 To coppie.GetUpperBound(0)
                    Assert.False(MsgLoaderImp.GetMsg(coppie(i, 0)).StartsWith("#"), $"{lang} {coppie(i, 0)}")
                    ' Within each language, the new text must differ from the old id's text.
                    Assert.NotEqual(MsgLoaderImp.GetMsg(coppie(i, 1)), MsgLoaderImp.GetMsg(coppie(i, 0)))
                Next
            Next
            MsgLoaderImp.SelectLanguage(LanguageID.ita)
            ' Typed offset asks the distance; its later steps (1822) ask the entity.
            Dim cmd As New CmdInputState.CmdInputStateHolder("test")
            Dim prompt As String = "", isc As Short, inizia, aspetta As Boolean, numVC As Integer
            ' The current language's typed name of command 803 is sent as if entered in the 2D CAD
            ' window. The first prompt comes back in prompt.
            Assert.True(New ClsCmd().EseguiComandoInviato(AppWindowIDs.ActiveWindowEnum.wndCAD2D, ClsCmd.GetCmdName(803), cmd.VarCmdP, prompt, cmd.VarCmdS, cmd.VarCmdOpDef, cmd.CmdTrasp, isc, inizia, aspetta, numVC))
            Assert.Equal(MsgLoaderImp.GetMsg(2811), prompt)
        End Sub

        <Fact>
        Public Sub PromptOptionsAreTheAnswersTheirStepReads()
            ' Prompt, then the answers its step reads ("#n": the catalogue's word n). The prompt offers them as
            ' "X=..." and as {..} / [..] option buttons, whose text is sent as typed: just those, in each language.
            Dim opzioni As New Dictionary(Of Integer, String) From {
                {437, "#2363 #496 #497 #498 #1228"}, {440, "#1380"}, {450, "0 1 2 3"}, {452, "0 1 2 3"}, {507, "0 1 2"},
                {512, "1 2 3 4"}, {516, "0 255"}, {520, "#1618 #1619"}, {600, "#601"}, {824, "#825"}, {827, "#825 #828"},
                {1065, "#825 #1064"}, {1066, "#1067 #825"}, {1069, "#825"}, {1072, "#825 #1067"}, {1073, "#825"},
                {1137, "#1138"}, {1179, "#1070"}, {1527, "#1380"}, {1621, "#1622 #1623 #1624 #1625 #1626"}, {1686, "#1380"},
                {1732, "#1733"}, {1737, "#1738"}, {1764, "#601"}, {1768, "#1769"}, {1809, "#1810"}, {1950, "#1070"},
                {2554, "#1070"}, {2561, "#825 #1067"}, {2805, "#2585 #2586"}, {2807, "#825"}}
            ' These ten prompts all read the same two words.
            For Each id In {444, 514, 515, 523, 525, 527, 529, 530, 1620, 2413}
                opzioni.Add(id, "#2627 #2628")
            Next
            For Each lang In {LanguageID.ita, LanguageID.eng, LanguageID.por}
                MsgLoaderImp.SelectLanguage(lang)
                For Each o In opzioni
                    Dim testo As String = MsgLoaderImp.GetMsg(o.Key)
                    ' Collects each offered answer. Group 1 is a word before "=", and group 2 is
                    ' the text inside {..} or [..]. Only one group matches, so concatenating them
                    ' gives that one. The results are lowercased, deduplicated and sorted: "A=uno
                    ' {B}" offers "a" and "b".
                    Dim offerte = Regex.Matches(testo, "(\w+)=|[{\[]([^}\]]*)[}\]]").Cast(Of Match)().
                        Select(Function(m) (m.Groups(1).Value & m.Groups(2).Value).ToLower()).Distinct().OrderBy(Function(w) w)
                    ' Each "#n" is expanded to word n in the current language, and plain answers
                    ' such as "0" are kept as they are. The list is then sorted in the same order
                    ' as the offers.
                    Dim lette = o.Value.Split(" "c).Select(Function(w) If(w.StartsWith("#"), MsgLoaderImp.GetMsg(CInt(w.Substring(1))), w)).OrderBy(Function(w) w)
                    ' The prompt must offer exactly the answers its step reads, no more and no
                    ' fewer.
                    Assert.True(lette.SequenceEqual(offerte), $"{lang} {o.Key} '{testo}'")
                Next
            Next
            MsgLoaderImp.SelectLanguage(LanguageID.ita)
        End Sub

        <Fact>
        Public Sub GetMsgFollowsSelectedLanguage()
            MsgLoaderImp.SelectLanguage(LanguageID.eng)
            ' MsgLoader.GetMsg also follows the language selected through MsgLoaderImp.
            Assert.Equal("Warning", MsgLoader.GetMsg(458))
            MsgLoaderImp.SelectLanguage(LanguageID.fre)
            ' French is not one of the available languages. Selecting it yields the Italian text
            ' rather than keeping the English one selected before.
            Assert.Equal("Attenzione", MsgLoaderImp.GetMsg(458))
            ' An unknown id returns "#" followed by the id.
            Assert.Equal("#999999", MsgLoaderImp.GetMsg(999999))
            MsgLoaderImp.SelectLanguage(LanguageID.ita)
            Assert.Equal(3, MsgLoaderImp.GetAvailableLanguages().Count)
        End Sub

        <Fact>
        Public Sub LanguageSettingReadsBack()
            ' A new GUID folder per run means no earlier file is read; the folder is deleted at
            ' the end.
            Dim ini As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString(), "Test.ini")
            Dim ls As New LanguageSettingsClass(ini, "Cube", 3)
            ' With no file written yet, the active language is Italian.
            Assert.Equal(LanguageID.ita, ls.GetActiveLanguageID())
            ls.WriteOnFileLang(LanguageID.eng)
            ls.WriteOnFileLang(LanguageID.por)
            ' A new instance given the same file and values reads back the last language written,
            ' Portuguese.
            Assert.Equal(LanguageID.por, New LanguageSettingsClass(ini, "Cube", 3).GetActiveLanguageID())
            ' With 4 in place of 3, the stored Portuguese is not returned and the result is
            ' Italian.
            Assert.Equal(LanguageID.ita, New LanguageSettingsClass(ini, "Cube", 4).GetActiveLanguageID())
            ' Two writes leave a single line: the second write replaces the first instead of
            ' adding to it.
            Assert.Single(File.ReadAllLines(ini))
            Directory.Delete(Path.GetDirectoryName(ini), True)
        End Sub

    End Class
End Namespace

Namespace CubeOfficeAppCore

    ' The commands that InviaComando does not start itself: typed by name they get their state here
    ' (VarCmdP = the name, step, prompt, default option) and continue through CompletaComando.
    Partial Public Class ClsCmd

        ''' <summary>
        ''' Read only by ComandoValido, which accepts a command only in the windows this value
        ''' names.
        ''' </summary>
        Private Enum Finestra
            Tutte      ' any window
            CAD        ' the 2D or 3D drawing
            Pianta     ' the 2D drawing only
        End Enum

        ''' <summary>
        ''' Describes one registered command. Its names are stored as catalogue ids and turned into
        ''' text by NomiDi.
        ''' </summary>
        Private Class Comando
            Public Id As Integer            ' catalogue id of the name, 0 for the fixed names
            Public Nomi() As String         ' fixed names, or the catalogue ids (as text) of other names
            Public Prompt As Integer        ' catalogue id of the first prompt
            Public SuffissoPrompt As String = ""
            Public OpDefINS As Boolean      ' the default option is INS (end of selection)
            Public ISControllo As Short     ' rito.SelezioneAttiva flag: a selection already made starts step 2
            Public IniziaSelezione As Boolean
            Public AspettaStringa As Boolean
            Public Finestre As Finestra = Finestra.CAD
            Public Passo As Integer = 1
        End Class

        ''' <summary>
        ''' Built on the first call of Comandi and reused after that. It holds ids rather than
        ''' texts, so names are read from the catalogue again on each lookup.
        ''' </summary>
        Private Shared mComandi As List(Of Comando)

        ''' <summary>
        ''' Shorthand for the table. A positive isc also makes INS the default option. Example:
        ''' C(1104, 1149, 3) gives ISControllo 3, OpDefINS True, no selection started and the CAD
        ''' windows.
        ''' </summary>
        Private Shared Function C(ByVal id As Integer, ByVal prompt As Integer, Optional ByVal isc As Short = 0, Optional ByVal pick As Boolean = False, Optional ByVal fin As Finestra = Finestra.CAD) As Comando
            Return New Comando With {.Id = id, .Prompt = prompt, .OpDefINS = isc > 0, .ISControllo = isc, .IniziaSelezione = pick, .Finestre = fin}
        End Function

        Private Shared Function Comandi() As List(Of Comando)
            If mComandi IsNot Nothing Then Return mComandi
            ' Trova returns the first entry with a matching name, so when two entries share a
            ' name, the one earlier in this list wins.
            Dim l As New List(Of Comando) From {
                C(24, 826), C(31, 1218), C(23, 833), C(1098, 435), C(1232, 435), C(1233, 840, , True), C(26, 435),
                C(1237, 1238), C(1239, 1240), C(25, 831), C(2364, 442), C(2368, 441, , True), C(27, 1241), C(28, 1242),
                C(1099, 1243), C(1100, 1681, , True), C(1101, 1245), C(492, 1245), C(29, 435), C(2596, 2584, 1),
                C(1104, 1149, 3), C(1105, 1151, 3), C(1106, 1153, 1), C(1107, 1155, 3), C(1108, 1157, 1), C(1109, 1168, 1),
                C(1117, 1183, 1), C(1118, 1166, 1), C(803, 2811), C(1112, 1777, , True), C(1111, 1777, , True),
                C(1114, 1164, , True), C(1115, 1165, , True), C(1113, 1164, , True), C(1119, 602, 1), C(1110, 1170, 3),
                C(1176, 1177, 1), C(1174, 1175, 1), C(11, 1133, 3), C(12, 1218), C(1103, 600, 3), C(2711, 1956, 4),
                C(1120, 1172, , True), C(1116, 1173, 1), C(1189, 1190, , True), C(1192, 1193, , True), C(1195, 1777, , True),
                C(1197, 1198, 1), C(1199, 1201, , True), C(1200, 1201, , True), C(1203, 1825, , True), C(1204, 1205, , True),
                C(1206, 1207, 1), C(1102, 1208, 1), C(16, 1777, , True), C(17, 1132, 3), C(18, 1132, 3), C(19, 1132, 3), C(20, 1132, 3),
                C(867, 1717, , , Finestra.Pianta), C(912, 1261, , , Finestra.Pianta), C(1262, 1263, , , Finestra.Pianta),
                C(2369, 435, , , Finestra.Pianta), C(890, 1264, , , Finestra.Pianta), C(893, 1265, , , Finestra.Pianta),
                C(900, 1266, , , Finestra.Pianta), C(904, 1267, , , Finestra.Pianta), C(884, 1268, , , Finestra.Pianta),
                C(872, 1261, , , Finestra.Pianta), C(876, 1261, , , Finestra.Pianta), C(880, 1261, , , Finestra.Pianta),
                C(887, 1261, , , Finestra.Pianta), C(1272, 1261, , , Finestra.Pianta), C(1274, 1261, , , Finestra.Pianta),
                C(1276, 1261, , , Finestra.Pianta), C(1278, 1261, , , Finestra.Pianta), C(907, 1261, , , Finestra.Pianta),
                C(1282, 1261, , , Finestra.Pianta),
                C(1127, 1689), C(1128, 1689), C(1129, 1689), C(1131, 1211, 7), C(1212, 1218), C(1213, 1218), C(1214, 1218),
                C(1215, 1218), C(1130, 1217),
                C(1246, 1218), C(1248, 1247, 2, , Finestra.Tutte), C(1249, 1247, 2), C(1250, 1251, 2, , Finestra.Tutte),
                C(1252, 1247, 2, , Finestra.Tutte), C(1254, 1255, 2, , Finestra.Tutte), C(1256, 1257, 3), C(401, 1247, 2, , Finestra.Tutte),
                C(1258, 2584, 1), C(30114, 1247, 3, , Finestra.Tutte),
                C(1306, 1218), C(1307, 1218), C(1308, 1218), C(1309, 1218), C(1310, 1218), C(1345, 1218), C(1347, 1218),
                C(1348, 1218), C(1349, 1218), C(1346, 2790),
                C(1046, 1956, 4), C(2578, 2553, , True), C(1043, 1956, 4), C(1049, 1218), C(1052, 1218), C(1055, 1218),
                C(1058, 2553, , True),
                C(2037, 1825, , True), C(2038, 1825, , True), C(2040, 1825, , True), C(2045, 1825, , True),
                C(1121, 1218), C(1122, 435), C(1123, 1220), C(1124, 435), C(1125, 1223, 1), C(1126, 1132, 3),
                C(1178, 1179, 2, , Finestra.Tutte), C(1085, 1137, 3, , Finestra.Tutte),
                C(1284, 2553, , True), C(1286, 1287, 1), C(1288, 435), C(1296, 1297, , , Finestra.Tutte), C(1304, 1305, , True),
                C(1290, 1291, 1), C(923, 1292, 1), C(925, 1293, 1), C(1294, 1295, 1), C(2606, 1825, 1)
            }
            ' Other names of the same command (CompletaComando accepts them), and the fixed names.
            For Each k As Comando In l
                ' Extra settings that the C shorthand cannot set, picked by catalogue id. An entry
                ' of Nomi that starts with "#" is a catalogue id, resolved in NomiDi.
                Select Case k.Id
                    Case 1117 : k.Nomi = {"#1182"}
                    Case 2606 : k.Nomi = {"#2609", "#2765"}
                    Case 30114 : k.Nomi = {"ptatopo"}
                    Case 1306, 1307, 1308, 1309, 1310, 1345, 1347, 1348, 1349 : k.SuffissoPrompt = " 1"
                    Case 1296 : k.AspettaStringa = True
                    Case 1304 : k.Passo = 2
                End Select
            Next
            ' Fixed-name commands have Id 0, so they get no catalogue name. They always start a
            ' selection, use prompt 1218 and keep the default CAD windows.
            For Each nome As String In {"monografiapf", "distpfmis", "distpftaf", "pregeopv", "pregeopd", "cancpvpd"}
                l.Add(New Comando With {.Nomi = {nome}, .Prompt = 1218, .IniziaSelezione = True})
            Next
            mComandi = l
            Return l
        End Function

        ''' <summary>
        ''' The catalogue name comes first when Id &gt; 0, then the extra names. "#2609" is looked
        ''' up as message 2609, and any other text is used as typed.
        ''' </summary>
        Private Shared Function NomiDi(ByVal k As Comando) As List(Of String)
            Dim nomi As New List(Of String)
            If k.Id > 0 Then nomi.Add(GetCmdName(k.Id))
            If k.Nomi IsNot Nothing Then
                For Each n As String In k.Nomi
                    nomi.Add(If(n.StartsWith("#"), MsgLoaderImp.GetMsg(CInt(n.Substring(1))), n))
                Next
            End If
            Return nomi
        End Function

        ' The registered command typed as StriCmd, with the name as the catalogue gives it.
        Private Shared Function Trova(ByVal StriCmd As String, ByRef nome As String) As Comando
            ' Scans every name of every command in order, comparing ordinally and ignoring case.
            ' Typing in upper case still matches, and nome gets the catalogue spelling.
            For Each k As Comando In Comandi()
                For Each n As String In NomiDi(k)
                    If String.Equals(n, StriCmd, StringComparison.OrdinalIgnoreCase) Then
                        nome = n
                        Return k
                    End If
                Next
            Next
            Return Nothing
        End Function

        ' A registered command is valid only in the windows it works in; any other input passes.
        Public Function ComandoValido(ByVal finestra As AppWindowIDs.ActiveWindowEnum, ByVal StriCmd As String) As Boolean
            ' No name is needed here; passing Nothing ByRef only discards it.
            Dim k As Comando = Trova(StriCmd, Nothing)
            ' Input that names no registered command, such as coordinates or options for a running
            ' command, is never blocked.
            If k Is Nothing Then Return True
            Select Case k.Finestre
                Case ClsCmd.Finestra.Pianta : Return finestra = AppWindowIDs.ActiveWindowEnum.wndCAD2D
                ' The CAD value accepts both the 2D and the 3D drawing window. Any other window is
                ' refused.
                Case ClsCmd.Finestra.CAD : Return finestra = AppWindowIDs.ActiveWindowEnum.wndCAD2D OrElse finestra = AppWindowIDs.ActiveWindowEnum.wndCAD3D
                Case Else : Return True
            End Select
        End Function

        ' An empty line is no command: it is dropped.
        Public Shared Function ComandoAttivo(ByVal StriCmd As String) As Boolean
            ' Null, empty and whitespace-only input all count as no command.
            Return Not String.IsNullOrWhiteSpace(StriCmd)
        End Function

        ' Starts the command typed as StriCmd: True with its state set; False when StriCmd names no
        ' registered command (then a running command takes it as its input).
        Public Function EseguiComandoInviato(ByVal finestra As AppWindowIDs.ActiveWindowEnum, ByVal StriCmd As String, ByRef VarCmdP As String, ByRef Istruzione As String,
                                             ByRef VarCmdS As Integer, ByRef VarCmdOpDef As String, ByRef CmdTrasp As Boolean, ByRef ISControllo As Short,
                                             ByRef IniziaSelezione As Boolean, ByRef AspettaStringa As Boolean, ByRef NumVC As Integer) As Boolean
            Dim nome As String = Nothing
            Dim k As Comando = Trova(StriCmd, nome)
            If k Is Nothing Then Return False
            ' The name comes from the catalogue, not from the input.
            VarCmdP = nome
            ' The step is 1 for every command except id 1304, which starts at step 2.
            VarCmdS = k.Passo
            ' Message 601 is the name of the INS option. Commands without OpDefINS get no default,
            ' so an empty line sends nothing.
            VarCmdOpDef = If(k.OpDefINS, GetCmdName(601), "")
            ' Example: id 1306 shows GetMsg(1218) followed by " 1".
            Istruzione = MsgLoaderImp.GetMsg(k.Prompt) & k.SuffissoPrompt
            If k.Id = 1346 Then Istruzione &= "/" & MsgLoaderImp.GetMsg(2791)
            CmdTrasp = False
            ISControllo = k.ISControllo
            IniziaSelezione = k.IniziaSelezione
            AspettaStringa = k.AspettaStringa
            ' The new command starts with a vertex count of 0 and is not a transparent command.
            NumVC = 0
            Return True
        End Function

        ' The name of what the undo button takes back: the command that wrote the newest undo record.
        Public Function StringaAnnulla() As String
            Dim id As Integer
            ' Reads the code of the newest undo record and maps it to the id of the command that
            ' wrote it. A code with no entry gives an empty label.
            Select Case CInt((New undo).LastCodeUndo().code)
                Case 3 : id = 1105
                Case 4 : id = 1106
                ' The codes are partly literals and partly named constants. If a constant equals a
                ' literal that appears earlier, the earlier Case wins.
                Case AppShared.TipoComandoUndo.ComandoMacroCancellazione : id = 1104
                Case 7 : id = 1107
                Case 8 : id = 1108
                Case 9 : id = 1117
                Case 10 : id = 1112
                Case 16 : id = 1109
                Case 24 : id = 1118
                Case 25 : id = 1110
                Case 27 : id = 1113
                Case 28 : id = 1174
                Case 29 : id = 1111
                ' An undo group is labelled with the name of command 8.
                Case CubeUndoOpCode.UNDO_UNDOGROUP : id = 8
                Case 37 : id = 1120
                Case 38 : id = 803
                Case 40 : id = 1116
                Case UndoIds.UndoModificaDisegno : id = 1115
                Case Else : Return ""
            End Select
            Return GetCmdName(id)
        End Function

    End Class

End Namespace

Imports CubeDoc.dwg
Imports Intergraph.CADDocs.Common
Imports System.Runtime
Imports CubeCustomComponents.forms.Utilities
Imports CubeCustomComponents.forms.ObjProperty
Imports System.Resources
Imports CubeCustomComponents.Objects.objColors
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Web.HttpUtility
Imports CubeDoc.Utilities
Imports CubeDoc.Utilities.LisParsMUC
Imports CubeDoc
Imports CubeOfficeAppCore

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

#Enable Warning BC42105 ' Impossibile convertire tutti i percorsi delle funzioni in un delegato come restituiscono un valore perché non tutti i percorsi restituiscono un valore
#Enable Warning BC42105 ' Impossibile convertire tutti i percorsi delle funzioni in un delegato come restituiscono un valore perché non tutti i percorsi restituiscono un valore
#Enable Warning BC42105 ' Impossibile convertire tutti i percorsi delle funzioni in un delegato come restituiscono un valore perché non tutti i percorsi restituiscono un valore
#Enable Warning BC42105 ' Impossibile convertire tutti i percorsi delle funzioni in un delegato come restituiscono un valore perché non tutti i percorsi restituiscono un valore
#Enable Warning BC42105 ' Impossibile convertire tutti i percorsi delle funzioni in un delegato come restituiscono un valore perché non tutti i percorsi restituiscono un valore
#Enable Warning BC42105 ' Impossibile convertire tutti i percorsi delle funzioni in un delegato come restituiscono un valore perché non tutti i percorsi restituiscono un valore


#Enable Warning BC42105 ' Impossibile convertire tutti i percorsi delle funzioni in un delegato come restituiscono un valore perché non tutti i percorsi restituiscono un valore
#Enable Warning BC42105 ' Impossibile convertire tutti i percorsi delle funzioni in un delegato come restituiscono un valore perché non tutti i percorsi restituiscono un valore
#Enable Warning BC42105 ' Impossibile convertire tutti i percorsi delle funzioni in un delegato come restituiscono un valore perché non tutti i percorsi restituiscono un valore
#Enable Warning BC42105 ' Impossibile convertire tutti i percorsi delle funzioni in un delegato come restituiscono un valore perché non tutti i percorsi restituiscono un valore


    '------------------------------------------------------------------------
    'NOME: OsnapAttivo
    'DESCRIZIONE: ricerca se il potgl è attivo
    '------------------------------------------------------------------------
    Friend Function OsnapAttivo() As Boolean
        ' In Visual Basic, And binds tighter than Or, so each "VarCmdP = name And step test" pair
        ' is a separate case, and any single match makes the result true. Neither And nor Or
        ' short-circuits, so every GetMsg lookup and comparison runs on each call, even after a
        ' match. Most command names come from the message table by number, so editing a message
        ' text changes which command gets snapping. The lower-case literals are matched exactly as
        ' written. For example, GetMsg(29) snaps at steps 2 and 3 but not at step 1, while
        ' GetMsg(26) snaps at any step above 1.
        If CmdIS.VarCmdP = MsgLoaderImp.GetMsg(24) And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(23) And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(25) And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1105) And CmdIS.VarCmdS = 4 Or CmdIS.VarCmdP = "" And TipoGrips > 0 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(26) And CmdIS.VarCmdS > 1 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1101) And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1106) And CmdIS.VarCmdS = 4 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1107) And CmdIS.VarCmdS = 4 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1108) And CmdIS.VarCmdS = 4 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2364) And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(803) And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(890) And CmdIS.VarCmdS = 3 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(893) And CmdIS.VarCmdS = 3 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1122) And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1109) And CmdIS.VarCmdS = 4 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1098) And CmdIS.VarCmdS > 1 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1232) And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1233) And CmdIS.VarCmdS = 4 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1237) And CmdIS.VarCmdS > 1 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1239) And CmdIS.VarCmdS > 1 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(27) And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(28) And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(491) And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1110) And (CmdIS.VarCmdS = 4 Or CmdIS.VarCmdS = 6) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1127) And CmdIS.VarCmdS = 3 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1128) And CmdIS.VarCmdS = 3 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1129) And CmdIS.VarCmdS = 3 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1124) And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1099) And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(29) And (CmdIS.VarCmdS = 2 Or CmdIS.VarCmdS = 3) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1249) And CmdIS.VarCmdS = 4 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1123) And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2010) And CmdIS.VarCmdS = 4 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1262) And CmdIS.VarCmdS = 4 Or CmdIS.VarCmdP = "rasterradd" And CmdIS.VarCmdS = 4 Or CmdIS.VarCmdP = "dissez" And CmdIS.VarCmdS = 5 Or CmdIS.VarCmdP = "dissezmul" And CmdIS.VarCmdS = 5 Or CmdIS.VarCmdP = "orientalib" And (CmdIS.VarCmdS = 2 Or CmdIS.VarCmdS = 4) Or CmdIS.VarCmdP = "gpsptinq" And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = "disprof" And CmdIS.VarCmdS = 5 Or CmdIS.VarCmdP = "dtmpp" And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2037) And CmdIS.VarCmdS = 3 Then
            Return True
        Else
            ' A command not in the list, or a listed command at any other step, gets no snapping.
            Return False
        End If
    End Function



    '------------------------------------------------------------------------
    'NOME: SiSimboloOsnap
    'DESCRIZIONE: ricerca se visuale il simbolo dell'ampada osnap sul cursore
    '------------------------------------------------------------------------
    Friend Function SiSimboloOsnap() As Boolean
        ' The same precedence applies here. Names with no And term, such as GetMsg(24), GetMsg(23)
        ' or "dissez", match at every step, while the step test after GetMsg(25) limits only
        ' GetMsg(25). The last case, VarCmdP = "", makes the result true for an empty command, so
        ' TipoGrips does not change the outcome then. The "divarea" case also needs
        ' CmdExternalData.LocalVarInteger(2) to equal 3, and that value is read on every call,
        ' since nothing short-circuits. The symbol often appears one step before snapping begins:
        ' GetMsg(1105) shows it at steps 3 and 4, but OsnapAttivo snaps only at step 4. The
        ' GetMsg(1306) to GetMsg(1349) entries cover steps 1 to 9 and any value below 10.
        If CmdIS.VarCmdP = MsgLoaderImp.GetMsg(24) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(23) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(25) And (CmdIS.VarCmdS = 1 Or CmdIS.VarCmdS = 2) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1105) And (CmdIS.VarCmdS = 3 Or CmdIS.VarCmdS = 4) Or CmdIS.VarCmdP = "" And TipoGrips > 0 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(26) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1101) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1106) And (CmdIS.VarCmdS = 3 Or CmdIS.VarCmdS = 4) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1107) And (CmdIS.VarCmdS = 3 Or CmdIS.VarCmdS = 4) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1108) And (CmdIS.VarCmdS = 3 Or CmdIS.VarCmdS = 4) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2364) And (CmdIS.VarCmdS = 1 Or CmdIS.VarCmdS = 2) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(803) And (CmdIS.VarCmdS = 1 Or CmdIS.VarCmdS = 2) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1115) And (CmdIS.VarCmdS = 2 Or CmdIS.VarCmdS = 3) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(890) And (CmdIS.VarCmdS = 2 Or CmdIS.VarCmdS = 3) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(893) And (CmdIS.VarCmdS = 2 Or CmdIS.VarCmdS = 3) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(868) And CmdIS.VarCmdS = 1 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2369) And (CmdIS.VarCmdS = 2 Or CmdIS.VarCmdS = 3) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1122) And (CmdIS.VarCmdS = 1 Or CmdIS.VarCmdS = 2) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1109) And (CmdIS.VarCmdS = 3 Or CmdIS.VarCmdS = 4) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(11) And CmdIS.VarCmdS = 3 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(12) And CmdIS.VarCmdS = 1 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1098) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1232) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1233) And (CmdIS.VarCmdS = 3 Or CmdIS.VarCmdS = 4) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1237) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1239) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(27) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(28) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(491) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1110) And CmdIS.VarCmdS > 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1127) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1128) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1129) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1124) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1103) And CmdIS.VarCmdS = 3 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1099) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1246) And CmdIS.VarCmdS = 1 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(8) And CmdIS.VarCmdS = 1 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(29) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(900) And (CmdIS.VarCmdS = 2 Or CmdIS.VarCmdS = 3) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1189) And CmdIS.VarCmdS = 1 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1192) And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1249) And (CmdIS.VarCmdS = 3 Or CmdIS.VarCmdS = 4) Or CmdIS.VarCmdP = "divarea" And CmdIS.VarCmdS = 3 And CmdExternalData.LocalVarInteger(2) = 3 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1123) And (CmdIS.VarCmdS = 1 Or CmdIS.VarCmdS = 2 Or CmdIS.VarCmdS = 3) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1084) And CmdIS.VarCmdS = 1 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2010) And (CmdIS.VarCmdS = 3 Or CmdIS.VarCmdS = 4 Or CmdIS.VarCmdS = 5 Or (CmdIS.VarCmdS = 6)) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1262) And (CmdIS.VarCmdS = 3 Or CmdIS.VarCmdS = 4 Or CmdIS.VarCmdS = 5 Or CmdIS.VarCmdS = 6) Or CmdIS.VarCmdP = "rasterradd" And (CmdIS.VarCmdS = 3 Or CmdIS.VarCmdS = 4) Or CmdIS.VarCmdP = "dissez" Or CmdIS.VarCmdP = "nuvgeoref" Or CmdIS.VarCmdP = "nuvallin" Or CmdIS.VarCmdP = "spiana" And CmdIS.VarCmdS > 1 Or CmdIS.VarCmdP = "pianipr" And CmdIS.VarCmdS > 1 Or CmdIS.VarCmdP = "dissezmul" Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1212) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1213) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1214) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1215) Or CmdIS.VarCmdP = "xyzdagraf" And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = "orientalib" Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1121) And CmdIS.VarCmdS = 1 Or CmdIS.VarCmdP = "inqdagraf" And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = "gpsptinq" And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = "gpsriftrc" And CmdIS.VarCmdS = 2 Or CmdIS.VarCmdP = "gpstraccxyz" And CmdIS.VarCmdS = 1 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1306) And CmdIS.VarCmdS < 10 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1307) And CmdIS.VarCmdS < 10 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1308) And CmdIS.VarCmdS < 10 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1309) And CmdIS.VarCmdS < 10 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1310) And CmdIS.VarCmdS < 10 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1345) And CmdIS.VarCmdS < 10 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1346) And CmdIS.VarCmdS < 10 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1347) And CmdIS.VarCmdS < 10 Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1348) And CmdIS.VarCmdS < 10 Or CmdIS.VarCmdP = "tpspicch" Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1349) And CmdIS.VarCmdS < 10 Or CmdIS.VarCmdP = "disprof" Or CmdIS.VarCmdP = "dtmpp" And (CmdIS.VarCmdS = 1 Or CmdIS.VarCmdS = 2) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(2037) And (CmdIS.VarCmdS = 2 Or CmdIS.VarCmdS = 3) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1192) Or CmdIS.VarCmdP = MsgLoaderImp.GetMsg(1199) Or CmdIS.VarCmdP = "" Then
            Return True
        Else
            ' A non-empty command that matches no case, at its current step, hides the symbol.
            Return False
        End If
    End Function


End Class

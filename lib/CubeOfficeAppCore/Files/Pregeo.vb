Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>
    ''' The Pregeo booklet (.dat): text rows, fields separated by "|", field 0 the row type. Read here:
    ''' 0 header (1 date, 2 technician, 3 sheet), 1 station (1 name, 2 instrument height, 3 note),
    ''' 2 shot from the last station (1 point, 2 horizontal reading, 3 zenith angle, 4 slope distance,
    ''' 5 target height, 6 note; angles in gon), 5 known point (1 name, 2 east, 3 north, 4 height),
    ''' 7 outline (1 name, 2.. its vertex points), 9 note. Other rows are skipped.
    ''' </summary>
    Public Class PregeoDATImporter

        ''' <summary>
        ''' Reads a booklet (see ImportaFileDat(String)); rigeneraLibretto and rigeneraProgetto
        ''' tell the caller which views changed.
        ''' </summary>
        Public Shared Function ImportaFileDat(file As String, ByRef rigeneraLibretto As Boolean, ByRef rigeneraProgetto As Boolean) As Boolean
            Try
                Dim letto = ImportaFileDat(file)
                rigeneraLibretto = letto.Item1 > 0
                rigeneraProgetto = letto.Item2 > 0
                Return rigeneraLibretto OrElse rigeneraProgetto
            Catch ex As Exception
                MessageBox.Show(ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' One survey (titled by the file name) with the stations and shots of the booklet; known points and
        ''' outlines go to the plan. Returns the counts of stations and of points plus outlines.
        ''' </summary>
        Public Shared Function ImportaFileDat(file As String) As Tuple(Of Integer, Integer)
            Dim doc = var_global.getActiveDocument()
            Dim fb = doc.Fieldbook
            Dim s = fb.AddNewSurvey(fb.FindUniqueSurveyDuplicateName(IO.Path.GetFileNameWithoutExtension(file)))
            s.idLibretto = fb.GetSurveyCount
            Dim st As CubeTPSStation = Nothing
            Dim nStaz = 0, nPiano = 0
            For Each riga As String In IO.File.ReadAllLines(file, Text.Encoding.Default)
                Dim c = riga.Split("|"c)
                If c.Length < 2 Then Continue For
                Dim n = Function(i As Integer) As Double
                            Dim v As Double
                            If i < c.Length Then Double.TryParse(c(i).Trim().Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v)
                            Return v
                        End Function
                Select Case c(0).Trim()
                    Case "0"
                        s.Annotazioni = String.Join(" ", c.Skip(1)).Trim()
                    Case "1"
                        st = s.AddNewTPStation(c(1).Trim())
                        st.HsStazione = n(2)
                        If c.Length > 3 Then st.InfoStazione = c(3).Trim()
                        nStaz += 1
                    Case "2"
                        If st Is Nothing Then Continue For
                        Dim m = st.AddNewTPSMeasure(c(1).Trim())
                        m.LOdiritta = n(2) : m.LOmedia = m.LOdiritta : m.LOcalcolo = m.LOdiritta
                        m.LVdiritta = n(3) : m.LVmedia = m.LVdiritta : m.LVcalcolo = m.LVdiritta
                        m.DTdiritta = n(4) : m.DTmedia = m.DTdiritta : m.DTcalcolo = m.DTdiritta
                        m.HpPunto = n(5)
                        If c.Length > 6 Then m.InfoPunto = c(6).Trim()
                    Case "5"
                        Dim nome = c(1).Trim()
                        Dim p = If(doc.PuntiTopo.PointByName(nome), PtiTopo.ValoriDefaultPuntiTopo(doc.PuntiTopo.AddNewPoint(nome)))
                        p.AddFixedCoords(False, New co3d(n(2), n(3), n(4)))
                        nPiano += 1
                    Case "7"
                        If InOutData.ContornoDaPunti(doc, c(1).Trim(), c.Skip(2).Select(Function(x) x.Trim()).Where(Function(x) x <> "").ToArray()) IsNot Nothing Then nPiano += 1
                    Case "9"
                        s.Annotazioni &= If(s.Annotazioni = "", "", vbCrLf) & String.Join(" ", c.Skip(1)).Trim()
                End Select
            Next
            Return Tuple.Create(nStaz, nPiano)
        End Function

    End Class

    Partial Public Module InOutData

        ''' <summary>
        ''' An outline named nome through the survey points named in punti (in order); a missing point
        ''' ends it with Nothing. StriPunti lists the points, "|" separated.
        ''' </summary>
        Friend Function ContornoDaPunti(doc As CubeBaseDocument, nome As String, punti As String()) As Contorno
            If punti.Length < 3 Then Return Nothing
            Dim v(punti.Length) As co3d
            For i = 0 To punti.Length - 1
                Dim p = doc.PuntiTopo.PointByName(punti(i))
                If p Is Nothing Then Return Nothing
                v(i + 1) = p.Pos
            Next
            Dim c = doc.Contorni.AddNewContorno_AutoUID()
            c.Nome = nome : c.Tipo = 1 : c.NumV = punti.Length
            c.vertex = v
            c.ColTl = New Short(punti.Length) {}
            c.StriPunti = String.Join("|", punti) & "|"
            Return c
        End Function

        ''' <summary>The outlines (rows 7) of a Pregeo booklet whose vertex points are in the job.</summary>
        Public Sub ImportaContorniTHR(fileDat As String)
            Dim doc = var_global.getActiveDocument()
            For Each riga As String In IO.File.ReadAllLines(fileDat, Text.Encoding.Default)
                Dim c = riga.Split("|"c)
                If c.Length > 4 AndAlso c(0).Trim() = "7" Then ContornoDaPunti(doc, c(1).Trim(), c.Skip(2).Select(Function(x) x.Trim()).Where(Function(x) x <> "").ToArray())
            Next
        End Sub

        ''' <summary>
        ''' Reads the list the Pregeo archive export leaves in file (the export is an outside program, so its
        ''' layout shows nowhere: the plainest one is read, rows of name Chr(1) value): DAT the booklet,
        ''' CU the map extract, LI and PO the other files of the job, CONTORNO, ERRPUNTO and LCOPY flags
        ''' ("True"/"1"). Missing names keep their values.
        ''' </summary>
        Public Sub ImportaPregeoDAT(file As String, ByRef strDAT As String, ByRef CUPATH As String, ByRef elaboraContorno As Boolean, ByRef LIPATH As String,
                                    ByRef erPunto As Boolean, ByRef POPATH As String, ByRef nLcopy As Boolean)
            If Not IO.File.Exists(file) Then Return
            For Each riga As String In IO.File.ReadAllLines(file, Text.Encoding.Default)
                Dim c = riga.Split(Chr(1))
                If c.Length < 2 Then Continue For
                Dim si = c(1).Trim() = "1" OrElse c(1).Trim().Equals("True", StringComparison.OrdinalIgnoreCase)
                Select Case c(0).Trim().ToUpperInvariant()
                    Case "DAT" : strDAT = c(1).Trim()
                    Case "CU" : CUPATH = c(1).Trim()
                    Case "LI" : LIPATH = c(1).Trim()
                    Case "PO" : POPATH = c(1).Trim()
                    Case "CONTORNO" : elaboraContorno = si
                    Case "ERRPUNTO" : erPunto = si
                    Case "LCOPY" : nLcopy = si
                End Select
            Next
        End Sub

        ''' <summary>
        ''' A digital map extract (.emp). Its layout shows nowhere in the code; it is read as a CXF map (see
        ''' ImportaFileCXF): parcels on layer EMP_Particelle (message 1939), buildings (codes ending in "+")
        ''' on EMP_Fabbricati (1940), texts on EMP_Testi (1941); fiducial points take the prefix pref, and
        ''' are left out with noRifPregeo. idLib becomes -1 when the file can't be read.
        ''' </summary>
        Public Sub ImportaFileEMP(file As String, pref As String, ByRef idLib As Short, noRifPregeo As Boolean)
            Try
                LeggiMappaCXF(file, LayerByName(MsgLoaderImp.GetMsg(1939), True, False), LayerByName(MsgLoaderImp.GetMsg(1940), True, False),
                              LayerByName(MsgLoaderImp.GetMsg(1941), True, False), pref, Not noRifPregeo)
            Catch ex As Exception
                MessageBox.Show(ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                idLib = -1
            End Try
        End Sub

    End Module

End Namespace

Imports System.Globalization
Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ' Reads a total-station field book and hands it to the import (FormazioneLibrettoMisure) as
    ' the temporary Chr(1)-separated file FileLibretto ([filedbook], stations "ds", measures "mi")
    ' and the points' coordinates CoordP, computed here: each station stands on a job point
    ' (TopoPointJob.tmp) or a point computed before, is oriented on the measured points whose
    ' coordinates are known, and places its points by polar coordinates.
    ' TipoOperazione: loadfieldbook/openfieldbook read a file in that same format; newfieldbook
    ' starts an empty book; fromfieldbook recomputes the survey chosen in frm_selezionaLibretto;
    ' the instrument formats (r20, r2lplus, r2/r2splus, r1plus, r2wfg, r2wsc, r2wam, r5/r6) are
    ' read as Leica GSI records.
    Public Class frm_leggeFileLibretto
        Inherits Dialogo

        ''' <summary>
        ''' One entry of CoordP, filled by Conferma for each station and each of its measures in
        ''' book order. Stato is 0 for a station or a computed measure and -10 for a measure with no
        ''' positive slope distance. IndS is the 1-based station number; IndP is the 1-based measure
        ''' number, or 0 on a station entry. dx, dy and dz stay at zero there.
        ''' </summary>
        Public Structure CoordPType
            Public Stato As Integer
            Public Nome As String
            Public Cx As Double
            Public Cy As Double
            Public Cz As Double
            Public Info As String
            Public IndS As Integer
            Public IndP As Integer
            Public dx As Double
            Public dy As Double
            Public dz As Double
        End Structure

        ''' <summary>
        ''' One sight from a station. Hz and V are in gon, SD is the slope distance and Hp the
        ''' target height. TipoPunto and Calcolata are set by Calcola.
        ''' </summary>
        Public Class MisuraL
            Public Nome As String = ""
            Public Hp As Double
            Public Info As String = ""
            Public Codice As String = ""
            Public Hz As Double
            ''' <summary>
            ''' 100 gon is a horizontal sight, so a measure with no zenith reading gets sin V = 1
            ''' and cos V = 0: its whole slope distance is horizontal and its height difference is
            ''' only Hs - Hp.
            ''' </summary>
            Public V As Double = 100
            Public SD As Double
            Public TipoPunto As Short
            Public Pos As co3d
            Public Calcolata As Boolean
        End Class

        ''' <summary>
        ''' One station with its sights in reading order. Nota means the source gave the station's
        ''' own coordinates in Pos. Calcola sets Tipo to 2 on a known point and to 1 on a computed
        ''' or free one.
        ''' </summary>
        Public Class StazioneL
            Public Nome As String = ""
            Public Hs As Double
            Public Info As String = ""
            Public Codice As String = ""
            Public Tipo As Short = 1
            Public Pos As co3d
            Public Nota As Boolean
            Public Misure As New List(Of MisuraL)
        End Class

        ''' <summary>
        ''' Conferma calls this, when set, before it reads TopoPointJob.tmp, so the job's points are
        ''' on disk when PuntiNoti reads them.
        ''' </summary>
        Public ritoIntf_SaveKnownPtsToTemporaryFile As Action
        Public CartellaLavoroAttuale As String = ""
        Public TipoOperazione As String = ""
        Public ThpTempDir As String = ""
        Public DefaultResDir As String = ""
        Public NomeProdotto As String = ""
        Public CartellaFoto As String = ""
        Public CartellaDB As String = ""
        Public calledFromDATPregeo As Boolean
        Public TotLibretti As Integer
        ''' <summary>
        ''' Names of the existing books, compared without regard to case to set
        ''' DuplicateFieldbookName.
        ''' </summary>
        Public NomeLib() As String = {}
        ''' <summary>
        ''' Hidden; the caller fills it with layer names before the form loads, and OnLoad copies
        ''' its items into the three layer combos.
        ''' </summary>
        Public ListBoxLayer As New ListBox With {.Visible = False}

        Public InserisciInLavoro As Boolean
        Public FileLibretto As String = ""
        Public NomeLibretto As String = ""
        Public DuplicateFieldbookName As Boolean
        Public CoordP() As CoordPType
        Public LayerPuntiStazione As String = "Stazioni"
        Public LayerPuntiDet As String = "Punti rilevati"
        Public LayerPuntiNoti As String = "Punti noti"
        Public LayerPunto_1 As Short
        Public NomeFontPunto_1 As String = "Arial"
        Public HFontPunto_1 As Single = 4
        Public offDxp_1 As Single = 1.1F
        Public offDyp_1 As Single = 2.0F / 3.0F
        Public ColoreTxtPunto_1 As Short = 7
        Public ColoreSimbPunto_1 As Short = 1
        Public DimSimbPunto_1 As Single = 2
        Public RotSimbPunto_1 As Single = 0
        Public SimboloPunto_1 As Short = 1

        Private mDoc As CubeDocument
        Private txtFile As New TextBox With {.Width = 320}
        Private txtNome As New TextBox With {.Width = 200}
        Private cmbStaz As New ComboBox With {.Width = 200}
        Private cmbDet As New ComboBox With {.Width = 200}
        Private cmbNoti As New ComboBox With {.Width = 200}

        Public Sub New(ByVal doc As CubeDocument)
            mDoc = doc
            Text = "Libretto delle misure"
            Dim btnSfoglia As New Button With {.Text = "...", .AutoSize = True}
            Dim pannello As New FlowLayoutPanel With {.AutoSize = True}
            pannello.Controls.AddRange({txtFile, btnSfoglia})
            Riga("File", pannello)
            Riga("Nome del libretto", txtNome)
            Riga("Layer stazioni", cmbStaz)
            Riga("Layer punti rilevati", cmbDet)
            Riga("Layer punti noti", cmbNoti)
            Corpo.Controls.Add(ListBoxLayer)
            AddHandler btnSfoglia.Click, AddressOf Sfoglia
        End Sub

        Private ReadOnly Property SenzaFile As Boolean
            Get
                ' True for the two operations that read no file: the file row is disabled and
                ' Conferma skips the file-exists check.
                Return TipoOperazione = "newfieldbook" Or TipoOperazione = "fromfieldbook"
            End Get
        End Property

        Protected Overrides Sub OnLoad(e As EventArgs)
            For Each c In {cmbStaz, cmbDet, cmbNoti}
                For Each it In ListBoxLayer.Items
                    c.Items.Add(it.ToString())
                Next
            Next
            cmbStaz.Text = LayerPuntiStazione : cmbDet.Text = LayerPuntiDet : cmbNoti.Text = LayerPuntiNoti
            ' Parent is the panel that holds both the path box and the browse button, so both are
            ' disabled together.
            txtFile.Parent.Enabled = Not SenzaFile
            If TipoOperazione = "fromfieldbook" Then
                ' The name is fixed to the chosen survey, because Conferma rebuilds that same
                ' survey under its name.
                txtNome.Text = frm_selezionaLibretto.lastSelectedSurveyName
                txtNome.Enabled = False
            End If
            MyBase.OnLoad(e)
        End Sub

        Private Sub Sfoglia(sender As Object, e As EventArgs)
            Using d As New OpenFileDialog With {.InitialDirectory = CartellaLavoroAttuale}
                If d.ShowDialog(Me) <> DialogResult.OK Then Return
                txtFile.Text = d.FileName
                CartellaLavoroAttuale = IO.Path.GetDirectoryName(d.FileName)
                ' A name the user has already typed is kept; the file name only fills an empty
                ' box.
                If txtNome.Text.Trim = "" Then txtNome.Text = IO.Path.GetFileNameWithoutExtension(d.FileName)
            End Using
        End Sub

        Protected Overrides Function Conferma() As Boolean
            ' Returning False leaves nothing computed: a name is always required, and a file that
            ' exists is required unless SenzaFile.
            If txtNome.Text.Trim = "" OrElse (Not SenzaFile AndAlso Not IO.File.Exists(txtFile.Text)) Then Return False
            Dim stazioni As List(Of StazioneL)
            Select Case TipoOperazione
                Case "newfieldbook" : stazioni = New List(Of StazioneL)
                Case "fromfieldbook" : stazioni = DaRilievo(mDoc.GetFieldbook().SurveyByName(frm_selezionaLibretto.lastSelectedSurveyName, -1))
                Case "loadfieldbook", "openfieldbook" : stazioni = LeggiLibretto(IO.File.ReadAllLines(txtFile.Text, System.Text.Encoding.Default))
                ' Every other TipoOperazione, including all the instrument formats, goes to the
                ' GSI reader.
                Case Else : stazioni = LeggiGSI(IO.File.ReadAllLines(txtFile.Text, System.Text.Encoding.Default))
            End Select
            ' Only a new book may have no stations.
            If stazioni.Count = 0 AndAlso TipoOperazione <> "newfieldbook" Then
                MessageBox.Show("Nessuna stazione letta dal libretto.", MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            ' This order matters: the known points must be saved first, then read, then Calcola
            ' fills Pos, Tipo, TipoPunto and Calcolata in place. ScriviLibretto and CoordP below
            ' both use those values.
            If ritoIntf_SaveKnownPtsToTemporaryFile IsNot Nothing Then ritoIntf_SaveKnownPtsToTemporaryFile()
            Calcola(stazioni, PuntiNoti(IO.Path.Combine(ThpTempDir, "TopoPointJob.tmp")))
            NomeLibretto = txtNome.Text.Trim
            ' A recomputed survey keeps its own name on purpose, so it is never flagged as a
            ' duplicate.
            DuplicateFieldbookName = TipoOperazione <> "fromfieldbook" AndAlso NomeLib.Any(Function(n) String.Equals(n, NomeLibretto, StringComparison.OrdinalIgnoreCase))
            LayerPuntiStazione = cmbStaz.Text.Trim : LayerPuntiDet = cmbDet.Text.Trim : LayerPuntiNoti = cmbNoti.Text.Trim
            LayerPunto_1 = InOutData.LayerByName(LayerPuntiNoti, True, False)
            ' A new GUID in the name gives a fresh temporary file on each confirm, so an earlier
            ' book in ThpTempDir is not overwritten.
            FileLibretto = IO.Path.Combine(ThpTempDir, "fieldbook" & Guid.NewGuid().ToString("N") & ".tmp")
            IO.File.WriteAllLines(FileLibretto, ScriviLibretto(stazioni, InOutData.LayerByName(LayerPuntiStazione, True, False), InOutData.LayerByName(LayerPuntiDet, True, False)), System.Text.Encoding.Default)
            ' Each station is followed by its measures. For example, stations with 3 and 1
            ' measures give 6 entries: S1 (IndS 1, IndP 0), its measures IndP 1 to 3, S2 (IndS 2,
            ' IndP 0), then its measure IndP 1.
            Dim l As New List(Of CoordPType)
            For s = 0 To stazioni.Count - 1
                l.Add(New CoordPType With {.Nome = stazioni(s).Nome, .Cx = stazioni(s).Pos.x, .Cy = stazioni(s).Pos.y, .Cz = stazioni(s).Pos.z, .Info = stazioni(s).Info, .IndS = s + 1})
                For m = 0 To stazioni(s).Misure.Count - 1
                    Dim mi = stazioni(s).Misure(m)
                    l.Add(New CoordPType With {.Stato = If(mi.Calcolata, 0, -10), .Nome = mi.Nome, .Cx = mi.Pos.x, .Cy = mi.Pos.y, .Cz = mi.Pos.z, .Info = mi.Info, .IndS = s + 1, .IndP = m + 1})
                Next
            Next
            CoordP = l.ToArray()
            InserisciInLavoro = True
            Return True
        End Function

        ' The job's points written by rito.SalvaTopoPoint: name, x, y, z separated by Chr(1).
        Friend Shared Function PuntiNoti(ByVal file As String) As Dictionary(Of String, co3d)
            ' Names are matched without regard to case. A later line with the same name overwrites
            ' an earlier one, and lines with fewer than four fields are skipped. A missing file
            ' gives an empty dictionary, so only Nota stations then start from given coordinates.
            Dim d As New Dictionary(Of String, co3d)(StringComparer.OrdinalIgnoreCase)
            If Not IO.File.Exists(file) Then Return d
            For Each linea In IO.File.ReadAllLines(file, System.Text.Encoding.Default)
                Dim c = linea.Split(Chr(1))
                If c.Length >= 4 Then d(c(0)) = New co3d(Numero(c(1)), Numero(c(2)), Numero(c(3)))
            Next
            Return d
        End Function

        Private Shared Function Gon(rad As Double) As Double
            ' Radians to gon, shifted into 0 to 400: for example, -π/2 gives -100 and then 300.
            Dim g = rad * 200 / Math.PI
            Return If(g < 0, g + 400, g)
        End Function

        ' Station positions and orientation, then the measured points (angles in gon, zenith V).
        Public Shared Sub Calcola(ByVal stazioni As List(Of StazioneL), ByVal noti As Dictionary(Of String, co3d))
            ' Each pass places one station, so the loop ends after stazioni.Count passes. Points
            ' computed from earlier stations go into calcolati, and a later station that stands on
            ' one of them is then placed there.
            Dim calcolati As New Dictionary(Of String, co3d)(StringComparer.OrdinalIgnoreCase)
            Dim fatte As New HashSet(Of StazioneL)
            Do While fatte.Count < stazioni.Count
                ' A station whose position can be had is preferred: a job point, given
                ' coordinates, or a point computed from an earlier station.
                Dim s = stazioni.FirstOrDefault(Function(x) Not fatte.Contains(x) AndAlso (x.Nota OrElse noti.ContainsKey(x.Nome) OrElse calcolati.ContainsKey(x.Nome)))
                ' If none qualifies, the first remaining station in list order is used; the Else
                ' branch below then places it at 0,0,0 in a free local frame.
                If s Is Nothing Then s = stazioni.First(Function(x) Not fatte.Contains(x))
                ' A job point wins over the coordinates a GSI record gave for the same station.
                If noti.ContainsKey(s.Nome) Then
                    s.Pos = noti(s.Nome) : s.Tipo = 2
                ElseIf s.Nota Then
                    s.Tipo = 2
                ElseIf calcolati.ContainsKey(s.Nome) Then
                    s.Pos = calcolati(s.Nome) : s.Tipo = 1
                Else
                    s.Pos = New co3d(0, 0, 0) : s.Tipo = 1
                End If
                Dim sc As Double = 0, cc As Double = 0
                For Each m In s.Misure
                    Dim p As co3d
                    ' A sight on the station's own name can give no direction, so it is left out
                    ' of the orientation.
                    If String.Equals(m.Nome, s.Nome, StringComparison.OrdinalIgnoreCase) Then Continue For
                    ' Job points are looked up before computed ones. A point that coincides in
                    ' plan with the station is skipped, since its bearing is undefined.
                    If noti.TryGetValue(m.Nome, p) OrElse calcolati.TryGetValue(m.Nome, p) Then
                        If p.Dist2D(s.Pos) > 0 Then
                            ' The bearing is measured clockwise from +y, because Atan2 takes (dx,
                            ' dy). Subtracting the reading gives this sight's orientation. For
                            ' example, a point due east has a bearing of 100 gon; with Hz = 30
                            ' gon, o = 70 gon.
                            Dim o = Math.Atan2(p.x - s.Pos.x, p.y - s.Pos.y) - m.Hz * Math.PI / 200
                            ' The sines and cosines are summed rather than the angles themselves,
                            ' so that orientations of 399 and 1 gon average to 0 and not to 200.
                            sc += Math.Sin(o) : cc += Math.Cos(o)
                            m.TipoPunto = 2
                        End If
                    End If
                Next
                ' With no orientation sight, ori is 0 and each Hz is taken as a grid bearing.
                Dim ori As Double = If(sc = 0 And cc = 0, 0, Math.Atan2(sc, cc))
                For Each m In s.Misure
                    ' A sight with no positive distance is not placed, so its Pos keeps whatever
                    ' value it held.
                    m.Calcolata = m.SD > 0
                    If Not m.Calcolata Then Continue For
                    Dim az = m.Hz * Math.PI / 200 + ori, v = m.V * Math.PI / 200
                    Dim dh = m.SD * Math.Sin(v)
                    ' Worked case: SD = 100 and V = 90 gon give dh ≈ 98.77 and a height of s.Pos.z
                    ' + 15.64 + Hs - Hp.
                    m.Pos = New co3d(s.Pos.x + dh * Math.Sin(az), s.Pos.y + dh * Math.Cos(az), s.Pos.z + m.SD * Math.Cos(v) + s.Hs - m.Hp)
                    ' The first position computed for a name is kept. Later sights to the same
                    ' point do not move it, and neither do later stations.
                    If Not calcolati.ContainsKey(m.Nome) Then calcolati(m.Nome) = m.Pos
                Next
                fatte.Add(s)
            Loop
        End Sub

        ' Leica GSI (8 or 16): station records carry the station's words 84-86 (its coordinates)
        ' or 88 alone, measures words 21, 22, 31 and 87.
        Public Shared Function LeggiGSI(ByVal righe As IEnumerable(Of String)) As List(Of StazioneL)
            ' Each line becomes one record. In every word, the first two characters are the word
            ' index, the sixth character is the unit digit, and the rest is the sign followed by
            ' the digits. For example, "21.022+10000000" gives index 21, unit 2 and value
            ' "+10000000", which Valore turns into 100 gon.
            Dim l As New List(Of StazioneL)
            For Each linea In righe
                Dim w As New Dictionary(Of String, String)
                Dim u As New Dictionary(Of String, Char)
                ' A leading '*' is dropped. Words shorter than eight characters are ignored, and
                ' when a word index repeats on a line, the last one wins.
                For Each parola In linea.TrimStart("*"c).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    If parola.Length < 8 Then Continue For
                    Dim wi = parola.Substring(0, 2)
                    w(wi) = parola.Substring(6)
                    u(wi) = parola(5)
                Next
                ' The first character is dropped, then the leading zeros: "+00000012" becomes
                ' "12", and all zeros becomes "0". A line without word 11 gives an empty name.
                Dim nome = If(w.ContainsKey("11"), w("11").Substring(1).TrimStart("0"c), "")
                If nome = "" AndAlso w.ContainsKey("11") Then nome = "0"
                ' A line is a station if it has word 84, or word 88 without a horizontal reading
                ' (word 21).
                If w.ContainsKey("84") Or (w.ContainsKey("88") And Not w.ContainsKey("21")) Then
                    l.Add(New StazioneL With {.Nome = nome, .Hs = Valore(w, u, "88"), .Nota = w.ContainsKey("84"), .Pos = New co3d(Valore(w, u, "84"), Valore(w, u, "85"), Valore(w, u, "86"))})
                ElseIf w.ContainsKey("21") AndAlso l.Count > 0 Then
                    ' V falls back to 100 because Valore would return 0 for a missing word 22. A
                    ' missing word 31 gives SD = 0, so that sight is not placed.
                    l.Last.Misure.Add(New MisuraL With {.Nome = nome, .Hz = Valore(w, u, "21"), .V = If(w.ContainsKey("22"), Valore(w, u, "22"), 100), .SD = Valore(w, u, "31"), .Hp = Valore(w, u, "87"), .Codice = If(w.ContainsKey("71"), w("71").Substring(1).TrimStart("0"c), "")})
                End If
            Next
            Return l
        End Function

        ' A GSI word's value: distances in metres, angles in gon, by the unit digit.
        Private Shared Function Valore(w As Dictionary(Of String, String), u As Dictionary(Of String, Char), wi As String) As Double
            ' The value's first character gives the sign ('-' for negative, anything else for
            ' positive); Val reads the digits after it.
            If Not w.ContainsKey(wi) Then Return 0
            Dim dato = w(wi)
            Dim n As Double = Val(dato.Substring(1)) * If(dato(0) = "-"c, -1, 1)
            Select Case u(wi)
                ' Units 0 and 1 are thousandths, and 6 and 7 ten-thousandths, of a metre or, with
                ' 0.3048, of a foot. Unit 8 is hundred-thousandths. Any digit not listed falls to
                ' thousandths.
                Case "0"c : Return n / 1000
                Case "1"c : Return n / 1000 * 0.3048
                Case "6"c : Return n / 10000
                Case "7"c : Return n / 10000 * 0.3048
                Case "8"c : Return n / 100000
                Case "2"c : Return n / 100000
                Case "3"c : Return n / 100000 * 400 / 360
                Case "4"c
                    ' The digits pack degrees, minutes, seconds and tenths of a second: for
                    ' example, n = 4530000 gives 45°, 30' and 0", which is 45.5° or about 50.5556
                    ' gon.
                    Dim a = Math.Abs(n) / 10, gr = Math.Floor(a / 10000), mi = Math.Floor(a / 100) Mod 100, se = a Mod 100
                    Return Math.Sign(n) * (gr + mi / 60 + se / 3600) * 400 / 360
                Case "5"c : Return n / 10000 * 400 / 6400
            End Select
            Return n / 1000
        End Function

        ''' <summary>
        ''' Stations and measures use 1-based indexes, and the computed readings LOcalcolo,
        ''' LVcalcolo and DTcalcolo become Hz, V and SD. Positions are not copied, and Nota stays
        ''' False: Calcola rebuilds everything from job points. A missing survey gives an empty
        ''' list, which Conferma reports.
        ''' </summary>
        Private Shared Function DaRilievo(ByVal sur As CubeSurvey) As List(Of StazioneL)
            Dim l As New List(Of StazioneL)
            If sur Is Nothing Then Return l
            For i = 1 To sur.GetTPSStationCount()
                Dim st = sur.TPSStationByIndex(i)
                Dim s As New StazioneL With {.Nome = st.NomeStazione, .Hs = st.HsStazione, .Info = st.InfoStazione, .Codice = st.CodiceStazione}
                For j = 1 To st.GetTPSMeasureCount()
                    Dim m = st.TPSMeasureByIndex(j)
                    s.Misure.Add(New MisuraL With {.Nome = m.NomePunto, .Hp = m.HpPunto, .Info = m.InfoPunto, .Codice = m.CodicePunto, .Hz = m.LOcalcolo, .V = m.LVcalcolo, .SD = m.DTcalcolo})
                Next
                l.Add(s)
            Next
            Return l
        End Function

        ' The book in the import's own format (see FormazioneLibrettoMisure).
        Public Shared Function LeggiLibretto(ByVal righe As IList(Of String)) As List(Of StazioneL)
            ' Fields are read by position, and only the Hz, V and SD copies at 9, 14 and 19 are
            ' used. Those are the positions ScriviLibretto writes, and the minimum counts of 23
            ' and 49 match its ds and mi lines. Positions and types are not read back, since
            ' Calcola recomputes them.
            Dim l As New List(Of StazioneL)
            For Each linea In righe
                Dim c = linea.Split(Chr(1))
                If c(0) = "ds" AndAlso c.Length >= 23 Then
                    l.Add(New StazioneL With {.Nome = c(1), .Hs = Numero(c(2)), .Info = c(3), .Codice = c(4)})
                ElseIf c(0) = "mi" AndAlso c.Length >= 49 AndAlso l.Count > 0 Then
                    l.Last.Misure.Add(New MisuraL With {.Nome = c(1), .Hp = Numero(c(2)), .Info = c(3), .Codice = c(4), .Hz = Numero(c(9)), .V = Numero(c(14)), .SD = Numero(c(19))})
                End If
            Next
            Return l
        End Function

        Public Shared Function ScriviLibretto(ByVal stazioni As List(Of StazioneL), ByVal layerStaz As Short, ByVal layerDet As Short) As List(Of String)
            Dim s1 As String = Chr(1)
            ' Numbers are written with invariant culture and at most eight decimals, with no group
            ' separators: 2/3 becomes "0.66666667" and 100 becomes "100".
            Dim n = Function(v As Double) v.ToString("0.########", CultureInfo.InvariantCulture)
            Dim stile = Function(layer As Short) String.Join(s1, {"1", layer.ToString(), "1", "7", "2", "0", "4", "Arial", n(1.1), n(2 / 3), "1"})
            ' The layout is a header, a blank line and the station count, then one block per
            ' station: [misurefieldbook], its measure count, the ds line, the mi lines and [fine].
            Dim r As New List(Of String) From {"[filedbook]", "", "dm" & s1 & stazioni.Count}
            For Each s In stazioni
                r.Add("[misurefieldbook]")
                r.Add("dm" & s1 & s.Misure.Count)
                ' 23 fields: the name data, Tipo, the position, three zeros and the 11 style
                ' fields, with the station layer second among them.
                r.Add(String.Join(s1, {"ds", s.Nome, n(s.Hs), s.Info, s.Codice, s.Tipo.ToString(), n(s.Pos.x), n(s.Pos.y), n(s.Pos.z), "0", "0", "0", stile(layerStaz)}))
                For Each m In s.Misure
                    Dim v = m.V * Math.PI / 200
                    ' Each value fills five fields (value, "0", then the value three more times).
                    ' The distance is written the same way, which puts Hz, V and SD at fields 9,
                    ' 14 and 19.
                    Dim ang = Function(a As Double) String.Join(s1, {n(a), "0", n(a), n(a), n(a)})
                    ' 49 fields in all. The horizontal distance and height difference are derived
                    ' as in Calcola: SD = 100 and V = 100 gon give 100 and Hs - Hp. TipoPunto is 2
                    ' for orientation sights, and a sight that was not placed still writes its
                    ' Pos.
                    r.Add(String.Join(s1, {"mi", m.Nome, n(m.Hp), m.Info, m.Codice, ang(m.Hz), ang(m.V), ang(m.SD), n(m.SD * Math.Sin(v)), n(m.SD * Math.Cos(v) + s.Hs - m.Hp),
                                           "0", "0", "0", "0", "0", m.TipoPunto.ToString(), n(m.Pos.x), n(m.Pos.y), n(m.Pos.z), "0", "0", "0", "0", "0", "0", stile(layerDet), ""}))
                Next
                r.Add("[fine]")
            Next
            Return r
        End Function

    End Class

End Namespace

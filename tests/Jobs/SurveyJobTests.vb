Imports Xunit
Imports CubeOffice
Imports CubeOfficeAppCore

Namespace Jobs

    ' Survey-point jobs typed on the command line: stake-out of the selected points, selection of the
    ' points inside a boundary; the snap and dimension-style settings.
    <Collection("rito"), Trait("Category", "Rito")>
    Public Class SurveyJobTests
        Inherits SenzaSnap

        Public Sub New(f As RitoFixture)
            MyBase.New(f)
            Rito_ResettaComandi.ResettaComandi()
            F.Digita("zoomfi", "395,395", "425,415")
        End Sub

        Private Function NuovoPunto(nome As String, x As Double, y As Double) As CubeDoc.CubePuntoTopo
            Dim p = Doc.GetPuntiTopo().AddNewPoint(nome)
            F.Main.ValoriDefaultPuntiTopo(p)
            p.Layer = Doc.GetActiveLayerIndex()
            p.AddFixedCoords(False, x, y, 0)
            Return p
        End Function

        ' Types the lines ("clic x,y" clicks the plan there), closing the message boxes (their texts go to
        ' avvisi); each stake-out dialog shown adds whether it was told of a selected CAD point.
        Private Sub Esegui(avvisi As List(Of String), dialoghi As List(Of String), ParamArray righe() As String)
            Using Rispondi(DialogResult.Cancel, avvisi,
                           Sub(fm)
                               Dim g = TryCast(fm, frm_StakeOut), s = TryCast(fm, frm_StakeOutTopo)
                               If g IsNot Nothing AndAlso Not dialoghi.Contains("gps " & g.pointCADselected) Then dialoghi.Add("gps " & g.pointCADselected)
                               If s IsNot Nothing AndAlso Not dialoghi.Contains("topo " & s.pointCADselected) Then dialoghi.Add("topo " & s.pointCADselected)
                           End Sub)
                For Each r In righe
                    If r.StartsWith("clic ") Then
                        r = r.Substring(5)
                        Dim c = r.Split(","c), v = F.Main.mCAD2DWindow.R2S2D
                        F.Main.ScrClick = New Point(CInt(v.RealToScreenX(Val(c(0)))), CInt(v.RealToScreenY(Val(c(1)))))
                    End If
                    F.Digita(r)
                Next
            End Using
        End Sub

        <Fact>
        Public Sub PicchettamentoDeiPuntiScelti()
            Dim p = NuovoPunto("PK1", 400, 400)
            F.Digita("punto", "410,400")
            Rito_ResettaComandi.ResettaComandi()
            Dim pc = Doc.GetEntDisPianta().EntDisPiantaByIndex(Doc.GetEntDisPianta().GetCount())
            Dim avvisi As New List(Of String), dialoghi As New List(Of String)
            ' With no survey point selected it warns and goes back to the selection.
            Esegui(avvisi, dialoghi, "picchettamento", "ins")
            Assert.Single(avvisi)
            Assert.Empty(dialoghi)
            Assert.Equal(1, F.Main.CmdIS.VarCmdS)
            ' The GPS dialog is told that a CAD point is among the selection; the entities are then deselected.
            Esegui(avvisi, dialoghi, "clic 400,400", "clic 410,400", "ins")
            Assert.Equal({"gps True"}, dialoghi)
            Assert.False(pc.Sel)
            p.Sel = False
            Assert.Equal("", F.Main.CmdIS.VarCmdP)
            ' The total-station one, with the survey point alone.
            dialoghi.Clear()
            Esegui(avvisi, dialoghi, "ptatopo", "clic 400,400", "ins")
            Assert.Equal({"topo False"}, dialoghi)
        End Sub

        ' A right-to-left drag across the lower sides of a closed polyline and of a boundary picks both
        ' (crossing window) but none of the points; confirming selects the points inside either.
        <Fact>
        Public Sub SelezioneDeiPuntiInterniAContorniPresiConFinestra()
            Dim avvisi As New List(Of String)
            Esegui(avvisi, New List(Of String), "selinterni", "ins")
            Assert.Single(avvisi)
            Rito_ResettaComandi.ResettaComandi()
            F.Digita("polilinea", "413,403", "418,403", "418,408", "413,408", "c")
            Dim k = Doc.GetContorni().AddNewContorno_AutoUID()
            k.Tipo = 1 : k.NumV = 4
            k.vertex = {Nothing, New CubeDoc.Types.co3d(419, 403, 0), New CubeDoc.Types.co3d(424, 403, 0), New CubeDoc.Types.co3d(424, 408, 0), New CubeDoc.Types.co3d(419, 408, 0)}
            k.ColTl = New Short(4) {}
            Dim a = NuovoPunto("SI1", 415, 405), b = NuovoPunto("SI2", 421, 405), c = NuovoPunto("SI3", 416, 411)
            F.Digita("selinterni")
            Dim v = F.Main.mCAD2DWindow
            For Each e In {"OnMouseDown", "OnMouseUp"}
                Dim x = If(e = "OnMouseDown", 425, 412), y = If(e = "OnMouseDown", 404, 402)
                Dim m As New MouseEventArgs(MouseButtons.Left, 1, CInt(v.R2S2D.RealToScreenX(x)), CInt(v.R2S2D.RealToScreenY(y)), 0)
                GetType(Control).GetMethod(e, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(v.PicCADPianta, {m})
                Application.DoEvents()
            Next
            Assert.True(k.sel)
            Assert.False(a.Sel)
            F.Digita("ins")
            Assert.True(a.Sel)
            Assert.True(b.Sel)
            Assert.False(c.Sel)
            a.Sel = False : b.Sel = False
        End Sub

        ' The settings read and write snap 13 (parameter grid) on a box of its own, not on the cloud snap's;
        ' the dimension style keeps its prefix and suffix through OK.
        <Fact>
        Public Sub ImpostazioniSnap13EStileQuotePrefisso()
            F.Main.Osnap(13) = True : F.Main.Osnap(14) = False
            Dim letti As New List(Of Boolean)
            Using Compila(Of frmImpostazioni)(Sub(fo)
                                                  letti.AddRange({fo.opOsnap13.Checked, fo.opOsnap14.Checked})
                                                  fo.opOsnap13.Checked = False : fo.opOsnap14.Checked = True
                                              End Sub)
                F.Digita("impostazioni")
            End Using
            Assert.Equal({True, False}, letti)
            Assert.Equal({False, True}, {F.Main.Osnap(13), F.Main.Osnap(14)})
            F.Main.Osnap(14) = False
            F.Main.DMPrefix = "L=" : F.Main.DMSuffix = " m"
            Using Compila(Of frm_StileQt)(Sub(fo)
                                          End Sub)
                F.Digita(MsgLoaderImp.GetMsg(10))
            End Using
            Assert.Equal({"L=", " m"}, {F.Main.DMPrefix, F.Main.DMSuffix})
        End Sub

        ' Two boundaries picked and their properties confirmed untouched keep each its own owner and notes.
        <Fact>
        Public Sub ProprietaDiDueContorniConfermateSenzaModifiche()
            Dim ks As New List(Of CubeDoc.Contorno)
            For Each x In {401, 407}
                Dim k = Doc.GetContorni().AddNewContorno_AutoUID()
                k.Tipo = 1 : k.NumV = 4
                k.vertex = {Nothing, New CubeDoc.Types.co3d(x, 409, 0), New CubeDoc.Types.co3d(x + 4, 409, 0), New CubeDoc.Types.co3d(x + 4, 413, 0), New CubeDoc.Types.co3d(x, 413, 0)}
                k.ColTl = New Short(4) {}
                k.Proprietario = "P" & x : k.Nota1 = "N" & x
                ks.Add(k)
            Next
            Using Compila(Of frm_PropCont)(Sub(fm) Return)
                F.Digita("contornoprop", "403,409", "409,409", "ins")
            End Using
            Assert.Equal({"P401", "N401", "P407", "N407"}, {ks(0).Proprietario, ks(0).Nota1, ks(1).Proprietario, ks(1).Nota1})
        End Sub

        ' Levelling from a CSV of measures: the measure from an unknown point back to the known one is loaded
        ' with the others, as it ties the unknowns to the known height.
        <Fact>
        Public Sub LivellazioneDaCsvCaricaLaMisuraVersoIlPuntoNoto()
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "livgeom.csv")
            IO.File.WriteAllLines(file, {"A;B;1.0;1000;100;0;2;0", "B;C;2.0;1000;0;0;0;0", "C;A;-3.006;2000;0;100;0;2"})
            Dim righe As New List(Of String)
            Using rete = Compila(Of LibrettoMisure.frm_CompensazioneAltimetrica)(
                      Sub(fm)
                          For Each r As DataGridViewRow In fm.DataGridViewMisure.Rows
                              If r.Cells(1).Value IsNot Nothing Then righe.Add(r.Cells(1).Value & "-" & r.Cells(2).Value)
                          Next
                      End Sub), scelta = Rispondi(file)
                F.Digita("livgeom")
            End Using
            Assert.Equal({"A-B", "B-C", "C-A"}, righe)
        End Sub

        ' RINEX marking (marker) lists the live baselines of a RINEX survey's station, not a deleted one.
        <Fact>
        Public Sub MarcaturaRinexNonElencaLeBaselineCancellate()
            Dim sur = Doc.GetFieldbook().AddNewSurvey("rinex")
            sur.TipoTrasfGPS = CubeDoc.CubeSurvey.TipoTrasfGPSEnum.ENU_GPS_RINEX
            Dim st = sur.AddNewGPSStation("MKB")
            st.AddNewGPSBaseline("MK1").SetGeogDegAtGround(45, 9, 100)
            st.AddNewGPSBaseline("MK2").SetGeogDegAtGround(45.1, 9, 100)
            st.GPSBaselineByIndex(2).Deleted = True
            Dim nomi As New List(Of String)
            Using Rispondi(DialogResult.Cancel, New List(Of String),
                           Sub(fm)
                               Dim m = TryCast(fm, Postprocessing.frm_marcaturaFileRinex)
                               If m Is Nothing OrElse nomi.Count > 0 Then Return
                               For Each r As DataGridViewRow In m.DataGridViewListaPunti.Rows
                                   If CStr(r.Cells(1).Value).StartsWith("MK") Then nomi.Add(CStr(r.Cells(1).Value))
                               Next
                           End Sub)
                F.Digita("marker")
            End Using
            Assert.Equal({"MK1"}, nomi)
        End Sub
    End Class

End Namespace

Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ' The points an import brings in that the job already had (same name): Clear, called before
    ' the import, notes where the job's points were; the import registers each point it sets.
    Public Module CommonPtsMgr

        ''' <summary>
        ''' One record per point the import set. Tipo, UID, Nome and Nuove come straight from
        ''' RegisterAsImportedPoint. Esistenti stays Nothing until RemoveNonCommonPoints fills it,
        ''' so it is only usable after that call.
        ''' </summary>
        Public Class PuntoImportato
            Public Tipo As PointCoordSourceType
            Public UID As Long
            Public Nome As String
            Public Nuove As co3d
            Public Esistenti As co3d
        End Class

        ''' <summary>
        ''' Undeleted job points by name, compared ignoring case, so "P1" and "p1" match. When two
        ''' undeleted points share a name, the later index overwrites the earlier one.
        ''' </summary>
        Private mEsistenti As New Dictionary(Of String, co3d)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Importati As New List(Of PuntoImportato)

        ''' <summary>
        ''' Both collections are emptied before the document check. With no active document the
        ''' module is left with no existing points, and AreThereExistingTopoPoints gives False.
        ''' </summary>
        Public Sub Clear()
            Importati.Clear()
            mEsistenti.Clear()
            Dim doc = var_global.getActiveDocument()
            If doc Is Nothing Then Return
            Dim pts = doc.GetPuntiTopo()
            ' Point indices run from 1 to GetCount inclusive. Deleted points are skipped, so they
            ' can never count as common.
            For i = 1 To pts.GetCount()
                Dim p = pts.PointByIndex(i)
                If Not p.IsDeleted() Then mEsistenti(p.Nome) = p.Pos
            Next
        End Sub

        Public Sub RegisterAsImportedPoint(ByVal tipo As PointCoordSourceType, ByVal uid As Long, ByVal nome As String, ByVal coord As co3d)
            ' Every call appends, even for a name already registered. A common point set twice by
            ' the import therefore gives two entries and two grid rows.
            Importati.Add(New PuntoImportato With {.Tipo = tipo, .UID = uid, .Nome = nome, .Nuove = coord})
        End Sub

        ' Keeps only the imported points the job already had; gives how many are left.
        Public Function RemoveNonCommonPoints() As Integer
            ' The match uses the dictionary's case-insensitive comparer. After this line every
            ' remaining name is a key of mEsistenti, which is why the indexer in the loop below
            ' cannot fail.
            Importati.RemoveAll(Function(p) Not mEsistenti.ContainsKey(p.Nome))
            For Each p In Importati
                ' The existing coordinates are the ones recorded when Clear ran, not the job's
                ' current ones.
                p.Esistenti = mEsistenti(p.Nome)
            Next
            Return Importati.Count
        End Function

        Public ReadOnly Property AreThereExistingTopoPoints As Boolean
            Get
                Return mEsistenti.Count > 0
            End Get
        End Property

    End Module

    ' The common points of the import with the job's coordinates, the new ones and their
    ' differences; Annulla (cancel) drops the import.
    Public Class frm_TabellaPuntiComuni
        Inherits Dialogo

        Public Sub New()
            Text = "Punti comuni"
            ' The grid has 11 columns: the name header (message 1062) and ten values. Each
            ' Rows.Add below must pass exactly that many cells, in that order.
            Dim g = Griglia(760, 300, MsgLoaderImp.GetMsg(1062), "E", "N", "Z", "E nuova", "N nuova", "Z nuova", "dE", "dN", "dZ", "Dist. 2D")
            g.ReadOnly = True
            ' Expects RemoveNonCommonPoints to have run, since the loop reads Esistenti of every
            ' entry.
            RigaIntera(New Label With {.Text = If(Importati.Count = 0, "Nessun punto comune con i punti del lavoro.", "Punti già presenti nel lavoro e misurati nel libretto importato:"), .AutoSize = True})
            RigaIntera(g)
            For Each p In Importati
                ' Differences are new minus existing. Existing (100, 200, 50) and new (100.03,
                ' 199.96, 50.01) give dE 0.03, dN -0.04, dZ 0.01, and Dist. 2D = sqrt(0.0009 +
                ' 0.0016) = 0.05.
                Dim d As New co3d(p.Nuove.x - p.Esistenti.x, p.Nuove.y - p.Esistenti.y, p.Nuove.z - p.Esistenti.z)
                g.Rows.Add(p.Nome, F(p.Esistenti.x), F(p.Esistenti.y), F(p.Esistenti.z), F(p.Nuove.x), F(p.Nuove.y), F(p.Nuove.z), F(d.x), F(d.y), F(d.z), F(Math.Sqrt(d.x * d.x + d.y * d.y)))
            Next
        End Sub

        ''' <summary>
        ''' Every numeric cell, differences and distances included, goes through ModUniMeasure with
        ''' the coordinate decimals var_global.dec_coord.
        ''' </summary>
        Private Shared Function F(v As Double) As String
            Return AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(v, var_global.dec_coord, 0)
        End Function
    End Class

    ' The points nearest to a chosen point, with distances and height differences.
    Public Class frm_PuntiVicini
        Inherits Dialogo

        Private cmbPunto As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200}
        Private numQuanti As New NumericUpDown With {.Minimum = 1, .Maximum = 1000, .Value = 5}
        Private grd As DataGridView = Griglia(460, 260, MsgLoaderImp.GetMsg(1062), "Dist. 2D", "Dist. 3D", "dZ")
        ''' <summary>
        ''' Holds the undeleted points in the same order as cmbPunto's items. A combo index is
        ''' therefore also an index into this list, and the two must always be filled together.
        ''' </summary>
        Private mPunti As New List(Of CubePuntoTopo)

        Public Sub New()
            Text = "Punti più vicini"
            grd.ReadOnly = True
            Riga(MsgLoaderImp.GetMsg(1062), cmbPunto)
            Riga("Quanti", numQuanti)
            RigaIntera(grd)
            BtnAnnulla.Visible = False
            ' Needs an active document; there is no Nothing check here.
            Dim pts = var_global.getActiveDocument().GetPuntiTopo()
            For i = 1 To pts.GetCount()
                If Not pts.PointByIndex(i).IsDeleted() Then
                    mPunti.Add(pts.PointByIndex(i))
                    cmbPunto.Items.Add(pts.PointByIndex(i).Nome)
                End If
            Next
            ' The handlers are attached before SelectedIndex is set below, so that first selection
            ' already fills the grid.
            AddHandler cmbPunto.SelectedIndexChanged, Sub() Elenca()
            AddHandler numQuanti.ValueChanged, Sub() Elenca()
            ' With no points nothing is selected and the grid stays empty.
            If cmbPunto.Items.Count > 0 Then cmbPunto.SelectedIndex = 0
        End Sub

        Private Sub Elenca()
            grd.Rows.Clear()
            If cmbPunto.SelectedIndex < 0 Then Return
            Dim c = mPunti(cmbPunto.SelectedIndex).Pos
            ' The index overload of Where drops the chosen point by position, so another point
            ' with the same name still appears. Sorting by squared 2D distance gives the same
            ' order as by distance without the square roots. From (0,0), points at (3,4) and (1,1)
            ' score 25 and 2, so (1,1) is listed first, with 1.414 and then 5. Take returns fewer
            ' rows when fewer points exist.
            For Each p In mPunti.Where(Function(q, k) k <> cmbPunto.SelectedIndex).OrderBy(Function(q) q.Pos.Dist2DSquared(c)).Take(CInt(numQuanti.Value))
                ' dZ is positive when the listed point is higher than the chosen one.
                grd.Rows.Add(p.Nome, F(p.Pos.Dist2D(c)), F(p.Pos.Dist3D(c)), F(p.Pos.z - c.z))
            Next
        End Sub

        Private Shared Function F(v As Double) As String
            Return AppShared.ModUniMeasure.ValueFromMeterToLocalUnit(v, var_global.dec_coord, 0)
        End Function
    End Class

End Namespace

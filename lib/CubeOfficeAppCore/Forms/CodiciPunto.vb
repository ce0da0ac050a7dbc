Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ' The point codes list, the file <res>thcodep<CodificaAttiva>.dat: one "|"-separated line per
    ' code with at least 7 fields, code and description first; the other fields are kept as read.
    Public Class frm_CodiciPto
        Inherits Dialogo

        ''' <summary>
        ''' The grid shows only the code and description, and each row's Tag keeps every field read
        ''' from the file.
        ''' </summary>
        Private grd As DataGridView = Griglia(420, 320, "Codice", "Descrizione")
        Private mFile As String

        Public Sub New()
            Text = "Codici punto"
            ' New rows can be typed in. The empty placeholder row this adds is skipped by
            ' Conferma.
            grd.AllowUserToAddRows = True
            grd.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            RigaIntera(grd)
            ' The file name joins the resource folder, "thcodep", the trimmed CodificaAttiva
            ' setting and ".dat": a setting of " 2 " gives thcodep2.dat.
            mFile = AppSharedCS.AppParameterSet.GetResFolder() & "thcodep" & CStr(AppReferences.AppSettings("CodificaAttiva")).Trim & ".dat"
            If IO.File.Exists(mFile) Then
                For Each linea In IO.File.ReadAllLines(mFile, System.Text.Encoding.Default)
                    Dim c = linea.Split("|"c)
                    ' Lines with fewer than 7 fields get no row, so they are not written back when
                    ' the list is saved.
                    If c.Length > 6 Then
                        Dim k = grd.Rows.Add(c(0), c(1))
                        ' The whole split line is kept, so fields from the third on are saved
                        ' exactly as they were read.
                        grd.Rows(k).Tag = c
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' The whole file is rewritten from the grid, in the grid's row order.
        ''' </summary>
        Protected Overrides Function Conferma() As Boolean
            Dim righe As New List(Of String)
            For Each r As DataGridViewRow In grd.Rows
                Dim codice = CStr(r.Cells(0).Value)
                ' A row whose code is blank is not written, so clearing a code removes that line
                ' from the file.
                If r.IsNewRow OrElse String.IsNullOrWhiteSpace(codice) Then Continue For
                ' A row typed by the user has no Tag and gets New String(6), which is 7 elements.
                ' Its unset fields join as empty, giving "code|desc|||||".
                Dim c() As String = If(TryCast(r.Tag, String()), New String(6) {})
                ' Any "|" is removed so the saved line keeps its field count.
                c(0) = codice.Trim.Replace("|", "")
                c(1) = CStr(If(r.Cells(1).Value, "")).Replace("|", "")
                righe.Add(String.Join("|", c))
            Next
            IO.File.WriteAllLines(mFile, righe, System.Text.Encoding.Default)
            Return True
        End Function
    End Class

    ' Builds the drawing from the point codes: the live points sharing a code are joined, in
    ' their order, by a polyline on the layer named as the code. Opened through
    ' var_global.OpzioniDiElaborazione, which writes the explanation in LblDescrizione.
    Public Class frm_Elaborazioni
        Inherits Dialogo

        ''' <summary>
        ''' This window ID is written into the undo record.
        ''' </summary>
        Private mFinestra As AppWindowIDs.ActiveWindowEnum
        Private LblDescrizione As New Label With {.Name = "LblDescrizione", .AutoSize = True}

        Public Sub New(ByVal finestra As AppWindowIDs.ActiveWindowEnum)
            mFinestra = finestra
            RigaIntera(LblDescrizione)
        End Sub

        ''' <summary>
        ''' Points are grouped by their trimmed code in index order, and that order becomes the
        ''' order of each polyline's vertices.
        ''' </summary>
        Protected Overrides Function Conferma() As Boolean
            Dim doc = var_global.getActiveDocument()
            Dim pts = doc.GetPuntiTopo()
            Dim gruppi As New Dictionary(Of String, List(Of co3d))
            For i = 1 To pts.GetCount()
                Dim p = pts.PointByIndex(i)
                Dim codice = If(p.Code, "").Trim
                ' Deleted points and points with no code are left out.
                If p.IsDeleted() OrElse codice = "" Then Continue For
                If Not gruppi.ContainsKey(codice) Then gruppi(codice) = New List(Of co3d)
                gruppi(codice).Add(p.Pos)
            Next
            ' When no code has at least two points, a warning is shown and False keeps the dialog
            ' open.
            If Not gruppi.Values.Any(Function(l) l.Count > 1) Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1908), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            Dim ents = doc.GetEntDisPianta()
            ' The undo record holds the new-drawing ID, the window and the entity count before any
            ' polyline is added.
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(CShort(UndoIds.UndoCreaNuovoDisegno))
            var_global.MemUndo.Write(CShort(mFinestra))
            var_global.MemUndo.Write(ents.GetCount())
            var_global.MemUndo.Close()
            ' A code with a single point gets no polyline: points coded A, A and B give one
            ' polyline through the two A points.
            For Each g In gruppi.Where(Function(k) k.Value.Count > 1)
                Dim ent As Disegno = ents.AddNewEntityOfType_AutoUID(EntityTypeEnum.PolilineaGrafica)
                ent.Layer = InOutData.LayerByName(g.Key, True, False)
                ent.SetVertexCount(g.Value.Count)
                For v = 1 To g.Value.Count
                    ' Vertices are 1-based, while the list is 0-based.
                    ent.set_VertexCoords(v, g.Value(v - 1))
                Next
            Next
            Return True
        End Function
    End Class

End Namespace

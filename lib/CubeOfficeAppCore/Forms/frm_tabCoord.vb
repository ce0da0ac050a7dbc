Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ' Modal point table (command 1385). In InserisciPunto mode the user types one point a row
    ' (name, X, Y, elevation in the user's unit, description, code); OK adds them to the drawing
    ' on the active layer, with the undo record of added points.
    Public Class frm_tabCoord
        Inherits Form

        Public Enum ShowModeEnum
            InserisciPunto
        End Enum

        ''' <summary>
        ''' Columns as read below: 0 name, 1 X, 2 Y, 3 elevation, 4 description, 5 code.
        ''' </summary>
        Private ReadOnly Griglia As DataGridView = frm_Modeless_TabCoord.TabellaPunti(False)

        Public Sub New(ByVal modo As ShowModeEnum)
            Dim t = Tabella(Me, "Inserisci punti da tabella")
            ' Docking is switched off so that the fixed size holds inside the layout table.
            Griglia.Dock = DockStyle.None
            Griglia.Size = New Size(620, 300)
            Intera(t, Griglia)
            OkAnnulla(Me, t)
        End Sub

        ' A typed coordinate in metres (the text is in the user's unit); False when it is no number.
        Public Shared Function CoordinataInMetri(ByVal testo As Object, ByRef metri As Double) As Boolean
            Dim v As Double
            If Not Double.TryParse(Convert.ToString(testo).Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) Then Return False
            ' Dividing by UniMisDist turns the typed value into metres; for example, with
            ' UniMisDist = 100, a typed 250 becomes 2.5.
            metri = v / AppShared.ModUniMeasure.UniMisDist
            Return True
        End Function

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            ' Rows are checked only when the form closes with OK; Cancel closes it without any
            ' checks.
            If DialogResult <> DialogResult.OK Then Return
            Dim righe As New List(Of DataGridViewRow)
            For Each r As DataGridViewRow In Griglia.Rows
                If r.IsNewRow Then Continue For
                Dim x, y, z As Double
                ' Only the name and X and Y are required; the elevation in column 3 is not
                ' validated.
                If Convert.ToString(r.Cells(0).Value).Trim() = "" OrElse Not CoordinataInMetri(r.Cells(1).Value, x) OrElse Not CoordinataInMetri(r.Cells(2).Value, y) Then
                    MessageBox.Show("Riga " & (r.Index + 1) & ": nome o coordinate non validi.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' The first bad row stops the close so that it can be corrected; nothing has
                    ' been added to the drawing at this point.
                    e.Cancel = True
                    Return
                End If
                righe.Add(r)
            Next
            ' If there are no rows, no undo record is written and the drawing is not touched.
            If righe.Count > 0 Then AggiungiPunti(righe)
        End Sub

        Private Sub AggiungiPunti(ByVal righe As List(Of DataGridViewRow))
            Dim doc = var_global.getActiveDocument()
            Dim pt = doc.GetPuntiTopo()
            Dim n As Integer = pt.GetCount()
            ' The undo record is written before any point is added: code 30, the window, the point
            ' count, then the coordinate and origin data of every existing point (indices 1 to n).
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(CShort(30))
            var_global.MemUndo.Write(CShort(AppWindowIDs.ActiveWindowEnum.wndCAD2D))
            var_global.MemUndo.Write(n)
            For i = 1 To n
                pt.PointByIndex(i).WriteCoordsOriginDataToUndoStream(var_global.MemUndo)
            Next
            var_global.MemUndo.Close()

            For Each r In righe
                Dim x, y, z As Double
                CoordinataInMetri(r.Cells(1).Value, x)
                CoordinataInMetri(r.Cells(2).Value, y)
                CoordinataInMetri(r.Cells(3).Value, z)
                ' The name is trimmed and any '.' or '|' becomes '_', so "P.1" becomes "P_1";
                ' AddNewPointWithUniqueName supplies the uniqueness.
                Dim p = pt.AddNewPointWithUniqueName(Convert.ToString(r.Cells(0).Value).Trim().Replace(".", "_").Replace("|", "_"), False)
                p.Tipo = CubeDoc.PuntoTopoTypeEnum.PtoTypePlano
                p.AddFixedCoords(False, New co3d(x, y, z))
                p.Descrizione = Convert.ToString(r.Cells(4).Value)
                p.Code = Convert.ToString(r.Cells(5).Value)
                p.Layer = doc.GetLayers().GetActiveLayerIndex()
                ' Defaults are applied after the type, coordinates, texts and layer have been set.
                PtiTopo.ValoriDefaultPuntiTopo(p)
            Next
            ' The project and the graphics are refreshed only when the main interface is present.
            If AppReferences.RitoIntf IsNot Nothing Then
                AppReferences.RitoIntf.doaggiornaautogestioneprogetto()
                AppReferences.RitoIntf.DoRigeneraGrafica(False)
            End If
        End Sub

    End Class

End Namespace

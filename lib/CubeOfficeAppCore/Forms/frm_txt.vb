Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ' Text (command "testo"): the text picked at var_global.PubPoint, its height in paper mm, its
    ' font and its angle (grads, the azimuth of the baseline as the caller fills it). OK adds the
    ' text entity to the plan on the active layer, under an undo record of the entity count before it
    ' (code 1, as dyntext writes it).
    Public Class frm_txt
        Inherits Form

        Public txt_angle As New TextBox
        Private ReadOnly TxtTesto As New TextBox With {.Width = 260}
        Private ReadOnly TxtAltezza As New TextBox With {.Text = "2.5"}
        Private ReadOnly ListFont As ComboBox = Lista(True, FontFamily.Families.Select(Function(ff) CObj(ff.Name)).ToArray())
        Private ReadOnly OpOpaco As New CheckBox
        Private ReadOnly Finestra As AppWindowIDs.ActiveWindowEnum

        Public Sub New(ByVal finestra As AppWindowIDs.ActiveWindowEnum)
            Dim t = Tabella(Me, "Testo")
            Me.Finestra = finestra
            StartPosition = FormStartPosition.Manual
            ListFont.Text = "Arial"
            Riga(t, "Testo", TxtTesto)
            Riga(t, "Altezza (mm)", TxtAltezza)
            Riga(t, "Carattere", ListFont)
            Riga(t, "Angolo", txt_angle)
            Opzione(t, OpOpaco, "Sfondo opaco")
            OkAnnulla(Me, t)
        End Sub

        ' Rotation of the text entity (radians, 0 for a baseline pointing east) from the azimuth
        ' of its baseline in grads.
        Public Shared Function Rotazione(ByVal azimutGrd As Double) As Double
            Return AppSharedCS.AngleUtils.GRD2RAD(azimutGrd) - Math.PI / 2
        End Function

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            If DialogResult <> DialogResult.OK OrElse TxtTesto.Text = "" Then Return
            Dim h As Double = Val(TxtAltezza.Text.Replace(",", ".")) / 1000
            Dim ep = var_global.getActiveDocument().GetEntDisPianta()
            var_global.ReindirFileUndo()
            var_global.MemUndo.Write(CShort(UndoIds.UndoCreaNuovoDisegno))
            var_global.MemUndo.Write(CShort(Finestra))
            var_global.MemUndo.Write(ep.GetCount())
            var_global.MemUndo.Close()
            Dim ent = ep.AddNewEntityOfType_AutoUID(EntityTypeEnum.Testo)
            ent.SetVertexCount(2, False)
            ent.Stri = TxtTesto.Text
            ent.StriNomi = ListFont.Text
            ent.SetVertexCoords(1, var_global.PubPoint)
            ent.SetVertexCoords(2, h, Rotazione(Val(txt_angle.Text.Replace(",", "."))), If(OpOpaco.Checked, 1, 0))
            Using f As New Font(ListFont.Text, 100.0F)
                Dim s = TextRenderer.MeasureText(TxtTesto.Text, f)
                ent.SetVertexCoords(0, h * s.Width / s.Height * var_global.CharFact, h * var_global.CharFact, 0)
            End Using
        End Sub

    End Class

End Namespace

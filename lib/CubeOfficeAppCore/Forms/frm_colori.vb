Namespace CubeOfficeAppCore

    ' The colour table as a 16 x 16 grid of cells: a click picks the colour index.
    Public Class frm_colori
        Inherits Form

        Public ColoreScelto As Integer = -1

        Public Sub New()
            Text = "Colori"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(16 * 20, 16 * 20)
            DoubleBuffered = True
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim tab = AppShared.GlobalColorTable.GlobalColorTable.ColorTable
            For i = 0 To Math.Min(255, tab.Length - 1)
                Using b As New SolidBrush(tab(i))
                    e.Graphics.FillRectangle(b, (i Mod 16) * 20, (i \ 16) * 20, 19, 19)
                End Using
            Next
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            Dim i = (e.Y \ 20) * 16 + e.X \ 20
            If i < 0 OrElse i > 255 OrElse i >= AppShared.GlobalColorTable.GlobalColorTable.ColorTable.Length Then Return
            ColoreScelto = i
            DialogResult = DialogResult.OK
        End Sub

        ' The chosen index, or -1 when the grid is closed without a choice.
        Public Shared Function ScegliColore(ByVal owner As IWin32Window) As Integer
            Using f As New frm_colori
                If f.ShowDialog(owner) = DialogResult.OK Then Return f.ColoreScelto
            End Using
            Return -1
        End Function

        ' The label shows the background colour index: its text is drawn in black or white,
        ' whichever stands out on that colour.
        Public Shared Sub checkBackgroundColor(ByVal indice As Short, ByVal lbl As Label)
            Dim c As Color = lbl.BackColor
            lbl.ForeColor = If(c.GetBrightness() > 0.5F, Color.Black, Color.White)
            lbl.Text = indice.ToString().Trim()
        End Sub

    End Class

End Namespace

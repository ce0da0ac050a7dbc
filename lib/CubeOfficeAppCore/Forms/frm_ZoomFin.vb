Namespace CubeOfficeAppCore

    ' Magnifier (command 1091): the 2D view draws the pixels under the mouse into PicZoom;
    ' TrakZoom sets half the side of the square it takes, so a smaller value magnifies more.
    Public Class frm_ZoomFin
        Inherits Form

        Public PicZoom As New PictureBox With {.Size = New Size(200, 200), .Dock = DockStyle.Top, .BackColor = Color.Black}
        Public TrakZoom As New TrackBar With {.Minimum = 5, .Maximum = 100, .Value = 20, .TickFrequency = 5, .Dock = DockStyle.Bottom}

        Public Sub New()
            Text = "Zoom"
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            ShowInTaskbar = False
            StartPosition = FormStartPosition.Manual
            ClientSize = New Size(200, 200 + TrakZoom.PreferredSize.Height)
            Controls.Add(TrakZoom)
            Controls.Add(PicZoom)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            var_global.FinestraZoom = True
        End Sub

        ' Closed by the command the global is cleared by its caller; closed by the user it is
        ' cleared once the close is over, so the view stops drawing into it.
        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            MyBase.OnFormClosed(e)
            var_global.FinestraZoom = False
            Dim h As EventHandler = Nothing
            h = Sub()
                    RemoveHandler Application.Idle, h
                    If var_global.frm_ZoomFin Is Me Then var_global.frm_ZoomFin = Nothing
                End Sub
            AddHandler Application.Idle, h
        End Sub

    End Class

End Namespace

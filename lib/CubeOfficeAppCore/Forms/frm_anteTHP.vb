Namespace CubeOfficeAppCore

    ' Preview of a recent job: its picture (Sfondo) between a title and the file name. A click
    ' closes it asking to open the job (ClickForm); leaving it closes it.
    Public Class frm_anteTHP
        Inherits Form

        ''' <summary>
        ''' The caller sets this before showing the form; OnShown puts it in the picture box, which
        ''' centres it without scaling.
        ''' </summary>
        Public Sfondo As Bitmap
        ''' <summary>
        ''' True only when a click closed the form; closing by deactivation or by leaving it keeps
        ''' it False.
        ''' </summary>
        Public ClickForm As Boolean
        Public LblAnte As New Label With {.Text = "Anteprima", .Dock = DockStyle.Top, .Height = 18, .TextAlign = ContentAlignment.MiddleCenter}
        Public LblNomeFile As New Label With {.Dock = DockStyle.Bottom, .Height = 18, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly Pic As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.CenterImage}

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            ShowInTaskbar = False
            StartPosition = FormStartPosition.Manual
            Controls.Add(Pic)
            Controls.Add(LblAnte)
            Controls.Add(LblNomeFile)
            ' The three controls cover the whole form, so they receive the clicks and
            ' mouse-leaves, not the form itself.
            For Each c As Control In {Pic, LblAnte, LblNomeFile}
                AddHandler c.Click, AddressOf Scelto
                AddHandler c.MouseLeave, AddressOf Uscito
            Next
        End Sub

        Protected Overrides Sub OnShown(e As EventArgs)
            Pic.Image = Sfondo
            MyBase.OnShown(e)
        End Sub

        Protected Overrides Sub OnDeactivate(e As EventArgs)
            MyBase.OnDeactivate(e)
            Close()
        End Sub

        Private Sub Scelto(sender As Object, e As EventArgs)
            ClickForm = True
            Close()
        End Sub

        Private Sub Uscito(sender As Object, e As EventArgs)
            ' MouseLeave also fires when the cursor moves from one child to another, for example
            ' from the picture onto the file name label, so the form closes only once the cursor
            ' is outside its whole client area.
            If Not ClientRectangle.Contains(PointToClient(Cursor.Position)) Then Close()
        End Sub

    End Class

End Namespace

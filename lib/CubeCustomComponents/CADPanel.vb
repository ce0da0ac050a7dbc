Namespace CubeCustomComponents

    ''' <summary>The drawing surface of the views: a double-buffered panel that takes the focus and the keys.</summary>
    Public Class CADPanel
        Inherits Panel

        ''' <summary>
        ''' Selectable lets the panel take the focus; painting only in WM_PAINT with optimized
        ''' double buffering keeps redraws free of flicker, and ResizeRedraw repaints the whole
        ''' surface on every resize.
        ''' </summary>
        Public Sub New()
            SetStyle(ControlStyles.Selectable Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            DoubleBuffered = True
            TabStop = True
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            ' A plain Panel does not take the focus when clicked, so clicking here focuses it so
            ' that the key handling below reaches this panel.
            If Not Focused Then Focus()
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            ' The KeyCode mask drops Shift, Ctrl and Alt, so Shift+Tab or Ctrl+Left also reach the
            ' panel as input keys.
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Tab
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

    End Class

End Namespace

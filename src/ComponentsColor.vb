' Customises a ribbon renderer color table by setting the 2013-style selected-tab text to blue and
' the active-tab background to light gray.
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Public Class ComponentsColor
    Inherits RibbonProfesionalRendererColorTable

    Public Sub New()
        TabTextSelected_2013 = System.Drawing.Color.FromArgb(255, 19, 117, 185)
        TabActiveBackbround_2013 = System.Drawing.Color.FromArgb(255, 210, 210, 210)
    End Sub
End Class

Imports System
Imports System.Drawing
Imports System.Windows.Forms

Public Class ComponentsColor
    Inherits RibbonProfesionalRendererColorTable

    Public Sub New()
        ' The selected tab text is opaque blue (19,117,185), and the active tab background is
        ' opaque light grey (210).
        TabTextSelected_2013 = System.Drawing.Color.FromArgb(CType((CType(255, Integer)), Byte), CType((CType(19, Integer)), Byte), CType((CType(117, Integer)), Byte), CType((CType(185, Integer)), Byte))
        TabActiveBackbround_2013 = System.Drawing.Color.FromArgb(CType((CType(255, Integer)), Byte), CType((CType(210, Integer)), Byte), CType((CType(210, Integer)), Byte), CType((CType(210, Integer)), Byte))
    End Sub
End Class

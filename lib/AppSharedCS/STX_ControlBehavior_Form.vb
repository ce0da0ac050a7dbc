Namespace AppSharedCS

    ''' <summary>Base form of the drawing views.</summary>
    Public Class STX_ControlBehavior_Form
        Inherits Form
    End Class

End Namespace

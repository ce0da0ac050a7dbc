' Shared by the stand-ins in stubs/: the notice that a subsystem is not in this build, the base of
' the plain stand-in forms (notice, then Cancel), and the module globals that rito.aggiornaModuli
' hands to each subsystem.
Namespace CubeStubs

    Public Module StandIn
        Public Sub NonDisponibile(ByVal nome As String)
            MessageBox.Show(nome & ": non disponibile in questa versione del programma.", nome, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Public Function Griglia(ByVal colonne As Integer) As DataGridView
            Dim g As New DataGridView With {.AllowUserToAddRows = False, .Dock = DockStyle.Fill}
            For i As Integer = 1 To colonne
                g.Columns.Add("c" & i, "")
            Next
            Return g
        End Function
    End Module

    Public Class StandInForm
        Inherits Form

        Private ReadOnly mNome As String

        Public Sub New(ByVal nome As String)
            mNome = nome
            Text = nome
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            NonDisponibile(mNome)
            DialogResult = DialogResult.Cancel
            If Not Modal Then BeginInvoke(New MethodInvoker(AddressOf Close))
        End Sub
    End Class

    ' The stand-in subsystems use none of the names, extensions and folders they are given.
    Public Class ExternalValues
        Public Sub setExternalStrValue(ByVal slot As Integer, ByVal value As String)
        End Sub

        Public Sub setExternalIntValue(ByVal slot As Integer, ByVal value As Integer)
        End Sub
    End Class

    Public Class LocalizedFileSetterBase
        Public Shared Sub setExternalGetLocalized(ByVal getLocalized As GetLocalizedFileDelegate)
        End Sub
    End Class

    Public Delegate Function GetLocalizedFileDelegate(ByVal fileName As String) As String

End Namespace

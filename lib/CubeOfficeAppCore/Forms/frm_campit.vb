Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ' Hatch (command 30). OK leaves in var_global what the hatch commands read: PubInteger(0) the
    ' fill (0 solid, -1 radial gradient, -2 linear gradient, 1.. line patterns, odd single lines and
    ' even crossed), PubInteger(1) the pattern angle in degrees, PubInteger(2) the way the boundary
    ' is given (0 by vertices, 1 by closed entities), PubPoint.x the pattern scale.
    Public Class frm_campit
        Inherits Form

        Private ReadOnly ListModello As ComboBox = Lista(False, "Sfumatura lineare", "Sfumatura radiale", "Pieno",
            "Linee 1", "Linee incrociate 1", "Linee 2", "Linee incrociate 2", "Linee 3", "Linee incrociate 3", "Linee 4", "Linee incrociate 4")
        Private ReadOnly TxtScala As New TextBox With {.Text = "1"}
        Private ReadOnly TxtAngolo As New TextBox With {.Text = "45"}
        Private ReadOnly OpVertici As New RadioButton With {.Text = "Per vertici", .Checked = True}
        Private ReadOnly OpEntita As New RadioButton With {.Text = "Entità chiuse"}

        Public Sub New()
            Dim t = Tabella(Me, "Campitura")
            ListModello.SelectedIndex = 3
            Riga(t, "Riempimento", ListModello)
            Riga(t, "Scala", TxtScala)
            Riga(t, "Angolo (gradi)", TxtAngolo)
            Gruppo(t, "Contorno", OpVertici, OpEntita)
            OkAnnulla(Me, t, True)
        End Sub

        ' The list starts at the linear gradient (-2).
        Public Shared Function Modello(ByVal indiceLista As Integer) As Integer
            Return indiceLista - 2
        End Function

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            If DialogResult <> DialogResult.OK Then Return
            var_global.PubInteger(0) = Modello(ListModello.SelectedIndex)
            var_global.PubInteger(1) = CInt(Val(TxtAngolo.Text.Replace(",", ".")))
            var_global.PubInteger(2) = If(OpVertici.Checked, 0, 1)
            var_global.PubPoint = New co3d(Val(TxtScala.Text.Replace(",", ".")), 0, 0)
        End Sub

    End Class

End Namespace

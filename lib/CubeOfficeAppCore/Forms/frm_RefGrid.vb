Namespace CubeOfficeAppCore

    ' Reference grid options: the grid's kind, limits, steps and sizes in var_global. OK stores
    ' them (Annulla False); "Cancella" asks to erase the grid; "Finestra" keeps the form in
    ' keepAliveFrmRefGrid and starts the pick of the limits ("gridlimits"), whose end shows it
    ' again with the picked limits.
    Public Class frm_RefGrid
        Inherits Form

        ''' <summary>
        ''' Set by Finestra_Click to this form while the limits are being picked, so Dispose leaves
        ''' the form alive; OnVisibleChanged clears it when the form shows again, and after that the
        ''' next disposal goes through.
        ''' </summary>
        Public Shared keepAliveFrmRefGrid As frm_RefGrid
        ''' <summary>
        ''' Stays True until OnFormClosing has checked and stored the values, and OnVisibleChanged
        ''' resets it at each showing, so a value read after ShowDialog belongs to that showing
        ''' only.
        ''' </summary>
        Public Annulla As Boolean = True
        ''' <summary>
        ''' Only the "Cancella" button sets this, and that button also closes with Cancel, so a
        ''' caller sees Annulla True together with Cancella True.
        ''' </summary>
        Public Cancella As Boolean

        ''' <summary>
        ''' The item index is the value kept in var_global.Parametratura: index 0 is "Nessuna" and 1
        ''' to 5 are the drawn kinds, so the item order must match it.
        ''' </summary>
        Private ReadOnly ListTipo As ComboBox = Lista(False, "Nessuna", "Croci e coordinate su ogni nodo", "Croci, coordinate sul bordo",
                                                     "Croci e coordinate sul bordo", "Cornice con coordinate", "Cornice con coordinate e croci")
        Private ReadOnly TxtMinX As New TextBox, TxtMaxX As New TextBox, TxtMinY As New TextBox, TxtMaxY As New TextBox
        Private ReadOnly TxtPassoX As New TextBox, TxtPassoY As New TextBox, TxtDmCroce As New TextBox, TxtDmFont As New TextBox

        Public Sub New()
            Dim t = Tabella(Me, "Parametratura")
            Riga(t, "Tipo", ListTipo)
            Riga(t, "X minima", TxtMinX)
            Riga(t, "X massima", TxtMaxX)
            Riga(t, "Y minima", TxtMinY)
            Riga(t, "Y massima", TxtMaxY)
            Riga(t, "Passo X", TxtPassoX)
            Riga(t, "Passo Y", TxtPassoY)
            Riga(t, "Dimensione croci", TxtDmCroce)
            Riga(t, "Altezza testo", TxtDmFont)
            Dim p As New FlowLayoutPanel With {.AutoSize = True}
            Dim bFin As New Button With {.Text = "Finestra", .AutoSize = True}
            Dim bCanc As New Button With {.Text = "Cancella", .AutoSize = True}
            p.Controls.AddRange({bFin, bCanc})
            Intera(t, p)
            OkAnnulla(Me, t)
            AddHandler bFin.Click, AddressOf Finestra_Click
            AddHandler bCanc.Click, Sub()
                                        Cancella = True
                                        DialogResult = DialogResult.Cancel
                                    End Sub
        End Sub

        ' The grid is drawn only from limits in order and positive steps.
        Public Shared Function ParametriValidi(ByVal minX As Double, ByVal maxX As Double, ByVal minY As Double, ByVal maxY As Double,
                                               ByVal passoX As Double, ByVal passoY As Double) As Boolean
            ' Equal limits also fail, and so does a zero step: minX 0, maxX 100, minY 0, maxY 50
            ' with passoX 0 gives False.
            Return minX < maxX AndAlso minY < maxY AndAlso passoX > 0 AndAlso passoY > 0
        End Function

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Visible Then Return
            If keepAliveFrmRefGrid Is Me Then keepAliveFrmRefGrid = Nothing
            Annulla = True
            Cancella = False
            ' The stored kind is clamped to 0..5 before it is selected, so 9 shows as 5 and -1 as
            ' 0; a 0 is then replaced by 1, so the form always opens on a drawn kind.
            ListTipo.SelectedIndex = Math.Min(Math.Max(CInt(var_global.Parametratura), 0), 5)
            If ListTipo.SelectedIndex = 0 Then ListTipo.SelectedIndex = 1
            ' Limits and steps use the coordinate decimals, while cross size and text height
            ' always use 2.
            Dim dec As Integer = var_global.dec_coord
            TxtMinX.Text = var_global.ParamMinX.MyOutFormat(dec)
            TxtMaxX.Text = var_global.ParamMaxX.MyOutFormat(dec)
            TxtMinY.Text = var_global.ParamMinY.MyOutFormat(dec)
            TxtMaxY.Text = var_global.ParamMaxY.MyOutFormat(dec)
            TxtPassoX.Text = var_global.ParamPassoX.MyOutFormat(dec)
            TxtPassoY.Text = var_global.ParamPassoY.MyOutFormat(dec)
            TxtDmCroce.Text = var_global.ParamDmCroce.MyOutFormat(2)
            TxtDmFont.Text = var_global.ParamDmFont.MyOutFormat(2)
        End Sub

        Private Shared Function Num(ByVal t As TextBox) As Double
            ' Commas become dots because Val reads only the dot as the decimal separator: "12,5"
            ' gives 12.5 rather than 12. Empty or unreadable text gives 0, which a step then fails
            ' in ParametriValidi.
            Return Val(t.Text.Replace(",", "."))
        End Function

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            ' Only OK is checked and stored here; Cancel, "Cancella" and "Finestra" all close with
            ' Cancel and leave this method at once.
            If DialogResult <> DialogResult.OK Then Return
            If Not ParametriValidi(Num(TxtMinX), Num(TxtMaxX), Num(TxtMinY), Num(TxtMaxY), Num(TxtPassoX), Num(TxtPassoY)) Then
                MessageBox.Show("Limiti o passi non validi.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Cancelling the close keeps the dialog open with the user's text so it can be
                ' corrected, and Annulla stays True.
                e.Cancel = True
                Return
            End If
            ' Salva runs only after the check, so from here var_global never receives reversed
            ' limits or non-positive steps.
            Salva()
            Annulla = False
        End Sub

        Private Sub Salva()
            var_global.Parametratura = CShort(ListTipo.SelectedIndex)
            var_global.ParamMinX = Num(TxtMinX) : var_global.ParamMaxX = Num(TxtMaxX)
            var_global.ParamMinY = Num(TxtMinY) : var_global.ParamMaxY = Num(TxtMaxY)
            var_global.ParamPassoX = Num(TxtPassoX) : var_global.ParamPassoY = Num(TxtPassoY)
            var_global.ParamDmCroce = Num(TxtDmCroce) : var_global.ParamDmFont = Num(TxtDmFont)
        End Sub

        Private Sub Finestra_Click(sender As Object, e As EventArgs)
            ' Only kind, steps and sizes are stored before the pick; the limits come from the
            ' "gridlimits" command, so the typed limits are neither checked nor kept.
            var_global.Parametratura = CShort(ListTipo.SelectedIndex)
            var_global.ParamPassoX = Num(TxtPassoX) : var_global.ParamPassoY = Num(TxtPassoY)
            var_global.ParamDmCroce = Num(TxtDmCroce) : var_global.ParamDmFont = Num(TxtDmFont)
            ' Set before the form closes, so the caller's disposal after this showing is skipped
            ' by Dispose.
            keepAliveFrmRefGrid = Me
            DialogResult = DialogResult.Cancel
            ' The command is sent after the form is set to close with Cancel, so Annulla is still
            ' True for this showing.
            AppReferences.RitoIntf.doInviaComando("gridlimits", True)
        End Sub

        ' The caller disposes the form after every showing: the one kept for the pick survives it.
        Protected Overrides Sub Dispose(disposing As Boolean)
            ' A finalizer call (disposing False) always goes through to the base.
            If disposing AndAlso keepAliveFrmRefGrid Is Me Then Return
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace

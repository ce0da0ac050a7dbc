Namespace CubeOfficeAppCore

    ' The plain dialog the forms below are built on: label/control rows over an OK/Annulla bar.
    ' var_global.Annulla tells the callers whether it was closed without confirming.
    Public Class Dialogo
        Inherits Form

        ''' <summary>
        ''' Riga and RigaIntera stack their rows in this panel, top to bottom.
        ''' </summary>
        Protected Corpo As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .Padding = New Padding(6)}
        ''' <summary>
        ''' Because the bar lays out right to left, BtnAnnulla, added first, ends up rightmost, with
        ''' OK to its left.
        ''' </summary>
        Protected Barra As New FlowLayoutPanel With {.FlowDirection = FlowDirection.RightToLeft, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .Dock = DockStyle.Fill}
        Protected BtnOK As New Button With {.Text = "OK"}
        ''' <summary>
        ''' The caption comes from message 127, and DialogResult.Cancel closes the form without
        ''' calling Conferma.
        ''' </summary>
        Protected BtnAnnulla As New Button With {.Text = MsgLoaderImp.GetMsg(127), .DialogResult = DialogResult.Cancel}

        Public Sub New()
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            ' GrowAndShrink makes the form fit whatever rows the subclass adds.
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            Dim esterno As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
            esterno.Controls.Add(Corpo)
            esterno.Controls.Add(Barra)
            Controls.Add(esterno)
            Barra.Controls.Add(BtnAnnulla)
            Barra.Controls.Add(BtnOK)
            AcceptButton = BtnOK
            CancelButton = BtnAnnulla
            ' OK has no DialogResult of its own, so the form closes only when Conferma returns
            ' True.
            AddHandler BtnOK.Click, Sub() If Conferma() Then DialogResult = DialogResult.OK
        End Sub

        ' The work done on OK; False keeps the dialog open.
        Protected Overridable Function Conferma() As Boolean
            Return True
        End Function

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            ' This runs on every close, including Esc and the title-bar button, and any result
            ' other than OK counts as cancelled.
            var_global.Annulla = (DialogResult <> DialogResult.OK)
            MyBase.OnFormClosed(e)
        End Sub

        ''' <summary>
        ''' The label is fixed at 180 wide so the controls line up across rows. The control is
        ''' returned so the caller can keep it.
        ''' </summary>
        Protected Function Riga(Of T As Control)(testo As String, c As T) As T
            Dim r As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False, .Margin = Padding.Empty}
            r.Controls.Add(New Label With {.Text = testo, .Width = 180, .Anchor = AnchorStyles.Left})
            r.Controls.Add(c)
            Corpo.Controls.Add(r)
            Return c
        End Function

        Protected Function RigaIntera(Of T As Control)(c As T) As T
            Corpo.Controls.Add(c)
            Return c
        End Function

        Protected Shared Function Griglia(larghezza As Integer, altezza As Integer, ParamArray colonne() As String) As DataGridView
            Dim g As New DataGridView With {.Size = New Size(larghezza, altezza), .AllowUserToAddRows = False, .RowHeadersVisible = False}
            For Each c In colonne
                ' A "[x]" prefix makes a checkbox column headed by the rest of the name:
                ' "[x]Attivo" gives a checkbox column headed "Attivo". Text columns cannot be
                ' sorted.
                If c.StartsWith("[x]") Then
                    g.Columns.Add(New DataGridViewCheckBoxColumn With {.HeaderText = c.Substring(3), .Width = 40})
                Else
                    g.Columns.Add(New DataGridViewTextBoxColumn With {.HeaderText = c, .SortMode = DataGridViewColumnSortMode.NotSortable})
                End If
            Next
            Return g
        End Function

        Protected Shared Function Numero(testo As Object) As Double
            ' Val reads only the leading number once a comma is turned into a dot: "12,5m" gives
            ' 12.5, while "abc" or Nothing gives 0.
            Return Val(CStr(If(testo, "")).Replace(",", "."))
        End Function

        Protected Shared Function NumeroValido(testo As Object) As Boolean
            Dim d As Double
            ' Unlike Numero, the whole trimmed text must parse: "12,5" is valid and "12,5m" is
            ' not.
            Return Double.TryParse(CStr(If(testo, "")).Trim.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d)
        End Function

    End Class

End Namespace

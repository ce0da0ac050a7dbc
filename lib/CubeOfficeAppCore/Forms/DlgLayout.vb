Namespace CubeOfficeAppCore

    ' Code-built layout shared by the dialogs of this folder: a two-column table of labels and
    ' controls, with OK/Cancel below.
    Friend Module DlgLayout

        ''' <summary>
        ''' This sets up the form and returns a two-column table. Callers add controls in pairs,
        ''' which fill the cells left to right and row by row.
        ''' </summary>
        Public Function Tabella(ByVal f As Form, ByVal titolo As String) As TableLayoutPanel
            f.Text = titolo
            f.FormBorderStyle = FormBorderStyle.FixedDialog
            f.MaximizeBox = False
            f.MinimizeBox = False
            f.ShowInTaskbar = False
            f.StartPosition = FormStartPosition.CenterParent
            f.AutoSize = True
            f.AutoSizeMode = AutoSizeMode.GrowAndShrink
            Dim t As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .Padding = New Padding(6)}
            f.Controls.Add(t)
            Return t
        End Function

        Public Function Pagina(ByVal tc As TabControl, ByVal titolo As String) As TableLayoutPanel
            ' Each tab page gets its own two-column table and scrolls when the table outgrows it.
            Dim p As New TabPage(titolo) With {.AutoScroll = True}
            Dim t As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True, .Padding = New Padding(6)}
            p.Controls.Add(t)
            tc.TabPages.Add(p)
            Return t
        End Function

        Public Function Schede(ByVal t As TableLayoutPanel, ByVal larghezza As Integer, ByVal altezza As Integer) As TabControl
            Dim tc As New TabControl With {.Size = New Size(larghezza, altezza)}
            ' The tab control sits on a row of its own.
            Intera(t, tc)
            Return tc
        End Function

        ' A control on a row of its own, in the first column: Mono's table sizes no column from a
        ' control spanning two.
        Public Sub Intera(ByVal t As TableLayoutPanel, ByVal c As Control)
            t.Controls.Add(c)
            ' The empty label fills the second cell, so the next control starts a new row.
            t.Controls.Add(New Label With {.AutoSize = True})
        End Sub

        Public Function Riga(ByVal t As TableLayoutPanel, ByVal testo As String, ByVal c As Control) As Control
            ' The Tag marks a table that holds label/control rows, and OkAnnulla reads it to place
            ' its buttons.
            t.Tag = True
            t.Controls.Add(New Label With {.Text = testo, .AutoSize = True, .Anchor = AnchorStyles.Left})
            ' A control narrower than 160 is widened to 160, except checkboxes and radio buttons.
            If c.Width < 160 AndAlso Not TypeOf c Is CheckBox AndAlso Not TypeOf c Is RadioButton Then c.Width = 160
            t.Controls.Add(c)
            Return c
        End Function

        Public Function Opzione(ByVal t As TableLayoutPanel, ByVal c As ButtonBase, ByVal testo As String) As ButtonBase
            c.Text = testo
            c.AutoSize = True
            ' The checkbox or radio button sizes to its text and takes a row of its own.
            Intera(t, c)
            Return c
        End Function

        ' Radio buttons of one choice share a panel, so each group is checked on its own.
        Public Function Gruppo(ByVal t As TableLayoutPanel, ByVal testo As String, ByVal ParamArray c() As Control) As FlowLayoutPanel
            Dim p As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
            For Each x In c
                x.AutoSize = True
            Next
            p.Controls.AddRange(c)
            t.Controls.Add(New Label With {.Text = testo, .AutoSize = True, .Anchor = AnchorStyles.Left})
            ' The label goes in the first column and the panel holding the group's controls in the
            ' second.
            t.Controls.Add(p)
            Return p
        End Function

        ' The names of the drawing's layers, the active one chosen.
        Public Function ListaLayer() As ComboBox
            ' The list does not accept typed text, and the layers are read from index 1, skipping
            ' deleted ones.
            Dim c = Lista(False)
            Dim layers = var_global.getActiveDocument().GetLayers()
            For i = 1 To layers.GetCount()
                Dim l = layers.LayerByIndex(i)
                If Not l.IsDeleted() Then c.Items.Add(l.Nome)
            Next
            ' Setting Text selects the active layer's entry in the list.
            c.Text = layers.GetActiveLayer().Nome
            Return c
        End Function

        Public Function Lista(ByVal modificabile As Boolean, ByVal ParamArray voci() As Object) As ComboBox
            ' With modificabile the user can type a value that is not in the list; without it only
            ' the listed items can be chosen.
            Dim c As New ComboBox With {.DropDownStyle = If(modificabile, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)}
            c.Items.AddRange(voci)
            Return c
        End Function

        Public Function Numeri(ByVal da As Integer, ByVal a As Integer) As Object()
            ' The bounds are inclusive: Numeri(1, 3) gives {"1", "2", "3"}, and Numeri(5, 4) gives
            ' an empty array.
            Return Enumerable.Range(da, a - da + 1).Select(Function(i) CObj(i.ToString())).ToArray()
        End Function

        ' OK and Cancel set DialogResult; with segnaAnnulla the cancel is also reported in
        ' var_global.Annulla, which the callers of these dialogs read and reset.
        Public Sub OkAnnulla(ByVal f As Form, ByVal t As TableLayoutPanel, Optional ByVal segnaAnnulla As Boolean = False)
            Dim p As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False, .FlowDirection = FlowDirection.RightToLeft, .Anchor = AnchorStyles.Right}
            Dim bAnn As New Button With {.Text = "Annulla", .DialogResult = DialogResult.Cancel}
            ' Both buttons carry their DialogResult, so they close the form with no handler.
            Dim bOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            p.Controls.Add(bAnn)
            p.Controls.Add(bOk)
            ' In a table of label rows, the buttons go in the second column after an empty label.
            ' Otherwise they take a row of their own through Intera.
            If Equals(t.Tag, True) Then
                t.Controls.Add(New Label With {.AutoSize = True})
                t.Controls.Add(p)
            Else
                Intera(t, p)
            End If
            f.AcceptButton = bOk
            f.CancelButton = bAnn
            If segnaAnnulla Then
                ' The handler reads DialogResult after the form has closed, whichever way it was
                ' closed.
                AddHandler f.FormClosed, Sub() var_global.Annulla = (f.DialogResult <> DialogResult.OK)
            End If
        End Sub

    End Module

End Namespace

Imports Xunit

Namespace RibbonUI
    Public Class RibbonTests
        ''' <summary>
        ''' Depth-first search through nested Controls for the first control of type T with that
        ''' text; Nothing when none matches.
        ''' </summary>
        Private Shared Function Trova(Of T As Control)(padre As Control, testo As String) As T
            For Each c As Control In padre.Controls
                If TypeOf c Is T AndAlso c.Text = testo Then Return DirectCast(c, T)
                Dim r = Trova(Of T)(c, testo)
                If r IsNot Nothing Then Return r
            Next
            Return Nothing
        End Function

        <Fact>
        Public Sub PanelButtonRaisesClickAndCheckBoxRaisesCheckChanged()
            Dim rb As New System.Windows.Forms.Ribbon
            Dim tab As New RibbonTab With {.Text = "Home"}
            Dim pannello As New RibbonPanel With {.Text = "File"}
            Dim apri As New RibbonButton With {.Text = "Apri"}
            Dim mostra As New RibbonCheckBox With {.Text = "Mostra"}
            pannello.Items.Add(apri)
            pannello.Items.Add(mostra)
            tab.Panels.Add(pannello)
            rb.Tabs.Add(tab)
            Dim clic = 0, cambi = 0
            AddHandler apri.Click, Sub() clic += 1
            AddHandler mostra.CheckBoxCheckChanged, Sub() cambi += 1
            Using f As New Form
                f.Controls.Add(rb)
                f.Show()
                ' The search runs after Show, when the ribbon items are present as Button and
                ' CheckBox controls; clicking and checking them must raise the items' events once
                ' each, counted by the lambdas.
                Trova(Of Button)(rb, "Apri").PerformClick()
                Trova(Of CheckBox)(rb, "Mostra").Checked = True
            End Using
            Assert.Equal(1, clic)
            Assert.Equal(1, cambi)
            Assert.True(mostra.Checked)
        End Sub
    End Class
End Namespace

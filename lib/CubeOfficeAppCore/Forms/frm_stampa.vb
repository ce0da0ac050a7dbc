Imports System.Drawing.Printing

Namespace CubeOfficeAppCore

    ' Print style (first page: printer and orientation) and print (second page: scale and the
    ' limits of the drawing to print). "Finestra" keeps the form alive in keepAliveFrmStampa and
    ' starts the window pick (command 491), whose end shows the form again with the new limits.
    Public Class frm_stampa
        Inherits Form

        Public Shared keepAliveFrmStampa As frm_stampa
        ' Kept across the openings, so the chosen printer and orientation stay as the style.
        Private Shared ReadOnly Documento As New PrintDocument

        ''' <summary>
        ''' Built in code with no designer file; public so that a caller can reach the tabs and pick
        ''' a page.
        ''' </summary>
        Public TabControl1 As New TabControl With {.Size = New Size(400, 280)}
        ''' <summary>
        ''' Its text is parsed by LeggiScala in Stampa and again in Documento_PrintPage, so the page
        ''' uses whatever the box holds when it is drawn.
        ''' </summary>
        Public ListScale As ComboBox = Lista(True, "1:100", "1:200", "1:500", "1:1000", "1:2000", "1:5000", "1:10000")
        ''' <summary>
        ''' The limits are in the plan view's real coordinates; PreparaImmagine parses them with
        ''' Numero and writes them to the view before it is redrawn.
        ''' </summary>
        Public txt_minX As New TextBox, txt_maxX As New TextBox, txt_minY As New TextBox, txt_maxY As New TextBox
        Private ReadOnly ListStampanti As ComboBox = Lista(False)
        Private ReadOnly ListOrient As ComboBox = Lista(False, "Verticale", "Orizzontale")
        ''' <summary>
        ''' Fixed at construction: only the wndCAD2D window uses the typed limits; any other window
        ''' prints the 3D buffer fitted to the page.
        ''' </summary>
        Private ReadOnly mFinestra As AppWindowIDs.ActiveWindowEnum
        ''' <summary>
        ''' Set by PreparaImmagine and read by Documento_PrintPage. mLarghezzaReale = 0 is the
        ''' signal to fit the image to the margins instead of printing it at scale.
        ''' </summary>
        Private mImmagine As Bitmap, mLarghezzaReale As Double, mAltezzaReale As Double

        Public Sub New(ByVal finestra As AppWindowIDs.ActiveWindowEnum)
            mFinestra = finestra
            Dim t = Tabella(Me, "Stampa")
            Intera(t, TabControl1)

            TabControl1.TabPages.Add(New TabPage("Stile di stampa") With {.Name = "TabPage1"})
            TabControl1.TabPages.Add(New TabPage("Stampa") With {.Name = "TabPage2"})
            Dim p1 As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True, .Padding = New Padding(6)}
            TabControl1.TabPages(0).Controls.Add(p1)
            For Each nome As String In PrinterSettings.InstalledPrinters
                ListStampanti.Items.Add(nome)
            Next
            ' Setting Text to the current printer's name selects it when that name is among the
            ' installed printers.
            ListStampanti.Text = Documento.PrinterSettings.PrinterName
            ' Landscape is read only when the printer settings are valid; otherwise the list
            ' starts on Verticale.
            ListOrient.SelectedIndex = If(Documento.PrinterSettings.IsValid AndAlso Documento.DefaultPageSettings.Landscape, 1, 0)
            Riga(p1, "Stampante", ListStampanti)
            Riga(p1, "Orientamento", ListOrient)

            Dim p2 As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True, .Padding = New Padding(6)}
            TabControl1.TabPages(1).Controls.Add(p2)
            Riga(p2, "Scala", ListScale)
            Riga(p2, "X minima", txt_minX)
            Riga(p2, "X massima", txt_maxX)
            Riga(p2, "Y minima", txt_minY)
            Riga(p2, "Y massima", txt_maxY)
            ' The limits start as the plan view's; a caller may set others.
            If finestra = AppWindowIDs.ActiveWindowEnum.wndCAD2D Then
                Dim r2s = AppReferences.RitoIntf.GetR2S2D()
                ' The limits are shown with var_global.dec_coord decimals, and the same
                ' comma-or-dot parsing reads them back.
                txt_minX.Text = r2s.vwpMinX.MyOutFormat(var_global.dec_coord) : txt_maxX.Text = r2s.vwpMaxX.MyOutFormat(var_global.dec_coord)
                txt_minY.Text = r2s.vwpMinY.MyOutFormat(var_global.dec_coord) : txt_maxY.Text = r2s.vwpMaxY.MyOutFormat(var_global.dec_coord)
            End If

            Dim bottoni As New FlowLayoutPanel With {.AutoSize = True}
            Dim bFin As New Button With {.Text = "Finestra", .AutoSize = True}
            Dim bAnte As New Button With {.Text = "Anteprima", .AutoSize = True}
            Dim bStampa As New Button With {.Text = "Stampa", .AutoSize = True}
            Dim bChiudi As New Button With {.Text = "Chiudi", .AutoSize = True, .DialogResult = DialogResult.Cancel}
            bottoni.Controls.AddRange({bFin, bAnte, bStampa, bChiudi})
            Intera(t, bottoni)
            CancelButton = bChiudi
            ' The window pick acts on the plan view, so Finestra only works for wndCAD2D.
            bFin.Enabled = (finestra = AppWindowIDs.ActiveWindowEnum.wndCAD2D)

            AddHandler bFin.Click, AddressOf Finestra_Click
            AddHandler bAnte.Click, Sub() Stampa(True)
            AddHandler bStampa.Click, Sub() Stampa(False)
            ' Documento is shared by every instance, so each form adds its own handler here and
            ' removes it in Dispose; the handler reads this form's image and scale.
            AddHandler Documento.PrintPage, AddressOf Documento_PrintPage
        End Sub

        ' The denominator of a "1:N" scale (or of a plain N); 0 when the text is no scale.
        Public Shared Function LeggiScala(ByVal testo As String) As Double
            ' Nothing is treated as an empty string, which later gives 0.
            Dim s As String = If(testo, "").Trim()
            ' Only the text after the first colon is kept: "1:500" becomes "500", while a plain
            ' "500" is left as it is.
            If s.Contains(":") Then s = s.Substring(s.IndexOf(":"c) + 1)
            Dim v As Double
            ' A comma counts as the decimal point and the invariant culture is used, so "1:2,5"
            ' gives 2.5; text that does not parse, "1:0" and negative values all give 0, which
            ' Stampa rejects.
            If Not Double.TryParse(s.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) OrElse v <= 0 Then Return 0
            Return v
        End Function

        ' Size on paper, in hundredths of an inch, of a drawing extent in metres printed at 1:scala.
        Public Shared Function DimensioneCarta(ByVal larghezzaReale As Double, ByVal altezzaReale As Double, ByVal scala As Double) As SizeF
            ' Metres become paper mm at 1:scala (×1000/scala), then inches (/25.4), then
            ' hundredths (×100). At 1:1000 a 100 m width gives k ≈ 3.937 and 393.7 hundredths,
            ' which is 100 mm.
            Dim k As Double = 1000.0 / scala / 25.4 * 100.0
            Return New SizeF(CSng(larghezzaReale * k), CSng(altezzaReale * k))
        End Function

        Private Shared Function Numero(ByVal t As TextBox, ByRef v As Double) As Boolean
            ' TryParse sets v to 0 when it fails; the caller uses only the Boolean to reject the
            ' input.
            Return Double.TryParse(t.Text.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v)
        End Function

        Private Sub Finestra_Click(sender As Object, e As EventArgs)
            ' keepAliveFrmStampa must be set before the dialog closes, so that a caller's Dispose
            ' after ShowDialog returns early and this instance survives for the pick.
            keepAliveFrmStampa = Me
            DialogResult = DialogResult.Cancel
            ' Command 491 starts the window pick; when it ends, the form is shown again with the
            ' new limits.
            AppReferences.RitoIntf.doInviaComando(ClsCmd.GetCmdName(491), True)
        End Sub

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            ' Shown again after the window pick: the form is no longer waiting for it.
            If Visible AndAlso keepAliveFrmStampa Is Me Then keepAliveFrmStampa = Nothing
        End Sub

        ' A caller may dispose the form after every showing: the one kept for the pick survives it.
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso keepAliveFrmStampa Is Me Then Return
            ' The handler is removed only on a real disposal, so a disposed form stops drawing on
            ' the shared document.
            RemoveHandler Documento.PrintPage, AddressOf Documento_PrintPage
            MyBase.Dispose(disposing)
        End Sub

        Private Sub Stampa(ByVal anteprima As Boolean)
            Dim scala As Double = LeggiScala(ListScale.Text)
            ' The scale is checked before PreparaImmagine, so a bad scale leaves the view's limits
            ' untouched.
            If scala = 0 Then
                MessageBox.Show("Scala non valida.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            ' On a failure PreparaImmagine has already shown its own message (for bad limits) or
            ' has found no buffer, so nothing more is reported here.
            If Not PreparaImmagine() Then Return
            Try
                ' An empty printer box keeps the printer the shared document already holds.
                If ListStampanti.Text <> "" Then Documento.PrinterSettings.PrinterName = ListStampanti.Text
                Documento.DefaultPageSettings.Landscape = (ListOrient.SelectedIndex = 1)
                Documento.DocumentName = Application.ProductName
                If anteprima Then
                    ' The preview renders through the same PrintPage handler as a real print.
                    Using d As New PrintPreviewDialog With {.Document = Documento}
                        d.ShowDialog(Me)
                    End Using
                Else
                    Documento.Print()
                End If
            Catch ex As Exception
                ' Failures from the printer settings or from printing itself, such as an unknown
                ' printer name, are shown instead of being propagated.
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        ' The view is set to the typed limits and redrawn; its buffer is what gets printed, with
        ' the real extent the buffer then covers.
        Private Function PreparaImmagine() As Boolean
            Dim rifs = AppReferences.RitoIntf
            If mFinestra = AppWindowIDs.ActiveWindowEnum.wndCAD2D Then
                Dim minX, maxX, minY, maxY As Double
                ' And, not AndAlso, is used, so all four boxes are parsed. Any unparsable value,
                ' or a range of zero or reversed width or height, is rejected with message 490.
                If Not (Numero(txt_minX, minX) And Numero(txt_maxX, maxX) And Numero(txt_minY, minY) And Numero(txt_maxY, maxY)) OrElse maxX <= minX OrElse maxY <= minY Then
                    MessageBox.Show(MsgLoaderImp.GetMsg(490), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
                Dim r2s = rifs.GetR2S2D()
                r2s.vwpMinX = minX : r2s.vwpMaxX = maxX : r2s.vwpMinY = minY : r2s.vwpMaxY = maxY
                ' The pixel scale is recomputed for the new limits before the redraw; without this
                ' the buffer would still be drawn at the old scale.
                rifs.FattoreScalaPixel2D(True)
                rifs.DoRigeneraGrafica(False)
                mImmagine = rifs.GetGBuffers2D().BufferBitmapPianta
                If mImmagine Is Nothing Then Return False
                ' The real extent is measured from the buffer's pixel edges after the redraw; Abs
                ' is applied because the screen Y axis grows downward.
                mLarghezzaReale = Math.Abs(r2s.ScreenToRealX(mImmagine.Width) - r2s.ScreenToRealX(0))
                mAltezzaReale = Math.Abs(r2s.ScreenToRealY(0) - r2s.ScreenToRealY(mImmagine.Height))
            Else
                mImmagine = rifs.GetGBuffers3D().BufferBitmap3D
                ' A zero width sends Documento_PrintPage to its fit-to-margins branch.
                mLarghezzaReale = 0
            End If
            Return mImmagine IsNot Nothing
        End Function

        Private Sub Documento_PrintPage(sender As Object, e As PrintPageEventArgs)
            ' MarginBounds is in hundredths of an inch, the same unit that DimensioneCarta
            ' returns.
            Dim area As Rectangle = e.MarginBounds
            Dim dim_ As SizeF
            If mLarghezzaReale > 0 Then
                ' At true scale the image can run past the margins, and it is neither clipped nor
                ' split across pages, since only one page is produced.
                dim_ = DimensioneCarta(mLarghezzaReale, mAltezzaReale, LeggiScala(ListScale.Text))
            Else
                ' The smaller ratio keeps the aspect ratio: margins of 750×1000 and an image of
                ' 1500×1000 give k = min(0.5, 1) = 0.5, so the image is drawn at 750×500.
                Dim k As Single = Math.Min(area.Width / CSng(mImmagine.Width), area.Height / CSng(mImmagine.Height))
                dim_ = New SizeF(mImmagine.Width * k, mImmagine.Height * k)
            End If
            e.Graphics.DrawImage(mImmagine, area.Left, area.Top, dim_.Width, dim_.Height)
            e.HasMorePages = False
        End Sub

    End Class

End Namespace

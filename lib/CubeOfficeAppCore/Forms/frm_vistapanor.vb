Namespace CubeOfficeAppCore

    ' Overview window (command 1421). The views keep MinRiq/MaxRiq on the extent they show and
    ' call DisegnaVistaPanoramica. The overview draws the picture of the view at its place inside
    ' the drawing's extents, with the shown extent as a red frame. A click moves the view there
    ' (dxVP, dyVP, rito.ExternalCommand 28/30), a dragged frame zooms to it (Min/MaxZoom,
    ' ExternalCommand 29/31).
    Public Class frm_vistapanor
        Inherits Form

        ''' <summary>
        ''' The extent the view is currently showing; the views update it before they call
        ''' DisegnaVistaPanoramica.
        ''' </summary>
        Public MinRiqX, MinRiqY, MaxRiqX, MaxRiqY As Double
        Public DistPtoVis, AngOriz, AngVert As Double
        Public OrigineVista3DX, OrigineVista3DY, OrigineVista3DZ, Elevazione As Double
        ''' <summary>
        ''' The offset from the clicked point to the shown centre, set just before command 28 or 30.
        ''' </summary>
        Public dxVP, dyVP As Double
        ''' <summary>
        ''' The dragged frame in real coordinates, set just before command 29 or 31.
        ''' </summary>
        Public MinXZoom, MaxXZoom, MinYZoom, MaxYZoom As Double

        Private ReadOnly mFinestra As AppWindowIDs.ActiveWindowEnum
        Private ReadOnly Pic As New PictureBox With {.Dock = DockStyle.Fill, .BackColor = Color.White}
        ''' <summary>
        ''' mSfondo is a copy of the view's buffer, mSfondoRect the real extent it covered when
        ''' copied, and mMondo the whole extent that the picture box fits.
        ''' </summary>
        Private mSfondo As Bitmap
        Private mSfondoRect As RectangleF
        Private mMondo As RectangleF
        ''' <summary>
        ''' mInizio is set on mouse-down and cleared on mouse-up; while it is Nothing no frame is
        ''' being dragged.
        ''' </summary>
        Private mInizio As Point?, mFine As Point

        Public Sub New(ByVal finestra As AppWindowIDs.ActiveWindowEnum)
            mFinestra = finestra
            Text = "Vista panoramica"
            FormBorderStyle = FormBorderStyle.SizableToolWindow
            ShowInTaskbar = False
            StartPosition = FormStartPosition.Manual
            Controls.Add(Pic)
            AddHandler Pic.Paint, AddressOf Pic_Paint
            AddHandler Pic.MouseDown, Sub(s, e) mInizio = e.Location
            AddHandler Pic.MouseMove, Sub(s, e)
                                          ' The blue frame is redrawn only while a button is down
                                          ' over the picture.
                                          If mInizio.HasValue Then mFine = e.Location : Pic.Invalidate()
                                      End Sub
            AddHandler Pic.MouseUp, AddressOf Pic_MouseUp
            AddHandler Pic.Resize, Sub() Pic.Invalidate()
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            ' The global flag stays true for as long as the window is open.
            var_global.VistaPanoramica = True
        End Sub

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            MyBase.OnFormClosed(e)
            var_global.VistaPanoramica = False
            Dim s = AppReferences.AppSettings
            If s IsNot Nothing Then
                ' The size and position are stored so that the next opening can reuse them.
                s("VPanorSize") = Size
                s("VPanorLocation") = Location
                s.Save()
            End If
        End Sub

        ' Completo: the picture of the view is taken again and the extents recomputed.
        Public Sub DisegnaVistaPanoramica(ByVal Completo As Boolean)
            ' The corners are normalised, so reversed min and max values still give a proper
            ' rectangle.
            Dim riq = RettangoloReale(MinRiqX, MinRiqY, MaxRiqX, MaxRiqY)
            If Completo OrElse mSfondo Is Nothing Then
                Dim bmp As Bitmap = Nothing
                Dim rifs = AppReferences.RitoIntf
                If rifs IsNot Nothing Then
                    If mFinestra = AppWindowIDs.ActiveWindowEnum.wndCAD3D Then
                        bmp = rifs.GetGBuffers3D().BufferBitmap3D
                    Else
                        bmp = rifs.GetGBuffers2D().BufferBitmapPianta
                    End If
                End If
                If mSfondo IsNot Nothing Then mSfondo.Dispose()
                ' A copy is kept, since the view redraws its buffer later; the previous copy was
                ' disposed just before.
                mSfondo = If(bmp Is Nothing, Nothing, CType(bmp.Clone(), Bitmap))
                mSfondoRect = riq
                mMondo = RectangleF.Union(riq, LimitiDisegno(riq))
            Else
                ' Without Completo the background stays where it was captured, and the fitted
                ' extent only grows to include the new view.
                mMondo = RectangleF.Union(mMondo, riq)
            End If
            Pic.Invalidate()
        End Sub

        Private Shared Function RettangoloReale(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As RectangleF
            Return RectangleF.FromLTRB(CSng(Math.Min(x1, x2)), CSng(Math.Min(y1, y2)), CSng(Math.Max(x1, x2)), CSng(Math.Max(y1, y2)))
        End Function

        ' In 2D the extents of the drawing's entities and points; in 3D (projected coordinates)
        ' three times the shown extent.
        Private Function LimitiDisegno(ByVal riq As RectangleF) As RectangleF
            If mFinestra = AppWindowIDs.ActiveWindowEnum.wndCAD3D Then
                Dim r = riq
                ' Inflating each side by the full width and height triples the size: 100×50
                ' becomes 300×150 around the same centre.
                r.Inflate(riq.Width, riq.Height)
                Return r
            End If
            Dim doc = var_global.getActiveDocument()
            Dim risultato = riq
            For Each lim In {doc.GetEntDisPianta().Get3DLimits(), doc.GetPuntiTopo().Get3DLimits()}
                ' Limits that are not valid, such as those of an empty set, are skipped.
                If lim.min.IsValid() AndAlso lim.max.IsValid() Then
                    risultato = RectangleF.Union(risultato, RettangoloReale(lim.min.x, lim.min.y, lim.max.x, lim.max.y))
                End If
            Next
            Return risultato
        End Function

        ' Scale and offset from real to picture coordinates, the whole extent fitted with a margin.
        Private Function Fattore(ByRef ox As Double, ByRef oy As Double) As Double
            ' A tiny floor avoids division by zero when the extent is a point or a line.
            Dim w As Double = Math.Max(mMondo.Width, 0.000001), h As Double = Math.Max(mMondo.Height, 0.000001)
            ' Five pixels of margin on each side: a 210×110 box and a 100×50 extent give k =
            ' min(2, 2) = 2.
            Dim k As Double = Math.Min((Pic.ClientSize.Width - 10) / w, (Pic.ClientSize.Height - 10) / h)
            ox = (Pic.ClientSize.Width - w * k) / 2 - mMondo.Left * k
            ' Screen Y grows downward, so the vertical offset is measured from the extent's top
            ' edge in real terms, which is Bottom (max Y) in this RectangleF.
            oy = (Pic.ClientSize.Height - h * k) / 2 + mMondo.Bottom * k
            Return k
        End Function

        Private Function ASchermo(ByVal r As RectangleF) As RectangleF
            Dim ox, oy As Double
            Dim k = Fattore(ox, oy)
            ' The top of the screen rectangle comes from the real max Y.
            Return New RectangleF(CSng(ox + r.Left * k), CSng(oy - r.Bottom * k), CSng(r.Width * k), CSng(r.Height * k))
        End Function

        Private Function AReale(ByVal p As Point) As PointF
            Dim ox, oy As Double
            Dim k = Fattore(ox, oy)
            ' The exact inverse of the mapping that ASchermo uses.
            Return New PointF(CSng((p.X - ox) / k), CSng((oy - p.Y) / k))
        End Function

        Private Sub Pic_Paint(sender As Object, e As PaintEventArgs)
            ' Nothing is drawn until the first call to DisegnaVistaPanoramica has set an extent.
            If mMondo.IsEmpty Then Return
            If mSfondo IsNot Nothing Then e.Graphics.DrawImage(mSfondo, ASchermo(mSfondoRect))
            e.Graphics.DrawRectangle(Pens.Gray, Rectangle.Round(ASchermo(mMondo)))
            e.Graphics.DrawRectangle(Pens.Red, Rectangle.Round(ASchermo(RettangoloReale(MinRiqX, MinRiqY, MaxRiqX, MaxRiqY))))
            If mInizio.HasValue Then
                e.Graphics.DrawRectangle(Pens.Blue, Math.Min(mInizio.Value.X, mFine.X), Math.Min(mInizio.Value.Y, mFine.Y), Math.Abs(mFine.X - mInizio.Value.X), Math.Abs(mFine.Y - mInizio.Value.Y))
            End If
        End Sub

        Private Sub Pic_MouseUp(sender As Object, e As MouseEventArgs)
            If Not mInizio.HasValue OrElse mMondo.IsEmpty Then Return
            Dim a = AReale(mInizio.Value), b = AReale(e.Location)
            ' It counts as a drag only if the pointer moved more than 3 pixels on both axes;
            ' anything less is a click.
            Dim trascinato = Math.Abs(e.X - mInizio.Value.X) > 3 AndAlso Math.Abs(e.Y - mInizio.Value.Y) > 3
            mInizio = Nothing
            Dim in3D = (mFinestra = AppWindowIDs.ActiveWindowEnum.wndCAD3D)
            If trascinato Then
                MinXZoom = Math.Min(a.X, b.X) : MaxXZoom = Math.Max(a.X, b.X)
                MinYZoom = Math.Min(a.Y, b.Y) : MaxYZoom = Math.Max(a.Y, b.Y)
                Comando(If(in3D, 31, 29))
            Else
                ' With the view showing X 0 to 100 (centre 50), a click at X 80 gives dxVP = -30.
                dxVP = (MinRiqX + MaxRiqX) / 2 - b.X
                dyVP = (MinRiqY + MaxRiqY) / 2 - b.Y
                Comando(If(in3D, 30, 28))
            End If
        End Sub

        ' rito's ExternalCommand is reached through the owner the window was shown with.
        Private Sub Comando(ByVal codice As Short)
            ' The call is late-bound on the Owner object; if there is no owner, no command is
            ' sent.
            Dim rito As Object = Owner
            If rito IsNot Nothing Then rito.ExternalCommand(codice)
            Pic.Invalidate()
        End Sub

    End Class

End Namespace

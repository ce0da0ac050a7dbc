' Stand-in for the third-party ribbon control library that no registry serves: the ribbon items
' (buttons, check box, separator, panel, tab, orb menu items), written from the program's callers
' and shown with ordinary Windows Forms controls and menus.
Imports System.Collections.ObjectModel

Namespace System.Windows.Forms

    Public Enum RibbonButtonStyle
        Normal
        DropDown
        SplitDropDown
    End Enum

    Public Enum RibbonArrowDirection
        Down
        Left
    End Enum

    Public Enum RibbonElementSizeMode
        DropDown
        Compact
        CompactText
        Medium
        Large
    End Enum

    Public Class RibbonElementPopupEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' A plain collection, so adding or removing items tells no ribbon, unlike the library's
    ''' collections, which take the item in and lay the ribbon out again. Here such a change shows
    ''' only at the next rebuild, which comes from the handle's creation, a size change that alters
    ''' the panel height, or a new Text or Visible.
    ''' </summary>
    Public Class RibbonCollection(Of T As RibbonItem)
        Inherits Collection(Of T)
    End Class

    ''' <summary>
    ''' The state of one element. Its on-screen views (a control in the ribbon, an entry in a menu)
    ''' are made by the container that shows it and follow every change of that state.
    ''' </summary>
    Public Class RibbonItem

        Public Enum RibbonItemTextAlignment
            Left
            Center
        End Enum

        Private _text, _toolTip, _toolTipTitle As String
        Private _enabled As Boolean = True, _visible As Boolean = True
        Private _image, _smallImage, _largeImage As Image
        Private Shared ReadOnly scalate As New Dictionary(Of Tuple(Of Image, Integer), Image)
        Protected _modo As RibbonElementSizeMode = RibbonElementSizeMode.Large
        Friend rb As Ribbon
        Friend Controllo As Control
        Friend Voce As ToolStripItem

        Public Property Name As String
        Public Property Tag As Object
        Public Property AltKey As String
        Public Property Value As String
        Public Property MaxSizeMode As RibbonElementSizeMode = RibbonElementSizeMode.Large
        ''' <summary>
        ''' Never read. Panels here lay each item out at its MaxSizeMode, whereas the library
        ''' shrinks items towards this mode as the ribbon narrows.
        ''' </summary>
        Public Property MinSizeMode As RibbonElementSizeMode = RibbonElementSizeMode.Compact
        Public Property TextAlignment As RibbonItemTextAlignment

        Public Event Click As EventHandler
        Public Event ToolTipPopUp As EventHandler(Of RibbonElementPopupEventArgs)

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                Aggiorna()
                If rb IsNot Nothing Then rb.Invalida()
            End Set
        End Property

        Public Property ToolTip As String
            Get
                Return _toolTip
            End Get
            Set(value As String)
                _toolTip = value
                Aggiorna()
            End Set
        End Property

        Public Property ToolTipTitle As String
            Get
                Return _toolTipTitle
            End Get
            Set(value As String)
                _toolTipTitle = value
                Aggiorna()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                Aggiorna()
            End Set
        End Property

        ''' <summary>A hidden element leaves no gap: the ribbon lays its controls out again, as for a new text.</summary>
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If value = _visible Then Return
                _visible = value
                Aggiorna()
                If rb IsNot Nothing Then rb.Invalida()
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                Aggiorna()
            End Set
        End Property

        Public Property SmallImage As Image
            Get
                Return _smallImage
            End Get
            Set(value As Image)
                _smallImage = value
                Aggiorna()
            End Set
        End Property

        Public Property LargeImage As Image
            Get
                Return _largeImage
            End Get
            Set(value As Image)
                _largeImage = value
                Aggiorna()
            End Set
        End Property

        ''' <summary>
        ''' A button in the ribbon: Large shows the large image above the text, Compact the small
        ''' image alone, the other modes the small image beside the text.
        ''' </summary>
        Friend Overridable Function CreaControllo(r As Ribbon, h As Integer, modo As RibbonElementSizeMode) As Control
            rb = r
            _modo = modo
            Dim grande = modo = RibbonElementSizeMode.Large
            Dim b As New Button With {.FlatStyle = FlatStyle.Flat, .UseMnemonic = False,
                .TextImageRelation = If(grande, TextImageRelation.ImageAboveText, TextImageRelation.ImageBeforeText),
                .TextAlign = If(grande OrElse TextAlignment = RibbonItemTextAlignment.Center, ContentAlignment.MiddleCenter, ContentAlignment.MiddleLeft)}
            b.FlatAppearance.BorderSize = 0
            Controllo = b
            Aggiorna()
            Dim tw = If(b.Text = "", 0, TextRenderer.MeasureText(b.Text, r.Font).Width)
            Dim iw = If(b.Image Is Nothing, 0, b.Image.Width)
            b.Size = New Size(Math.Max(If(grande, Math.Max(tw, iw), tw + iw) + 10, If(grande, 40, h)), h)
            AddHandler b.Click, Sub() Premi(False)
            AddHandler b.MouseEnter, AddressOf Sopra
            Return b
        End Function

        ''' <summary>An entry of a drop-down or orb menu.</summary>
        Friend Overridable Function CreaVoce() As ToolStripItem
            Dim v As New ToolStripMenuItem
            Voce = v
            Aggiorna()
            AddHandler v.Click, Sub() Premi(True)
            AddHandler v.MouseEnter, AddressOf Sopra
            Return v
        End Function

        Friend Shared Sub Riempi(voci As ToolStripItemCollection, sorgente As IEnumerable(Of RibbonItem))
            voci.Clear()
            For Each it In sorgente
                voci.Add(it.CreaVoce())
            Next
        End Sub

        Friend Overridable Sub Premi(daMenu As Boolean)
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The handlers of ToolTipPopUp run first, so the tip shows what they set.</summary>
        Protected Sub Sopra(sender As Object, e As EventArgs)
            RaiseEvent ToolTipPopUp(Me, New RibbonElementPopupEventArgs())
            If rb IsNot Nothing AndAlso TypeOf sender Is Control Then rb.Suggerimento.ToolTipTitle = If(_toolTipTitle, "")
        End Sub

        Protected Overridable Function Freccia() As String
            Return ""
        End Function

        Friend Overridable Sub Aggiorna()
            Dim c = Controllo
            If c IsNot Nothing AndAlso Not c.IsDisposed Then
                c.Text = If(_modo = RibbonElementSizeMode.Compact, "", _text) & Freccia()
                c.Enabled = _enabled
                c.Visible = _visible
                If TypeOf c Is ButtonBase Then
                    DirectCast(c, ButtonBase).Image = If(_modo = RibbonElementSizeMode.Large,
                        Scala(If(_largeImage, If(_image, _smallImage)), 32), Scala(If(_smallImage, If(_image, _largeImage)), 16))
                End If
                If rb IsNot Nothing Then
                    rb.Suggerimento.SetToolTip(c, If(String.IsNullOrEmpty(_toolTip), If(String.IsNullOrEmpty(_toolTipTitle), _text, _toolTipTitle), _toolTip))
                End If
            End If
            If Voce IsNot Nothing Then
                Voce.Text = _text
                Voce.Enabled = _enabled
                Voce.Visible = _visible
                Voce.ToolTipText = String.Join(vbCrLf, {_toolTipTitle, _toolTip}.Where(Function(s) Not String.IsNullOrEmpty(s)))
                If TypeOf Voce Is ToolStripMenuItem Then Voce.Image = If(_smallImage, If(_image, _largeImage))
            End If
        End Sub

        Private Shared Function Scala(img As Image, lato As Integer) As Image
            If img Is Nothing OrElse img.Height = lato Then Return img
            Dim k = Tuple.Create(img, lato)
            Dim r As Image = Nothing
            If Not scalate.TryGetValue(k, r) Then
                r = New Bitmap(img, Math.Max(1, img.Width * lato \ img.Height), lato)
                scalate(k) = r
            End If
            Return r
        End Function
    End Class

    ''' <summary>
    ''' Normal: a click raises Click. DropDown: a click opens DropDownItems. SplitDropDown: the arrow
    ''' at the right edge opens them, the rest of the button raises Click.
    ''' </summary>
    Public Class RibbonButton
        Inherits RibbonItem

        Private _menu As ContextMenuStrip

        Public ReadOnly Property DropDownItems As New RibbonCollection(Of RibbonItem)
        Public Property Style As RibbonButtonStyle
        Public Property DropDownArrowDirection As RibbonArrowDirection
        Public Property DrawDropDownIconsBar As Boolean = True

        Protected Overrides Function Freccia() As String
            If Style = RibbonButtonStyle.Normal Then Return ""
            Return If(DropDownArrowDirection = RibbonArrowDirection.Left, " ◄", " ▼")
        End Function

        Friend Overrides Function CreaVoce() As ToolStripItem
            Dim v = DirectCast(MyBase.CreaVoce(), ToolStripMenuItem)
            If DropDownItems.Count > 0 Then
                Riempi(v.DropDownItems, DropDownItems)
                DirectCast(v.DropDown, ToolStripDropDownMenu).ShowImageMargin = DrawDropDownIconsBar
            End If
            Return v
        End Function

        Friend Overrides Sub Premi(daMenu As Boolean)
            If Style <> RibbonButtonStyle.Normal AndAlso DropDownItems.Count > 0 Then
                ' In a menu the sub-menu opens on hover; a plain drop-down has no click of its own.
                If Style = RibbonButtonStyle.DropDown Then
                    If Not daMenu Then ApriMenu()
                    Return
                End If
                If Not daMenu AndAlso Controllo.PointToClient(Control.MousePosition).X >= Controllo.Width - 16 Then
                    ApriMenu()
                    Return
                End If
            End If
            MyBase.Premi(daMenu)
        End Sub

        Private Sub ApriMenu()
            If _menu Is Nothing Then _menu = New ContextMenuStrip With {.ShowItemToolTips = True}
            Riempi(_menu.Items, DropDownItems)
            _menu.ShowImageMargin = DrawDropDownIconsBar
            If rb IsNot Nothing Then _menu.Padding = rb.DropDownMargin
            _menu.Show(Controllo, New Point(0, Controllo.Height))
        End Sub

        Public Sub CloseDropDown()
            If _menu IsNot Nothing Then _menu.Close()
            Dim v = TryCast(Voce, ToolStripMenuItem)
            If v IsNot Nothing Then v.HideDropDown()
        End Sub
    End Class

    Public Class RibbonOrbMenuItem
        Inherits RibbonButton
    End Class

    Public Class RibbonOrbOptionButton
        Inherits RibbonButton
    End Class

    ''' <summary>A click on the box toggles Checked, which raises CheckBoxCheckChanged.</summary>
    Public Class RibbonCheckBox
        Inherits RibbonItem

        Private _checked As Boolean

        Public Event CheckBoxCheckChanged As EventHandler

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If value = _checked Then Return
                _checked = value
                Aggiorna()
                RaiseEvent CheckBoxCheckChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Friend Overrides Function CreaControllo(r As Ribbon, h As Integer, modo As RibbonElementSizeMode) As Control
            rb = r
            _modo = RibbonElementSizeMode.Medium
            Dim c As New CheckBox With {.UseMnemonic = False}
            Controllo = c
            Aggiorna()
            c.Size = New Size(TextRenderer.MeasureText(c.Text, r.Font).Width + 24, h)
            AddHandler c.CheckedChanged, Sub() Checked = c.Checked
            AddHandler c.MouseEnter, AddressOf Sopra
            Return c
        End Function

        Friend Overrides Sub Aggiorna()
            MyBase.Aggiorna()
            Dim c = TryCast(Controllo, CheckBox)
            If c IsNot Nothing Then c.Checked = _checked
        End Sub
    End Class

    ''' <summary>A line between entries; with a text, a header over the entries that follow.</summary>
    Public Class RibbonSeparator
        Inherits RibbonItem

        Friend Overrides Function CreaControllo(r As Ribbon, h As Integer, modo As RibbonElementSizeMode) As Control
            rb = r
            Controllo = New Label With {.BorderStyle = BorderStyle.Fixed3D, .Size = New Size(2, h)}
            Return Controllo
        End Function

        Friend Overrides Function CreaVoce() As ToolStripItem
            If String.IsNullOrEmpty(Text) Then
                Voce = New ToolStripSeparator
            Else
                Voce = New ToolStripLabel With {.Font = New Font(SystemFonts.MenuFont, FontStyle.Bold)}
            End If
            Aggiorna()
            Return Voce
        End Function
    End Class

    ''' <summary>
    ''' A group of items under a title. Large items take the full height; the others stack three
    ''' to a column.
    ''' </summary>
    Public Class RibbonPanel
        Inherits RibbonItem

        Public ReadOnly Property Items As New RibbonCollection(Of RibbonItem)
        ''' <summary>
        ''' Stored only, as is ButtonMoreEnabled. No corner button is drawn on the panel, unlike the
        ''' library, which shows one when this is True.
        ''' </summary>
        Public Property ButtonMoreVisible As Boolean = True
        Public Property ButtonMoreEnabled As Boolean = True

        Friend Function CreaGruppo(r As Ribbon, h As Integer) As Control
            Dim g As New GroupBox With {.Height = h}
            rb = r
            Controllo = g
            Aggiorna()
            Dim cima = 16, utile = h - 22, x = 4, y = cima, largh = 0
            For Each it In Items
                Dim grande = it.MaxSizeMode = RibbonElementSizeMode.Large
                Dim c = it.CreaControllo(r, If(grande, utile, utile \ 3), it.MaxSizeMode)
                g.Controls.Add(c)
                If Not it.Visible Then Continue For
                If largh > 0 AndAlso (grande OrElse y + c.Height > cima + utile) Then
                    x += largh + 2
                    y = cima
                    largh = 0
                End If
                c.Location = New Point(x, y)
                y = If(grande, cima + utile, y + c.Height)
                largh = Math.Max(largh, c.Width)
            Next
            g.Width = Math.Max(x + largh + 4, TextRenderer.MeasureText(If(Text, ""), r.Font).Width + 16)
            Return g
        End Function
    End Class

    Public Class RibbonTab
        Inherits RibbonItem

        Public ReadOnly Property Panels As New RibbonCollection(Of RibbonPanel)
        Public Property ToolTipImage As Image

        Friend Overrides Function CreaControllo(r As Ribbon, h As Integer, modo As RibbonElementSizeMode) As Control
            Dim c = MyBase.CreaControllo(r, h, modo)
            c.Font = If(r.RibbonTabFont, r.Font)
            c.Width = TextRenderer.MeasureText(If(Text, ""), c.Font).Width + 14
            c.Margin = New Padding(r.TabSpacing \ 2, 0, r.TabSpacing - r.TabSpacing \ 2, 0)
            Return c
        End Function

        Friend Overrides Sub Premi(daMenu As Boolean)
            If rb IsNot Nothing Then rb.Seleziona(Me)
        End Sub
    End Class
End Namespace

' Stand-in for the third-party ribbon control library that no registry serves: the ribbon, its orb
' menu, quick access toolbar, form and colour theme, written from the program's callers and built
' on ordinary Windows Forms controls.
Imports System.ComponentModel

Namespace System.Windows.Forms

    Public Enum RibbonOrbStyle
        Office_2013
    End Enum

    Public Enum RibbonTheme
        Blue
    End Enum

    Public Class RibbonForm
        Inherits Form
    End Class

    Public Class RibbonProfesionalRendererColorTable
        Public Property TabTextSelected_2013 As Color = SystemColors.HotTrack
        Public Property TabActiveBackbround_2013 As Color = SystemColors.ControlLight
    End Class

    ''' <summary>The colour table every ribbon paints its tabs with.</summary>
    Public Class Theme
        Public Shared ReadOnly Property Standard As New Theme
        Public Property RendererColorTable As New RibbonProfesionalRendererColorTable
    End Class

    Public Class RibbonQuickAccessToolbar
        Public ReadOnly Property Items As New RibbonCollection(Of RibbonItem)
        Public Property DropDownButtonVisible As Boolean = True
    End Class

    ''' <summary>The orb menu: MenuItems, then a line, then OptionItems.</summary>
    Public Class RibbonOrbDropDown
        Inherits ContextMenuStrip

        Public ReadOnly Property MenuItems As New RibbonCollection(Of RibbonItem)
        Public ReadOnly Property OptionItems As New RibbonCollection(Of RibbonItem)
        Public Property BorderRoundness As Integer

        Public Sub New()
            ShowItemToolTips = True
        End Sub

        Friend Sub Riempi()
            RibbonItem.Riempi(Items, MenuItems)
            If OptionItems.Count > 0 Then Items.Add(New ToolStripSeparator())
            For Each it In OptionItems
                Items.Add(it.CreaVoce())
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A control docked at the top: a strip with the orb, the quick access items and the tab
    ''' headers, and under it the panels of the selected tab.
    ''' </summary>
    Public Class Ribbon
        Inherits Control

        Private ReadOnly testata As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 30, .WrapContents = False}
        Private ReadOnly corpo As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False, .AutoScroll = True}
        Private ReadOnly orb As New Button With {.FlatStyle = FlatStyle.Flat, .ForeColor = Color.White, .Height = 26, .AutoSize = True}
        Friend ReadOnly Suggerimento As New ToolTip
        Private _selezionata As RibbonTab
        Private _minimized, _sporco As Boolean

        Public ReadOnly Property Tabs As New RibbonCollection(Of RibbonTab)
        Public ReadOnly Property OrbDropDown As New RibbonOrbDropDown
        Public ReadOnly Property QuickAccessToolbar As New RibbonQuickAccessToolbar
        ''' <summary>
        ''' Stored only: nothing here reads it, so the orb is always a flat button, whereas the
        ''' library draws the orb in the chosen style.
        ''' </summary>
        Public Property OrbStyle As RibbonOrbStyle
        ''' <summary>
        ''' Stored only. The library recolours the ribbon by this theme, while here the tab colours
        ''' come only from Theme.Standard and the ribbon's own BackColor and ForeColor.
        ''' </summary>
        Public Property ThemeColor As RibbonTheme
        Public Property UseAlwaysStandardTheme As Boolean
        Public Property RibbonTabFont As Font
        Public Property TabSpacing As Integer = 4
        Public Property DropDownMargin As Padding

        Public Event OrbClicked As EventHandler

        Public Sub New()
            Dock = DockStyle.Top
            Height = 160
            orb.FlatAppearance.BorderSize = 0
            Controls.Add(corpo)
            Controls.Add(testata)
            AddHandler orb.Click, AddressOf ApriOrb
        End Sub

        Public Property OrbText As String
            Get
                Return orb.Text
            End Get
            Set(value As String)
                orb.Text = value
            End Set
        End Property

        Public Property TabsMargin As Padding
            Get
                Return testata.Padding
            End Get
            Set(value As Padding)
                testata.Padding = New Padding(value.Left, 2, value.Right, 0)
            End Set
        End Property

        ''' <summary>A minimized ribbon shows the tab headers only.</summary>
        Public Property Minimized As Boolean
            Get
                Return _minimized
            End Get
            Set(value As Boolean)
                _minimized = value
                ' In the library, clicking a tab of a minimized ribbon drops that tab's panels
                ' down. Here the panels stay hidden until Minimized is set back to False.
                corpo.Visible = Not value
            End Set
        End Property

        ''' <summary>OrbClicked runs before the menu is filled, so its handlers can rebuild entries.</summary>
        Private Sub ApriOrb(sender As Object, e As EventArgs)
            RaiseEvent OrbClicked(Me, EventArgs.Empty)
            OrbDropDown.Riempi()
            OrbDropDown.Show(orb, New Point(0, orb.Height))
        End Sub

        Friend Sub Seleziona(tab As RibbonTab)
            _selezionata = tab
            CostruisciCorpo()
            ColoraTab()
        End Sub

        Friend Sub Invalida()
            If IsHandleCreated AndAlso Not _sporco Then
                _sporco = True
                BeginInvoke(New MethodInvoker(AddressOf Costruisci))
            End If
        End Sub

        Private Sub Costruisci()
            _sporco = False
            testata.SuspendLayout()
            For Each c In testata.Controls.Cast(Of Control)().Where(Function(x) x IsNot orb).ToList()
                c.Dispose()
            Next
            If testata.Controls.Count = 0 Then testata.Controls.Add(orb)
            For Each it In QuickAccessToolbar.Items
                testata.Controls.Add(it.CreaControllo(Me, 26, RibbonElementSizeMode.Compact))
            Next
            For Each t In Tabs
                testata.Controls.Add(t.CreaControllo(Me, 26, RibbonElementSizeMode.Medium))
            Next
            testata.ResumeLayout()
            If Not Tabs.Contains(_selezionata) OrElse Not _selezionata.Visible Then _selezionata = Tabs.FirstOrDefault(Function(t) t.Visible)
            Seleziona(_selezionata)
        End Sub

        Private Sub CostruisciCorpo()
            corpo.SuspendLayout()
            For Each c In corpo.Controls.Cast(Of Control)().ToList()
                c.Dispose()
            Next
            If _selezionata IsNot Nothing Then
                Dim h = Math.Max(Height - testata.Height - 20, 48)
                For Each p In _selezionata.Panels
                    corpo.Controls.Add(p.CreaGruppo(Me, h))
                Next
            End If
            corpo.ResumeLayout()
        End Sub

        ''' <summary>The selected tab takes the colours of Theme.Standard's table, the others the ribbon's.</summary>
        Private Sub ColoraTab()
            Dim ct = Theme.Standard.RendererColorTable
            orb.BackColor = ct.TabTextSelected_2013
            For Each t In Tabs
                If t.Controllo Is Nothing OrElse t.Controllo.IsDisposed Then Continue For
                t.Controllo.BackColor = If(t Is _selezionata, ct.TabActiveBackbround_2013, BackColor)
                t.Controllo.ForeColor = If(t Is _selezionata, ct.TabTextSelected_2013, ForeColor)
            Next
        End Sub

        Public Overrides Sub Refresh()
            ColoraTab()
            MyBase.Refresh()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            Costruisci()
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            If corpo.Controls.Count > 0 AndAlso corpo.Controls(0).Height <> Math.Max(Height - testata.Height - 20, 48) Then Invalida()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                OrbDropDown.Dispose()
                Suggerimento.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace

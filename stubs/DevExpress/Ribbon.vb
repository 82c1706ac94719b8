' Stand-in for DevExpress.XtraBars.Ribbon (not available here): plain WinForms, only the members this project calls.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu

Namespace DevExpress.XtraBars.Ribbon

    ''' <summary>
    ''' The quick access toolbar is never drawn in this stub, so ShowCustomizeItem has no effect. In
    ''' DevExpress it is a visible toolbar on the ribbon.
    ''' </summary>
    Public Class RibbonQuickAccessToolbar
        Public Property ShowCustomizeItem As Boolean = True
    End Class

    ''' <summary>
    ''' The ribbon: a tab per visible page, and on it a toolbar with each group's caption and a button per item link.
    ''' An application menu (ApplicationButtonDropDownControl) shows as a drop-down button above the tabs.
    ''' </summary>
    Public Class RibbonControl
        Inherits Control
        Implements ISupportInitialize, IDXMenuManager

        Private ReadOnly m_Tabs As New TabControl With {.Dock = DockStyle.Fill}
        Private ReadOnly m_AppStrip As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden, .Visible = False}
        Private ReadOnly m_AppButton As New ToolStripDropDownButton("Menú")
        Private m_ApplicationButtonDropDownControl As Object
        Private m_InitCount As Integer
        Private m_LayoutPending As Boolean
        Private ReadOnly m_Hooked As New HashSet(Of Object)

        Public Sub New()
            Dock = DockStyle.Top
            m_AppStrip.Items.Add(m_AppButton)
            Controls.Add(m_Tabs)
            Controls.Add(m_AppStrip)
            AddHandler m_AppButton.DropDownOpening, AddressOf AppButton_DropDownOpening
            AddHandler Pages.Changed, Sub() RequestLayout()
            AddHandler PageCategories.Changed, Sub() RequestLayout()
            RequestLayout()
        End Sub

        Public ReadOnly Property Pages As New ChangeNotifyingCollection(Of RibbonPage)
        Public ReadOnly Property PageCategories As New ChangeNotifyingCollection(Of RibbonPageCategory)
        Public ReadOnly Property Items As New ChangeNotifyingCollection(Of BarItem)
        Public ReadOnly Property ExpandCollapseItem As New BarButtonItem
        Public ReadOnly Property Toolbar As New RibbonQuickAccessToolbar
        Public Property MaxItemId As Integer
        ''' <summary>
        ''' ApplicationIcon is stored but never drawn in this stub. The application button shows the
        ''' fixed text Menú instead of the icon DevExpress paints on it.
        ''' </summary>
        Public Property ApplicationIcon As Bitmap

        Public Property ApplicationButtonDropDownControl As Object
            Get
                Return m_ApplicationButtonDropDownControl
            End Get
            Set(ByVal value As Object)
                m_ApplicationButtonDropDownControl = value
                ' Only a PopupMenu, such as ApplicationMenu, makes the application button appear
                ' in this stub. Any other drop-down control hides the button.
                m_AppStrip.Visible = TypeOf value Is PopupMenu
            End Set
        End Property

        Private Sub AppButton_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs)
            Dim menu As PopupMenu = TryCast(m_ApplicationButtonDropDownControl, PopupMenu)
            If menu IsNot Nothing Then menu.FillMenu(m_AppButton.DropDownItems)
        End Sub

        ''' <summary>Rebuilds the tabs now, or at EndInit while the designer is still filling the ribbon.</summary>
        Friend Sub RequestLayout()
            HookNewParts()
            If m_InitCount > 0 Then
                m_LayoutPending = True
                Return
            End If
            m_LayoutPending = False
            Dim selectedPage As Object = If(m_Tabs.SelectedTab Is Nothing, Nothing, m_Tabs.SelectedTab.Tag)
            Dim oldTabs As TabPage() = m_Tabs.TabPages.Cast(Of TabPage)().ToArray()
            m_Tabs.TabPages.Clear()
            For Each oldTab As TabPage In oldTabs
                oldTab.Dispose()
            Next
            Dim shownPages As New List(Of RibbonPage)(Pages.Where(Function(p) p.Visible))
            ' Pages of a visible category are added as ordinary tabs after the default pages, and
            ' the category's Text and Color are never drawn. DevExpress marks such contextual
            ' pages with a coloured category header.
            For Each category As RibbonPageCategory In PageCategories.Where(Function(c) c.Visible)
                shownPages.AddRange(category.Pages.Where(Function(p) p.Visible))
            Next
            For Each page As RibbonPage In shownPages
                Dim tab As New TabPage(page.Text) With {.Tag = page}
                Dim strip As New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden, .LayoutStyle = ToolStripLayoutStyle.Flow}
                For Each group As RibbonPageGroup In page.Groups
                    If strip.Items.Count > 0 Then strip.Items.Add(New ToolStripSeparator())
                    If Not String.IsNullOrEmpty(group.Text) Then strip.Items.Add(New ToolStripLabel(group.Text) With {.Enabled = False})
                    For Each item As BarItem In group.ItemLinks
                        ' Each link becomes a text-only button in one flowing strip, so item
                        ' images and the group layout are not shown, unlike DevExpress.
                        strip.Items.Add(item.CreateStripItem(Nothing, False))
                    Next
                Next
                tab.Controls.Add(strip)
                m_Tabs.TabPages.Add(tab)
                If page Is selectedPage Then m_Tabs.SelectedTab = tab
            Next
            m_Tabs.Visible = m_Tabs.TabPages.Count > 0
        End Sub

        ''' <summary>Listens to every category, page and group reached from the ribbon, so their changes rebuild the tabs.</summary>
        Private Sub HookNewParts()
            For Each category As RibbonPageCategory In PageCategories
                If m_Hooked.Add(category) Then AddHandler category.Changed, Sub() RequestLayout()
            Next
            For Each page As RibbonPage In Pages.Concat(PageCategories.SelectMany(Function(c) c.Pages))
                If m_Hooked.Add(page) Then AddHandler page.Changed, Sub() RequestLayout()
                For Each group As RibbonPageGroup In page.Groups
                    If m_Hooked.Add(group) Then AddHandler group.Changed, Sub() RequestLayout()
                Next
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            m_InitCount += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If m_InitCount > 0 Then m_InitCount -= 1
            If m_InitCount = 0 AndAlso m_LayoutPending Then RequestLayout()
        End Sub
    End Class

    Public Class RibbonPage
        Inherits Component

        Private m_Text As String = ""
        Private m_Visible As Boolean = True
        Friend Event Changed As EventHandler

        Public Sub New()
            AddHandler Groups.Changed, Sub() RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property Groups As New ChangeNotifyingCollection(Of RibbonPageGroup)
        Public Property Name As String

        Public Property Text As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                m_Visible = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    Public Class RibbonPageGroup
        Inherits Component

        Private m_Text As String = ""
        Friend Event Changed As EventHandler

        Public Sub New()
            AddHandler ItemLinks.Changed, Sub() RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property ItemLinks As New ChangeNotifyingCollection(Of BarItem)
        Public Property Name As String

        Public Property Text As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    Public Class RibbonPageCategory
        Inherits Component

        Private m_Visible As Boolean = True
        Friend Event Changed As EventHandler

        Public Sub New()
            AddHandler Pages.Changed, Sub() RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property Pages As New ChangeNotifyingCollection(Of RibbonPage)
        Public Property Name As String
        Public Property Text As String
        Public Property Color As Color

        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                m_Visible = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    ''' <summary>The ribbon's application menu: a PopupMenu.</summary>
    Public Class ApplicationMenu
        Inherits PopupMenu
    End Class

    ''' <summary>Status bar under a ribbon form: shows its item links (a BarStaticItem as its live caption).</summary>
    Public Class RibbonStatusBar
        Inherits StatusStrip

        Public Sub New()
            Dock = DockStyle.Bottom
            AddHandler ItemLinks.Changed, Sub() FillItems()
        End Sub

        Public ReadOnly Property ItemLinks As New ChangeNotifyingCollection(Of BarItem)
        Public Property Ribbon As RibbonControl

        Private Sub FillItems()
            BarSubItem.ClearStripItems(Items)
            For Each item As BarItem In ItemLinks
                Items.Add(item.CreateStripItem(Nothing, False))
            Next
        End Sub
    End Class

End Namespace

' Stand-in for DevExpress.XtraBars (not available here): plain WinForms, only the members this project calls.
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraBars

    Public Delegate Sub ItemClickEventHandler(ByVal sender As Object, ByVal e As ItemClickEventArgs)

    Public Class ItemClickEventArgs
        Inherits EventArgs

        Public Sub New(ByVal item As BarItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As BarItem
    End Class

    Public Class BarItemImageOptions
        ''' <summary>
        ''' LargeImageIndex is stored but never read in this stub, so items show their caption only.
        ''' In DevExpress the item draws the indexed image.
        ''' </summary>
        Public Property LargeImageIndex As Integer = -1
    End Class

    ''' <summary>A command of a ribbon, menu or status bar. The ribbon shows it as a button that raises ItemClick.</summary>
    Public Class BarItem
        Inherits Component

        Private m_Caption As String = ""
        Private m_SuperTip As SuperToolTip
        Friend Event Changed As EventHandler

        Public Event ItemClick As ItemClickEventHandler

        Public Property Caption As String
            Get
                Return m_Caption
            End Get
            Set(ByVal value As String)
                m_Caption = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Id As Integer
        Public Property Name As String
        Public ReadOnly Property ImageOptions As New BarItemImageOptions

        Public Property SuperTip As SuperToolTip
            Get
                Return m_SuperTip
            End Get
            Set(ByVal value As SuperToolTip)
                m_SuperTip = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Sub PerformClick()
            OnClick()
        End Sub

        Protected Overridable Sub OnClick()
            RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me))
        End Sub

        ''' <summary>The WinForms item that shows this one: a button on a toolbar, an entry in a menu.</summary>
        Friend Overridable Function CreateStripItem(ByVal userCaption As String, ByVal inMenu As Boolean) As ToolStripItem
            Dim stripItem As ToolStripItem
            If inMenu Then
                stripItem = New ToolStripMenuItem()
            Else
                stripItem = New ToolStripButton() With {.DisplayStyle = ToolStripItemDisplayStyle.Text}
            End If
            BindStripItem(stripItem, userCaption)
            AddHandler stripItem.Click, Sub() PerformClick()
            Return stripItem
        End Function

        ''' <summary>Keeps the WinForms item's text and tooltip in step with this item until the WinForms item is disposed.</summary>
        Friend Sub BindStripItem(ByVal stripItem As ToolStripItem, ByVal userCaption As String)
            Dim update As EventHandler =
                Sub()
                    stripItem.Text = If(userCaption, Caption)
                    ' A SuperToolTip becomes plain ToolTipText, with its items joined by line
                    ' breaks. DevExpress shows it in its own formatted tooltip window, where title
                    ' and separator items are drawn distinctly.
                    stripItem.ToolTipText = If(SuperTip Is Nothing, Nothing, SuperTip.GetText())
                End Sub
            update(Me, EventArgs.Empty)
            AddHandler Changed, update
            AddHandler stripItem.Disposed, Sub() RemoveHandler Changed, update
        End Sub
    End Class

    Public Class BarButtonItem
        Inherits BarItem
    End Class

    Public Class RibbonGalleryBarItem
        Inherits BarItem
    End Class

    ''' <summary>Text shown in a status bar.</summary>
    Public Class BarStaticItem
        Inherits BarItem

        Friend Overrides Function CreateStripItem(ByVal userCaption As String, ByVal inMenu As Boolean) As ToolStripItem
            If inMenu Then Return MyBase.CreateStripItem(userCaption, inMenu)
            Dim label As New ToolStripStatusLabel()
            BindStripItem(label, userCaption)
            Return label
        End Function
    End Class

    Public Enum BarLinkUserDefines
        None = 0
        Caption = 1
    End Enum

    ''' <summary>One entry of a sub-menu: the item and, with BarLinkUserDefines.Caption, the caption it shows there.</summary>
    Public Class LinkPersistInfo
        Public Sub New(ByVal item As BarItem)
            Me.New(BarLinkUserDefines.None, item, Nothing)
        End Sub

        Public Sub New(ByVal userDefine As BarLinkUserDefines, ByVal item As BarItem, ByVal caption As String)
            Me.UserDefine = userDefine
            Me.Item = item
            Me.UserCaption = caption
        End Sub

        Friend ReadOnly Property UserDefine As BarLinkUserDefines
        Friend ReadOnly Property Item As BarItem
        Friend ReadOnly Property UserCaption As String

        Friend ReadOnly Property ShownCaption As String
            Get
                Return If((UserDefine And BarLinkUserDefines.Caption) <> 0, UserCaption, Nothing)
            End Get
        End Property
    End Class

    ''' <summary>A sub-menu: its entries are built when it opens.</summary>
    Public Class BarSubItem
        Inherits BarItem

        Public ReadOnly Property LinksPersistInfo As New ChangeNotifyingCollection(Of LinkPersistInfo)

        Friend Overrides Function CreateStripItem(ByVal userCaption As String, ByVal inMenu As Boolean) As ToolStripItem
            Dim dropDown As ToolStripDropDownItem
            If inMenu Then
                dropDown = New ToolStripMenuItem()
                FillDropDown(dropDown)
            Else
                dropDown = New ToolStripDropDownButton() With {.DisplayStyle = ToolStripItemDisplayStyle.Text}
                AddHandler dropDown.DropDownOpening, Sub() FillDropDown(dropDown)
            End If
            BindStripItem(dropDown, userCaption)
            Return dropDown
        End Function

        Private Sub FillDropDown(ByVal dropDown As ToolStripDropDownItem)
            ClearStripItems(dropDown.DropDownItems)
            For Each link As LinkPersistInfo In LinksPersistInfo
                dropDown.DropDownItems.Add(link.Item.CreateStripItem(link.ShownCaption, True))
            Next
        End Sub

        Friend Shared Sub ClearStripItems(ByVal items As ToolStripItemCollection)
            Dim old As ToolStripItem() = items.Cast(Of ToolStripItem)().ToArray()
            items.Clear()
            For Each stripItem As ToolStripItem In old
                stripItem.Dispose()
            Next
        End Sub
    End Class

    ''' <summary>A pop-up menu (the ribbon's application menu): its entries are built each time it opens.</summary>
    Public Class PopupMenu
        Inherits Component
        Implements ISupportInitialize

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property ItemLinks As New ChangeNotifyingCollection(Of BarItem)
        Public Property Name As String
        Public Property Ribbon As Ribbon.RibbonControl

        Friend Sub FillMenu(ByVal items As ToolStripItemCollection)
            BarSubItem.ClearStripItems(items)
            For Each item As BarItem In ItemLinks
                items.Add(item.CreateStripItem(Nothing, True))
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

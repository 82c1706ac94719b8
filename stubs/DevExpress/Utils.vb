' Stand-in for DevExpress.Utils (not available here): plain WinForms, only the members this project calls.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace DevExpress.Utils

    ''' <summary>Collection used by every stand-in list (pages, groups, links, buttons...): tells its owner when it changes.</summary>
    Public Class ChangeNotifyingCollection(Of T)
        Inherits Collection(Of T)

        Friend Event Changed As EventHandler

        Public Sub AddRange(ByVal items As T())
            For Each item As T In items
                MyBase.Add(item)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            MyBase.InsertItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As T)
            MyBase.SetItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Enum HorzAlignment
        [Default]
        Near
        Center
        Far
    End Enum

    Public Class AppearanceOptions
        Public Property UseFont As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseImage As Boolean
        Public Property UseTextOptions As Boolean
    End Class

    Public Class TextOptions
        Private m_HAlignment As HorzAlignment = HorzAlignment.Default
        Friend Event Changed As EventHandler

        Public Property HAlignment As HorzAlignment
            Get
                Return m_HAlignment
            End Get
            Set(ByVal value As HorzAlignment)
                m_HAlignment = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    ''' <summary>Font, colour and alignment of a control; the owning control applies them when they change.</summary>
    Public Class AppearanceObject
        Private m_Font As Font
        Private m_ForeColor As Color = Color.Empty
        Private WithEvents m_TextOptions As New TextOptions
        Private ReadOnly m_Options As New AppearanceOptions
        Friend Event Changed As EventHandler

        Public Property Font As Font
            Get
                Return m_Font
            End Get
            Set(ByVal value As Font)
                m_Font = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return m_ForeColor
            End Get
            Set(ByVal value As Color)
                m_ForeColor = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Image As Image

        Public ReadOnly Property Options As AppearanceOptions
            Get
                Return m_Options
            End Get
        End Property

        Public ReadOnly Property TextOptions As TextOptions
            Get
                Return m_TextOptions
            End Get
        End Property

        Private Sub m_TextOptions_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextOptions.Changed
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    Public MustInherit Class BaseToolTipItem
        Friend Overridable ReadOnly Property DisplayText As String
            Get
                Return ""
            End Get
        End Property
    End Class

    Public Class ToolTipItem
        Inherits BaseToolTipItem
        Public Property Text As String
        Public Property LeftIndent As Integer

        Friend Overrides ReadOnly Property DisplayText As String
            Get
                Return Text
            End Get
        End Property
    End Class

    Public Class ToolTipTitleItem
        Inherits ToolTipItem
    End Class

    Public Class ToolTipSeparatorItem
        Inherits BaseToolTipItem
    End Class

    ''' <summary>Shown as the plain tooltip text of the button: one line per item.</summary>
    Public Class SuperToolTip
        Public ReadOnly Property Items As New ChangeNotifyingCollection(Of BaseToolTipItem)

        Friend Function GetText() As String
            Return String.Join(Environment.NewLine, Items.Select(Function(i) i.DisplayText))
        End Function
    End Class

    ''' <summary>The serialized image list of a designer's resx; it is not read here.</summary>
    Public Class ImageCollectionStreamer
    End Class

    Public Class ImageCollectionImages
        ''' <summary>Accepted for any index: the images themselves are not loaded.</summary>
        Public Sub SetKeyName(ByVal index As Integer, ByVal name As String)
        End Sub
    End Class

    ''' <summary>Image list of a designer. The images (ImageStream) are not loaded; names and indexes are accepted.</summary>
    Public Class ImageCollection
        Inherits Component
        Implements ISupportInitialize

        Public Property ImageStream As ImageCollectionStreamer

        Public ReadOnly Property Images As New ImageCollectionImages

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.Utils.Menu

    ''' <summary>What an editor's MenuManager points at (the form's RibbonControl); it has no members here.</summary>
    Public Interface IDXMenuManager
    End Interface

End Namespace

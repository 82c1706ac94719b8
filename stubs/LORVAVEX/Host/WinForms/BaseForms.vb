' Stand-in for the maker's base windows (LORVAVEX.MINETRA.WinForms MinetraMainMenuRibbonMDIForm and
' eBookGeneralRibbonForm; not available here): plain WinForms over the DevExpress stand-in, only the members the
' derived forms use. A ribbon on top, a status bar with the program's name and message at the bottom.
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon

Namespace LORVAVEX.MINETRA.WinForms

    ''' <summary>The module's main window: ribbon, tool bar, status bar.</summary>
    Public Class MinetraMainMenuRibbonMDIForm
        Inherits DevExpress.XtraEditors.XtraForm

        Protected Friend WithEvents RibbonControl As RibbonControl
        Protected Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
        Protected Friend WithEvents SmallImageStatus As DevExpress.Utils.ImageCollection
        Protected Friend WithEvents MainApplicationMenu As ApplicationMenu
        Protected Friend WithEvents XtraMinetraToolBar1 As Panel
        Protected Friend WithEvents ProgramMessageBarStaticItem As BarStaticItem
        Private ReadOnly m_StatusBar As RibbonStatusBar
        Private ReadOnly m_MessageItem As BarStaticItem

        Public Sub New()
            RibbonControl = New RibbonControl
            LargeImage = New DevExpress.Utils.ImageCollection
            SmallImageStatus = New DevExpress.Utils.ImageCollection
            MainApplicationMenu = New ApplicationMenu
            XtraMinetraToolBar1 = New Panel With {.Anchor = AnchorStyles.Top Or AnchorStyles.Right}
            ProgramMessageBarStaticItem = New BarStaticItem
            m_MessageItem = New BarStaticItem
            m_StatusBar = New RibbonStatusBar With {.Ribbon = RibbonControl}
            m_StatusBar.ItemLinks.Add(ProgramMessageBarStaticItem)
            m_StatusBar.ItemLinks.Add(m_MessageItem)
            Controls.Add(XtraMinetraToolBar1)
            Controls.Add(RibbonControl)
            Controls.Add(m_StatusBar)
        End Sub

        ''' <summary>Shows the message in the status bar at once.</summary>
        Public Sub SetProgramMessage(ByVal Message As String)
            m_MessageItem.Caption = Message
            m_StatusBar.Refresh()
        End Sub

    End Class

    ''' <summary>An option's window: ribbon on top, the option's controls in ClientPanel, status bar below.</summary>
    Public Class eBookGeneralRibbonForm
        Inherits DevExpress.XtraEditors.XtraForm

        Protected Friend WithEvents RibbonControl As RibbonControl
        Protected Friend WithEvents ClientPanel As DevExpress.XtraEditors.PanelControl
        Protected Friend WithEvents GeneralSmallImageCollection As DevExpress.Utils.ImageCollection
        Protected Friend WithEvents RepositoryItemProgressBar1 As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
        Private ReadOnly m_StatusBar As RibbonStatusBar
        Private ReadOnly m_MessageItem As BarStaticItem

        Public Sub New()
            RibbonControl = New RibbonControl
            ClientPanel = New DevExpress.XtraEditors.PanelControl With {.Dock = DockStyle.Fill}
            GeneralSmallImageCollection = New DevExpress.Utils.ImageCollection
            RepositoryItemProgressBar1 = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
            m_MessageItem = New BarStaticItem
            m_StatusBar = New RibbonStatusBar With {.Ribbon = RibbonControl}
            m_StatusBar.ItemLinks.Add(m_MessageItem)
            ' The panel is first in the z-order so that it fills what the ribbon and the status bar leave.
            Controls.Add(ClientPanel)
            Controls.Add(RibbonControl)
            Controls.Add(m_StatusBar)
        End Sub

        ''' <summary>Shows the message in the status bar at once.</summary>
        Public Sub SetProgramMessage(ByVal Message As String)
            m_MessageItem.Caption = Message
            m_StatusBar.Refresh()
        End Sub

    End Class

End Namespace

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComprasNetMainForm
    Inherits LORVAVEX.MINETRA.WinForms.MinetraMainMenuRibbonMDIForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ComprasNetMainForm))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPage2 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPage3 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPage4 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPage5 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup5 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.CHKCOMBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup6 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ParametroUsoBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonGalleryBarItem1 = New DevExpress.XtraBars.RibbonGalleryBarItem()
        Me.BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPage6 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.CierreDiaBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.AbreDiaBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RCFROMINVBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PopupMenu1 = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.BarSubItem1 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem2 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem5 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem6 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem3 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem4 = New DevExpress.XtraBars.BarSubItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainApplicationMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonDropDownControl = Me.PopupMenu1
        Me.RibbonControl.ApplicationIcon = CType(resources.GetObject("RibbonControl.ApplicationIcon"), System.Drawing.Bitmap)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItem1, Me.BarButtonItem2, Me.RibbonGalleryBarItem1, Me.BarButtonItem3, Me.CHKCOMBarButtonItem, Me.CierreDiaBarButtonItem, Me.AbreDiaBarButtonItem, Me.RCFROMINVBarButtonItem, Me.BarSubItem1, Me.BarSubItem2, Me.BarSubItem3, Me.BarSubItem4, Me.BarSubItem5, Me.BarSubItem6, Me.ParametroUsoBarButtonItem})
        Me.RibbonControl.MaxItemId = 82
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage6, Me.RibbonPage1, Me.RibbonPage2, Me.RibbonPage3, Me.RibbonPage5, Me.RibbonPage4})
        Me.RibbonControl.Size = New System.Drawing.Size(845, 143)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'LargeImage
        '
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Documents New_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "Documents Timestamp_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "Documents Check Out_32x32.png")
        Me.LargeImage.Images.SetKeyName(3, "Documents Check_32x32.png")
        Me.LargeImage.Images.SetKeyName(4, "Documents Delete_32x32.png")
        Me.LargeImage.Images.SetKeyName(5, "Perspective Save Configuration_32x32.png")
        Me.LargeImage.Images.SetKeyName(6, "Group_32x32.png")
        Me.LargeImage.Images.SetKeyName(7, "Shipping 2.png")
        Me.LargeImage.Images.SetKeyName(8, "Software.png")
        Me.LargeImage.Images.SetKeyName(9, "Bank 2 Add_32x32.png")
        Me.LargeImage.Images.SetKeyName(10, "Building_32x32.png")
        Me.LargeImage.Images.SetKeyName(11, "Graphic-Design_32x32.png")
        Me.LargeImage.Images.SetKeyName(12, "Industrial_32x32.png")
        Me.LargeImage.Images.SetKeyName(13, "Industrial-2_32x32.png")
        Me.LargeImage.Images.SetKeyName(14, "Mathematics_32x32.png")
        Me.LargeImage.Images.SetKeyName(15, "Printing-and-Publishing_32x32.png")
        Me.LargeImage.Images.SetKeyName(16, "Security_32x32.png")
        Me.LargeImage.Images.SetKeyName(17, "Mail List.png")
        Me.LargeImage.Images.SetKeyName(18, "Logout.png")
        Me.LargeImage.Images.SetKeyName(19, "Check Book.png")
        Me.LargeImage.Images.SetKeyName(20, "confg_32.png")
        Me.LargeImage.Images.SetKeyName(21, "1382398555_Sql-runner.png")
        Me.LargeImage.Images.SetKeyName(22, "1382398756_table_multiple.png")
        Me.LargeImage.Images.SetKeyName(23, "1382398820_calc.png")
        Me.LargeImage.Images.SetKeyName(24, "1382398932_10.png")
        Me.LargeImage.Images.SetKeyName(25, "1382399025_Windows_Easy_Transfer.png")
        Me.LargeImage.Images.SetKeyName(26, "1382399091_transfert_bleu.png")
        Me.LargeImage.Images.SetKeyName(27, "1382399133_Shipping1.png")
        Me.LargeImage.Images.SetKeyName(28, "1382399200_open.png")
        Me.LargeImage.Images.SetKeyName(29, "1382399363_Forward.png")
        Me.LargeImage.Images.SetKeyName(30, "1393284986_run.png")
        Me.LargeImage.Images.SetKeyName(31, "1407447721_advance_search.png")
        '
        'SmallImageStatus
        '
        Me.SmallImageStatus.ImageStream = CType(resources.GetObject("SmallImageStatus.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageStatus.Images.SetKeyName(0, "User 3_12x12.png")
        Me.SmallImageStatus.Images.SetKeyName(1, "Software.png")
        Me.SmallImageStatus.Images.SetKeyName(2, "Window.png")
        Me.SmallImageStatus.Images.SetKeyName(3, "Symbol New.png")
        Me.SmallImageStatus.Images.SetKeyName(4, "Symbol Information 2.png")
        Me.SmallImageStatus.Images.SetKeyName(5, "Email Edit 2.png")
        Me.SmallImageStatus.Images.SetKeyName(6, "Flag.png")
        '
        'XtraMinetraToolBar1
        '
        Me.XtraMinetraToolBar1.Location = New System.Drawing.Point(798, 143)
        Me.XtraMinetraToolBar1.Size = New System.Drawing.Size(47, 303)
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "RibbonPageGroup1"
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "A. Entradas"
        Me.RibbonPage1.Visible = False
        '
        'RibbonPage2
        '
        Me.RibbonPage2.Name = "RibbonPage2"
        Me.RibbonPage2.Text = "B. Salidas"
        Me.RibbonPage2.Visible = False
        '
        'RibbonPage3
        '
        Me.RibbonPage3.Name = "RibbonPage3"
        Me.RibbonPage3.Text = "C. Reportes"
        Me.RibbonPage3.Visible = False
        '
        'RibbonPage4
        '
        Me.RibbonPage4.Name = "RibbonPage4"
        Me.RibbonPage4.Text = "E. Configuración"
        Me.RibbonPage4.Visible = False
        '
        'RibbonPage5
        '
        Me.RibbonPage5.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup5, Me.RibbonPageGroup6})
        Me.RibbonPage5.Name = "RibbonPage5"
        Me.RibbonPage5.Text = "D. Procesos"
        '
        'RibbonPageGroup5
        '
        Me.RibbonPageGroup5.ItemLinks.Add(Me.CHKCOMBarButtonItem)
        Me.RibbonPageGroup5.Name = "RibbonPageGroup5"
        Me.RibbonPageGroup5.Text = "CHK Compras"
        '
        'CHKCOMBarButtonItem
        '
        Me.CHKCOMBarButtonItem.Caption = "CHK Compras [CHKCOM]"
        Me.CHKCOMBarButtonItem.Id = 71
        Me.CHKCOMBarButtonItem.ImageOptions.LargeImageIndex = 21
        Me.CHKCOMBarButtonItem.Name = "CHKCOMBarButtonItem"
        ToolTipTitleItem1.Text = "Verificación de tablas"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Verifica y actualiza las tablas empleadas en ComprasNet."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Northwind Labs"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.CHKCOMBarButtonItem.SuperTip = SuperToolTip1
        '
        'RibbonPageGroup6
        '
        Me.RibbonPageGroup6.ItemLinks.Add(Me.ParametroUsoBarButtonItem)
        Me.RibbonPageGroup6.Name = "RibbonPageGroup6"
        Me.RibbonPageGroup6.Text = "Utilerias"
        '
        'ParametroUsoBarButtonItem
        '
        Me.ParametroUsoBarButtonItem.Caption = "Parámetros en uso [INV01]"
        Me.ParametroUsoBarButtonItem.Id = 81
        Me.ParametroUsoBarButtonItem.ImageOptions.LargeImageIndex = 31
        Me.ParametroUsoBarButtonItem.Name = "ParametroUsoBarButtonItem"
        ToolTipTitleItem3.Text = "Parámetros en uso"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Permite visualizar los parámetros actualmente usados por InventarioNet."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Northwind Labs"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.ParametroUsoBarButtonItem.SuperTip = SuperToolTip2
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Entrada porCompra"
        Me.BarButtonItem1.Id = 55
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'BarButtonItem2
        '
        Me.BarButtonItem2.Caption = "Devolución a Departamento"
        Me.BarButtonItem2.Id = 56
        Me.BarButtonItem2.Name = "BarButtonItem2"
        '
        'RibbonGalleryBarItem1
        '
        Me.RibbonGalleryBarItem1.Caption = "RibbonGalleryBarItem1"
        Me.RibbonGalleryBarItem1.Id = 57
        Me.RibbonGalleryBarItem1.Name = "RibbonGalleryBarItem1"
        '
        'BarButtonItem3
        '
        Me.BarButtonItem3.Caption = "BarButtonItem3"
        Me.BarButtonItem3.Id = 61
        Me.BarButtonItem3.Name = "BarButtonItem3"
        '
        'RibbonPage6
        '
        Me.RibbonPage6.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup4})
        Me.RibbonPage6.Name = "RibbonPage6"
        Me.RibbonPage6.Text = "A. Principal"
        '
        'RibbonPageGroup4
        '
        Me.RibbonPageGroup4.ItemLinks.Add(Me.CierreDiaBarButtonItem)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.AbreDiaBarButtonItem)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.RCFROMINVBarButtonItem)
        Me.RibbonPageGroup4.Name = "RibbonPageGroup4"
        Me.RibbonPageGroup4.Text = "Opciones de Compras"
        '
        'CierreDiaBarButtonItem
        '
        Me.CierreDiaBarButtonItem.Caption = "Cierre día [CIERRECOM]"
        Me.CierreDiaBarButtonItem.Id = 72
        Me.CierreDiaBarButtonItem.ImageOptions.LargeImageIndex = 24
        Me.CierreDiaBarButtonItem.Name = "CierreDiaBarButtonItem"
        ToolTipTitleItem5.Text = "Cierre día"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Genera el cierre del día en la fecha especificada ComprasNet."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Northwind Labs"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.CierreDiaBarButtonItem.SuperTip = SuperToolTip3
        '
        'AbreDiaBarButtonItem
        '
        Me.AbreDiaBarButtonItem.Caption = "Abre día [ABRECOM]"
        Me.AbreDiaBarButtonItem.Id = 73
        Me.AbreDiaBarButtonItem.ImageOptions.LargeImageIndex = 28
        Me.AbreDiaBarButtonItem.Name = "AbreDiaBarButtonItem"
        ToolTipTitleItem7.Text = "Abre día"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Genera la apertura del día en la fecha especificada ComprasNet."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Northwind Labs"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.AbreDiaBarButtonItem.SuperTip = SuperToolTip4
        '
        'RCFROMINVBarButtonItem
        '
        Me.RCFROMINVBarButtonItem.Caption = "Solicitud de Merc. a Depto. Compras [RFCROMINV]"
        Me.RCFROMINVBarButtonItem.Id = 74
        Me.RCFROMINVBarButtonItem.ImageOptions.LargeImageIndex = 25
        Me.RCFROMINVBarButtonItem.Name = "RCFROMINVBarButtonItem"
        ToolTipTitleItem9.Text = "Solicitud de Merc. a Depto. Compras"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Solicitud de mercancia a departamento de compras por reposición de stock."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Northwind Labs"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.RCFROMINVBarButtonItem.SuperTip = SuperToolTip5
        '
        'PopupMenu1
        '
        Me.PopupMenu1.ItemLinks.Add(Me.BarSubItem1)
        Me.PopupMenu1.ItemLinks.Add(Me.BarSubItem2)
        Me.PopupMenu1.ItemLinks.Add(Me.BarSubItem3)
        Me.PopupMenu1.ItemLinks.Add(Me.BarSubItem4)
        Me.PopupMenu1.Name = "PopupMenu1"
        Me.PopupMenu1.Ribbon = Me.RibbonControl
        '
        'BarSubItem1
        '
        Me.BarSubItem1.Caption = "Configuración"
        Me.BarSubItem1.Id = 75
        Me.BarSubItem1.Name = "BarSubItem1"
        '
        'BarSubItem2
        '
        Me.BarSubItem2.Caption = "Operación"
        Me.BarSubItem2.Id = 76
        Me.BarSubItem2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem5), New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem6)})
        Me.BarSubItem2.Name = "BarSubItem2"
        '
        'BarSubItem5
        '
        Me.BarSubItem5.Caption = "Inventarios"
        Me.BarSubItem5.Id = 79
        Me.BarSubItem5.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ParametroUsoBarButtonItem, "H. Parámetros en uso [INV01]")})
        Me.BarSubItem5.Name = "BarSubItem5"
        '
        'BarSubItem6
        '
        Me.BarSubItem6.Caption = "Compras"
        Me.BarSubItem6.Id = 80
        Me.BarSubItem6.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.CierreDiaBarButtonItem, "A. Cierre día [CIERRECOM]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.AbreDiaBarButtonItem, "B. Abre día [ABRECOM]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.RCFROMINVBarButtonItem, "C. Solicitud de Merc. a Depto. Compras [RFCROMINV]")})
        Me.BarSubItem6.Name = "BarSubItem6"
        '
        'BarSubItem3
        '
        Me.BarSubItem3.Caption = "Reportes"
        Me.BarSubItem3.Id = 77
        Me.BarSubItem3.Name = "BarSubItem3"
        '
        'BarSubItem4
        '
        Me.BarSubItem4.Caption = "Procesos"
        Me.BarSubItem4.Id = 78
        Me.BarSubItem4.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.CHKCOMBarButtonItem, "C. CHK Compras [CHKCOM]")})
        Me.BarSubItem4.Name = "BarSubItem4"
        '
        'ComprasNetMainForm
        '
        Me.Appearance.Image = CType(resources.GetObject("ComprasNetMainForm.Appearance.Image"), System.Drawing.Image)
        Me.Appearance.Options.UseImage = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(845, 477)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "ComprasNetMainForm"
        Me.Text = "ComprasNet"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainApplicationMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPage2 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPage3 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPage5 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPage4 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonGalleryBarItem1 As DevExpress.XtraBars.RibbonGalleryBarItem
    Friend WithEvents BarButtonItem3 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage6 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents PopupMenu1 As DevExpress.XtraBars.PopupMenu
    Friend WithEvents CHKCOMBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CierreDiaBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AbreDiaBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RCFROMINVBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup4 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup5 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarSubItem1 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem2 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem5 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem6 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem3 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem4 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents ParametroUsoBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup6 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
End Class

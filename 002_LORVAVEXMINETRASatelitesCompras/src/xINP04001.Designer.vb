<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class xINP04001
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xINP04001))
        Me.txtGrupo = New DevExpress.XtraEditors.ButtonEdit()
        Me.txtOrdenacion = New DevExpress.XtraEditors.ButtonEdit()
        Me.btnAceptar = New DevExpress.XtraEditors.SimpleButton()
        Me.rpgOpciones = New DevExpress.XtraBars.Ribbon.RibbonPageCategory()
        Me.pageOpciones = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.pagegrpOpciones = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnRbnAceptar = New DevExpress.XtraBars.BarButtonItem()
        Me.TextEdit1 = New DevExpress.XtraEditors.TextEdit()
        Me.TextEdit2 = New DevExpress.XtraEditors.TextEdit()
        Me.btnCancelar = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtGrupo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOrdenacion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.btnRbnAceptar})
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.PageCategories.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageCategory() {Me.rpgOpciones})
        Me.RibbonControl.Size = New System.Drawing.Size(538, 49)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.btnCancelar)
        Me.ClientPanel.Controls.Add(Me.TextEdit2)
        Me.ClientPanel.Controls.Add(Me.TextEdit1)
        Me.ClientPanel.Controls.Add(Me.btnAceptar)
        Me.ClientPanel.Controls.Add(Me.txtOrdenacion)
        Me.ClientPanel.Controls.Add(Me.txtGrupo)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(538, 151)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png")
        '
        'txtGrupo
        '
        Me.txtGrupo.Location = New System.Drawing.Point(289, 24)
        Me.txtGrupo.MenuManager = Me.RibbonControl
        Me.txtGrupo.Name = "txtGrupo"
        Me.txtGrupo.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtGrupo.Size = New System.Drawing.Size(178, 20)
        Me.txtGrupo.TabIndex = 0
        '
        'txtOrdenacion
        '
        Me.txtOrdenacion.EditValue = "N"
        Me.txtOrdenacion.Location = New System.Drawing.Point(289, 50)
        Me.txtOrdenacion.MenuManager = Me.RibbonControl
        Me.txtOrdenacion.Name = "txtOrdenacion"
        Me.txtOrdenacion.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.txtOrdenacion.Size = New System.Drawing.Size(178, 20)
        Me.txtOrdenacion.TabIndex = 1
        '
        'btnAceptar
        '
        Me.btnAceptar.Location = New System.Drawing.Point(289, 94)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(100, 23)
        Me.btnAceptar.TabIndex = 4
        Me.btnAceptar.Text = "Aceptar"
        '
        'rpgOpciones
        '
        Me.rpgOpciones.Color = System.Drawing.Color.Empty
        Me.rpgOpciones.Name = "rpgOpciones"
        Me.rpgOpciones.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.pageOpciones})
        Me.rpgOpciones.Text = "Opciones"
        Me.rpgOpciones.Visible = False
        '
        'pageOpciones
        '
        Me.pageOpciones.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.pagegrpOpciones})
        Me.pageOpciones.Name = "pageOpciones"
        Me.pageOpciones.Text = "Opciones"
        Me.pageOpciones.Visible = False
        '
        'pagegrpOpciones
        '
        Me.pagegrpOpciones.ItemLinks.Add(Me.btnRbnAceptar)
        Me.pagegrpOpciones.Name = "pagegrpOpciones"
        '
        'btnRbnAceptar
        '
        Me.btnRbnAceptar.Caption = "Aceptar"
        Me.btnRbnAceptar.Id = 9
        Me.btnRbnAceptar.Name = "btnRbnAceptar"
        '
        'TextEdit1
        '
        Me.TextEdit1.EditValue = "Grupo de Artículos:"
        Me.TextEdit1.Location = New System.Drawing.Point(33, 24)
        Me.TextEdit1.MenuManager = Me.RibbonControl
        Me.TextEdit1.Name = "TextEdit1"
        Me.TextEdit1.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextEdit1.Properties.Appearance.Options.UseFont = True
        Me.TextEdit1.Properties.Appearance.Options.UseTextOptions = True
        Me.TextEdit1.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.TextEdit1.Properties.ReadOnly = True
        Me.TextEdit1.Size = New System.Drawing.Size(186, 20)
        Me.TextEdit1.TabIndex = 5
        '
        'TextEdit2
        '
        Me.TextEdit2.EditValue = "Tipo de Ordenación:"
        Me.TextEdit2.Location = New System.Drawing.Point(33, 50)
        Me.TextEdit2.MenuManager = Me.RibbonControl
        Me.TextEdit2.Name = "TextEdit2"
        Me.TextEdit2.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextEdit2.Properties.Appearance.ForeColor = System.Drawing.Color.Red
        Me.TextEdit2.Properties.Appearance.Options.UseFont = True
        Me.TextEdit2.Properties.Appearance.Options.UseForeColor = True
        Me.TextEdit2.Properties.Appearance.Options.UseTextOptions = True
        Me.TextEdit2.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.TextEdit2.Properties.ReadOnly = True
        Me.TextEdit2.Size = New System.Drawing.Size(186, 20)
        Me.TextEdit2.TabIndex = 6
        '
        'btnCancelar
        '
        Me.btnCancelar.Location = New System.Drawing.Point(395, 94)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(100, 23)
        Me.btnCancelar.TabIndex = 7
        Me.btnCancelar.Text = "Cancelar"
        '
        'xINP04001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(538, 231)
        Me.Name = "xINP04001"
        Me.Text = "Selección de Filtros  para Reporte Previo"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtGrupo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOrdenacion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnRbnAceptar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents rpgOpciones As DevExpress.XtraBars.Ribbon.RibbonPageCategory
    Friend WithEvents pageOpciones As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents pagegrpOpciones As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents btnAceptar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txtOrdenacion As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents txtGrupo As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents TextEdit2 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEdit1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnCancelar As DevExpress.XtraEditors.SimpleButton
End Class

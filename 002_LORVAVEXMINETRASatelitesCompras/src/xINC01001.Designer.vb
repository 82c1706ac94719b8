<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xINC01001
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.txtDescripcion = New DevExpress.XtraEditors.TextEdit()
        Me.txtProyecto = New DevExpress.XtraEditors.TextEdit()
        Me.txtEntradaTraspaso = New DevExpress.XtraEditors.TextEdit()
        Me.btnNuevo = New DevExpress.XtraEditors.SimpleButton()
        Me.btnGuardar = New DevExpress.XtraEditors.SimpleButton()
        Me.grdAlmacenes = New System.Windows.Forms.DataGridView()
        CType(Me.grdAlmacenes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.grdAlmacenes)
        Me.ClientPanel.Controls.Add(Me.btnGuardar)
        Me.ClientPanel.Controls.Add(Me.btnNuevo)
        Me.ClientPanel.Controls.Add(Me.txtEntradaTraspaso)
        Me.ClientPanel.Controls.Add(Me.txtProyecto)
        Me.ClientPanel.Controls.Add(Me.txtDescripcion)
        Me.ClientPanel.Controls.Add(Me.LabelControl3)
        Me.ClientPanel.Controls.Add(Me.LabelControl2)
        Me.ClientPanel.Controls.Add(Me.LabelControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 27)
        Me.ClientPanel.Size = New System.Drawing.Size(600, 400)
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(12, 15)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(110, 13)
        Me.LabelControl1.Text = "Descripción:"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(12, 41)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(110, 13)
        Me.LabelControl2.Text = "Proyecto (folio):"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(12, 67)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(110, 13)
        Me.LabelControl3.Text = "Entrada por traspaso:"
        '
        'txtDescripcion
        '
        Me.txtDescripcion.Location = New System.Drawing.Point(128, 12)
        Me.txtDescripcion.Name = "txtDescripcion"
        Me.txtDescripcion.Size = New System.Drawing.Size(250, 20)
        Me.txtDescripcion.TabIndex = 0
        '
        'txtProyecto
        '
        Me.txtProyecto.Location = New System.Drawing.Point(128, 38)
        Me.txtProyecto.Name = "txtProyecto"
        Me.txtProyecto.Size = New System.Drawing.Size(100, 20)
        Me.txtProyecto.TabIndex = 1
        '
        'txtEntradaTraspaso
        '
        Me.txtEntradaTraspaso.Location = New System.Drawing.Point(128, 64)
        Me.txtEntradaTraspaso.Name = "txtEntradaTraspaso"
        Me.txtEntradaTraspaso.Size = New System.Drawing.Size(100, 20)
        Me.txtEntradaTraspaso.TabIndex = 2
        '
        'btnNuevo
        '
        Me.btnNuevo.Location = New System.Drawing.Point(420, 10)
        Me.btnNuevo.Name = "btnNuevo"
        Me.btnNuevo.Size = New System.Drawing.Size(100, 23)
        Me.btnNuevo.TabIndex = 3
        Me.btnNuevo.Text = "Nuevo"
        '
        'btnGuardar
        '
        Me.btnGuardar.Location = New System.Drawing.Point(420, 38)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(100, 23)
        Me.btnGuardar.TabIndex = 4
        Me.btnGuardar.Text = "Guardar"
        '
        'grdAlmacenes
        '
        Me.grdAlmacenes.AllowUserToAddRows = False
        Me.grdAlmacenes.AllowUserToDeleteRows = False
        Me.grdAlmacenes.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdAlmacenes.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grdAlmacenes.Location = New System.Drawing.Point(0, 96)
        Me.grdAlmacenes.MultiSelect = False
        Me.grdAlmacenes.Name = "grdAlmacenes"
        Me.grdAlmacenes.ReadOnly = True
        Me.grdAlmacenes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdAlmacenes.Size = New System.Drawing.Size(600, 304)
        Me.grdAlmacenes.TabIndex = 5
        '
        'xINC01001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 458)
        Me.Name = "xINC01001"
        Me.Text = "Almacenes"
        CType(Me.grdAlmacenes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        Me.ClientPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtDescripcion As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtProyecto As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtEntradaTraspaso As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnNuevo As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnGuardar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grdAlmacenes As System.Windows.Forms.DataGridView
End Class

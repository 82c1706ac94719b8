<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xINC100010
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
        Me.pgrConfiguracion = New System.Windows.Forms.PropertyGrid()
        Me.btnGuardar = New DevExpress.XtraEditors.SimpleButton()
        Me.ClientPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.btnGuardar)
        Me.ClientPanel.Controls.Add(Me.pgrConfiguracion)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 27)
        Me.ClientPanel.Size = New System.Drawing.Size(500, 500)
        '
        'pgrConfiguracion
        '
        Me.pgrConfiguracion.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pgrConfiguracion.Location = New System.Drawing.Point(0, 0)
        Me.pgrConfiguracion.Name = "pgrConfiguracion"
        Me.pgrConfiguracion.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.pgrConfiguracion.Size = New System.Drawing.Size(500, 460)
        Me.pgrConfiguracion.TabIndex = 0
        Me.pgrConfiguracion.ToolbarVisible = False
        '
        'btnGuardar
        '
        Me.btnGuardar.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnGuardar.Location = New System.Drawing.Point(388, 468)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(100, 25)
        Me.btnGuardar.TabIndex = 1
        Me.btnGuardar.Text = "Guardar"
        '
        'xINC100010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(500, 558)
        Me.Name = "xINC100010"
        Me.Text = "Asistente de configuracion Inicial"
        Me.ClientPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pgrConfiguracion As System.Windows.Forms.PropertyGrid
    Friend WithEvents btnGuardar As DevExpress.XtraEditors.SimpleButton
End Class

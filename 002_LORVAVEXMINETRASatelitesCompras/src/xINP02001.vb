' Drives the end-of-day close from a single form. On load it reads the general configuration
' record matched by "num_doc=1" and puts its fhaSistema date into DateEdit1. The button later
' hands whatever date DateEdit1 holds to CierreDia, reports completion and closes the form.
Imports LORVAVEX.MINETRA.Satelites.InventCore


Public Class xINP02001
    Private Sub xINP02001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ConfigMGR As New InventCore.BusinessLayer.CLS_ConfigGeneralBAL
        Dim configEntity As Satelites.InventCore.EntityObjects.CLS_ConfigGeneralInfo
        configEntity = ConfigMGR.GetEntityObject("num_doc=1")

        ' The close runs for the stored system date rather than the machine clock, unless that
        ' date is changed in the editor first.
        Me.DateEdit1.DateTime = configEntity.fhaSistema

    End Sub

    Private Sub SimpleButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButton1.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Disabled so a second click cannot start another close while CierreDia runs; it is
            ' not re-enabled, and the form closes below once CierreDia completes.
            SimpleButton1.Enabled = False
            Dim blRep As New InventCore.BusinessLayer.CLS_BasicReportBAL
            blRep.CierreDia(DateEdit1.DateTime)
            Me.Cursor = Cursors.Default
            MessageBox.Show("Proceso Terminado.", "Cierre Terminado", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Me.Close()
        Finally
            ' Runs whether or not CierreDia throws; with no Catch, an exception still leaves this
            ' handler once the cursor is restored.
            Me.Cursor = Cursors.Default
        End Try


    End Sub

    Private Sub LabelControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelControl1.Click

    End Sub

    Private Sub DateEdit1_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateEdit1.EditValueChanged

    End Sub

    Private Sub ClientPanel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ClientPanel.Paint

    End Sub
End Class

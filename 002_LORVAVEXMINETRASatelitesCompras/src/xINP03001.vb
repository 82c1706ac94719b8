' Opens the working day. The pattern matches the close form: on load the date comes from the same
' configuration record, and the button passes DateEdit1's date to AperturaDia, reports completion
' and closes.
Imports LORVAVEX.MINETRA.Satelites.InventCore

Public Class xINP03001
    Private Sub xINP03001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ConfigMGR As New InventCore.BusinessLayer.CLS_ConfigGeneralBAL
        Dim configEntity As Satelites.InventCore.EntityObjects.CLS_ConfigGeneralInfo
        configEntity = ConfigMGR.GetEntityObject("num_doc=1")
        Me.DateEdit1.DateTime = configEntity.fhaSistema

    End Sub

    Private Sub SimpleButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButton1.Click
        Dim blRep As New InventCore.BusinessLayer.CLS_BasicReportBAL
        ' Runs with no wait cursor, disabled button or Finally around it.
        blRep.AperturaDia(DateEdit1.DateTime)
        MessageBox.Show("Proceso Terminado.", "Apertura Terminada", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Close()

    End Sub

End Class

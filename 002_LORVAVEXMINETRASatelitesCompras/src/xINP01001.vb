' Recalculates stock as of a chosen date, defaulting to the configured system date, then runs a
' stored report and closes.
Imports LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects

Public Class xINP01001

    Private Sub xINP01001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mBusines As New CLS_ConfigGeneralBAL
        Dim mObjectInfo As LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects.CLS_ConfigGeneralInfo
        ' Filter num_doc=1 picks the configuration record that supplies the default date.
        mObjectInfo = mBusines.GetEntityObject("num_doc=1")
        DateEdit1.DateTime = mObjectInfo.fhaSistema
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim mBusiness As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_BasicReportBAL

        Button1.Text = "Procesando..."
        Button1.Enabled = False
        ' Lets the new caption and disabled state paint before the blocking recalculation.
        Application.DoEvents()
        mBusiness.RecalculoExistencias(DateEdit1.DateTime)

        Dim mReport As New LORVAVEX.MINETRA.WinForms.eBook.CLS_Report
        Dim mBus As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        ' Runs only after the recalculation returns, with an empty parameter list.
        mReport.PerformReport(mBus.GetId("inv_ArticulosNegativos"), New ArrayList, 0)

        Me.Close()
    End Sub
End Class

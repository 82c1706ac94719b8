Imports LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects

''' <summary>
''' Asistente de configuracion Inicial: muestra los campos de la configuración general del
''' inventario (INV_Config_General, registro num_doc=1) y los guarda; si aún no hay registro, lo da
''' de alta.
''' </summary>
Public Class xINC100010
    Dim balConfig As New CLS_ConfigGeneralBAL

    Private Sub xINC100010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        pgrConfiguracion.SelectedObject = balConfig.GetEntityObject("num_doc=1")
    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        Try
            balConfig.Save(CType(pgrConfiguracion.SelectedObject, CLS_ConfigGeneralInfo))
            MessageBox.Show("Configuración guardada.", "Asistente de configuracion Inicial", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Catch ex As Exception
            MessageBox.Show("xINC100010.Guardar: " & ex.Message)
        End Try
    End Sub

End Class

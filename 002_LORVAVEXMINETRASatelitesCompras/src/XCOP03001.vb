Imports LORVAVEX.MINETRA.Satelites.ComprasCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects
Imports DevExpress.Utils.Menu
Public Class XCOP03001

    ''' <summary>
    ''' Starts on the system date of the num_doc=1 settings record.
    ''' </summary>
    Private Sub xINCO3001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Carga de la fecha desde la tabla ConfigGeneral

        ' 1. Llamo a la capa de datos y me traigo la configuración
        Dim obj As CLS_ConfigGeneralInfo = New CLS_ConfigGeneralBAL().GetEntityObject("num_doc=1")

        ' 2. Paso la fecha al control de fecha.
        Me.DateEdit1.DateTime = obj.fhaSistema

    End Sub


    ''' <summary>
    ''' Same order as the closing window: the message and the close only follow a normal return from
    ''' AperturaDiaCOM, and an exception skips both.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        ' Creo la capa de negocios
        Dim biz As New CLS_BasicReportBAL()

        ' Le paso la fecha
        biz.AperturaDiaCOM(Me.DateEdit1.DateTime)

        ' Todo listo
        MessageBox.Show("Proceso Terminado.", "Apertura de Compras Terminada", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' Me cierro
        Me.Close()

    End Sub


End Class

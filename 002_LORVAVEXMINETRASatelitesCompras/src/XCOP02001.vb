Imports LORVAVEX.MINETRA.Satelites.ComprasCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects
Imports DevExpress.Utils.Menu
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Public Class XCOP02001


    ''' <summary>
    ''' The date comes from the general settings record picked by num_doc=1, so the picker opens on
    ''' the system date and not on the machine's clock date.
    ''' </summary>
    Private Sub xCOP02001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Carga de la fecha desde la tabla ConfigGeneral

        ' 1. Llamo a la capa de datos y me traigo la configuración
        Dim obj As CLS_ConfigGeneralInfo = New CLS_ConfigGeneralBAL().GetEntityObject("num_doc=1")

        ' 2. Paso la fecha al control de fecha.
        Me.DateEdit1.DateTime = obj.fhaSistema

    End Sub

    ''' <summary>
    ''' Lists every active connection with its start time and closes the window when at least one
    ''' exists; an empty or Nothing list leaves it open.
    ''' </summary>
    Private Sub LoadActiveUsers()
        ' Verificando las conexiones de usuario
        Dim lista As Generic.List(Of CLS_ActiveUsersEntity) = Nothing ' Declaro la lista
        lista = New List(Of CLS_ActiveUsersEntity)

        ' Voy por la lista de conexiones activas
        lista = New CLS_ActiveUsersBAL().GetEntityObjects
        If lista IsNot Nothing AndAlso lista.Count > 0 Then
            ' Como hay más de uno, me muestro como una lista de usuarios conectados
            Dim sb As New System.Text.StringBuilder
            With sb
                .AppendLine("Usuarios conectados :")
                For Each user As CLS_ActiveUsersEntity In lista
                    .AppendLine(String.Format("Usuario: {0}   Hora de conexión: {1}", user.UsuarioActivo, user.FechaDeInicio))
                Next
            End With
            ' Muestro el mensaje
            MsgBox(sb.ToString())
            ' Cierro la ventana
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' The closing runs on the UI thread with no handler here, so the message and the close only
    ''' happen once CierreDiaCOM returns; if it throws, neither runs.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click

        ' Creo la capa de negocios
        Dim biz As New CLS_BasicReportBAL()

        ' Le paso la fecha
        biz.CierreDiaCOM(Me.DateEdit1.DateTime)

        ' Todo listo
        MessageBox.Show("Proceso Terminado.", "Cierre de Compras Terminado", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' Cierro la ventana
        Me.Close()
    End Sub

    Private Sub LabelControl1_Click(sender As Object, e As EventArgs) Handles LabelControl1.Click

    End Sub
    Private Sub DateEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles DateEdit1.EditValueChanged

    End Sub

    Private Sub ClientPanel_Paint(sender As Object, e As PaintEventArgs) Handles ClientPanel.Paint

    End Sub
End Class

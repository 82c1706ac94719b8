Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects

Public Class DocumentStatusChangeForm
    Dim balTipoDocumento As New CLS_TipoDocumentoBAL
    Dim balDocumento As New CLS_DocumentoGeneralBAL
    Dim balEstatus As New CLS_EstatusBAL
    ''' <summary>
    ''' This is kept at form level because the click handler needs the changed document's date after
    ''' CambiaEstatus returns.
    ''' </summary>
    Dim DocumentoCambiado As New CLS_DocumentoGeneralInfo
    Private Sub xINP01001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim configBAL As New CLS_ConfigGeneralBAL
        'Aquí se llenan los tipos de documento
        CargarTiposDocumento()
        CargarEstados()


    End Sub

    Private Sub CargarTiposDocumento()
        Dim ListaTipoDocumento As List(Of CLS_TipoDocumentoInfo) = balTipoDocumento.GetTipoDocumento

        cmbTipoDocumento.ValueMember = "TipodeDocumento"
        cmbTipoDocumento.DisplayMember = "Nombre"
        cmbTipoDocumento.DataSource = ListaTipoDocumento

    End Sub

    'Carga los documentos según el tipo de filtro
    Private Sub CargarDocumentos()
        Dim configBAL As New CLS_ConfigGeneralBAL
        Dim configDAL As New CLS_ConfigGeneralInfo

        'Modificación del 07/10/18
        'Se hizó esta modificación porque el DataGridView estaba mostrando documentos de años o meses anteriores al seleccionado al momento
        'de filtrar por tipo de documento.

        Dim MesDeHoy As String = ""
        Dim AñoDeHoy As String = ""

        configDAL = configBAL.GetEntityObject("num_doc=1")
        ' Without the general configuration row the grid is left as it was.
        If configDAL IsNot Nothing Then
            Dim tipDocBal As New CLS_TipoDocumentoBAL
            Dim TipoDocumento As New CLS_TipoDocumentoInfo
            Dim listaDocs As List(Of CLS_DocumentoGeneralInfo)
            ' Single quotes in the type name are doubled so the name can be embedded in the filter
            ' text.
            TipoDocumento = tipDocBal.GetEntityObject("Nombre = '" & Replace(cmbTipoDocumento.Text, "'", "''") & "' ")

            'Modificación del 07/10/18
            'Se cambió la forma en que se obtienen y procesan las fechas, haciendolo en una cadena de texto año-mes-dia para que la fecha de 
            'hoy coincida con ese formato y poder comparar de forma corecta en la consulta sql
            AñoDeHoy = configDAL.fhaSistema.Year.ToString
            MesDeHoy = configDAL.fhaSistema.Month.ToString
            Dim DiaDeHoy As String = configDAL.fhaSistema.Day
            ' Month and day are not zero-padded. For example, 5 July 2018 gives "2018-7-5
            ' 00:00:00.000".
            Dim FechaDeHoy As String = AñoDeHoy & "-" & MesDeHoy & "-" & DiaDeHoy & " " & "00:00:00.000"

            'Modificado en 5/9/2017 para que se traigan únicamente los documentos de la fecha del sistema
            Dim FechaMañana As New Date
            FechaMañana = configDAL.fhaSistema
            ' AddDays rolls over month and year. For example, 31/12/2018 gives a next day of
            ' "2019-1-1", so the filter covers exactly the system date.
            FechaMañana = FechaMañana.AddDays(1)
            Dim UnDiaMasMañana As String = FechaMañana.Year.ToString & "-" & FechaMañana.Month.ToString & "-" & FechaMañana.Day.ToString & " " & "00:00:00.000"

            ' The range is half-open: from midnight of the system date up to, but not including,
            ' midnight of the next day.
            listaDocs = balDocumento.GetDoxumentosXFiltro("TipodeDocumento = " & TipoDocumento.TipodeDocumento & " and FechaDocumento >= '" & FechaDeHoy & "' and FechaDocumento < '" & UnDiaMasMañana & "'")
            grdDocumentosGenerales.DataSource = listaDocs
        End If
    End Sub

    Private Sub CargarEstados()
        Dim ListaStatus As List(Of CLS_EstatusInfo) = balEstatus.GetEstatus

        cmbStatus.DataSource = ListaStatus
        cmbStatus.ValueMember = "Clave"
        cmbStatus.DisplayMember = "Descripcion"

    End Sub

    ''' <summary>
    ''' Returns 0 when the status is unchanged; otherwise it returns the result of saving the
    ''' document.
    ''' </summary>
    Private Function CambiaEstatus() As Integer
        'Creo los objetos necesarios
        Dim tipDocBal As New CLS_TipoDocumentoBAL
        Dim TipoDocumento As New CLS_TipoDocumentoInfo
        Dim TipoDocOD As New CLS_TipoDocumentoInfo
        Dim DocGeneral As New CLS_DocumentoGeneralInfo
        Dim NumFolioModificado As String = ""
        Dim NumFolioEliminado As String = ""
        Dim FolioNuevoTipoDoc As String = ""
        Dim NumDocEliminado As String = ""
        Dim bandODProcesado As Boolean = False
        Dim IdEliminado As Double = 0
        Dim resultado As Integer
        'Obtengo el documento a cambiar
        IdEliminado = grdDocumentosGenerales.CurrentRow.Cells("Id").Value.ToString
        DocumentoCambiado = balDocumento.GetEntityObject("NUM_DOC = " & IdEliminado)
        Dim estatusviejo As String = DocumentoCambiado.Estatus
        ' The caller only restores the button when a nonzero result comes back, so this path
        ' re-enables the button itself before returning 0.
        If estatusviejo = cmbStatus.SelectedValue.ToString Then
            Button1.Text = "Cambiar Estado de Documento"
            Button1.Enabled = True
            MsgBox("No se puede cambiar el Estatus, porque es el mismo.")
            Return 0
        Else
            DocumentoCambiado.Estatus = cmbStatus.SelectedValue.ToString

            'Si el documento a cambiar es una ODP hay que ajustar el next folio del tipo de documento para que no incremente el folio que se tiene grabado.
            Dim cfgg As New CLS_ConfigGeneralBAL
            Dim ConfigDoc As New CLS_ConfigGeneralInfo
            ConfigDoc = cfgg.GetEntityObject("NUM_DOC=1")
            Dim ID_OC As String = ""


            ID_OC = "6"
            If ConfigDoc.ID_EDI = grdDocumentosGenerales.CurrentRow.Cells("TipodeDocumento").Value.ToString Then
                bandODProcesado = True
                Dim FolioODProcesada As CLS_DocumentoGeneralInfo = balDocumento.GetEntityObject("TipodeDocumento=" & ID_OC & " and REF1='" & IdEliminado & "' and num_doc>0")

                TipoDocOD = tipDocBal.GetEntityObject("num_doc>0 and TipodeDocumento=" & ID_OC & "")
                NumFolioModificado = FolioODProcesada.Documento
                FolioNuevoTipoDoc = TipoDocOD.NextFolio
                ' While this document's status is saved, the purchase-order type's next folio is
                ' set to the folio of the order whose REF1 is this document's Id. The original
                ' value is put back after the save.
                TipoDocOD.NextFolio = NumFolioModificado
                tipDocBal.Save(TipoDocOD)
            End If

            'Proceso para cambiar el Estatus del Documento
            TipoDocumento = tipDocBal.GetEntityObject("TipodeDocumento=" & grdDocumentosGenerales.CurrentRow.Cells("TipodeDocumento").Value.ToString)
            NumFolioModificado = TipoDocumento.NextFolio
            NumFolioEliminado = grdDocumentosGenerales.CurrentRow.Cells("Documento").Value.ToString
            'Cambio el folio del documento segun la BD
            TipoDocumento.NextFolio = NumFolioEliminado
            tipDocBal.Save(TipoDocumento)
            'Guardo el documento con su nuevo estatus
            resultado = balDocumento.Save(DocumentoCambiado)

            'Reasigno su folio al tipo de documento
            TipoDocumento.NextFolio = NumFolioModificado
            tipDocBal.Save(TipoDocumento)

            ' This restore has to come after the document save, in the reverse order of the
            ' changes above.
            If bandODProcesado = True Then 'Era una ODP la que se procesó, entonces hay que volver a poner el next folio correspondiente.
                'Dejo como estaba el next folio de la Orden de Compra
                TipoDocOD.NextFolio = FolioNuevoTipoDoc
                tipDocBal.Save(TipoDocOD)
            End If

            'Recálculo de Faltantes
            If estatusviejo <> "C" Then
                'Si el estatus viejo no era "C", pues ya aumenta el faltante de la O.P en el costado de Compras.
                If cmbStatus.SelectedValue.ToString = "C" Then
                    ' Moving into "C" adds each quantity on this document back to the matching
                    ' order line's CantFaltante. A code that appears on several lines adds every
                    ' one of them.
                    If DocumentoCambiado.OrdendeCompra <> "" Then
                        Dim BookDAL As CLS_BookInfo
                        Dim dalBook As New CLS_Book
                        BookDAL = dalBook.GetBook("COM_DocumentoGeneral")
                        Dim encabezado As String = ""
                        encabezado = BookDAL.HeaderTableName
                        If encabezado <> ("") Or encabezado IsNot String.Empty Then
                            Dim bal As New ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL
                            Dim dal As New ComprasCore.EntityObjects.CLS_DocumentoGeneralInfo
                            dal = bal.GetEntityObject("Documento='" & Replace(DocumentoCambiado.OrdendeCompra, "'", "''") & "' and TipodeDocumento=(select top(1) ID_OC from COM_Config_GeneralENC where num_doc > 0)")

                            ' If no order with that folio and type is found, pending quantities
                            ' are left unchanged.
                            If dal IsNot Nothing Then
                                Dim bandera As Integer = 0 'Para ver si ya acabé de cargar los faltantes
                                For i = 0 To dal.Detalle.Count - 1
                                    For Each objeto In DocumentoCambiado.Detalle
                                        If dal.Detalle(i).Codigo = objeto.Codigo Then
                                            'Aumento la cantidad faltante por surtir en la ODP
                                            dal.Detalle(i).CantFaltante = dal.Detalle(i).CantFaltante + objeto.Cantidad
                                        End If
                                    Next
                                    ' A line counts as fully pending when CantFaltante equals
                                    ' Cantidad again. For example, Cantidad 10 with CantFaltante
                                    ' 4, plus 6 from this document, gives 10, so the line counts.
                                    If dal.Detalle(i).CantFaltante = dal.Detalle(i).Cantidad Then
                                        bandera += 1
                                    End If
                                Next

                                ' If every line is fully pending, the order goes back to "N". An
                                ' order with no lines also gives 0 = 0 and becomes "N".
                                If bandera = dal.Detalle.Count Then
                                    dal.Estatus = "N" 'Estatus de Nuevo
                                Else
                                    dal.Estatus = "F" 'Estatus de Surtida Parcialmente
                                End If

                                bal.Save(dal)
                            End If
                        End If
                    End If
                End If
            ElseIf estatusviejo = "C" Then
                If cmbStatus.SelectedValue.ToString <> "C" Then
                    ' Leaving "C" takes the quantities off the order's pending amounts again.
                    If DocumentoCambiado.OrdendeCompra <> "" Then
                        Dim BookDAL As CLS_BookInfo
                        Dim dalBook As New CLS_Book
                        BookDAL = dalBook.GetBook("COM_DocumentoGeneral")
                        Dim encabezado As String = ""
                        encabezado = BookDAL.HeaderTableName
                        If encabezado <> ("") Or encabezado IsNot String.Empty Then

                            Dim bal As New ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL
                            Dim dal As New ComprasCore.EntityObjects.CLS_DocumentoGeneralInfo
                            dal = bal.GetEntityObject("Documento='" & Replace(DocumentoCambiado.OrdendeCompra, "'", "''") & "' and TipodeDocumento=(select top(1) ID_OC from COM_Config_GeneralENC where num_doc > 0)")

                            If dal IsNot Nothing Then
                                Dim bandera As Integer = 0
                                For i = 0 To dal.Detalle.Count - 1
                                    For Each objeto In DocumentoCambiado.Detalle
                                        If dal.Detalle(i).Codigo = objeto.Codigo Then
                                            'Disminuyo la cantidad faltante por surtir en la ODP
                                            dal.Detalle(i).CantFaltante = dal.Detalle(i).CantFaltante - objeto.Cantidad
                                        End If
                                    Next

                                    ' Only an exact zero counts as fully supplied. For example, 6
                                    ' - 6 counts, but 4 - 6 = -2 does not.
                                    If dal.Detalle(i).CantFaltante = 0 Then
                                        bandera += 1
                                    End If
                                Next

                                ' An order with no lines also ends up "A" here.
                                If bandera = dal.Detalle.Count Then
                                    dal.Estatus = "A"
                                Else
                                    dal.Estatus = "F" 'Estatus de Surtida Parcialmente
                                End If

                                bal.Save(dal)
                            End If
                        End If
                    End If
                End If
            End If

            Return resultado
        End If


    End Function

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        If grdDocumentosGenerales.CurrentRow IsNot Nothing Then
            Button1.Enabled = False
            Button1.Text = "Procesando... Cambiando Estatus"
            ' This lets the disabled button and its new text repaint before the long-running work
            ' starts.
            Application.DoEvents()
            Try
                ' Stock recalculation and the negative-stock report only run when CambiaEstatus
                ' returned nonzero.
                If CambiaEstatus() <> 0 Then
                    'Recálculo de Existencias del documento cambiado
                    Button1.Text = "Procesando... Recálculo"
                    Dim combal As New CLS_BasicReportBAL
                    ' Stock is recalculated from the changed document's date.
                    combal.RecalculoExistencias(DocumentoCambiado.FechaDocumento)

                    Dim repo As New WinForms.eBook.CLS_Report
                    Dim bal As New CLS_ReportBAL
                    repo.PerformReport(bal.GetId("inv_ArticulosNegativos"), New ArrayList, 0)
                    MsgBox("Se ha finalizado el proceso de cambio de Estatus y de Recálculo exitosamente")
                    Button1.Text = "Cambiar Estado de Documento"
                    Button1.Enabled = True
                    CargarDocumentos()
                End If
            Catch ex As Exception
                MsgBox("Error en DocumentStatusChangeForm: " & ex.Message)
                Button1.Text = "Cambiar Estado de Documento"
                Button1.Enabled = True
            End Try
        Else
            MsgBox("No ha Seleccionado un documento")
        End If
    End Sub

    ''' <summary>
    ''' This event also fires when the combo's DataSource is first bound, so the grid is filled on
    ''' load.
    ''' </summary>
    Private Sub cmbTipoDocumento_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTipoDocumento.SelectedIndexChanged
        CargarDocumentos()
    End Sub

End Class

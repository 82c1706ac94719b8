' Windows form for stock replenishment: the user picks a group key and an ordering key, typed or
' chosen from lookup dialogs filled from eBook catalog tables, then Aceptar shows the
' replenishment report and offers to turn the same data into a purchase requisition (RC). The two
' text boxes are the only state shared, since the report and the stored procedure both read them.
' Building the RC crosses databases: the procedure runs on the system connection, the inventory
' general configuration names a purchasing project, the license service supplies that project's
' database credentials, and the requisition is saved there. GenerarRC closes the form only after a
' successful save.
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Public Class xINP04001

    ''' <summary>
    ''' Resolves the INV_GRUPOS book to its header table, lists every row with num_doc above zero in
    ''' a help dialog showing Clave and Descripcion, and copies the chosen Clave into txtGrupo.
    ''' </summary>
    Private Sub Grupos_Help(ByVal sender)
        Try
            SetProgramMessage("Obteniendo la ayuda de Agrupaciones")
            Dim AgrupacionBAL As New CLS_GrupoArticuloBAL
            Dim tableName As String = New CLS_Book().GetBook("INV_GRUPOS").HeaderTableName
            ' When the book has no header table name the lookup ends silently, with no dialog and
            ' no message.
            If tableName <> "" AndAlso tableName <> String.Empty Then
                Dim Sql As String = "select * from " & tableName & " where num_doc > 0 "
                Dim dt As New DataTable
                Dim selectedRow As DataRow = Funciones.ayudaF4x_(SqlHelper.ExecuteDatatable(Sql, CONFIG.SystemConnectionString),
                                                                 "", "Ayuda de Agrupaciones", "Clave", "Clave",
                                                                 "Descripcion", "Descripción", "", "", "", "")
                ' A Nothing row means the dialog closed without a choice, so the text box keeps
                ' what it had.
                If Not selectedRow Is Nothing Then
                    txtGrupo.Text = selectedRow("Clave")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Grupos_Help: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same lookup as Grupos_Help but over the INV_TIPOORDENACION book, filling txtOrdenacion.
    ''' </summary>
    Private Sub Ordenacion_Help(ByVal sender)
        Try
            SetProgramMessage("Obteniendo la ayuda de Tipos de Ordenación")
            Dim tableName As String = New CLS_Book().GetBook("INV_TIPOORDENACION").HeaderTableName
            If tableName <> "" AndAlso tableName <> String.Empty Then
                Dim Sql As String = "select * from " & tableName & " where num_doc > 0 "
                Dim dt As New DataTable
                Dim selectedRow As DataRow = Funciones.ayudaF4x_(SqlHelper.ExecuteDatatable(Sql, CONFIG.SystemConnectionString),
                                                                 "", "Ayuda de Agrupaciones", "Clave", "Clave",
                                                                 "Descripcion", "Descripción", "", "", "", "")
                If Not selectedRow Is Nothing Then
                    txtOrdenacion.Text = selectedRow("Clave")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Ordenacion_Help: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each lookup opens three ways: the editor button, a double click, or F4 in the key-down
    ''' handlers below.
    ''' </summary>
    Private Sub txtGrupo_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles txtGrupo.ButtonClick
        Grupos_Help(sender)
    End Sub

    Private Sub txtOrdenacion_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles txtOrdenacion.ButtonClick
        Ordenacion_Help(sender)
    End Sub

    Private Sub txtGrupo_DoubleClick(sender As Object, e As EventArgs) Handles txtGrupo.DoubleClick
        Grupos_Help(sender)
    End Sub

    Private Sub txtOrdenacion_DoubleClick(sender As Object, e As EventArgs) Handles txtOrdenacion.DoubleClick
        Ordenacion_Help(sender)
    End Sub

    Private Sub txtOrdenacion_KeyDown(sender As Object, e As KeyEventArgs) Handles txtOrdenacion.KeyDown
        If e.KeyCode = Keys.F4 Then
            Ordenacion_Help(sender)
        End If
    End Sub

    Private Sub txtGrupo_KeyDown(sender As Object, e As KeyEventArgs) Handles txtGrupo.KeyDown
        If e.KeyCode = Keys.F4 Then
            Grupos_Help(sender)
        End If
    End Sub

    ''' <summary>
    ''' Clears the status text that the help routines set, so it does not linger once focus moves
    ''' on.
    ''' </summary>
    Private Sub txtGrupo_Leave(sender As Object, e As EventArgs) Handles txtGrupo.Leave
        Me.SetProgramMessage("")
    End Sub

    Private Sub txtOrdenacion_Leave(sender As Object, e As EventArgs) Handles txtOrdenacion.Leave
        Me.SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' The report runs first so the user sees the data before GenerarRC asks whether to turn it
    ''' into a requisition.
    ''' </summary>
    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        MostrarReporte()
        GenerarRC()
    End Sub

    ''' <summary>
    ''' Passes the two keys as a positional list, group first then ordering, to the report
    ''' registered as inv_ReposicionStock.
    ''' </summary>
    Sub MostrarReporte()
        Dim depBAL As New InventCore.BusinessLayer.CLS_BasicReportBAL
        Dim rptViewer As New CLS_Report
        Dim rptBAL As New CLS_ReportBAL
        Dim _PerformReportParameters As New ArrayList
        _PerformReportParameters.Add(txtGrupo.Text)
        _PerformReportParameters.Add(txtOrdenacion.Text)
        rptViewer.PerformReport(rptBAL.GetId("inv_ReposicionStock"), _PerformReportParameters, 0)
    End Sub

    Sub GenerarRC()
        Try

            'Este es el proceso para generar una Reposición de Stock (Una RC)
            If MessageBox.Show("¿Desea generar Requisición para Compra con los datos mostrados?",
                               "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                'Los datos para armar los documentos de la RC
                Dim DatosDoctos As New DataSet
                Dim DatosTable As New DataTable

                'Los parametros a los que espera el SP
                Dim parameters As New Hashtable
                ' The same two keys feed the stored procedure, so the requisition lines match the
                ' rows the report just showed.
                parameters.Add("@CVEGRP", txtGrupo.Text)
                parameters.Add("@ORDENARX", txtOrdenacion.Text)
                DatosTable = SqlHelper.GetTableFromStoredProcedure("sp_MaximosyMinimos1", parameters, CONFIG.SystemConnectionString)
                Dim ConfigGeneralInvent As New Satelites.InventCore.EntityObjects.CLS_ConfigGeneralInfo
                ' Reads the inventory configuration row num_doc = 1 on the system connection;
                ' without it, or with an empty purchasing project id, the user is told no project
                ' is configured.
                ConfigGeneralInvent = New Satelites.InventCore.BusinessLayer.CLS_ConfigGeneralBAL().GetEntityObject("num_doc = 1")
                If Not ConfigGeneralInvent Is Nothing AndAlso ConfigGeneralInvent.IdProyectoCompras <> "" Then
                    'Obtener los datos del proyecto de compras, configurado en el catalogo de config general de inventarios
                    Dim proxy As New CLS_LicenseServiceProxy
                    proxy.LicenseServiceActive()
                    ' The project record supplies server, user, password and database; every later
                    ' purchasing read and the save use the resulting dbConString.
                    Dim oProyecto As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = proxy.GetProject(ConfigGeneralInvent.IdProyectoCompras)
                    'Conectar con la base de datos que corresponde al proyecto de compras
                    Dim dbConString As String = SqlHelper.BuildSQLConnectionString(oProyecto.EbookServer, oProyecto.EbookUser, oProyecto.EbookPassword, oProyecto.EbookDatabase)
                    ' An empty header table name for COM_DOCUMENTOGENERAL in the project database
                    ' means the purchasing module is absent there, which leads to the message
                    ' below.
                    Dim TableNameCompras As String = CoreFoundation.eBook.DataLayer.Functions.GetHeaderTableName("COM_DOCUMENTOGENERAL", dbConString)
                    If TableNameCompras <> "" AndAlso TableNameCompras <> String.Empty Then
                        Dim ConfigGeneralCompras As New Satelites.ComprasCore.EntityObjects.CLS_ConfigGeneralInfo
                        ConfigGeneralCompras = New Satelites.ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL().GetEntityObject("num_doc = 1", dbConString)

                        ' If the purchasing configuration row is missing, the routine ends without
                        ' any message and the form stays open.
                        If Not ConfigGeneralCompras Is Nothing Then
                            'Obtener el tipo de documento de la RC
                            Dim numDoctoOrigen As String = ConfigGeneralCompras.ID_RC
                            'Armar los documentos tanto el maestro como el detalle
                            'Llenar el detalle
                            'Los campos que marca el reporte
                            Dim mDocumento As New Satelites.ComprasCore.EntityObjects.CLS_DocumentoGeneralInfo
                            Dim oRC As New Satelites.ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL
                            ' One detail line per procedure row; with no rows the document is
                            ' still saved, with an empty detail.
                            For Each Row As DataRow In DatosTable.Rows
                                Dim mDetalle As New Satelites.ComprasCore.EntityObjects.CLS_DocumentoGeneralDETInfo
                                ' Null columns fall back to 0 or empty text, e.g. FOLIO null,
                                ' SOLICITAR 12.5 and CLAVE ARTICULO A1 give Cantidad 12.5, Codigo
                                ' A1 and no tax lookup.
                                Dim folio As Integer = If(IsDBNull(Row("FOLIO")), 0, CInt(Row("FOLIO")))
                                mDetalle.Cantidad = If(IsDBNull(Row("SOLICITAR")), 0, CDbl(Row("SOLICITAR")))
                                mDetalle.Codigo = IIf(IsDBNull(Row("CLAVE ARTICULO")), "", Row("CLAVE ARTICULO").ToString())
                                mDetalle.Descripcion = IIf(IsDBNull(Row("DESCRIPCION ARTICULO")), "", Row("DESCRIPCION ARTICULO").ToString())

                                'Obtener los porcentajes definidos por default (si es que hay un producto con el folio en la tabla de los catalogos del eBook)
                                If folio > 0 Then
                                    Dim mProducto As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo
                                    ' This product lookup takes no dbConString, unlike the
                                    ' purchasing calls, and fills the line's IVA and IEPS
                                    ' percentages.
                                    mProducto = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL().GetEntityObject(folio)
                                    mDetalle.PorcIVA = Convert.ToDouble(mProducto.Tax)
                                    mDetalle.PorcIEPS = mProducto.IEPS
                                End If

                                mDocumento.Detalle.Add(mDetalle)
                            Next
                            'LLenar el maestro
                            mDocumento.DoctoOrigen = 1 / 10        '1/10 --> RC
                            ' Document date and delivery date both come from the purchasing
                            ' configuration's fhaSistema, so they are equal.
                            mDocumento.FechaDocumento = ConfigGeneralCompras.fhaSistema
                            mDocumento.ClaveDepartamen = ConfigGeneralCompras.DeptoAjustes
                            mDocumento.NombreDepartame = ConfigGeneralCompras.NombreDepto
                            mDocumento.Estatus = "N"
                            mDocumento.FechaEntrega = ConfigGeneralCompras.fhaSistema
                            ' The requisition type comes from ID_RC of the purchasing
                            ' configuration read above.
                            mDocumento.TipodeDocumento = numDoctoOrigen
                            mDocumento.Prioridad = "N"
                            mDocumento.TipoDescuento = 0
                            mDocumento.TipodeIVA = "2" '0-RC 1-OC 2-PO

                            'Insertar los datos 
                            Dim numFolioRC As Integer = 0
                            ' Save returns the new folio; only a value above zero counts as
                            ' success.
                            numFolioRC = oRC.Save(mDocumento, dbConString)
                            'Verificando si se pudo insertar
                            If numFolioRC > 0 Then
                                Dim oDocto As New Satelites.ComprasCore.EntityObjects.CLS_DocumentoGeneralInfo()
                                ' The document is read back by folio to show its NumReqCompra,
                                ' which the in-memory object was never given.
                                oDocto = oRC.GetEntityObject(numFolioRC, dbConString)
                                MsgBox("Se generó correctamente la Req. para Compra # " & oDocto.NumReqCompra & " (Folio: " & numFolioRC.ToString & " )")
                                ' The form closes only on success, so after the failure message
                                ' the user can retry with the same keys.
                                Me.Close()
                            Else
                                MsgBox("El documento de Req. para Compra no se generó correctamente")
                            End If
                        End If
                    Else
                        MsgBox("El proyecto configurado para Compras en la configuración General no tiene instalado ComprasNET")
                    End If
                Else
                    MsgBox("No se puede generar la Req. para Compra porque no se ha configurado un proyecto de compras en la Cofiguración General")
                End If
            End If
        Catch ex As Exception
            ' Any exception in the whole sequence, including the license and project lookups, ends
            ' here with its message.
            MsgBox("Error en INP04001.GenerarRC." & ex.Message)
        End Try
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub

End Class

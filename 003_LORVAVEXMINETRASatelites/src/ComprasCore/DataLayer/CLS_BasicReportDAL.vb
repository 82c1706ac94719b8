' Turns a purchase requisition into purchase orders grouped by supplier, and fulfils an internal
' requisition by splitting each line into an inventory exit, a new purchase requisition and a new
' warehouse requisition. It also registers the purchasing reports. Each report routine first
' recreates its stored procedure from an embedded script, then stores an EXEC statement with its
' prompt questions and, when the report is saved, attaches an .rpt layout under dbCONF_REPORTES.
' ExecuteCierreDiaCOM and ExecuteAperturaCOM only run procedures that GeneraCierreDiaCOM and
' GeneraAperturaDiaCOM create, so those must run first. Documents created during fulfilment get
' the type and status that the order and fulfilment routines check, so one run's output feeds
' later runs.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Namespace ComprasCore.DataLayer
''' <summary>
''' Holds no instance state beyond constants. Every method builds its own business-layer objects, so
''' any instance behaves the same, including the throwaway ones the report methods create to reach
''' the private script routines.
''' </summary>
Public Class CLS_BasicReportDAL

#Region "Constants"

    'Procedimientos Almacenados
    Public Const spDocumentoGeneralCOM_ID As String = "SP_COM_DocumentoGeneralID"
    Public Const spConfigGeneral As String = "SP_COM_ConfigGeneral"
    Public Const spGeneraCierreDia As String = "SP_COM_GeneraCierreDia"
    Public Const spGeneraAperturaDia As String = "SP_COM_GeneraAperturaDia"
    Public Const spReqEspeciales As String = "SP_COM_ReqEspeciales"
    Public Const spFormatoRC As String = "SP_COM_FormatoRC"
    Public Const spFormatoOC As String = "SP_COM_FormatoOC"
    Public Const spOCXFecha As String = "SP_COM_OCXFECHA"


    ''' <summary>
    ''' Report names. Each one is passed to GetReport as the lookup key and written back as .Name
    ''' before saving.
    ''' </summary>
    Public Const rptDocumentoGeneralCOM_ID As String = "COM_DocumentoGeneralID"
    Public Const rptConfigGeneral As String = "COM_ConfiguracionGeneral"
    Public Const rptGeneraCierreDia As String = "COM_GeneraCierreDia"
    Public Const rptGeneraAperturaDia As String = "COM_GeneraAperturaDia"
    Public Const rptReqEspec As String = "COM_GeneraAperturaDia"
    Public Const rptReqEspeciales As String = "COM_ReqEspeciales"
    Public Const rptFormatoRC As String = "COM_FormatoRC"
    Public Const rptFormatoOC As String = "COM_FormatoOC"
    Public Const rptOCXFecha As String = "COM_OCXFECHA"


    'Timeout
    Private Const _Timeout As Integer = 300

#End Region


#Region "Metods"
    ''' <summary>
    ''' Authorizes a purchase requisition by document number. Each line with a pending authorized
    ''' quantity and a supplier is copied into an order line and grouped by supplier folio. The
    ''' group is appended to that supplier's open order or placed in a new one, the orders are
    ''' saved, and then the requisition is saved. Returns 1 whenever no exception occurs, even when
    ''' a check fails and only a message is shown, and 0 after a caught exception.
    ''' </summary>
    Public Function ExecuteAutorizaOrdenCompra(ByVal Num_Doc As Integer) As Integer
        Try
            Dim CLS_CONFIGGRL_DAL As New ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL
            Dim InfoDocConfig As New ComprasCore.EntityObjects.CLS_ConfigGeneralInfo
            ' This single business object reads the requisition, looks up the open order for each
            ' supplier, and later saves both the orders and the requisition.
            Dim CLS_RC_DAL As New ComprasCore.BusinessLayer.CLS_DocumentoGeneralBal
            Dim InfoRC As New ComprasCore.EntityObjects.CLS_DocumentoGeneralInfo
            ' InfoOC is only a staging list of all new order lines across suppliers. It is never
            ' saved; the per-supplier ActDocOC documents are.
            Dim InfoOC As New ComprasCore.EntityObjects.CLS_DocumentoGeneralInfo
            Dim infoProv As New InventCore.EntityObjects.CLS_SupplierInfo
            Dim dalProv As New InventCore.BusinessLayer.CLS_SupplierBAL
            ' Distinct supplier folios, kept as strings in the order they first appear among the
            ' lines. One order is saved for each entry.
            Dim lstFolsProvs As New List(Of String)

            'Descatalogación a InfoDocConfig
            InfoDocConfig = CLS_CONFIGGRL_DAL.GetEntityObject("num_doc = 1")
            'Descatalogación a InfoRC
            InfoRC = CLS_RC_DAL.GetEntityObject(Num_Doc)

            ' If the config row or the requisition cannot be loaded, no message is shown and the
            ' method still returns 1.
            If Not IsNothing(InfoDocConfig) Then
                If Not IsNothing(InfoRC) Then

                    'Se verifica si el documento introducido es de Requisición de Compra
                    If InfoDocConfig.ID_RC = InfoRC.TipodeDocumento.ToString Then

                        'Se valida que no haya sido autorizada anteriormente
                        If InfoRC.Estatus = "N" Then

                            'GENERAR ORDEN DE COMPRA

                            Dim secuencia As Integer = 0
                            ' secuencia counts every line, matched or not, so
                            ' InfoRC.Detalle(secuencia) below is the same position as ItemRC in
                            ' this loop.
                            For Each ItemRC As ComprasCore.EntityObjects.CLS_DocumentoGeneralDETInfo In InfoRC.Detalle
                                ' Only lines with a positive authorized quantity that are not yet
                                ' flagged are copied. Lines flagged on an earlier run are skipped,
                                ' so a second run only picks up newly authorized lines.
                                If CBool(ItemRC.CantAutCompra > 0 And Not ItemRC.Autorizado) Then
                                    Dim itemDetOCAGENERAR As New ComprasCore.EntityObjects.CLS_DocumentoGeneralDETInfo
                                    itemDetOCAGENERAR.Cantidad = ItemRC.CantAutCompra
                                    itemDetOCAGENERAR.Codigo = ItemRC.Codigo
                                    itemDetOCAGENERAR.Descripcion = ItemRC.Descripcion
                                    itemDetOCAGENERAR.PrecioUnitario = ItemRC.PrecioUnitario
                                    itemDetOCAGENERAR.PorcIEPS = ItemRC.PorcIEPS
                                    itemDetOCAGENERAR.PorcIVA = ItemRC.PorcIVA
                                    ' Amounts come from the authorized quantity, not the requested
                                    ' one. Example: price 10, quantity 3, IVA 16 and IEPS 8 give
                                    ' SubTotal 30, ValorIVA 4.8 and ValorIEPS 2.4.
                                    itemDetOCAGENERAR.SubTotal = itemDetOCAGENERAR.PrecioUnitario * itemDetOCAGENERAR.Cantidad
                                    itemDetOCAGENERAR.ValorIEPS = itemDetOCAGENERAR.SubTotal * (itemDetOCAGENERAR.PorcIEPS / 100)
                                    itemDetOCAGENERAR.ValorIVA = itemDetOCAGENERAR.SubTotal * (itemDetOCAGENERAR.PorcIVA / 100)
                                    itemDetOCAGENERAR.FolioProveedor = ItemRC.FolioProveedor
                                    ' DocReqCompra links each order line back to the requisition
                                    ' it came from.
                                    itemDetOCAGENERAR.DocReqCompra = InfoRC.Id
                                    itemDetOCAGENERAR.Notas = ItemRC.Notas

                                    ' A folio of 0 or less never enters the supplier list, so no
                                    ' order is created for it.
                                    If Not lstFolsProvs.Contains(itemDetOCAGENERAR.FolioProveedor.ToString()) _
                                        AndAlso itemDetOCAGENERAR.FolioProveedor > 0 Then
                                        lstFolsProvs.Add(itemDetOCAGENERAR.FolioProveedor.ToString())
                                    End If

                                    ' Lines without a positive supplier folio are neither staged
                                    ' nor flagged as authorized. That later keeps the requisition
                                    ' from reaching status AC.
                                    If itemDetOCAGENERAR.FolioProveedor > 0 Then
                                        InfoOC.Detalle.Add(itemDetOCAGENERAR)
                                        InfoRC.Detalle(secuencia).Autorizado = True
                                    End If

                                End If
                                secuencia += 1
                            Next

                            ' Parallel lists: position i holds the Save result and the
                            ' OrdendeCompra folio of the i-th order saved. Both feed the closing
                            ' message.
                            Dim lstNumdocOCsGeneradas As New List(Of Integer)
                            Dim lstFoliosOCsGeneradas As New List(Of String)

                            For Each folioprov As String In lstFolsProvs
                                ' A fresh document for each supplier, replaced below by the
                                ' supplier's open order when one is found.
                                Dim ActDocOC As New ComprasCore.EntityObjects.CLS_DocumentoGeneralInfo
                                ActDocOC.Detalle.Clear()

                                'Se obtiene si ya existe OC para este proveedor
                                Dim XEXISTE_OC As New ComprasCore.EntityObjects.CLS_DocumentoGeneralInfo

                                ' The supplier is read by folio so its RFC can be matched against
                                ' ClaveProveedor on existing orders. Single quotes in the RFC are
                                ' doubled so the value stays inside the SQL literal.
                                infoProv = dalProv.GetSupplier(folioprov)
                                ' The filter text goes to GetEntityObject as a where fragment of
                                ' the form ClaveProveedor='<rfc>' and Estatus='N' and
                                ' TipodeDocumento=<order type> and Definitiva=0, which selects an
                                ' open order for this supplier.
                                XEXISTE_OC = CLS_RC_DAL.GetEntityObject(String.Format("{0}='{1}' and {2}='{3}' and {4}={5} and {6}={7}", "ClaveProveedor", Replace(infoProv?.RFC, "'", "''"), "Estatus", "N", "TipodeDocumento", InfoDocConfig.ID_OC.ToString, "Definitiva", "0"))

                                ' When an open order matches, the new lines are appended to it and
                                ' its header is kept. Otherwise the empty document is saved as a
                                ' new order.
                                If XEXISTE_OC.Id > 0 Then
                                    ActDocOC = XEXISTE_OC
                                End If

                                Dim SUMTotalSubTotal As Double = 0
                                Dim SUMTotalIVA As Double = 0
                                Dim SUMTotalIEPS As Double = 0
                                Dim SUMTotalGeneral As Double = 0
                                Dim SUMGranTotal As Double = 0
                                Dim Retorno As Integer = 0

                                ' Picks this supplier's lines out of the staging document. Folios
                                ' are compared as strings, the same form stored in lstFolsProvs.
                                For Each ITEMREW In InfoOC.Detalle
                                    If ITEMREW.FolioProveedor.ToString() = folioprov Then
                                        ActDocOC.Detalle.Add(ITEMREW)
                                    End If
                                Next

                                ' Totals are recomputed over the whole detail, so an open order's
                                ' earlier lines are included. Example: an existing line with
                                ' SubTotal 100 and IVA 16, plus the line above, gives
                                ' TotalSubTotal 130, TotalIVA 20.8, IEPS 2.4 and TotalGeneral
                                ' 153.2.
                                For Each items In ActDocOC.Detalle
                                    SUMTotalSubTotal = SUMTotalSubTotal + items.SubTotal
                                    SUMTotalIVA = SUMTotalIVA + items.ValorIVA
                                    SUMTotalIEPS = SUMTotalIEPS + items.ValorIEPS
                                Next

                                SUMTotalGeneral = SUMTotalSubTotal + SUMTotalIVA + SUMTotalIEPS
                                ' GranTotal equals TotalGeneral because no discount or withholding
                                ' is applied to the order here.
                                SUMGranTotal = SUMTotalGeneral

                                ActDocOC.TotalSubTotal = SUMTotalSubTotal
                                ActDocOC.TotalIVA = SUMTotalIVA
                                ActDocOC.IEPS = SUMTotalIEPS
                                ActDocOC.TotalGeneral = SUMTotalGeneral
                                ActDocOC.GranTotal = SUMGranTotal

                                ' Header fields are filled only for a new order. A reused open
                                ' order keeps its own supplier, dates and references.
                                If ActDocOC.Id = 0 Then

                                    ' If the supplier lookup returned Nothing, the new order is
                                    ' saved without a supplier key or name.
                                    If Not infoProv Is Nothing Then
                                        ActDocOC.ClaveProveedor = infoProv.RFC
                                        ActDocOC.NombreProveedor = infoProv.RazonSocial
                                    End If

                                    ' Type ID_OC and status N are the values the open-order lookup
                                    ' above matches. A later authorization for the same supplier
                                    ' can append to this order while it keeps those values and
                                    ' Definitiva 0.
                                    ActDocOC.TipodeDocumento = InfoDocConfig.ID_OC.ToString
                                    ActDocOC.Estatus = "N"
                                    ActDocOC.Descuento = 0
                                    ' The document date is the system date held in the purchasing
                                    ' config, not the machine clock.
                                    ActDocOC.FechaDocumento = InfoDocConfig.fhaSistema
                                    ActDocOC.Observaciones1 = InfoRC.Observaciones1
                                    ActDocOC.Observaciones2 = InfoRC.Observaciones2
                                    ActDocOC.Uso = InfoRC.Uso
                                    ActDocOC.Prioridad = InfoRC.Prioridad
                                    ActDocOC.RetFlete = 0
                                    ActDocOC.RetISR = 0
                                    ActDocOC.RetISRxArren = 0
                                    ActDocOC.RetIVA = 0
                                    ActDocOC.RetIVAxArren = 0
                                    ActDocOC.TipodeIVA = "2"
                                    ActDocOC.TipoDescuento = "0"
                                    ActDocOC.TotalDescuentos = 0
                                    ActDocOC.TiempoEntrega = InfoRC.TiempoEntrega
                                    ActDocOC.FechaEntrega = InfoRC.FechaEntrega
                                    ' DoctoOrigen records this requisition's id. A reused open
                                    ' order keeps the id of the requisition that first created it.
                                    ActDocOC.DoctoOrigen = InfoRC.Id
                                    ActDocOC.CondicionesPago = InfoRC.CondicionesPago
                                    ActDocOC.NumReqCompra = "0"
                                    ActDocOC.NumRequisicion = "0"
                                    ActDocOC.REF1 = 0
                                    ActDocOC.REF2 = 0
                                End If

                                ' Save returns the saved document number. It is added to the list
                                ' without being checked, so every order processed counts toward
                                ' the branch that saves the requisition.
                                Retorno = CLS_RC_DAL.Save(ActDocOC)

                                lstNumdocOCsGeneradas.Add(Retorno)

                                Dim info As New ComprasCore.EntityObjects.CLS_DocumentoGeneralInfo
                                Dim documentoOC As New ComprasCore.BusinessLayer.CLS_DocumentoGeneralBal
                                ' The saved order is read back to get its OrdendeCompra folio. If
                                ' the read finds no positive Id, "0" is stored instead so the two
                                ' lists stay aligned.
                                info = documentoOC.GetEntityObject(Retorno)
                                If info.Id > 0 Then
                                    lstFoliosOCsGeneradas.Add(info.OrdendeCompra)
                                Else
                                    lstFoliosOCsGeneradas.Add("0")
                                End If
                            Next

                            ' The requisition is saved only when at least one order was processed,
                            ' so the Autorizado flags set above are persisted only in that case.
                            If lstNumdocOCsGeneradas.Count > 0 Then
                                ' Status becomes AC only when every line is flagged. A line with
                                ' no authorized quantity or no supplier keeps the status at N, so
                                ' the remaining lines can be authorized on a later run.
                                Dim TodoAutorizado As Boolean = True
                                For Each UnDetalle As ComprasCore.EntityObjects.CLS_DocumentoGeneralDETInfo In InfoRC.Detalle
                                    If Not UnDetalle.Autorizado Then
                                        TodoAutorizado = False
                                        Exit For
                                    End If
                                Next

                                If TodoAutorizado Then
                                    InfoRC.Estatus = "AC"
                                End If

                                CLS_RC_DAL.Save(InfoRC)

                                ' With several orders, only the first and last are shown as a
                                ' range, in the order their suppliers first appeared among the
                                ' lines.
                                If lstNumdocOCsGeneradas.Count = 1 Then
                                    MsgBox("Se ha generado correctamente la Orden de Compra: " & lstFoliosOCsGeneradas.Item(0).ToString & " (Folio: " & lstNumdocOCsGeneradas.Item(0).ToString() & ")")
                                Else
                                    MsgBox("Se han generado correctamente las Ordenes de Compra:" & vbCrLf & "De " & lstFoliosOCsGeneradas.Item(0).ToString & " (Folio: " & lstNumdocOCsGeneradas.Item(0).ToString() & ")" & " Hasta " & lstFoliosOCsGeneradas.Item(lstNumdocOCsGeneradas.Count - 1).ToString & " (Folio: " & lstNumdocOCsGeneradas.Item(lstNumdocOCsGeneradas.Count - 1).ToString() & ")")
                                End If
                            Else
                                ' Reached when no line had both a pending authorized quantity and
                                ' a positive supplier folio.
                                MsgBox("No se generó ningún documento de Orden de Compra")
                            End If
                        Else
                            ' Any status other than N lands here, including AC set by an earlier
                            ' run.
                            MsgBox("La requisición de compra ya ha sido autorizado previamente")
                        End If
                    Else
                        MsgBox("Este tipo de Documento no es Requisicón de Compra")
                    End If
                End If
            End If

            Return 1
        Catch ex As Exception
            ' The exception message is appended directly after the method name, with no separator.
            MsgBox("Error en ExecuteAutorizaOrdenCompra" & ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Fulfils an internal requisition of type ID_REQ in status PS. Each line's stored stock
    ''' figures are checked against the live product row. The quantities are then routed to an
    ''' inventory exit, a new purchase requisition and a new warehouse requisition, and the created
    ''' folios are recorded on the source. Returns 0 when stock figures changed or an exception is
    ''' caught, and 1 otherwise.
    ''' </summary>
    Public Function ExecuteSurteRequisicion(ByVal Num_Doc As Integer) As Integer
        Try
            Dim DT_OwnerEnc As New DataTable
            Dim DT_OwnerEnc_eProductEnc As New DataTable
            Dim Existencia As Double = 0
            Dim PrecioUnitario As Double = 0
            Dim Minimo As Double = 0
            Dim Maximo As Double = 0
            Dim Impuesto As Double = 0
            Dim IEPS As Double = 0
            Dim SumSubTotal As Double = 0
            Dim SumIVA As Double = 0
            Dim SumIEPS As Double = 0
            Dim TotalGeneral As Double = 0
            Dim GranTotal As Double = 0
            ' Gets one message line for each document saved with a positive folio. If it stays
            ' empty, nothing was produced and the source document is not updated.
            Dim strDocsTitulos As String = ""
            ' Save results of the three target documents. Each stays 0 when its document is not
            ' created, and all three are written onto the source.
            Dim RetornoDSE As Integer = 0
            Dim RetornoDRC As Integer = 0
            Dim RetornoDRA As Integer = 0
            Dim CLS_CONFIGGRL_DAL As New ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL
            Dim InfoDocConfig As New ComprasCore.EntityObjects.CLS_ConfigGeneralInfo
            ' Two layers are in use: purchasing business objects for the requisitions, and
            ' inventory ones for the exit document and its config.
            Dim InventConf_Dal As New InventCore.BusinessLayer.CLS_ConfigGeneralBAL
            Dim InfoDocInvInvent As New InventCore.EntityObjects.CLS_ConfigGeneralInfo
            Dim CLS_RC_DAL As New ComprasCore.BusinessLayer.CLS_DocumentoGeneralBal
            Dim CLS_DPTO_DAL As New InventCore.BusinessLayer.CLS_DocumentoGeneralBAL

            Dim DocSalidaAInvent As New ComprasCore.EntityObjects.CLS_DocumentoGeneralInfo
            Dim DocSalida As New InventCore.EntityObjects.CLS_DocumentoGeneralInfo
            Dim InfoRA As New ComprasCore.EntityObjects.CLS_DocumentoGeneralInfo
            Dim InfoRC As New ComprasCore.EntityObjects.CLS_DocumentoGeneralInfo

            ' The inventory config is read only when its header table is registered. Otherwise
            ' InfoDocInvInvent remains the instance created above.
            If Not Functions.GetHeaderTableName("INV_Config_General") = "" AndAlso
                Not Functions.GetHeaderTableName("INV_Config_General") = String.Empty Then
                InfoDocInvInvent = InventConf_Dal.GetEntityObject("num_doc = 1")
            End If
            'Descatalogación a InfoDocConfig
            InfoDocConfig = CLS_CONFIGGRL_DAL.GetEntityObject("num_doc = 1")
            'Descatalogación a InfoRC
            DocSalidaAInvent = CLS_RC_DAL.GetEntityObject(Num_Doc)

            ' All three objects must be present. If any load returned Nothing, the user is told
            ' the project lacks the inventory module and 1 is returned.
            If Not IsNothing(InfoDocConfig) AndAlso Not IsNothing(InfoDocInvInvent) AndAlso Not IsNothing(DocSalidaAInvent) Then
                'Se verifica si el documento introducido es de Requisición de Compra
                If InfoDocConfig.ID_REQ = DocSalidaAInvent.TipodeDocumento.ToString Then
                    'Se valida que no haya sido autorizada anteriormente
                    If DocSalidaAInvent.Estatus = "PS" Then

                        ' Nothing is saved inside this loop. Returning 0 on changed stock
                        ' therefore leaves the database untouched, even when earlier lines passed.
                        For Each ItmRS In DocSalidaAInvent.Detalle
                            ' Finds the product header table from the active eProduct block with a
                            ' positive initial folio, using the first row. This query runs again
                            ' for every line.
                            DT_OwnerEnc = SqlHelper.ExecuteDatatable("select m.tab_enc from dbmaestra m inner join dbconf_bloq bloq on m.cve_bloq = bloq.cve_bloq where bloq.des_bloq = 'eProduct' and bloq.estatus = 'A' and bloq.fol_init > 0;", CONFIG.SystemConnectionString)
                            ' Reads the product row whose CLAVE equals the line code, with single
                            ' quotes doubled. Only the first matching row is used below.
                            DT_OwnerEnc_eProductEnc = SqlHelper.ExecuteDatatable(String.Format("select * from " & DT_OwnerEnc.Rows(0)("TAB_ENC").ToString().Trim() & " where num_doc > 0 and CLAVE = '{0}';", Replace(ItmRS.Codigo, "'", "''")), CONFIG.SystemConnectionString)

                            ' Reset for each line, so a product without a row compares and prices
                            ' as zeros rather than carrying the previous line's values.
                            Existencia = 0 : PrecioUnitario = 0 : Minimo = 0 : Maximo = 0 : Impuesto = 0 : IEPS = 0
                            If Not IsNothing(DT_OwnerEnc_eProductEnc) AndAlso DT_OwnerEnc_eProductEnc.Rows.Count > 0 Then
                                ' A DBNull column counts as 0.
                                If Not IsDBNull(DT_OwnerEnc_eProductEnc.Rows(0)("exis_teoru")) Then
                                    ' Each value goes through ToString and is converted implicitly
                                    ' to Double, so non-numeric text raises an exception that the
                                    ' final Catch reports.
                                    Existencia = DT_OwnerEnc_eProductEnc.Rows(0)("exis_teoru").ToString()
                                Else
                                    Existencia = 0
                                End If

                                If Not IsDBNull(DT_OwnerEnc_eProductEnc.Rows(0)("exis_teorc")) Then
                                    ' The exis_teorc column is held as PrecioUnitario, then
                                    ' divided by the line's stored existence when the exit line is
                                    ' built.
                                    PrecioUnitario = DT_OwnerEnc_eProductEnc.Rows(0)("exis_teorc").ToString()
                                Else
                                    PrecioUnitario = 0
                                End If

                                ' Minimum and maximum are read only for the stock check below and
                                ' are not copied to any document.
                                If Not IsDBNull(DT_OwnerEnc_eProductEnc.Rows(0)("CantidadMinima")) Then
                                    Minimo = DT_OwnerEnc_eProductEnc.Rows(0)("CantidadMinima").ToString()
                                Else
                                    Minimo = 0
                                End If

                                If Not IsDBNull(DT_OwnerEnc_eProductEnc.Rows(0)("CantidadMaxima")) Then
                                    Maximo = DT_OwnerEnc_eProductEnc.Rows(0)("CantidadMaxima").ToString()
                                Else
                                    Maximo = 0
                                End If

                                ' Impuesto feeds PorcIVA and IEPS feeds PorcIEPS on the exit line.
                                If Not IsDBNull(DT_OwnerEnc_eProductEnc.Rows(0)("Impuesto")) Then
                                    Impuesto = DT_OwnerEnc_eProductEnc.Rows(0)("Impuesto").ToString()
                                Else
                                    Impuesto = 0
                                End If

                                If Not IsDBNull(DT_OwnerEnc_eProductEnc.Rows(0)("IEPS")) Then
                                    IEPS = DT_OwnerEnc_eProductEnc.Rows(0)("IEPS").ToString()
                                Else
                                    IEPS = 0
                                End If
                            End If

                            ' Each line stores a snapshot of existence, minimum and maximum. Any
                            ' difference from the live product row aborts the whole run with 0;
                            ' for example, a line saved with existence 50 while the product now
                            ' shows 48 stops processing.
                            If Not Existencia = ItmRS.Existencia Or Not Minimo = ItmRS.Minimo Or Not Maximo = ItmRS.Maximo Then
                                MsgBox("El proceso no puede ejecutarse, ya que los articulos que se encuentran en este documento han tenido movimientos, favor de revisar los artículos del documento y editarlo en caso de ser necesario.")
                                Return 0
                            End If

                            'SE GENERA SALIDA (ORDEN DE TRABAJO) A INVENTARIOS
                            If ItmRS.CantSalidas > 0 Then
                                ' One source line can feed all three target documents. Each is
                                ' driven by its own quantity field and skipped when that quantity
                                ' is 0 or less.
                                Dim itm As New InventCore.EntityObjects.CLS_DocumentoGeneralDETInfo()
                                itm.Cantidad = ItmRS.CantSalidas
                                itm.Codigo = ItmRS.Codigo
                                itm.Descripcion = ItmRS.Descripcion
                                ' Unit price is the exis_teorc value divided by the line's stored
                                ' existence. Example: 500 over an existence of 50 gives 10, so
                                ' CantSalidas 4 yields SubTotal 40 and IVA 16 adds 6.4.
                                itm.PrecioUnitario = PrecioUnitario / ItmRS.Existencia
                                itm.PorcIEPS = IEPS
                                itm.PorcIVA = Impuesto
                                itm.SubTotal = itm.PrecioUnitario * itm.Cantidad
                                itm.ValorIEPS = itm.SubTotal * (itm.PorcIEPS / 100)
                                itm.ValorIVA = itm.SubTotal * (itm.PorcIVA / 100)

                                ' Only the exit document carries amounts. The two requisitions get
                                ' quantity, code, description and notes only.
                                DocSalida.Detalle.Add(itm)
                                SumSubTotal = SumSubTotal + itm.SubTotal
                                SumIVA = SumIVA + itm.ValorIVA
                                SumIEPS = SumIEPS + itm.ValorIEPS
                            End If

                            'SE GENERA REQUISICION DE COMPRA
                            If ItmRS.CantReqCompra > 0 Then
                                ' CantAutCompra and FolioProveedor are not set here, and
                                ' ExecuteAutorizaOrdenCompra only converts lines where both are
                                ' positive.
                                Dim itm As New ComprasCore.EntityObjects.CLS_DocumentoGeneralDETInfo()
                                itm.Cantidad = ItmRS.CantReqCompra
                                itm.Notas = ItmRS.Notas
                                itm.Codigo = ItmRS.Codigo
                                itm.Descripcion = ItmRS.Descripcion

                                InfoRC.Detalle.Add(itm)
                            End If

                            'SE GENERA REQUISICION A ALMACEN
                            If ItmRS.CantReqAlmacen > 0 Then
                                ' Warehouse requisition lines are built the same way, taking their
                                ' quantity from CantReqAlmacen.
                                Dim itm As New ComprasCore.EntityObjects.CLS_DocumentoGeneralDETInfo()
                                itm.Cantidad = ItmRS.CantReqAlmacen
                                itm.Codigo = ItmRS.Codigo
                                itm.Descripcion = ItmRS.Descripcion
                                itm.Notas = ItmRS.Notas

                                InfoRA.Detalle.Add(itm)
                            End If
                        Next

                        'GENERACION DE DOCTO DE SALIDA EN INVENTARIOS
                        If DocSalida.Detalle.Count > 0 Then
                            ' TotalGeneral starts at 0, so it equals subtotal plus IVA plus IEPS;
                            ' the example above gives 40 + 6.4 + 0 = 46.4.
                            TotalGeneral = TotalGeneral + SumSubTotal + SumIVA + SumIEPS
                            GranTotal = TotalGeneral
                            ' The exit takes the inventory module's ID_SC type and system date
                            ' rather than the purchasing config. It is saved with status A through
                            ' the inventory business layer.
                            DocSalida.TipodeDocumento = InfoDocInvInvent.ID_SC.ToString
                            DocSalida.Estatus = "A"
                            DocSalida.ClaveDepartamen = DocSalidaAInvent.ClaveDepartamen
                            DocSalida.NombreDepartame = DocSalidaAInvent.NombreDepartame
                            DocSalida.Descuento = 0
                            DocSalida.TotalSubTotal = SumSubTotal
                            DocSalida.TotalImpuestos = SumIVA
                            DocSalida.IEPS = SumIEPS
                            DocSalida.TotalGeneral = TotalGeneral
                            DocSalida.GranTotal = GranTotal
                            DocSalida.FechaDocumento = InfoDocInvInvent.fhaSistema
                            DocSalida.Observaciones1 = DocSalidaAInvent.Observaciones1
                            DocSalida.RetFlete = 0
                            DocSalida.RetISR = 0
                            DocSalida.RetISRxArren = 0
                            DocSalida.RetIVA = 0
                            DocSalida.RetIVAxArren = 0
                            DocSalida.TipodeIVA = "2"
                            DocSalida.TipoDescuento = "0"
                            DocSalida.TotalDescuentos = 0
                            ' Save returns the new folio. A value of 0 or less adds no message but
                            ' is still written to DoctoSD if another document succeeded.
                            RetornoDSE = CLS_DPTO_DAL.Save(DocSalida)

                            If RetornoDSE > 0 Then
                                strDocsTitulos = strDocsTitulos & "Se generó correctamente Docto de Salida a Depto. Folio: " & RetornoDSE.ToString & vbCrLf
                            End If
                        End If

                        'GENERACION DE DOCUMENTO REQUISICION DE COMPRA
                        If InfoRC.Detalle.Count > 0 Then
                            InfoRC.ClaveDepartamen = DocSalidaAInvent.ClaveDepartamen
                            InfoRC.NombreDepartame = DocSalidaAInvent.NombreDepartame
                            ' Type ID_RC and status N are the values ExecuteAutorizaOrdenCompra
                            ' checks, so this requisition can later be turned into orders. All its
                            ' monetary totals start at zero.
                            InfoRC.Estatus = "N"
                            InfoRC.Observaciones1 = DocSalidaAInvent.Observaciones1
                            InfoRC.TiempoEntrega = DocSalidaAInvent.TiempoEntrega
                            InfoRC.TipodeDocumento = InfoDocConfig.ID_RC.ToString
                            InfoRC.FechaDocumento = InfoDocConfig.fhaSistema
                            InfoRC.FechaEntrega = DocSalidaAInvent.FechaEntrega
                            InfoRC.DoctoOrigen = DocSalidaAInvent.Id
                            InfoRC.Prioridad = DocSalidaAInvent.Prioridad
                            InfoRC.Observaciones2 = DocSalidaAInvent.Observaciones2
                            InfoRC.Uso = DocSalidaAInvent.Uso
                            InfoRC.CondicionesPago = DocSalidaAInvent.CondicionesPago
                            InfoRC.TipodeIVA = "2"
                            InfoRC.TipoDescuento = "0"
                            InfoRC.TotalDescuentos = 0
                            InfoRC.REF1 = 0
                            InfoRC.REF2 = 0
                            InfoRC.TotalGeneral = 0
                            InfoRC.Descuento = 0
                            InfoRC.RetFlete = 0
                            InfoRC.RetISR = 0
                            InfoRC.RetIVA = 0
                            InfoRC.RetISRxArren = 0
                            InfoRC.RetIVAxArren = 0
                            InfoRC.TotalIVA = 0
                            InfoRC.TotalSubTotal = 0
                            InfoRC.IEPS = 0
                            InfoRC.PorcTotalIVA = 0
                            InfoRC.OrdendeCompra = "0"
                            InfoRC.NumRequisicion = "0"
                            InfoRC.Documento = "0"
                            InfoRC.Descuento = 0
                            ' The returned folio is recorded on the source as DoctoRC.
                            RetornoDRC = CLS_RC_DAL.Save(InfoRC)

                            If RetornoDRC > 0 Then
                                strDocsTitulos = strDocsTitulos & "Se generó correctamente Requisición para Compra. Folio: " & RetornoDRC.ToString & vbCrLf
                            End If
                        End If

                        'GENERACION DE DOCUMENTO REQUISICION A ALMACEN
                        If InfoRA.Detalle.Count > 0 Then
                            InfoRA.ClaveDepartamen = DocSalidaAInvent.ClaveDepartamen
                            InfoRA.NombreDepartame = DocSalidaAInvent.NombreDepartame
                            InfoRA.FechaDocumento = InfoDocConfig.fhaSistema
                            InfoRA.FechaEntrega = DocSalidaAInvent.FechaEntrega
                            InfoRA.Observaciones1 = DocSalidaAInvent.Observaciones1
                            ' Type ID_REQ with status PS is exactly what this method accepts, so a
                            ' later call can fulfil the warehouse requisition itself.
                            InfoRA.Estatus = "PS"
                            InfoRA.DoctoOrigen = DocSalidaAInvent.Id
                            InfoRA.TipodeDocumento = InfoDocConfig.ID_REQ.ToString
                            InfoRA.Prioridad = DocSalidaAInvent.Prioridad
                            InfoRA.Observaciones2 = DocSalidaAInvent.Observaciones2
                            InfoRA.Uso = DocSalidaAInvent.Uso
                            InfoRA.CondicionesPago = DocSalidaAInvent.CondicionesPago
                            InfoRA.TiempoEntrega = DocSalidaAInvent.TiempoEntrega
                            InfoRA.TipodeIVA = "2"
                            InfoRA.TipoDescuento = "0"
                            InfoRA.TotalDescuentos = 0
                            InfoRA.REF1 = 0
                            InfoRA.REF2 = 0
                            InfoRA.TotalGeneral = 0
                            InfoRA.Descuento = 0
                            InfoRA.RetFlete = 0
                            InfoRA.RetISR = 0
                            InfoRA.RetIVA = 0
                            InfoRA.RetISRxArren = 0
                            InfoRA.RetIVAxArren = 0
                            InfoRA.TotalIVA = 0
                            InfoRA.TotalSubTotal = 0
                            InfoRA.IEPS = 0
                            InfoRA.PorcTotalIVA = 0
                            InfoRA.OrdendeCompra = "0"
                            InfoRA.NumReqCompra = "0"
                            InfoRA.Documento = "0"
                            InfoRA.Descuento = 0
                            ' Saved through the same purchasing business object as the purchase
                            ' requisition; the two differ mainly in type and status.
                            RetornoDRA = CLS_RC_DAL.Save(InfoRA)

                            If RetornoDRA > 0 Then
                                strDocsTitulos = strDocsTitulos & "Se generó correctamente Requisición a Almacen. Folio " & RetornoDRA.ToString & vbCrLf
                            End If
                        End If

                        ' The source is updated only if at least one target document returned a
                        ' positive folio. DoctoSD, DoctoRC and DoctoRA each receive their Save
                        ' result, which is 0 for a document not created.
                        If strDocsTitulos <> "" Then
                            DocSalidaAInvent.DoctoSD = RetornoDSE
                            DocSalidaAInvent.DoctoRC = RetornoDRC
                            DocSalidaAInvent.DoctoRA = RetornoDRA
                            ' Resulting status: SP when a warehouse requisition was created, ST
                            ' when an exit was created without one, and SP when only a purchase
                            ' requisition was created. In every case the status leaves PS, so the
                            ' check above rejects a second run.
                            DocSalidaAInvent.Estatus = "SP"

                            If RetornoDRA > 0 Then
                                DocSalidaAInvent.Estatus = "SP"
                            ElseIf RetornoDSE > 0 Then
                                DocSalidaAInvent.Estatus = "ST"
                            End If

                            CLS_RC_DAL.Save(DocSalidaAInvent)
                            ' Shows one line for each created document; an exit plus a purchase
                            ' requisition gives two lines.
                            MsgBox(strDocsTitulos)
                        Else
                            ' Reached when every line had zero in all three quantity fields, or
                            ' when no Save returned a positive folio.
                            MsgBox("No se generó ningún documento")
                        End If

                    Else
                        ' Any status other than PS ends here, including the SP and ST values set
                        ' by an earlier run.
                        MsgBox("La requisición NO se puede surtir, porque ya ha sido surtido previamente.")
                    End If
                Else
                    MsgBox("Este tipo de Documento no se puede Surtir")
                End If
            Else
                MsgBox("Este proyecto no tiene InventariosNET")
            End If

            ' Also reached after the messages for a wrong type, a status other than PS, or missing
            ' objects.
            Return 1
        Catch ex As Exception
            MsgBox("Error en REportBasicDAL.ExecuteSurteRequisicion : " & ex.Message)
            Return 0
        End Try
    End Function

    'Procedimiento que agrega el reporte para GeneraCierreDia
    Public Function GeneraCierreDiaCOM() As Integer

        ' Registers the day-close report: recreates its procedure and stores an EXEC without
        ' parameters or questions. There is no Try here, so an exception from the script routine
        ' reaches the caller already prefixed with that routine's name.
        Dim intIdReporte As Integer = 0
        'Variables para el reporte[CLS_REPORT]
        Dim strName As String = rptGeneraCierreDia
        Dim strDescription As String = "Reporte Genera Cierre de Día de Compras"
        Dim strSQLStatement As String
        'Actualización del SP
        Dim ReportBasicDAL As New CLS_BasicReportDAL
        ' ExecuteCierreDiaCOM only runs the procedure this call creates, so it can succeed only
        ' after this step.
        ReportBasicDAL.ExecuteScript_SP_COM_GeneraCierreDia()
        strSQLStatement = String.Format("EXEC {0} ", spGeneraCierreDia)
        Dim UnflrepBAL As New CLS_ReportBAL
        Dim CLS_REPORT As CLS_ReportInfo
        CLS_REPORT = UnflrepBAL.GetReport(strName)

        ' A missing report, or one returned with Id 0 or less, is replaced by a new instance. An
        ' existing report is updated in place with the fields below.
        If CLS_REPORT Is Nothing OrElse CLS_REPORT.Id <= 0 Then
            CLS_REPORT = New CLS_ReportInfo
        End If

        With CLS_REPORT
            .Name = strName
            .Description = strDescription
            .ReportType = CLS_ReportInfo.eReportType.Query
            .SQLStatement = strSQLStatement

            'Variables para el reporte[CLS_REPORTQUESTION]
            Dim ColReportQuestion As New List(Of CLS_ReportQuestionInfo)

            ' Save runs only when the report's ActualizarPorChk flag is set. Otherwise the stored
            ' report is left unchanged.
            If CLS_REPORT.ActualizarPorChk Then
                intIdReporte = UnflrepBAL.Save(CLS_REPORT, ColReportQuestion)
            End If

            ' A positive existing Id wins. Otherwise the result of Save is kept, or 0 when Save
            ' was skipped.
            If .Id > 0 Then
                intIdReporte = .Id
            Else
                intIdReporte = intIdReporte
            End If

        End With
        Return intIdReporte
    End Function


    'Procedimiento que agrega el reporte para GeneraAperturaDia
    Public Function GeneraAperturaDiaCOM() As Integer

        ' Registers the day-opening report. The literal name has the same value as
        ' rptGeneraAperturaDia.
        Dim intIdReporte As Integer = 0
        'Variables para el reporte[CLS_REPORT]
        Dim strName As String = "COM_GeneraAperturaDia"
        Dim strDescription As String = "Reporte Genera Apertura de Día de Compras"
        Dim strSQLStatement As String
        'Actualización del SP
        Dim ReportBasicDAL As New CLS_BasicReportDAL
        ' Creates the procedure that ExecuteAperturaCOM runs later.
        ReportBasicDAL.ExecuteScript_SP_COM_GeneraApertura()
        ' Produces "EXEC SP_COM_GeneraAperturaDia @Fecha ". The placeholder matches the FilterName
        ' of the single question below.
        strSQLStatement = String.Format("EXEC {0} {1} ", spGeneraAperturaDia, "@Fecha")
        Dim UnflrepBAL As New CLS_ReportBAL
        Dim CLS_REPORT As CLS_ReportInfo
        CLS_REPORT = UnflrepBAL.GetReport(strName)

        If CLS_REPORT Is Nothing OrElse CLS_REPORT.Id <= 0 Then
            CLS_REPORT = New CLS_ReportInfo
        End If

        With CLS_REPORT
            .Name = strName
            .Description = strDescription
            .ReportType = CLS_ReportInfo.eReportType.Query
            .SQLStatement = strSQLStatement

            'Variables para el reporte[CLS_REPORTQUESTION]
            Dim ColReportQuestion As New List(Of CLS_ReportQuestionInfo)
            Dim USR As New CLS_ReportQuestionInfo

            ' Obligatorio is not set on this question, whereas the other reports here set it on
            ' every mandatory prompt.
            USR.FilterName = "@Fecha"
            USR.FilterPrompt = "Fecha"
            USR.FieldType = "FECHA"
            USR.EnvironmentVariable = 3
            USR.CompareOperator = "="
            ColReportQuestion.Add(USR)

            If CLS_REPORT.ActualizarPorChk Then
                intIdReporte = UnflrepBAL.Save(CLS_REPORT, ColReportQuestion)
            End If

            If .Id > 0 Then
                intIdReporte = .Id
            Else
                intIdReporte = intIdReporte
            End If

        End With
        Return intIdReporte
    End Function

    ''' <summary>
    ''' Registers the general configuration report. Its procedure takes no parameters, so the
    ''' question list is saved empty.
    ''' </summary>
    Public Function ConfigGeneral() As Integer
        Try
            Dim intIdReporte As Integer = 0
            'Variables para el reporte[CLS_REPORT]
            Dim strName As String = rptConfigGeneral
            Dim strDescription As String = "Reporte Para Obtener Informacion de la Configuracion General de Compras"
            Dim strSQLStatement As String
            'Actualización del SP
            Dim ReportBasicDAL As New CLS_BasicReportDAL
            ReportBasicDAL.ExecuteScript_SP_COM_ConfigGeneral()

            strSQLStatement = String.Format("EXEC {0}", spConfigGeneral)

            Dim UnflrepBAL As New CLS_ReportBAL
            Dim CLS_REPORT As CLS_ReportInfo
            CLS_REPORT = UnflrepBAL.GetReport(strName)

            If CLS_REPORT Is Nothing OrElse CLS_REPORT.Id <= 0 Then
                CLS_REPORT = New CLS_ReportInfo
            End If

            With CLS_REPORT
                .Name = strName
                .Description = strDescription
                .ReportType = CLS_ReportInfo.eReportType.Query
                .SQLStatement = strSQLStatement

                'Variables para el reporte[CLS_REPORTQUESTION]
                Dim ColReportQuestion As New List(Of CLS_ReportQuestionInfo)


                If CLS_REPORT.ActualizarPorChk Then
                    intIdReporte = UnflrepBAL.Save(CLS_REPORT, ColReportQuestion)
                End If

                If .Id > 0 Then
                    intIdReporte = .Id
                Else
                    intIdReporte = intIdReporte
                End If

            End With
            Return intIdReporte
        Catch ex As Exception
            ' The error is written to the console and rethrown as a plain Exception carrying only
            ' the prefixed message; the original exception is not attached as an inner exception.
            Dim strMessage As String = String.Format("CLS_BasicReportDAL.ConfigGeneral: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function

    'Procedimiento para generar el reporte de DocumentoGeneral
    Public Function DocumentoGeneralCOM_ID() As Integer
        ' Registers the purchasing document report and attaches its .rpt layout from the embedded
        ' resources.
        Try
            Dim intIdReporte As Integer = 0
            'Variables para el reporte[CLS_REPORT]
            Dim strName As String = rptDocumentoGeneralCOM_ID
            Dim strDescription As String = "Reporte Documento General de Compras"
            Dim strSQLStatement As String
            Dim ReportBasicDAL As New CLS_BasicReportDAL
            ReportBasicDAL.ExecuteScript_SP_DocumentoGeneralCOM_ID()

            ' Produces "EXEC SP_COM_DocumentoGeneralID @NUM_DOC", where @NUM_DOC is answered by
            ' the mandatory numeric question below.
            strSQLStatement = String.Format("EXEC {0} {1}", spDocumentoGeneralCOM_ID, "@NUM_DOC")
            Dim UnflrepBAL As New CLS_ReportBAL
            Dim CLS_REPORT As CLS_ReportInfo
            CLS_REPORT = UnflrepBAL.GetReport(strName)

            If CLS_REPORT Is Nothing OrElse CLS_REPORT.Id <= 0 Then
                CLS_REPORT = New CLS_ReportInfo
            End If

            With CLS_REPORT
                .Name = strName
                .Description = strDescription
                .ReportType = CLS_ReportInfo.eReportType.Query
                .SQLStatement = strSQLStatement

                'Variables para el reporte[CLS_REPORTQUESTION]
                Dim ColReportQuestion As New List(Of CLS_ReportQuestionInfo)
                Dim USR As New CLS_ReportQuestionInfo

                USR.FilterName = "@NUM_DOC"
                USR.FilterPrompt = "Número de Documento"
                USR.FieldType = "NUMERO"
                USR.Obligatorio = True
                USR.CompareOperator = "="
                ColReportQuestion.Add(USR)

                If CLS_REPORT.ActualizarPorChk Then
                    intIdReporte = UnflrepBAL.Save(CLS_REPORT, ColReportQuestion)
                End If

                If .Id > 0 Then
                    intIdReporte = .Id
                Else
                    intIdReporte = intIdReporte
                End If

            End With

            ' Uses the same ActualizarPorChk flag, so the layout is attached exactly when Save ran
            ' above. IdSec is the report id chosen there, under ProgramSec dbCONF_REPORTES.
            If (CLS_REPORT.ActualizarPorChk) Then
                Dim Report As Byte() = My.Resources.COM_RPT_DocumentoGeneralID
                Dim fileAttach As New CLS_FileAttach
                ' AttachDate takes the local clock through Now, not the purchasing system date.
                Dim infoReporte As New CLS_FileAttachInfo() With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = intIdReporte,
                        .AttachDate = Now,
                        .FileName = "COM_RPT_DocumentoGeneralID.rpt",
                        .FileData = Report
                    }

                fileAttach.Save(infoReporte)
            End If
            Return intIdReporte

        Catch ex As Exception
            Dim strMessage As String = String.Format("CLS_BasicReportDAL.DocumentoGeneralCOM_ID: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function

    'Procedimiento para generar el reporte de DocumentoGeneral
    Public Function DocumentoGeneralAcuse() As Integer
        ' Registers the invoice acknowledgement report as an inline SELECT over the received-CFD
        ' header table rather than a stored procedure. The report, question and attachment types
        ' are named explicitly from eBOOK.
        Try
            Dim intIdReporte As Integer = 0
            'Variables para el reporte[CLS_REPORT]
            Dim strName As String = "Acuse"
            Dim strDescription As String = "Reporte de Acuse de Facturas"
            Dim strSQLStatement As String
            Dim ReportBasicDAL As New CLS_BasicReportDAL
            ReportBasicDAL.ExecuteScript_SP_DocumentoGeneralCOM_ID()

            ' The real table name is looked up in the master catalog under the eFact_ReceivedCFD
            ' key and placed in the FROM clause.
            Dim strTable As String = New eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("eFact_ReceivedCFD")
            ' @NUNOMBREARCHIVO is only echoed as the ARCHIVO column. @ORDEN is compared unquoted
            ' against NODEORDEN, @PEDIDO is compared quoted against NOREMISION, and both also
            ' appear as output columns. TOTAL is cast to MONEY and converted with style 1, so
            ' 1234.5 becomes $1,234.50.
            strSQLStatement = String.Format("SELECT GETDATE() AS 'FECHA', " & _
                                            "{0} AS 'ARCHIVO', " & _
                                            "ORIGINALSTRING AS 'CADENA ORIGINAL', " & _
                                            "CERTIFICADOSAT AS 'CERTIFICADO', " & _
                                            "DIGITALSEAL AS 'SELLO DIGITAL', " & _
                                            "INVOICEDATE AS 'FECHA FACTURA', " & _
                                            "EMISORRFC AS 'EMISOR RFC', " & _
                                            "EMISORNAME AS 'EMISOR RAZÓN SOCIAL', " & _
                                            "RECEPTORRFC AS 'RECEPTOR RFC', " & _
                                            "RECEPTORNAME AS 'RECEPTOR RAZÓN SOCIAL'," & _
                                            "FOLIOSERIES AS 'SERIE', " & _
                                            "FOLIONUMBER AS 'FOLIO', " & _
                                            "UUID, " & _
                                            "'$'+(CONVERT(VARCHAR,CAST(TOTAL AS MONEY),1)) AS 'TOTAL', " & _
                                            "{1} AS 'ORDEN', {2} AS 'PEDIDO'" & _
                                            " FROM {3}" & _
                                            " WHERE NODEORDEN = {1}" & _
                                            " AND NOREMISION = '{2}'", "@NUNOMBREARCHIVO", "@ORDEN", "@PEDIDO", strTable)

            Dim UnflrepBAL As New eBOOK.BusinessLayer.CLS_ReportBAL
            Dim CLS_REPORT As eBOOK.EntityObjects.CLS_ReportInfo
            CLS_REPORT = UnflrepBAL.GetReport(strName)

            If CLS_REPORT Is Nothing OrElse CLS_REPORT.Id <= 0 Then
                CLS_REPORT = New eBOOK.EntityObjects.CLS_ReportInfo
            End If

            With CLS_REPORT
                .Name = strName
                .Description = strDescription
                .ReportType = eBOOK.EntityObjects.CLS_ReportInfo.eReportType.Query
                .SQLStatement = strSQLStatement

                'Variables para el reporte[CLS_REPORTQUESTION]
                Dim ColReportQuestion As New List(Of eBOOK.EntityObjects.CLS_ReportQuestionInfo)
                Dim USR As New eBOOK.EntityObjects.CLS_ReportQuestionInfo

                USR.FilterName = "@ORDEN"
                USR.FilterPrompt = "Orden"
                USR.FieldType = "TEXTO"
                USR.Obligatorio = True
                USR.CompareOperator = "="
                ColReportQuestion.Add(USR)

                ' USR is reassigned to a new instance before each question, so the list holds
                ' three separate objects.
                USR = New eBOOK.EntityObjects.CLS_ReportQuestionInfo
                USR.FilterName = "@PEDIDO"
                USR.FilterPrompt = "Pedido"
                USR.FieldType = "TEXTO"
                USR.Obligatorio = True
                USR.CompareOperator = "="
                ColReportQuestion.Add(USR)

                USR = New eBOOK.EntityObjects.CLS_ReportQuestionInfo
                USR.FilterName = "@NUNOMBREARCHIVO"
                USR.FilterPrompt = "Nombre Archivo"
                USR.FieldType = "TEXTO"
                ' The file name question is the only optional one; the order and delivery
                ' questions are mandatory.
                USR.Obligatorio = False
                USR.CompareOperator = "="
                ColReportQuestion.Add(USR)

                If CLS_REPORT.ActualizarPorChk Then
                    intIdReporte = UnflrepBAL.Save(CLS_REPORT, ColReportQuestion)
                End If

                If .Id > 0 Then
                    intIdReporte = .Id
                Else
                    intIdReporte = intIdReporte
                End If

            End With

            If CLS_REPORT.ActualizarPorChk Then
                Dim Report As Byte() = My.Resources.COM_RPT_ACUSE
                Dim fileAttach As New eBOOK.BusinessLayer.CLS_FileAttach
                Dim infoReporte As New eBOOK.EntityObjects.CLS_FileAttachInfo() With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = intIdReporte,
                        .AttachDate = Now,
                        .FileName = "COM_RPT_ACUSE.rpt",
                        .FileData = Report
                    }

                fileAttach.Save(infoReporte)
            End If

            Return intIdReporte
        Catch ex As Exception
            Dim strMessage As String = String.Format("CLS_BasicReportDAL.DocumentoGeneralAcuse: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function

    ''' <summary>
    ''' Registers the purchase requisition format report. The product table name is substituted into
    ''' its procedure script, and the folio question gets a help list built for the requisition
    ''' type.
    ''' </summary>
    Public Function FormatoRC() As Integer

        Try
            Dim intIdReporte As Integer = 0
            'Variables para el reporte[CLS_REPORT]
            Dim strName As String = rptFormatoRC
            Dim strDescription As String = "Formato de Requisición de Compra"
            Dim strSQLStatement As String
            'Actualización del SP
            Dim ReportBasicDAL As New CLS_BasicReportDAL
            ReportBasicDAL.ExecuteScript_SP_FormatoRC()

            strSQLStatement = String.Format("EXEC {0} {1}", spFormatoRC, "@NUM_DOC")
            Dim UnflrepBAL As New CLS_ReportBAL
            Dim CLS_REPORT As CLS_ReportInfo
            CLS_REPORT = UnflrepBAL.GetReport(strName)

            If CLS_REPORT Is Nothing OrElse CLS_REPORT.Id <= 0 Then
                CLS_REPORT = New CLS_ReportInfo
            End If

            With CLS_REPORT
                .Name = strName
                .Description = strDescription
                .ReportType = CLS_ReportInfo.eReportType.Query
                .SQLStatement = strSQLStatement

                'Variables para el reporte[CLS_REPORTQUESTION]
                Dim ColReportQuestion As New List(Of CLS_ReportQuestionInfo)
                Dim BalDocumentoGeneralComprasCore As New ComprasCore.BusinessLayer.CLS_DocumentoGeneralBal
                Dim unflrepBAL1 As New ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL
                Dim unflEntITEMINFO As New ComprasCore.EntityObjects.CLS_ConfigGeneralInfo
                ' The purchasing config row num_doc = 1 supplies ID_RC for the help list below.
                unflEntITEMINFO = unflrepBAL1.GetEntityObject("Num_Doc = 1")

                Dim USRR As New CLS_ReportQuestionInfo
                USRR.FilterName = "@NUM_DOC"
                USRR.FilterPrompt = "Folio de Documento"
                USRR.FieldType = "NUMERO"
                USRR.Obligatorio = True
                USRR.CompareOperator = "="
                ' HelpId is whatever GetHelp_DocumentoGeneralRep returns for ID_RC; FormatoOC
                ' passes ID_OC instead.
                USRR.HelpId = BalDocumentoGeneralComprasCore.GetHelp_DocumentoGeneralRep(unflEntITEMINFO.ID_RC)
                ColReportQuestion.Add(USRR)

                If CLS_REPORT.ActualizarPorChk Then
                    intIdReporte = UnflrepBAL.Save(CLS_REPORT, ColReportQuestion)
                End If

                If .Id > 0 Then
                    intIdReporte = .Id
                Else
                    intIdReporte = intIdReporte
                End If

            End With

            If (CLS_REPORT.ActualizarPorChk) Then
                Dim Report As Byte() = My.Resources.COM_RPT_FORMATORC
                Dim fileAttach As New CLS_FileAttach
                Dim infoReporte As New CLS_FileAttachInfo() With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = intIdReporte,
                        .AttachDate = Now,
                        .FileName = "COM_RPT_FORMATORC.rpt",
                        .FileData = Report
                    }

                fileAttach.Save(infoReporte)
            End If

            Return intIdReporte

        Catch ex As Exception
            Dim strMessage As String = String.Format("CLS_BasicReportDAL.FormatoRC: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function
    ''' <summary>
    ''' Registers the purchase order format report. It recreates and executes the same procedure as
    ''' DocumentoGeneralCOM_ID; only the name, description, help list and attached layout differ.
    ''' </summary>
    Public Function FormatoOC() As Integer

        Try
            Dim intIdReporte As Integer = 0
            'Variables para el reporte[CLS_REPORT]
            Dim strName As String = rptFormatoOC
            Dim strDescription As String = "Formato de Orden de Compra"
            Dim strSQLStatement As String
            'Actualización del SP
            Dim ReportBasicDAL As New CLS_BasicReportDAL
            ReportBasicDAL.ExecuteScript_SP_DocumentoGeneralCOM_ID()

            strSQLStatement = String.Format("EXEC {0} {1}", spDocumentoGeneralCOM_ID, "@NUM_DOC")
            Dim UnflrepBAL As New CLS_ReportBAL
            Dim CLS_REPORT As CLS_ReportInfo
            CLS_REPORT = UnflrepBAL.GetReport(strName)

            If CLS_REPORT Is Nothing OrElse CLS_REPORT.Id <= 0 Then
                CLS_REPORT = New CLS_ReportInfo
            End If

            With CLS_REPORT
                .Name = strName
                .Description = strDescription
                .ReportType = CLS_ReportInfo.eReportType.Query
                .SQLStatement = strSQLStatement

                'Variables para el reporte[CLS_REPORTQUESTION]
                Dim ColReportQuestion As New List(Of CLS_ReportQuestionInfo)
                Dim BalDocumentoGeneralComprasCore As New ComprasCore.BusinessLayer.CLS_DocumentoGeneralBal
                Dim unflrepBAL1 As New ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL
                Dim unflEntITEMINFO As New ComprasCore.EntityObjects.CLS_ConfigGeneralInfo
                ' Reads the same config row as FormatoRC, here for its ID_OC value.
                unflEntITEMINFO = unflrepBAL1.GetEntityObject("Num_Doc = 1")

                Dim USR As New CLS_ReportQuestionInfo
                USR.FilterName = "@NUM_DOC"
                USR.FilterPrompt = "Folio de Documento"
                USR.FieldType = "NUMERO"
                USR.Obligatorio = True
                USR.CompareOperator = "="
                USR.HelpId = BalDocumentoGeneralComprasCore.GetHelp_DocumentoGeneralRep(unflEntITEMINFO.ID_OC)
                ColReportQuestion.Add(USR)

                If CLS_REPORT.ActualizarPorChk Then
                    intIdReporte = UnflrepBAL.Save(CLS_REPORT, ColReportQuestion)
                End If

                If .Id > 0 Then
                    intIdReporte = .Id
                Else
                    intIdReporte = intIdReporte
                End If

            End With

            If (CLS_REPORT.ActualizarPorChk) Then
                Dim Report As Byte() = My.Resources.COM_RPT_FORMATOOC
                Dim fileAttach As New CLS_FileAttach
                Dim infoReporte As New CLS_FileAttachInfo() With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = intIdReporte,
                        .AttachDate = Now,
                        .FileName = "COM_RPT_FORMATOOC.rpt",
                        .FileData = Report
                    }

                fileAttach.Save(infoReporte)
            End If

            Return intIdReporte

        Catch ex As Exception
            Dim strMessage As String = String.Format("CLS_BasicReportDAL.FormatoOC: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function

    ''' <summary>
    ''' Registers the special requisitions report, with two mandatory dates and a mandatory
    ''' priority.
    ''' </summary>
    Public Function ReqEspeciales() As Integer

        Try
            Dim intIdReporte As Integer = 0
            'Variables para el reporte[CLS_REPORT]
            Dim strName As String = rptReqEspeciales
            Dim strDescription As String = "Reporte de Requisiciones Especiales"
            Dim strSQLStatement As String
            'Actualización del SP
            Dim ReportBasicDAL As New CLS_BasicReportDAL
            ReportBasicDAL.ExecuteScript_SP_ReqEspeciales()

            ' Produces "EXEC SP_COM_ReqEspeciales @FHAINI,@FHAFIN,@TPOREQ". The arguments are
            ' positional, so the procedure's parameter order must be initial date, final date,
            ' priority.
            strSQLStatement = String.Format("EXEC {0} {1},{2},{3}", spReqEspeciales, "@FHAINI", "@FHAFIN", "@TPOREQ")
            Dim UnflrepBAL As New CLS_ReportBAL
            Dim CLS_REPORT As CLS_ReportInfo
            CLS_REPORT = UnflrepBAL.GetReport(strName)

            If CLS_REPORT Is Nothing OrElse CLS_REPORT.Id <= 0 Then
                CLS_REPORT = New CLS_ReportInfo
            End If

            With CLS_REPORT
                .Name = strName
                .Description = strDescription
                .ReportType = CLS_ReportInfo.eReportType.Query
                .SQLStatement = strSQLStatement

                'Variables para el reporte[CLS_REPORTQUESTION]
                Dim ColReportQuestion As New List(Of CLS_ReportQuestionInfo)

                Dim USR1 As New CLS_ReportQuestionInfo
                USR1.FilterName = "@FHAINI"
                USR1.FilterPrompt = "Fecha Inicial"
                USR1.FieldType = "FECHA"
                USR1.CompareOperator = "="
                USR1.Obligatorio = True
                ColReportQuestion.Add(USR1)

                Dim USR As New CLS_ReportQuestionInfo
                USR.FilterName = "@FHAFIN"
                USR.FilterPrompt = "Fecha Final"
                USR.FieldType = "FECHA"
                USR.CompareOperator = "="
                USR.Obligatorio = True
                ColReportQuestion.Add(USR)

                Dim BalPrioridad As New ComprasCore.BusinessLayer.CLS_PrioridadBAL
                Dim USRR As New CLS_ReportQuestionInfo
                USRR.FilterName = "@TPOREQ"
                USRR.FilterPrompt = "Prioridad"
                USRR.FieldType = "TEXTO"
                ' The priority prompt takes its help list from CLS_PrioridadBAL.
                USRR.HelpId = BalPrioridad.GetHelp_Prioridad()
                USRR.CompareOperator = "="
                USRR.Obligatorio = True
                USRR.DefaultValue = "E"  'E = Requisición Especial
                ColReportQuestion.Add(USRR)

                If CLS_REPORT.ActualizarPorChk Then
                    intIdReporte = UnflrepBAL.Save(CLS_REPORT, ColReportQuestion)
                End If

                If .Id > 0 Then
                    intIdReporte = .Id
                Else
                    intIdReporte = intIdReporte
                End If

            End With

            If (CLS_REPORT.ActualizarPorChk) Then
                ' The special requisitions layout is attached under the same report id, like the
                ' other format reports.
                Dim Report As Byte() = My.Resources.COM_RPT_RequisicionesEspeciales
                Dim fileAttach As New CLS_FileAttach
                Dim infoReporte As New CLS_FileAttachInfo() With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = intIdReporte,
                        .AttachDate = Now,
                        .FileName = "COM_RPT_RequisicionesEspeciales.rpt",
                        .FileData = Report
                    }

                fileAttach.Save(infoReporte)
            End If

            Return intIdReporte

        Catch ex As Exception
            Dim strMessage As String = String.Format("CLS_BasicReportDAL.ReqEspeciales: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function

    ''' <summary>
    ''' Registers the orders-by-date report with two mandatory date bounds.
    ''' </summary>
    Public Function OrdenCompraXFecha() As Integer

        Try
            Dim intIdReporte As Integer = 0
            'Variables para el reporte[CLS_REPORT]
            Dim strName As String = rptOCXFecha
            Dim strDescription As String = "Ordenes de Compra X Fecha"
            Dim strSQLStatement As String
            'Actualización del SP
            Dim ReportBasicDAL As New CLS_BasicReportDAL
            ReportBasicDAL.ExecuteScript_SP_OCXFecha()

            ' Produces "EXEC SP_COM_OCXFECHA @FTRO1,@FTRO2"; the arguments are bound by position
            ' to the initial and final dates.
            strSQLStatement = String.Format("EXEC {0} {1},{2}", spOCXFecha, "@FTRO1", "@FTRO2")
            Dim UnflrepBAL As New CLS_ReportBAL
            Dim CLS_REPORT As CLS_ReportInfo
            CLS_REPORT = UnflrepBAL.GetReport(strName)

            If CLS_REPORT Is Nothing OrElse CLS_REPORT.Id <= 0 Then
                CLS_REPORT = New CLS_ReportInfo
            End If

            With CLS_REPORT
                .Name = strName
                .Description = strDescription
                .ReportType = CLS_ReportInfo.eReportType.Query
                .SQLStatement = strSQLStatement

                'Variables para el reporte[CLS_REPORTQUESTION]
                Dim ColReportQuestion As New List(Of CLS_ReportQuestionInfo)

                Dim USR1 As New CLS_ReportQuestionInfo
                USR1.FilterName = "@FTRO1"
                USR1.FilterPrompt = "Fecha Inicial"
                USR1.FieldType = "FECHA"
                USR1.CompareOperator = "="
                USR1.Obligatorio = True
                ColReportQuestion.Add(USR1)

                Dim USR As New CLS_ReportQuestionInfo
                USR.FilterName = "@FTRO2"
                USR.FilterPrompt = "Fecha Final"
                USR.FieldType = "FECHA"
                USR.CompareOperator = "="
                USR.Obligatorio = True
                ColReportQuestion.Add(USR)

                If CLS_REPORT.ActualizarPorChk Then
                    intIdReporte = UnflrepBAL.Save(CLS_REPORT, ColReportQuestion)
                End If

                If .Id > 0 Then
                    intIdReporte = .Id
                Else
                    intIdReporte = intIdReporte
                End If

            End With

            If (CLS_REPORT.ActualizarPorChk) Then
                Dim Report As Byte() = My.Resources.COM_RPT_OCXFECHA
                Dim fileAttach As New CLS_FileAttach
                Dim infoReporte As New CLS_FileAttachInfo() With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = intIdReporte,
                        .AttachDate = Now,
                        .FileName = "COM_RPT_OCXFECHA.rpt",
                        .FileData = Report
                    }

                fileAttach.Save(infoReporte)
            End If

            Return intIdReporte

        Catch ex As Exception
            Dim strMessage As String = String.Format("CLS_BasicReportDAL.ReqEspeciales: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function


    'Metodo para acutalizar el SP_COMPRAS_CONFIGGENERAL
    Private Sub ExecuteScript_SP_COM_ConfigGeneral()
        ' Drops the procedure when sys.objects lists it as a SQL (P) or CLR (PC) procedure, then
        ' runs the embedded script as one batch on the system connection.
        Try
            'Para actualizar se tiene que borrar el SP antes
            SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spConfigGeneral), CONFIG.SystemConnectionString, _Timeout)
            'Actualización del SP
            SqlHelper.ExecuteNonQuery(My.Resources.SP_COM_CONFIGGENERAL, CONFIG.SystemConnectionString, _Timeout)
        Catch ex As Exception
            Dim strMessage As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_COM_ConfigGeneral: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Sub


    'Metodo para acutalizar el SP_COMPRAS_DOCUMENTOGENERAL
    Private Sub ExecuteScript_SP_DocumentoGeneralCOM_ID()
        ' DocumentoGeneralCOM_ID, DocumentoGeneralAcuse and FormatoOC all call this routine, so
        ' each of them drops and recreates the document procedure.
        Try
            'Para actualizar se tiene que borrar el SP antes
            SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spDocumentoGeneralCOM_ID), CONFIG.SystemConnectionString, _Timeout)
            'Actualización del SP
            SqlHelper.ExecuteNonQuery(My.Resources.SP_COM_DocumentoGeneralID, CONFIG.SystemConnectionString, _Timeout)

        Catch ex As Exception
            Dim strMessage As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_DocumentoGeneralCOM_ID: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try

    End Sub

    Private Sub ExecuteScript_SP_FormatoRC()
        Try
            'Para actualizar se tiene que borrar el SP antes
            SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spFormatoRC), CONFIG.SystemConnectionString, _Timeout)
            'Actualización del SP
            Dim strQuery As String = My.Resources.SP_COM_FORMATORC
            ' The script contains the token EPRODUCTENC, replaced with the real product header
            ' table before it runs. String.Replace is case-sensitive, so only that exact spelling
            ' is substituted.
            Dim strTableProduct As String = Functions.GetHeaderTableName("eProduct", CONFIG.SystemConnectionString)
            SqlHelper.ExecuteNonQuery(strQuery.Replace("EPRODUCTENC", strTableProduct), CONFIG.SystemConnectionString, _Timeout)

        Catch ex As Exception
            Dim strMessage As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_FormatoRC: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try

    End Sub

    Private Sub ExecuteScript_SP_OCXFecha()
        Try
            'Para actualizar se tiene que borrar el SP antes
            SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spOCXFecha), CONFIG.SystemConnectionString, _Timeout)
            'Actualización del SP
            Dim strQuery As String = My.Resources.SP_COM_OCXFECHA
            ' Same token substitution as the requisition format script, applied to the
            ' orders-by-date script.
            Dim strTableProduct As String = Functions.GetHeaderTableName("eProduct", CONFIG.SystemConnectionString)
            SqlHelper.ExecuteNonQuery(strQuery.Replace("EPRODUCTENC", strTableProduct), CONFIG.SystemConnectionString, _Timeout)

        Catch ex As Exception
            Dim strMessage As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_OCXFecha: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try

    End Sub

    Private Sub ExecuteScript_SP_ReqEspeciales()
        Try
            'Para actualizar se tiene que borrar el SP antes
            SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spReqEspeciales), CONFIG.SystemConnectionString, _Timeout)
            'Actualización del SP
            SqlHelper.ExecuteNonQuery(My.Resources.SP_COM_REQESPECIALES, CONFIG.SystemConnectionString, _Timeout)
        Catch ex As Exception
            Dim strMessage As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_ReqEspeciales: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try

    End Sub
    'Metodo para acutalizar el SP_COM_GeneraCierreDia
    Private Sub ExecuteScript_SP_COM_GeneraCierreDia()
        Try
            'Para actualizar se tiene que borrar el SP antes
            SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spGeneraCierreDia), CONFIG.SystemConnectionString, _Timeout)
            'Actualización del SP

            Dim strQuery As String = My.Resources.SP_COM_GeneraCierreDia

            ' Two tokens are substituted in turn: EPRODUCTENC with the product header table, then
            ' EAVISOENC with the eAviso header table.
            Dim strTableProduct As String = Functions.GetHeaderTableName("eProduct", CONFIG.SystemConnectionString)
            Dim strTableaAviso As String = Functions.GetHeaderTableName("eAviso", CONFIG.SystemConnectionString)

            SqlHelper.ExecuteNonQuery(strQuery.Replace("EPRODUCTENC", strTableProduct).Replace("EAVISOENC", strTableaAviso), CONFIG.SystemConnectionString, _Timeout)


        Catch ex As Exception
            Dim strMessage As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_COM_GeneraCierreDia: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Sub

    'Metodo para acutalizar el SP_COM_GeneraAperturaDia
    Private Sub ExecuteScript_SP_COM_GeneraApertura()
        Try
            'Para actualizar se tiene que borrar el SP antes
            SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spGeneraAperturaDia), CONFIG.SystemConnectionString, _Timeout)
            'Actualización del SP

            Dim strQuery As String = My.Resources.SP_COM_GeneraAperturaDia

            ' Only EAVISOENC is substituted in the opening script.
            Dim strTableaAviso As String = Functions.GetHeaderTableName("eAviso", CONFIG.SystemConnectionString)

            SqlHelper.ExecuteNonQuery(strQuery.Replace("EAVISOENC", strTableaAviso), CONFIG.SystemConnectionString, _Timeout)


        Catch ex As Exception
            Dim strMessage As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_COM_GeneraApertura: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Sub


    'Ejecución del Cierre del Día
    Public Function ExecuteCierreDiaCOM() As Boolean
        ' Runs the day-close procedure with no arguments. It returns True on success and throws
        ' otherwise, so False is never returned.
        Try
            SqlHelper.ExecuteNonQuery(String.Format("EXEC {0} ", spGeneraCierreDia), CONFIG.SystemConnectionString, _Timeout)
            Return True
        Catch ex As Exception
            Dim strMessage As String = String.Format("CLS_BasicReportDAL.ExecuteCierreDiaCOM: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function

    'Ejecución del Apertura del Día
    Public Function ExecuteAperturaCOM(ByVal Fecha As Date) As Boolean
        Try
            ' The date is sent as quoted year-month-day text without zero padding, so month 3 and
            ' day 5 become -3-5. Only the date part of Fecha is used.
            SqlHelper.ExecuteNonQuery(String.Format("EXEC {0} '{1}-{2}-{3}' ", spGeneraAperturaDia, Fecha.Year.ToString, Fecha.Month.ToString, Fecha.Day.ToString), CONFIG.SystemConnectionString, _Timeout)
            Return True
        Catch ex As Exception
            Dim strMessage As String = String.Format("CLS_BasicReportDAL.ExecuteAperturaCOM: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function

#End Region

End Class
End Namespace

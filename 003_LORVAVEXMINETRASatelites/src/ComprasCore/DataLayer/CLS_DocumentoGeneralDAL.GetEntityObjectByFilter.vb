Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects

Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Imports System.Collections.Generic

Namespace ComprasCore.DataLayer

    Partial Public Class CLS_DocumentoGeneralDAL


#Region "Load Methods"

        ''' <summary>Build a <see cref="CLS_DocumentoGeneralInfo">CLS_DocumentoGeneralInfo</see> from the record matching the given filter in eBook Headers/Details Table.</summary>
        ''' <param name="Filtro">Búsqueda en cabecera</param>
        ''' <returns>dataEntity - <see cref="CLS_DocumentoGeneralInfo">CLS_DocumentoGeneralInfo</see> table object</returns>
        Public Function GetEntityObject(Filtro As String) As CLS_DocumentoGeneralInfo
            ' Every failure here is caught below and re-raised as a plain Exception carrying only
            ' a prefixed message. That includes the table-name lookups, both queries, a missing
            ' column, and a value that cannot convert to its property type.
            Try
                ' Get Header Table Name 
                Dim strTN As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
                ' Both table names come from the same BookName before any query runs. The header
                ' query and the detail query therefore read the two tables of one book.
                Dim strTND As String = eBOOK.DataLayer.Functions.GetDetailTableName(BookName, CONFIG.SystemConnectionString)
                ' Filtro is inserted as raw SQL after "and", so it must be a complete boolean
                ' predicate on header columns. For example, Filtro "Factura = 'A1'" produces
                ' "Select * from <header> where num_doc > 0 and Factura = 'A1' ". Rows with
                ' num_doc of zero or less are never returned, whatever the filter says.
                Dim dtTable As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and {1} ", strTN, Filtro), CONFIG.SystemConnectionString)

                ' The entity is created before the row check. When no header row matches, the
                ' method still returns this instance with only constructor defaults. The detail
                ' query below then runs with that default Id.
                Dim dataEntity As New CLS_DocumentoGeneralInfo

                ' Translate data from DataTable to EntityObject
                If dtTable IsNot Nothing AndAlso dtTable.Rows.Count > 0 Then
                    ' Only Rows(0) is read, and the query has no ORDER BY, so if the filter
                    ' matches several headers, which one loads is up to the database. IIf
                    ' evaluates both arguments, so the column is looked up even when it is null,
                    ' and a column missing from the table raises an error. The Object result is
                    ' converted late-bound to the property type. A null num_doc becomes 0, which
                    ' then drives the detail lookup.
                    dataEntity.Id = IIf(IsDBNull(dtTable.Rows(0)("num_doc")), 0, dtTable.Rows(0)("num_doc"))
                    dataEntity.TipodeDocumento = IIf(IsDBNull(dtTable.Rows(0)("TipodeDocumento")), 0, dtTable.Rows(0)("TipodeDocumento"))
                    ' Text columns fall back to an empty string when the database holds NULL. NULL
                    ' and empty therefore look the same to callers of the entity.
                    dataEntity.ClaveProveedor = IIf(IsDBNull(dtTable.Rows(0)("ClaveProveedor")), "", dtTable.Rows(0)("ClaveProveedor"))
                    dataEntity.NombreProveedor = IIf(IsDBNull(dtTable.Rows(0)("NombreProveedor")), "", dtTable.Rows(0)("NombreProveedor"))
                    dataEntity.ClaveDepartamen = IIf(IsDBNull(dtTable.Rows(0)("ClaveDepartamen")), "", dtTable.Rows(0)("ClaveDepartamen"))
                    dataEntity.NombreDepartame = IIf(IsDBNull(dtTable.Rows(0)("NombreDepartame")), "", dtTable.Rows(0)("NombreDepartame"))
                    dataEntity.Estatus = IIf(IsDBNull(dtTable.Rows(0)("Estatus")), "", dtTable.Rows(0)("Estatus"))
                    dataEntity.TipoDescuento = IIf(IsDBNull(dtTable.Rows(0)("TipoDescuento")), "", dtTable.Rows(0)("TipoDescuento"))
                    ' Numeric columns fall back to 0 on NULL. A stored NULL discount or total is
                    ' indistinguishable from a real zero after loading.
                    dataEntity.Descuento = IIf(IsDBNull(dtTable.Rows(0)("Descuento")), 0, dtTable.Rows(0)("Descuento"))
                    dataEntity.TotalSubTotal = IIf(IsDBNull(dtTable.Rows(0)("TotalSubTotal")), 0, dtTable.Rows(0)("TotalSubTotal"))
                    dataEntity.TotalIVA = IIf(IsDBNull(dtTable.Rows(0)("TotalIVA")), 0, dtTable.Rows(0)("TotalIVA"))
                    dataEntity.TotalDescuentos = IIf(IsDBNull(dtTable.Rows(0)("TotalDescuentos")), 0, dtTable.Rows(0)("TotalDescuentos"))
                    dataEntity.TotalGeneral = IIf(IsDBNull(dtTable.Rows(0)("TotalGeneral")), 0, dtTable.Rows(0)("TotalGeneral"))
                    dataEntity.TipodeIVA = IIf(IsDBNull(dtTable.Rows(0)("TipodeIVA")), "", dtTable.Rows(0)("TipodeIVA"))
                    dataEntity.Factura = IIf(IsDBNull(dtTable.Rows(0)("Factura")), "", dtTable.Rows(0)("Factura"))
                    dataEntity.OrdendeCompra = IIf(IsDBNull(dtTable.Rows(0)("OrdendeCompra")), "", dtTable.Rows(0)("OrdendeCompra"))
                    dataEntity.Observaciones1 = IIf(IsDBNull(dtTable.Rows(0)("Observaciones1")), "", dtTable.Rows(0)("Observaciones1"))
                    dataEntity.Observaciones2 = IIf(IsDBNull(dtTable.Rows(0)("Observaciones2")), "", dtTable.Rows(0)("Observaciones2"))
                    dataEntity.Documento = IIf(IsDBNull(dtTable.Rows(0)("Documento")), 0, dtTable.Rows(0)("Documento"))
                    dataEntity.REF1 = IIf(IsDBNull(dtTable.Rows(0)("REF1")), 0, dtTable.Rows(0)("REF1"))
                    dataEntity.REF2 = IIf(IsDBNull(dtTable.Rows(0)("REF2")), 0, dtTable.Rows(0)("REF2"))
                    ' A NULL FechaDocumento is replaced by the current date and time at the moment
                    ' of loading. Loading the same record twice can therefore give different
                    ' dates.
                    dataEntity.FechaDocumento = IIf(IsDBNull(dtTable.Rows(0)("FechaDocumento")), Now, dtTable.Rows(0)("FechaDocumento"))
                    dataEntity.RetIVA = IIf(IsDBNull(dtTable.Rows(0)("RetIVA")), 0, dtTable.Rows(0)("RetIVA"))
                    dataEntity.RetISR = IIf(IsDBNull(dtTable.Rows(0)("RetISR")), 0, dtTable.Rows(0)("RetISR"))
                    dataEntity.RetFlete = IIf(IsDBNull(dtTable.Rows(0)("RetFlete")), 0, dtTable.Rows(0)("RetFlete"))
                    dataEntity.RetIVAxArren = IIf(IsDBNull(dtTable.Rows(0)("RetIVAxArren")), 0, dtTable.Rows(0)("RetIVAxArren"))
                    dataEntity.RetISRxArren = IIf(IsDBNull(dtTable.Rows(0)("RetISRxArren")), 0, dtTable.Rows(0)("RetISRxArren"))
                    dataEntity.GranTotal = IIf(IsDBNull(dtTable.Rows(0)("GranTotal")), 0, dtTable.Rows(0)("GranTotal"))
                    dataEntity.IEPS = IIf(IsDBNull(dtTable.Rows(0)("IEPS")), 0, dtTable.Rows(0)("IEPS"))
                    dataEntity.Autorizada = IIf(IsDBNull(dtTable.Rows(0)("Autorizada")), "", dtTable.Rows(0)("Autorizada"))
                    dataEntity.QuienAutoriza = IIf(IsDBNull(dtTable.Rows(0)("QuienAutoriza")), "", dtTable.Rows(0)("QuienAutoriza"))
                    dataEntity.ProcesadaOC = IIf(IsDBNull(dtTable.Rows(0)("ProcesadaOC")), "", dtTable.Rows(0)("ProcesadaOC"))
                    dataEntity.PorcTotalIVA = IIf(IsDBNull(dtTable.Rows(0)("PorcTotalIVA")), 0, dtTable.Rows(0)("PorcTotalIVA"))
                    dataEntity.TiempoEntrega = IIf(IsDBNull(dtTable.Rows(0)("TiempoEntrega")), "", dtTable.Rows(0)("TiempoEntrega"))
                    dataEntity.CondicionesPago = IIf(IsDBNull(dtTable.Rows(0)("CondicionesPago")), "", dtTable.Rows(0)("CondicionesPago"))
                    ' FechaEntrega uses the same rule: a NULL date is filled with the time of
                    ' loading, not with a fixed value.
                    dataEntity.FechaEntrega = IIf(IsDBNull(dtTable.Rows(0)("FechaEntrega")), Now, dtTable.Rows(0)("FechaEntrega"))
                    dataEntity.Uso = IIf(IsDBNull(dtTable.Rows(0)("Uso")), "", dtTable.Rows(0)("Uso"))
                    dataEntity.NumRequisicion = IIf(IsDBNull(dtTable.Rows(0)("NumRequisicion")), "", dtTable.Rows(0)("NumRequisicion"))
                    dataEntity.NumReqCompra = IIf(IsDBNull(dtTable.Rows(0)("NumReqCompra")), "", dtTable.Rows(0)("NumReqCompra"))
                    dataEntity.DoctoSD = IIf(IsDBNull(dtTable.Rows(0)("DoctoSD")), 0, dtTable.Rows(0)("DoctoSD"))
                    dataEntity.DoctoRA = IIf(IsDBNull(dtTable.Rows(0)("DoctoRA")), 0, dtTable.Rows(0)("DoctoRA"))
                    dataEntity.DoctoRC = IIf(IsDBNull(dtTable.Rows(0)("DoctoRC")), 0, dtTable.Rows(0)("DoctoRC"))
                    dataEntity.DoctoOrigen = IIf(IsDBNull(dtTable.Rows(0)("DoctoOrigen")), 0, dtTable.Rows(0)("DoctoOrigen"))
                    dataEntity.Prioridad = IIf(IsDBNull(dtTable.Rows(0)("Prioridad")), "", dtTable.Rows(0)("Prioridad"))
                    ' Definitiva falls back to False when NULL. Any non-null value is converted
                    ' late-bound to the property's type.
                    dataEntity.Definitiva = IIf(IsDBNull(dtTable.Rows(0)("Definitiva")), False, dtTable.Rows(0)("Definitiva"))
                    dataEntity.FueFaltante = IIf(IsDBNull(dtTable.Rows(0)("FueFaltante")), "", dtTable.Rows(0)("FueFaltante"))
                    dataEntity.ClaveProveedSAP = IIf(IsDBNull(dtTable.Rows(0)("ClaveProveedSAP")), "", dtTable.Rows(0)("ClaveProveedSAP"))
                    dataEntity.CentroDeCosto = IIf(IsDBNull(dtTable.Rows(0)("CentroDeCosto")), "", dtTable.Rows(0)("CentroDeCosto"))
                    ' TotalOC is given an empty string on NULL rather than 0. Its value then
                    ' depends on how the property's type accepts a string.
                    dataEntity.TotalOC = IIf(IsDBNull(dtTable.Rows(0)("TotalOC")), "", dtTable.Rows(0)("TotalOC"))
                    dataEntity.Monto = IIf(IsDBNull(dtTable.Rows(0)("Monto")), 0, dtTable.Rows(0)("Monto"))
                    dataEntity.TipodeCambio = IIf(IsDBNull(dtTable.Rows(0)("TipodeCambio")), 0, dtTable.Rows(0)("TipodeCambio"))
                    dataEntity.DescripcionOrde = IIf(IsDBNull(dtTable.Rows(0)("DescripcionOrde")), "", dtTable.Rows(0)("DescripcionOrde"))
                    dataEntity.Moneda = IIf(IsDBNull(dtTable.Rows(0)("Moneda")), "", dtTable.Rows(0)("Moneda"))
                    dataEntity.NumerodeProveed = IIf(IsDBNull(dtTable.Rows(0)("NumerodeProveed")), "", dtTable.Rows(0)("NumerodeProveed"))
                    ' FechaOrdendeCom falls back to 0 on NULL instead of Now. It does not follow
                    ' the rule used for FechaDocumento and FechaEntrega.
                    dataEntity.FechaOrdendeCom = IIf(IsDBNull(dtTable.Rows(0)("FechaOrdendeCom")), 0, dtTable.Rows(0)("FechaOrdendeCom"))
                End If


                '//////// DETALLES ////////////////////////

                dtTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0) and (num_doc={1})", strTND, dataEntity.Id), CONFIG.SystemConnectionString)

                ' One variable is reused for every row. A fresh instance is assigned on each pass,
                ' so the list holds separate objects.
                Dim obj As CLS_DocumentoGeneralDETInfo

                Dim lstSt As New List(Of CLS_DocumentoGeneralDETInfo)()

                ' With no header match, or a header whose num_doc has no detail rows, this block
                ' is skipped. Detalle then keeps whatever the entity holds at construction.
                If dtTable IsNot Nothing AndAlso dtTable.Rows.Count > 0 Then
                    '' Recorremos los registros para obtener cada uno de los campos
                    '' Bita_DesDGeneral
                    For Each item As Object In dtTable.Rows
                        ' Each detail row gets its own instance. Without this, every entry in
                        ' Detalle would point at the same object holding the last row's values.
                        obj = New CLS_DocumentoGeneralDETInfo()
                        ' idDet is read without the IsDBNull fallback used for the other fields. A
                        ' NULL or missing idDet fails the conversion and ends in the Catch block.
                        obj.Id = item("idDet")
                        ' Detail quantity, price and tax fields follow the header rule: NULL
                        ' becomes 0 and text becomes an empty string. A row with NULL Cantidad and
                        ' PrecioUnitario loads as 0 and 0.
                        obj.Cantidad = IIf(IsDBNull(item("Cantidad")), 0, item("Cantidad"))
                        obj.Codigo = IIf(IsDBNull(item("Codigo")), "", item("Codigo"))
                        obj.Descripcion = IIf(IsDBNull(item("Descripcion")), "", item("Descripcion"))
                        obj.PrecioUnitario = IIf(IsDBNull(item("PrecioUnitario")), 0, item("PrecioUnitario"))
                        obj.SubTotal = IIf(IsDBNull(item("SubTotal")), 0, item("SubTotal"))
                        obj.PorcIVA = IIf(IsDBNull(item("PorcIVA")), 0, item("PorcIVA"))
                        obj.PorcIEPS = IIf(IsDBNull(item("PorcIEPS")), 0, item("PorcIEPS"))
                        obj.ValorIVA = IIf(IsDBNull(item("ValorIVA")), 0, item("ValorIVA"))
                        obj.ValorIEPS = IIf(IsDBNull(item("ValorIEPS")), 0, item("ValorIEPS"))
                        obj.REFDET1 = IIf(IsDBNull(item("REFDET1")), 0, item("REFDET1"))
                        obj.Notas = IIf(IsDBNull(item("Notas")), "", item("Notas"))
                        ' The stock-movement quantities (CantSurtir through CantFaltante) each
                        ' read their own column. Each column must exist in the detail table, even
                        ' when its value is NULL.
                        obj.CantSurtir = IIf(IsDBNull(item("CantSurtir")), 0, item("CantSurtir"))
                        obj.CantSalidas = IIf(IsDBNull(item("CantSalidas")), 0, item("CantSalidas"))
                        obj.Existencia = IIf(IsDBNull(item("Existencia")), 0, item("Existencia"))
                        obj.CantCompra = IIf(IsDBNull(item("CantCompra")), 0, item("CantCompra"))
                        obj.CantReqAlmacen = IIf(IsDBNull(item("CantReqAlmacen")), 0, item("CantReqAlmacen"))
                        obj.CantReqCompra = IIf(IsDBNull(item("CantReqCompra")), 0, item("CantReqCompra"))
                        obj.Minimo = IIf(IsDBNull(item("Minimo")), 0, item("Minimo"))
                        obj.Maximo = IIf(IsDBNull(item("Maximo")), 0, item("Maximo"))
                        obj.DocSalida = IIf(IsDBNull(item("DocSalida")), 0, item("DocSalida"))
                        obj.DocReqCompra = IIf(IsDBNull(item("DocReqCompra")), 0, item("DocReqCompra"))
                        obj.DocReqAlmacen = IIf(IsDBNull(item("DocReqAlmacen")), 0, item("DocReqAlmacen"))
                        obj.CantAutCompra = IIf(IsDBNull(item("CantAutCompra")), 0, item("CantAutCompra"))
                        obj.CantFaltante = IIf(IsDBNull(item("CantFaltante")), 0, item("CantFaltante"))
                        ' FolioProveedor falls back to 0 on NULL even though it is a folio. Its
                        ' stored value is converted to whatever type the property declares.
                        obj.FolioProveedor = IIf(IsDBNull(item("FolioProveedor")), 0, item("FolioProveedor"))
                        ' Autorizado falls back to 0 on NULL, while the header's Autorizada falls
                        ' back to an empty string. The two flags are not read the same way.
                        obj.Autorizado = IIf(IsDBNull(item("Autorizado")), 0, item("Autorizado"))

                        ' Rows are appended in the order the detail query returns them. That query
                        ' has no ORDER BY, so line order is whatever the database yields.
                        dataEntity.Detalle.Add(obj)
                    Next
                End If

                ' The result always holds one header and the details whose num_doc equals its Id.
                ' When nothing matched, it holds the defaults described above.
                Return dataEntity
            Catch ex As Exception
                ' The message starts with the class and method name, so a failure can be traced in
                ' output that only shows text.
                Dim msg As String = String.Format("CLS_DocumentoGeneralDAL.GetEntityObject: {0}", ex.Message)
                ' The message is written to standard output before rethrowing. Console hosts see
                ' it even if the caller swallows the exception.
                System.Console.WriteLine(msg)
                ' The new exception carries only the message text. The original exception's type
                ' and stack trace are not passed on as an inner exception.
                Throw New Exception(msg)
            End Try
        End Function


#End Region

    End Class

End Namespace

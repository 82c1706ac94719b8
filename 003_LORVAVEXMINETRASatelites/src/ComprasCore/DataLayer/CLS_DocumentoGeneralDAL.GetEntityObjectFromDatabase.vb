' Loads one purchasing document by its number, reading a header table and a detail table whose
' names are resolved at run time from the class's BookName through the eBOOK data layer. The
' single header row is copied field by field into a CLS_DocumentoGeneralInfo, with each DBNull
' replaced by a type-specific default. Each detail row becomes a CLS_DocumentoGeneralDETInfo
' appended to that object's Detalle list. Any failure is written to the console and rethrown as a
' new exception carrying the method name.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.Satelites.Interfaces.Comun
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects

Namespace ComprasCore.DataLayer

    Partial Public Class CLS_DocumentoGeneralDAL

#Region "Metodos de obtencion de Entidades"

        ''' <summary>
        ''' Returns a new object even when no header row matches; in that case the header fields
        ''' keep whatever the new object starts with, and the detail query still runs.
        ''' </summary>
        Public Function GetEntityObject(ByVal Num_Doc As Integer, ByVal ConnString As String) As CLS_DocumentoGeneralInfo
            Try

                ' Both table names come from the same BookName and connection string, so the
                ' header (h) and detail (d) tables always belong to the same book.
                Dim h As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, ConnString)
                Dim d As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetDetailTableName(BookName, ConnString)
                ' Num_Doc is an Integer, so the formatted SQL holds only digits and an optional
                ' sign; for example 1205 gives "Select * from <header> where num_doc = 1205". Only
                ' the first returned row is read below, and any further matches are ignored.
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", h, Num_Doc), ConnString)
                Dim Objecto As New CLS_DocumentoGeneralInfo
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    ' IIf evaluates both branches before choosing, so the column is read even when
                    ' it is DBNull. A column missing from the table throws here and is handled by
                    ' the Catch. The conversion is applied only to the value IIf returns.
                    Objecto.Id = CInt(IIf(IsDBNull(dt.Rows(0)("num_doc")), 0, dt.Rows(0)("num_doc")))
                    ' Document-type and reference codes are held as Double, so a null becomes 0.0
                    ' rather than an empty string.
                    Objecto.TipodeDocumento = CDbl(IIf(IsDBNull(dt.Rows(0)("TipodeDocumento")), 0, dt.Rows(0)("TipodeDocumento")))
                    Objecto.ClaveProveedor = CStr(IIf(IsDBNull(dt.Rows(0)("ClaveProveedor")), "", dt.Rows(0)("ClaveProveedor")))
                    Objecto.NombreProveedor = CStr(IIf(IsDBNull(dt.Rows(0)("NombreProveedor")), "", dt.Rows(0)("NombreProveedor")))
                    Objecto.ClaveDepartamen = CStr(IIf(IsDBNull(dt.Rows(0)("ClaveDepartamen")), "", dt.Rows(0)("ClaveDepartamen")))
                    Objecto.NombreDepartame = CStr(IIf(IsDBNull(dt.Rows(0)("NombreDepartame")), "", dt.Rows(0)("NombreDepartame")))
                    Objecto.Estatus = CStr(IIf(IsDBNull(dt.Rows(0)("Estatus")), "", dt.Rows(0)("Estatus")))
                    Objecto.TipoDescuento = CStr(IIf(IsDBNull(dt.Rows(0)("TipoDescuento")), "", dt.Rows(0)("TipoDescuento")))
                    Objecto.Descuento = CDbl(IIf(IsDBNull(dt.Rows(0)("Descuento")), 0, dt.Rows(0)("Descuento")))
                    Objecto.TotalSubTotal = CDbl(IIf(IsDBNull(dt.Rows(0)("TotalSubTotal")), 0, dt.Rows(0)("TotalSubTotal")))
                    Objecto.TotalIVA = CDbl(IIf(IsDBNull(dt.Rows(0)("TotalIVA")), 0, dt.Rows(0)("TotalIVA")))
                    Objecto.TotalDescuentos = CDbl(IIf(IsDBNull(dt.Rows(0)("TotalDescuentos")), 0, dt.Rows(0)("TotalDescuentos")))
                    Objecto.TotalGeneral = CDbl(IIf(IsDBNull(dt.Rows(0)("TotalGeneral")), 0, dt.Rows(0)("TotalGeneral")))
                    Objecto.TipodeIVA = CStr(IIf(IsDBNull(dt.Rows(0)("TipodeIVA")), "", dt.Rows(0)("TipodeIVA")))
                    Objecto.Factura = CStr(IIf(IsDBNull(dt.Rows(0)("Factura")), "", dt.Rows(0)("Factura")))
                    Objecto.OrdendeCompra = CStr(IIf(IsDBNull(dt.Rows(0)("OrdendeCompra")), "", dt.Rows(0)("OrdendeCompra")))
                    Objecto.Observaciones1 = CStr(IIf(IsDBNull(dt.Rows(0)("Observaciones1")), "", dt.Rows(0)("Observaciones1")))
                    Objecto.Observaciones2 = CStr(IIf(IsDBNull(dt.Rows(0)("Observaciones2")), "", dt.Rows(0)("Observaciones2")))
                    Objecto.Documento = CDbl(IIf(IsDBNull(dt.Rows(0)("Documento")), 0, dt.Rows(0)("Documento")))
                    Objecto.REF1 = CDbl(IIf(IsDBNull(dt.Rows(0)("REF1")), 0, dt.Rows(0)("REF1")))
                    Objecto.REF2 = CDbl(IIf(IsDBNull(dt.Rows(0)("REF2")), 0, dt.Rows(0)("REF2")))
                    ' A null FechaDocumento becomes the current local time, so a document without
                    ' a date looks as if it were dated at load time.
                    Objecto.FechaDocumento = CDate(IIf(IsDBNull(dt.Rows(0)("FechaDocumento")), Now, dt.Rows(0)("FechaDocumento")))
                    Objecto.RetIVA = CDbl(IIf(IsDBNull(dt.Rows(0)("RetIVA")), 0, dt.Rows(0)("RetIVA")))
                    Objecto.RetISR = CDbl(IIf(IsDBNull(dt.Rows(0)("RetISR")), 0, dt.Rows(0)("RetISR")))
                    Objecto.RetFlete = CDbl(IIf(IsDBNull(dt.Rows(0)("RetFlete")), 0, dt.Rows(0)("RetFlete")))
                    Objecto.RetIVAxArren = CDbl(IIf(IsDBNull(dt.Rows(0)("RetIVAxArren")), 0, dt.Rows(0)("RetIVAxArren")))
                    Objecto.RetISRxArren = CDbl(IIf(IsDBNull(dt.Rows(0)("RetISRxArren")), 0, dt.Rows(0)("RetISRxArren")))
                    Objecto.GranTotal = CDbl(IIf(IsDBNull(dt.Rows(0)("GranTotal")), 0, dt.Rows(0)("GranTotal")))
                    Objecto.IEPS = CDbl(IIf(IsDBNull(dt.Rows(0)("IEPS")), 0, dt.Rows(0)("IEPS")))
                    Objecto.Autorizada = CStr(IIf(IsDBNull(dt.Rows(0)("Autorizada")), "", dt.Rows(0)("Autorizada")))
                    Objecto.QuienAutoriza = CStr(IIf(IsDBNull(dt.Rows(0)("QuienAutoriza")), "", dt.Rows(0)("QuienAutoriza")))
                    Objecto.ProcesadaOC = CStr(IIf(IsDBNull(dt.Rows(0)("ProcesadaOC")), "", dt.Rows(0)("ProcesadaOC")))
                    Objecto.PorcTotalIVA = CDbl(IIf(IsDBNull(dt.Rows(0)("PorcTotalIVA")), 0, dt.Rows(0)("PorcTotalIVA")))
                    Objecto.TiempoEntrega = CStr(IIf(IsDBNull(dt.Rows(0)("TiempoEntrega")), "", dt.Rows(0)("TiempoEntrega")))
                    Objecto.CondicionesPago = CStr(IIf(IsDBNull(dt.Rows(0)("CondicionesPago")), "", dt.Rows(0)("CondicionesPago")))
                    ' FechaEntrega follows the same rule: a null value becomes the moment of
                    ' loading.
                    Objecto.FechaEntrega = CDate(IIf(IsDBNull(dt.Rows(0)("FechaEntrega")), Now, dt.Rows(0)("FechaEntrega")))
                    Objecto.Uso = CStr(IIf(IsDBNull(dt.Rows(0)("Uso")), "", dt.Rows(0)("Uso")))
                    Objecto.NumRequisicion = CStr(IIf(IsDBNull(dt.Rows(0)("NumRequisicion")), "", dt.Rows(0)("NumRequisicion")))
                    Objecto.NumReqCompra = CStr(IIf(IsDBNull(dt.Rows(0)("NumReqCompra")), "", dt.Rows(0)("NumReqCompra")))
                    Objecto.DoctoSD = CDbl(IIf(IsDBNull(dt.Rows(0)("DoctoSD")), 0, dt.Rows(0)("DoctoSD")))
                    Objecto.DoctoRA = CDbl(IIf(IsDBNull(dt.Rows(0)("DoctoRA")), 0, dt.Rows(0)("DoctoRA")))
                    Objecto.DoctoRC = CDbl(IIf(IsDBNull(dt.Rows(0)("DoctoRC")), 0, dt.Rows(0)("DoctoRC")))
                    Objecto.DoctoOrigen = CDbl(IIf(IsDBNull(dt.Rows(0)("DoctoOrigen")), 0, dt.Rows(0)("DoctoOrigen")))
                    Objecto.Prioridad = CStr(IIf(IsDBNull(dt.Rows(0)("Prioridad")), "", dt.Rows(0)("Prioridad")))
                    ' A null Definitiva reads as False, which cannot be told apart from a stored
                    ' False.
                    Objecto.Definitiva = CBool(IIf(IsDBNull(dt.Rows(0)("Definitiva")), False, dt.Rows(0)("Definitiva")))
                    Objecto.FueFaltante = CStr(IIf(IsDBNull(dt.Rows(0)("FueFaltante")), "", dt.Rows(0)("FueFaltante")))
                    Objecto.ClaveProveedSAP = CStr(IIf(IsDBNull(dt.Rows(0)("ClaveProveedSAP")), "", dt.Rows(0)("ClaveProveedSAP")))
                    Objecto.CentroDeCosto = CStr(IIf(IsDBNull(dt.Rows(0)("CentroDeCosto")), "", dt.Rows(0)("CentroDeCosto")))
                    ' TotalOC, Monto and TipodeCambio are stored as strings but use different null
                    ' defaults: a null TotalOC gives "", while a null Monto or TipodeCambio gives
                    ' 0, which CStr turns into "0".
                    Objecto.TotalOC = CStr(IIf(IsDBNull(dt.Rows(0)("TotalOC")), "", dt.Rows(0)("TotalOC")))
                    Objecto.Monto = CStr(IIf(IsDBNull(dt.Rows(0)("Monto")), 0, dt.Rows(0)("Monto")))
                    Objecto.TipodeCambio = CStr(IIf(IsDBNull(dt.Rows(0)("TipodeCambio")), 0, dt.Rows(0)("TipodeCambio")))
                    Objecto.DescripcionOrde = CStr(IIf(IsDBNull(dt.Rows(0)("DescripcionOrde")), "", dt.Rows(0)("DescripcionOrde")))
                    Objecto.Moneda = CStr(IIf(IsDBNull(dt.Rows(0)("Moneda")), "", dt.Rows(0)("Moneda")))
                    Objecto.NumerodeProveed = CStr(IIf(IsDBNull(dt.Rows(0)("NumerodeProveed")), "", dt.Rows(0)("NumerodeProveed")))
                    ' A null FechaOrdendeCom likewise becomes the string "0" rather than a date or
                    ' an empty string.
                    Objecto.FechaOrdendeCom = CStr(IIf(IsDBNull(dt.Rows(0)("FechaOrdendeCom")), 0, dt.Rows(0)("FechaOrdendeCom")))
                End If
                ' The header table is reused as dt here. The num_doc>0 condition means that a
                ' Num_Doc of 0 or below never returns detail rows, even if such rows exist.
                dt = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", d, Num_Doc), ConnString)
                Dim Lista As New List(Of CLS_DocumentoGeneralDETInfo)
                Dim det As CLS_DocumentoGeneralDETInfo
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    ' DataRowCollection is enumerated without a generic type, so row is inferred
                    ' as Object. Every row(...) lookup below is therefore resolved at run time.
                    For Each row In dt.Rows
                        det = New CLS_DocumentoGeneralDETInfo
                        ' idDet is the only detail column read without a DBNull default, so a null
                        ' value there fails conversion and reaches the Catch.
                        det.Id = row("idDet")
                        ' The remaining quantity, price, tax and reference columns default to 0 on
                        ' DBNull, so a missing amount cannot be told apart from a stored zero.
                        det.Cantidad = CDbl(IIf(IsDBNull(row("Cantidad")), 0, row("Cantidad")))
                        det.Codigo = CStr(IIf(IsDBNull(row("Codigo")), "", row("Codigo")))
                        det.Descripcion = CStr(IIf(IsDBNull(row("Descripcion")), "", row("Descripcion")))
                        det.PrecioUnitario = CDbl(IIf(IsDBNull(row("PrecioUnitario")), 0, row("PrecioUnitario")))
                        det.SubTotal = CDbl(IIf(IsDBNull(row("SubTotal")), 0, row("SubTotal")))
                        det.PorcIVA = CDbl(IIf(IsDBNull(row("PorcIVA")), 0, row("PorcIVA")))
                        det.PorcIEPS = CDbl(IIf(IsDBNull(row("PorcIEPS")), 0, row("PorcIEPS")))
                        det.ValorIVA = CDbl(IIf(IsDBNull(row("ValorIVA")), 0, row("ValorIVA")))
                        det.ValorIEPS = CDbl(IIf(IsDBNull(row("ValorIEPS")), 0, row("ValorIEPS")))
                        det.REFDET1 = CDbl(IIf(IsDBNull(row("REFDET1")), 0, row("REFDET1")))
                        det.Notas = CStr(IIf(IsDBNull(row("Notas")), "", row("Notas")))
                        det.CantSurtir = CDbl(IIf(IsDBNull(row("CantSurtir")), 0, row("CantSurtir")))
                        det.CantSalidas = CDbl(IIf(IsDBNull(row("CantSalidas")), 0, row("CantSalidas")))
                        det.Existencia = CDbl(IIf(IsDBNull(row("Existencia")), 0, row("Existencia")))
                        det.CantCompra = CDbl(IIf(IsDBNull(row("CantCompra")), 0, row("CantCompra")))
                        det.CantReqAlmacen = CDbl(IIf(IsDBNull(row("CantReqAlmacen")), 0, row("CantReqAlmacen")))
                        det.CantReqCompra = CDbl(IIf(IsDBNull(row("CantReqCompra")), 0, row("CantReqCompra")))
                        det.Minimo = CDbl(IIf(IsDBNull(row("Minimo")), 0, row("Minimo")))
                        det.Maximo = CDbl(IIf(IsDBNull(row("Maximo")), 0, row("Maximo")))
                        det.DocSalida = CDbl(IIf(IsDBNull(row("DocSalida")), 0, row("DocSalida")))
                        det.DocReqCompra = CDbl(IIf(IsDBNull(row("DocReqCompra")), 0, row("DocReqCompra")))
                        det.DocReqAlmacen = CDbl(IIf(IsDBNull(row("DocReqAlmacen")), 0, row("DocReqAlmacen")))
                        det.CantAutCompra = CDbl(IIf(IsDBNull(row("CantAutCompra")), 0, row("CantAutCompra")))
                        det.CantFaltante = CDbl(IIf(IsDBNull(row("CantFaltante")), 0, row("CantFaltante")))
                        ' CInt rounds fractional values to the nearest even integer, so a stored
                        ' 2.5 becomes 2 and 3.5 becomes 4.
                        det.FolioProveedor = CInt(IIf(IsDBNull(row("FolioProveedor")), 0, row("FolioProveedor")))
                        det.Autorizado = CInt(IIf(IsDBNull(row("Autorizado")), 0, row("Autorizado")))
                        ' Rows are appended in the order the database returns them. The query has
                        ' no ORDER BY, so callers should not rely on line order. Detalle is
                        ' expected to be a list already created by the entity object.
                        Objecto.Detalle.Add(det)
                    Next
                End If
                ' The caller receives the same instance that was filled above, with its header
                ' fields and detail lines populated.
                Return Objecto
            Catch ex As Exception
                ' Only the message is carried over. The original exception type, stack trace and
                ' inner exception are not attached to the new exception thrown below.
                Dim msj As String = String.Format("CLS_DocumentoGeneralDAL.GetEntityObject: {0}", ex.Message)
                ' The message goes to standard output before rethrowing, so it appears even when
                ' the caller discards the exception.
                Console.WriteLine(msj)
                Throw New Exception(msj)
            End Try
        End Function


#End Region

    End Class
End Namespace

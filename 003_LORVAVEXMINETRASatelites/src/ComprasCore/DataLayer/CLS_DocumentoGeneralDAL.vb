' Loads one purchasing document from a pair of tables, a header table and a detail table, whose
' names are looked up from BookName through the system connection string. The header's first
' matching row fills a CLS_DocumentoGeneralInfo field by field, and each detail row becomes a
' CLS_DocumentoGeneralDETInfo added to that object's Detalle list. Database nulls are replaced
' with neutral defaults as they are read. Any failure along the way is reported on the console and
' rethrown as a single exception naming the method.
Imports System.Data
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects

Namespace ComprasCore.DataLayer

    Partial Public Class CLS_DocumentoGeneralDAL


#Region " METODOS SELECT"


        ''' <summary>
        ''' Returns the header and its lines for document number Num_Doc. If no header row matches,
        ''' the object comes back with its default values, but the detail query still runs, so
        ''' matching lines are still attached to it.
        ''' </summary>
        Public Function GetEntityObject(ByVal Num_Doc As Integer) As EntityObjects.CLS_DocumentoGeneralInfo

            ' The table-name lookups sit inside the Try, so a failure to resolve either name also
            ' goes through the Catch below.
            Try
                ' Both names come from the same BookName, so the header and detail queries always
                ' read the same book. Each name is put straight into the SQL text.
                Dim TablaEncabezado As String = Functions.GetHeaderTableName(BookName, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Dim TablaDetalle As String = Functions.GetDetailTableName(BookName, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Dim sqlstring As String
                Dim DT As DataTable

                'obtiene encabezado
                sqlstring = String.Format("Select * from {0} where num_doc = {1}", TablaEncabezado, Num_Doc)
                ' The header and detail reads are two separate calls on the system connection
                ' string, so nothing here runs them together as one unit.
                DT = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sqlstring, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Dim Objeto As New EntityObjects.CLS_DocumentoGeneralInfo
                ' Only the first row is read. Any further rows with the same num_doc are ignored.
                If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then
                    ' Each assignment reads its column by name, so a column missing from the table
                    ' raises an exception that the Catch wraps. IIf evaluates both branches. That
                    ' is harmless here because reading a null cell returns DBNull rather than
                    ' throwing.
                    Objeto.Id = CInt(IIf(IsDBNull(DT.Rows(0)("num_doc")), 0, DT.Rows(0)("num_doc")))
                    Objeto.TipodeDocumento = CDbl(IIf(IsDBNull(DT.Rows(0)("TipodeDocumento")), 0, DT.Rows(0)("TipodeDocumento")))
                    Objeto.ClaveProveedor = CStr(IIf(IsDBNull(DT.Rows(0)("ClaveProveedor")), "", DT.Rows(0)("ClaveProveedor")))
                    Objeto.NombreProveedor = CStr(IIf(IsDBNull(DT.Rows(0)("NombreProveedor")), "", DT.Rows(0)("NombreProveedor")))
                    Objeto.ClaveDepartamen = CStr(IIf(IsDBNull(DT.Rows(0)("ClaveDepartamen")), "", DT.Rows(0)("ClaveDepartamen")))
                    Objeto.NombreDepartame = CStr(IIf(IsDBNull(DT.Rows(0)("NombreDepartame")), "", DT.Rows(0)("NombreDepartame")))
                    Objeto.Estatus = CStr(IIf(IsDBNull(DT.Rows(0)("Estatus")), "", DT.Rows(0)("Estatus")))
                    Objeto.TipoDescuento = CStr(IIf(IsDBNull(DT.Rows(0)("TipoDescuento")), "", DT.Rows(0)("TipoDescuento")))
                    Objeto.Descuento = CDbl(IIf(IsDBNull(DT.Rows(0)("Descuento")), 0, DT.Rows(0)("Descuento")))
                    Objeto.TotalSubTotal = CDbl(IIf(IsDBNull(DT.Rows(0)("TotalSubTotal")), 0, DT.Rows(0)("TotalSubTotal")))
                    Objeto.TotalIVA = CDbl(IIf(IsDBNull(DT.Rows(0)("TotalIVA")), 0, DT.Rows(0)("TotalIVA")))
                    Objeto.TotalDescuentos = CDbl(IIf(IsDBNull(DT.Rows(0)("TotalDescuentos")), 0, DT.Rows(0)("TotalDescuentos")))
                    Objeto.TotalGeneral = CDbl(IIf(IsDBNull(DT.Rows(0)("TotalGeneral")), 0, DT.Rows(0)("TotalGeneral")))
                    Objeto.TipodeIVA = CStr(IIf(IsDBNull(DT.Rows(0)("TipodeIVA")), "", DT.Rows(0)("TipodeIVA")))
                    Objeto.Factura = CStr(IIf(IsDBNull(DT.Rows(0)("Factura")), "", DT.Rows(0)("Factura")))
                    Objeto.OrdendeCompra = CStr(IIf(IsDBNull(DT.Rows(0)("OrdendeCompra")), "", DT.Rows(0)("OrdendeCompra")))
                    Objeto.Observaciones1 = CStr(IIf(IsDBNull(DT.Rows(0)("Observaciones1")), "", DT.Rows(0)("Observaciones1")))
                    Objeto.Observaciones2 = CStr(IIf(IsDBNull(DT.Rows(0)("Observaciones2")), "", DT.Rows(0)("Observaciones2")))
                    Objeto.Documento = CDbl(IIf(IsDBNull(DT.Rows(0)("Documento")), 0, DT.Rows(0)("Documento")))
                    Objeto.REF1 = CDbl(IIf(IsDBNull(DT.Rows(0)("REF1")), 0, DT.Rows(0)("REF1")))
                    Objeto.REF2 = CDbl(IIf(IsDBNull(DT.Rows(0)("REF2")), 0, DT.Rows(0)("REF2")))
                    ' A null FechaDocumento becomes the current time, so a missing date cannot be
                    ' told apart from one stamped at the moment of loading. FechaEntrega below
                    ' follows the same rule.
                    Objeto.FechaDocumento = CDate(IIf(IsDBNull(DT.Rows(0)("FechaDocumento")), Now, DT.Rows(0)("FechaDocumento")))
                    Objeto.RetIVA = CDbl(IIf(IsDBNull(DT.Rows(0)("RetIVA")), 0, DT.Rows(0)("RetIVA")))
                    Objeto.RetISR = CDbl(IIf(IsDBNull(DT.Rows(0)("RetISR")), 0, DT.Rows(0)("RetISR")))
                    Objeto.RetFlete = CDbl(IIf(IsDBNull(DT.Rows(0)("RetFlete")), 0, DT.Rows(0)("RetFlete")))
                    Objeto.RetIVAxArren = CDbl(IIf(IsDBNull(DT.Rows(0)("RetIVAxArren")), 0, DT.Rows(0)("RetIVAxArren")))
                    Objeto.RetISRxArren = CDbl(IIf(IsDBNull(DT.Rows(0)("RetISRxArren")), 0, DT.Rows(0)("RetISRxArren")))
                    Objeto.GranTotal = CDbl(IIf(IsDBNull(DT.Rows(0)("GranTotal")), 0, DT.Rows(0)("GranTotal")))
                    Objeto.IEPS = CDbl(IIf(IsDBNull(DT.Rows(0)("IEPS")), 0, DT.Rows(0)("IEPS")))

                    Objeto.Autorizada = CStr(IIf(IsDBNull(DT.Rows(0)("Autorizada")), "", DT.Rows(0)("Autorizada")))
                    Objeto.QuienAutoriza = CStr(IIf(IsDBNull(DT.Rows(0)("QuienAutoriza")), "", DT.Rows(0)("QuienAutoriza")))
                    Objeto.ProcesadaOC = CStr(IIf(IsDBNull(DT.Rows(0)("ProcesadaOC")), "", DT.Rows(0)("ProcesadaOC")))
                    Objeto.PorcTotalIVA = CDbl(IIf(IsDBNull(DT.Rows(0)("PorcTotalIVA")), 0, DT.Rows(0)("PorcTotalIVA")))
                    Objeto.TiempoEntrega = CStr(IIf(IsDBNull(DT.Rows(0)("TiempoEntrega")), "", DT.Rows(0)("TiempoEntrega")))
                    Objeto.CondicionesPago = CStr(IIf(IsDBNull(DT.Rows(0)("CondicionesPago")), "", DT.Rows(0)("CondicionesPago")))
                    Objeto.FechaEntrega = CDate(IIf(IsDBNull(DT.Rows(0)("FechaEntrega")), Now, DT.Rows(0)("FechaEntrega")))

                    Objeto.Uso = CStr(IIf(IsDBNull(DT.Rows(0)("Uso")), "", DT.Rows(0)("Uso")))
                    Objeto.NumRequisicion = CStr(IIf(IsDBNull(DT.Rows(0)("NumRequisicion")), "", DT.Rows(0)("NumRequisicion")))
                    Objeto.NumReqCompra = CStr(IIf(IsDBNull(DT.Rows(0)("NumReqCompra")), "", DT.Rows(0)("NumReqCompra")))
                    Objeto.DoctoSD = CDbl(IIf(IsDBNull(DT.Rows(0)("DoctoSD")), 0, DT.Rows(0)("DoctoSD")))
                    Objeto.DoctoRA = CDbl(IIf(IsDBNull(DT.Rows(0)("DoctoRA")), 0, DT.Rows(0)("DoctoRA")))
                    Objeto.DoctoRC = CDbl(IIf(IsDBNull(DT.Rows(0)("DoctoRC")), 0, DT.Rows(0)("DoctoRC")))
                    Objeto.DoctoOrigen = CDbl(IIf(IsDBNull(DT.Rows(0)("DoctoOrigen")), 0, DT.Rows(0)("DoctoOrigen")))
                    Objeto.Prioridad = CStr(IIf(IsDBNull(DT.Rows(0)("Prioridad")), "", DT.Rows(0)("Prioridad")))
                    ' A null Definitiva reads as False. Otherwise CBool converts the stored value,
                    ' so any nonzero number also gives True.
                    Objeto.Definitiva = CBool(IIf(IsDBNull(DT.Rows(0)("Definitiva")), False, DT.Rows(0)("Definitiva")))
                    Objeto.FueFaltante = CStr(IIf(IsDBNull(DT.Rows(0)("FueFaltante")), "", DT.Rows(0)("FueFaltante")))
                    Objeto.ClaveProveedSAP = CStr(IIf(IsDBNull(DT.Rows(0)("ClaveProveedSAP")), "", DT.Rows(0)("ClaveProveedSAP")))
                    Objeto.CentroDeCosto = CStr(IIf(IsDBNull(DT.Rows(0)("CentroDeCosto")), "", DT.Rows(0)("CentroDeCosto")))
                    ' TotalOC is kept as text, and a null becomes an empty string.
                    Objeto.TotalOC = CStr(IIf(IsDBNull(DT.Rows(0)("TotalOC")), "", DT.Rows(0)("TotalOC")))

                    ' Unlike most text fields, Monto and TipodeCambio default to the number 0
                    ' before CStr, so a null becomes the string "0" rather than "".
                    Objeto.Monto = CStr(IIf(IsDBNull(DT.Rows(0)("Monto")), 0, DT.Rows(0)("Monto")))
                    Objeto.TipodeCambio = CStr(IIf(IsDBNull(DT.Rows(0)("TipodeCambio")), 0, DT.Rows(0)("TipodeCambio")))
                    Objeto.DescripcionOrde = CStr(IIf(IsDBNull(DT.Rows(0)("DescripcionOrde")), "", DT.Rows(0)("DescripcionOrde")))
                    Objeto.Moneda = CStr(IIf(IsDBNull(DT.Rows(0)("Moneda")), "", DT.Rows(0)("Moneda")))
                    Objeto.NumerodeProveed = CStr(IIf(IsDBNull(DT.Rows(0)("NumerodeProveed")), "", DT.Rows(0)("NumerodeProveed")))

                    ' FechaOrdendeCom is stored as text too. A null becomes "0", and any other
                    ' value is turned into a string by CStr according to the current culture.
                    Objeto.FechaOrdendeCom = CStr(IIf(IsDBNull(DT.Rows(0)("FechaOrdendeCom")), 0, DT.Rows(0)("FechaOrdendeCom")))


                End If

                'obtiene detalle
                sqlstring = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", TablaDetalle, Num_Doc)
                ' DT is reused for the detail rows, which replaces the header table read above.
                ' Objeto has already taken everything it needs from it.
                DT = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sqlstring, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

                Dim Lista As New List(Of EntityObjects.CLS_DocumentoGeneralDETInfo)
                Dim ObjetoDet As EntityObjects.CLS_DocumentoGeneralDETInfo
                ' With no detail rows, Detalle is left exactly as the new object created it.
                If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then
                    ' Rows are added in the order the query returns them. The SQL has no ORDER BY,
                    ' so that order is whatever the database supplies.
                    For Each row In DT.Rows
                        ' A new instance is created on every pass, so each list entry is a
                        ' separate object and none is shared between rows.
                        ObjetoDet = New EntityObjects.CLS_DocumentoGeneralDETInfo
                        ' Unlike the other columns, idDet is converted with no null check. A null
                        ' idDet makes CInt throw, which fails the whole load through the Catch.
                        ObjetoDet.Id = CInt(row("idDet"))
                        ObjetoDet.Cantidad = CDbl(IIf(IsDBNull(row("Cantidad")), 0, row("Cantidad")))
                        ObjetoDet.Codigo = CStr(IIf(IsDBNull(row("Codigo")), "", row("Codigo")))
                        ObjetoDet.Descripcion = CStr(IIf(IsDBNull(row("Descripcion")), "", row("Descripcion")))
                        ObjetoDet.PrecioUnitario = CDbl(IIf(IsDBNull(row("PrecioUnitario")), 0, row("PrecioUnitario")))
                        ObjetoDet.SubTotal = CDbl(IIf(IsDBNull(row("SubTotal")), 0, row("SubTotal")))
                        ObjetoDet.PorcIVA = CDbl(IIf(IsDBNull(row("PorcIVA")), 0, row("PorcIVA")))
                        ObjetoDet.PorcIEPS = CDbl(IIf(IsDBNull(row("PorcIEPS")), 0, row("PorcIEPS")))
                        ObjetoDet.ValorIVA = CDbl(IIf(IsDBNull(row("ValorIVA")), 0, row("ValorIVA")))
                        ObjetoDet.ValorIEPS = CDbl(IIf(IsDBNull(row("ValorIEPS")), 0, row("ValorIEPS")))
                        ObjetoDet.REFDET1 = CDbl(IIf(IsDBNull(row("REFDET1")), 0, row("REFDET1")))
                        ObjetoDet.Notas = CStr(IIf(IsDBNull(row("Notas")), "", row("Notas")))
                        ObjetoDet.CantSurtir = CDbl(IIf(IsDBNull(row("CantSurtir")), 0, row("CantSurtir")))
                        ObjetoDet.CantSalidas = CDbl(IIf(IsDBNull(row("CantSalidas")), 0, row("CantSalidas")))
                        ObjetoDet.Existencia = CDbl(IIf(IsDBNull(row("Existencia")), 0, row("Existencia")))
                        ObjetoDet.CantCompra = CDbl(IIf(IsDBNull(row("CantCompra")), 0, row("CantCompra")))
                        ObjetoDet.CantReqAlmacen = CDbl(IIf(IsDBNull(row("CantReqAlmacen")), 0, row("CantReqAlmacen")))
                        ObjetoDet.CantReqCompra = CDbl(IIf(IsDBNull(row("CantReqCompra")), 0, row("CantReqCompra")))
                        ObjetoDet.Minimo = CDbl(IIf(IsDBNull(row("Minimo")), 0, row("Minimo")))
                        ObjetoDet.Maximo = CDbl(IIf(IsDBNull(row("Maximo")), 0, row("Maximo")))
                        ObjetoDet.DocSalida = CDbl(IIf(IsDBNull(row("DocSalida")), 0, row("DocSalida")))
                        ObjetoDet.DocReqCompra = CDbl(IIf(IsDBNull(row("DocReqCompra")), 0, row("DocReqCompra")))
                        ObjetoDet.DocReqAlmacen = CDbl(IIf(IsDBNull(row("DocReqAlmacen")), 0, row("DocReqAlmacen")))
                        ObjetoDet.CantAutCompra = CDbl(IIf(IsDBNull(row("CantAutCompra")), 0, row("CantAutCompra")))
                        ObjetoDet.CantFaltante = CDbl(IIf(IsDBNull(row("CantFaltante")), 0, row("CantFaltante")))
                        ' FolioProveedor and Autorizado are converted with CInt. Fractional stored
                        ' values are rounded to the nearest integer, with ties going to the even
                        ' number.
                        ObjetoDet.FolioProveedor = CInt(IIf(IsDBNull(row("FolioProveedor")), 0, row("FolioProveedor")))
                        ObjetoDet.Autorizado = CInt(IIf(IsDBNull(row("Autorizado")), 0, row("Autorizado")))

                        ' The lines are attached to the header object's own Detalle collection,
                        ' which is how callers receive them together with the header.
                        Objeto.Detalle.Add(ObjetoDet)

                    Next
                End If

                ' The result is returned in both cases: a matched header and a header with no
                ' matching row.
                Return Objeto

            Catch ex As Exception
                ' The message is the method name plus the original text, for example
                ' "CLS_DocumentoGeneralDAL.GetEntityObject: <original message>". Callers catching
                ' this exception see only that text, not the original exception type.
                Dim msg As String = String.Format("CLS_DocumentoGeneralDAL.GetEntityObject: {0}", ex.Message)
                ' The same text is written to the console before the exception is thrown, so the
                ' failure is also visible in console output even if the caller handles the
                ' exception.
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try


        End Function

#End Region


    End Class

End Namespace

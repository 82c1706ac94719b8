Imports System
Imports System.Collections.Generic
Imports System.Data

Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess

Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects

Namespace ComprasCore.DataLayer
Partial Public Class CLS_DocumentoGeneralDAL


#Region " PROPIEDADES "

    ''' <summary>
    ''' Loads purchase document headers from the COM_DocumentoGeneralENC table, the table name held
    ''' in the public HeaderTableName constant. GetDocumentosXFiltro adds a caller-supplied
    ''' condition to a fixed query, maps each returned row into a new CLS_DocumentoGeneralInfo with
    ''' a default for every null column, and returns the list newest first. No state is kept between
    ''' calls; each call opens its own query through SqlHelper on CONFIG.SystemConnectionString.
    ''' </summary>
    Public Const HeaderTableName As String = "COM_DocumentoGeneralENC"

#End Region

#Region " METODOS PUBLICOS "


    ''' <summary>
    ''' Filtro must be a complete SQL boolean expression over the table's columns. It is inserted
    ''' verbatim between two fixed conditions, so an expression that uses OR should be wrapped in
    ''' parentheses: AND binds tighter, and an unwrapped "a or b" would make the fixed conditions
    ''' apply only to part of it.
    ''' </summary>
    Public Function GetDocumentosXFiltro(ByVal Filtro As String) As List(Of CLS_DocumentoGeneralInfo)

        Dim FunctionResult As List(Of CLS_DocumentoGeneralInfo) = Nothing

        ' The list is created before the query so a query with no matching rows still returns an
        ' empty list rather than Nothing.
        Dim FDocumentos As New List(Of CLS_DocumentoGeneralInfo)
        Dim Doc As CLS_DocumentoGeneralInfo = Nothing
        Dim dt As DataTable = Nothing

        Try

            ' For example, Filtro "TipodeDocumento = 3" yields "Select * from
            ' COM_DocumentoGeneralENC where num_doc > 0 and TipodeDocumento = 3 and FechaDocumento
            ' is not null order by FechaDocumento desc". Rows with num_doc of zero or less, or
            ' with no FechaDocumento, are never returned.
            dt = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and {1} and FechaDocumento is not null order by FechaDocumento desc ", HeaderTableName, Filtro), CONFIG.SystemConnectionString)

            ' A null table or a table with no rows both fall through to returning the empty list.
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    For r As Integer = 0 To dt.Rows.Count - 1
                        Doc = New CLS_DocumentoGeneralInfo
                        ' IIf evaluates both of its arguments, so the column is always read even
                        ' when it is null. Reading a column name that is missing from the result
                        ' throws, and the Catch block below reports it. Because the query keeps
                        ' only num_doc > 0, the 0 fallback here is not reached in practice.
                        Doc.Id = IIf(IsDBNull(dt.Rows.Item(r).Item("num_doc")), 0, dt.Rows(r).Item("num_doc"))
                        ' Null defaults follow one pattern throughout: numeric fields get 0, text
                        ' fields get an empty string, dates get the current time, and the
                        ' Definitiva flag gets False.
                        Doc.TipodeDocumento = IIf(IsDBNull(dt.Rows.Item(r).Item("TipodeDocumento")), 0, dt.Rows(r).Item("TipodeDocumento"))
                        Doc.ClaveProveedor = IIf(IsDBNull(dt.Rows.Item(r).Item("ClaveProveedor")), "", dt.Rows(r).Item("ClaveProveedor"))
                        Doc.NombreProveedor = IIf(IsDBNull(dt.Rows.Item(r).Item("NombreProveedor")), "", dt.Rows(r).Item("NombreProveedor"))
                        Doc.ClaveDepartamen = IIf(IsDBNull(dt.Rows.Item(r).Item("ClaveDepartamen")), "", dt.Rows(r).Item("ClaveDepartamen"))
                        Doc.NombreDepartame = IIf(IsDBNull(dt.Rows.Item(r).Item("NombreDepartame")), "", dt.Rows(r).Item("NombreDepartame"))
                        Doc.Estatus = IIf(IsDBNull(dt.Rows.Item(r).Item("Estatus")), "", dt.Rows(r).Item("Estatus"))
                        Doc.TipoDescuento = IIf(IsDBNull(dt.Rows.Item(r).Item("TipoDescuento")), "", dt.Rows(r).Item("TipoDescuento"))
                        Doc.Descuento = IIf(IsDBNull(dt.Rows.Item(r).Item("Descuento")), 0, dt.Rows(r).Item("Descuento"))
                        Doc.TotalSubTotal = IIf(IsDBNull(dt.Rows.Item(r).Item("TotalSubTotal")), 0, dt.Rows(r).Item("TotalSubTotal"))
                        Doc.TotalIVA = IIf(IsDBNull(dt.Rows.Item(r).Item("TotalIVA")), 0, dt.Rows(r).Item("TotalIVA"))
                        Doc.TotalDescuentos = IIf(IsDBNull(dt.Rows.Item(r).Item("TotalDescuentos")), 0, dt.Rows(r).Item("TotalDescuentos"))
                        Doc.TotalGeneral = IIf(IsDBNull(dt.Rows.Item(r).Item("TotalGeneral")), 0, dt.Rows(r).Item("TotalGeneral"))
                        Doc.TipodeIVA = IIf(IsDBNull(dt.Rows.Item(r).Item("TipodeIVA")), "", dt.Rows(r).Item("TipodeIVA"))
                        Doc.Factura = IIf(IsDBNull(dt.Rows.Item(r).Item("Factura")), "", dt.Rows(r).Item("Factura"))
                        Doc.OrdendeCompra = IIf(IsDBNull(dt.Rows.Item(r).Item("OrdendeCompra")), "", dt.Rows(r).Item("OrdendeCompra"))
                        Doc.Observaciones1 = IIf(IsDBNull(dt.Rows.Item(r).Item("Observaciones1")), "", dt.Rows(r).Item("Observaciones1"))
                        Doc.Observaciones2 = IIf(IsDBNull(dt.Rows.Item(r).Item("Observaciones2")), "", dt.Rows(r).Item("Observaciones2"))
                        Doc.Documento = IIf(IsDBNull(dt.Rows.Item(r).Item("Documento")), 0, dt.Rows(r).Item("Documento"))
                        Doc.REF1 = IIf(IsDBNull(dt.Rows.Item(r).Item("REF1")), 0, dt.Rows(r).Item("REF1"))
                        Doc.REF2 = IIf(IsDBNull(dt.Rows.Item(r).Item("REF2")), 0, dt.Rows(r).Item("REF2"))
                        ' The query excludes rows with a null FechaDocumento, so this Now fallback
                        ' does not apply to returned rows. FechaEntrega below can still be null
                        ' and then takes the current time.
                        Doc.FechaDocumento = IIf(IsDBNull(dt.Rows.Item(r).Item("FechaDocumento")), Now, dt.Rows(r).Item("FechaDocumento"))
                        Doc.RetIVA = IIf(IsDBNull(dt.Rows.Item(r).Item("RetIVA")), 0, dt.Rows(r).Item("RetIVA"))
                        Doc.RetISR = IIf(IsDBNull(dt.Rows.Item(r).Item("RetISR")), 0, dt.Rows(r).Item("RetISR"))
                        Doc.RetFlete = IIf(IsDBNull(dt.Rows.Item(r).Item("RetFlete")), 0, dt.Rows(r).Item("RetFlete"))
                        Doc.RetIVAxArren = IIf(IsDBNull(dt.Rows.Item(r).Item("RetIVAxArren")), 0, dt.Rows(r).Item("RetIVAxArren"))
                        Doc.RetISRxArren = IIf(IsDBNull(dt.Rows.Item(r).Item("RetISRxArren")), 0, dt.Rows(r).Item("RetISRxArren"))
                        Doc.GranTotal = IIf(IsDBNull(dt.Rows.Item(r).Item("GranTotal")), 0, dt.Rows(r).Item("GranTotal"))
                        Doc.IEPS = IIf(IsDBNull(dt.Rows.Item(r).Item("IEPS")), 0, dt.Rows(r).Item("IEPS"))
                        Doc.Autorizada = IIf(IsDBNull(dt.Rows.Item(r).Item("Autorizada")), "", dt.Rows(r).Item("Autorizada"))
                        Doc.QuienAutoriza = IIf(IsDBNull(dt.Rows.Item(r).Item("QuienAutoriza")), "", dt.Rows(r).Item("QuienAutoriza"))
                        Doc.ProcesadaOC = IIf(IsDBNull(dt.Rows.Item(r).Item("ProcesadaOC")), "", dt.Rows(r).Item("ProcesadaOC"))
                        Doc.PorcTotalIVA = IIf(IsDBNull(dt.Rows.Item(r).Item("PorcTotalIVA")), 0, dt.Rows(r).Item("PorcTotalIVA"))
                        Doc.TiempoEntrega = IIf(IsDBNull(dt.Rows.Item(r).Item("TiempoEntrega")), "", dt.Rows(r).Item("TiempoEntrega"))
                        Doc.CondicionesPago = IIf(IsDBNull(dt.Rows.Item(r).Item("CondicionesPago")), "", dt.Rows(r).Item("CondicionesPago"))
                        Doc.FechaEntrega = IIf(IsDBNull(dt.Rows.Item(r).Item("FechaEntrega")), Now, dt.Rows(r).Item("FechaEntrega"))
                        Doc.Uso = IIf(IsDBNull(dt.Rows.Item(r).Item("Uso")), "", dt.Rows(r).Item("Uso"))
                        Doc.NumRequisicion = IIf(IsDBNull(dt.Rows.Item(r).Item("NumRequisicion")), "", dt.Rows(r).Item("NumRequisicion"))
                        Doc.NumReqCompra = IIf(IsDBNull(dt.Rows.Item(r).Item("NumReqCompra")), "", dt.Rows(r).Item("NumReqCompra"))
                        Doc.DoctoSD = IIf(IsDBNull(dt.Rows.Item(r).Item("DoctoSD")), 0, dt.Rows(r).Item("DoctoSD"))
                        Doc.DoctoRA = IIf(IsDBNull(dt.Rows.Item(r).Item("DoctoRA")), 0, dt.Rows(r).Item("DoctoRA"))
                        Doc.DoctoRC = IIf(IsDBNull(dt.Rows.Item(r).Item("DoctoRC")), 0, dt.Rows(r).Item("DoctoRC"))
                        Doc.DoctoOrigen = IIf(IsDBNull(dt.Rows.Item(r).Item("DoctoOrigen")), 0, dt.Rows(r).Item("DoctoOrigen"))
                        Doc.Prioridad = IIf(IsDBNull(dt.Rows.Item(r).Item("Prioridad")), "", dt.Rows(r).Item("Prioridad"))
                        ' A null Definitiva is read as False.
                        Doc.Definitiva = IIf(IsDBNull(dt.Rows.Item(r).Item("Definitiva")), False, dt.Rows(r).Item("Definitiva"))
                        Doc.FueFaltante = IIf(IsDBNull(dt.Rows.Item(r).Item("FueFaltante")), "", dt.Rows(r).Item("FueFaltante"))
                        Doc.ClaveProveedSAP = IIf(IsDBNull(dt.Rows.Item(r).Item("ClaveProveedSAP")), "", dt.Rows(r).Item("ClaveProveedSAP"))
                        Doc.CentroDeCosto = IIf(IsDBNull(dt.Rows.Item(r).Item("CentroDeCosto")), "", dt.Rows(r).Item("CentroDeCosto"))
                        Doc.TotalOC = IIf(IsDBNull(dt.Rows.Item(r).Item("TotalOC")), "", dt.Rows(r).Item("TotalOC"))
                        Doc.Monto = IIf(IsDBNull(dt.Rows.Item(r).Item("Monto")), 0, dt.Rows(r).Item("Monto"))
                        Doc.TipodeCambio = IIf(IsDBNull(dt.Rows.Item(r).Item("TipodeCambio")), 0, dt.Rows(r).Item("TipodeCambio"))
                        Doc.DescripcionOrde = IIf(IsDBNull(dt.Rows.Item(r).Item("DescripcionOrde")), "", dt.Rows(r).Item("DescripcionOrde"))
                        Doc.Moneda = IIf(IsDBNull(dt.Rows.Item(r).Item("Moneda")), "", dt.Rows(r).Item("Moneda"))
                        Doc.NumerodeProveed = IIf(IsDBNull(dt.Rows.Item(r).Item("NumerodeProveed")), "", dt.Rows(r).Item("NumerodeProveed"))
                        ' This date-named column falls back to 0 rather than Now, unlike
                        ' FechaDocumento and FechaEntrega.
                        Doc.FechaOrdendeCom = IIf(IsDBNull(dt.Rows.Item(r).Item("FechaOrdendeCom")), 0, dt.Rows(r).Item("FechaOrdendeCom"))

                        ' Rows are added in query order, so the list stays sorted by
                        ' FechaDocumento descending.
                        FDocumentos.Add(Doc)
                    Next
                End If
            End If

            ' The result is set only after every row has mapped without error, so callers never
            ' receive a partly filled list.
            FunctionResult = FDocumentos
        Catch ex As Exception
            ' The message is built from the exception text and the fixed prefix as written.
            Dim Message As String = String.Format("CLS_DocumentoGeneralDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(Message)
            ' The caller receives a plain Exception that carries only this message, and the
            ' message is also written to the console first.
            Throw New Exception(Message)
        End Try

        ' The Catch block always throws, so this line is reached only on success and then returns
        ' a non-null list, empty when no rows matched.
        Return FunctionResult

    End Function
#End Region


End Class
End Namespace

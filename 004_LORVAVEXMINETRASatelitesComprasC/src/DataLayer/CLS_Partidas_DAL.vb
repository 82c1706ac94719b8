' Reads and writes Partida documents that are stored as a header table plus a detail table, both
' named by looking up the COM_Partidas book when the object is built. Reads build SQL from
' HeaderTableName or DetailTableName, fill a DataTable through SqlHelper and map rows field by
' field. GetEntityObject(Id) finds the header row, GetEntityObject(Row) copies its columns and
' then calls GetDetalle, and GetDetalle maps each detail row with GetDetailEntityObject. Insert
' and Update turn the entity into lists of column, value and type triples and pass them, with the
' book name, to Functions. Delete marks a header as removed by negating its NUM_DOC, and every
' header read keeps only NUM_DOC > 0, so such rows drop out of later reads.
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]

Namespace DataLayer

''' <summary>
''' Each instance holds its own connection string and pair of table names for its lifetime; the
''' query methods all depend on what the constructor put there.
''' </summary>
Public Class CLS_Partidas_DAL
    ''' <summary>
    ''' Key given to CLS_MAESTRA to resolve both table names and to Functions.InsertinBook and
    ''' UpdateinBook, which receive this name rather than the table names.
    ''' </summary>
    Public Const BookName As String = "COM_Partidas"
    ''' <summary>
    ''' Both names stay String.Empty unless the constructor's lookup runs; they are public and
    ''' writable, so they can also be assigned after construction and before any query.
    ''' </summary>
    Public HeaderTableName As String = String.Empty
    Public DetailTableName As String = String.Empty

    Private m_ConnectionString As String
    Public Property ConnectionString As String
        Get
            Return m_ConnectionString
        End Get
        Set(value As String)
            m_ConnectionString = value
        End Set
    End Property

    Public Sub New()
        ' The lookup runs only when CONFIG exists and has a non-empty SystemConnectionString.
        ' Otherwise ConnectionString stays Nothing and the table names stay empty, header queries
        ' are sent with an empty table name, and GetDetalle raises its own missing-table error.
        If Not CONFIG Is Nothing Then
            If Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
                ConnectionString = CONFIG.SystemConnectionString

                ' Header and detail names are resolved from the same BookName, so one instance
                ' starts with a matched pair.
                Dim DL_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

                HeaderTableName = DL_MAESTRA.GetHeaderTableName(BookName)
                DetailTableName = DL_MAESTRA.GetDetailTableName(BookName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns every header row not marked deleted, or Nothing (never an empty table) when there
    ''' are none, so callers must test for Nothing before reading Rows; detail rows are not
    ''' included.
    ''' </summary>
    Public Function GetEntityObject() As DataTable
        Dim sqlstr As String
        Dim result As DataTable
        Try
            sqlstr = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", HeaderTableName)
            result = SqlHelper.ExecuteDatatable(sqlstr, ConnectionString)
            If Not result Is Nothing Then
                If result.Rows.Count > 0 Then
                    Return result
                End If
            End If
            Return Nothing
        Catch ex As Exception
            ' Each catch in this class logs to the console and throws a new plain Exception whose
            ' message is the prefix shown plus the original message; the original exception type
            ' and stack are not carried along.
            Dim Message As String = String.Format("CLS_COM_Partidas_DAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Maps one header row to a CLS_Partida_Info and then loads its detail lines. Every column
    ''' named below must exist in the row's table even when null, because Row.Item on a missing
    ''' column raises an ArgumentException, which the catch rewraps.
    ''' </summary>
    Public Function GetEntityObject(Row As DataRow) As CLS_Partida_Info
        Dim result As CLS_Partida_Info
        Try
            ' A Nothing row is reported as an error here, while GetEntityObject(Id) answers a
            ' missing row with an unfilled object instead.
            If Row Is Nothing Then Throw New Exception("No recibí los datos para llenar el objeto entidad.")
            result = New CLS_Partida_Info
            If Not Row Is Nothing Then
                With result
                    ' A DBNull column leaves the property at whatever the new object already
                    ' holds. Values come from Object through implicit late-bound conversion, so a
                    ' value that cannot convert to the property's type raises an
                    ' InvalidCastException.
                    If Not IsDBNull(Row.Item("Num_Doc")) Then .Id = Row.Item("Num_Doc")
                    If Not IsDBNull(Row.Item("NumeroPartida")) Then .NumeroPartida = Row.Item("NumeroPartida")
                    If Not IsDBNull(Row.Item("NumeroAceptacion")) Then .NumeroAceptacion = Row.Item("NumeroAceptacion")
                    If Not IsDBNull(Row.Item("FechaAceptacion")) Then .FechaAceptacion = Row.Item("FechaAceptacion")
                    If Not IsDBNull(Row.Item("RFCProveedor")) Then .RFCProveedor = Row.Item("RFCProveedor")
                    ' Num_Doc to Id and DescripcionPartida to Descripcion are the header fields
                    ' whose column and property names differ; Insert and Update write the same
                    ' DescripcionPartida pairing back.
                    If Not IsDBNull(Row.Item("DescripcionPartida")) Then .Descripcion = Row.Item("DescripcionPartida")
                    If Not IsDBNull(Row.Item("Estatus")) Then .Estatus = Row.Item("Estatus")
                    If Not IsDBNull(Row.Item("Motivo")) Then .Motivo = Row.Item("Motivo")
                    If Not IsDBNull(Row.Item("CentroCosto")) Then .CentroCosto = Row.Item("CentroCosto")
                    If Not IsDBNull(Row.Item("UUIDFactura")) Then .UUIDFactura = Row.Item("UUIDFactura")
                    If Not IsDBNull(Row.Item("UUIDPago")) Then .UUIDPago = Row.Item("UUIDPago")
                    If Not IsDBNull(Row.Item("FechaPago")) Then .FechaPago = Row.Item("FechaPago")
                    If Not IsDBNull(Row.Item("Tipocambio")) Then .Tipocambio = Row.Item("Tipocambio")
                    If Not IsDBNull(Row.Item("Moneda")) Then .Moneda = Row.Item("Moneda")
                    If Not IsDBNull(Row.Item("Origen")) Then .Origen = Row.Item("Origen")
                    If Not IsDBNull(Row.Item("TipoIVA")) Then .TipoIVA = Row.Item("TipoIVA")
                    If Not IsDBNull(Row.Item("PorcTotalIVA")) Then .PorcTotalIVA = Row.Item("PorcTotalIVA")
                    If Not IsDBNull(Row.Item("TipoDescuento")) Then .TipoDescuento = Row.Item("TipoDescuento")
                    If Not IsDBNull(Row.Item("Descuento")) Then .Descuento = Row.Item("Descuento")
                    If Not IsDBNull(Row.Item("TotalSubTotal")) Then .TotalSubTotal = Row.Item("TotalSubTotal")
                    If Not IsDBNull(Row.Item("TotalDescuentos")) Then .TotalDescuentos = Row.Item("TotalDescuentos")
                    If Not IsDBNull(Row.Item("TotalIVA")) Then .TotalIVA = Row.Item("TotalIVA")
                    If Not IsDBNull(Row.Item("IEPS")) Then .IEPS = Row.Item("IEPS")
                    If Not IsDBNull(Row.Item("TotalGeneral")) Then .TotalGeneral = Row.Item("TotalGeneral")
                    If Not IsDBNull(Row.Item("RetIVA")) Then .RetIVA = Row.Item("RetIVA")
                    If Not IsDBNull(Row.Item("RetISR")) Then .RetISR = Row.Item("RetISR")
                    If Not IsDBNull(Row.Item("RetFlete")) Then .RetFlete = Row.Item("RetFlete")
                    If Not IsDBNull(Row.Item("RetIVAxArren")) Then .RetIVAxArren = Row.Item("RetIVAxArren")
                    If Not IsDBNull(Row.Item("RetISRxArren")) Then .RetISRxArren = Row.Item("RetISRxArren")
                    If Not IsDBNull(Row.Item("GranTotal")) Then .GranTotal = Row.Item("GranTotal")
                    If Not IsDBNull(Row.Item("NumeroOrdenCompra")) Then .NumeroOrdenCompra = Row.Item("NumeroOrdenCompra")
                    If Not IsDBNull(Row.Item("CtaContable")) Then .CtaContable = Row.Item("CtaContable")
                    If Not IsDBNull(Row.Item("ConGasto")) Then .ConGasto = Row.Item("ConGasto")
                    If Not IsDBNull(Row.Item("Rechazado")) Then .Rechazado = Row.Item("Rechazado")
                    If Not IsDBNull(Row.Item("MotivoRechazo")) Then .MotivoRechazo = Row.Item("MotivoRechazo")
                    ' Detail lines are loaded only for a positive Id; a row whose Num_Doc was
                    ' negated by Delete, e.g. -7, is returned without calling GetDetalle. Since
                    ' GetDetalle can return Nothing, Detalles may end up Nothing.
                    If .Id > 0 Then
                        .Detalles = GetDetalle(.Id)
                    End If
                End With
            End If
            Return result
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_COM_Partidas_DAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns a new, unfilled CLS_Partida_Info rather than Nothing when no row matches, so a miss
    ''' can only be told apart by the object's field values.
    ''' </summary>
    Public Function GetEntityObject(Id As Integer) As CLS_Partida_Info
        Dim sqlstr As String
        Dim dt As DataTable
        Dim result As CLS_Partida_Info
        Try
            ' After Delete(7) the row holds -7, so GetEntityObject(7) no longer matches the first
            ' condition and GetEntityObject(-7) is excluded by the second, and both return the
            ' unfilled object. Id is formatted into the SQL text as an integer.
            sqlstr = String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0", HeaderTableName, Id)
            dt = SqlHelper.ExecuteDatatable(sqlstr, ConnectionString)
            result = New CLS_Partida_Info
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    ' Only the first row is used. A failure inside GetEntityObject(Row) arrives
                    ' already prefixed and is prefixed again by this method's catch, giving
                    ' "CLS_COM_Partidas_DAL.GetEntityObject: CLS_COM_Partidas_DAL.GetEntityObject:
                    ' ...".
                    result = GetEntityObject(dt.Rows(0))
                End If
            End If
            Return result
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_COM_Partidas_DAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes a new document by handing the header values and one value list per detail line to
    ''' Functions.InsertinBook under BookName, returning its integer result unchanged; Id is not
    ''' among the values sent.
    ''' </summary>
    Public Function Insert(ByVal COM_PartidasInfo As CLS_Partida_Info) As Integer
        Try
            If COM_PartidasInfo Is Nothing Then Throw New Exception("No recibí el parámetro correcto.")
            Dim HEAD_Valores As List(Of CLS_FieldValues)
            Dim totDoc As Integer

            Dim Registros As List(Of List(Of CLS_FieldValues))
            Dim DET_Valores As List(Of CLS_FieldValues)

            With COM_PartidasInfo
                ' The 34 header entries must stay in step with Update's list and with the columns
                ' read in GetEntityObject(Row): each pairs a column name with the property value
                ' and a ModEnums.FieldType tag, in this order.
                HEAD_Valores = New List(Of CLS_FieldValues)
                With COM_PartidasInfo
                    HEAD_Valores.Add(New CLS_FieldValues("NumeroPartida", .NumeroPartida, ModEnums.FieldType.CLS_String))
                    HEAD_Valores.Add(New CLS_FieldValues("NumeroAceptacion", .NumeroAceptacion, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("FechaAceptacion", .FechaAceptacion, ModEnums.FieldType.CLS_Fecha))
                    HEAD_Valores.Add(New CLS_FieldValues("RFCProveedor", .RFCProveedor, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("DescripcionPartida", .Descripcion, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("Estatus", .Estatus, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("Motivo", .Motivo, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("CentroCosto", .CentroCosto, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("UUIDFactura", .UUIDFactura, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("UUIDPago", .UUIDPago, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("FechaPago", .FechaPago, ModEnums.FieldType.CLS_Fecha))
                    HEAD_Valores.Add(New CLS_FieldValues("Tipocambio", .Tipocambio, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("Moneda", .Moneda, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("Origen", .Origen, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("TipoIVA", .TipoIVA, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("PorcTotalIVA", .PorcTotalIVA, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("TipoDescuento", .TipoDescuento, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("Descuento", .Descuento, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("TotalSubTotal", .TotalSubTotal, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("TotalDescuentos", .TotalDescuentos, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("TotalIVA", .TotalIVA, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("IEPS", .IEPS, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("TotalGeneral", .TotalGeneral, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("RetIVA", .RetIVA, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("RetISR", .RetISR, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("RetFlete", .RetFlete, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("RetIVAxArren", .RetIVAxArren, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("RetISRxArren", .RetISRxArren, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("GranTotal", .GranTotal, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("NumeroOrdenCompra", .NumeroOrdenCompra, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("CtaContable", .CtaContable, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("ConGasto", .ConGasto, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("Rechazado", .Rechazado, ModEnums.FieldType.CLS_Boolean))
                    HEAD_Valores.Add(New CLS_FieldValues("MotivoRechazo", .MotivoRechazo, ModEnums.FieldType.CLS_TextBox))
                End With

                Registros = New List(Of List(Of CLS_FieldValues))
                ' Detalles must not be Nothing here: a Nothing list makes the For Each raise an
                ' error that the catch rewraps, while an empty list simply sends no detail
                ' records.
                For Each Dato As CLS_PartidaDET_Info In COM_PartidasInfo.Detalles
                    DET_Valores = New List(Of CLS_FieldValues)
                    With Dato
                        ' Each detail line becomes its own list of ten values, and Registros keeps
                        ' them in the order of Detalles; the Id held by each detail object is not
                        ' sent.
                        DET_Valores.Add(New CLS_FieldValues("Cantidad", .Cantidad, ModEnums.FieldType.CLS_Integer))
                        DET_Valores.Add(New CLS_FieldValues("Codigo", .Codigo, ModEnums.FieldType.CLS_String))
                        DET_Valores.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.CLS_TextBox))
                        DET_Valores.Add(New CLS_FieldValues("Unidad", .Unidad, ModEnums.FieldType.CLS_TextBox))
                        DET_Valores.Add(New CLS_FieldValues("PrecioUnitario", .PrecioUnitario, ModEnums.FieldType.CLS_Integer))
                        DET_Valores.Add(New CLS_FieldValues("PorcIVA", .PorcIVA, ModEnums.FieldType.CLS_Integer))
                        DET_Valores.Add(New CLS_FieldValues("ValorIVA", .ValorIVA, ModEnums.FieldType.CLS_Integer))
                        DET_Valores.Add(New CLS_FieldValues("PorcIEPS", .PorcIEPS, ModEnums.FieldType.CLS_Integer))
                        DET_Valores.Add(New CLS_FieldValues("ValorIEPS", .ValorIEPS, ModEnums.FieldType.CLS_Integer))
                        DET_Valores.Add(New CLS_FieldValues("SubTotal", .SubTotal, ModEnums.FieldType.CLS_Integer))
                    End With
                    Registros.Add(DET_Valores)
                Next

                totDoc = Functions.InsertinBook(BookName, HEAD_Valores, Registros, ConnectionString)
                Return totDoc
            End With
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_COM_Partidas_DAL.Insert: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same field mapping as Insert, but the document is identified by .Id, which goes to
    ''' Functions.UpdateinBook with the header values and the full set of detail records;
    ''' UpdateinBook's integer result is returned as is. When adding a column, change this list and
    ''' Insert's together.
    ''' </summary>
    Public Function Update(ByVal COM_PartidasInfo As CLS_Partida_Info) As Integer
        Try
            If COM_PartidasInfo Is Nothing Then Throw New Exception("No recibí el parámetro correcto.")
            Dim HEAD_Valores As List(Of CLS_FieldValues)
            Dim totDoc As Integer

            Dim Registros As List(Of List(Of CLS_FieldValues))
            Dim DET_Valores As List(Of CLS_FieldValues)

            With COM_PartidasInfo
                HEAD_Valores = New List(Of CLS_FieldValues)
                With COM_PartidasInfo
                    HEAD_Valores.Add(New CLS_FieldValues("NumeroPartida", .NumeroPartida, ModEnums.FieldType.CLS_String))
                    HEAD_Valores.Add(New CLS_FieldValues("NumeroAceptacion", .NumeroAceptacion, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("FechaAceptacion", .FechaAceptacion, ModEnums.FieldType.CLS_Fecha))
                    HEAD_Valores.Add(New CLS_FieldValues("RFCProveedor", .RFCProveedor, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("DescripcionPartida", .Descripcion, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("Estatus", .Estatus, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("Motivo", .Motivo, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("CentroCosto", .CentroCosto, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("UUIDFactura", .UUIDFactura, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("UUIDPago", .UUIDPago, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("FechaPago", .FechaPago, ModEnums.FieldType.CLS_Fecha))
                    HEAD_Valores.Add(New CLS_FieldValues("Tipocambio", .Tipocambio, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("Moneda", .Moneda, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("Origen", .Origen, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("TipoIVA", .TipoIVA, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("PorcTotalIVA", .PorcTotalIVA, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("TipoDescuento", .TipoDescuento, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("Descuento", .Descuento, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("TotalSubTotal", .TotalSubTotal, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("TotalDescuentos", .TotalDescuentos, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("TotalIVA", .TotalIVA, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("IEPS", .IEPS, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("TotalGeneral", .TotalGeneral, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("RetIVA", .RetIVA, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("RetISR", .RetISR, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("RetFlete", .RetFlete, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("RetIVAxArren", .RetIVAxArren, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("RetISRxArren", .RetISRxArren, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("GranTotal", .GranTotal, ModEnums.FieldType.CLS_Integer))
                    HEAD_Valores.Add(New CLS_FieldValues("NumeroOrdenCompra", .NumeroOrdenCompra, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("CtaContable", .CtaContable, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("ConGasto", .ConGasto, ModEnums.FieldType.CLS_TextBox))
                    HEAD_Valores.Add(New CLS_FieldValues("Rechazado", .Rechazado, ModEnums.FieldType.CLS_Boolean))
                    HEAD_Valores.Add(New CLS_FieldValues("MotivoRechazo", .MotivoRechazo, ModEnums.FieldType.CLS_TextBox))
                End With

                Registros = New List(Of List(Of CLS_FieldValues))
                ' An object loaded by GetEntityObject with no detail lines carries Nothing, which is
                ' sent here as an empty set of detail records.
                For Each Dato As CLS_PartidaDET_Info In If(COM_PartidasInfo.Detalles, New List(Of CLS_PartidaDET_Info))
                    DET_Valores = New List(Of CLS_FieldValues)
                    With Dato
                        DET_Valores.Add(New CLS_FieldValues("Cantidad", .Cantidad, ModEnums.FieldType.CLS_Integer))
                        DET_Valores.Add(New CLS_FieldValues("Codigo", .Codigo, ModEnums.FieldType.CLS_String))
                        DET_Valores.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.CLS_TextBox))
                        DET_Valores.Add(New CLS_FieldValues("Unidad", .Unidad, ModEnums.FieldType.CLS_TextBox))
                        DET_Valores.Add(New CLS_FieldValues("PrecioUnitario", .PrecioUnitario, ModEnums.FieldType.CLS_Integer))
                        DET_Valores.Add(New CLS_FieldValues("PorcIVA", .PorcIVA, ModEnums.FieldType.CLS_Integer))
                        DET_Valores.Add(New CLS_FieldValues("ValorIVA", .ValorIVA, ModEnums.FieldType.CLS_Integer))
                        DET_Valores.Add(New CLS_FieldValues("PorcIEPS", .PorcIEPS, ModEnums.FieldType.CLS_Integer))
                        DET_Valores.Add(New CLS_FieldValues("ValorIEPS", .ValorIEPS, ModEnums.FieldType.CLS_Integer))
                        DET_Valores.Add(New CLS_FieldValues("SubTotal", .SubTotal, ModEnums.FieldType.CLS_Integer))
                    End With
                    Registros.Add(DET_Valores)
                Next

                totDoc = Functions.UpdateinBook(BookName, HEAD_Valores, Registros, .Id, ConnectionString)
                Return totDoc
            End With
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_COM_Partidas_DAL.Update: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Soft delete: the header row's NUM_DOC is negated in place, e.g. 7 becomes -7, which hides it
    ''' from every header read because those require NUM_DOC &gt; 0. Detail rows are not touched and
    ''' keep NUM_DOC 7.
    ''' </summary>
    Public Function Delete(ByVal Id As Integer) As Integer
        Dim sqlstr As String
        Dim total As Integer
        ' SELECT @@RowCount returns the rows changed by the UPDATE in the same batch: 1 when
        ' document 7 existed, 0 when it did not or was already deleted. Passing -7 matches the
        ' negated row and turns it back into 7.
        sqlstr = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id)
        ' There is no Try here, so connection or SQL errors reach the caller unwrapped and without
        ' the console message the other methods write.
        total = CInt(SqlHelper.ExecuteScalar(sqlstr, ConnectionString))
        Return total
    End Function

    ''' <summary>
    ''' Reads the detail rows whose NUM_DOC equals Id, in whatever order the query returns them
    ''' since there is no ORDER BY, and maps each with GetDetailEntityObject. Unlike the header
    ''' reads, no NUM_DOC &gt; 0 filter applies.
    ''' </summary>
    Public Function GetDetalle(ByVal Id As Integer) As List(Of CLS_PartidaDET_Info)
        Dim dt As DataTable
        Dim sqlstr As String = String.Empty
        Try
            ' The table-name check comes before the query, so an instance built without
            ' configuration fails with this message instead of sending SQL that names no table.
            If Not String.IsNullOrEmpty(DetailTableName) Then
                sqlstr = String.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", DetailTableName, Id)
            Else
                Throw New Exception("No se encontró la tabla de detalle.")
            End If
            dt = SqlHelper.ExecuteDatatable(sqlstr, ConnectionString)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                Dim lista As New List(Of CLS_PartidaDET_Info)
                For Each Row As DataRow In dt.Rows
                    ' GetDetailEntityObject returns Nothing for a row it cannot map, and that
                    ' Nothing is added to the list as is, so the list can hold Nothing entries.
                    lista.Add(GetDetailEntityObject(Row))
                Next
                Return lista
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_COM_Partidas_DAL.GetDetalle: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        ' Callers get Nothing, not an empty list, when no lines exist. A failing query or
        ' mapping, or an empty DetailTableName, is rethrown by the catch above.
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies one detail row into a CLS_PartidaDET_Info, leaving a property at its default when its
    ''' column is DBNull; Num_Doc, the header's document number, lands in the detail object's Id.
    ''' </summary>
    Public Function GetDetailEntityObject(Row As DataRow) As CLS_PartidaDET_Info
        Try
            Dim objInfo As New CLS_PartidaDET_Info
            With objInfo
                If Not IsDBNull(Row.Item("Num_Doc")) Then .Id = Row.Item("Num_Doc")
                If Not IsDBNull(Row.Item("Cantidad")) Then .Cantidad = Row.Item("Cantidad")
                If Not IsDBNull(Row.Item("Codigo")) Then .Codigo = Row.Item("Codigo")
                If Not IsDBNull(Row.Item("Descripcion")) Then .Descripcion = Row.Item("Descripcion")
                If Not IsDBNull(Row.Item("Unidad")) Then .Unidad = Row.Item("Unidad")
                If Not IsDBNull(Row.Item("PrecioUnitario")) Then .PrecioUnitario = Row.Item("PrecioUnitario")
                If Not IsDBNull(Row.Item("PorcIVA")) Then .PorcIVA = Row.Item("PorcIVA")
                If Not IsDBNull(Row.Item("ValorIVA")) Then .ValorIVA = Row.Item("ValorIVA")
                If Not IsDBNull(Row.Item("PorcIEPS")) Then .PorcIEPS = Row.Item("PorcIEPS")
                If Not IsDBNull(Row.Item("ValorIEPS")) Then .ValorIEPS = Row.Item("ValorIEPS")
                If Not IsDBNull(Row.Item("SubTotal")) Then .SubTotal = Row.Item("SubTotal")
            End With
            Return objInfo
        Catch ex As Exception : End Try
        Return Nothing
    End Function

End Class

End Namespace

' Reads and writes purchase-order records, each a header row with its detail lines, for the book
' registered as COM_OrdenesCompra. The constructor resolves the connection string and the header
' and detail table names once, and every later call depends on those three values. Reads go header
' first: GetEntityObject(Id) selects one header row, GetEntityObject(Row) maps its columns onto
' CLS_OrdenCompra_Info and then calls GetDetalle, which maps each detail row through
' GetDetailEntityObject. Writes go the other way: Insert and Update flatten the object into lists
' of column name, value and type, then hand them to Functions.InsertinBook or UpdateinBook. Delete
' negates NUM_DOC instead of removing the row, and every header read filters on NUM_DOC > 0, so
' negated records drop out of reads.
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess.SqlHelper
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects
Imports LORVAVEX.PROCNASA

Namespace DataLayer

    ''' <summary>
    ''' Each instance captures the connection string and table names when it is constructed and
    ''' reuses them for every call. A change to CONFIG made after construction is not seen by an
    ''' instance that already exists.
    ''' </summary>
    Public Class CLS_OrdenesCompra_DAL

        ''' <summary>
        ''' The same key is given to CLS_MAESTRA to resolve table names and to
        ''' Functions.InsertinBook and UpdateinBook, so one book name governs both reads and writes.
        ''' </summary>
        Public Const BookName As String = "COM_OrdenesCompra"
        ''' <summary>
        ''' Filled by the constructor. It stays String.Empty when CONFIG or its connection string is
        ''' missing, and header queries are then formatted with an empty table name. Because it is a
        ''' public field, a caller can point it at another table after construction.
        ''' </summary>
        Public HeaderTableName As String = String.Empty
        ''' <summary>
        ''' Read only by GetDetalle. When it is empty, GetDetalle leaves its query text empty.
        ''' </summary>
        Public DetailTableName As String = String.Empty
        'Step1.1
        Public Property ConnectionString As String


        ''' <summary>
        ''' Both checks must pass before anything is set. If CONFIG is Nothing or
        ''' SystemConnectionString is empty, the instance keeps a Nothing connection string and
        ''' empty table names. No exception is raised here, so the problem shows up only at the
        ''' first query.
        ''' </summary>
        Public Sub New()
            If CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
                    ConnectionString = CONFIG.SystemConnectionString
                    'Step2.1
                    Dim Maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    ' CLS_MAESTRA looks up the header and detail table names registered for
                    ' BookName. The read and delete methods format the result straight into SQL
                    ' text, so it must be a usable table name.
                    HeaderTableName = Maestra.GetHeaderTableName(BookName)
                    DetailTableName = Maestra.GetDetailTableName(BookName)
                End If
            End If
        End Sub


        'Step3.1
        Public Function GetEntityObject() As DataTable
            ' Returns the raw header table, not entity objects; callers map rows one at a time
            ' with GetEntityObject(Row). An empty result comes back as Nothing, not as an empty
            ' DataTable, so callers must test for Nothing before reading Rows.
            Try
                ' NUM_DOC > 0 hides records that Delete has negated. An order deleted from number
                ' 15 is stored as -15 and is skipped here.
                Dim Sql As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", HeaderTableName)
                Dim dt As DataTable = ExecuteDatatable(Sql, ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Return dt
                Else : Return Nothing
                End If

            Catch ex As Exception
                ' Every catch in this class adds the method name as a prefix, writes the message
                ' to the console and throws a new plain Exception that holds only that text. The
                ' original exception type and stack trace are not kept as InnerException. The
                ' prefix reads CLS_COM_OrdenesCompra_DAL, so search logs for that text.
                Dim msg As String = String.Format("CLS_COM_OrdenesCompra_DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


        '                    llenar campo por campo el objeto
        'Step3.3
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_OrdenCompra_Info
            ' The row must contain every column named below. Row.Item raises for a missing column
            ' even when its value would be null, and that ends the whole mapping through the
            ' catch.
            Try
                ' A Nothing row stops here, and the catch turns it into
                ' "CLS_COM_OrdenesCompra_DAL.GetEntityObject: No recibí los datos para llenar el
                ' objeto entidad."
                If Row Is Nothing Then Throw New Exception("No recibí los datos para llenar el objeto entidad.")
                Dim Result As New CLS_OrdenCompra_Info 'Aqui creamos una nueva instancia del objeto que pideron
                If Row IsNot Nothing Then
                    'Aqui creamos una variable transitoria
                    'Step3.3.1
                    With Result
                        ' A column is copied only when it is not DBNull, so a null column leaves
                        ' the property at whatever CLS_OrdenCompra_Info sets on creation. The
                        ' value is converted implicitly from Object to the property's type. A
                        ' stored value that does not convert raises an exception, and the whole
                        ' row fails. Num_Doc becomes Id, which decides below whether the lines are
                        ' loaded.
                        If Not IsDBNull(Row.Item("Num_Doc")) Then .Id = Row.Item("Num_Doc")
                        If Not IsDBNull(Row.Item("OrdenCompra")) Then .OrdenCompra = Row.Item("OrdenCompra")
                        If Not IsDBNull(Row.Item("NumRequisicion")) Then .NumRequisicion = Row.Item("NumRequisicion")
                        If Not IsDBNull(Row.Item("NumReqCompra")) Then .NumReqCompra = Row.Item("NumReqCompra")
                        If Not IsDBNull(Row.Item("FueFaltante")) Then .FueFaltante = Row.Item("FueFaltante")
                        If Not IsDBNull(Row.Item("ClaveProveedor")) Then .ClaveProveedor = Row.Item("ClaveProveedor")
                        If Not IsDBNull(Row.Item("NombreProveedor")) Then .NombreProveedor = Row.Item("NombreProveedor")
                        If Not IsDBNull(Row.Item("Factura")) Then .Factura = Row.Item("Factura")
                        If Not IsDBNull(Row.Item("Observaciones1")) Then .Observaciones1 = Row.Item("Observaciones1")
                        If Not IsDBNull(Row.Item("ClaveDepartamen")) Then .ClaveDepartamen = Row.Item("ClaveDepartamen")
                        If Not IsDBNull(Row.Item("TiempoEntrega")) Then .TiempoEntrega = Row.Item("TiempoEntrega")
                        If Not IsDBNull(Row.Item("FechaEntrega")) Then .FechaEntrega = Row.Item("FechaEntrega")
                        If Not IsDBNull(Row.Item("CondicionesPago")) Then .CondicionesPago = Row.Item("CondicionesPago")
                        If Not IsDBNull(Row.Item("DescripcionOrde")) Then .DescripcionOrde = Row.Item("DescripcionOrde")
                        If Not IsDBNull(Row.Item("NombreDepartame")) Then .NombreDepartame = Row.Item("NombreDepartame")
                        If Not IsDBNull(Row.Item("Observaciones2")) Then .Observaciones2 = Row.Item("Observaciones2")
                        If Not IsDBNull(Row.Item("Prioridad")) Then .Prioridad = Row.Item("Prioridad")
                        If Not IsDBNull(Row.Item("Autorizada")) Then .Autorizada = Row.Item("Autorizada")
                        If Not IsDBNull(Row.Item("QuienAutoriza")) Then .QuienAutoriza = Row.Item("QuienAutoriza")
                        If Not IsDBNull(Row.Item("ProcesadaOC")) Then .ProcesadaOC = Row.Item("ProcesadaOC")
                        If Not IsDBNull(Row.Item("Uso")) Then .Uso = Row.Item("Uso")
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
                        If Not IsDBNull(Row.Item("TipoDocumento")) Then .TipoDocumento = Row.Item("TipoDocumento")
                        If Not IsDBNull(Row.Item("Estatus")) Then .Estatus = Row.Item("Estatus")
                        If Not IsDBNull(Row.Item("Documento")) Then .Documento = Row.Item("Documento")
                        If Not IsDBNull(Row.Item("REF1")) Then .REF1 = Row.Item("REF1")
                        If Not IsDBNull(Row.Item("REF2")) Then .REF2 = Row.Item("REF2")
                        If Not IsDBNull(Row.Item("FechaDocumento")) Then .FechaDocumento = Row.Item("FechaDocumento")
                        If Not IsDBNull(Row.Item("DoctoSD")) Then .DoctoSD = Row.Item("DoctoSD")
                        If Not IsDBNull(Row.Item("DoctoRC")) Then .DoctoRC = Row.Item("DoctoRC")
                        If Not IsDBNull(Row.Item("DoctoRA")) Then .DoctoRA = Row.Item("DoctoRA")
                        If Not IsDBNull(Row.Item("DoctoOrigen")) Then .DoctoOrigen = Row.Item("DoctoOrigen")
                        If Not IsDBNull(Row.Item("Definitiva")) Then .Definitiva = Row.Item("Definitiva")
                        If Not IsDBNull(Row.Item("NoContrato")) Then .NoContrato = Row.Item("NoContrato")
                        If Not IsDBNull(Row.Item("TipoOrden")) Then .TipoOrden = Row.Item("TipoOrden")
                        If Not IsDBNull(Row.Item("Partida1")) Then .Partida1 = Row.Item("Partida1")
                        If Not IsDBNull(Row.Item("Partida2")) Then .Partida2 = Row.Item("Partida2")
                        If Not IsDBNull(Row.Item("Partida3")) Then .Partida3 = Row.Item("Partida3")
                        If Not IsDBNull(Row.Item("partida4")) Then .partida4 = Row.Item("partida4")
                        If Not IsDBNull(Row.Item("partida5")) Then .partida5 = Row.Item("partida5")
                        If Not IsDBNull(Row.Item("partida6")) Then .partida6 = Row.Item("partida6")
                        If Not IsDBNull(Row.Item("partida7")) Then .partida7 = Row.Item("partida7")
                        If Not IsDBNull(Row.Item("TOT_SubTotal")) Then .TOT_SubTotal = Row.Item("TOT_SubTotal")
                        If Not IsDBNull(Row.Item("Activo")) Then .Activo = Row.Item("Activo")
                        If Not IsDBNull(Row.Item("NumProveedor")) Then .NumProveedor = Row.Item("NumProveedor")
                        ' The column is named Fecha_OC but the property is FechaOC. Insert and
                        ' Update map the same pair, so renaming either side means changing all
                        ' three places.
                        If Not IsDBNull(Row.Item("Fecha_OC")) Then .FechaOC = Row.Item("Fecha_OC")
                        If Not IsDBNull(Row.Item("ConceptoGasto")) Then .ConceptoGasto = Row.Item("ConceptoGasto")
                        If Not IsDBNull(Row.Item("CentroCosto")) Then .CentroCosto = Row.Item("CentroCosto")
                        If Not IsDBNull(Row.Item("CentroCostoMultiple")) Then .CentroCostoMultiple = Row.Item("CentroCostoMultiple")
                        If Not IsDBNull(Row.Item("Justificacion")) Then .Justificacion = Row.Item("Justificacion")
                        If Not IsDBNull(Row.Item("Moneda")) Then .Moneda = Row.Item("Moneda")
                        If Not IsDBNull(Row.Item("TipoCambio")) Then .TipoCambio = Row.Item("TipoCambio")

                        ' Lines load only when Id is above zero, so a negated header row is mapped
                        ' without its Detalle. GetDetalle returns Nothing for an order with no
                        ' lines, so Detalle can be Nothing after this call. A GetDetalle failure
                        ' makes the whole header mapping fail. Mapping every row from
                        ' GetEntityObject() this way runs one detail query per header.
                        If .Id > 0 Then .Detalle = GetDetalle(.Id)
                    End With
                End If
                ' Also returned when Id is not positive; Detalle is then left as the new object
                ' set it.
                Return Result
            Catch ex As Exception
                ' Errors from GetDetalle reach this catch too, along with header mapping
                ' failures.
                Dim msg As String = String.Format("CLS_COM_OrdenesCompra_DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function


        'Step3.2
        'Overload
        Public Function GetEntityObject(ByVal Id As Int32) As CLS_OrdenCompra_Info
            ' Loads one order by its number. When no row matches, the result is a new, empty
            ' CLS_OrdenCompra_Info rather than Nothing. That includes every Id of zero or below,
            ' because of NUM_DOC > 0. Callers must therefore detect a miss from the field values,
            ' not with a null check.
            Try
                ' Id is an Int32, so only digits and an optional minus sign are formatted into the
                ' query. For example, Id 42 gives WHERE NUM_DOC = 42 AND NUM_DOC > 0. Id -42 gives
                ' a condition that no row can meet.
                Dim Sql As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0", HeaderTableName, Id)
                Dim dt As DataTable = ExecuteDatatable(Sql, ConnectionString)
                Dim Result As New CLS_OrdenCompra_Info
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                    ' Only the first row is mapped; any further row with the same NUM_DOC is
                    ' ignored.
                    Result = GetEntityObject(dt.Rows(0))
                End If
                Return Result
            Catch ex As Exception
                ' Failures from the row overload arrive already wrapped, so messages nest. A
                ' detail failure reads GetEntityObject: GetEntityObject: GetDetalle: and then the
                ' original text, each step carrying the same class prefix.
                Dim msg As String = String.Format("CLS_COM_OrdenesCompra_DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


        'Step4.1
        'El insert es el mas amable 
        Public Function Insert(ByVal COM_OrdenesCompraInfo As CLS_OrdenCompra_Info) As Int32
            ' Insert writes no SQL itself. It builds one list of header values and one list of
            ' lists for the lines, then lets Functions.InsertinBook write both for BookName.
            Try
                ' A Nothing argument goes to the Else branch. After the catch wraps it, it becomes
                ' "CLS_COM_OrdenesCompra_DAL.Insert: No recibí el parámetro correcto."
                If COM_OrdenesCompraInfo IsNot Nothing Then 'Primero que nada verifica que el objeto  traiga informacion

                    With COM_OrdenesCompraInfo
                        ' Each CLS_FieldValues pairs a header column name with the property value
                        ' and a ModEnums.FieldType tag. The names must match the table columns
                        ' exactly, because they are the only link between property and column that
                        ' InsertinBook receives. Id is not in this list.
                        Dim HeaderFields As New List(Of CLS_FieldValues)
                        'Step4.2
                        With COM_OrdenesCompraInfo
                            HeaderFields.Add(New CLS_FieldValues("OrdenCompra", .OrdenCompra, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("NumRequisicion", .NumRequisicion, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("NumReqCompra", .NumReqCompra, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("FueFaltante", .FueFaltante, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("ClaveProveedor", .ClaveProveedor, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("NombreProveedor", .NombreProveedor, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Factura", .Factura, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Observaciones1", .Observaciones1, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("ClaveDepartamen", .ClaveDepartamen, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("TiempoEntrega", .TiempoEntrega, ModEnums.FieldType.Text))
                            ' FechaEntrega, FechaDocumento and Fecha_OC are the only header values
                            ' tagged DateTime.
                            HeaderFields.Add(New CLS_FieldValues("FechaEntrega", .FechaEntrega, ModEnums.FieldType.DateTime))
                            HeaderFields.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("DescripcionOrde", .DescripcionOrde, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("NombreDepartame", .NombreDepartame, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Observaciones2", .Observaciones2, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Prioridad", .Prioridad, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Autorizada", .Autorizada, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("QuienAutoriza", .QuienAutoriza, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("ProcesadaOC", .ProcesadaOC, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Uso", .Uso, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("TipoIVA", .TipoIVA, ModEnums.FieldType.Text))
                            ' From here on, percentages and money amounts carry the Integer tag,
                            ' the same tag used for counts and document numbers. The tag, not the
                            ' property's own type, is what InsertinBook receives.
                            HeaderFields.Add(New CLS_FieldValues("PorcTotalIVA", .PorcTotalIVA, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("TipoDescuento", .TipoDescuento, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Descuento", .Descuento, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("TotalSubTotal", .TotalSubTotal, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("TotalDescuentos", .TotalDescuentos, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("TotalIVA", .TotalIVA, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("IEPS", .IEPS, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("TotalGeneral", .TotalGeneral, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("RetIVA", .RetIVA, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("RetISR", .RetISR, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("RetFlete", .RetFlete, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("RetIVAxArren", .RetIVAxArren, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("RetISRxArren", .RetISRxArren, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("GranTotal", .GranTotal, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("TipoDocumento", .TipoDocumento, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("Estatus", .Estatus, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Documento", .Documento, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("REF1", .REF1, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("REF2", .REF2, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("FechaDocumento", .FechaDocumento, ModEnums.FieldType.DateTime))
                            HeaderFields.Add(New CLS_FieldValues("DoctoSD", .DoctoSD, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("DoctoRC", .DoctoRC, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("DoctoRA", .DoctoRA, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("DoctoOrigen", .DoctoOrigen, ModEnums.FieldType.Integer))
                            ' Definitiva, Activo and CentroCostoMultiple are the header values
                            ' tagged Boolean.
                            HeaderFields.Add(New CLS_FieldValues("Definitiva", .Definitiva, ModEnums.FieldType.Boolean))
                            HeaderFields.Add(New CLS_FieldValues("NoContrato", .NoContrato, ModEnums.FieldType.Text))
                            ' TipoOrden and the seven Partida values carry the Lookup tag.
                            ' partida4 to partida7 keep the lower-case column names that the
                            ' reader also uses.
                            HeaderFields.Add(New CLS_FieldValues("TipoOrden", .TipoOrden, ModEnums.FieldType.Lookup))
                            HeaderFields.Add(New CLS_FieldValues("Partida1", .Partida1, ModEnums.FieldType.Lookup))
                            HeaderFields.Add(New CLS_FieldValues("Partida2", .Partida2, ModEnums.FieldType.Lookup))
                            HeaderFields.Add(New CLS_FieldValues("Partida3", .Partida3, ModEnums.FieldType.Lookup))
                            HeaderFields.Add(New CLS_FieldValues("partida4", .partida4, ModEnums.FieldType.Lookup))
                            HeaderFields.Add(New CLS_FieldValues("partida5", .partida5, ModEnums.FieldType.Lookup))
                            HeaderFields.Add(New CLS_FieldValues("partida6", .partida6, ModEnums.FieldType.Lookup))
                            HeaderFields.Add(New CLS_FieldValues("partida7", .partida7, ModEnums.FieldType.Lookup))
                            HeaderFields.Add(New CLS_FieldValues("TOT_SubTotal", .TOT_SubTotal, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("Activo", .Activo, ModEnums.FieldType.Boolean))
                            HeaderFields.Add(New CLS_FieldValues("NumProveedor", .NumProveedor, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("Fecha_OC", .FechaOC, ModEnums.FieldType.DateTime))
                            HeaderFields.Add(New CLS_FieldValues("ConceptoGasto", .ConceptoGasto, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("CentroCosto", .CentroCosto, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("CentroCostoMultiple", .CentroCostoMultiple, ModEnums.FieldType.Boolean))
                            HeaderFields.Add(New CLS_FieldValues("Justificacion", .Justificacion, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Moneda", .Moneda, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("TipoCambio", .TipoCambio, ModEnums.FieldType.Integer))

                        End With
                        ' Holds one inner list per detail line, in the order of Detalle. When
                        ' Detalle is empty the outer list is empty, and the header is still
                        ' passed.
                        Dim DetailFields As New List(Of List(Of CLS_FieldValues))
                        Dim ListDetailFields As List(Of CLS_FieldValues)
                        ' For Each over a Nothing Detalle throws, and the catch reports it as an
                        ' Insert failure. An order loaded through GetEntityObject that has no
                        ' lines carries Detalle = Nothing and reaches that case.
                        For Each info As CLS_OrdenCompraDET_Info In COM_OrdenesCompraInfo.Detalle
                            ' A fresh inner list is created for each line. Reusing one list would
                            ' make every entry of DetailFields point at the same values.
                            ListDetailFields = New List(Of CLS_FieldValues)
                            With info
                                ' The detail columns mirror those read by GetDetailEntityObject,
                                ' except Num_Doc, which is left out. Which header the lines attach
                                ' to is decided inside InsertinBook.
                                ListDetailFields.Add(New CLS_FieldValues("Cantidad", .Cantidad, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("CantFaltante", .CantFaltante, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("Codigo", .Codigo, ModEnums.FieldType.Text))
                                ListDetailFields.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Text))
                                ListDetailFields.Add(New CLS_FieldValues("PrecioUnitario", .PrecioUnitario, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("PorcIVA", .PorcIVA, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("ValorIVA", .ValorIVA, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("PorcIEPS", .PorcIEPS, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("ValorIEPS", .ValorIEPS, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("SubTotal", .SubTotal, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("Notas", .Notas, ModEnums.FieldType.Text))
                                ListDetailFields.Add(New CLS_FieldValues("REFDET1", .REFDET1, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("CantSurtir", .CantSurtir, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("Existencia", .Existencia, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("CantCompra", .CantCompra, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("Minimo", .Minimo, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("Maximo", .Maximo, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("CantSalidas", .CantSalidas, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("CantReqCompra", .CantReqCompra, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("DocSalida", .DocSalida, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("DocReqCompra", .DocReqCompra, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("DocReqAlmacen", .DocReqAlmacen, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("CantReqAlmacen", .CantReqAlmacen, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("CantAutCompra", .CantAutCompra, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("FolioProveedor", .FolioProveedor, ModEnums.FieldType.Integer))
                                ' Autorizado is the only detail value tagged Boolean. Codigo,
                                ' Descripcion and Notas are Text, and every other detail value is
                                ' Integer.
                                ListDetailFields.Add(New CLS_FieldValues("Autorizado", .Autorizado, ModEnums.FieldType.Boolean))

                            End With
                            DetailFields.Add(ListDetailFields) ' Aqui colocamos todos los elementos del objeto detalle para poder mandarlo
                        Next


                        ' The Int32 that InsertinBook returns is passed back to the caller
                        ' unchanged.
                        Dim Res As Int32 = Functions.InsertinBook(BookName, HeaderFields, DetailFields, ConnectionString) 'Por medio de la clase o el metodo Functions dentro del Espacio ebook en el cual nos pararemos sobre Insertinbook y le mandaremos los datos que necesita
                        Return Res
                    End With

                Else
                    Throw New Exception("No recibí el parámetro correcto.")
                End If
            Catch ex As Exception
                ' A failure inside InsertinBook reaches the caller only as its message with the
                ' Insert prefix added.
                Dim msg As String = String.Format("CLS_COM_OrdenesCompra_DAL.Insert: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


        ''' <summary>
        ''' Same shape as Insert, but the record is addressed by COM_OrdenesCompraInfo.Id. The full
        ''' header and every line in Detalle are sent again, not just the changed values, so every
        ''' property must hold its current value before the call.
        ''' </summary>
        Public Function Update(ByVal COM_OrdenesCompraInfo As CLS_OrdenCompra_Info) As Integer
            Try
                If COM_OrdenesCompraInfo IsNot Nothing Then
                    With COM_OrdenesCompraInfo
                        Dim HeaderFields As New List(Of CLS_FieldValues)
                        With COM_OrdenesCompraInfo
                            ' This header list matches Insert's field for field and in the same
                            ' order, with one difference: NumProveedor is tagged Text here and
                            ' Integer in Insert. A column added to the book needs an entry in both
                            ' lists and in GetEntityObject(Row).
                            HeaderFields.Add(New CLS_FieldValues("OrdenCompra", .OrdenCompra, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("NumRequisicion", .NumRequisicion, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("NumReqCompra", .NumReqCompra, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("FueFaltante", .FueFaltante, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("ClaveProveedor", .ClaveProveedor, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("NombreProveedor", .NombreProveedor, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Factura", .Factura, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Observaciones1", .Observaciones1, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("ClaveDepartamen", .ClaveDepartamen, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("TiempoEntrega", .TiempoEntrega, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("FechaEntrega", .FechaEntrega, ModEnums.FieldType.DateTime))
                            HeaderFields.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("DescripcionOrde", .DescripcionOrde, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("NombreDepartame", .NombreDepartame, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Observaciones2", .Observaciones2, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Prioridad", .Prioridad, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Autorizada", .Autorizada, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("QuienAutoriza", .QuienAutoriza, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("ProcesadaOC", .ProcesadaOC, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Uso", .Uso, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("TipoIVA", .TipoIVA, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("PorcTotalIVA", .PorcTotalIVA, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("TipoDescuento", .TipoDescuento, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Descuento", .Descuento, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("TotalSubTotal", .TotalSubTotal, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("TotalDescuentos", .TotalDescuentos, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("TotalIVA", .TotalIVA, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("IEPS", .IEPS, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("TotalGeneral", .TotalGeneral, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("RetIVA", .RetIVA, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("RetISR", .RetISR, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("RetFlete", .RetFlete, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("RetIVAxArren", .RetIVAxArren, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("RetISRxArren", .RetISRxArren, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("GranTotal", .GranTotal, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("TipoDocumento", .TipoDocumento, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("Estatus", .Estatus, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Documento", .Documento, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("REF1", .REF1, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("REF2", .REF2, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("FechaDocumento", .FechaDocumento, ModEnums.FieldType.DateTime))
                            HeaderFields.Add(New CLS_FieldValues("DoctoSD", .DoctoSD, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("DoctoRC", .DoctoRC, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("DoctoRA", .DoctoRA, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("DoctoOrigen", .DoctoOrigen, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("Definitiva", .Definitiva, ModEnums.FieldType.Boolean))
                            HeaderFields.Add(New CLS_FieldValues("NoContrato", .NoContrato, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("TipoOrden", .TipoOrden, ModEnums.FieldType.Lookup))
                            HeaderFields.Add(New CLS_FieldValues("Partida1", .Partida1, ModEnums.FieldType.Lookup))
                            HeaderFields.Add(New CLS_FieldValues("Partida2", .Partida2, ModEnums.FieldType.Lookup))
                            HeaderFields.Add(New CLS_FieldValues("Partida3", .Partida3, ModEnums.FieldType.Lookup))
                            HeaderFields.Add(New CLS_FieldValues("partida4", .partida4, ModEnums.FieldType.Lookup))
                            HeaderFields.Add(New CLS_FieldValues("partida5", .partida5, ModEnums.FieldType.Lookup))
                            HeaderFields.Add(New CLS_FieldValues("partida6", .partida6, ModEnums.FieldType.Lookup))
                            HeaderFields.Add(New CLS_FieldValues("partida7", .partida7, ModEnums.FieldType.Lookup))
                            HeaderFields.Add(New CLS_FieldValues("TOT_SubTotal", .TOT_SubTotal, ModEnums.FieldType.Integer))
                            HeaderFields.Add(New CLS_FieldValues("Activo", .Activo, ModEnums.FieldType.Boolean))
                            HeaderFields.Add(New CLS_FieldValues("NumProveedor", .NumProveedor, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Fecha_OC", .FechaOC, ModEnums.FieldType.DateTime))
                            HeaderFields.Add(New CLS_FieldValues("ConceptoGasto", .ConceptoGasto, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("CentroCosto", .CentroCosto, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("CentroCostoMultiple", .CentroCostoMultiple, ModEnums.FieldType.Boolean))
                            HeaderFields.Add(New CLS_FieldValues("Justificacion", .Justificacion, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("Moneda", .Moneda, ModEnums.FieldType.Text))
                            HeaderFields.Add(New CLS_FieldValues("TipoCambio", .TipoCambio, ModEnums.FieldType.Integer))

                        End With
                        ' Built exactly as in Insert, so each call hands the book the complete set
                        ' of lines.
                        Dim DetailFields As New List(Of List(Of CLS_FieldValues))
                        Dim ListDetailFields As List(Of CLS_FieldValues)
                        ' As in Insert, a Nothing Detalle throws here and comes back as an Update
                        ' failure.
                        For Each info As CLS_OrdenCompraDET_Info In COM_OrdenesCompraInfo.Detalle
                            ListDetailFields = New List(Of CLS_FieldValues)
                            With info
                                ListDetailFields.Add(New CLS_FieldValues("Cantidad", .Cantidad, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("CantFaltante", .CantFaltante, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("Codigo", .Codigo, ModEnums.FieldType.Text))
                                ListDetailFields.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Text))
                                ListDetailFields.Add(New CLS_FieldValues("PrecioUnitario", .PrecioUnitario, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("PorcIVA", .PorcIVA, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("ValorIVA", .ValorIVA, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("PorcIEPS", .PorcIEPS, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("ValorIEPS", .ValorIEPS, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("SubTotal", .SubTotal, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("Notas", .Notas, ModEnums.FieldType.Text))
                                ListDetailFields.Add(New CLS_FieldValues("REFDET1", .REFDET1, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("CantSurtir", .CantSurtir, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("Existencia", .Existencia, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("CantCompra", .CantCompra, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("Minimo", .Minimo, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("Maximo", .Maximo, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("CantSalidas", .CantSalidas, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("CantReqCompra", .CantReqCompra, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("DocSalida", .DocSalida, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("DocReqCompra", .DocReqCompra, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("DocReqAlmacen", .DocReqAlmacen, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("CantReqAlmacen", .CantReqAlmacen, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("CantAutCompra", .CantAutCompra, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("FolioProveedor", .FolioProveedor, ModEnums.FieldType.Integer))
                                ListDetailFields.Add(New CLS_FieldValues("Autorizado", .Autorizado, ModEnums.FieldType.Boolean))

                            End With
                            DetailFields.Add(ListDetailFields)
                        Next
                        ' Id is the only key passed. If Id is zero or matches no record, the
                        ' outcome is up to UpdateinBook, and its Integer result is returned
                        ' unchanged.
                        Dim Res As Integer = Functions.UpdateinBook(BookName, HeaderFields, DetailFields, COM_OrdenesCompraInfo.Id, ConnectionString)
                        Return Res
                    End With

                Else
                    Throw New Exception("No recibí el parámetro correcto.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_COM_OrdenesCompra_DAL.Update: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


        Public Function Delete(ByVal Id As Int32) As Integer
            Dim sql As String = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id)
            ' There is no Try here, so errors from ExecuteScalar reach the caller unwrapped,
            ' unlike in the other methods. The scalar comes back as Object and is converted
            ' implicitly to Integer.
            Return ExecuteScalar(sql, ConnectionString)

        End Function

        '*** AQUI COMIENZA EL DETALLE
        Public Function GetDetalle(ByVal Id As Int32) As List(Of CLS_OrdenCompraDET_Info)

            ' Returns the lines of order Id, or Nothing when it has none. Failures are rethrown.
            Dim sql As String = String.Empty
            Dim dt As DataTable

            Try
                ' If DetailTableName was never resolved, the query text stays empty. Any failure
                ' ExecuteDatatable raises with it is rethrown by the catch below.
                If Not String.IsNullOrEmpty(DetailTableName) Then
                    ' Id is an Int32, so only digits and a sign are formatted in. There is no
                    ' NUM_DOC > 0 filter here, so GetDetalle(-15) reads any lines stored under
                    ' -15.
                    sql = String.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", DetailTableName, Id)
                End If

                dt = ExecuteDatatable(sql, ConnectionString)

                ' A table with no rows falls through to the final Return Nothing, just like a
                ' Nothing table.
                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        Dim Detalle As New List(Of CLS_OrdenCompraDET_Info)

                        For Each Row As DataRow In dt.Rows
                            ' GetDetailEntityObject returns Nothing when mapping a row fails, and
                            ' that Nothing is added as it is. The list still has one entry per
                            ' detail row, but some entries can be Nothing.
                            Detalle.Add(GetDetailEntityObject(Row))
                        Next

                        ' Entries keep the order the query returned. The query has no ORDER BY, so
                        ' that order is whatever the database yields.
                        Return Detalle
                    End If
                End If

            Catch ex As Exception
                ' Wraps failures from ExecuteDatatable, including those caused by empty query
                ' text. When called from GetEntityObject(Row), the message is wrapped once more.
                Dim msg As String = String.Format("CLS_COM_OrdenesCompra_DAL.GetDetalle: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

            ' Nothing comes back when the order has no lines. Callers must expect Nothing, not an
            ' empty list.
            Return Nothing

        End Function

        '' Aqui permite llenar deacuerdo al row el objeto CLS_OrdenCompraDET_Info
        Public Function GetDetailEntityObject(ByVal Row As DataRow) As CLS_OrdenCompraDET_Info
            ' Unlike the header mapper, this one has no null check and an empty catch. A Nothing
            ' row, a missing column or a failed conversion ends the method with Nothing; nothing
            ' is written to the console and no exception is raised.
            Try
                Dim Result As New CLS_OrdenCompraDET_Info
                '' Aqui creamos una variable transitoria
                With Result
                    ' Num_Doc here is the header's number, so every line read by GetDetalle(15)
                    ' gets Id 15. Id therefore separates lines of different orders, not lines
                    ' within one order.
                    If Not IsDBNull(Row.Item("Num_Doc")) Then .Id = Row.Item("Num_Doc")
                    ' The same DBNull rule as the header applies: a null column leaves the
                    ' property at its initial value, and a non-null value is converted implicitly
                    ' to the property's type.
                    If Not IsDBNull(Row.Item("Cantidad")) Then .Cantidad = Row.Item("Cantidad")
                    If Not IsDBNull(Row.Item("CantFaltante")) Then .CantFaltante = Row.Item("CantFaltante")
                    If Not IsDBNull(Row.Item("Codigo")) Then .Codigo = Row.Item("Codigo")
                    If Not IsDBNull(Row.Item("Descripcion")) Then .Descripcion = Row.Item("Descripcion")
                    If Not IsDBNull(Row.Item("PrecioUnitario")) Then .PrecioUnitario = Row.Item("PrecioUnitario")
                    If Not IsDBNull(Row.Item("PorcIVA")) Then .PorcIVA = Row.Item("PorcIVA")
                    If Not IsDBNull(Row.Item("ValorIVA")) Then .ValorIVA = Row.Item("ValorIVA")
                    If Not IsDBNull(Row.Item("PorcIEPS")) Then .PorcIEPS = Row.Item("PorcIEPS")
                    If Not IsDBNull(Row.Item("ValorIEPS")) Then .ValorIEPS = Row.Item("ValorIEPS")
                    If Not IsDBNull(Row.Item("SubTotal")) Then .SubTotal = Row.Item("SubTotal")
                    If Not IsDBNull(Row.Item("Notas")) Then .Notas = Row.Item("Notas")
                    If Not IsDBNull(Row.Item("REFDET1")) Then .REFDET1 = Row.Item("REFDET1")
                    If Not IsDBNull(Row.Item("CantSurtir")) Then .CantSurtir = Row.Item("CantSurtir")
                    If Not IsDBNull(Row.Item("Existencia")) Then .Existencia = Row.Item("Existencia")
                    If Not IsDBNull(Row.Item("CantCompra")) Then .CantCompra = Row.Item("CantCompra")
                    If Not IsDBNull(Row.Item("Minimo")) Then .Minimo = Row.Item("Minimo")
                    If Not IsDBNull(Row.Item("Maximo")) Then .Maximo = Row.Item("Maximo")
                    If Not IsDBNull(Row.Item("CantSalidas")) Then .CantSalidas = Row.Item("CantSalidas")
                    If Not IsDBNull(Row.Item("CantReqCompra")) Then .CantReqCompra = Row.Item("CantReqCompra")
                    If Not IsDBNull(Row.Item("DocSalida")) Then .DocSalida = Row.Item("DocSalida")
                    If Not IsDBNull(Row.Item("DocReqCompra")) Then .DocReqCompra = Row.Item("DocReqCompra")
                    If Not IsDBNull(Row.Item("DocReqAlmacen")) Then .DocReqAlmacen = Row.Item("DocReqAlmacen")
                    If Not IsDBNull(Row.Item("CantReqAlmacen")) Then .CantReqAlmacen = Row.Item("CantReqAlmacen")
                    If Not IsDBNull(Row.Item("CantAutCompra")) Then .CantAutCompra = Row.Item("CantAutCompra")
                    If Not IsDBNull(Row.Item("FolioProveedor")) Then .FolioProveedor = Row.Item("FolioProveedor")
                    If Not IsDBNull(Row.Item("Autorizado")) Then .Autorizado = Row.Item("Autorizado")

                End With

                Return Result
            Catch ex As Exception

            End Try
            ' Reached only after the empty catch; a successful mapping has already returned
            ' Result.
            Return Nothing
        End Function

    End Class

End Namespace

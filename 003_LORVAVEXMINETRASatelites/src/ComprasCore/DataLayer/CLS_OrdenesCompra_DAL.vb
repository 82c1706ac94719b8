' Maps purchase orders between the database and their entity objects, each order being one header
' row plus a list of line rows. The constructor loads the connection string from the global
' configuration and asks the book catalog for the header and detail table names under the book
' key; every later query depends on those three values. Reads run raw SELECTs against the header
' table, then fill the line list through GetDetalle and GetDetailEntityObject. Writes turn the
' entity and its lines into field-value lists and hand them to the book layer's insert or update.
' Delete is a soft delete that negates the header number, and every read filters on a positive
' number.
Namespace ComprasCore.DataLayer

    Public Class CLS_OrdenesCompra_DAL

        ''' <summary>
        ''' Book key for this kind of document. It is used twice: in the constructor to look up the
        ''' header and detail table names, and in Insert and Update as the book passed to the book
        ''' layer. Changing it changes both the tables read and the book written, so the two stay in
        ''' step.
        ''' </summary>
        Public Const BookName As String = "COM_OrdenesCompra"
        ''' <summary>
        ''' Header table name as returned by the book catalog. It stays empty unless the constructor
        ''' finds a configuration with a connection string. With an empty name every header query is
        ''' formatted as "SELECT * FROM  WHERE ...", with no table at all. The field is public and
        ''' writable, so a caller can also point an instance at another table after construction.
        ''' </summary>
        Public HeaderTableName As String = String.Empty
        ''' <summary>
        ''' Detail table name from the same catalog lookup. It stays empty under the same conditions
        ''' as the header name. GetDetalle is the only method that reads it, and it checks for an
        ''' empty name before formatting its query.
        ''' </summary>
        Public DetailTableName As String = String.Empty

        ''' <summary>
        ''' Backing store for ConnectionString. It is Nothing until the constructor or a caller sets
        ''' it, and every query in this class passes it to the data helper.
        ''' </summary>
        Private m_ConnectionString As String

        ''' <summary>
        ''' Connection string given to every SqlHelper call and to the book layer's insert and
        ''' update. The constructor fills it only when the global configuration exists and carries a
        ''' non-empty system connection string. Otherwise the caller must set it before any read or
        ''' write.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property

#Region "Constructor"

        ''' <summary>
        ''' Takes the connection string and both table names once, at construction, so every method
        ''' of an instance works against the same database and tables. Catalog changes made later
        ''' are not seen until a new instance is created. When the global configuration is missing
        ''' or its connection string is empty, nothing is set and no error is raised here; the first
        ''' query fails instead.
        ''' </summary>
        Public Sub New()

            'Verifica que existe una instancia de la configuración de la clase GLOBAL
            If PROCNASA.GLOBAL.CONFIG IsNot Nothing Then
                'Verifica que en la propiedad SystemConnectionString de la configuración
                'esté cargado el valor del Connection String que se va a utilizar
                If Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                    ' The connection string is assigned before the catalog lookup, so an instance
                    ' never ends up with table names but no connection string.
                    ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                    ' The catalog object is only used for these two lookups and is not kept. The
                    ' header and detail names are resolved separately, so one can come back empty
                    ' while the other is filled.
                    Dim DALBook As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    HeaderTableName = DALBook.GetHeaderTableName(BookName)
                    DetailTableName = DALBook.GetDetailTableName(BookName)
                End If
            End If

        End Sub
#End Region


#Region "GetEntityObject"

        ''' <summary>
        ''' Returns every header row whose NUM_DOC is positive, as a raw table with no entity
        ''' mapping and no line rows. An empty result gives Nothing rather than an empty table, so
        ''' callers must test for Nothing before reading Rows. The rows can be mapped one by one
        ''' with the DataRow overload below.
        ''' </summary>
        Public Function GetEntityObject() As Data.DataTable
            Try
                ' NUM_DOC > 0 hides the rows that Delete has negated. For example, order 15
                ' deleted becomes -15 and no longer shows here.
                Dim Datos As Data.DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable( _
                    String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", HeaderTableName), ConnectionString)

                ' Both a Nothing table from the helper and a table with zero rows collapse into
                ' the same Nothing result.
                If Datos IsNot Nothing AndAlso Datos.Rows.Count > 0 Then
                    Return Datos
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                ' Any failure is written to the console and rethrown as a plain Exception that
                ' carries only the prefixed message. The original exception type is not passed on,
                ' so callers can only catch Exception and read the text.
                Dim strError As [String] = String.Format("CLS_COM_OrdenesCompra_DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try
        End Function


        ''' <summary>
        ''' Builds one order entity from a header row and then loads its lines from the detail
        ''' table, so one call can run a second query. The row must carry every column named below,
        ''' because Row.Item with an unknown column name throws and the whole mapping fails through
        ''' the Catch. A Nothing row is rejected at once. Its message gets the same method prefix as
        ''' any other failure.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As Data.DataRow) As EntityObjects.CLS_OrdenCompra_Info
            Try
                If Row Is Nothing Then Throw New Exception("No recibí los datos para llenar el objeto entidad.")

                ' A column holding DBNull is skipped, so the matching property keeps whatever
                ' default the entity gives it. Because of that, a NULL in the database and a value
                ' equal to the default look the same after loading.
                Dim InfoComments As New EntityObjects.CLS_OrdenCompra_Info
                If Row IsNot Nothing Then
                    With InfoComments
                        ' The header key Num_Doc becomes Id. Update later uses this Id to locate
                        ' the row, and GetDetalle uses it to select the lines, so it must be
                        ' mapped before the line lookup at the end of this block.
                        If Not IsDBNull(Row.Item("Num_Doc")) Then .Id = CType(Row.Item("Num_Doc"), Integer)
                        If Not IsDBNull(Row.Item("OrdenCompra")) Then .OrdenCompra = CType(Row.Item("OrdenCompra"), String)
                        If Not IsDBNull(Row.Item("NumRequisicion")) Then .NumRequisicion = CType(Row.Item("NumRequisicion"), String)
                        If Not IsDBNull(Row.Item("NumReqCompra")) Then .NumReqCompra = CType(Row.Item("NumReqCompra"), String)
                        If Not IsDBNull(Row.Item("FueFaltante")) Then .FueFaltante = CType(Row.Item("FueFaltante"), String)
                        If Not IsDBNull(Row.Item("ClaveProveedor")) Then .ClaveProveedor = CType(Row.Item("ClaveProveedor"), String)
                        If Not IsDBNull(Row.Item("NombreProveedor")) Then .NombreProveedor = CType(Row.Item("NombreProveedor"), String)
                        If Not IsDBNull(Row.Item("Factura")) Then .Factura = CType(Row.Item("Factura"), String)
                        If Not IsDBNull(Row.Item("Observaciones1")) Then .Observaciones1 = CType(Row.Item("Observaciones1"), String)
                        If Not IsDBNull(Row.Item("ClaveDepartamen")) Then .ClaveDepartamen = CType(Row.Item("ClaveDepartamen"), String)
                        If Not IsDBNull(Row.Item("TiempoEntrega")) Then .TiempoEntrega = CType(Row.Item("TiempoEntrega"), String)
                        ' Date columns go through CType to Date. A non-date value in the column
                        ' makes the conversion throw, which aborts the mapping of the whole row.
                        If Not IsDBNull(Row.Item("FechaEntrega")) Then .FechaEntrega = CType(Row.Item("FechaEntrega"), Date)
                        If Not IsDBNull(Row.Item("CondicionesPago")) Then .CondicionesPago = CType(Row.Item("CondicionesPago"), String)
                        If Not IsDBNull(Row.Item("DescripcionOrde")) Then .DescripcionOrde = CType(Row.Item("DescripcionOrde"), String)
                        If Not IsDBNull(Row.Item("NombreDepartame")) Then .NombreDepartame = CType(Row.Item("NombreDepartame"), String)
                        If Not IsDBNull(Row.Item("Observaciones2")) Then .Observaciones2 = CType(Row.Item("Observaciones2"), String)
                        If Not IsDBNull(Row.Item("Prioridad")) Then .Prioridad = CType(Row.Item("Prioridad"), String)
                        If Not IsDBNull(Row.Item("Autorizada")) Then .Autorizada = CType(Row.Item("Autorizada"), String)
                        If Not IsDBNull(Row.Item("QuienAutoriza")) Then .QuienAutoriza = CType(Row.Item("QuienAutoriza"), String)
                        If Not IsDBNull(Row.Item("ProcesadaOC")) Then .ProcesadaOC = CType(Row.Item("ProcesadaOC"), String)
                        If Not IsDBNull(Row.Item("Uso")) Then .Uso = CType(Row.Item("Uso"), String)
                        If Not IsDBNull(Row.Item("TipoIVA")) Then .TipoIVA = CType(Row.Item("TipoIVA"), String)
                        ' Amount and percentage columns are read as Double whatever their SQL
                        ' type. CType converts a decimal column value to Double, so very large or
                        ' very precise amounts can lose digits on load.
                        If Not IsDBNull(Row.Item("PorcTotalIVA")) Then .PorcTotalIVA = CType(Row.Item("PorcTotalIVA"), Double)
                        If Not IsDBNull(Row.Item("TipoDescuento")) Then .TipoDescuento = CType(Row.Item("TipoDescuento"), String)
                        If Not IsDBNull(Row.Item("Descuento")) Then .Descuento = CType(Row.Item("Descuento"), Double)
                        If Not IsDBNull(Row.Item("TotalSubTotal")) Then .TotalSubTotal = CType(Row.Item("TotalSubTotal"), Double)
                        If Not IsDBNull(Row.Item("TotalDescuentos")) Then .TotalDescuentos = CType(Row.Item("TotalDescuentos"), Double)
                        If Not IsDBNull(Row.Item("TotalIVA")) Then .TotalIVA = CType(Row.Item("TotalIVA"), Double)
                        If Not IsDBNull(Row.Item("IEPS")) Then .IEPS = CType(Row.Item("IEPS"), Double)
                        If Not IsDBNull(Row.Item("TotalGeneral")) Then .TotalGeneral = CType(Row.Item("TotalGeneral"), Double)
                        If Not IsDBNull(Row.Item("RetIVA")) Then .RetIVA = CType(Row.Item("RetIVA"), Double)
                        If Not IsDBNull(Row.Item("RetISR")) Then .RetISR = CType(Row.Item("RetISR"), Double)
                        If Not IsDBNull(Row.Item("RetFlete")) Then .RetFlete = CType(Row.Item("RetFlete"), Double)
                        If Not IsDBNull(Row.Item("RetIVAxArren")) Then .RetIVAxArren = CType(Row.Item("RetIVAxArren"), Double)
                        If Not IsDBNull(Row.Item("RetISRxArren")) Then .RetISRxArren = CType(Row.Item("RetISRxArren"), Double)
                        If Not IsDBNull(Row.Item("GranTotal")) Then .GranTotal = CType(Row.Item("GranTotal"), Double)
                        ' TipoDocumento, Documento, REF1, REF2 and the Docto columns are also held
                        ' as Double, even though they look like document numbers. Insert and
                        ' Update write them back tagged as numeric.
                        If Not IsDBNull(Row.Item("TipoDocumento")) Then .TipoDocumento = CType(Row.Item("TipoDocumento"), Double)
                        If Not IsDBNull(Row.Item("Estatus")) Then .Estatus = CType(Row.Item("Estatus"), String)
                        If Not IsDBNull(Row.Item("Documento")) Then .Documento = CType(Row.Item("Documento"), Double)
                        If Not IsDBNull(Row.Item("REF1")) Then .REF1 = CType(Row.Item("REF1"), Double)
                        If Not IsDBNull(Row.Item("REF2")) Then .REF2 = CType(Row.Item("REF2"), Double)
                        If Not IsDBNull(Row.Item("FechaDocumento")) Then .FechaDocumento = CType(Row.Item("FechaDocumento"), Date)
                        If Not IsDBNull(Row.Item("DoctoSD")) Then .DoctoSD = CType(Row.Item("DoctoSD"), Double)
                        If Not IsDBNull(Row.Item("DoctoRC")) Then .DoctoRC = CType(Row.Item("DoctoRC"), Double)
                        If Not IsDBNull(Row.Item("DoctoRA")) Then .DoctoRA = CType(Row.Item("DoctoRA"), Double)
                        If Not IsDBNull(Row.Item("DoctoOrigen")) Then .DoctoOrigen = CType(Row.Item("DoctoOrigen"), Double)
                        ' Definitiva, Activo and CentroCostoMultiple are the only header booleans.
                        ' CType to Boolean accepts a bit column, and it also accepts numbers,
                        ' where any non-zero value becomes True.
                        If Not IsDBNull(Row.Item("Definitiva")) Then .Definitiva = CType(Row.Item("Definitiva"), Boolean)
                        If Not IsDBNull(Row.Item("NoContrato")) Then .NoContrato = CType(Row.Item("NoContrato"), String)
                        If Not IsDBNull(Row.Item("TipoOrden")) Then .TipoOrden = CType(Row.Item("TipoOrden"), String)
                        If Not IsDBNull(Row.Item("Partida1")) Then .Partida1 = CType(Row.Item("Partida1"), String)
                        If Not IsDBNull(Row.Item("Partida2")) Then .Partida2 = CType(Row.Item("Partida2"), String)
                        If Not IsDBNull(Row.Item("Partida3")) Then .Partida3 = CType(Row.Item("Partida3"), String)
                        If Not IsDBNull(Row.Item("partida4")) Then .partida4 = CType(Row.Item("partida4"), String)
                        If Not IsDBNull(Row.Item("partida5")) Then .partida5 = CType(Row.Item("partida5"), String)
                        If Not IsDBNull(Row.Item("partida6")) Then .partida6 = CType(Row.Item("partida6"), String)
                        If Not IsDBNull(Row.Item("partida7")) Then .partida7 = CType(Row.Item("partida7"), String)
                        If Not IsDBNull(Row.Item("TOT_SubTotal")) Then .TOT_SubTotal = CType(Row.Item("TOT_SubTotal"), Double)
                        If Not IsDBNull(Row.Item("Activo")) Then .Activo = CType(Row.Item("Activo"), Boolean)
                        If Not IsDBNull(Row.Item("NumProveedor")) Then .NumProveedor = CType(Row.Item("NumProveedor"), String)
                        ' Here the column name and the property name differ: the column is
                        ' Fecha_OC and the property is FechaOC. When renaming either one, keep the
                        ' column string as it is, both here and in Insert and Update.
                        If Not IsDBNull(Row.Item("Fecha_OC")) Then .FechaOC = CType(Row.Item("Fecha_OC"), Date)
                        If Not IsDBNull(Row.Item("ConceptoGasto")) Then .ConceptoGasto = CType(Row.Item("ConceptoGasto"), String)
                        If Not IsDBNull(Row.Item("CentroCosto")) Then .CentroCosto = CType(Row.Item("CentroCosto"), String)
                        If Not IsDBNull(Row.Item("CentroCostoMultiple")) Then .CentroCostoMultiple = CType(Row.Item("CentroCostoMultiple"), Boolean)
                        If Not IsDBNull(Row.Item("Justificacion")) Then .Justificacion = CType(Row.Item("Justificacion"), String)
                        If Not IsDBNull(Row.Item("Moneda")) Then .Moneda = CType(Row.Item("Moneda"), String)
                        If Not IsDBNull(Row.Item("TipoCambio")) Then .TipoCambio = CType(Row.Item("TipoCambio"), Double)
                        ' Lines are loaded only for a positive order number. A row whose Num_Doc
                        ' is NULL, zero or negative leaves Detalle at whatever the entity sets by
                        ' default. GetDetalle itself returns Nothing when an order has no lines,
                        ' so Detalle can be Nothing after a load.
                        If .Id > 0 Then .Detalle = GetDetalle(.Id)
                    End With
                End If

                ' The entity is returned even when many of its columns were NULL. Only a missing
                ' column or a failed conversion produces an exception instead.
                Return InfoComments

            Catch ex As Exception
                ' Failures from GetDetalle arrive here already prefixed, so the message stacks. A
                ' detail query error reads as "CLS_COM_OrdenesCompra_DAL.GetEntityObject:
                ' CLS_COM_OrdenesCompra_DAL.GetDetalle: <error>".
                Dim strError As [String] = String.Format("CLS_COM_OrdenesCompra_DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try
        End Function

        ''' <summary>
        ''' Loads one order by number. When no header row matches, it returns a new empty entity
        ''' rather than Nothing. That differs from the table overload above, so callers must tell
        ''' "not found" apart by checking the entity's fields, for example Id.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As EntityObjects.CLS_OrdenCompra_Info
            Try
                ' The Id is an Integer formatted straight into the SQL text. The extra NUM_DOC > 0
                ' condition means a negative Id never matches. For example, Id = -15, the stored
                ' form of deleted order 15, returns no row, and the result is the empty entity.
                Dim Datos As Data.DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable( _
                        String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0", HeaderTableName, Id), ConnectionString)

                ' This empty entity is the value returned for "no row". It is replaced only when
                ' the query finds a match.
                Dim ContabilizacionInfo As New EntityObjects.CLS_OrdenCompra_Info
                If Datos IsNot Nothing AndAlso Datos.Rows.Count > 0 Then
                    ' Only the first row is used. NUM_DOC is expected to identify a single header,
                    ' and any further matching rows would be ignored.
                    ContabilizacionInfo = GetEntityObject(Datos.Rows(0))
                End If
                Return ContabilizacionInfo

            Catch ex As Exception
                ' This wraps errors from the query and from the DataRow overload alike. A failure
                ' inside the line load therefore carries the GetEntityObject prefix three times,
                ' once from this method, once from the row overload and once from GetDetalle's own
                ' GetDetalle prefix.
                Dim strError As [String] = String.Format("CLS_COM_OrdenesCompra_DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try
        End Function

#End Region

#Region "Insert, Update, Delete"

        ''' <summary>
        ''' Turns an order and its lines into field-value lists and passes them to the book layer in
        ''' one call, together with the book key, not a table name. Num_Doc is not among the values
        ''' sent, so the order number is not chosen here. Whatever Integer InsertinBook returns is
        ''' passed back unchanged.
        ''' </summary>
        Public Function Insert(ByVal COM_OrdenesCompraInfo As EntityObjects.CLS_OrdenCompra_Info) As Integer

            Try

                ' A Nothing entity skips all building and goes straight to the "wrong parameter"
                ' exception below, which the Catch then prefixes with Insert.
                If COM_OrdenesCompraInfo IsNot Nothing Then

                    ' One list for the header row, plus one inner list per line. The book layer
                    ' receives the header and the lines together.
                    Dim InsertedValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                    Dim DetailsInserted As List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))
                    Dim DetailInsertRow As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                    With COM_OrdenesCompraInfo

                        ' Text fields pass no type tag. Dates, numbers and booleans pass an
                        ' explicit FieldType, so each CLS_FieldValues entry carries its column
                        ' name, its value and, where needed, the tag.
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OrdenCompra", COM_OrdenesCompraInfo.OrdenCompra))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRequisicion", COM_OrdenesCompraInfo.NumRequisicion))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumReqCompra", COM_OrdenesCompraInfo.NumReqCompra))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FueFaltante", COM_OrdenesCompraInfo.FueFaltante))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProveedor", COM_OrdenesCompraInfo.ClaveProveedor))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreProveedor", COM_OrdenesCompraInfo.NombreProveedor))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Factura", COM_OrdenesCompraInfo.Factura))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones1", COM_OrdenesCompraInfo.Observaciones1))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveDepartamen", COM_OrdenesCompraInfo.ClaveDepartamen))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TiempoEntrega", COM_OrdenesCompraInfo.TiempoEntrega))
                        ' Every header property is sent, including any never set by the caller.
                        ' Unset dates and numbers reach the book layer as the entity's defaults.
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaEntrega", COM_OrdenesCompraInfo.FechaEntrega, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeDateTime))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CondicionesPago", COM_OrdenesCompraInfo.CondicionesPago))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescripcionOrde", COM_OrdenesCompraInfo.DescripcionOrde))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreDepartame", COM_OrdenesCompraInfo.NombreDepartame))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones2", COM_OrdenesCompraInfo.Observaciones2))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Prioridad", COM_OrdenesCompraInfo.Prioridad))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Autorizada", COM_OrdenesCompraInfo.Autorizada))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("QuienAutoriza", COM_OrdenesCompraInfo.QuienAutoriza))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ProcesadaOC", COM_OrdenesCompraInfo.ProcesadaOC))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Uso", COM_OrdenesCompraInfo.Uso))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoIVA", COM_OrdenesCompraInfo.TipoIVA))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PorcTotalIVA", COM_OrdenesCompraInfo.PorcTotalIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoDescuento", COM_OrdenesCompraInfo.TipoDescuento))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descuento", COM_OrdenesCompraInfo.Descuento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalSubTotal", COM_OrdenesCompraInfo.TotalSubTotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalDescuentos", COM_OrdenesCompraInfo.TotalDescuentos, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalIVA", COM_OrdenesCompraInfo.TotalIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IEPS", COM_OrdenesCompraInfo.IEPS, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalGeneral", COM_OrdenesCompraInfo.TotalGeneral, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetIVA", COM_OrdenesCompraInfo.RetIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetISR", COM_OrdenesCompraInfo.RetISR, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetFlete", COM_OrdenesCompraInfo.RetFlete, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetIVAxArren", COM_OrdenesCompraInfo.RetIVAxArren, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetISRxArren", COM_OrdenesCompraInfo.RetISRxArren, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("GranTotal", COM_OrdenesCompraInfo.GranTotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoDocumento", COM_OrdenesCompraInfo.TipoDocumento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Estatus", COM_OrdenesCompraInfo.Estatus))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Documento", COM_OrdenesCompraInfo.Documento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("REF1", COM_OrdenesCompraInfo.REF1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("REF2", COM_OrdenesCompraInfo.REF2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaDocumento", COM_OrdenesCompraInfo.FechaDocumento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeDateTime))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DoctoSD", COM_OrdenesCompraInfo.DoctoSD, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DoctoRC", COM_OrdenesCompraInfo.DoctoRC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DoctoRA", COM_OrdenesCompraInfo.DoctoRA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DoctoOrigen", COM_OrdenesCompraInfo.DoctoOrigen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        ' Boolean columns are tagged TypeBoolean. The same three fields are
                        ' booleans here as in the read mapping: Definitiva, Activo and
                        ' CentroCostoMultiple.
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Definitiva", COM_OrdenesCompraInfo.Definitiva, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoContrato", COM_OrdenesCompraInfo.NoContrato))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoOrden", COM_OrdenesCompraInfo.TipoOrden, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeInteger))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Partida1", COM_OrdenesCompraInfo.Partida1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeInteger))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Partida2", COM_OrdenesCompraInfo.Partida2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeInteger))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Partida3", COM_OrdenesCompraInfo.Partida3, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeInteger))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("partida4", COM_OrdenesCompraInfo.partida4, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeInteger))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("partida5", COM_OrdenesCompraInfo.partida5, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeInteger))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("partida6", COM_OrdenesCompraInfo.partida6, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeInteger))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("partida7", COM_OrdenesCompraInfo.partida7, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeInteger))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TOT_SubTotal", COM_OrdenesCompraInfo.TOT_SubTotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Activo", COM_OrdenesCompraInfo.Activo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumProveedor", COM_OrdenesCompraInfo.NumProveedor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        ' The column name is Fecha_OC, the same name the read mapping uses, so the
                        ' property FechaOC round-trips through it.
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Fecha_OC", COM_OrdenesCompraInfo.FechaOC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeDateTime))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ConceptoGasto", COM_OrdenesCompraInfo.ConceptoGasto))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CentroCosto", COM_OrdenesCompraInfo.CentroCosto))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CentroCostoMultiple", COM_OrdenesCompraInfo.CentroCostoMultiple, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Justificacion", COM_OrdenesCompraInfo.Justificacion))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Moneda", COM_OrdenesCompraInfo.Moneda))
                        InsertedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoCambio", COM_OrdenesCompraInfo.TipoCambio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))

                    End With


                    ' Built fresh for each call, so one Insert never carries lines from an earlier
                    ' call.
                    DetailsInserted = New List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))

                    ' Detalle must hold a list. A Nothing Detalle makes For Each throw, and the
                    ' order then fails through the Catch with no header written. An empty list
                    ' sends the header with no lines.
                    For Each Detail As EntityObjects.CLS_OrdenCompraDET_Info In COM_OrdenesCompraInfo.Detalle
                        ' A new list for each line. Reusing one list would make every entry of
                        ' DetailsInserted point at the same values.
                        DetailInsertRow = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                        With Detail
                            ' Line rows carry no Num_Doc, so this method does not set how each
                            ' line is tied to its header; only the order of the lines in Detalle
                            ' is passed along.
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Cantidad", .Cantidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantFaltante", .CantFaltante, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            ' Codigo, Descripcion and Notas are the only text fields on a line.
                            ' Every other line field is tagged numeric, except Autorizado, which
                            ' is boolean.
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Codigo", .Codigo))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PrecioUnitario", .PrecioUnitario, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PorcIVA", .PorcIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorIVA", .ValorIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PorcIEPS", .PorcIEPS, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorIEPS", .ValorIEPS, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SubTotal", .SubTotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Notas", .Notas))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("REFDET1", .REFDET1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantSurtir", .CantSurtir, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Existencia", .Existencia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantCompra", .CantCompra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Minimo", .Minimo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Maximo", .Maximo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantSalidas", .CantSalidas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantReqCompra", .CantReqCompra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DocSalida", .DocSalida, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DocReqCompra", .DocReqCompra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DocReqAlmacen", .DocReqAlmacen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantReqAlmacen", .CantReqAlmacen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantAutCompra", .CantAutCompra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioProveedor", .FolioProveedor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailInsertRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Autorizado", .Autorizado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean))

                        End With


                        ' Lines are appended in the order of Detalle, so the book layer gets them
                        ' in the same order.
                        DetailsInserted.Add(DetailInsertRow)

                    Next


                    Dim Result As Integer
                    ' The whole order goes through this one call. What the Integer means is
                    ' defined by InsertinBook, and Insert returns it unchanged.
                    Result = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, InsertedValues, DetailsInserted, ConnectionString)

                    Return Result
                Else
                    ' A Nothing entity is reported through this exception, which the Catch below
                    ' then wraps.
                    Throw New Exception("No recibí el parámetro correcto.")
                End If


            Catch ex As Exception
                ' Both the null-parameter exception and any failure from building the lists or
                ' from the book layer end here, logged to the console and rethrown with the Insert
                ' prefix.
                Dim strError As [String] = String.Format("CLS_COM_OrdenesCompra_DAL.Insert: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try

        End Function

        ''' <summary>
        ''' Mirrors Insert field for field. It sends the whole header and the full set of lines
        ''' again, with the order identified by Id rather than by a value inside the lists. Because
        ''' every property is sent, a caller that loaded only part of an order will overwrite the
        ''' rest with the entity's defaults. The Id is normally the one filled by GetEntityObject
        ''' from Num_Doc.
        ''' </summary>
        Public Function Update(ByVal COM_OrdenesCompraInfo As EntityObjects.CLS_OrdenCompra_Info) As Integer

            Try

                ' A Nothing entity goes straight to the "wrong parameter" exception, just as in
                ' Insert.
                If COM_OrdenesCompraInfo IsNot Nothing Then

                    ' The column names and type tags here must match Insert's. A field added to
                    ' one list and not the other would be written on insert but not on update, or
                    ' the reverse.
                    Dim UpdatedValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                    Dim DetailsUpdated As List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))
                    Dim DetailUpdateRow As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                    With COM_OrdenesCompraInfo

                        ' Num_Doc is left out of the updated values. The key travels only as the
                        ' separate Id argument, so an update cannot change an order's number.
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OrdenCompra", COM_OrdenesCompraInfo.OrdenCompra))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRequisicion", COM_OrdenesCompraInfo.NumRequisicion))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumReqCompra", COM_OrdenesCompraInfo.NumReqCompra))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FueFaltante", COM_OrdenesCompraInfo.FueFaltante))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProveedor", COM_OrdenesCompraInfo.ClaveProveedor))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreProveedor", COM_OrdenesCompraInfo.NombreProveedor))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Factura", COM_OrdenesCompraInfo.Factura))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones1", COM_OrdenesCompraInfo.Observaciones1))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveDepartamen", COM_OrdenesCompraInfo.ClaveDepartamen))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TiempoEntrega", COM_OrdenesCompraInfo.TiempoEntrega))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaEntrega", COM_OrdenesCompraInfo.FechaEntrega, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeDateTime))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CondicionesPago", COM_OrdenesCompraInfo.CondicionesPago))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescripcionOrde", COM_OrdenesCompraInfo.DescripcionOrde))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreDepartame", COM_OrdenesCompraInfo.NombreDepartame))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones2", COM_OrdenesCompraInfo.Observaciones2))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Prioridad", COM_OrdenesCompraInfo.Prioridad))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Autorizada", COM_OrdenesCompraInfo.Autorizada))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("QuienAutoriza", COM_OrdenesCompraInfo.QuienAutoriza))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ProcesadaOC", COM_OrdenesCompraInfo.ProcesadaOC))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Uso", COM_OrdenesCompraInfo.Uso))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoIVA", COM_OrdenesCompraInfo.TipoIVA))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PorcTotalIVA", COM_OrdenesCompraInfo.PorcTotalIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoDescuento", COM_OrdenesCompraInfo.TipoDescuento))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descuento", COM_OrdenesCompraInfo.Descuento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalSubTotal", COM_OrdenesCompraInfo.TotalSubTotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalDescuentos", COM_OrdenesCompraInfo.TotalDescuentos, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalIVA", COM_OrdenesCompraInfo.TotalIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IEPS", COM_OrdenesCompraInfo.IEPS, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalGeneral", COM_OrdenesCompraInfo.TotalGeneral, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetIVA", COM_OrdenesCompraInfo.RetIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetISR", COM_OrdenesCompraInfo.RetISR, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetFlete", COM_OrdenesCompraInfo.RetFlete, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetIVAxArren", COM_OrdenesCompraInfo.RetIVAxArren, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetISRxArren", COM_OrdenesCompraInfo.RetISRxArren, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("GranTotal", COM_OrdenesCompraInfo.GranTotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoDocumento", COM_OrdenesCompraInfo.TipoDocumento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Estatus", COM_OrdenesCompraInfo.Estatus))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Documento", COM_OrdenesCompraInfo.Documento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("REF1", COM_OrdenesCompraInfo.REF1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("REF2", COM_OrdenesCompraInfo.REF2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaDocumento", COM_OrdenesCompraInfo.FechaDocumento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeDateTime))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DoctoSD", COM_OrdenesCompraInfo.DoctoSD, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DoctoRC", COM_OrdenesCompraInfo.DoctoRC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DoctoRA", COM_OrdenesCompraInfo.DoctoRA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DoctoOrigen", COM_OrdenesCompraInfo.DoctoOrigen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Definitiva", COM_OrdenesCompraInfo.Definitiva, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoContrato", COM_OrdenesCompraInfo.NoContrato))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoOrden", COM_OrdenesCompraInfo.TipoOrden, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeInteger))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Partida1", COM_OrdenesCompraInfo.Partida1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeInteger))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Partida2", COM_OrdenesCompraInfo.Partida2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeInteger))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Partida3", COM_OrdenesCompraInfo.Partida3, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeInteger))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("partida4", COM_OrdenesCompraInfo.partida4, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeInteger))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("partida5", COM_OrdenesCompraInfo.partida5, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeInteger))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("partida6", COM_OrdenesCompraInfo.partida6, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeInteger))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("partida7", COM_OrdenesCompraInfo.partida7, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeInteger))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TOT_SubTotal", COM_OrdenesCompraInfo.TOT_SubTotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Activo", COM_OrdenesCompraInfo.Activo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumProveedor", COM_OrdenesCompraInfo.NumProveedor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Fecha_OC", COM_OrdenesCompraInfo.FechaOC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeDateTime))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ConceptoGasto", COM_OrdenesCompraInfo.ConceptoGasto))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CentroCosto", COM_OrdenesCompraInfo.CentroCosto))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CentroCostoMultiple", COM_OrdenesCompraInfo.CentroCostoMultiple, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Justificacion", COM_OrdenesCompraInfo.Justificacion))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Moneda", COM_OrdenesCompraInfo.Moneda))
                        UpdatedValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoCambio", COM_OrdenesCompraInfo.TipoCambio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))

                    End With


                    ' The lines are rebuilt from the entity on every call, so the lines sent are
                    ' exactly the current content of Detalle.
                    DetailsUpdated = New List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))

                    ' As in Insert, Detalle must not be Nothing. An order loaded whose lines came
                    ' back as Nothing needs a list assigned before it can be updated.
                    For Each Detail As EntityObjects.CLS_OrdenCompraDET_Info In COM_OrdenesCompraInfo.Detalle
                        DetailUpdateRow = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                        With Detail
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Cantidad", .Cantidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantFaltante", .CantFaltante, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Codigo", .Codigo))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PrecioUnitario", .PrecioUnitario, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PorcIVA", .PorcIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorIVA", .ValorIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PorcIEPS", .PorcIEPS, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorIEPS", .ValorIEPS, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SubTotal", .SubTotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Notas", .Notas))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("REFDET1", .REFDET1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantSurtir", .CantSurtir, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Existencia", .Existencia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantCompra", .CantCompra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Minimo", .Minimo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Maximo", .Maximo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantSalidas", .CantSalidas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantReqCompra", .CantReqCompra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DocSalida", .DocSalida, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DocReqCompra", .DocReqCompra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DocReqAlmacen", .DocReqAlmacen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantReqAlmacen", .CantReqAlmacen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantAutCompra", .CantAutCompra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioProveedor", .FolioProveedor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeNumeric))
                            DetailUpdateRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Autorizado", .Autorizado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean))

                        End With


                        DetailsUpdated.Add(DetailUpdateRow)

                    Next


                    Dim Result As Integer
                    ' The order's Id selects the row to change. An entity created without loading
                    ' has whatever default Id the entity sets, and the book layer receives that
                    ' value as is.
                    Result = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, UpdatedValues, DetailsUpdated, COM_OrdenesCompraInfo.Id, ConnectionString)

                    Return Result
                Else
                    ' Reached only for a Nothing entity. The Catch adds the Update prefix.
                    Throw New Exception("No recibí el parámetro correcto.")
                End If


            Catch ex As Exception
                ' Same logging and rewrapping as Insert, with the Update prefix.
                Dim strError As [String] = String.Format("CLS_COM_OrdenesCompra_DAL.Update: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try

        End Function

        ''' <summary>
        ''' Soft-deletes an order by flipping the sign of its header number. Every read filters
        ''' NUM_DOC &gt; 0, so the order disappears from reads, while its row and its lines stay in
        ''' the tables. This method has no Try/Catch, so database errors reach the caller unwrapped
        ''' and unlogged, unlike the other methods.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer

            ' The batch negates the number and then returns @@RowCount from the UPDATE. For
            ' example, Delete(15) turns 15 into -15 and returns 1, while a number with no row
            ' returns 0. Calling it with -15 matches the negated row and sets it back to 15. Only
            ' the header table is touched.
            Return CType( _
                    PROCNASA.DataAccess.SqlHelper.ExecuteScalar( _
                    String.Format( _
                    "UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id), ConnectionString), Integer)

        End Function

#End Region


#Region "Get Detail"

        ''' <summary>
        ''' Loads all lines whose NUM_DOC equals the given order number and maps each one with
        ''' GetDetailEntityObject. It returns Nothing when nothing matches, not an empty list.
        ''' Unlike the header queries, there is no positive-number filter here, so the lines of a
        ''' deleted order can still be read by passing its negated number.
        ''' </summary>
        Public Function GetDetalle(ByVal Id As Integer) As List(Of EntityObjects.CLS_OrdenCompraDET_Info)

            Dim Sql As String = String.Empty
            Dim Table As Data.DataTable

            Try

                ' If the book catalog gave no detail table name, Sql stays empty. It is still sent
                ' to ExecuteDatatable below, and whatever that does with empty text ends in a
                ' Nothing return or in the error rethrown by the Catch.
                If Not String.IsNullOrEmpty(DetailTableName) Then
                    ' The order number is an Integer formatted into the text. NUM_DOC on a line
                    ' holds its order's number, which is why each mapped line's Id equals the
                    ' order Id.
                    Sql = String.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", DetailTableName, Id)
                End If

                ' The same connection string as the header queries, so the header and its lines
                ' always come from one database.
                Table = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable( _
                    Sql, ConnectionString)

                ' A Nothing table and a table with zero rows both fall through to the final Return
                ' Nothing.
                If Table IsNot Nothing AndAlso Table.Rows.Count > 0 Then
                    Dim ResultList As New List(Of EntityObjects.CLS_OrdenCompraDET_Info)
                    For Each Registro As Data.DataRow In Table.Rows
                        ' Each row is mapped on its own. A row whose mapping fails comes back as
                        ' Nothing and is still added, so the list can contain Nothing entries
                        ' alongside real lines.
                        ResultList.Add(GetDetailEntityObject(Registro))
                    Next
                    Return ResultList
                End If

            Catch ex As Exception
                ' Any failure in the query is logged and rethrown, so callers can tell it apart
                ' from "no lines".
                Dim strError As [String] = String.Format("CLS_COM_OrdenesCompra_DAL.GetDetalle: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try

            ' Reached only when the query ran and found no line rows.
            Return Nothing

        End Function

        ''' <summary>
        ''' Maps one line row onto a line entity. DBNull columns are skipped and keep the entity's
        ''' defaults. Any exception, such as a missing column, a bad conversion or a Nothing row, is
        ''' swallowed, and the method returns Nothing instead of throwing. Callers learn of a
        ''' failure only through the Nothing result.
        ''' </summary>
        Public Function GetDetailEntityObject(ByVal Row As Data.DataRow) As EntityObjects.CLS_OrdenCompraDET_Info

            Try
                ' The entity is created inside the Try, so a failure part-way through discards the
                ' partly filled object rather than returning it.
                Dim Info As New EntityObjects.CLS_OrdenCompraDET_Info
                With Info
                    ' On a line, Num_Doc is the number of the order it belongs to, so Id here
                    ' equals the order number used by GetDetalle's query rather than a number
                    ' unique to the line.
                    If Not IsDBNull(Row.Item("Num_Doc")) Then .Id = CType(Row.Item("Num_Doc"), Integer)
                    ' Quantities, prices and document references on a line are all read as Double.
                    ' Autorizado is the single boolean.
                    If Not IsDBNull(Row.Item("Cantidad")) Then .Cantidad = CType(Row.Item("Cantidad"), Double)
                    If Not IsDBNull(Row.Item("CantFaltante")) Then .CantFaltante = CType(Row.Item("CantFaltante"), Double)
                    If Not IsDBNull(Row.Item("Codigo")) Then .Codigo = CType(Row.Item("Codigo"), String)
                    If Not IsDBNull(Row.Item("Descripcion")) Then .Descripcion = CType(Row.Item("Descripcion"), String)
                    If Not IsDBNull(Row.Item("PrecioUnitario")) Then .PrecioUnitario = CType(Row.Item("PrecioUnitario"), Double)
                    If Not IsDBNull(Row.Item("PorcIVA")) Then .PorcIVA = CType(Row.Item("PorcIVA"), Double)
                    If Not IsDBNull(Row.Item("ValorIVA")) Then .ValorIVA = CType(Row.Item("ValorIVA"), Double)
                    If Not IsDBNull(Row.Item("PorcIEPS")) Then .PorcIEPS = CType(Row.Item("PorcIEPS"), Double)
                    If Not IsDBNull(Row.Item("ValorIEPS")) Then .ValorIEPS = CType(Row.Item("ValorIEPS"), Double)
                    If Not IsDBNull(Row.Item("SubTotal")) Then .SubTotal = CType(Row.Item("SubTotal"), Double)
                    If Not IsDBNull(Row.Item("Notas")) Then .Notas = CType(Row.Item("Notas"), String)
                    If Not IsDBNull(Row.Item("REFDET1")) Then .REFDET1 = CType(Row.Item("REFDET1"), Double)
                    If Not IsDBNull(Row.Item("CantSurtir")) Then .CantSurtir = CType(Row.Item("CantSurtir"), Double)
                    If Not IsDBNull(Row.Item("Existencia")) Then .Existencia = CType(Row.Item("Existencia"), Double)
                    If Not IsDBNull(Row.Item("CantCompra")) Then .CantCompra = CType(Row.Item("CantCompra"), Double)
                    If Not IsDBNull(Row.Item("Minimo")) Then .Minimo = CType(Row.Item("Minimo"), Double)
                    If Not IsDBNull(Row.Item("Maximo")) Then .Maximo = CType(Row.Item("Maximo"), Double)
                    If Not IsDBNull(Row.Item("CantSalidas")) Then .CantSalidas = CType(Row.Item("CantSalidas"), Double)
                    If Not IsDBNull(Row.Item("CantReqCompra")) Then .CantReqCompra = CType(Row.Item("CantReqCompra"), Double)
                    If Not IsDBNull(Row.Item("DocSalida")) Then .DocSalida = CType(Row.Item("DocSalida"), Double)
                    If Not IsDBNull(Row.Item("DocReqCompra")) Then .DocReqCompra = CType(Row.Item("DocReqCompra"), Double)
                    If Not IsDBNull(Row.Item("DocReqAlmacen")) Then .DocReqAlmacen = CType(Row.Item("DocReqAlmacen"), Double)
                    If Not IsDBNull(Row.Item("CantReqAlmacen")) Then .CantReqAlmacen = CType(Row.Item("CantReqAlmacen"), Double)
                    If Not IsDBNull(Row.Item("CantAutCompra")) Then .CantAutCompra = CType(Row.Item("CantAutCompra"), Double)
                    If Not IsDBNull(Row.Item("FolioProveedor")) Then .FolioProveedor = CType(Row.Item("FolioProveedor"), Double)
                    If Not IsDBNull(Row.Item("Autorizado")) Then .Autorizado = CType(Row.Item("Autorizado"), Boolean)
                End With
                ' Returned only when every column was present and converted.
                Return Info
            Catch ex As Exception

            End Try
            ' Reached only after the Catch above. It is the signal of a failed mapping, and
            ' GetDetalle adds it to its list without a check.
            Return Nothing
        End Function

#End Region

    End Class

End Namespace

' Reads, writes and soft-deletes purchase line records made of one header row and any number of
' detail rows. The constructor resolves the header and detail table names for the book
' `COM_Partidas` and takes the connection string from global config. Every later query depends on
' those three values, so an instance built without config keeps empty names and no connection
' string. The reads build `CLS_Partida_Info` objects, with their `Detalles` list loaded through
' `GetDetalle`, and they skip rows whose `NUM_DOC` is not positive, which is how `Delete` hides a
' row. `Insert` and `Update` flatten an entity into column/value/type lists and pass them to the
' shared book functions.
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Namespace ComprasCore.DataLayer
Public Class CLS_Partidas_DAL

	''' <summary>
	''' The same book name drives both table-name lookup in the constructor and the book-level
	''' insert and update calls, so header and detail writes always target the tables resolved from
	''' this one key.
	''' </summary>
	Public Const BookName As String = "COM_Partidas"
    ''' <summary>
    ''' Both table names start empty and change only when the constructor finds a non-empty system
    ''' connection string; otherwise every query built from them is sent with an empty table name
    ''' and fails inside the callers' `Try` blocks.
    ''' </summary>
    Public HeaderTableName As String = String.Empty
    Public DetailTableName As String = String.Empty

    ''' <summary>
    ''' Assigned only in the constructor, and only under the same condition as the table names; an
    ''' instance created without config leaves it as `Nothing`.
    ''' </summary>
    Public Property ConnectionString As String
    ''' <summary>
    ''' Both nested checks must pass before anything is set, so the order is config object first,
    ''' then its connection string, then the two table-name lookups that depend on the book name.
    ''' </summary>
    Public Sub New()
        If [GLOBAL].CONFIG IsNot Nothing Then
            If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
                Dim DALBook As New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Me.HeaderTableName = DALBook.GetHeaderTableName(BookName)
                Me.DetailTableName = DALBook.GetDetailTableName(BookName)
            End If
        End If
    End Sub


	''' <summary>
	''' Returns every active header row as a raw table; when no row matches it returns `Nothing`
	''' rather than an empty table, so callers must test for `Nothing` before reading rows.
	''' </summary>
	Public Function GetEntityObject() As DataTable
		Try
			' `NUM_DOC > 0` is the filter that makes soft-deleted rows disappear: after
			' `Delete(7)` the row holds -7 and is no longer returned here.
			Dim CmdText As String = $"SELECT * FROM {Me.HeaderTableName} WHERE NUM_DOC > 0"
			Dim DT As DataTable = SqlHelper.ExecuteDatatable(CmdText, Me.ConnectionString)
			If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
				Return DT
			Else
				Return Nothing
			End If
		Catch ex As Exception
			' Every catch in this class logs to the console and rethrows a new exception whose
			' text is the method prefix plus the original message; only that message text travels
			' on, not the original exception object.
			Dim Msg As String = $"CLS_COM_Partidas_DAL.GetEntityObject: {ex.Message}"
			Console.WriteLine(Msg)
			Throw New Exception(Msg)
		End Try
	End Function

	''' <summary>
	''' Builds one header entity from a row, copying each column only when it is not DBNull, so a
	''' null column leaves that property as `CLS_Partida_Info` constructed it. Every named column
	''' must exist in the row, or the indexer throws and the catch wraps it.
	''' </summary>
	Public Function GetEntityObject(Row As DataRow) As CLS_Partida_Info
		Try
            ' A `Nothing` row is turned into an explicit exception here, which the catch below
            ' then rewraps with the method prefix.
            If Row Is Nothing Then Throw New Exception("No recibí los datos para llenar el objeto entidad.")

            Dim TmpEntity As New CLS_Partida_Info
            If Row IsNot Nothing Then
                With TmpEntity
                    ' Only `Num_Doc` is converted explicitly with `CInt`; the other columns are
                    ' assigned as `Object` and rely on Visual Basic's implicit conversion to each
                    ' property's type.
                    If Not IsDBNull(Row("Num_Doc")) Then .Id = CInt(Row("Num_Doc"))
                    If Not IsDBNull(Row("NumeroPartida")) Then .NumeroPartida = Row("NumeroPartida")
                    If Not IsDBNull(Row("NumeroAceptacion")) Then .NumeroAceptacion = Row("NumeroAceptacion")
                    If Not IsDBNull(Row("FechaAceptacion")) Then .FechaAceptacion = Row("FechaAceptacion")
                    If Not IsDBNull(Row("RFCProveedor")) Then .RFCProveedor = Row("RFCProveedor")
                    ' The column `DescripcionPartida` maps to the property `Descripcion`; `Insert`
                    ' and `Update` use the same pairing, so a saved entity reads back into the
                    ' same property.
                    If Not IsDBNull(Row("DescripcionPartida")) Then .Descripcion = Row("DescripcionPartida")
                    If Not IsDBNull(Row("Estatus")) Then .Estatus = Row("Estatus")
                    If Not IsDBNull(Row("Motivo")) Then .Motivo = Row("Motivo")
                    If Not IsDBNull(Row("CentroCosto")) Then .CentroCosto = Row("CentroCosto")
                    If Not IsDBNull(Row("UUIDFactura")) Then .UUIDFactura = Row("UUIDFactura")
                    If Not IsDBNull(Row("UUIDPago")) Then .UUIDPago = Row("UUIDPago")
                    If Not IsDBNull(Row("FechaPago")) Then .FechaPago = Row("FechaPago")
                    If Not IsDBNull(Row("Tipocambio")) Then .Tipocambio = Row("Tipocambio")
                    If Not IsDBNull(Row("Moneda")) Then .Moneda = Row("Moneda")
                    If Not IsDBNull(Row("Origen")) Then .Origen = Row("Origen")
                    If Not IsDBNull(Row("TipoIVA")) Then .TipoIVA = Row("TipoIVA")
                    If Not IsDBNull(Row("PorcTotalIVA")) Then .PorcTotalIVA = Row("PorcTotalIVA")
                    If Not IsDBNull(Row("TipoDescuento")) Then .TipoDescuento = Row("TipoDescuento")
                    If Not IsDBNull(Row("Descuento")) Then .Descuento = Row("Descuento")
                    If Not IsDBNull(Row("TotalSubTotal")) Then .TotalSubTotal = Row("TotalSubTotal")
                    If Not IsDBNull(Row("TotalDescuentos")) Then .TotalDescuentos = Row("TotalDescuentos")
                    If Not IsDBNull(Row("TotalIVA")) Then .TotalIVA = Row("TotalIVA")
                    If Not IsDBNull(Row("IEPS")) Then .IEPS = Row("IEPS")
                    If Not IsDBNull(Row("TotalGeneral")) Then .TotalGeneral = Row("TotalGeneral")
                    If Not IsDBNull(Row("RetIVA")) Then .RetIVA = Row("RetIVA")
                    If Not IsDBNull(Row("RetISR")) Then .RetISR = Row("RetISR")
                    If Not IsDBNull(Row("RetFlete")) Then .RetFlete = Row("RetFlete")
                    If Not IsDBNull(Row("RetIVAxArren")) Then .RetIVAxArren = Row("RetIVAxArren")
                    If Not IsDBNull(Row("RetISRxArren")) Then .RetISRxArren = Row("RetISRxArren")
                    If Not IsDBNull(Row("GranTotal")) Then .GranTotal = Row("GranTotal")
                    If Not IsDBNull(Row("NumeroOrdenCompra")) Then .NumeroOrdenCompra = Row("NumeroOrdenCompra")
                    If Not IsDBNull(Row("CtaContable")) Then .CtaContable = Row("CtaContable")
                    If Not IsDBNull(Row("ConGasto")) Then .ConGasto = Row("ConGasto")
                    If Not IsDBNull(Row("Rechazado")) Then .Rechazado = Row("Rechazado")
                    If Not IsDBNull(Row("MotivoRechazo")) Then .MotivoRechazo = Row("MotivoRechazo")
                    ' Details are fetched only for a positive Id. GetDetalle returns Nothing when
                    ' there are no detail rows, so an empty list is stored instead, because Insert
                    ' and Update iterate it without a check.
                    If .Id > 0 Then .Detalles = If(GetDetalle(.Id), New List(Of CLS_PartidaDET_Info))
                End With
            End If
            Return TmpEntity
        Catch ex As Exception
            Dim Msg As String = $"CLS_COM_Partidas_DAL.GetEntityObject: {ex.Message}"
			Console.WriteLine(Msg)
			Throw New Exception(Msg)
        End Try
	End Function

	''' <summary>
	''' Looks up one header by document number and returns a fresh, unfilled `CLS_Partida_Info`
	''' instead of `Nothing` when no row matches, so callers detect "not found" by the entity's
	''' fields staying as constructed.
	''' </summary>
	Public Function GetEntityObject(Id As Integer) As CLS_Partida_Info
		Try
			' Because of the second condition, a zero or negative `Id`, such as the -7 left by
			' deleting document 7, never matches, and the method returns the unfilled entity.
			Dim CmdText As String = $"SELECT * FROM {Me.HeaderTableName} WHERE NUM_DOC = {Id} AND NUM_DOC > 0"
			Dim DT As DataTable = SqlHelper.ExecuteDatatable(CmdText, Me.ConnectionString)
			Dim TmpEntity As New CLS_Partida_Info
			If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
				' Only the first row is used, and the row overload also loads the detail list, so
				' this path returns a complete entity in one call.
				TmpEntity = GetEntityObject(DT.Rows(0))
            End If
            Return TmpEntity
        Catch ex As Exception
            Dim Msg As String = $"CLS_COM_Partidas_DAL.GetEntityObject: {ex.Message}"
			Console.WriteLine(Msg)
			Throw New Exception(Msg)
        End Try
	End Function

	''' <summary>
	''' Returns the integer given back by `Functions.InsertinBook`. `NUM_DOC` is not among the
	''' header fields, so the book layer decides the new row's key.
	''' </summary>
	Public Function Insert(COM_PartidasInfo As CLS_Partida_Info) As Integer
		Try
			If Not COM_PartidasInfo Is Nothing Then
                Dim FieldsValues As New List(Of CLS_FieldValues)
                With COM_PartidasInfo
                    ' Each entry pairs a column name, a value and a `FieldType` tag that the book
                    ' layer uses to format the value; the column names must match those read in
                    ' `GetEntityObject(Row)` so that a saved entity reads back unchanged.
                    FieldsValues.Add(New CLS_FieldValues("NumeroPartida", .NumeroPartida ,FieldType.String))
                    FieldsValues.Add(New CLS_FieldValues("NumeroAceptacion", .NumeroAceptacion ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("FechaAceptacion", .FechaAceptacion ,FieldType.Datetime))
                    FieldsValues.Add(New CLS_FieldValues("RFCProveedor", .RFCProveedor ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("DescripcionPartida", .Descripcion ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("Estatus", .Estatus ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("Motivo", .Motivo ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("CentroCosto", .CentroCosto ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("UUIDFactura", .UUIDFactura ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("UUIDPago", .UUIDPago ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("FechaPago", .FechaPago ,FieldType.Datetime))
                    FieldsValues.Add(New CLS_FieldValues("Tipocambio", .Tipocambio ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("Moneda", .Moneda ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("Origen", .Origen ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("TipoIVA", .TipoIVA ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("PorcTotalIVA", .PorcTotalIVA ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("TipoDescuento", .TipoDescuento ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("Descuento", .Descuento ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("TotalSubTotal", .TotalSubTotal ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("TotalDescuentos", .TotalDescuentos ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("TotalIVA", .TotalIVA ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("IEPS", .IEPS ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("TotalGeneral", .TotalGeneral ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("RetIVA", .RetIVA ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("RetISR", .RetISR ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("RetFlete", .RetFlete ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("RetIVAxArren", .RetIVAxArren ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("RetISRxArren", .RetISRxArren ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("GranTotal", .GranTotal ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("NumeroOrdenCompra", .NumeroOrdenCompra ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("CtaContable", .CtaContable ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("ConGasto", .ConGasto ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("Rechazado", .Rechazado ,FieldType.Logic))
                    FieldsValues.Add(New CLS_FieldValues("MotivoRechazo", .MotivoRechazo ,FieldType.Null))
                End With
                Dim DetailFieldsValues As New List(Of List(Of CLS_FieldValues))
                ' If `Detalles` is `Nothing`, this `For Each` throws and the catch wraps the
                ' error, so a new entity needs a list assigned, even an empty one, before it is
                ' inserted.
                For Each Detail As CLS_PartidaDET_Info In COM_PartidasInfo.Detalles
                    Dim TmpDetailFieldsValues As New List(Of CLS_FieldValues)
                    With Detail
                        ' Detail field lists carry no `Num_Doc`; linking each detail to its header
                        ' is left to the book function that receives both lists together.
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("Cantidad", .Cantidad, FieldType.Numeric))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("Codigo", .Codigo, FieldType.String))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.Null))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("Unidad", .Unidad, FieldType.Null))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("PrecioUnitario", .PrecioUnitario, FieldType.Numeric))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("PorcIVA", .PorcIVA, FieldType.Numeric))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("ValorIVA", .ValorIVA, FieldType.Numeric))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("PorcIEPS", .PorcIEPS, FieldType.Numeric))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("ValorIEPS", .ValorIEPS, FieldType.Numeric))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("SubTotal", .SubTotal, FieldType.Numeric))
                    End With
                    ' One inner list per detail, added in the same order as `Detalles`, so
                    ' position in `DetailFieldsValues` matches position in the entity's list.
                    DetailFieldsValues.Add(TmpDetailFieldsValues)
                Next
                Return Functions.InsertinBook(BookName, FieldsValues, DetailFieldsValues, Me.ConnectionString)
            Else
                ' A `Nothing` argument raises this exception inside the `Try`, so the caller
                ' receives it with the `Insert` prefix added by the catch.
                Throw New Exception("No recibí el parámetro correcto.")
			End If
		Catch ex As Exception
			Dim Msg As String = $"CLS_COM_Partidas_DAL.Insert: {ex.Message}"
			Console.WriteLine(Msg)
			Throw New Exception(Msg)
		End Try
	End Function

	''' <summary>
	''' Builds exactly the same header and detail lists as `Insert`, so any column added to one must
	''' be added to the other to keep reads, inserts and updates in step.
	''' </summary>
	Public Function Update(COM_PartidasInfo As CLS_Partida_Info) As Integer
		Try
			If Not COM_PartidasInfo Is Nothing Then
                Dim FieldsValues As New List(Of CLS_FieldValues)
                With COM_PartidasInfo
                    FieldsValues.Add(New CLS_FieldValues("NumeroPartida", .NumeroPartida ,FieldType.String))
                    FieldsValues.Add(New CLS_FieldValues("NumeroAceptacion", .NumeroAceptacion ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("FechaAceptacion", .FechaAceptacion ,FieldType.Datetime))
                    FieldsValues.Add(New CLS_FieldValues("RFCProveedor", .RFCProveedor ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("DescripcionPartida", .Descripcion ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("Estatus", .Estatus ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("Motivo", .Motivo ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("CentroCosto", .CentroCosto ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("UUIDFactura", .UUIDFactura ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("UUIDPago", .UUIDPago ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("FechaPago", .FechaPago ,FieldType.Datetime))
                    FieldsValues.Add(New CLS_FieldValues("Tipocambio", .Tipocambio ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("Moneda", .Moneda ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("Origen", .Origen ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("TipoIVA", .TipoIVA ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("PorcTotalIVA", .PorcTotalIVA ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("TipoDescuento", .TipoDescuento ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("Descuento", .Descuento ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("TotalSubTotal", .TotalSubTotal ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("TotalDescuentos", .TotalDescuentos ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("TotalIVA", .TotalIVA ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("IEPS", .IEPS ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("TotalGeneral", .TotalGeneral ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("RetIVA", .RetIVA ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("RetISR", .RetISR ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("RetFlete", .RetFlete ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("RetIVAxArren", .RetIVAxArren ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("RetISRxArren", .RetISRxArren ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("GranTotal", .GranTotal ,FieldType.Numeric))
                    FieldsValues.Add(New CLS_FieldValues("NumeroOrdenCompra", .NumeroOrdenCompra ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("CtaContable", .CtaContable ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("ConGasto", .ConGasto ,FieldType.Null))
                    FieldsValues.Add(New CLS_FieldValues("Rechazado", .Rechazado ,FieldType.Logic))
                    FieldsValues.Add(New CLS_FieldValues("MotivoRechazo", .MotivoRechazo ,FieldType.Null))
                End With
                Dim DetailFieldsValues As New List(Of List(Of CLS_FieldValues))
                For Each Detail As CLS_PartidaDET_Info In COM_PartidasInfo.Detalles
                    Dim TmpDetailFieldsValues As New List(Of CLS_FieldValues)
                    With Detail
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("Cantidad", .Cantidad, FieldType.Numeric))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("Codigo", .Codigo, FieldType.String))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.Null))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("Unidad", .Unidad, FieldType.Null))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("PrecioUnitario", .PrecioUnitario, FieldType.Numeric))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("PorcIVA", .PorcIVA, FieldType.Numeric))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("ValorIVA", .ValorIVA, FieldType.Numeric))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("PorcIEPS", .PorcIEPS, FieldType.Numeric))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("ValorIEPS", .ValorIEPS, FieldType.Numeric))
                        TmpDetailFieldsValues.Add(New CLS_FieldValues("SubTotal", .SubTotal, FieldType.Numeric))
                    End With
                    DetailFieldsValues.Add(TmpDetailFieldsValues)
                Next
                ' The entity's `Id` is the only key passed, and the full current detail list goes
                ' with it; how existing detail rows are replaced or matched is decided inside
                ' `Functions.UpdateinBook`.
                Return Functions.UpdateinBook(BookName, FieldsValues, DetailFieldsValues, COM_PartidasInfo.Id, Me.ConnectionString)
            Else
                ' As in `Insert`, a `Nothing` argument reaches the catch and comes back with the
                ' `Update` prefix.
                Throw New Exception("No recibí el parámetro correcto.")
            End If
		Catch ex As Exception
			Dim Msg As String = $"CLS_COM_Partidas_DAL.Update: {ex.Message}"
			Console.WriteLine(Msg)
			Throw New Exception(Msg)
		End Try
	End Function

	Public Function Delete(Id As Integer) As Integer
        ' Only the header row changes here; detail rows keep their positive `NUM_DOC`, and
        ' `GetDetalle` filters on that value alone. Unlike the other methods there is no `Try`, so
        ' database errors reach the caller unwrapped.
        Dim CmdText As String = $"UPDATE {Me.HeaderTableName} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {Id}; SELECT @@RowCount "
        Return CInt(SqlHelper.ExecuteScalar(CmdText, Me.ConnectionString))
	End Function


    ''' <summary>
    ''' Returns the detail entities for one document number, or `Nothing` when there are none;
    ''' `GetEntityObject(Row)` turns that `Nothing` into an empty list.
    ''' </summary>
    Public Function GetDetalle(Id As Integer) As List(Of CLS_PartidaDET_Info)
		Try
            Dim CmdText As String = String.Empty
            ' CmdText stays empty when the constructor resolved no detail table name. The catch
            ' below rethrows any failure from running it.
            If String.IsNullOrEmpty(Me.DetailTableName) = False Then CmdText = $"SELECT * FROM {Me.DetailTableName} WHERE NUM_DOC={Id}"
            Dim DT As DataTable = SqlHelper.ExecuteDatatable(CmdText, Me.ConnectionString)
			' Both `Nothing` and a zero-row table fall through to the final `Return Nothing`.
			If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
				Dim ListEntity As New List(Of CLS_PartidaDET_Info)

                ' Rows are mapped in the order the query returns them; the `SELECT` has no `ORDER
                ' BY`, so that order is whatever the database yields.
                For Each Row As DataRow In DT.Rows
                    ListEntity.Add(GetDetailEntityObject(Row))
                Next

                Return ListEntity
            End If
        Catch ex As Exception
            Dim Msg As String = $"CLS_COM_Partidas_DAL.GetDetalle: {ex.Message}"
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
        ' Reached only when the query succeeded but produced no rows, since every failure leaves
        ' through the rethrow in the catch.
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one detail row with the same DBNull-skipping rule as the header mapper. Any exception
    ''' inside, such as a missing column or a failed conversion, is swallowed and yields `Nothing`,
    ''' which `GetDetalle` then adds to its list as it is.
    ''' </summary>
    Public Function GetDetailEntityObject(Row As DataRow) As CLS_PartidaDET_Info
        Try
            Dim TmpEntity As New CLS_PartidaDET_Info
            With TmpEntity
                ' `Num_Doc` on a detail row is the header's document number, since `GetDetalle`
                ' filters on it, so every detail loaded by `GetDetalle(7)` gets `Id` 7 rather than
                ' an identifier of its own.
                If Not IsDBNull(Row("Num_Doc")) Then .Id = CInt(Row("Num_Doc"))
                If Not IsDBNull(Row("Cantidad")) Then .Cantidad = Row("Cantidad")
                If Not IsDBNull(Row("Codigo")) Then .Codigo = Row("Codigo")
                If Not IsDBNull(Row("Descripcion")) Then .Descripcion = Row("Descripcion")
                If Not IsDBNull(Row("Unidad")) Then .Unidad = Row("Unidad")
                If Not IsDBNull(Row("PrecioUnitario")) Then .PrecioUnitario = Row("PrecioUnitario")
                If Not IsDBNull(Row("PorcIVA")) Then .PorcIVA = Row("PorcIVA")
                If Not IsDBNull(Row("ValorIVA")) Then .ValorIVA = Row("ValorIVA")
                If Not IsDBNull(Row("PorcIEPS")) Then .PorcIEPS = Row("PorcIEPS")
                If Not IsDBNull(Row("ValorIEPS")) Then .ValorIEPS = Row("ValorIEPS")
                If Not IsDBNull(Row("SubTotal")) Then .SubTotal = Row("SubTotal")
            End With
            Return TmpEntity
        Catch
        End Try
        Return Nothing
    End Function

End Class
End Namespace

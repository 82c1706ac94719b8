Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace InventCore.DataLayer

    ''' <summary>
    ''' Data access for the products of the framework's eProduct default book, read and written on a
    ''' given database. The stock columns (Exis_TeorU, Exis_TeorC, Ult_Prec, Ult_Prsa) are read but
    ''' never written here: each database computes its own stock from its documents.
    ''' </summary>
    Public Class CLS_eProductDAL

#Region "Constants"
        ''' <summary>
        ''' This is the only constant. The header table is looked up from it on each connection by
        ''' Functions.GetHeaderTableName.
        ''' </summary>
        Public Const BookName As String = "eProduct"
#End Region

#Region "Select"

        Public Function GetEntityObject(ByVal Num_Doc As Long) As CLS_ProductInfo
            Return GetEntityObject("num_doc = @num_doc", New Dictionary(Of String, Object) From {{"@num_doc", Num_Doc}})
        End Function

        ''' <summary>
        ''' Filtro goes into the SQL text unchanged, with no parameters. It must therefore be a
        ''' complete condition with literal values, for example "Clave = 'A1'".
        ''' </summary>
        Public Function GetEntityObject(ByVal Filtro As String) As CLS_ProductInfo
            Return GetEntityObject(Filtro, Nothing)
        End Function

        ''' <summary>
        ''' The first product matching Filtro (its @names taken from Parametros), or Nothing when none
        ''' does.
        ''' </summary>
        Private Function GetEntityObject(ByVal Filtro As String, ByVal Parametros As Dictionary(Of String, Object)) As CLS_ProductInfo
            Try
                Dim TableName As String = Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
                ' Filtro is appended after "num_doc > 0 and" without parentheses. A filter such as
                ' "a = 1 or b = 2" would make num_doc > 0 apply only to its first half unless the
                ' caller wraps it.
                Dim DT As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and {1}", TableName, Filtro), CONFIG.SystemConnectionString, Parametros)
                If DT Is Nothing OrElse DT.Rows.Count = 0 Then
                    ' Unlike the Estatus and UnidadEmpaque DALs, this method returns Nothing on no
                    ' match, so callers must test for Nothing.
                    Return Nothing
                End If

                ' Only the first row is used; with no ORDER BY, which row comes first when several
                ' match is up to the database.
                Dim row As DataRow = DT.Rows(0)
                Dim EntityObject As New CLS_ProductInfo
                With EntityObject
                    .Id = CLng(row("num_doc"))
                    .Code = CStr(IIf(IsDBNull(row("Clave")), "", row("Clave")))
                    .Description = CStr(IIf(IsDBNull(row("Descripcion")), "", row("Descripcion")))
                    .LongDescription = CStr(IIf(IsDBNull(row("DescripcionLarga")), "", row("DescripcionLarga")))
                    ' Numeric columns are assigned straight from IIf's Object result without CInt
                    ' or CDec, so any conversion to the property's type happens implicitly at run
                    ' time. A NULL value becomes 0.
                    .CategoryId = IIf(IsDBNull(row("IdCategoria")), 0, row("IdCategoria"))
                    .UnitPrice = IIf(IsDBNull(row("ValorUnitario")), 0, row("ValorUnitario"))
                    .Tax = IIf(IsDBNull(row("Impuesto")), 0, row("Impuesto"))
                    .IEPS = IIf(IsDBNull(row("IEPS")), 0, row("IEPS"))
                    .CurrencyId = IIf(IsDBNull(row("IdMoneda")), 0, row("IdMoneda"))
                    .ProductCode = CStr(IIf(IsDBNull(row("CodigoProducto")), "", row("CodigoProducto")))
                    .Unit = CStr(IIf(IsDBNull(row("Medida")), "", row("Medida")))
                    .AccountKey = CStr(IIf(IsDBNull(row("CveCtaContable")), "", row("CveCtaContable")))
                    .MinQuantity = IIf(IsDBNull(row("CantidadMinima")), 0, row("CantidadMinima"))
                    .MaxQuantity = IIf(IsDBNull(row("CantidadMaxima")), 0, row("CantidadMaxima"))
                    .Group1 = CStr(IIf(IsDBNull(row("Agrupacion1")), "", row("Agrupacion1")))
                    .Group2 = CStr(IIf(IsDBNull(row("Agrupacion2")), "", row("Agrupacion2")))
                    ' These four are set to 0 when NULL, so a product with no stock history reads
                    ' the same as one with zero stock.
                    .QuantityStock = IIf(IsDBNull(row("Exis_TeorU")), 0, row("Exis_TeorU"))
                    .MonetaryStock = IIf(IsDBNull(row("Exis_TeorC")), 0, row("Exis_TeorC"))
                    .LastEntryPrice = IIf(IsDBNull(row("Ult_Prec")), 0, row("Ult_Prec"))
                    .LastExitPrice = IIf(IsDBNull(row("Ult_Prsa")), 0, row("Ult_Prsa"))
                End With
                Return EntityObject
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_eProductDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

#End Region

#Region "Insert / Update"

        Public Function Insert(ByVal EntityObject As CLS_ProductInfo, ByVal ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    ' Insert and Update share GetCampos. num_doc is not among its fields, so the
                    ' number comes from InsertinBook on insert, and only the Id argument picks the
                    ' record on update.
                    Return Functions.InsertinBook(BookName, GetCampos(EntityObject), Nothing, ConnString)
                Else
                    ' Caught below and rethrown as "CLS_eProductDAL.Insert: No recibí el parámetro
                    ' de Producto.".
                    Throw New Exception("No recibí el parámetro de Producto.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_eProductDAL.Insert: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Function Update(ByVal EntityObject As CLS_ProductInfo, ByVal ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    ' EntityObject.Id selects the record to change in the database of ConnString,
                    ' so it must be that database's number, which Replicate ensures before
                    ' calling.
                    Return Functions.UpdateinBook(BookName, GetCampos(EntityObject), Nothing, EntityObject.Id, ConnString)
                Else
                    Throw New Exception("No recibí el parámetro de Producto.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_eProductDAL.Update: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Builds the fifteen writable columns, from Clave through Agrupacion2, with text or
        ''' numeric type. A column mapped in GetEntityObject but missing here is read but never
        ''' inserted, updated or replicated.
        ''' </summary>
        Private Function GetCampos(ByVal EntityObject As CLS_ProductInfo) As List(Of CLS_FieldValues)
            Dim Campos As New List(Of CLS_FieldValues)
            With EntityObject
                Campos.Add(New CLS_FieldValues("Clave", .Code, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("Descripcion", .Description, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("DescripcionLarga", .LongDescription, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("IdCategoria", .CategoryId, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("ValorUnitario", .UnitPrice, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("Impuesto", .Tax, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("IEPS", .IEPS, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("IdMoneda", .CurrencyId, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("CodigoProducto", .ProductCode, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("Medida", .Unit, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("CveCtaContable", .AccountKey, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("CantidadMinima", .MinQuantity, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("CantidadMaxima", .MaxQuantity, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("Agrupacion1", .Group1, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("Agrupacion2", .Group2, ModEnums.FieldType.Texto))
            End With
            Return Campos
        End Function

#End Region

#Region "Replicate"

        ''' <summary>
        ''' Updates the product with the same Clave in the database of ConnString (taking that
        ''' database's num_doc), or inserts it there when that database has none.
        ''' </summary>
        Public Function Replicate(ByVal EntityObject As CLS_ProductInfo, ByVal ConnString As String) As Integer
            Try
                ' The table is looked up on the target connection, since the target may map the
                ' book differently.
                Dim TableName As String = Functions.GetHeaderTableName(BookName, ConnString)
                ' Products are matched by the Code property, which maps to the Clave column. The
                ' source Id is ignored for the lookup, and a Nothing entity fails on .Code inside
                ' the Try.
                Dim DT As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and Clave = @Clave", TableName), ConnString,
                                                                 New Dictionary(Of String, Object) From {{"@Clave", EntityObject.Code}})
                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                    ' The entity's Id becomes the target's num_doc, so after Replicate it no
                    ' longer holds the source number. For example, source 12 and target 30 for the
                    ' same Clave leave Id at 30.
                    EntityObject.Id = CLng(DT.Rows(0)("num_doc"))
                    Return Update(EntityObject, ConnString)
                Else
                    ' With no matching Clave, a new product is created in the target, and the Id
                    ' field is left unchanged.
                    Return Insert(EntityObject, ConnString)
                End If
            Catch ex As Exception
                ' Errors from Update or Insert keep their own prefix inside this one.
                Dim msg As String = String.Format("CLS_eProductDAL.Replicate: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

#End Region

    End Class

End Namespace

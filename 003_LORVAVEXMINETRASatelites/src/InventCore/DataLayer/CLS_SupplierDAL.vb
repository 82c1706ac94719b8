' Maps supplier records between CLS_SupplierInfo objects and the rows of the book named by
' BookName. Writes build an ordered list of column-name/value pairs and pass it to
' Functions.InsertinBook or Functions.UpdateinBook. Reads resolve the book's header table name,
' run a select, and turn each returned row into an object through the private
' GetEntityObject(DataRow). Replicate joins both paths: it looks for an existing row by RFC on a
' given connection string, then calls Update or Insert. Overloads without a connection-string
' argument use the ConnectionString property, and write-path errors are printed to the console and
' rethrown with a prefixed message.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess

Namespace InventCore.DataLayer

    ''' <summary>
    ''' Data access for suppliers. Every write or lookup in the class targets BookName, and the
    ''' one-argument overloads read the ConnectionString property, so it must be set before they are
    ''' called.
    ''' </summary>
    Public Class CLS_SupplierDAL
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Key passed to every insert, update and header-table lookup below; changing it redirects
        ''' all of them to another book.
        ''' </summary>
        Public Const BookName As String = "eSupplier"
        Public Const BindingName As String = "Binding-eSupplier"
        Public Const IntegradorName As String = "Integrador-eSupplier"
        Public Const ScheduleName As String = "eAgendaCRM"

#Region "Methods"

        ''' <summary>
        ''' Inserts one supplier through ConnectionString by sending 20 column/value pairs. Id,
        ''' CoreBusinessId, ExecutiveId, IdEstado, IsActive, MarketSegmentId, ParentId and RFCType
        ''' are read back by GetEntityObject but are not part of this list. No null check is made
        ''' here, so a Nothing argument fails on the first property access and surfaces through the
        ''' catch below.
        ''' </summary>
        Public Overloads Function Insert(ByVal SupplierInfo As CLS_SupplierInfo) As Integer
            Dim i As Integer

            Try

                ' Column names in these pairs must match the book's columns exactly; the same 20
                ' names, in the same order, are repeated in both Insert and both Update overloads.
                Dim lst As New List(Of CLS_FieldValues)

                lst.Add(New CLS_FieldValues("Calle", SupplierInfo.Calle))
                lst.Add(New CLS_FieldValues("Clave", SupplierInfo.Clave))
                lst.Add(New CLS_FieldValues("CodigoPostal", SupplierInfo.CodigoPostal))
                lst.Add(New CLS_FieldValues("Colonia", SupplierInfo.Colonia))
                lst.Add(New CLS_FieldValues("Email", SupplierInfo.Email))
                lst.Add(New CLS_FieldValues("Estado", SupplierInfo.Estado))
                lst.Add(New CLS_FieldValues("Fax", SupplierInfo.Fax))
                lst.Add(New CLS_FieldValues("Localidad", SupplierInfo.Localidad))
                lst.Add(New CLS_FieldValues("Municipio", SupplierInfo.Municipio))
                lst.Add(New CLS_FieldValues("NoExterior", SupplierInfo.NoExterior))
                lst.Add(New CLS_FieldValues("NoInterior", SupplierInfo.NoInterior))
                lst.Add(New CLS_FieldValues("NombreComercial", SupplierInfo.NombreComercial))
                lst.Add(New CLS_FieldValues("Pais", SupplierInfo.Pais))
                lst.Add(New CLS_FieldValues("RazonSocial", SupplierInfo.RazonSocial))
                lst.Add(New CLS_FieldValues("Referencia", SupplierInfo.Referencia))
                lst.Add(New CLS_FieldValues("RFC", SupplierInfo.RFC))
                lst.Add(New CLS_FieldValues("Telefono", SupplierInfo.Telefono))
                lst.Add(New CLS_FieldValues("Telefono2", SupplierInfo.Telefono2))
                lst.Add(New CLS_FieldValues("Web", SupplierInfo.Web))
                ' DiasCredito is the only pair given an explicit field type, BigInt; the others
                ' use the two-argument constructor. GetEntityObject reads it back as trimmed text,
                ' e.g. a stored 30 returns as "30".
                lst.Add(New CLS_FieldValues("DiasCredito", SupplierInfo.DiasCredito, ModEnums.FieldType.BigInt))
                ' Whatever InsertinBook returns becomes this method's result unchanged.
                i = Functions.InsertinBook(BookName, lst, Nothing, ConnectionString)

            Catch ex As Exception
                ' Only the message of the original exception is carried into the new one, so a
                ' caller sees text such as "CLS_SupplierDAO.Insert: " followed by that message,
                ' with no inner exception attached.
                Dim sMsg As String = String.Format("CLS_SupplierDAO.Insert: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try

            ' Reached only when InsertinBook returned normally; every failure leaves through the
            ' Throw above.
            Return i
        End Function

        ''' <summary>
        ''' Same 20-field insert, but against ConnString instead of the ConnectionString property,
        ''' and it rejects a Nothing entity before building the list. Replicate calls this overload
        ''' when no row with the entity's RFC exists.
        ''' </summary>
        Public Overloads Function Insert(ByVal EntityObject As CLS_SupplierInfo, ByVal ConnString As String) As Integer
            Dim lRes As Integer = 0
            Try
                If EntityObject IsNot Nothing Then
                    Dim Lst As New List(Of CLS_FieldValues)
                    With EntityObject
                        Lst.Add(New CLS_FieldValues("Calle", .Calle))
                        Lst.Add(New CLS_FieldValues("Clave", .Clave))
                        Lst.Add(New CLS_FieldValues("CodigoPostal", .CodigoPostal))
                        Lst.Add(New CLS_FieldValues("Colonia", .Colonia))
                        Lst.Add(New CLS_FieldValues("Email", .Email))
                        Lst.Add(New CLS_FieldValues("Estado", .Estado))
                        Lst.Add(New CLS_FieldValues("Fax", .Fax))
                        Lst.Add(New CLS_FieldValues("Localidad", .Localidad))
                        Lst.Add(New CLS_FieldValues("Municipio", .Municipio))
                        Lst.Add(New CLS_FieldValues("NoExterior", .NoExterior))
                        Lst.Add(New CLS_FieldValues("NoInterior", .NoInterior))
                        Lst.Add(New CLS_FieldValues("NombreComercial", .NombreComercial))
                        Lst.Add(New CLS_FieldValues("Pais", .Pais))
                        Lst.Add(New CLS_FieldValues("RazonSocial", .RazonSocial))
                        Lst.Add(New CLS_FieldValues("Referencia", .Referencia))
                        Lst.Add(New CLS_FieldValues("RFC", .RFC))
                        Lst.Add(New CLS_FieldValues("Telefono", .Telefono))
                        Lst.Add(New CLS_FieldValues("Telefono2", .Telefono2))
                        Lst.Add(New CLS_FieldValues("Web", .Web))
                        Lst.Add(New CLS_FieldValues("DiasCredito", .DiasCredito, ModEnums.FieldType.BigInt))

                    End With
                    ' The result stays 0 unless InsertinBook returns.
                    lRes = Functions.InsertinBook(BookName, Lst, Nothing, ConnString)
                Else
                    ' Thrown inside the Try, so the catch below wraps it again, and the caller
                    ' receives the prefix followed by this text.
                    Throw New Exception("No recibí el parámetro de Departamento.")
                End If
            Catch ex As Exception
                Dim sMsg As String = String.Format("CLS_DepartamentoDAL.Insert: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
            Return lRes
        End Function

        ''' <summary>
        ''' Updates through ConnectionString the row whose key is SupplierInfo.Id, sending the same
        ''' 20 pairs as Insert. Id must hold the value GetEntityObject fills from num_doc; fields
        ''' outside the list are not sent.
        ''' </summary>
        Public Overloads Function Update(ByVal SupplierInfo As CLS_SupplierInfo) As Integer
            Dim i As Integer

            Try
                Dim lst As New List(Of CLS_FieldValues)

                lst.Add(New CLS_FieldValues("Calle", SupplierInfo.Calle))
                lst.Add(New CLS_FieldValues("Clave", SupplierInfo.Clave))
                lst.Add(New CLS_FieldValues("CodigoPostal", SupplierInfo.CodigoPostal))
                lst.Add(New CLS_FieldValues("Colonia", SupplierInfo.Colonia))
                lst.Add(New CLS_FieldValues("Email", SupplierInfo.Email))
                lst.Add(New CLS_FieldValues("Estado", SupplierInfo.Estado))
                lst.Add(New CLS_FieldValues("Fax", SupplierInfo.Fax))
                lst.Add(New CLS_FieldValues("Localidad", SupplierInfo.Localidad))
                lst.Add(New CLS_FieldValues("Municipio", SupplierInfo.Municipio))
                lst.Add(New CLS_FieldValues("NoExterior", SupplierInfo.NoExterior))
                lst.Add(New CLS_FieldValues("NoInterior", SupplierInfo.NoInterior))
                lst.Add(New CLS_FieldValues("NombreComercial", SupplierInfo.NombreComercial))
                lst.Add(New CLS_FieldValues("Pais", SupplierInfo.Pais))
                lst.Add(New CLS_FieldValues("RazonSocial", SupplierInfo.RazonSocial))
                lst.Add(New CLS_FieldValues("Referencia", SupplierInfo.Referencia))
                lst.Add(New CLS_FieldValues("RFC", SupplierInfo.RFC))
                lst.Add(New CLS_FieldValues("Telefono", SupplierInfo.Telefono))
                lst.Add(New CLS_FieldValues("Telefono2", SupplierInfo.Telefono2))
                lst.Add(New CLS_FieldValues("Web", SupplierInfo.Web))
                lst.Add(New CLS_FieldValues("DiasCredito", SupplierInfo.DiasCredito, ModEnums.FieldType.BigInt))

                ' The entity's Id is the row key handed to UpdateinBook, so an object built by
                ' hand with the default Id does not point at any row read by GetEntityObject.
                i = Functions.UpdateinBook(BookName, lst, Nothing, SupplierInfo.Id, ConnectionString)
            Catch ex As Exception
                ' The prefix here reads ".Insert" although this is Update, so a console line or
                ' exception message alone cannot tell the two apart.
                Dim sMsg As String = String.Format("CLS_SupplierDAO.Insert: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try

            Return i
        End Function

        ''' <summary>
        ''' Same 20-field update against ConnString, rejecting a Nothing entity first. Replicate
        ''' sets EntityObject.Id from the matching row before calling this overload.
        ''' </summary>
        Public Overloads Function Update(ByVal EntityObject As CLS_SupplierInfo, ByVal ConnString As String) As Integer
            Dim lRes As Integer = 0
            Try
                If EntityObject IsNot Nothing Then
                    With EntityObject
                        Dim Lst As New List(Of CLS_FieldValues)
                        ' Both With blocks refer to EntityObject, so every leading dot, including
                        ' .Id in the UpdateinBook call, resolves to the same object.
                        With EntityObject
                            Lst.Add(New CLS_FieldValues("Calle", .Calle))
                            Lst.Add(New CLS_FieldValues("Clave", .Clave))
                            Lst.Add(New CLS_FieldValues("CodigoPostal", .CodigoPostal))
                            Lst.Add(New CLS_FieldValues("Colonia", .Colonia))
                            Lst.Add(New CLS_FieldValues("Email", .Email))
                            Lst.Add(New CLS_FieldValues("Estado", .Estado))
                            Lst.Add(New CLS_FieldValues("Fax", .Fax))
                            Lst.Add(New CLS_FieldValues("Localidad", .Localidad))
                            Lst.Add(New CLS_FieldValues("Municipio", .Municipio))
                            Lst.Add(New CLS_FieldValues("NoExterior", .NoExterior))
                            Lst.Add(New CLS_FieldValues("NoInterior", .NoInterior))
                            Lst.Add(New CLS_FieldValues("NombreComercial", .NombreComercial))
                            Lst.Add(New CLS_FieldValues("Pais", .Pais))
                            Lst.Add(New CLS_FieldValues("RazonSocial", .RazonSocial))
                            Lst.Add(New CLS_FieldValues("Referencia", .Referencia))
                            Lst.Add(New CLS_FieldValues("RFC", .RFC))
                            Lst.Add(New CLS_FieldValues("Telefono", .Telefono))
                            Lst.Add(New CLS_FieldValues("Telefono2", .Telefono2))
                            Lst.Add(New CLS_FieldValues("Web", .Web))
                            Lst.Add(New CLS_FieldValues("DiasCredito", .DiasCredito, ModEnums.FieldType.BigInt))

                        End With
                        ' The row key is EntityObject.Id; a result of 0 is returned only if
                        ' UpdateinBook returns 0, since failures leave through the catch.
                        lRes = Functions.UpdateinBook(BookName, Lst, Nothing, .Id, ConnString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Departamento.")
                End If
            Catch ex As Exception
                Dim sMsg As String = String.Format("CLS_DepartamentoDAL.Update: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
            Return lRes
        End Function

        ''' <summary>
        ''' Builds a supplier from one row. Text columns go through ToString and Trim, so a DBNull
        ''' becomes an empty string; numeric columns fall back to 0 when DBNull. Every named column
        ''' must exist in the row, otherwise DataRow.Item throws. Example: num_doc 15, Calle "Av.
        ''' Uno   " and a DBNull CoreBusinessId give Id 15, Calle "Av. Uno" and CoreBusinessId 0.
        ''' </summary>
        Private Overloads Function GetEntityObject(ByVal Row As DataRow) As CLS_SupplierInfo

            Dim oSupplierInfo As CLS_SupplierInfo

            Try

                oSupplierInfo = New CLS_SupplierInfo
                With oSupplierInfo
                    ' IIf evaluates both branches and returns Object, so Row.Item is read even
                    ' when the value is DBNull, and the chosen value is converted implicitly when
                    ' assigned to the property.
                    .Id = IIf(Not IsDBNull(Row.Item("num_doc")), Row.Item("num_doc"), 0)
                    .Calle = Row.Item("Calle").ToString.Trim
                    .Clave = Row.Item("Clave").ToString.Trim
                    .CodigoPostal = Row.Item("CodigoPostal").ToString.Trim
                    .Colonia = Row.Item("Colonia").ToString.Trim
                    .CoreBusinessId = IIf(Not IsDBNull(Row.Item("CoreBusinessId")), Row.Item("CoreBusinessId"), 0)
                    .Email = Row.Item("Email").ToString.Trim
                    .Estado = Row.Item("Estado").ToString.Trim
                    .ExecutiveId = IIf(Not IsDBNull(Row.Item("ExecutiveId")), Row.Item("ExecutiveId"), 0)
                    .Fax = Row.Item("Fax").ToString.Trim
                    .IdEstado = IIf(Not IsDBNull(Row.Item("IdEstado")), Row.Item("IdEstado"), 0)
                    ' A DBNull IsActive becomes 0, the same value as a stored 0, so callers cannot
                    ' tell the two apart.
                    .IsActive = IIf(Not IsDBNull(Row.Item("IsActive")), Row.Item("IsActive"), 0)
                    .Localidad = Row.Item("Localidad").ToString.Trim
                    .MarketSegmentId = IIf(Not IsDBNull(Row.Item("MarketSegmentId")), Row.Item("MarketSegmentId"), 0)
                    .Municipio = Row.Item("Municipio").ToString.Trim
                    .NoExterior = Row.Item("NoExterior").ToString().Trim()
                    .NoInterior = Row.Item("NoInterior").ToString().Trim()
                    .NombreComercial = Row.Item("NombreComercial").ToString.Trim
                    .Pais = Row.Item("Pais").ToString.Trim
                    .ParentId = IIf(Not IsDBNull(Row.Item("ParentId")), Row.Item("ParentId"), 0)
                    .RazonSocial = Row.Item("RazonSocial").ToString.Trim
                    .Referencia = Row.Item("Referencia").ToString.Trim
                    .RFC = Row.Item("RFC").ToString.Trim
                    .RFCType = IIf(Not IsDBNull(Row.Item("RFCType")), Row.Item("RFCType"), 0)
                    .Telefono = Row.Item("Telefono").ToString.Trim
                    .Telefono2 = Row.Item("Telefono2").ToString.Trim
                    .Web = Row.Item("Web").ToString.Trim
                    ' DiasCredito is taken as trimmed text even though Insert and Update send it
                    ' typed as BigInt.
                    .DiasCredito = Row.Item("DiasCredito").ToString.Trim
                End With

            Catch ex As Exception
                ' Rethrows the same exception object, so callers get it unwrapped, unlike the
                ' prefixed messages raised by the write methods.
                Throw ex
            End Try

            Return oSupplierInfo
        End Function

        ''' <summary>
        ''' Looks a supplier up by num_doc through ConnectionString. For Id 42 the query is "select
        ''' * from &lt;header table&gt; where num_doc=42;". It returns Nothing when nothing matches.
        ''' </summary>
        Public Overloads Function GetEntityObject(ByVal Id As Integer) As CLS_SupplierInfo
            Dim oSupplierInfo As CLS_SupplierInfo
            Try

                ' A new CLS_MAESTRA bound to ConnectionString resolves the header table name on
                ' every call; the name is not cached between calls.
                Dim sTblName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                Dim sSQL As String = String.Format("select * from {0} where {1}={2};", sTblName, "num_doc", Id)
                Dim oDataTable As DataTable = SQL.SQLDisconectedSchema.ExecuteDatatable(sSQL, ConnectionString)

                oSupplierInfo = Nothing
                ' Nothing comes back both for a Nothing table and for zero rows; if several rows
                ' match, only the first is mapped.
                If oDataTable IsNot Nothing AndAlso oDataTable.Rows.Count > 0 Then
                    Dim oRow As DataRow = oDataTable.Rows(0)
                    oSupplierInfo = GetEntityObject(oRow)
                End If

            Catch ex As Exception
                Throw ex
            End Try

            Return oSupplierInfo
        End Function

        ''' <summary>
        ''' Looks a supplier up by Clave through ConnectionString, returning the first matching row
        ''' or Nothing.
        ''' </summary>
        Public Overloads Function GetEntityObject(ByVal Clave As String) As CLS_SupplierInfo
            Dim oSupplierInfo As CLS_SupplierInfo
            Try

                Dim sTblName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                ' Single quotes in Clave are doubled before being embedded, so O'Hara becomes
                ' 'O''Hara' inside the literal; the comparison rules are those of the database's =
                ' operator.
                Dim sSQL As String = String.Format("select * from {0} where {1}='{2}';", sTblName, "Clave", Replace(Clave, "'", "''"))
                Dim oDataTable As DataTable = SQL.SQLDisconectedSchema.ExecuteDatatable(sSQL, ConnectionString)

                oSupplierInfo = Nothing
                If oDataTable IsNot Nothing AndAlso oDataTable.Rows.Count > 0 Then
                    Dim oRow As DataRow = oDataTable.Rows(0)
                    oSupplierInfo = GetEntityObject(oRow)
                End If

            Catch ex As Exception
                Throw ex
            End Try

            Return oSupplierInfo
        End Function

        ''' <summary>
        ''' Looks a supplier up by RFC through ConnectionString, returning the first matching row or
        ''' Nothing.
        ''' </summary>
        Public Function GetEntityObjectXRFC(ByVal RFC As String) As CLS_SupplierInfo
            Dim oSupplierInfo As CLS_SupplierInfo
            Try

                Dim sTblName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                Dim sSQL As String = String.Format("select * from {0} where {1}='{2}';", sTblName, "RFC", Replace(RFC, "'", "''"))
                ' Runs through PROCNASA.DataAccess.SqlHelper rather than the
                ' SQL.SQLDisconectedSchema helper used by the Id and Clave lookups.
                Dim oDataTable As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sSQL, ConnectionString)

                oSupplierInfo = Nothing
                If oDataTable IsNot Nothing AndAlso oDataTable.Rows.Count > 0 Then
                    Dim oRow As DataRow = oDataTable.Rows(0)
                    oSupplierInfo = GetEntityObject(oRow)
                End If

            Catch ex As Exception
                Throw ex
            End Try

            Return oSupplierInfo
        End Function

        ''' <summary>
        ''' Query by example: each property of SupplierInfo that differs from a freshly constructed
        ''' CLS_SupplierInfo adds an equality condition, and all conditions are joined with "and".
        ''' It returns Nothing, not an empty list, when the argument is Nothing or when no rows
        ''' match. Every string property must be non-Nothing on both objects, because both sides are
        ''' trimmed.
        ''' </summary>
        Public Overloads Function FindBy(ByVal SupplierInfo As CLS_SupplierInfo) As List(Of CLS_SupplierInfo)
            Dim lst As List(Of CLS_SupplierInfo) = Nothing

            Try

                If SupplierInfo IsNot Nothing Then
                    Dim SupplierInfoDefault = New CLS_SupplierInfo
                    Dim oSupplierInfo As CLS_SupplierInfo
                    ' The always-present NUM_DOC>0 clause lets every later condition start with "
                    ' and " without tracking whether it is the first one.
                    Dim sSqlWhere As New StringBuilder("where (NUM_DOC>0)")

                    'Validamos los filtros
                    'Clave primaria
                    If SupplierInfo.Id <> SupplierInfoDefault.Id Then
                        sSqlWhere.Append(String.Format(" and ({0}={1})", "num_doc", SupplierInfo.Id))
                    End If


                    'Calle AS [Calle], Char(128),
                    If SupplierInfo.Calle.Trim.ToUpper <> SupplierInfoDefault.Calle.Trim.ToUpper Then
                        ' String filters are compared to the default after Trim and ToUpper, but
                        ' the untrimmed original value is what gets embedded. A value that differs
                        ' from the default only in case or surrounding spaces adds no condition.
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "Calle", Replace(SupplierInfo.Calle, "'", "''")))
                    End If

                    'Clave AS [Clave ], Char(32),
                    If SupplierInfo.Clave.Trim.ToUpper <> SupplierInfoDefault.Clave.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "Clave", Replace(SupplierInfo.Clave, "'", "''")))
                    End If

                    'CodigoPostal AS [CodigoPostal ], Int
                    If SupplierInfo.CodigoPostal.Trim.ToUpper <> SupplierInfoDefault.CodigoPostal.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "CodigoPostal", Replace(SupplierInfo.CodigoPostal, "'", "''")))
                    End If

                    'Colonia AS [Colonia ], Char(64),
                    If SupplierInfo.Colonia.Trim.ToUpper <> SupplierInfoDefault.Colonia.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "Colonia", Replace(SupplierInfo.Colonia, "'", "''")))
                    End If

                    'CoreBusinessId AS [CoreBusinessId ], Int
                    If SupplierInfo.CoreBusinessId <> SupplierInfoDefault.CoreBusinessId Then
                        ' Numeric filters are embedded unquoted; a value equal to the default
                        ' cannot be searched for, because it adds no condition.
                        sSqlWhere.Append(String.Format(" and ({0}={1})", "CoreBusinessId", SupplierInfo.CoreBusinessId))
                    End If

                    'Email AS [Email ], Char(32),
                    If SupplierInfo.Email.Trim.ToUpper <> SupplierInfoDefault.Email.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "Email", Replace(SupplierInfo.Email, "'", "''")))
                    End If

                    'Estado AS [Estado ], Char(32),
                    If SupplierInfo.Estado.Trim.ToUpper <> SupplierInfoDefault.Estado.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "Estado", Replace(SupplierInfo.Estado, "'", "''")))
                    End If

                    'ExecutiveId AS [ExecutiveId ], Int
                    If SupplierInfo.ExecutiveId <> SupplierInfoDefault.ExecutiveId Then
                        sSqlWhere.Append(String.Format(" and ({0}={1})", "ExecutiveId", SupplierInfo.ExecutiveId))
                    End If

                    'Fax AS [Fax ], Int
                    If SupplierInfo.Fax.Trim.ToUpper <> SupplierInfoDefault.Fax.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "Fax", Replace(SupplierInfo.Fax, "'", "''")))
                    End If

                    'IdEstado AS [IdEstado ], Int
                    If SupplierInfo.IdEstado <> SupplierInfoDefault.IdEstado Then
                        sSqlWhere.Append(String.Format(" and ({0}={1})", "IdEstado", SupplierInfo.IdEstado))
                    End If

                    'IsActive AS [IsActive ], Int
                    If SupplierInfo.IsActive <> SupplierInfoDefault.IsActive Then
                        ' As with the other numeric filters, searching for IsActive equal to the
                        ' default value adds nothing, so rows with any IsActive value come back.
                        sSqlWhere.Append(String.Format(" and ({0}={1})", "IsActive", SupplierInfo.IsActive))
                    End If

                    'Localidad AS [Localidad ], Char(64),
                    If SupplierInfo.Localidad.Trim.ToUpper <> SupplierInfoDefault.Localidad.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "Localidad", Replace(SupplierInfo.Localidad, "'", "''")))
                    End If

                    'MarketSegmentId AS [MarketSegmentId ], Int,
                    If SupplierInfo.MarketSegmentId <> SupplierInfoDefault.MarketSegmentId Then
                        sSqlWhere.Append(String.Format(" and ({0}={1})", "MarketSegmentId", SupplierInfo.MarketSegmentId))
                    End If

                    'Municipio AS [Municipio ], Char(64),
                    If SupplierInfo.Municipio.Trim.ToUpper <> SupplierInfoDefault.Municipio.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "Municipio", Replace(SupplierInfo.Municipio, "'", "''")))
                    End If

                    'NoExterior AS [NoExterior ], Char(64),
                    If SupplierInfo.NoExterior.Trim.ToUpper <> SupplierInfoDefault.NoExterior.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "NoExterior", Replace(SupplierInfo.NoExterior, "'", "''")))
                    End If

                    'NoInterior AS [NoInterior ], Char(64), 
                    If SupplierInfo.NoInterior.Trim.ToUpper <> SupplierInfoDefault.NoInterior.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "NoInterior", Replace(SupplierInfo.NoInterior, "'", "''")))
                    End If

                    'NombreComercial AS [NombreComercial ], Char(128), 
                    If SupplierInfo.NombreComercial.Trim.ToUpper <> SupplierInfoDefault.NombreComercial.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "NombreComercial", Replace(SupplierInfo.NombreComercial, "'", "''")))
                    End If

                    'Pais AS [Pais ], Char(32), 
                    If SupplierInfo.Pais.Trim.ToUpper <> SupplierInfoDefault.Pais.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "Pais", Replace(SupplierInfo.Pais, "'", "''")))
                    End If

                    'ParentId AS [ParentId ], Int, 
                    If SupplierInfo.ParentId <> SupplierInfoDefault.ParentId Then
                        sSqlWhere.Append(String.Format(" and ({0}={1})", "ParentId", SupplierInfo.ParentId))
                    End If

                    'RazonSocial AS [RazonSocial ], Char(128), 
                    If SupplierInfo.RazonSocial.Trim.ToUpper <> SupplierInfoDefault.RazonSocial.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "RazonSocial", Replace(SupplierInfo.RazonSocial, "'", "''")))
                    End If

                    'Referencia AS [Referencia ], Char(255), 
                    If SupplierInfo.Referencia.Trim.ToUpper <> SupplierInfoDefault.Referencia.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "Referencia", Replace(SupplierInfo.Referencia, "'", "''")))
                    End If

                    'RFC AS [RFC ], Char(32),
                    If SupplierInfo.RFC.Trim.ToUpper <> SupplierInfoDefault.RFC.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "RFC", Replace(SupplierInfo.RFC, "'", "''")))
                    End If

                    'Telefono AS [Telefono ], Int, 
                    If SupplierInfo.Telefono.Trim.ToUpper <> SupplierInfoDefault.Telefono.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "Telefono", Replace(SupplierInfo.Telefono, "'", "''")))
                    End If

                    'Telefono2 AS [Telefono2 ], Int, 
                    If SupplierInfo.Telefono2.Trim.ToUpper <> SupplierInfoDefault.Telefono2.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "Telefono2", Replace(SupplierInfo.Telefono2, "'", "''")))
                    End If

                    'Web AS [Web ], Char(64), 
                    If SupplierInfo.Web.Trim.ToUpper <> SupplierInfoDefault.Web.Trim.ToUpper Then
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "Web", Replace(SupplierInfo.Web, "'", "''")))
                    End If

                    'DiasCredito
                    If SupplierInfo.DiasCredito.Trim.ToUpper <> SupplierInfoDefault.DiasCredito.Trim.ToUpper Then
                        ' DiasCredito is filtered as quoted text, matching the string type
                        ' GetEntityObject gives it. Example: with only RFC set to ab'c, the query
                        ' becomes "select * from <table> where (NUM_DOC>0) and (RFC='ab''c');".
                        sSqlWhere.Append(String.Format(" and ({0}='{1}')", "DiasCredito", Replace(SupplierInfo.DiasCredito, "'", "''")))
                    End If

                    ' The table name is resolved only after the where clause is built, using
                    ' ConnectionString, the same source as the query below.
                    Dim sTblName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                    Dim sConnString As String = ConnectionString

                    ' No ORDER BY is added, so the list follows whatever row order the database
                    ' returns.
                    Dim oDataTable As DataTable = SQL.SQLDisconectedSchema.ExecuteDatatable(String.Format("select * from {0} {1};", sTblName, sSqlWhere.ToString), sConnString)

                    If oDataTable IsNot Nothing AndAlso oDataTable.Rows.Count > 0 Then
                        lst = New List(Of CLS_SupplierInfo)
                        For Each oRow As DataRow In oDataTable.Rows
                            ' Each row goes through the private mapper, so its DBNull and trimming
                            ' rules apply to every item in the list.
                            oSupplierInfo = GetEntityObject(oRow)

                            lst.Add(oSupplierInfo)
                        Next

                    End If

                End If


            Catch ex As Exception
                Throw ex
            End Try

            Return lst
        End Function

        ''' <summary>
        ''' Upsert keyed by RFC on ConnString. If a row with the same RFC exists, its num_doc is
        ''' copied into the caller's EntityObject.Id and Update runs; otherwise Insert runs. A
        ''' Nothing entity fails at EntityObject.RFC, before the null checks in Insert or Update are
        ''' reached.
        ''' </summary>
        Public Overloads Function Replicate(ByVal EntityObject As CLS_SupplierInfo, ByVal ConnString As String) As Integer
            Dim lRes As Integer = 0
            Try
                ' Table name comes from Functions.GetHeaderTableName with ConnString, not from
                ' CLS_MAESTRA, so lookup and write both follow the passed connection string.
                Dim sBookTblName As String = Functions.GetHeaderTableName(BookName, ConnString)
                Dim oDt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where {1} = '{2}'", sBookTblName, "RFC", Replace(EntityObject.RFC, "'", "''")), ConnString)
                If oDt IsNot Nothing AndAlso oDt.Rows.Count > 0 Then
                    ' This overwrites the Id of the caller's object, which keeps the new value
                    ' after the method returns; when several rows share the RFC, the first
                    ' returned row decides which one is updated.
                    EntityObject.Id = oDt.Rows(0).Item("num_doc")
                    lRes = Update(EntityObject, ConnString)
                Else
                    lRes = Insert(EntityObject, ConnString)
                End If
            Catch ex As Exception
                ' Messages nest: a failing update surfaces as "CLS_DepartamentoDAL.Replicate:
                ' CLS_DepartamentoDAL.Update: " followed by the original message.
                Dim sMsg As String = String.Format("CLS_DepartamentoDAL.Replicate: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
            ' Returns the result of whichever of Update or Insert ran.
            Return lRes
        End Function

#End Region

    End Class

End Namespace

' Reads and writes single records of the INV_Invsas16 book, mapping between its columns and a
' CLS_InvsaInfo entity. GetEntityObject resolves the book's header table through the eBOOK
' Functions helper and copies the first row matching num_doc onto the entity's properties. Insert
' and Update go the other way: they pack the entity's properties into a list of CLS_FieldValues
' (column name, value, field type) and pass it to Functions.InsertinBook or UpdateinBook under
' BookName. Each write has two overloads that differ only in using the configured system
' connection string or one the caller supplies. Every method catches any exception, writes a
' prefixed message to the console and throws a new plain Exception carrying only that message.
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer


Namespace InventCore.DataLayer

    Public Class CLS_Invsas16DAL

        ''' <summary>
        ''' BookName is the only constant the methods below use; every read and write reaches the
        ''' database by passing it to the eBOOK Functions helpers.
        ''' </summary>
        Public Const BookName As String = "INV_Invsas16"
        Public Const HeaderTableName As String = "INV_Invsas16ENC"
        Public Const DetailTableName As String = "INV_Invsas16DET"
        Public Const BindingName As String = "Binding-INV_Invsas16"
        Public Const SubSetName As String = "SubSet-INV_Invsas16"

        ''' <summary>
        ''' A new entity is always returned: when no row matches Num_Doc, the caller gets the
        ''' CLS_InvsaInfo with its properties as constructed, not Nothing. For example, asking for a
        ''' num_doc with no row yields that empty entity, so callers must check the Id or other
        ''' fields themselves.
        ''' </summary>
        Public Function GetEntityObject(Num_Doc As Integer) As CLS_InvsaInfo
            Try
                ' The header table name is looked up from the book name on the system connection,
                ' so reads always use CONFIG.SystemConnectionString even though the write
                ' overloads accept another connection string.
                Dim hTbl As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
                ' The integer Num_Doc is formatted straight into the WHERE clause, and only
                ' Rows(0) of the result is used below.
                Dim DataTable As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", hTbl, Num_Doc), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Dim EntityObject As New CLS_InvsaInfo
                ' Guards against both a Nothing result and an empty table before any row is
                ' indexed.
                If (DataTable IsNot Nothing) AndAlso (DataTable.Rows.Count > 0) Then
                    ' Each column value arrives as Object and is converted implicitly to the
                    ' property type. A column name that is not in the table raises an
                    ' ArgumentException, which the Catch below rewraps. Lookups such as "referc"
                    ' still match a column with different casing, because DataTable column names
                    ' are matched case-insensitively when there is no exact match.
                    EntityObject.Id = DataTable.Rows(0)("num_doc")
                    EntityObject.Fecha = DataTable.Rows(0)("Fecha")
                    EntityObject.Cuenta = DataTable.Rows(0)("Cuenta")
                    EntityObject.Cargos = DataTable.Rows(0)("Cargos")
                    EntityObject.Creditos = DataTable.Rows(0)("Creditos")
                    EntityObject.Depto = DataTable.Rows(0)("Depto")
                    EntityObject.Origen = DataTable.Rows(0)("Origen")
                    EntityObject.Refern = DataTable.Rows(0)("Refern")
                    EntityObject.FhaPago = DataTable.Rows(0)("FhaPago")
                    EntityObject.Referc = DataTable.Rows(0)("referc")
                    EntityObject.MonIVA = DataTable.Rows(0)("MonIVA")
                    EntityObject.TotFac = DataTable.Rows(0)("TotFac")
                    EntityObject.TipoDoc = DataTable.Rows(0)("TipoDoc")
                    EntityObject.NoDoc = DataTable.Rows(0)("NoDoc")
                    EntityObject.IdSupplier = DataTable.Rows(0)("IdSupplier")
                    ' ToString turns a DBNull into an empty string before trimming, so this is the
                    ' one field here that tolerates a null column. Trailing padding from the Char
                    ' column is removed, so the value read back can be shorter than the stored
                    ' one.
                    EntityObject.SerieReferencia = DataTable.Rows(0)("SerieReferencia").ToString.Trim
                End If
                Return EntityObject
            Catch ex As Exception
                ' The prefix names the failing method. The original exception is not kept as an
                ' inner exception, so callers see only its message text.
                Dim Msg As String = String.Format("CLS_Invsas16DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

#Region "INSERT"

        ''' <summary>
        ''' num_doc is left out of the field list, and the Integer returned is whatever
        ''' Functions.InsertinBook returns for this book on the system connection. Nothing is passed
        ''' as its third argument.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_InvsaInfo) As Integer
            Try
                ' A Nothing entity throws inside the Try, so the caller receives
                ' "CLS_Invsas16DAL.Insert: No recibí el parámetro de Invsas16." after the Catch
                ' rewraps it.
                If EntityObject IsNot Nothing Then

                    Dim FieldsValues As New List(Of CLS_FieldValues)

                    ' Column names and field types here must stay in step with the other Insert
                    ' overload and both Update overloads. These four lists are the only
                    ' description of the book's columns that this class sends.
                    With EntityObject
                        FieldsValues.Add(New CLS_FieldValues("Fecha", .Fecha, ModEnums.FieldType.Date))
                        FieldsValues.Add(New CLS_FieldValues("Cuenta", .Cuenta, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("Cargos", .Cargos, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("Creditos", .Creditos, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("Depto", .Depto, ModEnums.FieldType.String))
                        FieldsValues.Add(New CLS_FieldValues("Origen", .Origen, ModEnums.FieldType.String))
                        FieldsValues.Add(New CLS_FieldValues("Refern", .Refern, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("FhaPago", .FhaPago, ModEnums.FieldType.Date))
                        FieldsValues.Add(New CLS_FieldValues("referc", .Referc, ModEnums.FieldType.String))
                        FieldsValues.Add(New CLS_FieldValues("MonIVA", .MonIVA, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("TotFac", .TotFac, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("TipoDoc", .TipoDoc, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("NoDoc", .NoDoc, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("IdSupplier", .IdSupplier, ModEnums.FieldType.Decimal))
                        ' SerieReferencia is sent as a Char field, which is why GetEntityObject
                        ' trims it when reading it back.
                        FieldsValues.Add(New CLS_FieldValues("SerieReferencia", .SerieReferencia, ModEnums.FieldType.Char))
                    End With
                    Return Functions.InsertinBook(BookName, FieldsValues, Nothing, CONFIG.SystemConnectionString)
                Else
                    Throw New Exception("No recibí el parámetro de Invsas16.")
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_Invsas16DAL.Insert: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try

        End Function

        ''' <summary>
        ''' Same as the first overload, but the insert runs on the given ConnString instead of the
        ''' system connection. The field list is duplicated and must be edited together with the one
        ''' above.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_InvsaInfo, ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then

                    Dim FieldsValues As New List(Of CLS_FieldValues)
                    With EntityObject
                        FieldsValues.Add(New CLS_FieldValues("Fecha", .Fecha, ModEnums.FieldType.Date))
                        FieldsValues.Add(New CLS_FieldValues("Cuenta", .Cuenta, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("Cargos", .Cargos, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("Creditos", .Creditos, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("Depto", .Depto, ModEnums.FieldType.String))
                        FieldsValues.Add(New CLS_FieldValues("Origen", .Origen, ModEnums.FieldType.String))
                        FieldsValues.Add(New CLS_FieldValues("Refern", .Refern, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("FhaPago", .FhaPago, ModEnums.FieldType.Date))
                        FieldsValues.Add(New CLS_FieldValues("referc", .Referc, ModEnums.FieldType.String))
                        FieldsValues.Add(New CLS_FieldValues("MonIVA", .MonIVA, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("TotFac", .TotFac, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("TipoDoc", .TipoDoc, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("NoDoc", .NoDoc, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("IdSupplier", .IdSupplier, ModEnums.FieldType.Decimal))
                        FieldsValues.Add(New CLS_FieldValues("SerieReferencia", .SerieReferencia, ModEnums.FieldType.Char))
                    End With
                    ' Only the connection argument differs from the other overload's call.
                    Return Functions.InsertinBook(BookName, FieldsValues, Nothing, ConnString)
                Else
                    Throw New Exception("No recibí el parámetro de Invsas16.")
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_Invsas16DAL.Insert: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try

        End Function

#End Region

#Region "UPDATE"

        ''' <summary>
        ''' Unlike Insert, the key is sent twice: once as the num_doc field and once as the separate
        ''' .Id argument to UpdateinBook. The Integer returned is UpdateinBook's result, on the
        ''' system connection.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_InvsaInfo) As Integer
            Try

                If EntityObject IsNot Nothing Then
                    ' The outer With is what makes .Id resolve in the UpdateinBook call after the
                    ' inner block ends. Both blocks refer to the same entity.
                    With EntityObject
                        Dim FieldsValues As New List(Of CLS_FieldValues)
                        With EntityObject
                            ' num_doc is sent as Decimal although GetEntityObject reads it into
                            ' Id; a changed Id here also changes the key passed below.
                            FieldsValues.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("Fecha", .Fecha, ModEnums.FieldType.Date))
                            FieldsValues.Add(New CLS_FieldValues("Cuenta", .Cuenta, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("Cargos", .Cargos, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("Creditos", .Creditos, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("Depto", .Depto, ModEnums.FieldType.String))
                            FieldsValues.Add(New CLS_FieldValues("Origen", .Origen, ModEnums.FieldType.String))
                            FieldsValues.Add(New CLS_FieldValues("Refern", .Refern, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("FhaPago", .FhaPago, ModEnums.FieldType.Date))
                            FieldsValues.Add(New CLS_FieldValues("referc", .Referc, ModEnums.FieldType.String))
                            FieldsValues.Add(New CLS_FieldValues("MonIVA", .MonIVA, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("TotFac", .TotFac, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("TipoDoc", .TipoDoc, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("NoDoc", .NoDoc, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("IdSupplier", .IdSupplier, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("SerieReferencia", .SerieReferencia, ModEnums.FieldType.Char))
                        End With
                        ' The field list, with Nothing again as the third argument, and the
                        ' entity's Id go to the helper, which decides which row is updated.
                        Return Functions.UpdateinBook(BookName, FieldsValues, Nothing, .Id, CONFIG.SystemConnectionString)
                    End With
                Else
                    ' As in Insert, this is caught by the method's own Catch and reaches the
                    ' caller prefixed with "CLS_Invsas16DAL.Update: ".
                    Throw New Exception("No recibí el parámetro de Invsas16.")
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_Invsas16DAL.Update: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Update on a caller-supplied connection string. Apart from ConnString, the body matches
        ''' the overload above and must be changed with it.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_InvsaInfo, ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    With EntityObject
                        Dim FieldsValues As New List(Of CLS_FieldValues)
                        With EntityObject
                            FieldsValues.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("Fecha", .Fecha, ModEnums.FieldType.Date))
                            FieldsValues.Add(New CLS_FieldValues("Cuenta", .Cuenta, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("Cargos", .Cargos, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("Creditos", .Creditos, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("Depto", .Depto, ModEnums.FieldType.String))
                            FieldsValues.Add(New CLS_FieldValues("Origen", .Origen, ModEnums.FieldType.String))
                            FieldsValues.Add(New CLS_FieldValues("Refern", .Refern, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("FhaPago", .FhaPago, ModEnums.FieldType.Date))
                            FieldsValues.Add(New CLS_FieldValues("referc", .Referc, ModEnums.FieldType.String))
                            FieldsValues.Add(New CLS_FieldValues("MonIVA", .MonIVA, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("TotFac", .TotFac, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("TipoDoc", .TipoDoc, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("NoDoc", .NoDoc, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("IdSupplier", .IdSupplier, ModEnums.FieldType.Decimal))
                            FieldsValues.Add(New CLS_FieldValues("SerieReferencia", .SerieReferencia, ModEnums.FieldType.Char))
                        End With
                        ' ConnString replaces the system connection only for this write. Any
                        ' GetEntityObject call still reads through the system connection.
                        Return Functions.UpdateinBook(BookName, FieldsValues, Nothing, .Id, ConnString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Invsas16.")
                End If
            Catch ex As Exception
                ' The message carries the same "Update" prefix as the other overload, so the text
                ' does not show which connection was used.
                Dim Msg As String = String.Format("CLS_Invsas16DAL.Update: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

#End Region

    End Class
End Namespace

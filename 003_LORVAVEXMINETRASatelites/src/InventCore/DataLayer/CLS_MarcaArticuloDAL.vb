Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects

Namespace InventCore.DataLayer

    ''' <summary>
    ''' Implementación la Capa de Acceso a Datos para el objeto de Marcas de Artículo.
    ''' </summary>
    Public Class CLS_MarcaArticuloDAL

#Region "Constants"
        'Defaults
        Public Const BookName As String = "INV_Marcas"
        Public Const HeaderTableName As String = "INV_MarcasENC"
        Public Const DetailTableName As String = "INV_MarcasDET"
        Public Const BindingName As String = "Binding-INV_Marcas"
        Public Const SubSetName As String = "SubSet-INV_Marcas"
#End Region


#Region "Constructors"
        Public Sub New()

        End Sub

#End Region


#Region "Metodos GetEntityObject"

        ''' <summary>
        ''' Obtiene el objeto del Marca de Artículo enviado, siempre y cuando este se encuentre en la base de datos.
        ''' </summary>
        ''' <returns>GetEntityObject</returns>
        Public Function GetEntityObject(ByVal Num_Doc As Integer) As LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects.CLS_MarcaArticuloInfo
            Dim objDataTable As DataTable
            Dim strSQLQuery As String
            Dim strHeaderTableName As String
            Try
                ' The table name is resolved from BookName on the system connection, the same
                ' connection the query then runs on.
                strHeaderTableName = eBOOK.DataLayer.Functions.GetHeaderTableName(Me.BookName, CONFIG.SystemConnectionString)
                'Como en la tabla no hay detalles de información, obtenemos solo de la tabla de encabezado.
                strSQLQuery = String.Format("Select * from {0} where num_doc = {1}", strHeaderTableName, Num_Doc)
                objDataTable = SqlHelper.ExecuteDataTable(strSQLQuery, CONFIG.SystemConnectionString)
                Dim objReturn As CLS_MarcaArticuloInfo = New CLS_MarcaArticuloInfo
                'Verificar si genero algun registro, tendiendo que ser solo uno...
                If Not objDataTable Is Nothing AndAlso objDataTable.Rows.Count > 0 Then
                    objReturn.Id = CInt(objDataTable.Rows(0)("num_doc"))
                    'Rellenando...
                    objReturn.Clave = CStr(objDataTable.Rows(0)("Clave"))
                    objReturn.Nombre = CStr(objDataTable.Rows(0)("Nombre"))
                End If
                Return objReturn
            Catch ex As Exception
                ' Only the message survives. The original exception is not attached as
                ' InnerException, so its type and stack trace are lost here.
                Dim Message = String.Format("CLS_MarcaArticuloDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

#End Region

#Region "Metodos Insert, Update, Replicate"
        ''' <summary>
        ''' Inserta en la base de datos el objeto de Marca de Artículo que es enviado.
        ''' </summary>
        ''' <returns>Insert</returns>
        Public Function Insert(ByVal EntityObject As CLS_MarcaArticuloInfo) As Integer
            Dim Fields_Header As List(Of CLS_FieldValues)

            Try
                ' The exception for a Nothing argument is thrown inside Try, so the Catch below
                ' also prefixes it with the method name.
                If Not EntityObject Is Nothing Then
                    Fields_Header = New List(Of CLS_FieldValues)
                    With EntityObject
                        'Encabezado de Marca de Artículo del Satélite Inventarios
                        Fields_Header.Add(New CLS_FieldValues("Clave", .Clave, eBOOK.DataLayer.ModEnums.FieldType.FTstring))
                        Fields_Header.Add(New CLS_FieldValues("Nombre", .Nombre, eBOOK.DataLayer.ModEnums.FieldType.FTstring))
                    End With

                    Return eBOOK.DataLayer.Functions.InsertinBook(Me.BookName, Fields_Header, Nothing, CONFIG.SystemConnectionString)
                Else
                    Throw New Exception("No recibí el parámetro de Marca de Artículo.")
                End If
            Catch ex As Exception
                Dim Message = String.Format("CLS_MarcaArticuloDAL.Insert: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Inserta en la base de datos el objeto de Marca de Artículo que es enviado.
        ''' </summary>
        ''' <returns>Insert</returns>
        Public Function Insert(ByVal EntityObject As CLS_MarcaArticuloInfo, ByVal ConnString As String) As Integer
            Dim Fields_Header As List(Of CLS_FieldValues)

            Try
                If Not EntityObject Is Nothing Then
                    Fields_Header = New List(Of CLS_FieldValues)
                    With EntityObject
                        'Encabezado de Marca de Artículo del Satélite Inventarios
                        Fields_Header.Add(New CLS_FieldValues("Clave", .Clave, eBOOK.DataLayer.ModEnums.FieldType.FTstring))
                        Fields_Header.Add(New CLS_FieldValues("Nombre", .Nombre, eBOOK.DataLayer.ModEnums.FieldType.FTstring))
                    End With

                    ' Same as the overload above, but writes to the database of ConnString instead
                    ' of the system connection.
                    Return eBOOK.DataLayer.Functions.InsertinBook(Me.BookName, Fields_Header, Nothing, ConnString)
                Else
                    Throw New Exception("No recibí el parámetro de Marca de Artículo.")
                End If
            Catch ex As Exception
                Dim Message = String.Format("CLS_MarcaArticuloDAL.Insert: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Actualiza en la base de datos el objeto de Marca de Artículo que es enviado.
        ''' </summary>
        ''' <returns>Update</returns>
        Public Function Update(ByVal EntityObject As CLS_MarcaArticuloInfo) As Integer
            Dim Fields_Header As List(Of CLS_FieldValues)

            Try
                If Not EntityObject Is Nothing Then
                    With EntityObject
                        Fields_Header = New List(Of CLS_FieldValues)
                        'Encabezado de Marca de Artículo del Satélite Inventarios
                        Fields_Header.Add(New CLS_FieldValues("num_doc", CStr(.Id), eBOOK.DataLayer.ModEnums.FieldType.FTNumber))
                        Fields_Header.Add(New CLS_FieldValues("Clave", .Clave, eBOOK.DataLayer.ModEnums.FieldType.FTstring))
                        Fields_Header.Add(New CLS_FieldValues("Nombre", .Nombre, eBOOK.DataLayer.ModEnums.FieldType.FTstring))

                        Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, Fields_Header, Nothing, .Id, CONFIG.SystemConnectionString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Marca de Artículo.")
                End If
            Catch ex As Exception
                Dim Message = String.Format("CLS_MarcaArticuloDAL.Update: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Actualiza en la base de datos el objeto de Marca de Artículo que es enviado.
        ''' </summary>
        ''' <returns>Update</returns>
        Public Function Update(ByVal EntityObject As CLS_MarcaArticuloInfo, ByVal ConnString As String) As Integer
            Dim Fields_Header As List(Of CLS_FieldValues)

            Try
                If Not EntityObject Is Nothing Then
                    With EntityObject
                        Fields_Header = New List(Of CLS_FieldValues)
                        'Encabezado de Marca de Artículo del Satélite Inventarios
                        Fields_Header.Add(New CLS_FieldValues("num_doc", CStr(.Id), eBOOK.DataLayer.ModEnums.FieldType.FTNumber))
                        Fields_Header.Add(New CLS_FieldValues("Clave", .Clave, eBOOK.DataLayer.ModEnums.FieldType.FTstring))
                        Fields_Header.Add(New CLS_FieldValues("Nombre", .Nombre, eBOOK.DataLayer.ModEnums.FieldType.FTstring))

                        ' Writes to the database of ConnString. Replicate calls this overload
                        ' after setting Id from the target row.
                        Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, Fields_Header, Nothing, .Id, ConnString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Marca de Artículo.")
                End If
            Catch ex As Exception
                Dim Message = String.Format("CLS_MarcaArticuloDAL.Update: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function


        ''' <summary>
        ''' Actualiza en la base de datos el objeto de Marca de Artículo que es enviado, o lo inserta si no existe.
        ''' </summary>
        ''' <returns>Replicate</returns>
        Public Function Replicate(ByVal EntityObject As CLS_MarcaArticuloInfo, ByVal ConnString As String) As Integer
            Dim intReturn As Integer = 0
            Dim objDataTable As DataTable
            Dim strSQLQuery As String
            Dim strHeaderTableName As String
            ' A Nothing EntityObject fails when Clave is read. It comes out of the Catch below as
            ' a prefixed exception.
            Try
                'Primero, revisar si el registro ya existe.
                strHeaderTableName = eBOOK.DataLayer.Functions.GetHeaderTableName(Me.BookName, ConnString)
                ' The existing record is looked up by Clave, not by number, because num_doc in the
                ' target database need not match the source. Single quotes in Clave are doubled,
                ' so D'Art becomes D''Art and stays inside the SQL string literal.
                strSQLQuery = String.Format("Select * from {0} where {1} = '{2}'", strHeaderTableName, "Clave", Replace(EntityObject.Clave, "'", "''"))
                objDataTable = SqlHelper.ExecuteDataTable(strSQLQuery, ConnString)
                If Not objDataTable Is Nothing AndAlso objDataTable.Rows.Count > 0 Then
                    'El Registro ya existe, asi que procedemos a actualizarlo.
                    EntityObject.Id = CInt(objDataTable.Rows(0)("num_doc"))
                    intReturn = Me.Update(EntityObject, ConnString)
                Else
                    'No exuste, y tenemos que crearlo
                    intReturn = Me.Insert(EntityObject, ConnString)
                End If
                ' The value from Update or Insert, whichever branch ran, is passed
                ' back.
                Return intReturn
            Catch ex As Exception
                Dim Message = String.Format("CLS_MarcaArticuloDAL.Replicate: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function
#End Region

    End Class

End Namespace

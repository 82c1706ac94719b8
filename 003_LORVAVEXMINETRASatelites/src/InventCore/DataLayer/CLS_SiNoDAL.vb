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
    ''' Data access for the INV_SiNo book. It has the same shape as the brand catalog, but
    ''' Descripcion takes the place of Nombre and Replicate matches by Clave.
    ''' </summary>
    Public Class CLS_SiNoDAL
#Region "Constants"
        'Defaults
        Public Const BookName As String = "INV_SiNo"
        Public Const HeaderTableName As String = "INV_SiNoENC"
        Public Const DetailTableName As String = "INV_SiNoDET"
        Public Const BindingName As String = "Binding-INV_SiNo"
        Public Const SubSetName As String = "SubSet-INV_SiNo"
#End Region

#Region "Constructors"
        Public Sub New()

        End Sub

#End Region

#Region "Metodos GetEntityObject"

        ''' <summary>
        ''' Obtiene el objeto del Si o No enviado, siempre y cuando este se encuentre en la base de datos.
        ''' </summary>
        ''' <returns>GetEntityObject</returns>
        Public Function GetEntityObject(ByVal Num_Doc As Integer) As LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects.CLS_SiNoInfo
            Dim objDataTable As DataTable
            Dim strSQLQuery As String
            Dim strHeaderTableName As String
            Try
                ' The table name is resolved from BookName on the system connection, the same
                ' connection the query then runs on.
                strHeaderTableName = eBOOK.DataLayer.Functions.GetHeaderTableName(Me.BookName, CONFIG.SystemConnectionString)
                'Como en la tabla no hay detalles de información, obtenemos solo de la tabla de encabezado.
                strSQLQuery = String.Format("Select * from {0} where num_doc = {1}", strHeaderTableName, Num_Doc)
                ' Num_Doc is an Integer, so it is formatted as a bare number in the query text.
                objDataTable = SqlHelper.ExecuteDataTable(strSQLQuery, CONFIG.SystemConnectionString)
                ' If no row matches, this new object is returned as the constructor left it, never
                ' Nothing.
                Dim objReturn As CLS_SiNoInfo = New CLS_SiNoInfo
                'Verificar si genero algun registro, tendiendo que ser solo uno...
                If Not objDataTable Is Nothing AndAlso objDataTable.Rows.Count > 0 Then
                    objReturn.Id = CInt(objDataTable.Rows(0)("num_doc"))
                    'Rellenando...
                    objReturn.Clave = CStr(objDataTable.Rows(0)("Clave"))
                    ' CStr raises InvalidCastException on a NULL column value. It reaches the
                    ' caller with the method prefix.
                    objReturn.Descripcion = CStr(objDataTable.Rows(0)("Descripcion"))
                End If
                Return objReturn
            Catch ex As Exception
                ' Only the message survives. The original exception is not attached as
                ' InnerException, so its type and stack trace are lost here.
                Dim Message = String.Format("CLS_SiNoDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

#End Region

#Region "Metodos Insert, Update, Replicate"
        ''' <summary>
        ''' Inserta en la base de datos el objeto del Si o No que es enviado.
        ''' </summary>
        ''' <returns>Insert</returns>
        Public Function Insert(ByVal EntityObject As CLS_SiNoInfo) As Integer
            Dim Fields_Header As List(Of CLS_FieldValues)

            Try
                ' The exception for a Nothing argument is thrown inside Try, so the Catch below
                ' also prefixes it with the method name.
                If Not EntityObject Is Nothing Then
                    ' num_doc is not sent on insert, so the Id on the object is ignored and
                    ' Replicate's match by Id does not carry over.
                    Fields_Header = New List(Of CLS_FieldValues)
                    With EntityObject
                        'Encabezado de Si o No del Satélite Inventarios
                        Fields_Header.Add(New CLS_FieldValues("Clave", .Clave, eBOOK.DataLayer.ModEnums.FieldType.FTstring))
                        Fields_Header.Add(New CLS_FieldValues("Descripcion", .Descripcion, eBOOK.DataLayer.ModEnums.FieldType.FTstring))

                    End With

                    Return eBOOK.DataLayer.Functions.InsertinBook(Me.BookName, Fields_Header, Nothing, CONFIG.SystemConnectionString)
                Else
                    Throw New Exception("No recibí el parámetro de Si o No.")
                End If
            Catch ex As Exception
                Dim Message = String.Format("CLS_SiNoDAL.Insert: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Inserta en la base de datos el objeto del Si o No que es enviado.
        ''' </summary>
        ''' <returns>Insert</returns>
        Public Function Insert(ByVal EntityObject As CLS_SiNoInfo, ByVal ConnString As String) As Integer
            Dim Fields_Header As List(Of CLS_FieldValues)

            Try
                If Not EntityObject Is Nothing Then
                    Fields_Header = New List(Of CLS_FieldValues)
                    With EntityObject
                        'Encabezado de Si o No del Satélite Inventarios
                        Fields_Header.Add(New CLS_FieldValues("Clave", .Clave, eBOOK.DataLayer.ModEnums.FieldType.FTstring))
                        Fields_Header.Add(New CLS_FieldValues("Descripcion", .Descripcion, eBOOK.DataLayer.ModEnums.FieldType.FTstring))

                    End With

                    ' Same as the overload above, but writes to the database of ConnString instead
                    ' of the system connection.
                    Return eBOOK.DataLayer.Functions.InsertinBook(Me.BookName, Fields_Header, Nothing, ConnString)
                Else
                    Throw New Exception("No recibí el parámetro de Si o No.")
                End If
            Catch ex As Exception
                Dim Message = String.Format("CLS_SiNoDAL.Insert: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function


        ''' <summary>
        ''' Actualiza en la base de datos el objeto del Si o No que es enviado.
        ''' </summary>
        ''' <returns>Update</returns>
        Public Function Update(ByVal EntityObject As CLS_SiNoInfo) As Integer
            Dim Fields_Header As List(Of CLS_FieldValues)

            Try
                If Not EntityObject Is Nothing Then
                    With EntityObject
                        ' num_doc is sent both as a field and as the key argument. Both come from
                        ' Id, so Id must already hold the stored number.
                        Fields_Header = New List(Of CLS_FieldValues)
                        'Encabezado de Si o No del Satélite Inventarios
                        Fields_Header.Add(New CLS_FieldValues("num_doc", CStr(.Id), eBOOK.DataLayer.ModEnums.FieldType.FTNumber))
                        Fields_Header.Add(New CLS_FieldValues("Clave", .Clave, eBOOK.DataLayer.ModEnums.FieldType.FTstring))
                        Fields_Header.Add(New CLS_FieldValues("Descripcion", .Descripcion, eBOOK.DataLayer.ModEnums.FieldType.FTstring))

                        Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, Fields_Header, Nothing, .Id, CONFIG.SystemConnectionString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Si o No.")
                End If
            Catch ex As Exception
                Dim Message = String.Format("CLS_SiNoDAL.Update: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Actualiza en la base de datos el objeto del Si o No que es enviado.
        ''' </summary>
        ''' <returns>Update</returns>
        Public Function Update(ByVal EntityObject As CLS_SiNoInfo, ByVal ConnString As String) As Integer
            Dim Fields_Header As List(Of CLS_FieldValues)

            Try
                If Not EntityObject Is Nothing Then
                    With EntityObject
                        Fields_Header = New List(Of CLS_FieldValues)
                        'Encabezado de Si o No del Satélite Inventarios
                        Fields_Header.Add(New CLS_FieldValues("num_doc", CStr(.Id), eBOOK.DataLayer.ModEnums.FieldType.FTNumber))
                        Fields_Header.Add(New CLS_FieldValues("Clave", .Clave, eBOOK.DataLayer.ModEnums.FieldType.FTstring))
                        Fields_Header.Add(New CLS_FieldValues("Descripcion", .Descripcion, eBOOK.DataLayer.ModEnums.FieldType.FTstring))

                        ' Writes to the database of ConnString. Replicate calls this when a row
                        ' with the same num_doc exists there.
                        Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, Fields_Header, Nothing, .Id, ConnString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Si o No.")
                End If
            Catch ex As Exception
                Dim Message = String.Format("CLS_SiNoDAL.Update: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function


        ''' <summary>
        ''' Actualiza en la base de datos el objeto del Si o No que es enviado, o lo inserta si no existe.
        ''' </summary>
        ''' <returns>Replicate</returns>
        Public Function Replicate(ByVal EntityObject As CLS_SiNoInfo, ByVal ConnString As String) As Integer
            Dim intReturn As Integer = 0
            Dim objDataTable As DataTable
            Dim strSQLQuery As String
            Dim strHeaderTableName As String
            ' A Nothing EntityObject fails when Clave is read. It comes out of the Catch below as a
            ' prefixed exception.
            Try
                'Primero, revisar si el registro ya existe.
                strHeaderTableName = eBOOK.DataLayer.Functions.GetHeaderTableName(Me.BookName, ConnString)
                ' The existing record is looked up by Clave, not by Id, because each database
                ' numbers its own records.
                strSQLQuery = String.Format("Select * from {0} where num_doc > 0 and Clave = @Clave", strHeaderTableName)
                objDataTable = SqlHelper.ExecuteDataTable(strSQLQuery, ConnString, New Dictionary(Of String, Object) From {{"@Clave", EntityObject.Clave}})
                ' Update then uses the num_doc of the row found in place of the caller's Id.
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
                Dim Message = String.Format("CLS_SiNoDAL.Replicate: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function
#End Region

    End Class


End Namespace

' Maps TipoDescuento... no wait, wrong file.
Namespace InventCore.DataLayer
''' <summary>
''' Clase de acceso a datos para TipoAlmacen
''' </summary>
Public Class CLS_TipoAlmacenDAL

#Region " Publics "
    ''' <summary>
    ''' BookName is the key the other constants are built from, and the one passed to
    ''' GetHeaderTableName, InsertinBook and UpdateinBook; for example, BindingName evaluates to
    ''' "Binding-INV_TipoAlmacen".
    ''' </summary>
    Public Const BookName As String = "INV_TipoAlmacen"
    ''' <summary>
    ''' The queries in this class do not read HeaderTableName or DetailTableName; they ask
    ''' GetHeaderTableName for the table name at run time.
    ''' </summary>
    Public Const HeaderTableName As String = "INV_TipoAlmacenENC"
    Public Const DetailTableName As String = "INV_TipoAlmacenDET"
    Public Const BindingName As String = "Binding-" & BookName
    Public Const SubSetName As String = "SubSet-" & BookName
#End Region

#Region " CRUD "

#Region " GetEntityObject "
    ''' <summary>
    ''' Loads one record by num_doc from the system database. When no row matches, or the table
    ''' comes back Nothing, it returns a new CLS_TipoAlmacenInfo with its properties left at their
    ''' defaults instead of Nothing, so a caller cannot detect "not found" by testing for Nothing.
    ''' </summary>
    Public Function GetEntityObject(ByVal Num_Doc As Integer) As EntityObjects.CLS_TipoAlmacenInfo
        Try
            Dim TableName As String
            TableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            ' Num_Doc is an Integer formatted into the text, so 5 yields "where num_doc = 5"; only
            ' the first returned row is read.
            Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", TableName, Num_Doc), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim TipoAlmacenInfo As New EntityObjects.CLS_TipoAlmacenInfo
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                TipoAlmacenInfo.Id = dt.Rows(0).Item("num_doc")
                TipoAlmacenInfo.Clave = dt.Rows(0).Item("Clave")
                TipoAlmacenInfo.Descripcion = dt.Rows(0).Item("Descripcion")
            End If
            Return TipoAlmacenInfo
        Catch ex As Exception
            ' Any failure, including one from GetHeaderTableName, reaches the caller as a plain
            ' Exception whose message is prefixed with class and method, e.g.
            ' "CLS_TipoAlmacenDAL.GetEntityObject: <original message>".
            Dim Message As String
            Message = String.Format("CLS_TipoAlmacenDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
#End Region

#Region " Insert "
    ''' <summary>
    ''' Adds a record on the system connection. Only Clave and Descripcion are sent. num_doc is not
    ''' in the field list, so the Id already on the entity plays no part and the key is left to
    ''' InsertinBook, whose return value is passed straight back.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As EntityObjects.CLS_TipoAlmacenInfo) As Integer
        Try
            If Not EntityObject Is Nothing Then
                Dim HeaderRow As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With EntityObject

                    HeaderRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    HeaderRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))

                End With
                ' Nothing is passed for the detail rows because only header fields are written for
                ' this book.
                Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, HeaderRow, Nothing, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Else
                ' This throw sits inside the Try, so the caller sees "CLS_TipoAlmacenDAL.Insert:
                ' No recibí el parámetro de Tipo Almacén."
                Throw New Exception("No recibí el parámetro de Tipo Almacén.")
            End If
        Catch ex As Exception
            Dim Message As String
            Message = String.Format("CLS_TipoAlmacenDAL.Insert: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds the same field list as the other Insert but writes through ConnString; Replicate uses
    ''' this overload to add rows to the target database.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As EntityObjects.CLS_TipoAlmacenInfo, ByVal ConnString As String) As Integer
        Try
            If Not EntityObject Is Nothing Then
                Dim HeaderRow As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With EntityObject

                    HeaderRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    HeaderRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))

                End With
                Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, HeaderRow, Nothing, ConnString)
            Else
                Throw New Exception("No recibí el parámetro de Tipo Almacén.")
            End If
        Catch ex As Exception
            Dim Message As String
            Message = String.Format("CLS_TipoAlmacenDAL.Insert: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
#End Region

#Region " Update "

    ''' <summary>
    ''' Rewrites Clave and Descripcion of the row keyed by the entity's Id on the system connection.
    ''' Id goes both into the num_doc field and into the separate key argument of UpdateinBook, so
    ''' it must already hold that row's num_doc.
    ''' </summary>
    Public Function Update(ByVal EntityObject As EntityObjects.CLS_TipoAlmacenInfo) As Integer
        Try
            If Not EntityObject Is Nothing Then
                With EntityObject
                    Dim HeaderRow As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                    With EntityObject
                        HeaderRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("num_doc", .Id, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))
                        HeaderRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        HeaderRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    End With
                    Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, HeaderRow, Nothing, .Id, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                End With
            Else
                Throw New Exception("No recibí el parámetro de Tipo Almacén.")
            End If
        Catch ex As Exception
            Dim Message As String
            Message = String.Format("CLS_TipoAlmacenDAL.Update: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' ConnString variant of Update. Replicate calls it after overwriting Id with the num_doc found
    ''' in the target database.
    ''' </summary>
    Public Function Update(ByVal EntityObject As EntityObjects.CLS_TipoAlmacenInfo, ByVal ConnString As String) As Integer
        Try
            If Not EntityObject Is Nothing Then
                With EntityObject
                    Dim HeaderRow As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                    With EntityObject
                        HeaderRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("num_doc", .Id, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))
                        HeaderRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        HeaderRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    End With
                    Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, HeaderRow, Nothing, .Id, ConnString)
                End With
            Else
                Throw New Exception("No recibí el parámetro de Tipo Almacén.")
            End If
        Catch ex As Exception
            Dim Message As String
            Message = String.Format("CLS_TipoAlmacenDAL.Update: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

#End Region

#End Region

#Region " Replicate "
    ''' <summary>
    ''' Copies the record to the database in ConnString. It updates the row with the same Clave if
    ''' one exists there, otherwise it inserts. The table name is resolved against ConnString, so
    ''' the target database's own mapping is used.
    ''' </summary>
    Public Function Replicate(ByVal EntityObject As EntityObjects.CLS_TipoAlmacenInfo, ByVal ConnString As String) As Integer
        Dim RowsAffected As Integer = 0
        Try
            Dim TableName As String
            TableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, ConnString)
            ' The match is by Clave, sent as a parameter, and rows with num_doc of zero or less
            ' are skipped. If several rows share the Clave, the first one returned wins.
            Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and Clave = @Clave", TableName), ConnString, New Dictionary(Of String, Object) From {{"@Clave", EntityObject.Clave}})
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ' This changes the caller's entity. A source record with Id 7 whose Clave exists
                ' in the target as num_doc 12 comes out with Id 12. On the insert branch Id keeps
                ' its old value.
                EntityObject.Id = CInt(dt.Rows(0)("num_doc"))
                RowsAffected = Update(EntityObject, ConnString)
            Else
                RowsAffected = Insert(EntityObject, ConnString)
            End If
            Return RowsAffected
        Catch ex As Exception
            ' Errors from the nested Update or Insert are wrapped a second time, giving messages
            ' such as "CLS_TipoAlmacenDAL.Replicate: CLS_TipoAlmacenDAL.Update: <original
            ' message>". A Nothing entity also lands here, because Clave is read before any check.
            Dim Message As String
            Message = String.Format("CLS_TipoAlmacenDAL.Replicate: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
#End Region

End Class
End Namespace

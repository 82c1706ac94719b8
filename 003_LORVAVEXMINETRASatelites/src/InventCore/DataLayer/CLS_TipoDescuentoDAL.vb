' Moves TipoDescuento records (num_doc key, Clave, Descripcion) between CLS_TipoDescuentoInfo
' objects and the header table of the INV_TipoDescuento book. GetEntityObject reads with a SQL
' select against the table name resolved for the book. Insert and Update hand a field/value list
' to InsertinBook or UpdateinBook without detail rows, either on the system connection or on a
' given ConnString. Replicate looks up the Clave in a target database and then calls the
' ConnString Update or Insert. All methods log a prefixed error message to the console and rethrow
' it as a new Exception.
Namespace InventCore.DataLayer
''' <summary>
''' Clase de acceso a datos para TipoDescuento
''' </summary>
Public Class CLS_TipoDescuentoDAL

#Region " Publics "
    ''' <summary>
    ''' Every call into the book functions uses BookName, and the derived constants concatenate it,
    ''' so SubSetName is "SubSet-INV_TipoDescuento".
    ''' </summary>
    Public Const BookName As String = "INV_TipoDescuento"
    ''' <summary>
    ''' The table name used by the queries below comes from GetHeaderTableName, not from
    ''' HeaderTableName or DetailTableName.
    ''' </summary>
    Public Const HeaderTableName As String = "INV_TipoDescuentoENC"
    Public Const DetailTableName As String = "INV_TipoDescuentoDET"
    Public Const BindingName As String = "Binding-" & BookName
    Public Const SubSetName As String = "SubSet-" & BookName
#End Region

#Region " CRUD "

#Region " GetEntityObject "
    ''' <summary>
    ''' Reads the record with the given num_doc from the system database. If nothing matches, an
    ''' empty CLS_TipoDescuentoInfo is returned rather than Nothing, so its Id stays at its default
    ''' and callers must check that instead.
    ''' </summary>
    Public Function GetEntityObject(ByVal Num_Doc As Integer) As EntityObjects.CLS_TipoDescuentoInfo
        Try
            Dim TableName As String
            TableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            ' Num_Doc is inserted into the SQL as an Integer, e.g. 12 gives "where num_doc = 12";
            ' only row 0 of the result is copied.
            Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", TableName, Num_Doc), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim TipoDescuentoInfo As New EntityObjects.CLS_TipoDescuentoInfo
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                TipoDescuentoInfo.Id = dt.Rows(0).Item("num_doc")
                TipoDescuentoInfo.Clave = dt.Rows(0).Item("Clave")
                TipoDescuentoInfo.Descripcion = dt.Rows(0).Item("Descripcion")
            End If
            Return TipoDescuentoInfo
        Catch ex As Exception
            ' The caller gets a new Exception carrying only the prefixed text, such as
            ' "CLS_TipoDescuentoDAL.GetEntityObject: <original message>"; the message is also
            ' printed to the console first.
            Dim Message As String
            Message = String.Format("CLS_TipoDescuentoDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
#End Region

#Region " Insert "
    ''' <summary>
    ''' Creates a record on the system connection from Clave and Descripcion alone. The entity's Id
    ''' is never sent, so assigning the key is up to InsertinBook, and its result is returned
    ''' unchanged.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As EntityObjects.CLS_TipoDescuentoInfo) As Integer
        Try
            If Not EntityObject Is Nothing Then
                Dim HeaderRow As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With EntityObject

                    HeaderRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    HeaderRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))

                End With
                ' Nothing stands in for the detail row list; this book writes only header fields.
                Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, HeaderRow, Nothing, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Else
                ' Thrown inside the Try, so it is rewrapped as "CLS_TipoDescuentoDAL.Insert: No
                ' recibí el parámetro de Tipo Descuento."
                Throw New Exception("No recibí el parámetro de Tipo Descuento.")
            End If
        Catch ex As Exception
            Dim Message As String
            Message = String.Format("CLS_TipoDescuentoDAL.Insert: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Identical fields, but written to the database in ConnString; this is the overload Replicate
    ''' calls when Clave is not found there.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As EntityObjects.CLS_TipoDescuentoInfo, ByVal ConnString As String) As Integer
        Try
            If Not EntityObject Is Nothing Then
                Dim HeaderRow As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With EntityObject

                    HeaderRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    HeaderRow.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))

                End With
                Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, HeaderRow, Nothing, ConnString)
            Else
                Throw New Exception("No recibí el parámetro de Tipo Descuento.")
            End If
        Catch ex As Exception
            Dim Message As String
            Message = String.Format("CLS_TipoDescuentoDAL.Insert: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
#End Region

#Region " Update "

    ''' <summary>
    ''' Overwrites Clave and Descripcion of the row identified by the entity's Id on the system
    ''' connection. Id is passed twice, as the num_doc field and as the key argument, so it must be
    ''' a num_doc that exists in that database.
    ''' </summary>
    Public Function Update(ByVal EntityObject As EntityObjects.CLS_TipoDescuentoInfo) As Integer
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
                Throw New Exception("No recibí el parámetro de Tipo Descuento.")
            End If
        Catch ex As Exception
            Dim Message As String
            Message = String.Format("CLS_TipoDescuentoDAL.Update: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Same update against ConnString. Replicate reaches it only after setting Id to the num_doc of
    ''' the matching row in the target.
    ''' </summary>
    Public Function Update(ByVal EntityObject As EntityObjects.CLS_TipoDescuentoInfo, ByVal ConnString As String) As Integer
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
                Throw New Exception("No recibí el parámetro de Tipo Descuento.")
            End If
        Catch ex As Exception
            Dim Message As String
            Message = String.Format("CLS_TipoDescuentoDAL.Update: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

#End Region

#End Region

#Region " Replicate "
    ''' <summary>
    ''' Copies the record into the database in ConnString. An existing row with the same Clave is
    ''' updated, otherwise a new one is inserted. The lookup uses the table name resolved for that
    ''' target database.
    ''' </summary>
    Public Function Replicate(ByVal EntityObject As EntityObjects.CLS_TipoDescuentoInfo, ByVal ConnString As String) As Integer
        Dim RowsAffected As Integer = 0
        Try
            Dim TableName As String
            TableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, ConnString)
            ' Clave is bound as @Clave; num_doc > 0 keeps rows with a zero or negative key out of
            ' the match, and with duplicates the first row returned is used.
            Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and Clave = @Clave", TableName), ConnString, New Dictionary(Of String, Object) From {{"@Clave", EntityObject.Clave}})
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ' The caller's object is modified: an entity with Id 3 whose Clave sits in the
                ' target under num_doc 40 leaves with Id 40. Inserts leave Id untouched.
                EntityObject.Id = CInt(dt.Rows(0)("num_doc"))
                RowsAffected = Update(EntityObject, ConnString)
            Else
                RowsAffected = Insert(EntityObject, ConnString)
            End If
            Return RowsAffected
        Catch ex As Exception
            ' Nested failures gain a second prefix, e.g. "CLS_TipoDescuentoDAL.Replicate:
            ' CLS_TipoDescuentoDAL.Insert: <original message>". A Nothing entity also fails here,
            ' since EntityObject.Clave is read without a prior check.
            Dim Message As String
            Message = String.Format("CLS_TipoDescuentoDAL.Replicate: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
#End Region

End Class
End Namespace

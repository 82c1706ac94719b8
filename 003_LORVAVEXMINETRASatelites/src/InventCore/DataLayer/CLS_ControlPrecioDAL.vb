' Reads and writes price-control records stored in the INV_ControlPrecio book, using the
' CoreFoundation eBOOK helpers and SqlHelper. GetEntityObject loads one header row by document
' number into a CLS_ControlPrecioInfo. Insert and Update turn the object's fields into a list of
' CLS_FieldValues and pass it to the eBOOK book functions, on either the system connection or a
' given connection string. Replicate calls the connection-string overloads to copy a record into
' another database, matching on Clave. Every method catches any exception, writes the message to
' the console with the class and method name in front, and throws a new Exception that carries
' only that text.
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EnterpriseApplication
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace InventCore.DataLayer
Public Class CLS_ControlPrecioDAL

    ''' <summary>
    ''' Key passed to every eBOOK call in this class; the queries below get the header table name
    ''' from it at runtime.
    ''' </summary>
    Public Const BookName As String = "INV_ControlPrecio"
    Public Const HeaderTableName As String = "INV_ControlPrecioENC"
    Public Const DetailTableName As String = "INV_ControlPrecioDET"

    Public Const BindingName As String = "Binding-INV_ControlPrecio"
    Public Const SubSetName As String = "SubSet-INV_ControlPrecio"

    Public Function GetEntityObject(Num_Doc As Integer) As CLS_ControlPrecioInfo
        Try

            Dim TableName = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
            ' Num_Doc is an Integer, so it is formatted straight into the query text; for example,
            ' 42 gives "where num_doc = 42".
            Dim dt = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", TableName, Num_Doc), CONFIG.SystemConnectionString)
            Dim MyObject = New CLS_ControlPrecioInfo

            ' If no row matches, a new CLS_ControlPrecioInfo is returned with its default values
            ' rather than Nothing. Only the first row is read.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' These assignments rely on implicit conversion, so a DBNull in Clave or
                ' Descripcion throws, and the Catch below wraps that error.
                MyObject.Id = dt.Rows(0)("num_doc")
                MyObject.Clave = dt.Rows(0)("Clave")
                MyObject.Descripcion = dt.Rows(0)("Descripcion")
            End If
            Return MyObject

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_ControlPrecioDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(Message)
            ' Only the message text is kept; the original exception is not attached as
            ' InnerException, so its stack trace is lost.
            Throw New Exception(Message)
        End Try

    End Function

    Public Function Insert(EntityObject As CLS_ControlPrecioInfo) As Integer
        Try
            ' The check sits inside Try, so its text is re-wrapped as
            ' "CLS_ControlPrecioDAL.Insert: No recibí…".
            If EntityObject Is Nothing Then Throw New Exception("No recibí el parámetro de Control de Precio.")

            Dim FieldsValues = New List(Of CLS_FieldValues)

            With EntityObject
                FieldsValues.Add(New CLS_FieldValues("Clave", .Clave, FieldType.Text))
                FieldsValues.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.Text))

            End With

            ' The method returns whatever InsertinBook returns; Replicate passes this value back
            ' as its own result.
            Return eBOOK.DataLayer.Functions.InsertinBook(BookName, FieldsValues, Nothing, CONFIG.SystemConnectionString)

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_ControlPrecioDAL.Insert: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Same field list as the overload above, but it writes to ConnString instead of
    ''' CONFIG.SystemConnectionString. Replicate uses this overload.
    ''' </summary>
    Public Function Insert(EntityObject As CLS_ControlPrecioInfo, ConnString As String) As Integer
        Try
            If EntityObject Is Nothing Then Throw New Exception("No recibí el parámetro de Control de Precio.")

            Dim FieldsValues = New List(Of CLS_FieldValues)

            With EntityObject
                FieldsValues.Add(New CLS_FieldValues("Clave", .Clave, FieldType.Text))
                FieldsValues.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.Text))

            End With

            Return eBOOK.DataLayer.Functions.InsertinBook(BookName, FieldsValues, Nothing, ConnString)

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_ControlPrecioDAL.Insert: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    Public Function Update(EntityObject As CLS_ControlPrecioInfo) As Integer
        Try
            If EntityObject Is Nothing Then Throw New Exception("No recibí el parámetro de Control de Precio.")

            With EntityObject

                Dim FieldsValues = New List(Of CLS_FieldValues)

                With EntityObject
                    ' num_doc is marked as the where key that selects the row to change. Id must
                    ' already be set, as GetEntityObject and Replicate do.
                    FieldsValues.Add(New CLS_FieldValues("num_doc", .Id, FieldType.whereKey))
                    FieldsValues.Add(New CLS_FieldValues("Clave", .Clave, FieldType.Text))
                    FieldsValues.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.Text))

                End With

                Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, FieldsValues, Nothing, .Id, CONFIG.SystemConnectionString)

            End With

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_ControlPrecioDAL.Update: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Same as Update above but against ConnString. Replicate calls it after copying the target's
    ''' num_doc into Id.
    ''' </summary>
    Public Function Update(EntityObject As CLS_ControlPrecioInfo, ConnString As String) As Integer
        Try
            If EntityObject Is Nothing Then Throw New Exception("No recibí el parámetro de Control de Precio.")

            With EntityObject

                Dim FieldsValues = New List(Of CLS_FieldValues)

                With EntityObject
                    FieldsValues.Add(New CLS_FieldValues("num_doc", .Id, FieldType.whereKey))
                    FieldsValues.Add(New CLS_FieldValues("Clave", .Clave, FieldType.Text))
                    FieldsValues.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.Text))

                End With

                Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, FieldsValues, Nothing, .Id, ConnString)

            End With

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_ControlPrecioDAL.Update: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
    ''' <summary>
    ''' Copies a record to the database at ConnString: updates when Clave already exists there,
    ''' otherwise inserts. A Nothing EntityObject fails at the lookup, before the null checks in
    ''' Update and Insert.
    ''' </summary>
    Public Function Replicate(EntityObject As CLS_ControlPrecioInfo, ConnString As String) As Integer
        Dim Id As Integer = 0
        Try
            Dim TableName = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, ConnString)
            ' Clave is passed as a parameter, not formatted into the text. Rows with num_doc of
            ' zero or less are skipped, and if several rows share a Clave only the first is used.
            Dim dt = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and Clave = @Clave", TableName), ConnString, New Dictionary(Of String, Object) From {{"@Clave", EntityObject.Clave}})

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' This overwrites the caller's Id, so after an update the object holds the target
                ' database's document number, not the source's.
                EntityObject.Id = CInt(dt.Rows(0)("num_doc"))
                Id = Update(EntityObject, ConnString)
            Else
                Id = Insert(EntityObject, ConnString)
            End If

            Return Id
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_ControlPrecioDAL.Replicate: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function


End Class
End Namespace

' Reads and writes status records (num_doc, Clave, Descripcion) kept in the book named by
' BookName. Reads resolve that book's header table name and run plain SELECTs on the system
' connection string, mapping each row to a CLS_EstatusInfo. Writes build a list of field/value
' pairs and pass it to InsertinBook or UpdateinBook. Insert and Update each have an overload that
' takes an explicit connection string, and Replicate uses those overloads to upsert into another
' database by matching on Clave. Every method catches any exception, writes a prefixed message to
' the console and throws a new Exception that carries only that message text.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects
Imports LORVAVEX.PROCNASA

Namespace ComprasCore.DataLayer

    ''' <summary>
    ''' Clase que me ayuda a obtener y guardar la información de los estatus del sistema.
    ''' </summary>
    Public Class CLS_EstatusDAL

#Region "Fields"

        ''' <summary>
        ''' Book key that every method here passes to the eBOOK functions, both to resolve the
        ''' physical header table and to insert or update rows.
        ''' </summary>
        Public Const BookName As String = "COM_Estatus"
        Public Const HeaderTableName As String = "COM_EstatusENC"
        Public Const DetailTableName As String = "COM_EstatusDET"
        Public Const BindingName As String = "Binding-COM_Estatus"
        Public Const SubSetName As String = "SubSet-COM_Estatus"

#End Region

#Region "Select Methods"

        ''' <summary>
        ''' Returns a new CLS_EstatusInfo even when no row matches Num_Doc; its fields are then
        ''' simply left unassigned, so callers cannot tell "not found" from the return value alone.
        ''' </summary>
        Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_EstatusInfo
            Try
                Dim _strHeaderTableName As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                ' Num_Doc is an Integer, so it is formatted straight into the SQL text.
                Dim _DT As DataTable = DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", _strHeaderTableName, Num_Doc), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Dim EntityObject As New CLS_EstatusInfo

                If _DT IsNot Nothing AndAlso _DT.Rows.Count > 0 Then
                    ' Only the first row is read; a DBNull in Clave or Descripcion makes CStr
                    ' throw, and the catch block below rethrows it.
                    EntityObject.Id = CInt(_DT.Rows(0)("num_doc"))
                    EntityObject.Clave = CStr(_DT.Rows(0)("Clave"))
                    EntityObject.Descripcion = CStr(_DT.Rows(0)("Descripcion"))
                End If
                Return EntityObject
            Catch ex As Exception
                ' The new Exception keeps only the message text, not the original exception as its
                ' inner exception, so the original type and stack trace are lost to callers.
                Dim msgErr As String = String.Format("CLS_EstatusDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msgErr)
                Throw New Exception(msgErr)
            End Try
        End Function

        ''' <summary>
        ''' Loads every row of the header table with no filter or ORDER BY, so the list order is
        ''' whatever the database returns.
        ''' </summary>
        Public Function GetEstatus() As List(Of CLS_EstatusInfo)
            Dim _lst As List(Of CLS_EstatusInfo) = Nothing
            Dim entitiesList As New List(Of CLS_EstatusInfo)

            Try
                ' This resolves the header table name from the book, as GetEntityObject does.
                Dim _strHeaderTableName As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Dim _DT As DataTable = DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select * from {0}", _strHeaderTableName), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                If _DT IsNot Nothing AndAlso _DT.Rows.Count > 0 Then
                    For i As Integer = 0 To _DT.Rows.Count - 1
                        Dim EntityObject As New CLS_EstatusInfo
                        EntityObject.Id = CInt(_DT.Rows(i)("num_doc"))
                        EntityObject.Clave = CStr(_DT.Rows(i)("Clave"))
                        EntityObject.Descripcion = CStr(_DT.Rows(i)("Descripcion"))

                        entitiesList.Add(EntityObject)
                    Next
                End If

                ' _lst is assigned only after the loop finishes, so a successful call returns an
                ' empty list, never Nothing, when the table has no rows; a failure throws before
                ' reaching the Return.
                _lst = entitiesList
            Catch ex As Exception
                Dim msgErr As String = String.Format("CLS_EstatusDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msgErr)
                Throw New Exception(msgErr)
            End Try

            Return _lst
        End Function

#End Region

#Region "Insert Methods"

        ''' <summary>
        ''' Returns whatever InsertinBook returns as the document id; num_doc is not sent, so the
        ''' value in EntityObject.Id is ignored here.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_EstatusInfo) As Integer
            Try
                If EntityObject IsNot Nothing Then

                    Dim Campos As New List(Of Common.DataLayer.CLS_FieldValues)

                    With EntityObject
                        Campos.Add(New Common.DataLayer.CLS_FieldValues("Clave", .Clave))
                        Campos.Add(New Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
                    End With

                    ' Nothing is passed as the third argument to InsertinBook, and the system
                    ' connection string is used.
                    Dim ID_DOC As Integer = eBOOK.DataLayer.Functions.InsertinBook(BookName, Campos, Nothing, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                    Return ID_DOC
                Else
                    ' Raised inside the Try, so the caller receives it wrapped as
                    ' "CLS_EstatusDAL.Insert: No recibí el parámetro de Estatus.".
                    Throw New Exception("No recibí el parámetro de Estatus.")
                End If
            Catch ex As Exception
                Dim msgErr As String = String.Format("CLS_EstatusDAL.Insert: {0}", ex.Message)
                Console.WriteLine(msgErr)
                Throw New Exception(msgErr)
            End Try
        End Function

        ''' <summary>
        ''' Same as the Insert above, but it writes to the database given by ConnString; Replicate
        ''' calls this overload.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_EstatusInfo, ByVal ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then

                    Dim Campos As New List(Of Common.DataLayer.CLS_FieldValues)

                    With EntityObject
                        Campos.Add(New Common.DataLayer.CLS_FieldValues("Clave", .Clave))
                        Campos.Add(New Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
                    End With

                    Dim ID_DOC As Integer = eBOOK.DataLayer.Functions.InsertinBook(BookName, Campos, Nothing, ConnString)
                    Return ID_DOC
                Else
                    Throw New Exception("No recibí el parámetro de Estatus.")
                End If
            Catch ex As Exception
                Dim msgErr As String = String.Format("CLS_EstatusDAL.Insert: {0}", ex.Message)
                Console.WriteLine(msgErr)
                Throw New Exception(msgErr)
            End Try
        End Function

#End Region

#Region "Update Methods"

        ''' <summary>
        ''' Unlike Insert, this also sends num_doc, tagged as the document-id field type, so the row
        ''' to change is identified both in the field list and by the .Id argument.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_EstatusInfo) As Integer
            Try
                If EntityObject IsNot Nothing Then

                    With EntityObject
                        Dim Campos As New List(Of Common.DataLayer.CLS_FieldValues)
                        With EntityObject
                            Campos.Add(New Common.DataLayer.CLS_FieldValues("num_doc", CStr(.Id), eBOOK.DataLayer.ModEnums.FieldType.K_DOCID))
                            Campos.Add(New Common.DataLayer.CLS_FieldValues("Clave", .Clave))
                            Campos.Add(New Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
                        End With

                        ' The returned integer is whatever UpdateinBook reports; it is passed
                        ' through unchanged.
                        Dim ID_DOC As Integer = eBOOK.DataLayer.Functions.UpdateinBook(BookName, Campos, Nothing, .Id, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                        Return ID_DOC
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Estatus.")
                End If
            Catch ex As Exception
                Dim msgErr As String = String.Format("CLS_EstatusDAL.Update: {0}", ex.Message)
                Console.WriteLine(msgErr)
                Throw New Exception(msgErr)
            End Try
        End Function

        ''' <summary>
        ''' Same as the Update above, but it writes to the database given by ConnString; Replicate
        ''' calls this overload after taking the target row's num_doc.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_EstatusInfo, ByVal ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then

                    With EntityObject
                        Dim Campos As New List(Of Common.DataLayer.CLS_FieldValues)
                        With EntityObject
                            Campos.Add(New Common.DataLayer.CLS_FieldValues("num_doc", CStr(.Id), eBOOK.DataLayer.ModEnums.FieldType.K_DOCID))
                            Campos.Add(New Common.DataLayer.CLS_FieldValues("Clave", .Clave))
                            Campos.Add(New Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
                        End With

                        Dim ID_DOC As Integer = eBOOK.DataLayer.Functions.UpdateinBook(BookName, Campos, Nothing, .Id, ConnString)
                        Return ID_DOC
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Estatus.")
                End If
            Catch ex As Exception
                Dim msgErr As String = String.Format("CLS_EstatusDAL.Update: {0}", ex.Message)
                Console.WriteLine(msgErr)
                Throw New Exception(msgErr)
            End Try
        End Function

#End Region

#Region " Replicate Methods"

        ''' <summary>
        ''' An EntityObject of Nothing fails at .Clave below and is rethrown with this method's prefix.
        ''' The existence check runs against the target database, not the system one.
        ''' </summary>
        Public Function Replicate(ByVal EntityObject As CLS_EstatusInfo, ByVal ConnString As String) As Integer
            Dim id_doc As Integer = 0
            Try
                Dim _strHeaderTableName As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, ConnString)
                ' Clave is sent as the @Clave parameter rather than formatted into the text, and
                ' num_doc > 0 limits the match to rows with a positive document id.
                Dim _DT As DataTable = DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and Clave = @Clave", _strHeaderTableName), ConnString, New Dictionary(Of String, Object) From {{"@Clave", EntityObject.Clave}})

                If _DT IsNot Nothing AndAlso _DT.Rows.Count > 0 Then
                    ' This overwrites the caller's EntityObject.Id with the target database's id.
                    ' For example, an object with Id 7 whose Clave matches target row num_doc 12
                    ' leaves with Id 12, and row 12 is updated. If several rows share the Clave,
                    ' the first row returned is used.
                    EntityObject.Id = CInt(_DT.Rows(0)("num_doc"))
                    id_doc = Update(EntityObject, ConnString)
                Else
                    ' Insert ignores Id, so the target database assigns its own num_doc, and that
                    ' value becomes the result.
                    id_doc = Insert(EntityObject, ConnString)
                End If
            Catch ex As Exception
                ' Errors from Update or Insert already carry their own prefix, so a failed update
                ' surfaces as "CLS_EstatusDAL.Replicate: CLS_EstatusDAL.Update: ...".
                Dim msgErr As String = String.Format("CLS_EstatusDAL.Replicate: {0}", ex.Message)
                Console.WriteLine(msgErr)
                Throw New Exception(msgErr)
            End Try
            Return id_doc
        End Function

#End Region

    End Class
End Namespace

Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace InventCore.DataLayer

    ''' <summary>
    ''' Data access for the document statuses of the INV_Estatus book. Counterpart of the ComprasCore
    ''' CLS_EstatusDAL; Replicate matches by number, as there.
    ''' </summary>
    Public Class CLS_EstatusDAL

#Region "Constants"
        ''' <summary>
        ''' BookName is the key that every method passes to Functions.GetHeaderTableName,
        ''' InsertinBook and UpdateinBook. The real table name in each query is looked up from it
        ''' for the connection in use, not taken from HeaderTableName.
        ''' </summary>
        Public Const BookName As String = "INV_Estatus"
        Public Const HeaderTableName As String = "INV_EstatusENC"
        Public Const DetailTableName As String = "INV_EstatusDET"
#End Region

#Region "Select"

        ''' <summary>
        ''' When no row matches, this returns a new CLS_EstatusInfo rather than Nothing.
        ''' </summary>
        Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_EstatusInfo
            Try
                ' The table name is looked up on the system connection. This read therefore always
                ' uses the system database, even though Insert, Update and Replicate can target
                ' another one.
                Dim TableName As String = Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
                ' Only the table name is formatted into the SQL text; the document number is bound
                ' as @num_doc.
                Dim DT As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = @num_doc", TableName), CONFIG.SystemConnectionString,
                                                                 New Dictionary(Of String, Object) From {{"@num_doc", Num_Doc}})
                Dim EntityObject As New CLS_EstatusInfo
                ' Only the first returned row is mapped. With no row, the caller gets the blank
                ' object with its properties as the CLS_EstatusInfo constructor left them, so
                ' callers must check Id or Clave themselves to tell "not found" from a real
                ' record.
                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                    EntityObject.Id = CInt(DT.Rows(0)("num_doc"))
                    ' A NULL Clave or Descripcion becomes "", so callers never receive DBNull. IIf
                    ' evaluates both branches, but here both only read the same column, so that is
                    ' harmless.
                    EntityObject.Clave = CStr(IIf(IsDBNull(DT.Rows(0)("Clave")), "", DT.Rows(0)("Clave")))
                    EntityObject.Descripcion = CStr(IIf(IsDBNull(DT.Rows(0)("Descripcion")), "", DT.Rows(0)("Descripcion")))
                End If
                Return EntityObject
            Catch ex As Exception
                ' Any failure, including a failed CInt on num_doc, is printed to the console and
                ' rethrown as a plain Exception whose message is prefixed with the class and
                ' method. Only the message text of the original exception is carried over.
                Dim msg As String = String.Format("CLS_EstatusDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Every record of the book; an empty list when there is none.
        ''' </summary>
        Public Function GetEstatus() As List(Of CLS_EstatusInfo)
            Try
                Dim TableName As String = Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
                ' The filter num_doc > 0 leaves out rows numbered 0 or below. There is no ORDER
                ' BY, so the list order is whatever the database returns.
                Dim DT As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0", TableName), CONFIG.SystemConnectionString)
                Dim Lista As New List(Of CLS_EstatusInfo)
                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                    ' Each row is mapped exactly as in GetEntityObject, with NULL text turned into
                    ' "".
                    For i As Integer = 0 To DT.Rows.Count - 1
                        Dim EntityObject As New CLS_EstatusInfo
                        EntityObject.Id = CInt(DT.Rows(i)("num_doc"))
                        EntityObject.Clave = CStr(IIf(IsDBNull(DT.Rows(i)("Clave")), "", DT.Rows(i)("Clave")))
                        EntityObject.Descripcion = CStr(IIf(IsDBNull(DT.Rows(i)("Descripcion")), "", DT.Rows(i)("Descripcion")))
                        Lista.Add(EntityObject)
                    Next
                End If
                Return Lista
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_EstatusDAL.GetEstatus: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

#End Region

#Region "Insert / Update"

        Public Function Insert(ByVal EntityObject As CLS_EstatusInfo) As Integer
            ' This overload writes to the system database; Replicate calls the two-argument form
            ' with another connection.
            Return Insert(EntityObject, CONFIG.SystemConnectionString)
        End Function

        Public Function Insert(ByVal EntityObject As CLS_EstatusInfo, ByVal ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    ' Only Clave and Descripcion are sent, not num_doc, so the new record's number
                    ' comes from InsertinBook. Its Integer result is returned unchanged.
                    Dim Campos As New List(Of CLS_FieldValues)
                    With EntityObject
                        Campos.Add(New CLS_FieldValues("Clave", .Clave, ModEnums.FieldType.Texto))
                        Campos.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Texto))
                    End With
                    ' Nothing as the third argument means no detail fields are written.
                    Return Functions.InsertinBook(BookName, Campos, Nothing, ConnString)
                Else
                    ' This throw is caught by the Catch below. A Nothing argument therefore
                    ' surfaces as "CLS_EstatusDAL.Insert: No recibí el parámetro de Estatus.".
                    Throw New Exception("No recibí el parámetro de Estatus.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_EstatusDAL.Insert: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Function Update(ByVal EntityObject As CLS_EstatusInfo) As Integer
            Return Update(EntityObject, CONFIG.SystemConnectionString)
        End Function

        Public Function Update(ByVal EntityObject As CLS_EstatusInfo, ByVal ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    Dim Campos As New List(Of CLS_FieldValues)
                    With EntityObject
                        ' Unlike Insert, num_doc is sent from Id, and Id also selects the record
                        ' to change. Id must therefore already be the number of a record in the
                        ' database of ConnString.
                        Campos.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.Numerico))
                        Campos.Add(New CLS_FieldValues("Clave", .Clave, ModEnums.FieldType.Texto))
                        Campos.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Texto))
                    End With
                    Return Functions.UpdateinBook(BookName, Campos, Nothing, EntityObject.Id, ConnString)
                Else
                    Throw New Exception("No recibí el parámetro de Estatus.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_EstatusDAL.Update: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

#End Region

#Region "Replicate"

        ''' <summary>
        ''' Updates the record with the same Clave in the database of ConnString, or inserts it
        ''' there when that database has none.
        ''' </summary>
        Public Function Replicate(ByVal EntityObject As CLS_EstatusInfo, ByVal ConnString As String) As Integer
            Try
                ' The table is looked up against ConnString, the target database, so the book may
                ' map to a different table name there.
                Dim TableName As String = Functions.GetHeaderTableName(BookName, ConnString)
                ' The lookup uses Clave among rows with num_doc > 0; the number the entity brings
                ' from its source plays no part. A Nothing entity fails here on .Clave, and that
                ' error is wrapped below.
                Dim DT As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and Clave = @Clave", TableName), ConnString,
                                                                 New Dictionary(Of String, Object) From {{"@Clave", EntityObject.Clave}})
                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                    ' The caller's Id is overwritten with the target's number. For example, if
                    ' Clave "X" is record 4 in the source and record 9 in the target, Id becomes 9
                    ' and record 9 is updated. When several rows share the Clave, only the first
                    ' returned is used.
                    EntityObject.Id = CInt(DT.Rows(0)("num_doc"))
                    Return Update(EntityObject, ConnString)
                Else
                    ' With no match, the record is inserted into the target and receives a number
                    ' there; the entity's Id is left as it was.
                    Return Insert(EntityObject, ConnString)
                End If
            Catch ex As Exception
                ' Errors from Update or Insert are already wrapped, so their messages nest, as in
                ' "CLS_EstatusDAL.Replicate: CLS_EstatusDAL.Update: ...".
                Dim msg As String = String.Format("CLS_EstatusDAL.Replicate: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

#End Region

    End Class

End Namespace

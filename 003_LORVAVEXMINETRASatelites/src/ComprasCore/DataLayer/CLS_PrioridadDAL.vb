' Reads, inserts, updates and replicates priority records, each with a Clave and a Descripcion and
' keyed by num_doc, that are stored in the book named BookName. Reads run SqlHelper queries and
' copy each DataTable row into a CLS_PrioridadInfo. Writes build a CLS_FieldValues list and pass
' it to InsertinBook or UpdateinBook. Insert and Update each have two overloads: one uses
' CONFIG.SystemConnectionString and the other uses a caller-supplied connection string. Replicate
' looks a record up by Clave in a target database and then calls the matching Update or Insert
' overload.
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace ComprasCore.DataLayer
    Public Class CLS_PrioridadDAL
        ''' <summary>
        ''' Key passed to GetHeaderTableName, InsertinBook and UpdateinBook to find this entity's
        ''' storage.
        ''' </summary>
        Public Const BookName As String = "COM_Prioridad"
        ''' <summary>
        ''' Only GetPrioridad queries this literal name; the other reads ask GetHeaderTableName for
        ''' the table.
        ''' </summary>
        Public Const HeaderTableName As String = "COM_PrioridadENC"
        Public Const DetailTableName As String = "COM_PrioridadDET"
        Public Const BindingName As String = "Binding-COM_Prioridad"
        Public Const SubSetName As String = "SubSet-COM_Prioridad"

        ''' <summary>
        ''' When no row matches, a fresh empty CLS_PrioridadInfo is returned rather than Nothing, so
        ''' a null check can't detect absence.
        ''' </summary>
        Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_PrioridadInfo
            Try
                Dim HeaderTable As String = CoreFoundation.eBOOK.DataLayer.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
                ' Num_Doc is an Integer formatted into the SQL text, so 7 produces "where num_doc
                ' = 7".
                Dim dtResult As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", HeaderTable, Num_Doc), CONFIG.SystemConnectionString)
                Dim oEntityObject As New CLS_PrioridadInfo
                If Not dtResult Is Nothing AndAlso dtResult.Rows.Count > 0 Then
                    ' Only the first returned row is mapped.
                    oEntityObject.Id = dtResult.Rows(0)("num_doc")
                    oEntityObject.Clave = dtResult.Rows(0)("Clave")
                    oEntityObject.Descripcion = dtResult.Rows(0)("Descripcion")
                End If
                Return oEntityObject
            Catch ex As Exception
                Dim errMessage As String = String.Format("CLS_PrioridadDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(errMessage)
                ' Only the message text is kept, because the caught exception is not attached as
                ' an inner exception.
                Throw New Exception(errMessage)
            End Try
        End Function
        ''' <summary>
        ''' Returns every row of HeaderTableName in table order. A Nothing or empty table yields an
        ''' empty list, and any failure throws, so Nothing is never returned.
        ''' </summary>
        Public Function GetPrioridad() As List(Of CLS_PrioridadInfo)
            Dim res As List(Of CLS_PrioridadInfo) = Nothing
            Dim lst As New List(Of CLS_PrioridadInfo)
            Try
                Dim dtResult As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0}", HeaderTableName), CONFIG.SystemConnectionString)
                If Not dtResult Is Nothing AndAlso dtResult.Rows.Count > 0 Then
                    For i As Integer = 0 To dtResult.Rows.Count - 1
                        Dim oEntityObject As New CLS_PrioridadInfo

                        oEntityObject.Id = dtResult.Rows(i)("num_doc")
                        oEntityObject.Clave = dtResult.Rows(i)("Clave")
                        oEntityObject.Descripcion = dtResult.Rows(i)("Descripcion")

                        lst.Add(oEntityObject)
                    Next
                End If
                ' Reached for both the empty and the filled case, which is why res is never left
                ' as Nothing on success.
                res = lst
            Catch ex As Exception
                Dim errMessage As String = String.Format("CLS_PrioridadDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(errMessage)
                Throw New Exception(errMessage)
            End Try

            Return res
        End Function

        ''' <summary>
        ''' Sends only Clave and Descripcion. num_doc is not in the list, and the Integer that
        ''' InsertinBook returns is passed back unchanged.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_PrioridadInfo) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    Dim lst As New List(Of CLS_FieldValues)
                    With EntityObject
                        lst.Add(New CLS_FieldValues("Clave", .Clave))
                        lst.Add(New CLS_FieldValues("Descripcion", .Descripcion))

                    End With
                    Return CoreFoundation.eBOOK.DataLayer.InsertinBook(BookName, lst, Nothing, CONFIG.SystemConnectionString)
                Else
                    ' Thrown inside the Try, so the catch rewraps it and the caller sees
                    ' "CLS_PrioridadDAL.Insert: No recibí el parámetro de Prioridad."
                    Throw New Exception("No recibí el parámetro de Prioridad.")
                End If
            Catch ex As Exception
                Dim errMessage As String = String.Format("CLS_PrioridadDAL.Insert: {0}", ex.Message)
                Console.WriteLine(errMessage)
                Throw New Exception(errMessage)
            End Try
        End Function

        ''' <summary>
        ''' Same field list as the overload above, written to ConnString instead; Replicate uses
        ''' this one.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_PrioridadInfo, ByVal ConnString As String) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    Dim lst As New List(Of CLS_FieldValues)
                    With EntityObject
                        lst.Add(New CLS_FieldValues("Clave", .Clave))
                        lst.Add(New CLS_FieldValues("Descripcion", .Descripcion))

                    End With
                    Return CoreFoundation.eBOOK.DataLayer.InsertinBook(BookName, lst, Nothing, ConnString)
                Else
                    Throw New Exception("No recibí el parámetro de Prioridad.")
                End If
            Catch ex As Exception
                Dim errMessage As String = String.Format("CLS_PrioridadDAL.Insert: {0}", ex.Message)
                Console.WriteLine(errMessage)
                Throw New Exception(errMessage)
            End Try
        End Function

        ''' <summary>
        ''' Unlike Insert, puts num_doc in the field list and also passes Id to UpdateinBook
        ''' separately as the record to change.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_PrioridadInfo) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    With EntityObject
                        Dim lst As New List(Of CLS_FieldValues)
                        ' num_doc is the only field tagged FieldType.Numeric; the other two use
                        ' the constructor without a type.
                        lst.Add(New CLS_FieldValues("num_doc", EntityObject.Id, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                        lst.Add(New CLS_FieldValues("Clave", EntityObject.Clave))
                        lst.Add(New CLS_FieldValues("Descripcion", EntityObject.Descripcion))

                        Return CoreFoundation.eBOOK.DataLayer.UpdateinBook(BookName, lst, Nothing, .Id, CONFIG.SystemConnectionString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Prioridad.")
                End If
            Catch ex As Exception
                Dim errMessage As String = String.Format("CLS_PrioridadDAL.Update: {0}", ex.Message)
                Console.WriteLine(errMessage)
                Throw New Exception(errMessage)
            End Try
        End Function

        ''' <summary>
        ''' ConnString variant that Replicate calls after copying the target row's num_doc into Id.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_PrioridadInfo, ByVal ConnString As String) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    With EntityObject
                        Dim lst As New List(Of CLS_FieldValues)
                        lst.Add(New CLS_FieldValues("num_doc", EntityObject.Id, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                        lst.Add(New CLS_FieldValues("Clave", EntityObject.Clave))
                        lst.Add(New CLS_FieldValues("Descripcion", EntityObject.Descripcion))

                        Return CoreFoundation.eBOOK.DataLayer.UpdateinBook(BookName, lst, Nothing, .Id, ConnString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Prioridad.")
                End If
            Catch ex As Exception
                Dim errMessage As String = String.Format("CLS_PrioridadDAL.Update: {0}", ex.Message)
                Console.WriteLine(errMessage)
                Throw New Exception(errMessage)
            End Try
        End Function

        ''' <summary>
        ''' Copies one priority into the database named by ConnString. The record is matched on
        ''' its Clave. EntityObject must not be Nothing, because Clave is read before any check.
        ''' </summary>
        Public Function Replicate(ByVal EntityObject As CLS_PrioridadInfo, ByVal ConnString As String) As Integer
            Dim res As Integer = 0
            Try
                Dim HeaderTable As String = CoreFoundation.eBOOK.DataLayer.GetHeaderTableName(BookName, ConnString)
                ' Clave is sent as the @Clave parameter, not formatted into the text. The num_doc
                ' > 0 condition skips rows whose key is zero or negative.
                Dim dtResult As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and Clave = @Clave", HeaderTable), ConnString, New Dictionary(Of String, Object) From {{"@Clave", EntityObject.Clave}})
                If Not dtResult Is Nothing AndAlso dtResult.Rows.Count > 0 Then
                    ' Overwrites the caller's Id with the target's key. For example, a source Id
                    ' of 3 whose Clave sits at num_doc 12 in the target becomes 12, and Update
                    ' then changes row 12.
                    EntityObject.Id = CInt(dtResult.Rows(0)("num_doc"))
                    res = Update(EntityObject, ConnString)
                Else
                    ' No match, so a new row is inserted and Id is left as the caller set it,
                    ' because Insert does not send it.
                    res = Insert(EntityObject, ConnString)
                End If
                ' res holds whatever Update or Insert returned.
                Return res
            Catch ex As Exception
                Dim errMessage As String = String.Format("CLS_PrioridadDAL.Replicate: {0}", ex.Message)
                Console.WriteLine(errMessage)
                ' Failures inside Update or Insert arrive already wrapped, so the message carries
                ' two prefixes, for example "CLS_PrioridadDAL.Replicate: CLS_PrioridadDAL.Insert:
                ' ...".
                Throw New Exception(errMessage)
            End Try
        End Function

    End Class
End Namespace

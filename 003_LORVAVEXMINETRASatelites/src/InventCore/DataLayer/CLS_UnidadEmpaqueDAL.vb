Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace InventCore.DataLayer

    ''' <summary>
    ''' Data access for the packing units of the INV_UnidadEmpaque book; same shape as the brand
    ''' catalog (CLS_MarcaArticuloDAL), Replicate matches by Clave.
    ''' </summary>
    Public Class CLS_UnidadEmpaqueDAL

#Region "Constants"
        ''' <summary>
        ''' BookName is what GetHeaderTableName, InsertinBook and UpdateinBook receive; queries use
        ''' the table name those lookups return for each connection.
        ''' </summary>
        Public Const BookName As String = "INV_UnidadEmpaque"
        Public Const HeaderTableName As String = "INV_UnidadEmpaqueENC"
        Public Const DetailTableName As String = "INV_UnidadEmpaqueDET"
#End Region

#Region "Select"

        ''' <summary>
        ''' When no row matches, this returns a new CLS_UnidadEmpaqueInfo rather than Nothing.
        ''' </summary>
        Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_UnidadEmpaqueInfo
            Try
                ' Reads only from the system database, whatever connection the write methods are
                ' given.
                Dim TableName As String = Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
                Dim DT As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = @num_doc", TableName), CONFIG.SystemConnectionString,
                                                                 New Dictionary(Of String, Object) From {{"@num_doc", Num_Doc}})
                Dim EntityObject As New CLS_UnidadEmpaqueInfo
                ' When no row matches, the new object comes back untouched, so a missing packing
                ' unit and an empty one look alike to callers. A NULL Clave or Descripcion is
                ' turned into "".
                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                    EntityObject.Id = CInt(DT.Rows(0)("num_doc"))
                    EntityObject.Clave = CStr(IIf(IsDBNull(DT.Rows(0)("Clave")), "", DT.Rows(0)("Clave")))
                    EntityObject.Descripcion = CStr(IIf(IsDBNull(DT.Rows(0)("Descripcion")), "", DT.Rows(0)("Descripcion")))
                End If
                Return EntityObject
            Catch ex As Exception
                ' Errors are printed to the console and rethrown with only their message, prefixed
                ' by class and method.
                Dim msg As String = String.Format("CLS_UnidadEmpaqueDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

#End Region

#Region "Insert / Update"

        ''' <summary>
        ''' There is no overload without ConnString, so every write here names its target database
        ''' explicitly.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_UnidadEmpaqueInfo, ByVal ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    Dim Campos As New List(Of CLS_FieldValues)
                    With EntityObject
                        ' num_doc is not sent; InsertinBook assigns the number, and its result is
                        ' returned unchanged.
                        Campos.Add(New CLS_FieldValues("Clave", .Clave, ModEnums.FieldType.Texto))
                        Campos.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Texto))
                    End With
                    Return Functions.InsertinBook(BookName, Campos, Nothing, ConnString)
                Else
                    ' Caught just below and rethrown as "CLS_UnidadEmpaqueDAL.Insert: No recibí el
                    ' parámetro de Unidad de Empaque.".
                    Throw New Exception("No recibí el parámetro de Unidad de Empaque.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_UnidadEmpaqueDAL.Insert: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Function Update(ByVal EntityObject As CLS_UnidadEmpaqueInfo, ByVal ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    Dim Campos As New List(Of CLS_FieldValues)
                    With EntityObject
                        ' Id is written into num_doc and also picks the record, so it must match
                        ' an existing record in the target database.
                        Campos.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.Numerico))
                        Campos.Add(New CLS_FieldValues("Clave", .Clave, ModEnums.FieldType.Texto))
                        Campos.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Texto))
                    End With
                    ' Nothing is passed for the detail fields, as in Insert.
                    Return Functions.UpdateinBook(BookName, Campos, Nothing, EntityObject.Id, ConnString)
                Else
                    Throw New Exception("No recibí el parámetro de Unidad de Empaque.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_UnidadEmpaqueDAL.Update: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

#End Region

#Region "Replicate"

        ''' <summary>
        ''' Updates the record with the same Clave in the database of ConnString (taking that
        ''' database's num_doc), or inserts it there when that database has none.
        ''' </summary>
        Public Function Replicate(ByVal EntityObject As CLS_UnidadEmpaqueInfo, ByVal ConnString As String) As Integer
            Try
                ' The table is looked up against the target connection rather than the system one.
                Dim TableName As String = Functions.GetHeaderTableName(BookName, ConnString)
                ' Rows are matched on Clave, limited to num_doc > 0. A Nothing entity throws here
                ' on .Clave, and the Catch wraps that error.
                Dim DT As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and Clave = @Clave", TableName), ConnString,
                                                                 New Dictionary(Of String, Object) From {{"@Clave", EntityObject.Clave}})
                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                    ' If Clave "CJ" is record 3 in the source and record 7 in the target, Id
                    ' becomes 7 before Update. Only the first matching row is used.
                    EntityObject.Id = CInt(DT.Rows(0)("num_doc"))
                    Return Update(EntityObject, ConnString)
                Else
                    ' When nothing matches, the Id the entity carries is left as it is.
                    Return Insert(EntityObject, ConnString)
                End If
            Catch ex As Exception
                ' Messages from the inner Insert or Update arrive already prefixed, so the final
                ' text names both methods.
                Dim msg As String = String.Format("CLS_UnidadEmpaqueDAL.Replicate: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

#End Region

    End Class

End Namespace

#Region "Imports"


Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects

#End Region

Namespace InventCore.DataLayer
    ''' <summary>
    ''' Data access for the INV_TipoOperacion book, mapping Descripcion and the integer TipoTercero
    ''' between the header table and CLS_TipoOperacionInfo. Reads use the system connection. The
    ''' Insert and Update overloads that take ConnString let Replicate write to another database,
    ''' where it matches records by Id.
    ''' </summary>
    Public Class CLS_TipoOperacionDAL
        Public Const BookName As String = "INV_TipoOperacion"
        Public Const HeaderTableName As String = "INV_TipoOperacionENC"
        Public Const DetailTableName As String = "INV_TipoOperacionDET"
        ''' <summary>
        ''' Yields "Binding-INV_TipoOperacion", and SubSetName yields "SubSet-INV_TipoOperacion".
        ''' </summary>
        Public Const BindingName As String = "Binding-" + BookName
        Public Const SubSetName As String = "SubSet-" + BookName

        ''' <summary>
        ''' Obtiene el objeto de entidad.
        ''' </summary>
        Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_TipoOperacionInfo
            Try
                ' Resolves the header table name from BookName at runtime, then selects the row
                ' whose num_doc equals the argument.
                Dim HTN As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.GetHeaderTableName(CLS_TipoOperacionDAL.BookName, CONFIG.SystemConnectionString)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", HTN, Num_Doc), CONFIG.SystemConnectionString)
                Dim objInfo As New CLS_TipoOperacionInfo

                ' When nothing matches, the new object is returned with its default values rather
                ' than Nothing.
                If ((dt IsNot Nothing) AndAlso (dt.Rows.Count > 0)) Then
                    objInfo.Id = CType(dt.Rows(0)("num_doc"), Integer)
                    objInfo.Descripcion = CType(dt.Rows(0)("Descripcion"), String)
                    ' These CType conversions throw if a column holds DBNull; the Catch writes the
                    ' error to the console and rethrows it with the method name prefixed.
                    objInfo.TipoTercero = CType(dt.Rows(0)("TipoTercero"), Integer)
                End If

                Return objInfo
            Catch ex As Exception
                Dim message As String = String.Format("CLS_TipoOperacionDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Inserta en la tabla
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_TipoOperacionInfo) As Integer
            Try
                ' A Nothing argument throws inside the Try and is rethrown with the
                ' "CLS_TipoOperacionDAL.Insert:" prefix.
                If EntityObject IsNot Nothing Then
                    Dim Fields As New List(Of CLS_FieldValues)

                    With EntityObject
                        Fields.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                        ' TipoTercero travels as a string tagged INTEGER_TYPE, so 2 is sent as
                        ' "2". num_doc is left out, and InsertinBook's return value is passed back
                        ' as num_doc.
                        Fields.Add(New CLS_FieldValues("TipoTercero", CStr(.TipoTercero), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.INTEGER_TYPE))
                    End With

                    Dim num_doc As Integer = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InsertinBook(CLS_TipoOperacionDAL.BookName, Fields, Nothing, CONFIG.SystemConnectionString)

                    Return num_doc
                Else
                    Throw New Exception("No recibí el parámetro de Tipo de Operación.")
                End If
            Catch ex As Exception
                Dim message As String = String.Format("CLS_TipoOperacionDAL.Insert: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function
        ''' <summary>
        ''' Same field mapping as the Insert above, written through ConnString instead of the system
        ''' connection; Replicate calls this overload.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_TipoOperacionInfo, ByVal ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    Dim Fields As New List(Of CLS_FieldValues)

                    With EntityObject
                        Fields.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                        Fields.Add(New CLS_FieldValues("TipoTercero", CStr(.TipoTercero), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.INTEGER_TYPE))
                    End With

                    Dim num_doc As Integer = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InsertinBook(CLS_TipoOperacionDAL.BookName, Fields, Nothing, ConnString)

                    Return num_doc
                Else
                    Throw New Exception("No recibí el parámetro de Tipo de Operación.")
                End If
            Catch ex As Exception
                Dim message As String = String.Format("CLS_TipoOperacionDAL.Insert: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function
        ''' <summary>
        ''' Actualiza la tabla
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_TipoOperacionInfo) As Integer
            Dim TipoOp As CLS_TipoOperacionInfo
            Try
                If EntityObject IsNot Nothing Then
                    TipoOp = EntityObject

                    Dim Fields As New List(Of CLS_FieldValues)

                    With EntityObject
                        ' Id appears both as the num_doc field and as the key argument to
                        ' UpdateinBook, so the two carry the same value; for example, Id 5 sends
                        ' "5" and key 5.
                        Fields.Add(New CLS_FieldValues("num_doc", CStr(.Id), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.INTEGER_TYPE))
                        Fields.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                        Fields.Add(New CLS_FieldValues("TipoTercero", CStr(.TipoTercero), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.INTEGER_TYPE))

                    End With

                    ' TipoOp is the same reference as EntityObject, and the call's result is
                    ' returned unchanged.
                    Dim result As Integer = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.UpdateinBook(CLS_TipoOperacionDAL.BookName, Fields, Nothing, TipoOp.Id, CONFIG.SystemConnectionString)

                    Return result
                Else
                    Throw New Exception("No recibí el parámetro de Tipo de Operación.")
                End If
            Catch ex As Exception
                Dim message As String = String.Format("CLS_TipoOperacionDAL.Update: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function
        ''' <summary>
        ''' Update counterpart that writes through ConnString; used by Replicate.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_TipoOperacionInfo, ByVal ConnString As String) As Integer
            Dim TipoOp As CLS_TipoOperacionInfo
            Try
                If EntityObject IsNot Nothing Then
                    TipoOp = EntityObject

                    Dim Fields As New List(Of CLS_FieldValues)

                    With EntityObject
                        Fields.Add(New CLS_FieldValues("num_doc", CStr(.Id), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.INTEGER_TYPE))
                        Fields.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                        Fields.Add(New CLS_FieldValues("TipoTercero", CStr(.TipoTercero), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.INTEGER_TYPE))
                    End With

                    Dim result As Integer = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.UpdateinBook(CLS_TipoOperacionDAL.BookName, Fields, Nothing, TipoOp.Id, ConnString)

                    Return result
                Else
                    Throw New Exception("No recibí el parámetro de Tipo de Operación.")
                End If
            Catch ex As Exception
                Dim message As String = String.Format("CLS_TipoOperacionDAL.Update: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function


        ''' <summary>
        ''' Chooses between update and insert by whether the target database already has a row with
        ''' the caller's Id, whereas the Proyectos version matches by Clave.
        ''' </summary>
        Public Function Replicate(ByVal EntityObject As CLS_TipoOperacionInfo, ByVal ConnString As String) As Integer
            Dim result As Integer = 0

            Try
                Dim HTN As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.GetHeaderTableName(CLS_TipoOperacionDAL.BookName, ConnString)
                Dim dt As DataTable
                ' Id is formatted directly into the query. If EntityObject is Nothing, the failure
                ' surfaces here and is wrapped with the Replicate prefix.
                dt = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", HTN, EntityObject.Id), ConnString)

                ' Example: if Id 4 exists on the target, row 4 is updated. If Id 4 is absent,
                ' Insert runs without sending num_doc, so the new row's number is whatever
                ' InsertinBook returns and may differ from 4.
                If ((dt IsNot Nothing) AndAlso (dt.Rows.Count > 0)) Then
                    result = Update(EntityObject, ConnString)
                Else
                    result = Insert(EntityObject, ConnString)
                End If

                ' Returns either UpdateinBook's or InsertinBook's result, so the meaning of the
                ' number depends on which branch ran.
                Return result
            Catch ex As Exception
                Dim message As String = String.Format("CLS_TipoOperacionDAL.Replicate: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function
    End Class

End Namespace

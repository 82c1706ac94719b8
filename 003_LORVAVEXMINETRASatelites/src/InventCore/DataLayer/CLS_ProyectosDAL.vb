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
    ''' Data access for the INV_Proyectos book. It reads one header row into a CLS_ProyectosInfo and
    ''' writes Clave and Descripcion through the book's insert and update routines. It can also copy
    ''' a record to another database by matching Clave, and it can empty the header table. Methods
    ''' with no connection-string argument use CONFIG.SystemConnectionString. The overloads that
    ''' take ConnString are the ones Replicate calls.
    ''' </summary>
    Public Class CLS_ProyectosDAL
        Public Const BookName As String = "INV_Proyectos"
        Public Const HeaderTableName As String = "INV_ProyectosENC"
        Public Const DetailTableName As String = "INV_ProyectosDET"
        ''' <summary>
        ''' Compile-time concatenation yields "Binding-INV_Proyectos", and SubSetName likewise
        ''' yields "SubSet-INV_Proyectos".
        ''' </summary>
        Public Const BindingName As String = "Binding-" + BookName
        Public Const SubSetName As String = "SubSet-" + BookName

        ''' <summary>
        ''' Obtiene el objeto de entidad.
        ''' </summary>
        Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_ProyectosInfo
            Try
                ' The physical header table name is resolved from BookName at runtime rather than
                ' taken from HeaderTableName, and the query then selects the row whose num_doc
                ' equals the argument.
                Dim HTN As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.GetHeaderTableName(CLS_ProyectosDAL.BookName, CONFIG.SystemConnectionString)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", HTN, Num_Doc), CONFIG.SystemConnectionString)
                Dim objInfo As New CLS_ProyectosInfo

                ' When no row matches, the freshly constructed object is returned with its
                ' untouched default values rather than Nothing.
                If ((dt IsNot Nothing) AndAlso (dt.Rows.Count > 0)) Then
                    ' These direct CType conversions throw if a column holds DBNull; the Catch
                    ' below turns that into an exception prefixed with the method name.
                    objInfo.Id = CType(dt.Rows(0)("num_doc"), Integer)
                    objInfo.Clave = CType(dt.Rows(0)("Clave"), String)
                    objInfo.Descripcion = CType(dt.Rows(0)("Descripcion"), String)

                End If

                Return objInfo
            Catch ex As Exception
                ' Any failure, including a database error, is written to the console and rethrown
                ' as a plain Exception that carries only the prefixed message, not the original
                ' exception object.
                Dim message As String = String.Format("CLS_ProyectosDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Filtro is appended verbatim after "and" as a SQL condition, so it must be a valid
        ''' boolean expression over the header table's columns. The num_doc &gt; 0 guard always
        ''' applies, and only the first returned row is read. Example: Filtro "Clave = 'A1'"
        ''' produces "Select * from &lt;table&gt; where num_doc &gt; 0 and Clave = 'A1'".
        ''' </summary>
        Public Function GetEntityObject(ByVal Filtro As String) As CLS_ProyectosInfo
            Try
                Dim HTN As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > {1} and {2}", HTN, "0", Filtro), CONFIG.SystemConnectionString)
                Dim objInfo As New CLS_ProyectosInfo

                If ((dt IsNot Nothing) AndAlso (dt.Rows.Count > 0)) Then
                    ' IIf evaluates both branches but returns only one; a DBNull num_doc maps to 0
                    ' here.
                    objInfo.Id = CInt(IIf(IsDBNull(dt.Rows(0)("num_doc")), 0, dt.Rows(0)("num_doc")))
                    objInfo.Clave = CStr(IIf(IsDBNull(dt.Rows(0)("Clave")), 0, dt.Rows(0)("Clave")))
                    objInfo.Descripcion = CStr(IIf(IsDBNull(dt.Rows(0)("Descripcion")), 0, dt.Rows(0)("Descripcion")))

                End If

                Return objInfo
            Catch ex As Exception
                Dim message As String = String.Format("CLS_ConfigGeneralInfo.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function
        ''' <summary>
        ''' Inserta en la tabla
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_ProyectosInfo) As Integer
            Try
                ' A Nothing argument throws inside the Try, so it reaches the caller with the
                ' "CLS_ProyectosDAL.Insert:" prefix added by the Catch.
                If EntityObject IsNot Nothing Then
                    Dim Fields As New List(Of CLS_FieldValues)

                    With EntityObject
                        ' Only Clave and Descripcion are sent, with num_doc left out. Whatever
                        ' InsertinBook returns is handed back to the caller as num_doc.
                        Fields.Add(New CLS_FieldValues("Clave", .Clave))
                        Fields.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                    End With

                    Dim num_doc As Integer = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InsertinBook(CLS_ProyectosDAL.BookName, Fields, Nothing, CONFIG.SystemConnectionString)

                    Return num_doc
                Else
                    Throw New Exception("No recibí el parámetro de Estatus.")
                End If
            Catch ex As Exception
                Dim message As String = String.Format("CLS_ProyectosDAL.Insert: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function
        ''' <summary>
        ''' Same field mapping as the Insert above, written against the database named by
        ''' ConnString; Replicate calls this form.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_ProyectosInfo, ByVal ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    Dim Fields As New List(Of CLS_FieldValues)

                    With EntityObject
                        Fields.Add(New CLS_FieldValues("Clave", .Clave))
                        Fields.Add(New CLS_FieldValues("Descripcion", .Descripcion))

                    End With

                    Dim num_doc As Integer = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InsertinBook(CLS_ProyectosDAL.BookName, Fields, Nothing, ConnString)

                    Return num_doc
                Else
                    Throw New Exception("No recibí el parámetro de Estatus.")
                End If
            Catch ex As Exception
                Dim message As String = String.Format("CLS_ProyectosDAL.Insert: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function
        ''' <summary>
        ''' Actualiza la tabla
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_ProyectosInfo) As Integer
            Dim Projectos As CLS_ProyectosInfo
            Try
                If EntityObject IsNot Nothing Then
                    Projectos = EntityObject

                    Dim Fields As New List(Of CLS_FieldValues)

                    With EntityObject
                        ' The Id is passed twice: once as a num_doc field tagged INTEGER_TYPE, and
                        ' once as the key argument to UpdateinBook below. For example, Id 12 is
                        ' sent as the string "12" with integer type.
                        Fields.Add(New CLS_FieldValues("num_doc", CStr(.Id), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.INTEGER_TYPE))
                        Fields.Add(New CLS_FieldValues("Clave", .Clave))
                        Fields.Add(New CLS_FieldValues("Descripcion", .Descripcion))

                    End With

                    ' Projectos is the same reference as EntityObject, so Projectos.Id equals the
                    ' Id just placed in the field list; the method returns whatever UpdateinBook
                    ' returns.
                    Dim result As Integer = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.UpdateinBook(CLS_ProyectosDAL.BookName, Fields, Nothing, Projectos.Id, CONFIG.SystemConnectionString)

                    Return result
                Else
                    Throw New Exception("No recibí el parámetro de Estatus.")
                End If
            Catch ex As Exception
                Dim message As String = String.Format("CLS_ProyectosDAL.Update: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function
        ''' <summary>
        ''' Connection-string counterpart of Update, used by Replicate so that the update lands in
        ''' the target database.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_ProyectosInfo, ByVal ConnString As String) As Integer
            Dim Projectos As CLS_ProyectosInfo
            Try
                If EntityObject IsNot Nothing Then
                    Projectos = EntityObject

                    Dim Fields As New List(Of CLS_FieldValues)

                    With EntityObject
                        Fields.Add(New CLS_FieldValues("num_doc", CStr(.Id), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.INTEGER_TYPE))
                        Fields.Add(New CLS_FieldValues("Clave", .Clave))
                        Fields.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                    End With

                    Dim result As Integer = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.UpdateinBook(CLS_ProyectosDAL.BookName, Fields, Nothing, Projectos.Id, ConnString)

                    Return result
                Else
                    Throw New Exception("No recibí el parámetro de Estatus.")
                End If
            Catch ex As Exception
                Dim message As String = String.Format("CLS_ProyectosDAL.Update: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Matches rows in the target database by Clave, not by the caller's Id, and then either
        ''' updates the matching row or inserts a new one.
        ''' </summary>
        Public Function Replicate(ByVal EntityObject As CLS_ProyectosInfo, ByVal ConnString As String) As Integer
            Dim result As Integer = 0
            Try
                Dim HTN As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.GetHeaderTableName(CLS_ProyectosDAL.BookName, ConnString)
                Dim dt As DataTable
                ' Clave is passed as a parameter, and rows with num_doc of 0 or less are ignored.
                ' If EntityObject is Nothing, reading Clave fails here and the error is rethrown
                ' with the Replicate prefix.
                dt = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and Clave = @Clave", HTN), ConnString, New Dictionary(Of String, Object) From {{"@Clave", EntityObject.Clave}})

                If ((dt IsNot Nothing) AndAlso (dt.Rows.Count > 0)) Then
                    ' The target's num_doc overwrites the caller's Id so that Update addresses the
                    ' existing row, and the passed object stays changed after return. Example: a
                    ' source Id of 3 with Clave "P01" is found on the target as num_doc 7, so Id
                    ' becomes 7 and row 7 is updated.
                    EntityObject.Id = CInt(dt.Rows(0)("num_doc"))
                    result = Update(EntityObject, ConnString)
                Else
                    ' With no match on Clave, a new row is inserted and InsertinBook's result is
                    ' returned; EntityObject.Id is left as it was.
                    result = Insert(EntityObject, ConnString)
                End If

                Return result
            Catch ex As Exception
                Dim message As String = String.Format("CLS_ProyectosDAL.Replicate: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Empties the header table, then sets fol_act to 1 on the dbconf_bloq row whose des_bloq
        ''' equals BookName. Returns 1 when both statements succeed and 0 when either one throws;
        ''' unlike the other methods, it does not rethrow.
        ''' </summary>
        Public Function Truncate() As Integer
            Dim HTN As String

            ' This lookup sits outside the Try, so a failure here propagates to the caller instead
            ' of becoming a 0 result.
            HTN = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.GetHeaderTableName(CLS_ProyectosDAL.BookName, CONFIG.SystemConnectionString)

            Try
                SqlHelper.ExecuteNonQuery(String.Format("TRUNCATE TABLE {0}", HTN), CONFIG.SystemConnectionString)
                ' Runs only after the truncate has succeeded, so if this statement fails, the
                ' table is already empty and the method still returns 0.
                SqlHelper.ExecuteNonQuery(String.Format("Update dbconf_bloq set fol_act = 1 where des_bloq = '{0}'", CLS_ProyectosDAL.BookName), CONFIG.SystemConnectionString)

                Return 1
            Catch ex As Exception
                Dim message As String = String.Format("CLS_ProyectosDAL.Update: {0}", ex.Message)
                Console.WriteLine(message)

                Return 0
            End Try
        End Function

    End Class

End Namespace

Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL.COMMON
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.GLOBAL.Security
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects

Namespace InventCore.DataLayer
''' <summary>
''' Reads and writes department records kept in the "INV_Departamentos" book, mapping each header
''' row's num_doc, Clave, Descripcion and NumeroDepto columns to CLS_DepartamentoInfo objects. Reads
''' look up the physical header table with GetHeaderTableName and run plain SELECT queries through
''' SqlHelper, while writes build lists of CLS_FieldValues and hand them to the eBOOK InsertinBook
''' and UpdateinBook functions with no detail rows. Overloads without a connection string use
''' CONFIG.SystemConnectionString, and the others target the database named by the caller. Replicate
''' ties these together by matching on Clave in the target database and then calling Update or
''' Insert there.
''' </summary>
Public Class CLS_DepartamentoDAL
    ''' <summary>
    ''' Every query and write in the class passes this book name, either to GetHeaderTableName to
    ''' get the table for the FROM clause or to the eBOOK insert and update calls.
    ''' </summary>
    Public Const BookName = "INV_Departamentos"
    Public Const HeaderTableName = "INV_DepartamentosENC"
    Public Const DetailTableName = "INV_DepartamentosDET"

    Public Const BindingName = "Binding-INV_Departamentos"
    Public Const SubSetName = "SubSet-INV_Departamentos"


    ''' <summary>
    ''' Returns an empty list, not Nothing, when the query yields no table or no rows, so callers
    ''' can iterate the result without a null check.
    ''' </summary>
    Public Function GetEntityObjects() As List(Of CLS_DepartamentoInfo)
        Dim cls_DepartamentoInfoList As List(Of CLS_DepartamentoInfo) = Nothing
        Dim oList As New List(Of CLS_DepartamentoInfo)

        Try
            Dim TableName As String = GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
            ' The num_doc > 0 condition leaves out any header row whose num_doc is zero or
            ' negative.
            Dim Query As String = String.Format("Select * from {0} where num_doc > 0 ", TableName)
            Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(Query, CONFIG.SystemConnectionString)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    For i = 0 To dt.Rows.Count - 1
                        Dim cls_DepartamentoInfo As New CLS_DepartamentoInfo()

                        ' IIf evaluates both branches, but reading a DBNull column does not throw,
                        ' so a null num_doc becomes 0 and null text columns become empty strings.
                        cls_DepartamentoInfo.Id = IIf(IsDBNull(dt.Rows(i)("num_doc")), 0, dt.Rows(i)("num_doc"))
                        cls_DepartamentoInfo.Clave = IIf(IsDBNull(dt.Rows(i)("Clave")), "", dt.Rows(i)("Clave"))
                        cls_DepartamentoInfo.Descripcion = IIf(IsDBNull(dt.Rows(i)("Descripcion")), "", dt.Rows(i)("Descripcion"))
                        cls_DepartamentoInfo.NumeroDepto = IIf(IsDBNull(dt.Rows(i)("NumeroDepto")), "", dt.Rows(i)("NumeroDepto"))


                        oList.Add(cls_DepartamentoInfo)
                    Next
                End If
            End If

            cls_DepartamentoInfoList = oList

        Catch ex As Exception
            ' Every method here handles errors the same way: it prefixes the message with the
            ' class and method name, writes it to the console and throws a new Exception. Callers
            ' receive only that message text.
            Dim Msg As String = $"CLS_DepartamentoDAL.GetEntityObjects: {ex.Message}"
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

        Return cls_DepartamentoInfoList
    End Function

    ''' <summary>
    ''' Returns only the first matching row. When nothing matches, the result is a
    ''' default-constructed CLS_DepartamentoInfo rather than Nothing, so callers must inspect its
    ''' fields to tell a hit from a miss.
    ''' </summary>
    Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_DepartamentoInfo
        Dim _cls_DepartamentoInfo As CLS_DepartamentoInfo
        Try
            Dim TableName As String = GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
            ' Num_Doc is formatted straight into the SQL text. For example, 7 produces "where
            ' num_doc = 7". Unlike the list and filter queries, this lookup has no num_doc > 0
            ' condition.
            Dim Query As String = String.Format("Select * from {0} where num_doc = {1}", TableName, Num_Doc)

            Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(Query, CONFIG.SystemConnectionString)

            Dim cls_DepartamentoInfo As New CLS_DepartamentoInfo
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    cls_DepartamentoInfo.Id = IIf(IsDBNull(dt.Rows(0)("num_doc")), 0, dt.Rows(0)("num_doc"))
                    cls_DepartamentoInfo.Clave = IIf(IsDBNull(dt.Rows(0)("Clave")), "", dt.Rows(0)("Clave"))
                    cls_DepartamentoInfo.Descripcion = IIf(IsDBNull(dt.Rows(0)("Descripcion")), "", dt.Rows(0)("Descripcion"))
                    cls_DepartamentoInfo.NumeroDepto = IIf(IsDBNull(dt.Rows(0)("NumeroDepto")), "", dt.Rows(0)("NumeroDepto"))

                End If
            End If

            _cls_DepartamentoInfo = cls_DepartamentoInfo
        Catch ex As Exception
            Dim Msg As String = $"CLS_DepartamentoDAL.GetEntityObject: {ex.Message}"
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

        Return _cls_DepartamentoInfo
    End Function

    ''' <summary>
    ''' filtro must be a complete SQL boolean expression, because it is appended after "and". For
    ''' example, "Clave = 'A1'" yields "Select * from T where num_doc &gt; 0 and Clave = 'A1'". Only
    ''' the first matching row is mapped, and a miss returns an empty object.
    ''' </summary>
    Public Function GetEntityObject(ByVal filtro As String, ByVal connString As String) As CLS_DepartamentoInfo
        Dim _cls_DepartamentoInfo As CLS_DepartamentoInfo

        Try
            Dim TableName As String = GetHeaderTableName(BookName, connString)
            Dim Query As String = String.Format("Select * from {0} where num_doc > 0 and {1}", TableName, filtro)

            Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(Query, connString)
            Dim cls_DepartamentoInfo As New CLS_DepartamentoInfo
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then

                    cls_DepartamentoInfo.Id = IIf(IsDBNull(dt.Rows(0)("num_doc")), 0, dt.Rows(0)("num_doc"))
                    cls_DepartamentoInfo.Clave = IIf(IsDBNull(dt.Rows(0)("Clave")), "", dt.Rows(0)("Clave"))
                    cls_DepartamentoInfo.Descripcion = IIf(IsDBNull(dt.Rows(0)("Descripcion")), "", dt.Rows(0)("Descripcion"))
                    cls_DepartamentoInfo.NumeroDepto = IIf(IsDBNull(dt.Rows(0)("NumeroDepto")), "", dt.Rows(0)("NumeroDepto"))

                End If
            End If

            _cls_DepartamentoInfo = cls_DepartamentoInfo

        Catch ex As Exception
            Dim Msg As String = $"CLS_DepartamentoDAL.GetEntityObject: {ex.Message}"
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

        Return _cls_DepartamentoInfo
    End Function

    ''' <summary>
    ''' Writes only the three editable header fields. num_doc is not sent, so the eBOOK layer
    ''' assigns it. Replicate treats the returned integer as the id of the new record.
    ''' </summary>
    Public Function Insert(EntityObject As CLS_DepartamentoInfo) As Integer
        Dim _Result As Integer
        Try
            If EntityObject IsNot Nothing Then
                Dim ListOfEncabezadoValues As New List(Of CLS_FieldValues)

                With EntityObject
                    ListOfEncabezadoValues.Add(New CLS_FieldValues("Clave", .Clave)) 'varchar
                    ListOfEncabezadoValues.Add(New CLS_FieldValues("Descripcion", .Descripcion)) 'varchar
                    ' NumeroDepto is tagged Numeric, so the eBOOK layer writes it as a number even
                    ' though the read methods fall back to "" for it.
                    ListOfEncabezadoValues.Add(New CLS_FieldValues("NumeroDepto", .NumeroDepto, FieldType.Numeric)) 'int
                End With
                ' Nothing is passed for the detail value list, so only a header row is written.
                _Result = eBOOK.DataLayer.Functions.InsertinBook(BookName, ListOfEncabezadoValues, Nothing, CONFIG.SystemConnectionString)
            Else
                Throw New Exception("No recibí el parámetro de Departamento.")
            End If
        Catch ex As Exception
            Dim Msg As String = $"CLS_DepartamentoDAL.Insert: {ex.Message}"
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

        Return _Result
    End Function

    ''' <summary>
    ''' Identical to the other Insert overload except that the target database comes from
    ''' ConnString. Replicate relies on this overload.
    ''' </summary>
    Public Function Insert(EntityObject As CLS_DepartamentoInfo, ConnString As String) As Integer
        Dim _Result As Integer
        Try
            If EntityObject IsNot Nothing Then
                Dim ListOfEncabezadoValues As New List(Of CLS_FieldValues)

                With EntityObject
                    ListOfEncabezadoValues.Add(New CLS_FieldValues("Clave", .Clave)) 'varchar
                    ListOfEncabezadoValues.Add(New CLS_FieldValues("Descripcion", .Descripcion)) 'varchar
                    ListOfEncabezadoValues.Add(New CLS_FieldValues("NumeroDepto", .NumeroDepto, FieldType.Numeric)) 'int
                End With
                _Result = eBOOK.DataLayer.Functions.InsertinBook(BookName, ListOfEncabezadoValues, Nothing, ConnString)
            Else
                Throw New Exception("No recibí el parámetro de Departamento.")
            End If
        Catch ex As Exception
            Dim Msg As String = $"CLS_DepartamentoDAL.Insert: {ex.Message}"
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

        Return _Result
    End Function

    Public Function Update(EntityObject As CLS_DepartamentoInfo) As Integer
        Dim _Result As Integer
        Try
            If EntityObject IsNot Nothing Then
                ' ei refers to the same object as EntityObject. Its Id both goes into the field
                ' list and identifies the row to update.
                Dim ei = EntityObject
                Dim ListOfEncabezadoValues As New List(Of CLS_FieldValues)

                With EntityObject
                    ' num_doc is sent as a string tagged IdReference, so the eBOOK layer can treat
                    ' it as the record key rather than as an ordinary value.
                    ListOfEncabezadoValues.Add(New CLS_FieldValues("num_doc", CStr(.Id), FieldType.IdReference)) 'integers
                    ListOfEncabezadoValues.Add(New CLS_FieldValues("Clave", .Clave)) 'varchar
                    ListOfEncabezadoValues.Add(New CLS_FieldValues("Descripcion", .Descripcion)) 'varchar
                    ListOfEncabezadoValues.Add(New CLS_FieldValues("NumeroDepto", .NumeroDepto, FieldType.Numeric)) 'int
                End With

                _Result = eBOOK.DataLayer.Functions.UpdateinBook(BookName, ListOfEncabezadoValues, Nothing, ei.Id, CONFIG.SystemConnectionString)
            Else
                Throw New Exception("No recibí el parámetro de Departamento.")
            End If
        Catch ex As Exception
            Dim Msg As String = $"CLS_DepartamentoDAL.Update: {ex.Message}"
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

        Return _Result
    End Function

    ''' <summary>
    ''' Same field list as the other Update overload, written to the database named by ConnString.
    ''' Replicate calls this overload and ignores its return value.
    ''' </summary>
    Public Function Update(EntityObject As CLS_DepartamentoInfo, ConnString As String) As Integer
        Dim _Result As Integer
        Try
            If EntityObject IsNot Nothing Then
                Dim ei = EntityObject
                Dim ListOfEncabezadoValues As New List(Of CLS_FieldValues)

                With EntityObject
                    ListOfEncabezadoValues.Add(New CLS_FieldValues("num_doc", CStr(.Id), FieldType.IdReference)) 'integers
                    ListOfEncabezadoValues.Add(New CLS_FieldValues("Clave", .Clave)) 'varchar
                    ListOfEncabezadoValues.Add(New CLS_FieldValues("Descripcion", .Descripcion)) 'varchar
                    ListOfEncabezadoValues.Add(New CLS_FieldValues("NumeroDepto", .NumeroDepto, FieldType.Numeric)) 'int
                End With

                _Result = eBOOK.DataLayer.Functions.UpdateinBook(BookName, ListOfEncabezadoValues, Nothing, ei.Id, ConnString)
            Else
                Throw New Exception("No recibí el parámetro de Departamento.")
            End If
        Catch ex As Exception
            Dim Msg As String = $"CLS_DepartamentoDAL.Update: {ex.Message}"
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

        Return _Result
    End Function

    ''' <summary>
    ''' Upserts a department into another database, using Clave as the natural key. A Nothing
    ''' EntityObject throws a NullReferenceException on the Clave access, which the Catch block
    ''' wraps like any other error.
    ''' </summary>
    Public Function Replicate(ByVal EntityObject As CLS_DepartamentoInfo, ByVal ConnString As String) As Integer
        Dim _result As Integer
        Dim resultId = 0
        Try

            Dim TableName As String = GetHeaderTableName(BookName, ConnString)
            ' A null Clave is matched as ''. Doubling the quotes keeps a value like O'Neil inside
            ' the literal: it becomes 'O''Neil'. This lookup does not apply the num_doc > 0
            ' condition.
            Dim Query As String = String.Format("Select * from {0} where {1} = '{2}'", TableName, "Clave", If(EntityObject.Clave, "").Replace("'", "''"))

            Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(Query, ConnString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' Overwrites the caller's Id with the target database's num_doc before updating.
                ' The passed-in object therefore comes back carrying the remote id. For example, a
                ' local record with Id 3 whose Clave matches remote row 12 leaves the object with
                ' Id 12.
                EntityObject.Id = CInt(dt.Rows(0)("num_doc"))
                Update(EntityObject, ConnString)
                resultId = EntityObject.Id
            Else
                ' When no row has this Clave, the value returned by Insert becomes the result.
                ' Either way, the caller receives the id of the record in the target database.
                resultId = Insert(EntityObject, ConnString)
            End If

            _result = resultId
        Catch ex As Exception
            Dim Msg As String = $"CLS_DepartamentoDAL.Replicate: {ex.Message}"
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

        Return _result
    End Function
End Class
End Namespace

' Reads and writes article-group documents, each a header row plus detail rows, in a book whose
' physical table names are looked up at run time. GetEntityObject resolves both table names from
' BookName, loads the header by num_doc, then loads detail rows keyed by the loaded Id into
' Detalle. Insert and Update turn the entity into one field/value list for the header and one list
' per detail row, and hand them to InsertinBook or UpdateinBook. Replicate looks up the group by
' Clave in a given database and then calls the ConnString overload of Update or Insert. Each
' method logs failures to the console and rethrows them as a plain Exception with a
' method-prefixed message.
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.MINETRA.Satelites.InventCore
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.MasterDB
Imports LORVAVEX.MINETRA.CoreFoundation

Namespace InventCore.DataLayer
Public Class CLS_GrupoArticuloDAL
    ''' <summary>
    ''' BookName is the key every method in this class passes to the table-name lookups and to
    ''' InsertinBook/UpdateinBook; the queries here use the looked-up names, not HeaderTableName or
    ''' DetailTableName.
    ''' </summary>
    Public Const BookName As String = "INV_Grupos"
    Public Const HeaderTableName As String = "INV_GruposENC"
    Public Const DetailTableName As String = "INV_GruposDET"
    Public Const BindingName As String = "Binding-INV_Grupos"
    Public Const SubSetName As String = "SubSet-INV_Grupos"

    ''' <summary>
    ''' Esta función puebla el objeto CLS_GrupoArticuloInfo de la BD de Grupos de Artículos
    ''' </summary>
    ''' <param name="Num_Doc">Identificador del documento a consultar</param>
    ''' <returns>Objeto de tipo CLS_GrupoArticuloInfo</returns>
    ''' <remarks>Requiere del uso de la función GetHeaderTableName del módulo 
    ''' LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer</remarks>
    Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_GrupoArticuloInfo
        Dim strQuery As String
        Dim HeaderTable As String
        Dim DetailTable As String
        Dim dt As DataTable
        Dim GrupoArticuloInfo As CLS_GrupoArticuloInfo
        Dim GrupoArticuloDETInfo As CLS_GrupoArticuloDETInfo
        Try
            ' Both table names are resolved from BookName on the system connection on every call,
            ' and the two queries below are built from whatever names come back.
            HeaderTable = GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
            DetailTable = GetDetailTableName(BookName, CONFIG.SystemConnectionString)

            ' Num_Doc is an Integer, so only a numeric literal is formatted into the SQL; for
            ' example, 12 gives "Select * from <header> where num_doc = 12".
            strQuery = String.Format("Select * from {0} where num_doc = {1}", HeaderTable, Num_Doc)
            dt = SqlHelper.ExecuteDatatable(strQuery, CONFIG.SystemConnectionString)
            ' The entity is created before the row check, so when no header row matches, an
            ' unfilled CLS_GrupoArticuloInfo is returned rather than Nothing; callers cannot
            ' detect a missing group with a null test.
            GrupoArticuloInfo = New CLS_GrupoArticuloInfo
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                With GrupoArticuloInfo
                    .Id = dt.Rows(0).Item("num_doc")
                    ' A DBNull in Tipo or in any of the four Cve*36 columns becomes 0 through IIf;
                    ' num_doc, Clave and Descripcion are read with no DBNull check.
                    .Tipo = IIf(IsDBNull(dt.Rows(0).Item("Tipo")), 0, dt.Rows(0).Item("Tipo"))
                    .Clave = dt.Rows(0).Item("Clave")
                    .Descripcion = dt.Rows(0).Item("Descripcion")
                    .CveCon36 = IIf(IsDBNull(dt.Rows(0).Item("CveCon36")), 0, dt.Rows(0).Item("CveCon36"))
                    .CveGas36 = IIf(IsDBNull(dt.Rows(0).Item("CveGas36")), 0, dt.Rows(0).Item("CveGas36"))
                    .CveIng36 = IIf(IsDBNull(dt.Rows(0).Item("CveIng36")), 0, dt.Rows(0).Item("CveIng36"))
                    .CveCos36 = IIf(IsDBNull(dt.Rows(0).Item("CveCos36")), 0, dt.Rows(0).Item("CveCos36"))
                End With
            End If
            ' The detail filter uses the Id loaded from the header, not the Num_Doc argument, and
            ' the num_doc>0 condition means an Id of 0 or less matches no detail rows.
            dt = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0) and (num_doc={1})", DetailTable, GrupoArticuloInfo.Id), _
                                        CONFIG.SystemConnectionString)
            Dim lstDepartamento As New List(Of CLS_GrupoArticuloDETInfo)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ' Each detail row becomes one CLS_GrupoArticuloDETInfo appended to Detalle in the
                ' order the query returns them, since there is no ORDER BY. idDet is read without
                ' a null guard, CveDepto defaults to 0 when null, and Departamento and
                ' CuentaContable default to empty strings.
                For Each dRow In dt.Rows
                    GrupoArticuloDETInfo = New CLS_GrupoArticuloDETInfo
                    GrupoArticuloDETInfo.Id = dRow("idDet")
                    GrupoArticuloDETInfo.CveDepto = IIf(IsDBNull(dRow("CveDepto")), 0, dRow("CveDepto"))
                    GrupoArticuloDETInfo.Departamento = IIf(IsDBNull(dRow("Departamento")), "", dRow("Departamento"))
                    GrupoArticuloDETInfo.CuentaContable = IIf(IsDBNull(dRow("CuentaContable")), "", dRow("CuentaContable"))

                    GrupoArticuloInfo.Detalle.Add(GrupoArticuloDETInfo)

                Next

            End If
            Return GrupoArticuloInfo

        Catch ex As Exception
            ' Every Catch in this class writes the message to the console and throws a new plain
            ' Exception prefixed with a method label, so the original exception is not kept as
            ' InnerException and its type is lost to callers.
            Dim msg As String = String.Format("CLS_GurpoArticuloDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function
    ''' <summary>
    ''' Esta función inserta un registro en la BD de Grupos de Artículos a traves del objeto CLS_GrupoArticuloInfo
    ''' </summary>
    ''' <param name="EntityObject">Objeto de tipo CLS_GrupoArticuloInfo</param>
    ''' <returns>Entero : 0 si se pudo insertar, diferente de 0 para algún error</returns>
    ''' <remarks>Requiere del uso de la función InsertinBook del módulo CoreFoundation.eBOOK.DataLayer</remarks>
    Public Function Insert(ByVal EntityObject As CLS_GrupoArticuloInfo) As Integer
        Try
            ' A Nothing entity is rejected by a throw inside the Try, so it passes through the
            ' Catch and reaches the caller as "CLS_GurpoArticuloDAL.Insert: No recibí el parámetro
            ' del Grupo.".
            If Not EntityObject Is Nothing Then
                Dim HeaderFields As New List(Of CLS_FieldValues)
                Dim DetailsFields As List(Of List(Of CLS_FieldValues))
                Dim rowsFields As List(Of CLS_FieldValues)


                With EntityObject
                    ' The header list leaves out num_doc, so the new document number is left to
                    ' InsertinBook. Tipo is tagged as an integer and the four Cve*36 values as
                    ' strings, although GetEntityObject fills them with 0 when they are null.
                    HeaderFields.Add(New CLS_FieldValues("Tipo", .Tipo, ModEnums.FieldType.FieldTypeInteger))
                    HeaderFields.Add(New CLS_FieldValues("Clave", .Clave, ModEnums.FieldType.FieldTypeString))
                    HeaderFields.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.FieldTypeString))
                    HeaderFields.Add(New CLS_FieldValues("CveCon36", .CveCon36, ModEnums.FieldType.FieldTypeString))
                    HeaderFields.Add(New CLS_FieldValues("CveGas36", .CveGas36, ModEnums.FieldType.FieldTypeString))
                    HeaderFields.Add(New CLS_FieldValues("CveIng36", .CveIng36, ModEnums.FieldType.FieldTypeString))
                    HeaderFields.Add(New CLS_FieldValues("CveCos36", .CveCos36, ModEnums.FieldType.FieldTypeString))
                End With
                ' DetailsFields holds one field list per detail row, in Detalle order. An empty
                ' Detalle sends an empty outer list, so only header fields go to InsertinBook.
                ' Each row carries CveDepto, Departamento and CuentaContable but not the row's Id.
                DetailsFields = New List(Of List(Of CLS_FieldValues))
                For Each GrupoArticuloDETInfo In EntityObject.Detalle

                    rowsFields = New List(Of CLS_FieldValues)
                    With GrupoArticuloDETInfo
                        rowsFields.Add(New CLS_FieldValues("CveDepto", .CveDepto, ModEnums.FieldType.FieldTypeString))
                        rowsFields.Add(New CLS_FieldValues("Departamento", .Departamento, ModEnums.FieldType.FieldTypeString))
                        rowsFields.Add(New CLS_FieldValues("CuentaContable", .CuentaContable, ModEnums.FieldType.FieldTypeString))
                    End With
                    DetailsFields.Add(rowsFields)
                Next
                ' The system connection is both where InsertinBook finds the book and where the
                ' row is written.
                Return InsertinBook(BookName, HeaderFields, DetailsFields, CONFIG.SystemConnectionString)

            Else
                Throw New Exception("No recibí el parámetro del Grupo.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_GurpoArticuloDAL.Insert: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function
    ''' <summary>
    ''' Esta función inserta un registro en la BD de Grupos de Artículos a traves del objeto CLS_GrupoArticuloInfo en el String de Conexión indicado
    ''' </summary>
    ''' <param name="EntityObject">Objeto de tipo CLS_GrupoArticuloInfo</param>
    ''' <param name="ConnString">Cadena de conexión a la BD</param>
    ''' <returns>Entero : 0 si se pudo insertar, diferente de 0 para algún error</returns>
    ''' <remarks>Requiere del uso de la función InsertinBook del módulo CoreFoundation.eBOOK.DataLayer</remarks>
    Public Function Insert(ByVal EntityObject As CLS_GrupoArticuloInfo, ByVal ConnString As String) As Integer
        ' This overload builds the same header and detail lists as the Insert above, but writes
        ' through ConnString; Replicate uses it when Clave is not found in the target database. A
        ' Nothing entity is reported with a different message, naming Departamento.
        Try
            If Not EntityObject Is Nothing Then
                Dim HeaderFields As New List(Of CLS_FieldValues)
                Dim DetailsFields As List(Of List(Of CLS_FieldValues))
                Dim rowsFields As List(Of CLS_FieldValues)


                With EntityObject
                    HeaderFields.Add(New CLS_FieldValues("Tipo", .Tipo, ModEnums.FieldType.FieldTypeInteger))
                    HeaderFields.Add(New CLS_FieldValues("Clave", .Clave, ModEnums.FieldType.FieldTypeString))
                    HeaderFields.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.FieldTypeString))
                    HeaderFields.Add(New CLS_FieldValues("CveCon36", .CveCon36, ModEnums.FieldType.FieldTypeString))
                    HeaderFields.Add(New CLS_FieldValues("CveGas36", .CveGas36, ModEnums.FieldType.FieldTypeString))
                    HeaderFields.Add(New CLS_FieldValues("CveIng36", .CveIng36, ModEnums.FieldType.FieldTypeString))
                    HeaderFields.Add(New CLS_FieldValues("CveCos36", .CveCos36, ModEnums.FieldType.FieldTypeString))
                End With
                DetailsFields = New List(Of List(Of CLS_FieldValues))
                For Each GrupoArticuloDETInfo In EntityObject.Detalle

                    rowsFields = New List(Of CLS_FieldValues)
                    With GrupoArticuloDETInfo
                        rowsFields.Add(New CLS_FieldValues("CveDepto", .CveDepto, ModEnums.FieldType.FieldTypeString))
                        rowsFields.Add(New CLS_FieldValues("Departamento", .Departamento, ModEnums.FieldType.FieldTypeString))
                        rowsFields.Add(New CLS_FieldValues("CuentaContable", .CuentaContable, ModEnums.FieldType.FieldTypeString))
                    End With
                    DetailsFields.Add(rowsFields)
                Next
                ' Unlike the one-argument overload, the connection passed to InsertinBook here is
                ' ConnString, so the book is resolved and written in that database.
                Return InsertinBook(BookName, HeaderFields, DetailsFields, ConnString)

            Else
                Throw New Exception("No recibí el parámetro de Departamento.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_GurpoArticuloDAL.Insert: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function
    ''' <summary>
    ''' Esta función actualiza un Grupo de Artículos en la BD. del grupo de artículos en el string de conexión general
    ''' </summary>
    ''' <param name="EntityObject">Objeto de tipo CLS_GrupoArticuloInfo</param>
    ''' <returns>Entero : 0 si se pudo actualizar, diferente de 0 para algún error</returns>
    ''' <remarks>Requiere del uso de la función UpdateinBook del módulo CoreFoundation.eBOOK.DataLayer</remarks>
    Public Function Update(ByVal EntityObject As CLS_GrupoArticuloInfo) As Integer
        Try
            If Not EntityObject Is Nothing Then
                With EntityObject
                    Dim HeaderFields As New List(Of CLS_FieldValues)
                    Dim DetailsFields As List(Of List(Of CLS_FieldValues))
                    Dim rowsFields As List(Of CLS_FieldValues)


                    With EntityObject
                        ' Unlike Insert, the header list starts with num_doc, and .Id is also
                        ' passed to UpdateinBook as the document key. Id must therefore already
                        ' identify a stored document, as it does after GetEntityObject or the
                        ' Clave lookup in Replicate.
                        HeaderFields.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.FieldTypeInteger))
                        HeaderFields.Add(New CLS_FieldValues("Tipo", .Tipo, ModEnums.FieldType.FieldTypeInteger))
                        HeaderFields.Add(New CLS_FieldValues("Clave", .Clave, ModEnums.FieldType.FieldTypeString))
                        HeaderFields.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.FieldTypeString))
                        HeaderFields.Add(New CLS_FieldValues("CveCon36", .CveCon36, ModEnums.FieldType.FieldTypeString))
                        HeaderFields.Add(New CLS_FieldValues("CveGas36", .CveGas36, ModEnums.FieldType.FieldTypeString))
                        HeaderFields.Add(New CLS_FieldValues("CveIng36", .CveIng36, ModEnums.FieldType.FieldTypeString))
                        HeaderFields.Add(New CLS_FieldValues("CveCos36", .CveCos36, ModEnums.FieldType.FieldTypeString))
                    End With
                    ' The detail rows are sent with the same three fields as in Insert and without
                    ' their Id, so how they are matched to stored rows is left to UpdateinBook.
                    DetailsFields = New List(Of List(Of CLS_FieldValues))
                    For Each GrupoArticuloDETInfo In EntityObject.Detalle

                        rowsFields = New List(Of CLS_FieldValues)
                        With GrupoArticuloDETInfo
                            rowsFields.Add(New CLS_FieldValues("CveDepto", .CveDepto, ModEnums.FieldType.FieldTypeString))
                            rowsFields.Add(New CLS_FieldValues("Departamento", .Departamento, ModEnums.FieldType.FieldTypeString))
                            rowsFields.Add(New CLS_FieldValues("CuentaContable", .CuentaContable, ModEnums.FieldType.FieldTypeString))
                        End With
                        DetailsFields.Add(rowsFields)
                    Next
                    ' .Id here is read through the outer With EntityObject, which is still open at
                    ' this point.
                    Return UpdateinBook(BookName, HeaderFields, DetailsFields, .Id, CONFIG.SystemConnectionString)
                End With
            Else
                Throw New Exception("No recibí el parámetro del Grupo.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_GurpoArticuloDAL.Update: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function
    ''' <summary>
    ''' Esta función actualiza un Grupo de Artículos en la BD.  en el string de conexión indicado
    ''' </summary>
    ''' <param name="EntityObject">Objeto de tipo CLS_GrupoArticuloInfo</param>
    ''' <param name="ConnString">Cadena de conexión a la BD</param>
    ''' <returns>Entero : 0 si se pudo actualizar, diferente de 0 para algún error</returns>
    ''' <remarks>Requiere del uso de la función UpdateinBook del módulo CoreFoundation.eBOOK.DataLayer</remarks>
    Public Function Update(ByVal EntityObject As CLS_GrupoArticuloInfo, ByVal ConnString As String) As Integer
        ' This overload builds the same header and detail lists as the Update above, but writes
        ' through ConnString; Replicate calls it after copying num_doc from the target database
        ' into EntityObject.Id.
        Try
            If Not EntityObject Is Nothing Then
                With EntityObject
                    Dim HeaderFields As New List(Of CLS_FieldValues)
                    Dim DetailsFields As List(Of List(Of CLS_FieldValues))
                    Dim rowsFields As List(Of CLS_FieldValues)


                    With EntityObject
                        HeaderFields.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.FieldTypeInteger))
                        HeaderFields.Add(New CLS_FieldValues("Tipo", .Tipo, ModEnums.FieldType.FieldTypeInteger))
                        HeaderFields.Add(New CLS_FieldValues("Clave", .Clave, ModEnums.FieldType.FieldTypeString))
                        HeaderFields.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.FieldTypeString))
                        HeaderFields.Add(New CLS_FieldValues("CveCon36", .CveCon36, ModEnums.FieldType.FieldTypeString))
                        HeaderFields.Add(New CLS_FieldValues("CveGas36", .CveGas36, ModEnums.FieldType.FieldTypeString))
                        HeaderFields.Add(New CLS_FieldValues("CveIng36", .CveIng36, ModEnums.FieldType.FieldTypeString))
                        HeaderFields.Add(New CLS_FieldValues("CveCos36", .CveCos36, ModEnums.FieldType.FieldTypeString))
                    End With
                    DetailsFields = New List(Of List(Of CLS_FieldValues))
                    For Each GrupoArticuloDETInfo In EntityObject.Detalle

                        rowsFields = New List(Of CLS_FieldValues)
                        With GrupoArticuloDETInfo
                            rowsFields.Add(New CLS_FieldValues("CveDepto", .CveDepto, ModEnums.FieldType.FieldTypeString))
                            rowsFields.Add(New CLS_FieldValues("Departamento", .Departamento, ModEnums.FieldType.FieldTypeString))
                            rowsFields.Add(New CLS_FieldValues("CuentaContable", .CuentaContable, ModEnums.FieldType.FieldTypeString))
                        End With
                        DetailsFields.Add(rowsFields)
                    Next
                    ' Both the book lookup and the update use ConnString, so the key .Id must be
                    ' the num_doc from that same database.
                    Return UpdateinBook(BookName, HeaderFields, DetailsFields, .Id, ConnString)
                End With
            Else
                Throw New Exception("No recibí el parámetro del Grupo.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_GurpoArticuloDAL.Update: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function
    ''' <summary>
    ''' Esta función replica en una BD de Grupos de Artículos el registro indicado.
    ''' </summary>
    ''' <param name="EntityObject">Objeto de tipo CLS_GrupoArticuloInfo</param>
    ''' <param name="ConnString">Conexión a la base de datos.</param>
    ''' <returns>Entero : 0 si se pudo insertar, diferente de 0 para algún error</returns>
    Public Function Replicate(ByVal EntityObject As CLS_GrupoArticuloInfo, ByVal ConnString As String) As Integer
        Dim fResult As Integer
        ' ldocumentID receives whatever integer Update or Insert returns, not necessarily a
        ' document id.
        Dim ldocumentID As Integer = 0
        Try
            Dim HeaderTable As String

            ' The header table name is resolved against ConnString, so the lookup uses the target
            ' database's own table name for this book, not the system database's.
            HeaderTable = GetHeaderTableName(BookName, ConnString)

            ' Matching is by Clave, not num_doc. Single quotes are doubled to keep the value
            ' inside the SQL literal, so O'Neil becomes 'O''Neil'. EntityObject has no null check
            ' here, so Nothing fails on .Clave and comes out of the Catch with the Replicate
            ' prefix.
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where {1} = '{2}'", HeaderTable, "Clave", Replace(EntityObject.Clave, "'", "''")),
                                             ConnString)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ' Only the first row with the same Clave is used. Its num_doc overwrites
                ' EntityObject.Id, so the caller's object afterwards holds the target database's
                ' id instead of the source's.
                EntityObject.Id = dt.Rows(0).Item("num_doc")
                ' The integer results of Update and Insert are passed on as the result.
                ldocumentID = Update(EntityObject, ConnString)
            Else
                ' With no matching Clave, the group is inserted as a new document, and the
                ' incoming EntityObject.Id is ignored because Insert never sends num_doc.
                ldocumentID = Insert(EntityObject, ConnString)
            End If
            ' The result code from Update or Insert is passed through unchanged.
            fResult = ldocumentID

        Catch ex As Exception
            Dim msg As String = String.Format("CLS_GurpoArticuloDAL.Replicate: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        ' The Catch always rethrows, so this Return runs only when no exception occurred, and
        ' fResult then always holds the value from Update or Insert.
        Return fResult
    End Function
End Class
End Namespace

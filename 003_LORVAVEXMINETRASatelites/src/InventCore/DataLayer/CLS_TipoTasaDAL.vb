Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL


Namespace InventCore.DataLayer
''' <summary>
''' Reads and writes rate records held in the eBOOK book named by BookName. Each public method
''' either queries the book's header table through SqlHelper or passes a field list to the eBOOK
''' InsertinBook or UpdateinBook helpers. Each method catches any exception, prints it to the
''' console and throws a new Exception whose message starts with the method name, so callers get
''' only the message text and not the original exception object.
''' </summary>
Public Class CLS_TipoTasaDAL

#Region "Constantes de Nombres"

    ''' <summary>
    ''' Book key passed to GetHeaderTableName, InsertinBook and UpdateinBook in every method here;
    ''' the queries use the table name returned at run time by GetHeaderTableName, not the
    ''' HeaderTableName constant.
    ''' </summary>
    Public Const BookName As String = "INV_TipoTasa"
    Public Const HeaderTableName As String = "INV_TipoTasaENC"
    Public Const DetailTableName As String = "INV_TipoTasaDET"

    Public Const BindingName As String = "Binding-INV_TipoTasa"
    Public Const SubSetName As String = "SubSet-INV_TipoTasa"


#End Region

#Region "Propiedades"

    ''' <summary>
    ''' Loads one rate by document number from the system database. The number is formatted straight
    ''' into the SQL text, so 5 gives a query ending in "where num_doc = 5". If no row matches, the
    ''' newly constructed entity is returned unchanged rather than Nothing.
    ''' </summary>
    Public Function GetEntityObject(ByVal Num_Doc As Integer) As Entityobjects.CLS_TipoTasaInfo

        Try
            Dim HTName As String = Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", HTName, Num_Doc), CONFIG.SystemConnectionString)
            Dim et As New Entityobjects.CLS_TipoTasaInfo()

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' Only the first row is read; DBNull columns become 0 or an empty string, and the
                ' Object that IIf returns is converted to the property type on assignment.
                et.Id = IIf(IsDBNull(dt.Rows(0).Item("num_doc")), 0, dt.Rows(0).Item("num_doc"))
                et.Descripcion = IIf(IsDBNull(dt.Rows(0).Item("Descripcion")), "", dt.Rows(0).Item("Descripcion"))
                et.Tasa = IIf(IsDBNull(dt.Rows(0).Item("Tasa")), 0, dt.Rows(0).Item("Tasa"))
            End If

            Return et
        Catch ex As System.Exception
            Dim strError As String = $"CLS_TipoTasaDAL.GetEntityObject: {ex.Message}"
            Console.WriteLine(strError)
            Throw New System.Exception(strError)
        End Try

    End Function


    ''' <summary>
    ''' Loads the first rate that has a positive document number and also matches Filtro, which is
    ''' appended verbatim as SQL: Filtro "Tasa = 16" yields "where num_doc &gt; 0 and Tasa = 16".
    ''' The query has no ORDER BY, so when several rows match, the database decides which one comes
    ''' first.
    ''' </summary>
    Public Function GetEntityObject(ByVal Filtro As String) As Entityobjects.CLS_TipoTasaInfo
        Try
            Dim HTName As String = Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > {1} and {2}", HTName, "0", Filtro), CONFIG.SystemConnectionString)
            Dim et As New Entityobjects.CLS_TipoTasaInfo()

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                et.Id = IIf(IsDBNull(dt.Rows(0).Item("num_doc")), 0, dt.Rows(0).Item("num_doc"))
                et.Descripcion = IIf(IsDBNull(dt.Rows(0).Item("Descripcion")), "", dt.Rows(0).Item("Descripcion"))
                et.Tasa = IIf(IsDBNull(dt.Rows(0).Item("Tasa")), 0, dt.Rows(0).Item("Tasa"))
            End If
            Return et

        Catch ex As Exception
            Dim strError As String = $"CLS_ConfigGeneralInfo.GetEntityObject: {ex.Message}"
            Console.WriteLine(strError)
            Throw New System.Exception(strError)
        End Try
    End Function

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Adds a rate to the system database and returns the integer from InsertinBook. Only
    ''' Descripcion and Tasa are sent; the entity's Id is not passed.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As Entityobjects.CLS_TipoTasaInfo) As Integer
        Try

            If EntityObject IsNot Nothing Then

                Dim lsFields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                With EntityObject

                    lsFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Text))
                    lsFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Tasa", .Tasa, ModEnums.FieldType.Numeric))

                End With

                Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, lsFields, Nothing, CONFIG.SystemConnectionString)

            Else
                ' Thrown inside the Try, so it is caught below and reaches the caller as
                ' "CLS_TipoTasaDAL.Insert: No recibí el parámetro de Tipo de Tasa."
                Throw New System.Exception("No recibí el parámetro de Tipo de Tasa.")
            End If

        Catch ex As Exception
            Dim strError As String = $"CLS_TipoTasaDAL.Insert: {ex.Message}"
            Console.WriteLine(strError)
            Throw New System.Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Same as the single-argument Insert, but it writes to the database given by ConnString;
    ''' Replicate calls this overload.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As Entityobjects.CLS_TipoTasaInfo, ByVal ConnString As String) As Integer
        Try

            If EntityObject IsNot Nothing Then

                Dim lsFields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                With EntityObject

                    lsFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Text))
                    lsFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Tasa", .Tasa, ModEnums.FieldType.Numeric))

                End With

                Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, lsFields, Nothing, ConnString)

            Else
                Throw New System.Exception("No recibí el parámetro de Tipo de Tasa.")
            End If

        Catch ex As Exception
            Dim strError As String = $"CLS_TipoTasaDAL.Insert: {ex.Message}"
            Console.WriteLine(strError)
            Throw New System.Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Saves changes to an existing rate in the system database. Id is sent both as the num_doc
    ''' field and as the separate key argument to UpdateinBook, so the entity must carry the
    ''' document number of the record to change.
    ''' </summary>
    Public Function Update(ByVal EntityObject As Entityobjects.CLS_TipoTasaInfo) As Integer
        Try

            If EntityObject IsNot Nothing Then

                With EntityObject
                    Dim lsFields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                    With EntityObject
                        lsFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.Numeric))
                        lsFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Text))
                        lsFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Tasa", .Tasa, ModEnums.FieldType.Numeric))
                    End With

                    Return Functions.UpdateinBook(BookName, lsFields, Nothing, .Id, CONFIG.SystemConnectionString)
                End With
            Else
                Throw New System.Exception("No recibí el parámetro de Tipo de Tasa.")
            End If

        Catch ex As Exception
            Dim strError As String = $"CLS_TipoTasaDAL.Update: {ex.Message}"
            Console.WriteLine(strError)
            Throw New System.Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Connection-string version of Update, which Replicate calls when the record already exists in
    ''' the target database.
    ''' </summary>
    Public Function Update(ByVal EntityObject As Entityobjects.CLS_TipoTasaInfo, ByVal ConnString As String) As Integer
        Try

            If EntityObject IsNot Nothing Then

                With EntityObject
                    Dim lsFields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                    With EntityObject
                        lsFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.Numeric))
                        lsFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Text))
                        lsFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Tasa", .Tasa, ModEnums.FieldType.Numeric))
                    End With

                    Return Functions.UpdateinBook(BookName, lsFields, Nothing, .Id, ConnString)
                End With
            Else
                Throw New System.Exception("No recibí el parámetro de Tipo de Tasa.")
            End If

        Catch ex As Exception
            Dim strError As String = $"CLS_TipoTasaDAL.Update: {ex.Message}"
            Console.WriteLine(strError)
            Throw New System.Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Copies a rate into the database given by ConnString. It looks up EntityObject.Id in that
    ''' database's header table, updates if a row exists and inserts otherwise. For Id 7, a target
    ''' that holds num_doc 7 gets Update(EntityObject, ConnString), and a target without it gets
    ''' Insert, which does not send the Id.
    ''' </summary>
    Public Function Replicate(ByVal EntityObject As Entityobjects.CLS_TipoTasaInfo, ByVal ConnString As String) As Integer
        Dim result As Integer = 0

        Try
            ' The header table name is resolved on the target connection, because the existence
            ' check must run against the database being written.
            Dim HTName As String = Functions.GetHeaderTableName(BookName, ConnString)
            ' If EntityObject is Nothing, reading Id fails here, and the error is rethrown below
            ' with the Replicate prefix.
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", HTName, EntityObject.Id), ConnString)

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                result = Me.Update(EntityObject, ConnString)
            Else
                result = Me.Insert(EntityObject, ConnString)
            End If

            Return result
        Catch ex As System.Exception
            Dim strError As String = $"CLS_TipoTasaDAL.Replicate: {ex.Message}"
            Console.WriteLine(strError)
            Throw New System.Exception(strError)
        End Try

    End Function

#End Region

End Class
End Namespace

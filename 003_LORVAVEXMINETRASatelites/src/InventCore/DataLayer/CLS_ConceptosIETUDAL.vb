' Reads and writes records of the INV_ConceptosIETU book through the num_doc and Descripcion
' fields. Reads query the header table whose name is resolved at runtime through
' Functions.GetHeaderTableName. Writes go through Functions.InsertinBook and UpdateinBook with a
' field list and no detail rows. Insert and Update each have one overload for the system
' connection and one taking a connection string. Replicate uses the connection-string overloads to
' update the record in another database when its num_doc is already there, or insert it otherwise.
' Errors are logged to the console and rethrown with the class and method name prefixed.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Mod_Managers
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace InventCore.DataLayer
Public Class CLS_ConceptosIETUDAL
    ''' <summary>
    ''' The shown methods pass BookName to Functions, and the header table they query is resolved
    ''' from it rather than taken from HeaderTableName.
    ''' </summary>
    Public Const BookName As String = "INV_ConceptosIETU"
    Public Const HeaderTableName As String = "INV_ConceptosIETUENC"
    Public Const DetailTableName As String = "INV_ConceptosIETUDET"

    Public Const BindingName As String = "Binding-INV_ConceptosIETU"
    Public Const SubSetName As String = "SubSet-INV_ConceptosIETU"

    ''' <summary>
    ''' Returns a new, unfilled object when no row matches, never Nothing, so absence has to be
    ''' detected from the object's fields. When several rows match, only the first is read.
    ''' </summary>
    Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_ConceptosIETUInfo
        Try
            Dim NameHeaderTable As String = Functions.GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            ' Num_Doc is an Integer, so the formatted WHERE clause can only hold a number.
            Dim Ds As DataTable = SqlHelper.ExecuteDatatable(
                                String.Format("Select * from {0} where num_doc = {1}",
                                               NameHeaderTable,
                                               Num_Doc),
                                               PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            ''---------------------------------------------------------------------------
            ''Creo un nuevo objeto con la informacion
            Dim EntityObject As New CLS_ConceptosIETUInfo
            If Not Ds Is Nothing AndAlso Ds.Rows.Count > 0 Then
                With EntityObject
                    .Id = CInt(Ds.Rows(0)("num_doc"))
                    .Descripcion = CStr(Ds.Rows(0)("Descripcion"))
                End With
            End If
            Return EntityObject
        Catch ex As Exception
            Dim Texto As String = String.Format("CLS_ConceptosIETUDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(Texto)
            Throw New Exception(Texto)
        End Try
    End Function

    ''' <summary>
    ''' Sends only Descripcion, with num_doc left out of the field list. The return value is
    ''' whatever InsertinBook gives back.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As CLS_ConceptosIETUInfo) As Integer
        Try
            If Not EntityObject Is Nothing Then
                Dim _FieldValue As New List(Of CLS_FieldValues)
                With EntityObject
                    _FieldValue.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Text))
                End With

                Return Functions.InsertinBook(BookName, _FieldValue, Nothing, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Else
                ' This exception is caught by the method's own Catch. Callers therefore see the
                ' message prefixed: "CLS_ConceptosIETUDAL.Insert: No recibí el parámetro de
                ' Conceptos IETU."
                Throw New Exception("No recibí el parámetro de Conceptos IETU.")
            End If
        Catch ex As Exception
            Dim Texto As String = String.Format("CLS_ConceptosIETUDAL.Insert: {0}", ex.Message)
            Console.WriteLine(Texto)
            Throw New Exception(Texto)
        End Try
    End Function

    ''' <summary>
    ''' Same as the other Insert but against ConnString; Replicate calls this one.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As CLS_ConceptosIETUInfo, ByVal ConnString As String) As Integer
        Try
            If Not EntityObject Is Nothing Then
                Dim _FieldValue As New List(Of CLS_FieldValues)
                With EntityObject
                    _FieldValue.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Text))
                End With

                Return Functions.InsertinBook(BookName, _FieldValue, Nothing, ConnString)
            Else
                Throw New Exception("No recibí el parámetro de Conceptos IETU.")
            End If
        Catch ex As Exception
            Dim Texto As String = String.Format("CLS_ConceptosIETUDAL.Insert: {0}", ex.Message)
            Console.WriteLine(Texto)
            Throw New Exception(Texto)
        End Try
    End Function

    ''' <summary>
    ''' Id is copied into a Long key for UpdateinBook. It is also sent as the num_doc field marked
    ''' FieldType.Clave, together with Descripcion.
    ''' </summary>
    Public Function Update(ByVal EntityObject As CLS_ConceptosIETUInfo) As Integer
        Try
            If Not EntityObject Is Nothing Then
                Dim Clave As Long
                With EntityObject
                    Clave = .Id
                End With

                Dim _FieldValue As New List(Of CLS_FieldValues)
                With EntityObject
                    _FieldValue.Add(New CLS_FieldValues("num_doc", CStr(.Id), ModEnums.FieldType.Clave))
                    _FieldValue.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Text))
                End With

                Return Functions.UpdateinBook(BookName, _FieldValue, Nothing, Clave, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Else
                Throw New Exception("No recibí el parámetro de Conceptos IETU.")
            End If
        Catch ex As Exception
            Dim Texto As String = String.Format("CLS_ConceptosIETUDAL.Update: {0}", ex.Message)
            Console.WriteLine(Texto)
            Throw New Exception(Texto)
        End Try
    End Function

    ''' <summary>
    ''' Connection-string overload of Update, used by Replicate for records already present in the
    ''' target database.
    ''' </summary>
    Public Function Update(ByVal EntityObject As CLS_ConceptosIETUInfo, ByVal ConnString As String) As Integer
        Try
            If Not EntityObject Is Nothing Then
                Dim Clave As Long
                With EntityObject
                    Clave = .Id
                End With

                Dim _FieldValue As New List(Of CLS_FieldValues)
                With EntityObject
                    _FieldValue.Add(New CLS_FieldValues("num_doc", CStr(.Id), ModEnums.FieldType.Clave))
                    _FieldValue.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Text))
                End With

                Return Functions.UpdateinBook(BookName, _FieldValue, Nothing, Clave, ConnString)
            Else
                Throw New Exception("No recibí el parámetro de Conceptos IETU.")
            End If
        Catch ex As Exception
            Dim Texto As String = String.Format("CLS_ConceptosIETUDAL.Update: {0}", ex.Message)
            Console.WriteLine(Texto)
            Throw New Exception(Texto)
        End Try
    End Function

    ''' <summary>
    ''' Looks for EntityObject.Id in the target database's header table, updates when a row exists
    ''' and inserts otherwise. A Nothing EntityObject fails on .Id and surfaces as a wrapped
    ''' Replicate error.
    ''' </summary>
    Public Function Replicate(ByVal EntityObject As CLS_ConceptosIETUInfo, ByVal ConnString As String) As Integer
        Dim ReturnValue As Integer = 0
        Try
            Dim NameHeaderTable As String = Functions.GetHeaderTableName(BookName, ConnString)

            Dim Ds As DataTable = SqlHelper.ExecuteDatatable(
                                String.Format("Select * from {0} where num_doc = {1}",
                                               NameHeaderTable,
                                               EntityObject.Id),
                                               ConnString)
            If Not Ds Is Nothing AndAlso Ds.Rows.Count > 0 Then
                ''---------------------------------------------------------------------------
                ''Actualiza el registro ya existente
                ReturnValue = Update(EntityObject, ConnString)
            Else
                ''---------------------------------------------------------------------------
                ''Ingresa el nuevo registro
                ReturnValue = Insert(EntityObject, ConnString)
            End If

        Catch ex As Exception
            ' Errors from Update or Insert arrive already prefixed and are prefixed again, e.g.
            ' "CLS_ConceptosIETUDAL.Replicate: CLS_ConceptosIETUDAL.Insert: ...".
            Dim Texto As String = String.Format("CLS_ConceptosIETUDAL.Replicate: {0}", ex.Message)
            Console.WriteLine(Texto)
            Throw New Exception(Texto)
        End Try

        ' Holds the result of whichever call ran; an exception never reaches this line, so 0 here
        ' means the chosen call itself returned 0.
        Return ReturnValue
    End Function

End Class
End Namespace

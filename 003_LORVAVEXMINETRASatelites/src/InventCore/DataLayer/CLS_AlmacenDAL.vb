Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace InventCore.DataLayer
    Public Class CLS_AlmacenDAL
        ''' <summary>
        ''' Logical book key passed to GetHeaderTableName, InsertinBook and UpdateinBook, which
        ''' resolve it to the physical header table at run time.
        ''' </summary>
        Public Const BookName As String = "INV_Almacenes"
        Public Const HeaderTableName As String = "INV_AlmacenesENC"
        Public Const DetailTableName As String = "INV_AlmacenesDET"
        Public Const BindingName As String = "Binding-INV_Almacenes"
        Public Const SubSetName As String = "SubSet-INV_Almacenes"

        ''' <summary>
        ''' Reads one warehouse by document number from the header table resolved through the system
        ''' connection. If no row matches, it returns a new, unpopulated CLS_AlmacenInfo rather than
        ''' Nothing, so callers must check the returned Id to tell a miss from a hit.
        ''' </summary>
        Public Function GetEntityObject(ByVal Num_Doc As Int32) As CLS_AlmacenInfo
            Try
                Dim H As String = Functions.GetHeaderTableName(BookName, [GLOBAL].CONFIG.SystemConnectionString)
                ' Num_Doc is formatted straight into the SQL text, so for example 7 gives "Select
                ' * from <header> where num_doc = 7".
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", H, Num_Doc),
                    [GLOBAL].CONFIG.SystemConnectionString)
                Dim EntityObject As New CLS_AlmacenInfo
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    ' Only the first returned row is read, and each column value goes to its
                    ' property through implicit conversion from Object.
                    EntityObject.Id = dt.Rows(0)("num_doc")
                    EntityObject.Descripcion = dt.Rows(0)("Descripcion")
                    EntityObject.ProyectoID = dt.Rows(0)("ProyectoID")
                    EntityObject.EntradaTraspaso = dt.Rows(0)("EntradaTraspaso")
                End If
                Return EntityObject
            Catch ex As Exception
                ' Every failure is written to the console and rethrown as a plain Exception whose
                ' message carries the class and method prefix; the original exception is not
                ' attached as the inner exception.
                Dim Msg As String = String.Format("CLS_AlmacenDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        ''' <summary>
        ''' Filtro is appended as raw SQL after "num_doc &gt; 0 and", so it must be a complete
        ''' boolean condition such as "ProyectoID = 3". Rows with num_doc of zero or less are always
        ''' excluded. Only the first matching row is mapped, and the query has no ORDER BY, so when
        ''' several rows match the database decides which one is returned.
        ''' </summary>
        Public Function GetEntityObject(ByVal Filtro As String) As CLS_AlmacenInfo
            Try
                Dim H As String = Functions.GetHeaderTableName(BookName, [GLOBAL].CONFIG.SystemConnectionString)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and {1}", H, Filtro), [GLOBAL].CONFIG.SystemConnectionString)
                Dim EntityObject As New CLS_AlmacenInfo
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    EntityObject.Id = dt.Rows(0)("num_doc")
                    EntityObject.Descripcion = dt.Rows(0)("Descripcion")
                    EntityObject.ProyectoID = dt.Rows(0)("ProyectoID")
                    EntityObject.EntradaTraspaso = dt.Rows(0)("EntradaTraspaso")
                End If
                Return EntityObject
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_AlmacenDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        ''' <summary>
        ''' Lists every warehouse with num_doc above zero together with its description and its
        ''' project's Clave. Both table names are resolved through CLS_MAESTRA on the system
        ''' connection. The inner join leaves out any warehouse whose ProyectoID has no matching
        ''' num_doc in the project header table.
        ''' </summary>
        Public Function GetEntity() As DataTable
            Try
                Dim D As New CLS_MAESTRA With {.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString}
                Dim H As String = D.GetHeaderTableName(CLS_AlmacenDAL.BookName)
                Dim HP As String = D.GetHeaderTableName("INV_Proyectos")

                ' With {3}=H and {4}=HP this expands to "SELECT H.num_doc, H.Descripcion, HP.Clave
                ' AS ProyectoId FROM H INNER JOIN HP ON H.ProyectoID = HP.num_doc WHERE(H.num_doc
                ' > 0)", so the ProyectoId column holds the project's Clave, not its numeric id.
                Return SqlHelper.ExecuteDatatable(
                String.Format("SELECT  {3}.{0}, {3}.{1}, {4}.{2} AS ProyectoId FROM  {3} INNER JOIN  {4} ON {3}.{5} = {4}.{6} WHERE({3}.{0} > 0)",
                              "num_doc", "Descripcion", "Clave", H, HP, "ProyectoID", "num_doc"),
                                [GLOBAL].CONFIG.SystemConnectionString)


            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_AlmacenDAL.GetSimpleHelpTable: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function


        ''' <summary>
        ''' Packs the editable fields into name, value and type triples for InsertinBook on the
        ''' system connection and returns its integer result. num_doc is not sent, so InsertinBook
        ''' assigns the document number itself.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_AlmacenInfo) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    Dim EO As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                    With EntityObject
                        EO.Add(New CLS_FieldValues("Descripcion", (.Descripcion), ModEnums.FieldType.CADENA))
                        EO.Add(New CLS_FieldValues("ProyectoID", (.ProyectoID), ModEnums.FieldType.Numerico))
                        EO.Add(New CLS_FieldValues("EntradaTraspaso", (.EntradaTraspaso), ModEnums.FieldType.Numerico))
                    End With
                    Return Functions.InsertinBook(BookName, EO, Nothing, [GLOBAL].CONFIG.SystemConnectionString)
                Else
                    ' A Nothing argument raises this exception, which the Catch below rewraps with
                    ' the "CLS_AlmacenDAL.Insert: " prefix.
                    Throw New Exception("No recibí el parámetro de Almacén.")
                End If

            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_AlmacenDAL.Insert: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        ''' <summary>
        ''' Same insert as above, but written to the database named by ConnString; Replicate uses
        ''' this variant when no matching row exists in the target database.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_AlmacenInfo, ByVal ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    Dim EO As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                    With EntityObject
                        EO.Add(New CLS_FieldValues("Descripcion", (.Descripcion), ModEnums.FieldType.CADENA))
                        EO.Add(New CLS_FieldValues("ProyectoID", (.ProyectoID), ModEnums.FieldType.Numerico))
                        EO.Add(New CLS_FieldValues("EntradaTraspaso", (.EntradaTraspaso), ModEnums.FieldType.Numerico))
                    End With
                    Return Functions.InsertinBook(BookName, EO, Nothing, ConnString)
                Else
                    Throw New Exception("No recibí el parámetro de Almacén.")
                End If

            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_AlmacenDAL.Insert: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Unlike Insert, num_doc is sent as a field and .Id is also passed as the key to
        ''' UpdateinBook, so Id must name an existing document. Both nested With blocks bind to the
        ''' same EntityObject.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_AlmacenInfo) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    With EntityObject
                        Dim EO As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                        With EntityObject
                            EO.Add(New CLS_FieldValues("num_doc", (.Id), ModEnums.FieldType.Numerico))
                            EO.Add(New CLS_FieldValues("Descripcion", (.Descripcion), ModEnums.FieldType.CADENA))
                            EO.Add(New CLS_FieldValues("ProyectoID", (.ProyectoID), ModEnums.FieldType.Numerico))
                            EO.Add(New CLS_FieldValues("EntradaTraspaso", (.EntradaTraspaso), ModEnums.FieldType.Numerico))
                        End With
                        ' The integer returned by UpdateinBook is passed straight back to the
                        ' caller.
                        Return Functions.UpdateinBook(BookName, EO, Nothing, .Id, [GLOBAL].CONFIG.SystemConnectionString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Almacén.")
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_AlmacenDAL.Update: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        ''' <summary>
        ''' Connection-string variant of Update, which Replicate calls after copying the target
        ''' database's document number into the entity.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_AlmacenInfo, ByVal ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    With EntityObject
                        Dim EO As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                        With EntityObject
                            EO.Add(New CLS_FieldValues("num_doc", (.Id), ModEnums.FieldType.Numerico))
                            EO.Add(New CLS_FieldValues("Descripcion", (.Descripcion), ModEnums.FieldType.CADENA))
                            EO.Add(New CLS_FieldValues("ProyectoID", (.ProyectoID), ModEnums.FieldType.Numerico))
                            EO.Add(New CLS_FieldValues("EntradaTraspaso", (.EntradaTraspaso), ModEnums.FieldType.Numerico))
                        End With
                        Return Functions.UpdateinBook(BookName, EO, Nothing, .Id, ConnString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Almacén.")
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_AlmacenDAL.Update: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        ''' <summary>
        ''' Copies a warehouse into another database by upserting on ProyectoID rather than on
        ''' num_doc. It looks up the first warehouse with the same project in the target. If one
        ''' exists, it overwrites the caller's EntityObject.Id with that row's num_doc and updates
        ''' it. Otherwise it inserts a new row, which takes a new document number there.
        ''' </summary>
        Public Function Replicate(ByVal EntityObject As CLS_AlmacenInfo, ByVal ConnString As String) As Integer
            Dim F As Integer = 0
            Try
                Dim H As String = Functions.GetHeaderTableName(CLS_AlmacenDAL.BookName, ConnString)
                ' The project id goes in as a bound parameter, unlike the string-built queries
                ' above. EntityObject is read here before any null check, so a Nothing argument
                ' ends up in the Catch block.
                Dim _dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and ProyectoID = @ProyectoID", H), ConnString, New Dictionary(Of String, Object) From {{"@ProyectoID", EntityObject.ProyectoID}})
                If _dt IsNot Nothing AndAlso _dt.Rows.Count > 0 Then
                    ' This changes the caller's object, so after the call its Id refers to the
                    ' target database's row, not the source's.
                    EntityObject.Id = CInt(_dt.Rows(0)("num_doc"))
                    Update(EntityObject, ConnString)
                Else
                    Insert(EntityObject, ConnString)
                End If
                Return F
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_AlmacenDAL.Replicate: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try

        End Function
    End Class
End Namespace

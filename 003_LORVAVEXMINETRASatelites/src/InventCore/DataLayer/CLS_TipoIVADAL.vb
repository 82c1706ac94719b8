Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess

Namespace InventCore.DataLayer
    ''' <summary>
    ''' Data access for the VAT type catalog. Every public method catches any failure, writes
    ''' "CLS_TipoIVADAL.&lt;method&gt;: &lt;message&gt;" to the console and throws a new Exception
    ''' with that text.
    ''' </summary>
    Public Class CLS_TipoIVADAL
        ''' <summary>
        ''' Interfases de datos para el manejo de la tabla de Tipo de IVA
        ''' </summary>
        ''' <remarks></remarks>
        Public Const BookName = "INV_TipoIVA"
        ''' <summary>
        ''' The queries below do not read this constant; they look up the header table name at run
        ''' time through GetHeaderTableName.
        ''' </summary>
        Public Const HeaderTableName = "INV_TipoIVAENC"
        Public Const DetailTableName = "INV_TipoIVADET"
        Public Const BindingName As String = "Binding-INV_TipoIVA"
        Public Const SubSetName As String = "SubSet-INV_TipoIVA"

        ''' <summary>
        ''' Obtener un objeto de Tipo de IVA a partir del identificador
        ''' </summary>
        ''' <param name="Num_Doc">Identificador del Registro</param>
        ''' <returns>Objeto de la clase CLS_TipoIVAInfo</returns>
        ''' <remarks></remarks>
        Public Function GetEntityObject(ByVal Num_Doc As Int32) As CLS_TipoIVAInfo
            ' The local HeaderTableName declared next hides the class constant of the same name
            ' inside this method.
            Try
                'Preparando los parametros de la llamada
                Dim HeaderTableName As String = GetHeaderTableName(BookName, CONFIG.SystemConnectionString)

                'Obtener el DataTable con la informacion solicitada
                Dim odtEntity As DataTable
                ' Num_Doc is an Int32, so it goes into the SQL text as plain digits; for example,
                ' 42 gives "where num_doc = 42".
                odtEntity = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", HeaderTableName, Num_Doc), CONFIG.SystemConnectionString)

                'Crear la instancia de retorno
                Dim oNewEntityInstance As New CLS_TipoIVAInfo

                'Llenar la Instancia con la informacion obtenida
                If Not odtEntity Is Nothing AndAlso odtEntity.Rows.Count > 0 Then
                    ' Only the first row is read. When no row matches, a new instance is still
                    ' returned with its fields as the constructor leaves them, never Nothing. A
                    ' DBNull in Tipo or Descripcion makes CStr throw, and the Catch below handles
                    ' it.
                    oNewEntityInstance.Id = CInt(odtEntity.Rows(0).Item("num_doc"))
                    oNewEntityInstance.Tipo = CStr(odtEntity.Rows(0).Item("Tipo"))
                    oNewEntityInstance.Descripcion = CStr(odtEntity.Rows(0).Item("Descripcion"))
                End If

                'Retornar la instancia
                Return oNewEntityInstance

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_TipoIVADAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                ' Only the message text is carried into the new Exception. The original exception
                ' type and stack trace are not attached, so callers can tell failures apart only
                ' by their text.
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Funcion que inserta en la base de datos el objeto especificado
        ''' </summary>
        ''' <param name="EntityObject">Objeto de la clase CLS_TipoIVAInfo</param>
        ''' <returns>Numero de documento asignado</returns>
        ''' <remarks></remarks>
        Public Function Insert(ByVal EntityObject As CLS_TipoIVAInfo) As Integer
            Try
                ' A Nothing argument throws inside the Try and is wrapped again, so the caller
                ' sees "CLS_TipoIVADAL.Insert: No recibí el parámetro de Tipo de IVA."
                If Not EntityObject Is Nothing Then
                    'Definir el arraylist de fields-values
                    Dim FieldValuesList As New List(Of CLS_FieldValues)

                    With EntityObject
                        'Agregar los campos con sus valores
                        FieldValuesList.Add(New CLS_FieldValues("Tipo", .Tipo, FieldType.CharacterType))
                        ' num_doc is not sent, so the record number is the one InsertinBook
                        ' returns, whatever Id the object carries.
                        FieldValuesList.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.CharacterType))
                    End With

                    'Llamar el proceso de insercion
                    Dim num_doc As Integer
                    ' This overload always writes to CONFIG.SystemConnectionString. Replicate uses
                    ' the overload that takes ConnString to reach another database.
                    num_doc = InsertinBook(BookName, FieldValuesList, Nothing, CONFIG.SystemConnectionString)

                    'Retornar el numero de documento asignado
                    Return num_doc
                Else
                    Throw New Exception("No recibí el parámetro de Tipo de IVA.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_TipoIVADAL.Insert: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Funcion que inserta en la base de datos el objeto especificado
        ''' </summary>
        ''' <param name="EntityObject">Objeto de la clase CLS_TipoIVAInfo</param>
        ''' <returns>Numero de documento asignado</returns>
        ''' <remarks></remarks>
        Public Function Insert(ByVal EntityObject As CLS_TipoIVAInfo, ByVal ConnString As String) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    'Definir el arraylist de fields-values
                    Dim FieldValuesList As New List(Of CLS_FieldValues)

                    With EntityObject
                        'Agregar los campos con sus valores
                        FieldValuesList.Add(New CLS_FieldValues("Tipo", .Tipo, FieldType.CharacterType))
                        FieldValuesList.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.CharacterType))
                    End With

                    'Llamar el proceso de insercion
                    Dim num_doc As Integer
                    num_doc = InsertinBook(BookName, FieldValuesList, Nothing, ConnString)

                    'Retornar el numero de documento asignado
                    Return num_doc
                Else
                    Throw New Exception("No recibí el parámetro de Tipo de IVA.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_TipoIVADAL.Insert: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Funcion que actualiza un objeto de tipo CLS_TipoIVAInfo a la base de datos
        ''' </summary>
        ''' <param name="EntityObject">Objeto de la clase CLS_TipoIVAInfo</param>
        ''' <returns>1 = Exitoso, 0 = Error</returns>
        ''' <remarks></remarks>
        Public Function Update(ByVal EntityObject As CLS_TipoIVAInfo) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    With EntityObject
                        'Definir el arraylist de fields-values
                        Dim FieldValuesList As New List(Of CLS_FieldValues)

                        ' Unlike Insert, the list starts with num_doc, sent as text with a numeric
                        ' field type. .Id is also passed separately as the key that selects the
                        ' row.
                        With EntityObject
                            'Agregar los campos con sus valores
                            FieldValuesList.Add(New CLS_FieldValues("num_doc", CStr(.Id), FieldType.NumericType))
                            FieldValuesList.Add(New CLS_FieldValues("Tipo", .Tipo, FieldType.CharacterType))
                            FieldValuesList.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.CharacterType))
                        End With

                        'Llamar el proceso de modificacion
                        Dim resultado As Integer
                        ' This overload always uses the system connection.
                        resultado = UpdateinBook(BookName, FieldValuesList, Nothing, .Id, CONFIG.SystemConnectionString)

                        'Retornar el resultado
                        Return resultado
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Tipo de IVA.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_TipoIVADAL.Update: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Funcion que actualiza un objeto de tipo CLS_TipoIVAInfo a la base de datos
        ''' </summary>
        ''' <param name="EntityObject">Objeto de la clase CLS_TipoIVAInfo</param>
        ''' <returns>1 = Exitoso, 0 = Error</returns>
        ''' <remarks></remarks>
        Public Function Update(ByVal EntityObject As CLS_TipoIVAInfo, ByVal ConnString As String) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    With EntityObject
                        'Definir el arraylist de fields-values
                        Dim FieldValuesList As New List(Of CLS_FieldValues)

                        With EntityObject
                            'Agregar los campos con sus valores
                            FieldValuesList.Add(New CLS_FieldValues("num_doc", CStr(.Id), FieldType.NumericType))
                            FieldValuesList.Add(New CLS_FieldValues("Tipo", .Tipo, FieldType.CharacterType))
                            FieldValuesList.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.CharacterType))
                        End With

                        'Llamar el proceso de modificacion
                        Dim resultado As Integer
                        resultado = UpdateinBook(BookName, FieldValuesList, Nothing, .Id, ConnString)

                        'Retornar el resultado
                        Return resultado
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Tipo de IVA.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_TipoIVADAL.Update: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Replica un registro en una BDD diferente a la principal
        ''' </summary>
        ''' <param name="EntityObject">Objeto que contiene la informacion del registro a replicar</param>
        ''' <param name="ConnString">Cadena de conexion a la BDD que recibe la informacion</param>
        ''' <returns>Siempre 0</returns>
        ''' <remarks></remarks>
        Public Function Replicate(ByVal EntityObject As CLS_TipoIVAInfo, ByVal ConnString As String) As Integer
            ' Replicate returns this 0 whether Update or Insert ran; their results are discarded.
            Dim batch As Integer = 0
            Try
                'Preparando los parametros de la llamada
                Dim HeaderTableName As String = GetHeaderTableName(BookName, ConnString)

                'Determinar si el registro existe o no en la BDD
                Dim odtEntity As DataTable
                ' The table name and the existence check both use ConnString, so both come from
                ' the target database. A Nothing EntityObject fails here on .Tipo and surfaces as a
                ' "CLS_TipoIVADAL.Replicate:" error.
                odtEntity = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and Tipo = @Tipo", HeaderTableName), ConnString, New Dictionary(Of String, Object) From {{"@Tipo", EntityObject.Tipo}})

                ' A target row with the same Tipo is overwritten through Update, under its own
                ' num_doc. Otherwise Insert adds a row whose num_doc comes from InsertinBook.
                If Not odtEntity Is Nothing AndAlso odtEntity.Rows.Count > 0 Then
                    'El registro existe en la BDD
                    EntityObject.Id = CInt(odtEntity.Rows(0)("num_doc"))
                    Me.Update(EntityObject, ConnString)
                Else
                    'El registro no existe, proceder a insertarlo
                    Me.Insert(EntityObject, ConnString)
                End If

                Return batch
            Catch ex As Exception
                ' Errors from Update or Insert arrive already wrapped, so the messages nest, for
                ' example "CLS_TipoIVADAL.Replicate: CLS_TipoIVADAL.Update: <cause>".
                Dim msg As String = String.Format("CLS_TipoIVADAL.Replicate: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

    End Class
End Namespace

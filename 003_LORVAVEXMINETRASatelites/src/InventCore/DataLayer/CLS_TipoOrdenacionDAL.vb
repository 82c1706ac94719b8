Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess

Namespace InventCore.DataLayer
    ''' <summary>
    ''' Data access for the sort-order type catalog. Every public method catches any failure, writes
    ''' "CLS_TipoOrdenacionDAL.&lt;method&gt;: &lt;message&gt;" to the console and throws a new
    ''' Exception with that text.
    ''' </summary>
    Public Class CLS_TipoOrdenacionDAL
        ''' <summary>
        ''' Interfases de datos para el manejo de la tabla de Tipo de Ordenación
        ''' </summary>
        ''' <remarks></remarks>
        Public Const BookName = "INV_TipoOrdenacion"
        ''' <summary>
        ''' The queries below do not read this constant; the header table name is resolved at run
        ''' time by GetHeaderTableName from BookName.
        ''' </summary>
        Public Const HeaderTableName = "INV_TipoOrdenacionENC"
        Public Const DetailTableName = "INV_TipoOrdenacionDET"
        Public Const BindingName As String = "Binding-INV_TipoOrdenacion"
        Public Const SubSetName As String = "SubSet-INV_TipoOrdenacion"

        ''' <summary>
        ''' Obtener un objeto de Tipo de Ordenación a partir del identificador
        ''' </summary>
        ''' <param name="Num_Doc">Identificador del Registro</param>
        ''' <returns>Objeto de la clase CLS_TipoOrdenacionInfo</returns>
        ''' <remarks></remarks>
        Public Function GetEntityObject(ByVal Num_Doc As Int32) As CLS_TipoOrdenacionInfo
            ' Inside this method, the local HeaderTableName declared next hides the class
            ' constant.
            Try
                'Preparando los parametros de la llamada
                Dim HeaderTableName As String = GetHeaderTableName(BookName, CONFIG.SystemConnectionString)

                'Obtener el DataTable con la informacion solicitada
                Dim odtEntity As DataTable
                ' Num_Doc is an Int32 and is formatted into the SQL as digits; for example, 7
                ' gives "where num_doc = 7".
                odtEntity = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", HeaderTableName, Num_Doc), CONFIG.SystemConnectionString)

                'Crear la instancia de retorno
                Dim oNewEntityInstance As New CLS_TipoOrdenacionInfo

                'Llenar la Instancia con la informacion obtenida
                If Not odtEntity Is Nothing AndAlso odtEntity.Rows.Count > 0 Then
                    ' Only the first matching row is used. With no match, the method returns a
                    ' fresh instance left as its constructor sets it, never Nothing. A DBNull in
                    ' Clave or Descripcion makes CStr throw into the Catch.
                    oNewEntityInstance.Id = CInt(odtEntity.Rows(0).Item("num_doc"))
                    oNewEntityInstance.Clave = CStr(odtEntity.Rows(0).Item("Clave"))
                    oNewEntityInstance.Descripcion = CStr(odtEntity.Rows(0).Item("Descripcion"))
                End If

                'Retornar la instancia
                Return oNewEntityInstance

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_TipoOrdenacionDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                ' The new Exception keeps only the message text, without the original type, stack
                ' trace or inner exception.
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Funcion que inserta en la base de datos el objeto especificado
        ''' </summary>
        ''' <param name="EntityObject">Objeto de la clase CLS_TipoOrdenacionInfo</param>
        ''' <returns>Numero de documento asignado</returns>
        ''' <remarks></remarks>
        Public Function Insert(ByVal EntityObject As CLS_TipoOrdenacionInfo) As Integer
            Try
                ' A Nothing argument is thrown inside the Try and then wrapped, producing
                ' "CLS_TipoOrdenacionDAL.Insert: No recibí el parámetro de Tipo de Ordenación."
                If Not EntityObject Is Nothing Then
                    'Definir el arraylist de fields-values
                    Dim FieldValuesList As New List(Of CLS_FieldValues)

                    With EntityObject
                        'Agregar los campos con sus valores
                        FieldValuesList.Add(New CLS_FieldValues("Clave", .Clave, FieldType.CharacterType))
                        ' The object's Id is not part of the insert; the caller gets the number
                        ' InsertinBook assigns.
                        FieldValuesList.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.CharacterType))
                    End With

                    'Llamar el proceso de insercion
                    Dim num_doc As Integer
                    ' This overload always targets CONFIG.SystemConnectionString. Replicate calls
                    ' the ConnString overload to write elsewhere.
                    num_doc = InsertinBook(BookName, FieldValuesList, Nothing, CONFIG.SystemConnectionString)

                    'Retornar el numero de documento asignado
                    Return num_doc
                Else
                    Throw New Exception("No recibí el parámetro de Tipo de Ordenación.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_TipoOrdenacionDAL.Insert: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Funcion que inserta en la base de datos el objeto especificado
        ''' </summary>
        ''' <param name="EntityObject">Objeto de la clase CLS_TipoOrdenacionInfo</param>
        ''' <returns>Numero de documento asignado</returns>
        ''' <remarks></remarks>
        Public Function Insert(ByVal EntityObject As CLS_TipoOrdenacionInfo, ByVal ConnString As String) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    'Definir el arraylist de fields-values
                    Dim FieldValuesList As New List(Of CLS_FieldValues)

                    With EntityObject
                        'Agregar los campos con sus valores
                        FieldValuesList.Add(New CLS_FieldValues("Clave", .Clave, FieldType.CharacterType))
                        FieldValuesList.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.CharacterType))
                    End With

                    'Llamar el proceso de insercion
                    Dim num_doc As Integer
                    num_doc = InsertinBook(BookName, FieldValuesList, Nothing, ConnString)

                    'Retornar el numero de documento asignado
                    Return num_doc
                Else
                    Throw New Exception("No recibí el parámetro de Tipo de Ordenación.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_TipoOrdenaciónDAL.Insert: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Funcion que actualiza un objeto de tipo CLS_TipoOrdenacionInfo a la base de datos
        ''' </summary>
        ''' <param name="EntityObject">Objeto de la clase CLS_TipoOrdenacionInfo</param>
        ''' <returns>1 = Exitoso, 0 = Error</returns>
        ''' <remarks></remarks>
        Public Function Update(ByVal EntityObject As CLS_TipoOrdenacionInfo) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    With EntityObject
                        'Definir el arraylist de fields-values
                        Dim FieldValuesList As New List(Of CLS_FieldValues)

                        ' Update also sends num_doc, as text with a numeric field type, besides
                        ' passing .Id as the key of the row to change.
                        With EntityObject
                            'Agregar los campos con sus valores
                            FieldValuesList.Add(New CLS_FieldValues("num_doc", CStr(.Id), FieldType.NumericType))
                            FieldValuesList.Add(New CLS_FieldValues("Clave", .Clave, FieldType.CharacterType))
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
                    Throw New Exception("No recibí el parámetro de Tipo de Ordenación.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_TipoOrdenacionDAL.Update: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Funcion que actualiza un objeto de tipo CLS_TipoOrdenacionInfo a la base de datos
        ''' </summary>
        ''' <param name="EntityObject">Objeto de la clase CLS_TipoOrdenacionInfo</param>
        ''' <returns>1 = Exitoso, 0 = Error</returns>
        ''' <remarks></remarks>
        Public Function Update(ByVal EntityObject As CLS_TipoOrdenacionInfo, ByVal ConnString As String) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    With EntityObject
                        'Definir el arraylist de fields-values
                        Dim FieldValuesList As New List(Of CLS_FieldValues)

                        With EntityObject
                            'Agregar los campos con sus valores
                            FieldValuesList.Add(New CLS_FieldValues("num_doc", CStr(.Id), FieldType.NumericType))
                            FieldValuesList.Add(New CLS_FieldValues("Clave", .Clave, FieldType.CharacterType))
                            FieldValuesList.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.CharacterType))
                        End With

                        'Llamar el proceso de modificacion
                        Dim resultado As Integer
                        resultado = UpdateinBook(BookName, FieldValuesList, Nothing, .Id, ConnString)

                        'Retornar el resultado
                        Return resultado
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Tipo de Ordenación.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_TipoOrdenacionDAL.Update: {0}", ex.Message)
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
        Public Function Replicate(ByVal EntityObject As CLS_TipoOrdenacionInfo, ByVal ConnString As String) As Integer
            ' The value returned is always this 0, whichever branch runs; the results of Update
            ' and Insert are not kept.
            Dim batch As Integer = 0
            Try
                'Preparando los parametros de la llamada
                Dim HeaderTableName As String = GetHeaderTableName(BookName, ConnString)

                'Determinar si el registro existe o no en la BDD
                Dim odtEntity As DataTable
                ' Both the table name lookup and the existence query go to ConnString, the target
                ' database. A Nothing EntityObject fails on .Clave here and is reported under
                ' "Replicate".
                odtEntity = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and Clave = @Clave", HeaderTableName), ConnString, New Dictionary(Of String, Object) From {{"@Clave", EntityObject.Clave}})

                ' An existing Clave in the target is overwritten by Update, under the target's
                ' num_doc. A missing one is inserted, and its num_doc is assigned by InsertinBook.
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
                ' Failures inside Update or Insert are already wrapped, so the text nests, for
                ' example "CLS_TipoOrdenacionDAL.Replicate: CLS_TipoOrdenacionDAL.Update:
                ' <cause>".
                Dim msg As String = String.Format("CLS_TipoOrdenacionDAL.Replicate: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

    End Class
End Namespace

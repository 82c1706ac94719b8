Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace InventCore.DataLayer

    ''' <summary>
    ''' Reads and writes document-type records of the INV_TipoDocumento book, mapping rows of its
    ''' header table to CLS_TipoDocumentoInfo objects and back. Lookups run a SELECT through
    ''' SqlHelper and copy columns into new entities; the single-record lookups first resolve the
    ''' table name with GetHeaderTableName. Writes turn an entity into a list of CLS_FieldValues
    ''' (column, value, FieldType) and hand it to the eBOOK InsertinBook or UpdateinBook functions,
    ''' using either CONFIG.SystemConnectionString or a connection string the caller supplies.
    ''' Replicate combines these: it searches the target database by TipodeDocumento, then updates
    ''' the matching row under its num_doc or inserts a new one. Failures in the data methods are
    ''' written to the console and rethrown as a new Exception whose message starts with a
    ''' class-and-method label.
    ''' </summary>
    Public Class CLS_TipoDocumentoDAL

#Region "Manejo de constantes"
        ' Definicion de constantes para manejo de datos y tablas.

        ' Nombre del libro de datos de la entidad.
        Public Const BookName As String = "INV_TipoDocumento"

        ' Nombre de Tablas de detalle de la entidad.
        Public Const HeaderTableName As String = "INV_TipoDocumentoENC"
        Public Const DetailTableName As String = "INV_TipoDocumentoDET"

        ' Nombre del conjunto de datos bindeados
        Public Const BindingName As String = "Binding" & "-" & BookName

        ' Nombre del subset
        Public Const SubSetName As String = "SubSet" & "-" & BookName

#End Region

#Region "Metodos de trabajo."
        ' Descripción: Devuelve el objeto de datos de tipo Tipo de Documento.
        ' Entradas: Número de documento solicitado
        ' Salidas:  Objeto solicitado de tipo Tipo de Documento
        Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_TipoDocumentoInfo

            ' Any failure in this block, including a failed conversion while copying columns, ends
            ' up in the Catch below and reaches the caller with the method label prepended.
            Try
                'Traer los datos desde la base de datos.
                Dim tableName As String = GetHeaderTableName(BookName, CONFIG.SystemConnectionString)

                ' The integer key is formatted straight into the SQL text. Every column is read,
                ' but only the first returned row is used below.
                Dim DT As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", tableName, Num_Doc), CONFIG.SystemConnectionString)

                Dim Entity As New CLS_TipoDocumentoInfo

                With Entity
                    ' When no row matches, the method still returns a new CLS_TipoDocumentoInfo,
                    ' holding whatever values its constructor leaves. Callers must check a field
                    ' such as Id to tell "not found" apart from a real record.
                    If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                        ' The Object values from the row are assigned with implicit conversion to
                        ' the entity's property types. Unlike GetTiposDocumento, this method
                        ' substitutes a default only for Relacion1 and Relacion2; every other
                        ' column is copied as read.
                        .Id = DT.Rows(0)("num_doc")
                        .Nombre = DT.Rows(0)("Nombre")
                        .EntradaSalida = DT.Rows(0)("EntradaSalida")
                        .AfectaExistenci = DT.Rows(0)("AfectaExistenci")
                        .GeneraSalida = DT.Rows(0)("GeneraSalida")
                        .Modificable = DT.Rows(0)("Modificable")
                        .ControldePrecio = DT.Rows(0)("ControldePrecio")
                        .TipodeDocumento = DT.Rows(0)("TipodeDocumento")
                        ' IIf evaluates both branches, which costs nothing here because both only
                        ' read the row. For example, a NULL Relacion1 becomes 0, while a stored 12
                        ' stays 12.
                        .Relacion1 = IIf(IsDBNull(DT.Rows(0)("Relacion1")), 0, DT.Rows(0)("Relacion1"))
                        .Relacion2 = IIf(IsDBNull(DT.Rows(0)("Relacion2")), 0, DT.Rows(0)("Relacion2"))
                        .NextFolio = DT.Rows(0)("NextFolio")
                        .GeneraPoliza = DT.Rows(0)("GeneraPoliza")
                    End If

                    ' Assigning to the function name sets the return value. It sits after the If
                    ' so that the empty entity is returned when no row is found.
                    GetEntityObject = Entity

                End With

            Catch ex As Exception
                ' Only ex.Message is carried into the new exception, so the original exception
                ' type and stack trace are not attached as an inner exception.
                Dim errmsg As String = String.Format("CLS_TipoDocumentoDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(errmsg)
                Throw New Exception(errmsg)
            Finally

            End Try

        End Function

        ' Descripción: Devuelve el objeto de datos de tipo Tipo de Documento.
        ' Entradas: Filtro de búsqueda
        ' Salidas:  Objeto solicitado de tipo Tipo de Documento
        Public Function GetEntityObject(ByVal Filtro As String) As CLS_TipoDocumentoInfo

            ' Behaves like the integer overload, but the WHERE clause comes from the caller rather
            ' than from a key.
            Try
                'Traer los datos desde la base de datos.
                Dim tableName As String = GetHeaderTableName(BookName, CONFIG.SystemConnectionString)

                ' Filtro is appended verbatim after "num_doc > 0 and", so it must be a complete
                ' SQL boolean expression over the header table's columns. For example, Filtro
                ' "Nombre = 'X'" produces "Select * from <table> where num_doc > 0 and Nombre =
                ' 'X' ". With an empty Filtro the text ends in a bare "and", which is not valid
                ' SQL, and the database error is rethrown through the Catch.
                Dim DT As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > {1} and {2} ", tableName, "0", Filtro), CONFIG.SystemConnectionString)

                Dim Entity As New CLS_TipoDocumentoInfo

                With Entity
                    ' If the filter matches several rows, only the first is mapped. There is no
                    ' ORDER BY, so which row comes first is decided by the database.
                    If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                        .Id = DT.Rows(0)("num_doc")
                        .Nombre = DT.Rows(0)("Nombre")
                        .EntradaSalida = DT.Rows(0)("EntradaSalida")
                        .AfectaExistenci = DT.Rows(0)("AfectaExistenci")
                        .GeneraSalida = DT.Rows(0)("GeneraSalida")
                        .Modificable = DT.Rows(0)("Modificable")
                        .ControldePrecio = DT.Rows(0)("ControldePrecio")
                        .TipodeDocumento = DT.Rows(0)("TipodeDocumento")
                        .Relacion1 = IIf(IsDBNull(DT.Rows(0)("Relacion1")), 0, DT.Rows(0)("Relacion1"))
                        .Relacion2 = IIf(IsDBNull(DT.Rows(0)("Relacion2")), 0, DT.Rows(0)("Relacion2"))
                        .NextFolio = DT.Rows(0)("NextFolio")
                        .GeneraPoliza = DT.Rows(0)("GeneraPoliza")
                    End If

                    GetEntityObject = Entity

                End With

            Catch ex As Exception
                ' The label here is the same as in the integer overload, so the message does not
                ' show which overload failed.
                Dim errmsg As String = String.Format("CLS_TipoDocumentoDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(errmsg)
                Throw New Exception(errmsg)
            Finally

            End Try

        End Function

        ''' <summary>
        ''' Returns one entity for every header row whose num_doc is greater than zero, reading
        ''' every column with a default in place of NULL.
        ''' </summary>
        Public Function GetTiposDocumento() As List(Of CLS_TipoDocumentoInfo)
            ' lista stays Nothing until the query and mapping finish. When no rows are found, the
            ' empty result list is returned rather than Nothing.
            Dim lista As List(Of CLS_TipoDocumentoInfo) = Nothing
            Dim result As New List(Of CLS_TipoDocumentoInfo)
            Try
                Dim dataTable As DataTable
                ' The table name here is the HeaderTableName constant itself, whereas
                ' GetEntityObject and Replicate resolve the name through GetHeaderTableName.
                dataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0", HeaderTableName), CONFIG.SystemConnectionString)
                If (dataTable IsNot Nothing) AndAlso (dataTable.Rows.Count > 0) Then
                    Dim i As Integer
                    For i = 0 To dataTable.Rows.Count - 1
                        Dim ent As New CLS_TipoDocumentoInfo
                        ' Every column is guarded against DBNull. Numeric columns (num_doc,
                        ' TipodeDocumento, Relacion1, Relacion2, NextFolio) fall back to 0, and
                        ' the others fall back to "". A row with NULL NextFolio therefore yields
                        ' NextFolio 0.
                        ent.Id = IIf(IsDBNull(dataTable.Rows(i)("num_doc")), 0, dataTable.Rows(i)("num_doc"))
                        ent.Nombre = IIf(IsDBNull(dataTable.Rows(i)("Nombre")), "", dataTable.Rows(i)("Nombre"))
                        ent.EntradaSalida = IIf(IsDBNull(dataTable.Rows(i)("EntradaSalida")), "", dataTable.Rows(i)("EntradaSalida"))
                        ent.AfectaExistenci = IIf(IsDBNull(dataTable.Rows(i)("AfectaExistenci")), "", dataTable.Rows(i)("AfectaExistenci"))
                        ent.GeneraSalida = IIf(IsDBNull(dataTable.Rows(i)("GeneraSalida")), "", dataTable.Rows(i)("GeneraSalida"))
                        ent.Modificable = IIf(IsDBNull(dataTable.Rows(i)("Modificable")), "", dataTable.Rows(i)("Modificable"))
                        ent.ControldePrecio = IIf(IsDBNull(dataTable.Rows(i)("ControldePrecio")), "", dataTable.Rows(i)("ControldePrecio"))
                        ent.TipodeDocumento = IIf(IsDBNull(dataTable.Rows(i)("TipodeDocumento")), 0, dataTable.Rows(i)("TipodeDocumento"))
                        ent.Relacion1 = IIf(IsDBNull(dataTable.Rows(i)("Relacion1")), 0, dataTable.Rows(i)("Relacion1"))
                        ent.Relacion2 = IIf(IsDBNull(dataTable.Rows(i)("Relacion2")), 0, dataTable.Rows(i)("Relacion2"))
                        ent.NextFolio = IIf(IsDBNull(dataTable.Rows(i)("NextFolio")), 0, dataTable.Rows(i)("NextFolio"))
                        ent.GeneraPoliza = IIf(IsDBNull(dataTable.Rows(i)("GeneraPoliza")), "", dataTable.Rows(i)("GeneraPoliza"))
                        result.Add(ent)
                    Next
                End If
                ' This line is reached only when nothing has thrown, so the Return below hands
                ' back either the filled list or an empty one.
                lista = result
            Catch ex As Exception
                ' The label reads GetEntityObject even though the failure came from this list
                ' method.
                Dim errmsg As String = String.Format("CLS_TipoDocumentoDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(errmsg)
                Throw New Exception(errmsg)
            Finally

            End Try
            Return lista
        End Function

        ' Descripcion: Inserta en la base de datos la información de la entidad de datos.
        ' Entradas: Objeto de datos de tipo CLS_TipoDocumentoInfo
        ' Salidas: Resultado de la operación.
        Public Function Insert(ByVal EntityObject As CLS_TipoDocumentoInfo) As Integer

            ' Writes a new record to the book through the system connection string.
            Try
                Dim Resultado As Integer
                ' A Nothing entity is rejected inside the Try, so the caller receives
                ' "CLS_TipoDocumentoDAL.Insert: No recibí el parámetro de Tipo de Documento.".
                If Not EntityObject Is Nothing Then

                    ' num_doc is not among the values sent, so the entity's Id has no effect on an
                    ' insert.
                    Dim listValues As New List(Of CLS_FieldValues)

                    'Llenar la información de la tabla.
                    With EntityObject
                        ' Each value carries a FieldType tag: Generic for Nombre and the flag-like
                        ' columns, Numeric for TipodeDocumento, the two Relacion columns and
                        ' NextFolio. The Update overloads use the same tags plus num_doc, and
                        ' changing a tag in one place but not the other would make inserts and
                        ' updates send a column differently.
                        listValues.Add(New CLS_FieldValues("Nombre", .Nombre, FieldType.Generic))
                        listValues.Add(New CLS_FieldValues("EntradaSalida", .EntradaSalida, FieldType.Generic))
                        listValues.Add(New CLS_FieldValues("AfectaExistenci", .AfectaExistenci, FieldType.Generic))
                        listValues.Add(New CLS_FieldValues("GeneraSalida", .GeneraSalida, FieldType.Generic))
                        listValues.Add(New CLS_FieldValues("Modificable", .Modificable, FieldType.Generic))
                        listValues.Add(New CLS_FieldValues("ControldePrecio", .ControldePrecio, FieldType.Generic))
                        listValues.Add(New CLS_FieldValues("TipodeDocumento", .TipodeDocumento, FieldType.Numeric))
                        listValues.Add(New CLS_FieldValues("Relacion1", .Relacion1, FieldType.Numeric))
                        listValues.Add(New CLS_FieldValues("Relacion2", .Relacion2, FieldType.Numeric))
                        listValues.Add(New CLS_FieldValues("NextFolio", .NextFolio, FieldType.Numeric))
                        listValues.Add(New CLS_FieldValues("GeneraPoliza", .GeneraPoliza, FieldType.Generic))

                    End With

                    ' The integer from InsertinBook is returned unchanged. The Nothing argument is
                    ' passed as-is.
                    Resultado = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, listValues, Nothing, CONFIG.SystemConnectionString)

                    Insert = Resultado
                Else
                    Throw New Exception("No recibí el parámetro de Tipo de Documento.")
                End If
            Catch ex As Exception
                Dim errmsg As String = String.Format("CLS_TipoDocumentoDAL.Insert: {0}", ex.Message)
                Console.WriteLine(errmsg)
                Throw New Exception(errmsg)
            Finally

            End Try
        End Function

        ''' <summary>
        ''' Same as Insert, except the write goes to the connection string the caller supplies.
        ''' Replicate uses this overload to write into another database.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_TipoDocumentoInfo, ByVal ConnString As String) As Integer

            Try
                Dim Resultado As Integer
                If Not EntityObject Is Nothing Then

                    Dim listValues As New List(Of CLS_FieldValues)

                    'Llenar la información de la tabla.
                    With EntityObject
                        listValues.Add(New CLS_FieldValues("Nombre", .Nombre, FieldType.Generic))
                        listValues.Add(New CLS_FieldValues("EntradaSalida", .EntradaSalida, FieldType.Generic))
                        listValues.Add(New CLS_FieldValues("AfectaExistenci", .AfectaExistenci, FieldType.Generic))
                        listValues.Add(New CLS_FieldValues("GeneraSalida", .GeneraSalida, FieldType.Generic))
                        listValues.Add(New CLS_FieldValues("Modificable", .Modificable, FieldType.Generic))
                        listValues.Add(New CLS_FieldValues("ControldePrecio", .ControldePrecio, FieldType.Generic))
                        listValues.Add(New CLS_FieldValues("TipodeDocumento", .TipodeDocumento, FieldType.Numeric))
                        listValues.Add(New CLS_FieldValues("Relacion1", .Relacion1, FieldType.Numeric))
                        listValues.Add(New CLS_FieldValues("Relacion2", .Relacion2, FieldType.Numeric))
                        listValues.Add(New CLS_FieldValues("NextFolio", .NextFolio, FieldType.Numeric))
                        listValues.Add(New CLS_FieldValues("GeneraPoliza", .GeneraPoliza, FieldType.Generic))

                    End With

                    ' Only the connection string differs from the single-argument Insert.
                    Resultado = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, listValues, Nothing, ConnString)

                    Insert = Resultado
                Else
                    Throw New Exception("No recibí el parámetro de Tipo de Documento.")
                End If
            Catch ex As Exception
                Dim errmsg As String = String.Format("CLS_TipoDocumentoDAL.Insert: {0}", ex.Message)
                Console.WriteLine(errmsg)
                Throw New Exception(errmsg)
            Finally

            End Try
        End Function

        ' Descripcion: Actualiza en la base de datos la información de la entidad de datos.
        ' Entradas: Objeto de datos de tipo CLS_TipoDocumentoInfo
        ' Salidas: Resultado de la operación.
        Public Function Update(ByVal EntityObject As CLS_TipoDocumentoInfo) As Integer

            ' Rewrites every column of an existing record, using the system connection string.
            Try
                Dim Resultado As Integer
                If Not EntityObject Is Nothing Then

                    With EntityObject

                        Dim listValues As New List(Of CLS_FieldValues)

                        'Llenar la información de la tabla.
                        With EntityObject
                            ' num_doc is sent among the values, and Id is also passed to
                            ' UpdateinBook as the record key. Id must therefore already hold the
                            ' stored num_doc, for example from GetEntityObject or as set by
                            ' Replicate.
                            listValues.Add(New CLS_FieldValues("num_doc", .Id, FieldType.Numeric))
                            listValues.Add(New CLS_FieldValues("Nombre", .Nombre, FieldType.Generic))
                            listValues.Add(New CLS_FieldValues("EntradaSalida", .EntradaSalida, FieldType.Generic))
                            listValues.Add(New CLS_FieldValues("AfectaExistenci", .AfectaExistenci, FieldType.Generic))
                            listValues.Add(New CLS_FieldValues("GeneraSalida", .GeneraSalida, FieldType.Generic))
                            listValues.Add(New CLS_FieldValues("Modificable", .Modificable, FieldType.Generic))
                            listValues.Add(New CLS_FieldValues("ControldePrecio", .ControldePrecio, FieldType.Generic))
                            listValues.Add(New CLS_FieldValues("TipodeDocumento", .TipodeDocumento, FieldType.Numeric))
                            listValues.Add(New CLS_FieldValues("Relacion1", .Relacion1, FieldType.Numeric))
                            listValues.Add(New CLS_FieldValues("Relacion2", .Relacion2, FieldType.Numeric))
                            listValues.Add(New CLS_FieldValues("NextFolio", .NextFolio, FieldType.Numeric))
                            listValues.Add(New CLS_FieldValues("GeneraPoliza", .GeneraPoliza, FieldType.Generic))

                        End With

                        ' The integer from UpdateinBook becomes the method's result. The Nothing
                        ' argument is passed as-is.
                        Resultado = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, listValues, Nothing, .Id, CONFIG.SystemConnectionString)

                        Update = Resultado

                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Tipo de Documento.")
                End If
            Catch ex As Exception
                Dim errmsg As String = String.Format("CLS_TipoDocumentoDAL.Update: {0}", ex.Message)
                Console.WriteLine(errmsg)
                Throw New Exception(errmsg)
            Finally

            End Try
        End Function

        ''' <summary>
        ''' Same as Update, except the write goes to the caller's connection string. Replicate calls
        ''' this overload for rows that already exist.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_TipoDocumentoInfo, ByVal ConnString As String) As Integer

            Try
                Dim Resultado As Integer
                If Not EntityObject Is Nothing Then

                    With EntityObject

                        Dim listValues As New List(Of CLS_FieldValues)

                        'Llenar la información de la tabla.
                        With EntityObject
                            listValues.Add(New CLS_FieldValues("num_doc", .Id, FieldType.Numeric))
                            listValues.Add(New CLS_FieldValues("Nombre", .Nombre, FieldType.Generic))
                            listValues.Add(New CLS_FieldValues("EntradaSalida", .EntradaSalida, FieldType.Generic))
                            listValues.Add(New CLS_FieldValues("AfectaExistenci", .AfectaExistenci, FieldType.Generic))
                            listValues.Add(New CLS_FieldValues("GeneraSalida", .GeneraSalida, FieldType.Generic))
                            listValues.Add(New CLS_FieldValues("Modificable", .Modificable, FieldType.Generic))
                            listValues.Add(New CLS_FieldValues("ControldePrecio", .ControldePrecio, FieldType.Generic))
                            listValues.Add(New CLS_FieldValues("TipodeDocumento", .TipodeDocumento, FieldType.Numeric))
                            listValues.Add(New CLS_FieldValues("Relacion1", .Relacion1, FieldType.Numeric))
                            listValues.Add(New CLS_FieldValues("Relacion2", .Relacion2, FieldType.Numeric))
                            listValues.Add(New CLS_FieldValues("NextFolio", .NextFolio, FieldType.Numeric))
                            listValues.Add(New CLS_FieldValues("GeneraPoliza", .GeneraPoliza, FieldType.Generic))

                        End With

                        ' The key is .Id of the entity, which Replicate has just overwritten with
                        ' the num_doc found in the target table.
                        Resultado = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, listValues, Nothing, .Id, ConnString)

                        Update = Resultado

                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Tipo de Documento.")
                End If
            Catch ex As Exception
                Dim errmsg As String = String.Format("CLS_TipoDocumentoDAL.Update: {0}", ex.Message)
                Console.WriteLine(errmsg)
                Throw New Exception(errmsg)
            Finally

            End Try
        End Function


        ''' <summary>
        ''' Upserts the entity into the database behind ConnString, matching records on
        ''' TipodeDocumento rather than on num_doc. For example, if the target table holds num_doc 7
        ''' with TipodeDocumento 3 and the entity has TipodeDocumento 3, the entity's Id becomes 7
        ''' and that row is updated. If no row has TipodeDocumento 3, a new row is inserted.
        ''' </summary>
        Public Function Replicate(ByVal EntityObject As CLS_TipoDocumentoInfo, ByVal ConnString As String) As Integer

            Dim Resultado As Integer = 0
            Try

                'primero verificamos si el registro ya existe dentro de la tabla
                Dim tableName As String = GetHeaderTableName(BookName, ConnString)
                ' TipodeDocumento is sent as the @TipodeDocumento parameter instead of being
                ' formatted into the SQL text. A Nothing entity fails here, before Insert or
                ' Update can check for it, so the error carries the Replicate label instead.
                Dim DT As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and TipodeDocumento = @TipodeDocumento", tableName), ConnString, New Dictionary(Of String, Object) From {{"@TipodeDocumento", EntityObject.TipodeDocumento}})
                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                    'entonces lo actualizamos
                    EntityObject.Id = CInt(DT.Rows(0)("num_doc"))
                    ' Id on the caller's object is overwritten with the target's num_doc, so the
                    ' caller sees the target key after the call. When several rows share the
                    ' TipodeDocumento, the first returned row decides which one is updated.
                    Resultado = Update(EntityObject, ConnString)
                Else
                    'aqui es directamente una inserción
                    Resultado = Insert(EntityObject, ConnString)
                End If

                ' Returns whatever the chosen Update or Insert returned.
                Replicate = Resultado

            Catch ex As Exception
                ' Errors from Update or Insert are wrapped a second time, so the message reads
                ' like "CLS_TipoDocumentoDAL.Replicate: CLS_TipoDocumentoDAL.Update: ...", and
                ' each layer writes its own line to the console.
                Dim errmsg As String = String.Format("CLS_TipoDocumentoDAL.Replicate: {0}", ex.Message)
                Console.WriteLine(errmsg)
                Throw New Exception(errmsg)
            Finally

            End Try

        End Function

#End Region

#Region "Metodos del Sistema"
        ''' <summary>
        ''' The class holds no instance state. Every method works only from the constants, CONFIG
        ''' and its arguments, so one instance can serve any number of calls.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
#End Region

    End Class
End Namespace

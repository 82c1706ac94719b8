Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace ComprasCore.DataLayer
''' <summary>
''' Clase encargada del acceso a datos de la entidad de Tipos de Documentos
''' </summary>
''' 
Public Class CLS_TipoDocumentoDAL
    ''' <summary>
    ''' BookName is the key handed to the eBOOK layer. GetHeaderTableName turns it into the physical
    ''' header table, and InsertinBook and UpdateinBook write through it.
    ''' </summary>
    Public Const BookName As String = "COM_TipoDocumento"
    ''' <summary>
    ''' GetTiposDocumento uses this name directly as the table to query. GetEntityObject and
    ''' Replicate instead ask eBOOK for the header table that belongs to BookName.
    ''' </summary>
    Public Const HeaderTableName As String = "COM_TipoDocumentoENC"
    Public Const DetailTableName As String = "COM_TipoDocumentoDET"
    Public Const BindingName As String = "Binding-COM_TipoDocumento"
    Public Const SubSetName As String = "SubSet-COM_TipoDocumento"

    ''' <summary>
    ''' Loads one document type by its num_doc key from the header table on the system connection.
    ''' When no row matches, it returns a new CLS_TipoDocumentoInfo with its members at their
    ''' defaults rather than Nothing, so callers cannot tell "not found" from the return value being
    ''' Nothing.
    ''' </summary>
    Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_TipoDocumentoInfo
        Dim sErrMsg As String
        Try
            ' The table name is resolved on every call through eBOOK, using the same system
            ' connection string as the query that follows.
            Dim HeaderTable As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            'Selecciono el objeto
            Dim dtResults As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", HeaderTable, Num_Doc), _
                                                                                PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            Dim objEntidad As New CLS_TipoDocumentoInfo
            ' Only the first row is read. Relacion1 and Relacion2 tolerate NULL. The other columns
            ' are assigned directly, so a NULL in Nombre, NextFolio and the rest fails the
            ' conversion, and the Catch block wraps that failure.
            If Not dtResults Is Nothing AndAlso dtResults.Rows.Count > 0 Then
                'Cargo los datos
                objEntidad.Id = dtResults.Rows(0)("num_doc")
                objEntidad.Nombre = dtResults.Rows(0)("Nombre")
                objEntidad.Modificable = dtResults.Rows(0)("Modificable")
                objEntidad.ControldePrecio = dtResults.Rows(0)("ControldePrecio")
                objEntidad.TipodeDocumento = dtResults.Rows(0)("TipodeDocumento")
                ' IIf evaluates both of its arguments, then picks one. A DBNull Relacion1 becomes
                ' 0, and a stored 5 stays 5.
                objEntidad.Relacion1 = IIf(IsDBNull(dtResults.Rows(0)("Relacion1")), 0, dtResults.Rows(0)("Relacion1"))
                objEntidad.Relacion2 = IIf(IsDBNull(dtResults.Rows(0)("Relacion2")), 0, dtResults.Rows(0)("Relacion2"))
                objEntidad.NextFolio = dtResults.Rows(0)("NextFolio")
                objEntidad.GeneraPoliza = dtResults.Rows(0)("GeneraPoliza")
            End If
            ' Reached both when a row was loaded and when none matched. In the second case the
            ' object is still returned empty.
            Return objEntidad
        Catch ex As Exception
            ' Every failure in the method, including the query, is written to the console. It is
            ' then thrown again as a plain Exception whose message is prefixed with the class and
            ' method name. Only ex.Message is carried over.
            sErrMsg = String.Format("CLS_TipoDocumentoDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(sErrMsg)
            Throw New Exception(sErrMsg)
        End Try
    End Function

    ''' <summary>
    ''' Works like the integer overload, but the WHERE clause is "num_doc &gt; 0 and " followed by
    ''' the caller's text. Filtro must therefore be a complete condition over the header table's
    ''' columns. For example, Filtro = "Nombre = 'X'" produces "where num_doc &gt; 0 and Nombre =
    ''' 'X'". With no ORDER BY, which matching row comes first is left to the database.
    ''' </summary>
    Public Function GetEntityObject(ByVal Filtro As String) As CLS_TipoDocumentoInfo
        Dim sErrMsg As String
        Try
            Dim HeaderTable As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            'Selecciono el objeto
            Dim dtResults As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > {1} and {2} ", HeaderTable, _
                                                                                "0", _
                                                                                Filtro), _
                                                                                PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            ' As in the integer overload, an empty object is returned when the filter matches
            ' nothing. Rows with num_doc of 0 or less are never candidates.
            Dim objEntidad As New CLS_TipoDocumentoInfo
            If Not dtResults Is Nothing AndAlso dtResults.Rows.Count > 0 Then
                'Cargo los datos
                objEntidad.Id = dtResults.Rows(0)("num_doc")
                objEntidad.Nombre = dtResults.Rows(0)("Nombre")
                objEntidad.Modificable = dtResults.Rows(0)("Modificable")
                objEntidad.ControldePrecio = dtResults.Rows(0)("ControldePrecio")
                objEntidad.TipodeDocumento = dtResults.Rows(0)("TipodeDocumento")
                objEntidad.Relacion1 = IIf(IsDBNull(dtResults.Rows(0)("Relacion1")), 0, dtResults.Rows(0)("Relacion1"))
                objEntidad.Relacion2 = IIf(IsDBNull(dtResults.Rows(0)("Relacion2")), 0, dtResults.Rows(0)("Relacion2"))
                objEntidad.NextFolio = dtResults.Rows(0)("NextFolio")
                objEntidad.GeneraPoliza = dtResults.Rows(0)("GeneraPoliza")
            End If
            Return objEntidad
        Catch ex As Exception
            sErrMsg = String.Format("CLS_TipoDocumentoDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(sErrMsg)
            Throw New Exception(sErrMsg)
        End Try
    End Function
    ''' <summary>
    ''' Consigue todos los tipos de documento de la empresa
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTiposDocumento() As List(Of CLS_TipoDocumentoInfo)
        ' Reads every row with num_doc > 0 from the table named by HeaderTableName on the system
        ' connection. It maps each row to a new entity in the order the query returns them.
        Dim sErrMsg As String
        Dim lstResults As List(Of CLS_TipoDocumentoInfo) = Nothing
        ' The list is created before the query. If no rows come back, callers get an empty list,
        ' never Nothing.
        Dim lstEntidaes As New List(Of CLS_TipoDocumentoInfo)
        Try
            'Selecciono el objeto
            Dim dtResults As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0", HeaderTableName), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            If Not dtResults Is Nothing AndAlso dtResults.Rows.Count > 0 Then
                For I = 0 To dtResults.Rows.Count - 1
                    Dim objEntidad As New CLS_TipoDocumentoInfo
                    'Cargo los datos
                    objEntidad.Id = dtResults.Rows(I)("num_doc")
                    objEntidad.Nombre = dtResults.Rows(I)("Nombre")
                    objEntidad.Modificable = dtResults.Rows(I)("Modificable")
                    objEntidad.ControldePrecio = dtResults.Rows(I)("ControldePrecio")
                    ' In this loop, TipodeDocumento and NextFolio also map DBNull to 0, which
                    ' GetEntityObject does not do. Nombre, Modificable, ControldePrecio and
                    ' GeneraPoliza are still assigned directly.
                    objEntidad.TipodeDocumento = IIf(IsDBNull(dtResults.Rows(I)("TipodeDocumento")), 0, dtResults.Rows(I)("TipodeDocumento"))
                    objEntidad.Relacion1 = IIf(IsDBNull(dtResults.Rows(I)("Relacion1")), 0, dtResults.Rows(I)("Relacion1"))
                    objEntidad.Relacion2 = IIf(IsDBNull(dtResults.Rows(I)("Relacion2")), 0, dtResults.Rows(I)("Relacion2"))
                    objEntidad.NextFolio = IIf(IsDBNull(dtResults.Rows(I)("NextFolio")), 0, dtResults.Rows(I)("NextFolio"))
                    objEntidad.GeneraPoliza = dtResults.Rows(I)("GeneraPoliza")
                    lstEntidaes.Add(objEntidad)
                Next
            End If
            lstResults = lstEntidaes
            Return lstResults
        Catch ex As Exception
            sErrMsg = String.Format("CLS_TipoDocumentoDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(sErrMsg)
            Throw New Exception(sErrMsg)
        End Try
    End Function

    ''' <summary>
    ''' Builds one name/value pair per column for every field except num_doc. num_doc is not
    ''' supplied here and is left to InsertinBook. The insert runs on the system connection, and the
    ''' method returns whatever InsertinBook returns. A Nothing argument throws inside the Try, so
    ''' the caller receives "CLS_TipoDocumentoDAL.Insert: No recibí…".
    ''' </summary>
    Public Function Insert(ByVal EntityObject As CLS_TipoDocumentoInfo) As Integer
        Dim sErrMsg As String
        Try
            If Not EntityObject Is Nothing Then
                'Prepara la estructura para insertar nuevo registro
                Dim lstIni As New List(Of CLS_FieldValues)
                With EntityObject
                    lstIni.Add(New CLS_FieldValues("Nombre", .Nombre))
                    lstIni.Add(New CLS_FieldValues("Modificable", .Modificable))
                    lstIni.Add(New CLS_FieldValues("ControldePrecio", .ControldePrecio))
                    ' Only TipodeDocumento, Relacion1, Relacion2 and NextFolio are tagged
                    ' NumericField. Nombre, Modificable, ControldePrecio and GeneraPoliza use the
                    ' two-argument CLS_FieldValues constructor. Adding a column means adding it to
                    ' both Insert overloads and both Update overloads.
                    lstIni.Add(New CLS_FieldValues("TipodeDocumento", .TipodeDocumento, eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("Relacion1", .Relacion1, eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("Relacion2", .Relacion2, eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("NextFolio", .NextFolio, eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("GeneraPoliza", .GeneraPoliza))
                End With
                'INSERT
                Return eBOOK.DataLayer.Functions.InsertinBook(BookName, lstIni, Nothing, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Else
                Throw New Exception("No recibí el parámetro de Tipo de Documento.")
            End If
        Catch ex As Exception
            sErrMsg = String.Format("CLS_TipoDocumentoDAL.Insert: {0}", ex.Message)
            Console.WriteLine(sErrMsg)
            Throw New Exception(sErrMsg)
        End Try
    End Function

    ''' <summary>
    ''' Identical to the one-argument Insert except that it writes to ConnString instead of the
    ''' system connection. Replicate calls this overload to create a row in another database.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As CLS_TipoDocumentoInfo, ByVal ConnString As String) As Integer
        Dim sErrMsg As String
        Try
            If Not EntityObject Is Nothing Then
                'Prepara la estructura para insertar nuevo registro
                Dim lstIni As New List(Of CLS_FieldValues)
                With EntityObject
                    lstIni.Add(New CLS_FieldValues("Nombre", .Nombre))
                    lstIni.Add(New CLS_FieldValues("Modificable", .Modificable))
                    lstIni.Add(New CLS_FieldValues("ControldePrecio", .ControldePrecio))
                    lstIni.Add(New CLS_FieldValues("TipodeDocumento", .TipodeDocumento, eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("Relacion1", .Relacion1, eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("Relacion2", .Relacion2, eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("NextFolio", .NextFolio, eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("GeneraPoliza", .GeneraPoliza))
                End With
                'INSERT
                Return eBOOK.DataLayer.Functions.InsertinBook(BookName, lstIni, Nothing, ConnString)
            Else
                Throw New Exception("No recibí el parámetro de Tipo de Documento.")
            End If
        Catch ex As Exception
            sErrMsg = String.Format("CLS_TipoDocumentoDAL.Insert: {0}", ex.Message)
            Console.WriteLine(sErrMsg)
            Throw New Exception(sErrMsg)
        End Try
    End Function

    ''' <summary>
    ''' Sends every field plus num_doc, and passes .Id to UpdateinBook as the record to change, on
    ''' the system connection. Id must already hold the target row's num_doc. Replicate guarantees
    ''' this by copying it from its lookup first.
    ''' </summary>
    Public Function Update(ByVal EntityObject As CLS_TipoDocumentoInfo) As Integer
        Dim sErrMsg As String
        Try
            If Not EntityObject Is Nothing Then
                With EntityObject
                    'Prepara la estructura para actualizar el registro
                    Dim lstIni As New List(Of CLS_FieldValues)
                    ' The key is sent as text tagged NumericField: an Id of 42 is added as "42".
                    lstIni.Add(New CLS_FieldValues("num_doc", CStr(.Id), eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("Nombre", .Nombre))
                    lstIni.Add(New CLS_FieldValues("Modificable", .Modificable))
                    lstIni.Add(New CLS_FieldValues("ControldePrecio", .ControldePrecio))
                    lstIni.Add(New CLS_FieldValues("TipodeDocumento", .TipodeDocumento, eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("Relacion1", .Relacion1, eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("Relacion2", .Relacion2, eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("NextFolio", .NextFolio, eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("GeneraPoliza", .GeneraPoliza))
                    'UPDATE
                    Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, lstIni, Nothing, .Id, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                End With
            Else
                Throw New Exception("No recibí el parámetro de Tipo de Documento.")
            End If
        Catch ex As Exception
            sErrMsg = String.Format("CLS_TipoDocumentoDAL.Update: {0}", ex.Message)
            Console.WriteLine(sErrMsg)
            Throw New Exception(sErrMsg)
        End Try
    End Function
    ''' <summary>
    ''' Same field list and key handling as the one-argument Update, but against ConnString.
    ''' Replicate uses this overload after it has found a matching row.
    ''' </summary>
    Public Function Update(ByVal EntityObject As CLS_TipoDocumentoInfo, ByVal ConnString As String) As Integer
        Dim sErrMsg As String
        Try
            If Not EntityObject Is Nothing Then
                With EntityObject
                    'Prepara la estructura para actualizar el registro
                    Dim lstIni As New List(Of CLS_FieldValues)
                    lstIni.Add(New CLS_FieldValues("num_doc", CStr(.Id), eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("Nombre", .Nombre))
                    lstIni.Add(New CLS_FieldValues("Modificable", .Modificable))
                    lstIni.Add(New CLS_FieldValues("ControldePrecio", .ControldePrecio))
                    lstIni.Add(New CLS_FieldValues("TipodeDocumento", .TipodeDocumento, eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("Relacion1", .Relacion1, eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("Relacion2", .Relacion2, eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("NextFolio", .NextFolio, eBOOK.DataLayer.ModEnums.FieldType.NumericField))
                    lstIni.Add(New CLS_FieldValues("GeneraPoliza", .GeneraPoliza))
                    'UPDATE
                    Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, lstIni, Nothing, .Id, ConnString)
                End With
            Else
                Throw New Exception("No recibí el parámetro de Tipo de Documento.")
            End If
        Catch ex As Exception
            sErrMsg = String.Format("CLS_TipoDocumentoDAL.Update: {0}", ex.Message)
            Console.WriteLine(sErrMsg)
            Throw New Exception(sErrMsg)
        End Try
    End Function
    ''' <summary>
    ''' Performs an upsert on ConnString, keyed by TipodeDocumento rather than by Id. Source and
    ''' target can therefore hold the same document type under different num_doc values. For
    ''' example, a source object with Id 7 and TipodeDocumento 3, facing a target row with num_doc
    ''' 12 and TipodeDocumento 3, gets Id set to 12 and is updated. If the target has no such row,
    ''' it is inserted.
    ''' </summary>
    Public Function Replicate(ByVal EntityObject As CLS_TipoDocumentoInfo, _
                          ByVal ConnString As String) As Integer
        'Declara variables
        Dim sErrMsg As String
        Dim iResult As Integer = 0

        Try
            'Valida si existe el objeto en la base de datos
            'Primero busca si existe el documento
            Dim dtResults As DataTable
            ' Resolved on ConnString, not the system connection, so the lookup targets the same
            ' database that Update or Insert will write to.
            Dim HeaderTable As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, ConnString)
            'Selecciona el objeto
            dtResults = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and TipodeDocumento = @TipodeDocumento", HeaderTable), ConnString, New Dictionary(Of String, Object) From {{"@TipodeDocumento", EntityObject.TipodeDocumento}})

            'Si hay objeto entonces hace un UPDATE
            If Not dtResults Is Nothing AndAlso dtResults.Rows.Count > 0 Then
                ' This overwrites the caller's EntityObject.Id, so the caller sees the target's
                ' num_doc after the call. If several rows share the TipodeDocumento, the first one
                ' returned is used.
                EntityObject.Id = CInt(dtResults.Rows(0)("num_doc"))
                ' The ConnString overload is required here. The one-argument Update would write to
                ' the system connection instead of the database that was searched.
                iResult = Me.Update(EntityObject, ConnString)
            Else
                'Inserta nuevo objeto en la base
                iResult = Me.Insert(EntityObject, ConnString)
            End If

            'Regresa el resultado
            Replicate = iResult
        Catch ex As Exception
            sErrMsg = String.Format("CLS_TipoDocumentoDAL.Replicate: {0}", ex.Message)
            Console.WriteLine(sErrMsg)
            Throw New Exception(sErrMsg)
        End Try
    End Function
End Class
End Namespace

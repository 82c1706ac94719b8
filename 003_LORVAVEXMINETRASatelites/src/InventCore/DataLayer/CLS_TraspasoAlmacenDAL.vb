' Reads, inserts and updates inventory transfer documents stored as an eBOOK book with a header
' table and a detail table. Both read methods resolve the real table names from the book at run
' time, load the single header row for a document number into a CLS_TraspasoAlmacenInfo, then
' append one CLS_TraspasoAlmacenDETInfo per detail row. Insert and Update write only header fields
' through the eBOOK helper functions and leave the detail untouched. Each public method has the
' same error contract: any failure is written to the console and rethrown as a plain Exception
' prefixed with the class and method name.
Imports System.Data
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Namespace InventCore.DataLayer
    Public Class CLS_TraspasoAlmacenDAL

        ''' <summary>
        ''' BookName is the key passed to the eBOOK functions, both to resolve table names and to
        ''' insert or update records.
        ''' </summary>
        Public Const BookName As String = "INV_TraspasoAlmacen"
        Public Const HeaderTableName As String = "INV_TraspasoAlmacenENC"
        Public Const DetailTableName As String = "INV_TraspasoAlmacenDET"
        Public Const BindingName As String = "Binding-INV_TraspasoAlmacen"
        Public Const SubSetName As String = "SubSet-INV_TraspasoAlmacen"

        ''' <summary>
        ''' Builds one transfer for Num_Doc using the stored Existencia of each detail row as is;
        ''' GetEntityObjectTraspaso differs only in adjusting that value.
        ''' </summary>
        Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_TraspasoAlmacenInfo
            Try
                ' The physical table names come from the book definition on each call rather than
                ' from the HeaderTableName and DetailTableName constants.
                Dim HeaderTable As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Dim DetailTable As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetDetailTableName(BookName, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Dim dtTraspaso As DataTable
                ' Num_Doc is an Integer, so formatting it straight into the SQL text can only
                ' produce a number.
                Dim SQL As String = String.Format("Select * from {0} where num_doc = {1}", HeaderTable, Num_Doc)
                dtTraspaso = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQL, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Dim FInfo As New CLS_TraspasoAlmacenInfo
                ' When no header row matches, FInfo keeps its default values and the detail query
                ' below still runs with the same Num_Doc.
                If dtTraspaso IsNot Nothing AndAlso dtTraspaso.Rows.Count > 0 Then
                    ' IIf evaluates both branches, but the row value is only read, so a DBNull
                    ' column simply falls back to 0 or an empty string.
                    FInfo.Id = IIf(IsDBNull(dtTraspaso.Rows(0)("num_doc")), 0, dtTraspaso.Rows(0)("num_doc"))
                    FInfo.Almacen = IIf(IsDBNull(dtTraspaso.Rows(0)("Almacen")), "", dtTraspaso.Rows(0)("Almacen"))
                    FInfo.Estatus = IIf(IsDBNull(dtTraspaso.Rows(0)("Estatus")), 0, dtTraspaso.Rows(0)("Estatus"))
                    FInfo.DocEntrada = IIf(IsDBNull(dtTraspaso.Rows(0)("DocEntrada")), 0, dtTraspaso.Rows(0)("DocEntrada"))
                    FInfo.Observaciones1 = IIf(IsDBNull(dtTraspaso.Rows(0)("Observaciones1")), "", dtTraspaso.Rows(0)("Observaciones1"))
                    FInfo.Observaciones2 = IIf(IsDBNull(dtTraspaso.Rows(0)("Observaciones2")), "", dtTraspaso.Rows(0)("Observaciones2"))
                End If
                ' The num_doc>0 condition means a Num_Doc of zero or less never returns detail
                ' rows, so such a call yields an empty Detalle list.
                SQL = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", DetailTable, Num_Doc)
                dtTraspaso = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQL, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Dim lista As New List(Of CLS_TraspasoAlmacenDETInfo)
                If dtTraspaso IsNot Nothing AndAlso dtTraspaso.Rows.Count > 0 Then
                    For Each Row In dtTraspaso.Rows
                        Dim det As New CLS_TraspasoAlmacenDETInfo
                        ' Detail columns are assigned directly with no DBNull check, unlike the
                        ' header; a conversion failure here ends in the catch block.
                        det.Id = Row("idDet")
                        det.Articulo = Row("Articulo")
                        det.Descripcion = Row("Descripcion")
                        det.Existencia = Row("Existencia")
                        det.PrecioPromedio = Row("PrecioPromedio")
                        det.Unidades = Row("Unidades")
                        FInfo.Detalle.Add(det)
                    Next
                End If
                ' The result is returned even when neither query found rows, so callers cannot
                ' tell a missing document from an empty one by exceptions alone.
                Return FInfo
            Catch ex As Exception
                ' The new Exception carries only the message text, so callers see the method
                ' prefix plus the original message but not the original exception type.
                Dim Msg As String = String.Format("CLS_TraspasoAlmacenDAL.GetEntityObject: {0}", ex.Message)
                System.Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Writes a new header record on the system connection; num_doc is not sent, so its value
        ''' is left to the eBOOK insert routine.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_TraspasoAlmacenInfo) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    ' Set the fields to use for the insert
                    Dim FieldValues As New List(Of CLS_FieldValues)
                    With EntityObject
                        ' Almacen and the two Observaciones fields are sent as Text, while Estatus
                        ' and DocEntrada are sent as N_Deci.
                        FieldValues.Add(New CLS_FieldValues("Almacen", .Almacen, ModEnums.FieldType.Text))
                        FieldValues.Add(New CLS_FieldValues("Estatus", .Estatus, ModEnums.FieldType.N_Deci))
                        FieldValues.Add(New CLS_FieldValues("DocEntrada", .DocEntrada, ModEnums.FieldType.N_Deci))
                        FieldValues.Add(New CLS_FieldValues("Observaciones1", .Observaciones1, ModEnums.FieldType.Text))
                        FieldValues.Add(New CLS_FieldValues("Observaciones2", .Observaciones2, ModEnums.FieldType.Text))
                    End With
                    'No se insertan valores en el detalle porque se edita fuera de Minetra
                    Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_TraspasoAlmacenDAL.BookName, FieldValues, Nothing, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Else
                    ' A Nothing entity is turned into an exception here and then rewrapped by the
                    ' catch below, so the final message carries the Insert prefix.
                    Throw New Exception("No recibí el parámetro de Departamento.")
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_TraspasoAlmacenDAL.Insert: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        ''' <summary>
        ''' Same field list as the other Insert, but the record is written through the
        ''' caller-supplied connection string.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_TraspasoAlmacenInfo, ByVal ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    ' Set the fields to use for the insert
                    Dim FieldValues As New List(Of CLS_FieldValues)
                    With EntityObject
                        FieldValues.Add(New CLS_FieldValues("Almacen", .Almacen, ModEnums.FieldType.Text))
                        FieldValues.Add(New CLS_FieldValues("Estatus", .Estatus, ModEnums.FieldType.N_Deci))
                        FieldValues.Add(New CLS_FieldValues("DocEntrada", .DocEntrada, ModEnums.FieldType.N_Deci))
                        FieldValues.Add(New CLS_FieldValues("Observaciones1", .Observaciones1, ModEnums.FieldType.Text))
                        FieldValues.Add(New CLS_FieldValues("Observaciones2", .Observaciones2, ModEnums.FieldType.Text))
                    End With
                    'No se insertan valores en el detalle porque se edita fuera de Minetra
                    Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_TraspasoAlmacenDAL.BookName, FieldValues, Nothing, ConnString)
                Else
                    Throw New Exception("No recibí el parámetro de Departamento.")
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_TraspasoAlmacenDAL.Insert: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        ''' <summary>
        ''' Updates the header row identified by EntityObject.Id on the system connection, returning
        ''' the value given by UpdateinBook.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_TraspasoAlmacenInfo) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    With EntityObject
                        ' Set the fields to use for the update
                        Dim FieldValues As New List(Of CLS_FieldValues)
                        ' Id is both written as the num_doc field and passed separately as the
                        ' record key to UpdateinBook, so the two always match.
                        FieldValues.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.N_Deci))
                        FieldValues.Add(New CLS_FieldValues("Almacen", .Almacen, ModEnums.FieldType.Text))
                        FieldValues.Add(New CLS_FieldValues("Estatus", .Estatus, ModEnums.FieldType.N_Deci))
                        FieldValues.Add(New CLS_FieldValues("DocEntrada", .DocEntrada, ModEnums.FieldType.N_Deci))
                        FieldValues.Add(New CLS_FieldValues("Observaciones1", .Observaciones1, ModEnums.FieldType.Text))
                        FieldValues.Add(New CLS_FieldValues("Observaciones2", .Observaciones2, ModEnums.FieldType.Text))
                        'No se actualizan valores en el detalle porque se edita fuera de Minetra
                        Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(CLS_TraspasoAlmacenDAL.BookName, FieldValues, Nothing, .Id, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Departamento.")
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_TraspasoAlmacenDAL.Update: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        ''' <summary>
        ''' Connection-string variant of Update with the same field list and key handling.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_TraspasoAlmacenInfo, ByVal ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    With EntityObject
                        ' Set the fields to use for the update
                        Dim FieldValues As New List(Of CLS_FieldValues)
                        FieldValues.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.N_Deci))
                        FieldValues.Add(New CLS_FieldValues("Almacen", .Almacen, ModEnums.FieldType.Text))
                        FieldValues.Add(New CLS_FieldValues("Estatus", .Estatus, ModEnums.FieldType.N_Deci))
                        FieldValues.Add(New CLS_FieldValues("DocEntrada", .DocEntrada, ModEnums.FieldType.N_Deci))
                        FieldValues.Add(New CLS_FieldValues("Observaciones1", .Observaciones1, ModEnums.FieldType.Text))
                        FieldValues.Add(New CLS_FieldValues("Observaciones2", .Observaciones2, ModEnums.FieldType.Text))
                        'No se actualizan valores en el detalle porque se edita fuera de Minetra
                        Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(CLS_TraspasoAlmacenDAL.BookName, FieldValues, Nothing, .Id, ConnString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Departamento.")
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_TraspasoAlmacenDAL.Update: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        ''' <summary>
        ''' Same load as GetEntityObject, except that each detail line's Existencia is reduced by
        ''' the units already committed for that article in documents whose Estatus is 1.
        ''' </summary>
        Public Function GetEntityObjectTraspaso(ByVal Num_Doc As Integer) As CLS_TraspasoAlmacenInfo
            Try
                Dim HeaderTable As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Dim DetailTable As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetDetailTableName(BookName, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Dim dtTraspaso As DataTable
                Dim SQL As String = String.Format("Select * from {0} where num_doc = {1}", HeaderTable, Num_Doc)
                dtTraspaso = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQL, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Dim FInfo As New CLS_TraspasoAlmacenInfo
                If dtTraspaso IsNot Nothing AndAlso dtTraspaso.Rows.Count > 0 Then
                    FInfo.Id = IIf(IsDBNull(dtTraspaso.Rows(0)("num_doc")), 0, dtTraspaso.Rows(0)("num_doc"))
                    FInfo.Almacen = IIf(IsDBNull(dtTraspaso.Rows(0)("Almacen")), "", dtTraspaso.Rows(0)("Almacen"))
                    FInfo.Estatus = IIf(IsDBNull(dtTraspaso.Rows(0)("Estatus")), 0, dtTraspaso.Rows(0)("Estatus"))
                    FInfo.DocEntrada = IIf(IsDBNull(dtTraspaso.Rows(0)("DocEntrada")), 0, dtTraspaso.Rows(0)("DocEntrada"))
                    FInfo.Observaciones1 = IIf(IsDBNull(dtTraspaso.Rows(0)("Observaciones1")), "", dtTraspaso.Rows(0)("Observaciones1"))
                    FInfo.Observaciones2 = IIf(IsDBNull(dtTraspaso.Rows(0)("Observaciones2")), "", dtTraspaso.Rows(0)("Observaciones2"))
                End If
                SQL = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", DetailTable, Num_Doc)
                dtTraspaso = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQL, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Dim lista As New List(Of CLS_TraspasoAlmacenDETInfo)
                If dtTraspaso IsNot Nothing AndAlso dtTraspaso.Rows.Count > 0 Then
                    For Each Row In dtTraspaso.Rows
                        Dim det As New CLS_TraspasoAlmacenDETInfo
                        det.Id = Row("idDet")
                        det.Articulo = Row("Articulo")
                        det.Descripcion = Row("Descripcion")
                        ' Sums Unidades over every detail row joined by CVE_ENC to a header with
                        ' num_doc>0 and Estatus=1 for this Articulo, including the current
                        ' document if its own Estatus is 1; single quotes in the article code are
                        ' doubled so the literal stays intact.
                        SQL = String.Format("select sum(td.Unidades) from {0} td inner join {1} te on td.CVE_ENC = te.CVE_ENC where te.num_doc>0 and td.Articulo= '{2}' and te.Estatus=1 group by td.Articulo", DetailTable, HeaderTable, Replace(det.Articulo, "'", "''"))
                        Dim Unidades As Double = 0
                        ' A SUM over matching rows can come back as DBNull, in which case Unidades
                        ' stays 0 and Existencia is left unchanged.
                        If Not IsDBNull(LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar(SQL, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)) Then
                            Unidades = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar(SQL, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                        End If
                        ' Worked example: a stored Existencia of 50 with 12 units already
                        ' committed across Estatus 1 documents gives det.Existencia = 38.
                        det.Existencia = Row("Existencia") - Unidades
                        det.PrecioPromedio = Row("PrecioPromedio")
                        det.Unidades = Row("Unidades")
                        FInfo.Detalle.Add(det)
                    Next
                End If
                Return FInfo
            Catch ex As Exception
                ' Failures here are reported with the GetEntityObject prefix, so log lines from
                ' both read methods look the same.
                Dim Msg As String = String.Format("CLS_TraspasoAlmacenDAL.GetEntityObject: {0}", ex.Message)
                System.Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
    End Class
End Namespace

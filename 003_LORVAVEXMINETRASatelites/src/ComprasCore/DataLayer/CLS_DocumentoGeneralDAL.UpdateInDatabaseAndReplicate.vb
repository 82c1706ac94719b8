' Writes a purchasing document, a header plus its detail lines held in a CLS_DocumentoGeneralInfo,
' into the book named by BookName through the eBOOK data layer, and installs a database trigger.
' Update flattens the header and each detail line into lists of CLS_FieldValues (column name,
' value, field type) and hands them, with the document Id, to Functions.UpdateinBook. Replicate
' looks in the book's header table for a row whose num_doc equals the document Id. It routes to
' Update when that row exists and to Insert otherwise, so it acts as an upsert keyed on Id. Each
' public member catches any exception, prints a message prefixed with its own name to the console
' and throws a new plain Exception carrying that message.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace ComprasCore.DataLayer

    Partial Public Class CLS_DocumentoGeneralDAL

        ''' <summary>
        ''' Returns the integer produced by Functions.UpdateinBook for this document. Because every
        ''' failure is rethrown, the value is only returned on success.
        ''' </summary>
        Public Overloads Function Update(ByVal EntityObject As CLS_DocumentoGeneralInfo, ByVal ConnString As String) As Integer
            Dim data As Integer
            Try
                ' The null check sits inside the Try, so callers see this text prefixed with
                ' "CLS_DocumentoGeneralDAL.Update: " rather than on its own.
                If EntityObject Is Nothing Then Throw New Exception("No recibí el parámetro de Documento General.")

                With EntityObject
                    ' Each entry pairs a book column name, written as a string, with the current
                    ' property value and a FieldType tag. A column left out of this list is not
                    ' among the header values sent to the book.
                    Dim headervalues As New List(Of CLS_FieldValues)
                    With EntityObject
                        ' The tag is the only type information passed along with each value.
                        ' Numeric, character, timedate, logic and memo all appear in this header,
                        ' so a new column must be given the tag matching its book type.
                        headervalues.Add(New CLS_FieldValues("TipodeDocumento", .TipodeDocumento, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("ClaveProveedor", .ClaveProveedor, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("NombreProveedor", .NombreProveedor, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("ClaveDepartamen", .ClaveDepartamen, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("NombreDepartame", .NombreDepartame, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("Estatus", .Estatus, ModEnums.FieldType.character))

                        headervalues.Add(New CLS_FieldValues("TipoDescuento", .TipoDescuento, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("Descuento", .Descuento, ModEnums.FieldType.numeric))

                        headervalues.Add(New CLS_FieldValues("TotalSubTotal", .TotalSubTotal, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("TotalIVA", .TotalIVA, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("TotalDescuentos", .TotalDescuentos, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("TotalGeneral", .TotalGeneral, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("TipodeIVA", .TipodeIVA, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("Factura", .Factura, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("OrdendeCompra", .OrdendeCompra, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("Observaciones1", .Observaciones1, ModEnums.FieldType.character))

                        headervalues.Add(New CLS_FieldValues("Observaciones2", .Observaciones2, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("Documento", .Documento, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("REF1", .REF1, ModEnums.FieldType.numeric))

                        headervalues.Add(New CLS_FieldValues("REF2", .REF2, ModEnums.FieldType.numeric))
                        ' FechaDocumento, FechaEntrega and FechaOrdendeCom are the three header
                        ' values sent with the timedate tag.
                        headervalues.Add(New CLS_FieldValues("FechaDocumento", .FechaDocumento, ModEnums.FieldType.timedate))
                        headervalues.Add(New CLS_FieldValues("RetIVA", .RetIVA, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("RetISR", .RetISR, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("RetFlete", .RetFlete, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("RetIVAxArren", .RetIVAxArren, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("RetISRxArren", .RetISRxArren, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("GranTotal", .GranTotal, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("IEPS", .IEPS, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("Autorizada", .Autorizada, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("QuienAutoriza", .QuienAutoriza, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("ProcesadaOC", .ProcesadaOC, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("PorcTotalIVA", .PorcTotalIVA, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("TiempoEntrega", .TiempoEntrega, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("FechaEntrega", .FechaEntrega, ModEnums.FieldType.timedate))
                        headervalues.Add(New CLS_FieldValues("Uso", .Uso, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("NumRequisicion", .NumRequisicion, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("NumReqCompra", .NumReqCompra, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("DoctoSD", .DoctoSD, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("DoctoRA", .DoctoRA, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("DoctoRC", .DoctoRC, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("DoctoOrigen", .DoctoOrigen, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("Prioridad", .Prioridad, ModEnums.FieldType.character))
                        ' Definitiva is the only header value sent with the logic tag.
                        ' FueFaltante, which sits next to it, is sent as character.
                        headervalues.Add(New CLS_FieldValues("Definitiva", .Definitiva, ModEnums.FieldType.logic))
                        headervalues.Add(New CLS_FieldValues("FueFaltante", .FueFaltante, ModEnums.FieldType.character))
                        ' ClaveProveedSAP and CentroDeCosto are sent with the memo tag, unlike the
                        ' other text columns, which use character.
                        headervalues.Add(New CLS_FieldValues("ClaveProveedSAP", .ClaveProveedSAP, ModEnums.FieldType.memo))
                        headervalues.Add(New CLS_FieldValues("CentroDeCosto", .CentroDeCosto, ModEnums.FieldType.memo))
                        headervalues.Add(New CLS_FieldValues("TotalOC", .TotalOC, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("Monto", .Monto, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("TipodeCambio", .TipodeCambio, ModEnums.FieldType.numeric))
                        headervalues.Add(New CLS_FieldValues("DescripcionOrde", .DescripcionOrde, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("Moneda", .Moneda, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("NumerodeProveed", .NumerodeProveed, ModEnums.FieldType.character))
                        headervalues.Add(New CLS_FieldValues("FechaOrdendeCom", .FechaOrdendeCom, ModEnums.FieldType.timedate))
                    End With

                    ' Holds one inner list per detail line, in the same order as
                    ' EntityObject.Detalle. For example, a document with three lines yields three
                    ' lists of 26 entries each.
                    Dim detailvalues As New List(Of List(Of CLS_FieldValues))
                    Dim Record As List(Of CLS_FieldValues)
                    ' If Detalle is Nothing, For Each raises a NullReferenceException, which is
                    ' wrapped by the Catch below. An empty Detalle simply sends an empty detail
                    ' list.
                    For Each itemdet As CLS_DocumentoGeneralDETInfo In EntityObject.Detalle
                        ' A fresh list is created for every line so that each entry in
                        ' detailvalues refers to its own record rather than to one shared list.
                        Record = New List(Of CLS_FieldValues)
                        With itemdet
                            Record.Add(New CLS_FieldValues("Codigo", .Codigo, ModEnums.FieldType.character))
                            Record.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.character))
                            Record.Add(New CLS_FieldValues("Cantidad", .Cantidad, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("PrecioUnitario", .PrecioUnitario, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("SubTotal", .SubTotal, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("REFDET1", .REFDET1, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("PorcIVA", .PorcIVA, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("PorcIEPS", .PorcIEPS, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("ValorIVA", .ValorIVA, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("ValorIEPS", .ValorIEPS, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("Notas", .Notas, ModEnums.FieldType.character))
                            Record.Add(New CLS_FieldValues("CantSurtir", .CantSurtir, ModEnums.FieldType.numeric))

                            Record.Add(New CLS_FieldValues("Existencia", .Existencia, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("CantCompra", .CantCompra, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("Minimo", .Minimo, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("Maximo", .Maximo, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("CantSalidas", .CantSalidas, ModEnums.FieldType.numeric))

                            Record.Add(New CLS_FieldValues("CantReqCompra", .CantReqCompra, ModEnums.FieldType.numeric))

                            Record.Add(New CLS_FieldValues("DocSalida", .DocSalida, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("DocReqCompra", .DocReqCompra, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("DocReqAlmacen", .DocReqAlmacen, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("CantReqAlmacen", .CantReqAlmacen, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("CantAutCompra", .CantAutCompra, ModEnums.FieldType.numeric))
                            Record.Add(New CLS_FieldValues("CantFaltante", .CantFaltante, ModEnums.FieldType.numeric))

                            ' FolioProveedor is tagged numeric here, although the header's
                            ' supplier keys are sent as character.
                            Record.Add(New CLS_FieldValues("FolioProveedor", .FolioProveedor, ModEnums.FieldType.numeric))
                            ' Autorizado is the only detail value sent with the logic tag.
                            Record.Add(New CLS_FieldValues("Autorizado", .Autorizado, ModEnums.FieldType.logic))
                        End With
                        ' Records are appended in loop order, so position in detailvalues mirrors
                        ' position in Detalle.
                        detailvalues.Add(Record)
                    Next

                    ' .Id resolves against the outer With on EntityObject. Header, detail lines,
                    ' Id and the caller's connection string all go to the book layer in a single
                    ' call.
                    data = Functions.UpdateinBook(BookName, headervalues, detailvalues, .Id, ConnString)
                End With

            Catch ex As Exception
                ' The new Exception replaces the original one, so its type and stack trace are not
                ' kept. Only the message survives, with the method name added in front.
                Dim ErrMessage As String = String.Format("CLS_DocumentoGeneralDAL.Update: {0}", ex.Message)
                Console.WriteLine(ErrMessage)
                Throw New Exception(ErrMessage)
            End Try
            Return data
        End Function

        ''' <summary>
        ''' Picks Update or Insert depending on whether the header table already holds a row for
        ''' this document's Id, and returns that call's integer result.
        ''' </summary>
        Public Function Replicate(ByVal EntityObject As CLS_DocumentoGeneralInfo, ByVal ConnString As String) As Integer
            Dim result As Integer
            ' Starts at 0, but any failure rethrows, so a 0 is only returned if Update or Insert
            ' itself returned 0.
            Dim id As Integer = 0
            Try
                ' The header table name is resolved at run time from BookName on the caller's
                ' connection, instead of being fixed in the query text.
                Dim table As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, ConnString)
                ' The Id is placed into the SQL text by String.Format. A Nothing EntityObject
                ' fails here with a NullReferenceException, which is then wrapped by the Catch.
                Dim ds As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", table, EntityObject.Id), ConnString)

                ' A row whose num_doc matches leads to Update. For example, with Id 57 and an
                ' existing row for 57 the document is updated, while with no such row, or a null
                ' table, it is inserted.
                If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                    'UPDATE
                    id = Update(EntityObject, ConnString)
                Else
                    ' Insert receives the same entity and connection string, so the caller gets
                    ' one integer result whichever path is taken.
                    id = Insert(EntityObject, ConnString)
                End If
                ' Copies the chosen path's result to result, which is the value returned after the
                ' Try block.
                result = id
            Catch ex As Exception
                ' Same wrapping as in Update, with the prefix naming Replicate. A failure inside
                ' Update or Insert arrives here already prefixed and gets a second prefix.
                Dim ErrMessage As String = String.Format("CLS_DocumentoGeneralDAL.Replicate: {0}", ex.Message)
                Console.WriteLine(ErrMessage)
                Throw New Exception(ErrMessage)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Recreates the AFECTADOCUMENTO_INSERT trigger on the system database, taking no
        ''' parameters and using the connection string from PROCNASA GLOBAL CONFIG rather than one
        ''' supplied by the caller.
        ''' </summary>
        Public Sub ExecuteScript_AfectaDocumento_INSERT()
            Try
                ' The trigger is dropped first because in SQL Server a CREATE TRIGGER fails when a
                ' trigger of that name already exists. This makes the method safe to run again
                ' after a previous install.
                SqlHelper.ExecuteNonQuery("IF  EXISTS (SELECT * FROM sys.triggers WHERE object_id = OBJECT_ID(N'[dbo].[AFECTADOCUMENTO_INSERT]')) DROP TRIGGER [dbo].[AFECTADOCUMENTO_INSERT]",
                                          PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                ' Runs the AFECTADOCUMENTO_INSERT resource text as a single command on the same
                ' system connection, after the drop has completed.
                SqlHelper.ExecuteNonQuery(My.Resources.AFECTADOCUMENTO_INSERT, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)

            Catch ex As Exception
                ' If the drop succeeded and this step failed, the trigger stays absent until the
                ' method is run again. The error is reported through the same console message and
                ' new Exception as in the other members.
                Dim ErrMessage As String = String.Format("CLS_DocumentoGeneralDAL.ExecuteScript_AfectaDocumento_INSERT: {0}", ex.Message)
                Console.WriteLine(ErrMessage)
                Throw New Exception(ErrMessage)
            End Try
        End Sub
    End Class
End Namespace

Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace InventCore.DataLayer

    ''' <summary>
    ''' Data access for the inventory documents of the INV_DocumentoGeneral book (header and lines),
    ''' and the installers of the stock triggers on its tables. Counterpart of the ComprasCore
    ''' CLS_DocumentoGeneralDAL.
    ''' </summary>
    Public Class CLS_DocumentoGeneralDAL

#Region "Constants"
        ''' <summary>
        ''' The queries resolve the real header and detail table names with
        ''' Functions.GetHeaderTableName and GetDetailTableName, so these constants are not used in
        ''' the SQL below; BookName keys those lookups and the book writes.
        ''' </summary>
        Public Const BookName As String = "INV_DocumentoGeneral"
        Public Const HeaderTableName As String = "INV_DocumentoGeneralENC"
        Public Const DetailTableName As String = "INV_DocumentoGeneralDET"
#End Region

#Region "Select"

        ''' <summary>
        ''' Loads the first document matching Filtro with its lines. When none matches, a new empty
        ''' document comes back, not Nothing.
        ''' </summary>
        Public Function GetEntityObject(ByVal Filtro As String) As CLS_DocumentoGeneralInfo
            Try
                Dim TablaEncabezado As String = Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
                Dim TablaDetalle As String = Functions.GetDetailTableName(BookName, CONFIG.SystemConnectionString)
                ' Filtro is placed verbatim after "num_doc > 0 and", so it must be a valid SQL
                ' condition over the header columns. For example, "Documento = 120" yields "Select
                ' * from T where num_doc > 0 and Documento = 120". An OR inside Filtro needs its
                ' own parentheses, because AND binds tighter and could otherwise match rows with
                ' num_doc 0 or below.
                Dim DT As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and {1} ", TablaEncabezado, Filtro), CONFIG.SystemConnectionString)

                Dim Objeto As New CLS_DocumentoGeneralInfo
                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                    ' Only the first matching header is used and any further matches are dropped;
                    ' the query has no ORDER BY, so which row comes first is up to the database.
                    Objeto = GetEncabezado(DT.Rows(0))

                    ' The lines are fetched with the Id that GetEncabezado just read. For example,
                    ' header num_doc 15 loads every detail row with num_doc 15. With no ORDER BY,
                    ' Detalle keeps the order the database returns.
                    DT = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0) and (num_doc=@num_doc)", TablaDetalle), CONFIG.SystemConnectionString,
                                                    New Dictionary(Of String, Object) From {{"@num_doc", Objeto.Id}})
                    If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                        For Each row As DataRow In DT.Rows
                            Dim det As New CLS_DocumentoGeneralDETInfo
                            ' idDet is cast with no DBNull check, so every line must have one.
                            ' Each other line column falls back to "" or 0 when null.
                            det.Id = CInt(row("idDet"))
                            det.Codigo = CStr(IIf(IsDBNull(row("Codigo")), "", row("Codigo")))
                            det.Descripcion = CStr(IIf(IsDBNull(row("Descripcion")), "", row("Descripcion")))
                            det.Cantidad = CDbl(IIf(IsDBNull(row("Cantidad")), 0, row("Cantidad")))
                            det.PrecioUnitario = CDbl(IIf(IsDBNull(row("PrecioUnitario")), 0, row("PrecioUnitario")))
                            det.PorcIVA = CDbl(IIf(IsDBNull(row("PorcIVA")), 0, row("PorcIVA")))
                            det.ValorIVA = CDbl(IIf(IsDBNull(row("ValorIVA")), 0, row("ValorIVA")))
                            det.PorcIEPS = CDbl(IIf(IsDBNull(row("PorcIEPS")), 0, row("PorcIEPS")))
                            det.ValorIEPS = CDbl(IIf(IsDBNull(row("ValorIEPS")), 0, row("ValorIEPS")))
                            det.SubTotal = CDbl(IIf(IsDBNull(row("SubTotal")), 0, row("SubTotal")))
                            ' REFDET1 is read as a number (0 when null), matching the Numerico
                            ' type it is written with in GetCamposDetalle.
                            det.REFDET1 = CDbl(IIf(IsDBNull(row("REFDET1")), 0, row("REFDET1")))
                            Objeto.Detalle.Add(det)
                        Next
                    End If
                End If

                ' When no header matches, the new document returned has whatever defaults
                ' CLS_DocumentoGeneralInfo gives it, and no detail query is run.
                Return Objeto
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_DocumentoGeneralDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Every document header matching Filtro that has a date, newest first. The lines are not
        ''' loaded.
        ''' </summary>
        Public Function GetDocumentosXFiltro(ByVal Filtro As String) As List(Of CLS_DocumentoGeneralInfo)
            Try
                Dim TablaEncabezado As String = Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
                ' The same verbatim Filtro rule applies as in GetEntityObject. Because rows with a
                ' null FechaDocumento are excluded, the Now fallback in GetEncabezado never fires
                ' on this path.
                Dim DT As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and {1} and FechaDocumento is not null order by FechaDocumento desc ", TablaEncabezado, Filtro), CONFIG.SystemConnectionString)

                Dim Documentos As New List(Of CLS_DocumentoGeneralInfo)
                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                    For Each row As DataRow In DT.Rows
                        ' Only headers are mapped, so each document in the list has no lines
                        ' loaded; call GetEntityObject to get the lines.
                        Documentos.Add(GetEncabezado(row))
                    Next
                End If

                ' With no match the list is empty, not Nothing.
                Return Documentos
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_DocumentoGeneralDAL.GetDocumentosXFiltro: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' One header row as a document. Null text reads "", null numbers 0 and a null date Now.
        ''' </summary>
        Private Function GetEncabezado(ByVal row As DataRow) As CLS_DocumentoGeneralInfo
            Dim Objeto As New CLS_DocumentoGeneralInfo
            ' num_doc is null-checked here, unlike the other GetEntityObject methods, and maps to
            ' 0 when null.
            Objeto.Id = CInt(IIf(IsDBNull(row("num_doc")), 0, row("num_doc")))
            ' Numeric header columns are read as Double even where they hold codes such as
            ' TipodeDocumento or Documento, matching the Numerico fields that GetCamposEncabezado
            ' writes back.
            Objeto.TipodeDocumento = CDbl(IIf(IsDBNull(row("TipodeDocumento")), 0, row("TipodeDocumento")))
            Objeto.Documento = CDbl(IIf(IsDBNull(row("Documento")), 0, row("Documento")))
            Objeto.Estatus = CStr(IIf(IsDBNull(row("Estatus")), "", row("Estatus")))
            ' A null date becomes the time the row is read. If such a document is saved unchanged,
            ' that load time is written to FechaDocumento, because the header field list always
            ' includes the date.
            Objeto.FechaDocumento = CDate(IIf(IsDBNull(row("FechaDocumento")), Now, row("FechaDocumento")))
            Objeto.ClaveProveedor = CStr(IIf(IsDBNull(row("ClaveProveedor")), "", row("ClaveProveedor")))
            Objeto.NombreProveedor = CStr(IIf(IsDBNull(row("NombreProveedor")), "", row("NombreProveedor")))
            Objeto.RFCCliente = CStr(IIf(IsDBNull(row("RFCCliente")), "", row("RFCCliente")))
            Objeto.RSCliente = CStr(IIf(IsDBNull(row("RSCliente")), "", row("RSCliente")))
            Objeto.ClaveDepartamen = CStr(IIf(IsDBNull(row("ClaveDepartamen")), "", row("ClaveDepartamen")))
            Objeto.NombreDepartame = CStr(IIf(IsDBNull(row("NombreDepartame")), "", row("NombreDepartame")))
            Objeto.Factura = CStr(IIf(IsDBNull(row("Factura")), "", row("Factura")))
            Objeto.OrdendeCompra = CStr(IIf(IsDBNull(row("OrdendeCompra")), "", row("OrdendeCompra")))
            Objeto.DocDevolucion = CDbl(IIf(IsDBNull(row("DocDevolucion")), 0, row("DocDevolucion")))
            Objeto.DocumentoEntrad = CDbl(IIf(IsDBNull(row("DocumentoEntrad")), 0, row("DocumentoEntrad")))
            Objeto.Almacen = CStr(IIf(IsDBNull(row("Almacen")), "", row("Almacen")))
            Objeto.Observaciones1 = CStr(IIf(IsDBNull(row("Observaciones1")), "", row("Observaciones1")))
            Objeto.Observaciones2 = CStr(IIf(IsDBNull(row("Observaciones2")), "", row("Observaciones2")))
            Objeto.TipodeIVA = CStr(IIf(IsDBNull(row("TipodeIVA")), "", row("TipodeIVA")))
            Objeto.TipoDescuento = CStr(IIf(IsDBNull(row("TipoDescuento")), "", row("TipoDescuento")))
            Objeto.Descuento = CDbl(IIf(IsDBNull(row("Descuento")), 0, row("Descuento")))
            Objeto.PorImpuestos = CDbl(IIf(IsDBNull(row("PorImpuestos")), 0, row("PorImpuestos")))
            Objeto.TotalSubTotal = CDbl(IIf(IsDBNull(row("TotalSubTotal")), 0, row("TotalSubTotal")))
            Objeto.TotalDescuentos = CDbl(IIf(IsDBNull(row("TotalDescuentos")), 0, row("TotalDescuentos")))
            Objeto.TotalImpuestos = CDbl(IIf(IsDBNull(row("TotalImpuestos")), 0, row("TotalImpuestos")))
            Objeto.IEPS = CDbl(IIf(IsDBNull(row("IEPS")), 0, row("IEPS")))
            Objeto.TotalGeneral = CDbl(IIf(IsDBNull(row("TotalGeneral")), 0, row("TotalGeneral")))
            Objeto.RetIVA = CDbl(IIf(IsDBNull(row("RetIVA")), 0, row("RetIVA")))
            Objeto.RetISR = CDbl(IIf(IsDBNull(row("RetISR")), 0, row("RetISR")))
            Objeto.RetFlete = CDbl(IIf(IsDBNull(row("RetFlete")), 0, row("RetFlete")))
            Objeto.RetIVAxArren = CDbl(IIf(IsDBNull(row("RetIVAxArren")), 0, row("RetIVAxArren")))
            Objeto.RetISRxArren = CDbl(IIf(IsDBNull(row("RetISRxArren")), 0, row("RetISRxArren")))
            Objeto.GranTotal = CDbl(IIf(IsDBNull(row("GranTotal")), 0, row("GranTotal")))
            Objeto.REF1 = CDbl(IIf(IsDBNull(row("REF1")), 0, row("REF1")))
            Objeto.REF2 = CDbl(IIf(IsDBNull(row("REF2")), 0, row("REF2")))
            Return Objeto
        End Function

#End Region

#Region "Insert / Update"

        Public Function Insert(ByVal EntityObject As CLS_DocumentoGeneralInfo) As Integer
            Return Insert(EntityObject, CONFIG.SystemConnectionString)
        End Function

        ''' <summary>
        ''' Writes the header and all its lines in one call to the book of ConnString and returns the
        ''' new num_doc.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_DocumentoGeneralInfo, ByVal ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    ' Insert builds the header without num_doc (ConNumDoc False), so the book
                    ' assigns the number; the lines are sent in the same call and tied to the new
                    ' header there.
                    Return Functions.InsertinBook(BookName, GetCamposEncabezado(EntityObject, False), GetCamposDetalle(EntityObject), ConnString)
                Else
                    Throw New Exception("No recibí el parámetro de Documento General.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_DocumentoGeneralDAL.Insert: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Function Update(ByVal EntityObject As CLS_DocumentoGeneralInfo) As Integer
            Return Update(EntityObject, CONFIG.SystemConnectionString)
        End Function

        ''' <summary>
        ''' Rewrites the header and the lines of document Id in the book of ConnString.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_DocumentoGeneralInfo, ByVal ConnString As String) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    ' Update sends num_doc among the header fields (ConNumDoc True) and also as
                    ' the key argument. The line lists carry no idDet or num_doc, so only the Id
                    ' passed here links them to the document.
                    Return Functions.UpdateinBook(BookName, GetCamposEncabezado(EntityObject, True), GetCamposDetalle(EntityObject), EntityObject.Id, ConnString)
                Else
                    Throw New Exception("No recibí el parámetro de Documento General.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_DocumentoGeneralDAL.Update: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' The header field list for both writes. ConNumDoc decides whether num_doc is the first
        ''' entry: True for Update and False for Insert. A column added to GetEncabezado must also
        ''' be added here, or it will be read but never saved.
        ''' </summary>
        Private Function GetCamposEncabezado(ByVal EntityObject As CLS_DocumentoGeneralInfo, ByVal ConNumDoc As Boolean) As List(Of CLS_FieldValues)
            Dim Campos As New List(Of CLS_FieldValues)
            With EntityObject
                If ConNumDoc Then
                    Campos.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.Numerico))
                End If
                Campos.Add(New CLS_FieldValues("TipodeDocumento", .TipodeDocumento, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("Documento", .Documento, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("Estatus", .Estatus, ModEnums.FieldType.Texto))
                ' The date is sent as a Fecha field, so its FieldType differs from the Texto and
                ' Numerico entries around it.
                Campos.Add(New CLS_FieldValues("FechaDocumento", .FechaDocumento, ModEnums.FieldType.Fecha))
                Campos.Add(New CLS_FieldValues("ClaveProveedor", .ClaveProveedor, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("NombreProveedor", .NombreProveedor, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("RFCCliente", .RFCCliente, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("RSCliente", .RSCliente, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("ClaveDepartamen", .ClaveDepartamen, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("NombreDepartame", .NombreDepartame, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("Factura", .Factura, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("OrdendeCompra", .OrdendeCompra, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("DocDevolucion", .DocDevolucion, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("DocumentoEntrad", .DocumentoEntrad, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("Almacen", .Almacen, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("Observaciones1", .Observaciones1, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("Observaciones2", .Observaciones2, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("TipodeIVA", .TipodeIVA, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("TipoDescuento", .TipoDescuento, ModEnums.FieldType.Texto))
                Campos.Add(New CLS_FieldValues("Descuento", .Descuento, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("PorImpuestos", .PorImpuestos, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("TotalSubTotal", .TotalSubTotal, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("TotalDescuentos", .TotalDescuentos, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("TotalImpuestos", .TotalImpuestos, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("IEPS", .IEPS, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("TotalGeneral", .TotalGeneral, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("RetIVA", .RetIVA, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("RetISR", .RetISR, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("RetFlete", .RetFlete, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("RetIVAxArren", .RetIVAxArren, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("RetISRxArren", .RetISRxArren, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("GranTotal", .GranTotal, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("REF1", .REF1, ModEnums.FieldType.Numerico))
                Campos.Add(New CLS_FieldValues("REF2", .REF2, ModEnums.FieldType.Numerico))
            End With
            Return Campos
        End Function

        ''' <summary>
        ''' One field list per line, in Detalle order; each line gets a list of its own.
        ''' </summary>
        Private Function GetCamposDetalle(ByVal EntityObject As CLS_DocumentoGeneralInfo) As List(Of List(Of CLS_FieldValues))
            Dim Detalle As New List(Of List(Of CLS_FieldValues))
            ' A document with an empty Detalle produces an empty outer list, so the header is
            ' written with no lines. If Detalle is Nothing, the loop throws before any write.
            For Each det As CLS_DocumentoGeneralDETInfo In EntityObject.Detalle
                Dim Campos As New List(Of CLS_FieldValues)
                With det
                    ' idDet is not sent, so line identity is not carried into the write; a column
                    ' added to the detail read in GetEntityObject must also be added here to be
                    ' saved.
                    Campos.Add(New CLS_FieldValues("Codigo", .Codigo, ModEnums.FieldType.Texto))
                    Campos.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Texto))
                    Campos.Add(New CLS_FieldValues("Cantidad", .Cantidad, ModEnums.FieldType.Numerico))
                    Campos.Add(New CLS_FieldValues("PrecioUnitario", .PrecioUnitario, ModEnums.FieldType.Numerico))
                    Campos.Add(New CLS_FieldValues("PorcIVA", .PorcIVA, ModEnums.FieldType.Numerico))
                    Campos.Add(New CLS_FieldValues("ValorIVA", .ValorIVA, ModEnums.FieldType.Numerico))
                    Campos.Add(New CLS_FieldValues("PorcIEPS", .PorcIEPS, ModEnums.FieldType.Numerico))
                    Campos.Add(New CLS_FieldValues("ValorIEPS", .ValorIEPS, ModEnums.FieldType.Numerico))
                    Campos.Add(New CLS_FieldValues("SubTotal", .SubTotal, ModEnums.FieldType.Numerico))
                    Campos.Add(New CLS_FieldValues("REFDET1", .REFDET1, ModEnums.FieldType.Numerico))
                End With
                ' A new inner list is made on each pass, so no two lines share a field list.
                Detalle.Add(Campos)
            Next
            Return Detalle
        End Function

#End Region

#Region "Scripts"

        ''' <summary>
        ''' Each installer drops its trigger on the system database and creates it again from the
        ''' project resources, with EPRODUCTENC replaced by the eProduct header table.
        ''' </summary>
        Public Sub ExecuteScript_AfectaExistencia_DELETE()
            Try
                ' The first argument is used for the drop and must match the trigger name that the
                ' resource script creates; otherwise the old trigger stays and the CREATE hits an
                ' existing object.
                ExecuteScript_Trigger("AfectaExistencia_DELETE", My.Resources.AfectaExistencia_DELETE)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_DocumentoGeneralDAL.ExecuteScript_AfectaExistencia_DELETE: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        Public Sub ExecuteScript_AfectaExistencia_INSERT()
            Try
                ExecuteScript_Trigger("AfectaExistencia_INSERT", My.Resources.AfectaExistencia_INSERT)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_DocumentoGeneralDAL.ExecuteScript_AfectaExistencia_INSERT: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        Public Sub ExecuteScript_AfectaExistencia_UPDATE()
            Try
                ExecuteScript_Trigger("AfectaExistencia_UPDATE", My.Resources.AfectaExistencia_UPDATE)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_DocumentoGeneralDAL.ExecuteScript_AfectaExistencia_UPDATE: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        Public Sub ExecuteScript_AfectaRelacion_UPDATE()
            Try
                ExecuteScript_Trigger("AfectaRelacion_UPDATE", My.Resources.AfectaRelacion_UPDATE)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_DocumentoGeneralDAL.ExecuteScript_AfectaRelacion_UPDATE: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        Private Sub ExecuteScript_Trigger(ByVal TriggerName As String, ByVal Script As String)
            ' The drop runs first because creating a trigger that already exists fails in SQL
            ' Server, so running the installer a second time replaces the trigger instead of
            ' failing.
            SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.triggers WHERE object_id = OBJECT_ID(N'[dbo].[{0}]')) DROP TRIGGER [dbo].[{0}]", TriggerName),
                                      CONFIG.SystemConnectionString)
            ' The eProduct header table name is resolved at install time, so the trigger names the
            ' eProduct table of the system database as it stands when the script runs.
            Dim eProductTableName As String = Functions.GetHeaderTableName("eProduct", CONFIG.SystemConnectionString)
            ' String.Replace substitutes every case-sensitive occurrence of EPRODUCTENC in the
            ' script. The drop and the create are separate calls, so if the create fails, the old
            ' trigger is already gone.
            SqlHelper.ExecuteNonQuery(Script.Replace("EPRODUCTENC", eProductTableName), CONFIG.SystemConnectionString)
        End Sub

#End Region

    End Class

End Namespace

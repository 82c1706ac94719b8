' Turns a purchasing document entity, a header plus its detail lines, into lists of column name,
' text value and field type, and hands them to Functions.InsertinBook. InsertinBook is given the
' book named by BookName and the system connection string. Insert puts the header properties into
' one list and each item of Detalle into its own list, kept in collection order. It then makes a
' single InsertinBook call and returns that call's integer unchanged. Every failure, including a
' missing entity, is written to the console and rethrown as a new Exception whose message starts
' with the class and method names.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.GLOBAL


Namespace ComprasCore.DataLayer
Partial Public Class CLS_DocumentoGeneralDAL


#Region "Variables"


''' <summary>
''' Book identifier passed to InsertinBook on every insert. As a public constant, other code can
''' read it, and changing it moves where every document built here is written.
''' </summary>
Public Const BookName As String = "COM_DocumentoGeneral"

#End Region

#Region "Metodos"


    '-----------------------------------------------------------------------------------------
    ' Insert se encarga de la inserción de datos
    '-----------------------------------------------------------------------------------------
    Public Function Insert(ByVal EntityObject As EntityObjects.CLS_DocumentoGeneralInfo) As Integer
        ' Everything runs inside the Try, so the exception thrown for a missing entity also passes
        ' through the Catch. It reaches the caller with the same prefixed message as any other
        ' failure.
        Try

            ' A Nothing entity builds no lists and makes no database call; control goes straight
            ' to the Else branch, which throws.
            If Not EntityObject Is Nothing Then

                ' Each entry pairs a column name with the value as text and a FieldType tag that
                ' tells InsertinBook how to treat that text. The list keeps the order of the Add
                ' calls below.
                Dim headFields As New List(Of CLS_FieldValues)

                With EntityObject

                    ' CStr formats numbers with the current culture. For example, a value of
                    ' 1234.5 becomes "1234.5" or "1234,5" depending on the thread's culture, and
                    ' that text is what is tagged Numerico.
                    headFields.Add(New CLS_FieldValues("TipodeDocumento", CStr(.TipodeDocumento), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("ClaveProveedor", .ClaveProveedor, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("NombreProveedor", .NombreProveedor, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("ClaveDepartamen", .ClaveDepartamen, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("NombreDepartame", .NombreDepartame, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("Estatus", .Estatus, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("TipoDescuento", .TipoDescuento, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("Descuento", CStr(.Descuento), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("TotalSubTotal", CStr(.TotalSubTotal), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("TotalIVA", CStr(.TotalIVA), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("TotalDescuentos", CStr(.TotalDescuentos), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("TotalGeneral", CStr(.TotalGeneral), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("TipodeIVA", .TipodeIVA, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("Factura", .Factura, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("OrdendeCompra", .OrdendeCompra, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("Observaciones1", .Observaciones1, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("Observaciones2", .Observaciones2, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("Documento", CStr(.Documento), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("REF1", CStr(.REF1), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("REF2", CStr(.REF2), ModEnums.FieldType.Numerico))
                    ' CStr on a Date gives the current culture's date and time text, which is
                    ' passed on tagged Fecha.
                    headFields.Add(New CLS_FieldValues("FechaDocumento", CStr(.FechaDocumento), ModEnums.FieldType.Fecha))
                    headFields.Add(New CLS_FieldValues("RetIVA", CStr(.RetIVA), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("RetISR", CStr(.RetISR), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("RetFlete", CStr(.RetFlete), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("RetIVAxArren", CStr(.RetIVAxArren), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("RetISRxArren", CStr(.RetISRxArren), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("GranTotal", CStr(.GranTotal), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("IEPS", CStr(.IEPS), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("Autorizada", .Autorizada, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("QuienAutoriza", .QuienAutoriza, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("ProcesadaOC", .ProcesadaOC, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("PorcTotalIVA", CStr(.PorcTotalIVA), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("TiempoEntrega", .TiempoEntrega, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("FechaEntrega", CStr(.FechaEntrega), ModEnums.FieldType.Fecha))
                    headFields.Add(New CLS_FieldValues("Uso", .Uso, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("NumRequisicion", .NumRequisicion, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("NumReqCompra", .NumReqCompra, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("DoctoSD", CStr(.DoctoSD), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("DoctoRA", CStr(.DoctoRA), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("DoctoRC", CStr(.DoctoRC), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("DoctoOrigen", CStr(.DoctoOrigen), ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("Prioridad", .Prioridad, ModEnums.FieldType.Texto))
                    ' CStr turns a Boolean into "True" or "False", and that string is what is
                    ' tagged Booleano.
                    headFields.Add(New CLS_FieldValues("Definitiva", CStr(.Definitiva), ModEnums.FieldType.Booleano))
                    headFields.Add(New CLS_FieldValues("FueFaltante", .FueFaltante, ModEnums.FieldType.Texto))
                    ' From here to the end of the header, the properties go to the constructor as
                    ' they stand, without CStr.
                    headFields.Add(New CLS_FieldValues("ClaveProveedSAP", .ClaveProveedSAP, ModEnums.FieldType.Entero))
                    headFields.Add(New CLS_FieldValues("CentroDeCosto", .CentroDeCosto, ModEnums.FieldType.Entero))
                    headFields.Add(New CLS_FieldValues("TotalOC", .TotalOC, ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("Monto", .Monto, ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("TipodeCambio", .TipodeCambio, ModEnums.FieldType.Numerico))
                    headFields.Add(New CLS_FieldValues("DescripcionOrde", .DescripcionOrde, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("Moneda", .Moneda, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("NumerodeProveed", .NumerodeProveed, ModEnums.FieldType.Texto))
                    headFields.Add(New CLS_FieldValues("FechaOrdendeCom", .FechaOrdendeCom, ModEnums.FieldType.Fecha))

                End With
                ' Receives InsertinBook's integer result, which Insert returns without inspecting
                ' or changing it.
                Dim Response As Integer
                ' One inner list per detail item, in the order Detalle yields them. Every inner
                ' list carries the same 26 columns in the same order.
                Dim detailFields As New List(Of List(Of CLS_FieldValues))
                Dim fields As List(Of CLS_FieldValues)

                ' An empty Detalle leaves detailFields empty, so only the header fields are passed
                ' on. A Detalle that is Nothing makes For Each throw, and that exception is caught
                ' and rethrown with the prefix like any other failure.
                For Each item In EntityObject.Detalle
                    ' A fresh list is needed on each pass because detailFields keeps a reference
                    ' to it. Reusing one list would leave every entry pointing at the same,
                    ' last-filled fields.
                    fields = New List(Of CLS_FieldValues)
                    With item
                        fields.Add(New CLS_FieldValues("Codigo", .Codigo, ModEnums.FieldType.Texto))
                        fields.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Texto))
                        fields.Add(New CLS_FieldValues("Cantidad", CStr(.Cantidad), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("PrecioUnitario", CStr(.PrecioUnitario), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("SubTotal", CStr(.SubTotal), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("REFDET1", CStr(.REFDET1), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("PorcIVA", CStr(.PorcIVA), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("PorcIEPS", CStr(.PorcIEPS), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("ValorIVA", CStr(.ValorIVA), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("ValorIEPS", CStr(.ValorIEPS), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("Notas", .Notas, ModEnums.FieldType.Texto))
                        fields.Add(New CLS_FieldValues("CantSurtir", CStr(.CantSurtir), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("Existencia", CStr(.Existencia), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("CantCompra", CStr(.CantCompra), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("Minimo", CStr(.Minimo), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("Maximo", CStr(.Maximo), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("CantSalidas", CStr(.CantSalidas), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("CantReqCompra", CStr(.CantReqCompra), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("DocSalida", CStr(.DocSalida), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("DocReqCompra", CStr(.DocReqCompra), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("DocReqAlmacen", CStr(.DocReqAlmacen), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("CantReqAlmacen", CStr(.CantReqAlmacen), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("CantAutCompra", CStr(.CantAutCompra), ModEnums.FieldType.Numerico))
                        fields.Add(New CLS_FieldValues("CantFaltante", CStr(.CantFaltante), ModEnums.FieldType.Numerico))
                        ' FolioProveedor is converted with CStr and tagged Numerico, the same as
                        ' the other numeric detail columns.
                        fields.Add(New CLS_FieldValues("FolioProveedor", CStr(.FolioProveedor), ModEnums.FieldType.Numerico))
                        ' Converted to "True" or "False" and tagged Booleano, like Definitiva in
                        ' the header.
                        fields.Add(New CLS_FieldValues("Autorizado", CStr(.Autorizado), ModEnums.FieldType.Booleano))
                    End With
                    ' The list is added only after all its columns are filled, so every detail
                    ' entry is complete when InsertinBook receives it.
                    detailFields.Add(fields)

                Next
                ' The header, all detail lists and the connection string from CONFIG go out in
                ' this one call. Nothing is written to the database before this point.
                Response = Functions.InsertinBook(BookName, headFields, detailFields, CONFIG.SystemConnectionString)
                Return Response
            Else
                ' The message says the document parameter was not received. The Catch below still
                ' adds the class and method prefix before it reaches the caller.
                Throw New Exception("No recibí el parámetro de Documento General.")
            End If

        Catch ex As Exception
            ' NameOf keeps the prefix in step with renames. A missing entity, for example, yields
            ' "CLS_DocumentoGeneralDAL.Insert: No recibí el parámetro de Documento General."
            Dim strError As String = $"{NameOf(CLS_DocumentoGeneralDAL)}.{NameOf(Insert)}: {ex.Message}"
            ' Writes the same prefixed text to the console before rethrowing, so each failure
            ' appears there as well as in the exception.
            Console.WriteLine(strError)
            ' Callers receive a plain Exception whose message is the prefixed text. The original
            ' exception object is not attached to it, so its type and stack trace are not passed
            ' along.
            Throw New Exception(strError)
        End Try
    End Function


#End Region

End Class
End Namespace

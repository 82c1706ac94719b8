' Saves one general document by turning its header entity into a list of named, typed field values
' and each of its detail lines into its own such list, then passing both to Functions.InsertinBook
' along with BookName and the caller's connection string. Insert is the only method, and its
' integer result is whatever InsertinBook returns. Every failure on the way is written to the
' console and rethrown as a new Exception whose message starts with the class and method name.
' This includes a Nothing entity, an error while reading properties and an error from
' InsertinBook.
Imports System.Collections.Generic

Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.AuxiliarLayer
Imports System.Net.Mail
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.Security.EntityObjects

Namespace ComprasCore.DataLayer
    Partial Public Class CLS_DocumentoGeneralDAL

#Region "Propiedades Generador"

#End Region

#Region "Métodos Generador"

        ''' <summary>
        ''' EntityObject must not be Nothing, and neither may its Detalle collection, because For
        ''' Each over Nothing raises a NullReferenceException, which the Catch below then wraps. An
        ''' empty Detalle is allowed and simply sends an empty detail list to InsertinBook. The
        ''' connection string is not checked here and is passed on unchanged.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_DocumentoGeneralInfo, ByVal ConnString As String) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    ' Each CLS_FieldValues pairs a column name with a string value and a FieldType
                    ' tag. The header fields are added in a fixed order, so the list is built the
                    ' same way on every call.
                    Dim MainFields As New List(Of CLS_FieldValues)
                    ' Detail and DetailFields are declared without instances. They are created
                    ' later, once the header list is complete.
                    Dim Detail As List(Of List(Of CLS_FieldValues))
                    Dim DetailFields As List(Of CLS_FieldValues)

                    With EntityObject
                        ' Numeric, date and boolean properties are turned into strings with CStr.
                        ' The FieldType tag beside each value is what tells the receiving code how
                        ' that string should be read.
                        MainFields.Add(New CLS_FieldValues("TipodeDocumento", CStr(.TipodeDocumento), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("ClaveProveedor", .ClaveProveedor, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("NombreProveedor", .NombreProveedor, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("ClaveDepartamen", .ClaveDepartamen, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("NombreDepartame", .NombreDepartame, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("Estatus", .Estatus, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("TipoDescuento", .TipoDescuento, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("Descuento", CStr(.Descuento), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("TotalSubTotal", CStr(.TotalSubTotal), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("TotalIVA", CStr(.TotalIVA), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("TotalDescuentos", CStr(.TotalDescuentos), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("TotalGeneral", CStr(.TotalGeneral), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("TipodeIVA", .TipodeIVA, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("Factura", .Factura, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("OrdendeCompra", .OrdendeCompra, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("Observaciones1", .Observaciones1, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("Observaciones2", .Observaciones2, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("Documento", CStr(.Documento), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("REF1", CStr(.REF1), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("REF2", CStr(.REF2), FieldType.Numerico))
                        ' CStr on a Date gives the short date form and leaves out the time part
                        ' when the time is exactly midnight.
                        MainFields.Add(New CLS_FieldValues("FechaDocumento", CStr(.FechaDocumento), FieldType.Fecha))
                        MainFields.Add(New CLS_FieldValues("RetIVA", CStr(.RetIVA), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("RetISR", CStr(.RetISR), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("RetFlete", CStr(.RetFlete), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("RetIVAxArren", CStr(.RetIVAxArren), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("RetISRxArren", CStr(.RetISRxArren), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("GranTotal", CStr(.GranTotal), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("IEPS", CStr(.IEPS), FieldType.Numerico))
                        ' Autorizada, ProcesadaOC and FueFaltante are plain text here, unlike the
                        ' detail line's Autorizado, which is sent as a Booleano.
                        MainFields.Add(New CLS_FieldValues("Autorizada", .Autorizada, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("QuienAutoriza", .QuienAutoriza, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("ProcesadaOC", .ProcesadaOC, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("PorcTotalIVA", CStr(.PorcTotalIVA), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("TiempoEntrega", .TiempoEntrega, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago, FieldType.Texto))
                        ' FechaEntrega is tagged Fecha like FechaDocumento, so both date strings
                        ' come from the same CStr conversion.
                        MainFields.Add(New CLS_FieldValues("FechaEntrega", CStr(.FechaEntrega), FieldType.Fecha))
                        MainFields.Add(New CLS_FieldValues("Uso", .Uso, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("NumRequisicion", .NumRequisicion, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("NumReqCompra", .NumReqCompra, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("DoctoSD", CStr(.DoctoSD), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("DoctoRA", CStr(.DoctoRA), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("DoctoRC", CStr(.DoctoRC), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("DoctoOrigen", CStr(.DoctoOrigen), FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("Prioridad", .Prioridad, FieldType.Texto))
                        ' For a Boolean, CStr gives the text True or False. The Booleano tag marks
                        ' this string for that reading.
                        MainFields.Add(New CLS_FieldValues("Definitiva", CStr(.Definitiva), FieldType.Booleano))
                        MainFields.Add(New CLS_FieldValues("FueFaltante", .FueFaltante, FieldType.Texto))
                        ' From here down to FechaOrdendeCom, the properties are passed without an
                        ' explicit CStr. ClaveProveedSAP and CentroDeCosto are the only header
                        ' fields tagged Entero.
                        MainFields.Add(New CLS_FieldValues("ClaveProveedSAP", .ClaveProveedSAP, FieldType.Entero))
                        MainFields.Add(New CLS_FieldValues("CentroDeCosto", .CentroDeCosto, FieldType.Entero))
                        MainFields.Add(New CLS_FieldValues("TotalOC", .TotalOC, FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("Monto", .Monto, FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("TipodeCambio", .TipodeCambio, FieldType.Numerico))
                        MainFields.Add(New CLS_FieldValues("DescripcionOrde", .DescripcionOrde, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("Moneda", .Moneda, FieldType.Texto))
                        MainFields.Add(New CLS_FieldValues("NumerodeProveed", .NumerodeProveed, FieldType.Texto))
                        ' FechaOrdendeCom is the last header field and, like the others in this
                        ' final group, goes in without CStr, even though it is tagged Fecha.
                        MainFields.Add(New CLS_FieldValues("FechaOrdendeCom", .FechaOrdendeCom, FieldType.Fecha))
                    End With

                    ' Detail holds one inner list per detail line, in the order Detalle gives them
                    ' up. A document with three lines therefore produces a Detail list with three
                    ' entries.
                    Detail = New List(Of List(Of CLS_FieldValues))
                    For Each detFact As CLS_DocumentoGeneralDETInfo In EntityObject.Detalle

                        ' A new list is created on every pass. If one list were reused, every
                        ' entry in Detail would point to the same object, and each would hold the
                        ' fields of the last line.
                        DetailFields = New List(Of CLS_FieldValues)
                        With detFact
                            DetailFields.Add(New CLS_FieldValues("Codigo", .Codigo, FieldType.Texto))
                            DetailFields.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.Texto))
                            ' Quantities, prices, percentages and tax amounts for the line are all
                            ' sent as Numerico strings built with CStr.
                            DetailFields.Add(New CLS_FieldValues("Cantidad", CStr(.Cantidad), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("PrecioUnitario", CStr(.PrecioUnitario), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("SubTotal", CStr(.SubTotal), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("REFDET1", CStr(.REFDET1), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("PorcIVA", CStr(.PorcIVA), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("PorcIEPS", CStr(.PorcIEPS), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("ValorIVA", CStr(.ValorIVA), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("ValorIEPS", CStr(.ValorIEPS), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("Notas", .Notas, FieldType.Texto))
                            DetailFields.Add(New CLS_FieldValues("CantSurtir", CStr(.CantSurtir), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("Existencia", CStr(.Existencia), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("CantCompra", CStr(.CantCompra), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("Minimo", CStr(.Minimo), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("Maximo", CStr(.Maximo), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("CantSalidas", CStr(.CantSalidas), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("CantReqCompra", CStr(.CantReqCompra), FieldType.Numerico))
                            ' DocSalida, DocReqCompra and DocReqAlmacen are converted with CStr
                            ' and tagged Numerico, the same way as the header's DoctoSD, DoctoRA
                            ' and DoctoRC fields.
                            DetailFields.Add(New CLS_FieldValues("DocSalida", CStr(.DocSalida), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("DocReqCompra", CStr(.DocReqCompra), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("DocReqAlmacen", CStr(.DocReqAlmacen), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("CantReqAlmacen", CStr(.CantReqAlmacen), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("CantAutCompra", CStr(.CantAutCompra), FieldType.Numerico))
                            DetailFields.Add(New CLS_FieldValues("CantFaltante", CStr(.CantFaltante), FieldType.Numerico))
                            ' FolioProveedor is tagged Numerico and converted with CStr like the
                            ' quantity fields around it.
                            DetailFields.Add(New CLS_FieldValues("FolioProveedor", CStr(.FolioProveedor), FieldType.Numerico))
                            ' Autorizado becomes the text True or False and is the only detail
                            ' field tagged Booleano.
                            DetailFields.Add(New CLS_FieldValues("Autorizado", CStr(.Autorizado), FieldType.Booleano))
                        End With
                        ' The line's field list is added only after all of its fields are in
                        ' place, so every entry in Detail is complete.
                        Detail.Add(DetailFields)
                    Next

                    ' The header list, the list of detail lists, BookName and the connection
                    ' string all go to InsertinBook together in one call, and its return value
                    ' becomes the result of Insert.
                    Return Functions.InsertinBook(BookName, MainFields, Detail, ConnString)
                Else
                    ' This throw is inside the Try, so the Catch below wraps it. The caller ends
                    ' up seeing the message "CLS_DocumentoGeneralDAL.Insert: No recibí el
                    ' parámetro de Documento General."
                    Throw New Exception("No recibí el parámetro de Documento General.")
                End If
            Catch ex As Exception
                ' Only the message text goes into the new exception. The original exception is not
                ' attached as InnerException, so its type and stack trace are lost to the caller.
                Dim strEx As String = String.Format("CLS_DocumentoGeneralDAL.Insert: {0}", ex.Message)
                ' The combined message is printed to the console before the rethrow, so the
                ' failure is visible even if the caller swallows the exception.
                Console.WriteLine(strEx)
                ' A new plain Exception is raised each time, whatever the original type was.
                ' Callers can therefore only tell failures apart by their message text.
                Throw New Exception(strEx)
            End Try
        End Function

#End Region


    End Class
End Namespace

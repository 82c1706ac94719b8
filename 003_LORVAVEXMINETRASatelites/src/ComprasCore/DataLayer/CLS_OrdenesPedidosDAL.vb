' Turns a CLS_OrdenPedidoInfo object into the field lists of the Pedido_OrdenTerra book and passes
' them to the shared Functions.InsertinBook and Functions.UpdateinBook helpers. Each write splits
' the info object into one header field list and one detail field list, wraps the detail list in
' an outer list of detail rows, and adds the book name and the instance's connection string. The
' connection string is the only instance state, so it must be set before either write method is
' called. Insert and Update build the same two lists. They differ only in which helper they call,
' in Update also passing the record Id, and in the value each returns when it does not write.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Utils
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects
Namespace ComprasCore.DataLayer

    ''' <summary>
    ''' Data-access class for order records. Each order is stored as one header row plus detail
    ''' rows, and this class builds those rows as name/value/type triples.
    ''' </summary>
    Public Class CLS_OrdenesPedidosDAL

        ''' <summary>
        ''' Base value returned by the BookName property. Both table-name properties are derived
        ''' from it.
        ''' </summary>
        Public Const _BookName As String = "Pedido_OrdenTerra"
        ''' <summary>
        ''' Holds the same text that HeaderTableName produces in the base class. The property
        ''' concatenates BookName with "ENC" instead of reading this constant, so a subclass that
        ''' overrides BookName changes the property but not this constant.
        ''' </summary>
        Public Const _HeaderTableName As String = "Pedido_OrdenTerraENC"
        ''' <summary>
        ''' Same relationship as the header constant: DetailTableName is built as BookName &amp;
        ''' "DET" and does not read this value.
        ''' </summary>
        Public Const _DetailTableName As String = "Pedido_OrdenTerraDET"

#Region "Propiedades"

        ''' <summary>
        ''' Backing field for ConnectionString. It stays Nothing until a caller assigns it, and
        ''' Insert and Update pass whatever it holds straight to the book helpers.
        ''' </summary>
        Private _ConnectionString As String

        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal value As String)
                _ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Declared without an As clause, so the property is typed Object. Overridable so that a
        ''' subclass can target a different book; the two table-name properties and both write calls
        ''' follow whatever it returns.
        ''' </summary>
        Public Overridable ReadOnly Property BookName()
            Get
                Return CLS_OrdenesPedidosDAL._BookName
            End Get
        End Property

        ''' <summary>
        ''' Appends "ENC" to BookName. For the base class "Pedido_OrdenTerra" becomes
        ''' "Pedido_OrdenTerraENC".
        ''' </summary>
        Public Overridable ReadOnly Property HeaderTableName()
            Get
                Return Me.BookName & "ENC"
            End Get
        End Property

        ''' <summary>
        ''' Appends "DET" to BookName. For the base class the result is "Pedido_OrdenTerraDET".
        ''' </summary>
        Public Overridable ReadOnly Property DetailTableName()
            Get
                Return Me.BookName & "DET"
            End Get
        End Property

#End Region

#Region "Metodos Publicos"

        ''' <summary>
        ''' Creates one order by sending a header field list and a single detail row to
        ''' Functions.InsertinBook. Returns the helper's result, or -1 when the argument is Nothing.
        ''' </summary>
        Public Function Insert(ByVal Pedido_OrdenTerra As CLS_OrdenPedidoInfo) As Integer
            Try
                ' A Nothing argument skips the whole block and falls through to Return -1 without
                ' touching storage.
                If Pedido_OrdenTerra IsNot Nothing Then
                    Dim HeaderFields As New List(Of CLS_FieldValues)

                    ' The first argument is the field name sent to the book helper, and it is not
                    ' always the property name. Here NumeroOrdendeCompra is written as
                    ' "NumeroOrdendeCo", so renaming a property leaves the stored name unchanged,
                    ' and these strings must be edited on their own if the stored names change.
                    HeaderFields.Add(New CLS_FieldValues("NumeroOrdendeCo", Pedido_OrdenTerra.NumeroOrdendeCompra, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("NumeroOrdendeAc", Pedido_OrdenTerra.NumeroOrdendeAceptacion, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("FechadeAceptaci", Pedido_OrdenTerra.FechadeAceptacion, ModEnums.FieldType.FECHA))
                    HeaderFields.Add(New CLS_FieldValues("Descripcion", Pedido_OrdenTerra.Descripcion, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("Monto", Pedido_OrdenTerra.Monto, ModEnums.FieldType.FLOTANTE))
                    HeaderFields.Add(New CLS_FieldValues("Moneda", Pedido_OrdenTerra.Moneda, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("TipodeCambio", Pedido_OrdenTerra.TipodeCambio, ModEnums.FieldType.FLOTANTE))
                    HeaderFields.Add(New CLS_FieldValues("Estatus", Pedido_OrdenTerra.Estatus, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("Motivo", Pedido_OrdenTerra.Motivo, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("CentrodeCosto", Pedido_OrdenTerra.CentrodeCosto, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("FechadePago", Pedido_OrdenTerra.FechadePago, ModEnums.FieldType.FECHA))
                    ' Another field whose stored name is shorter than the property:
                    ' NumeroTransaccionPago is written as "NumeroTransacci".
                    HeaderFields.Add(New CLS_FieldValues("NumeroTransacci", Pedido_OrdenTerra.NumeroTransaccionPago, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("MontodePago", Pedido_OrdenTerra.MontodePago, ModEnums.FieldType.FLOTANTE))
                    HeaderFields.Add(New CLS_FieldValues("MonedadePago", Pedido_OrdenTerra.MonedadePago, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("TipodeCambioPag", Pedido_OrdenTerra.TipodeCambioPago, ModEnums.FieldType.FLOTANTE))
                    HeaderFields.Add(New CLS_FieldValues("UUID", Pedido_OrdenTerra.UUID, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("metodoPago", Pedido_OrdenTerra.metodoPago, ModEnums.FieldType.CADENA))
                    ' The only header field tagged CHECKBOX. The FieldType tag on each entry tells
                    ' the helper how to treat the value, so changing a property's type should come
                    ' with a matching tag change here and in Update.
                    HeaderFields.Add(New CLS_FieldValues("serviciosParcia", Pedido_OrdenTerra.serviciosParciales, ModEnums.FieldType.CHECKBOX))
                    HeaderFields.Add(New CLS_FieldValues("Origen", Pedido_OrdenTerra.Origen, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("USERRECHAZO", Pedido_OrdenTerra.USERRECHAZO, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("FHACARGAFACTURA", Pedido_OrdenTerra.FHACARGAFACTURA, ModEnums.FieldType.FECHA))
                    HeaderFields.Add(New CLS_FieldValues("FHAAUTORIZA", Pedido_OrdenTerra.FHAAUTORIZA, ModEnums.FieldType.FECHA))
                    HeaderFields.Add(New CLS_FieldValues("FHARECHAZO", Pedido_OrdenTerra.FHARECHAZO, ModEnums.FieldType.FECHA))
                    HeaderFields.Add(New CLS_FieldValues("FechaProgramada", Pedido_OrdenTerra.FechaProgramada, ModEnums.FieldType.FECHA))
                    HeaderFields.Add(New CLS_FieldValues("FHAPAGADA", Pedido_OrdenTerra.FHAPAGADA, ModEnums.FieldType.FECHA))
                    HeaderFields.Add(New CLS_FieldValues("FHACARGACOMPLEMENTO", Pedido_OrdenTerra.FHACARGACOMPLEMENTO, ModEnums.FieldType.FECHA))
                    HeaderFields.Add(New CLS_FieldValues("Devolucion", Pedido_OrdenTerra.Devolucion, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("Cancelacion_Orden_Pedido", Pedido_OrdenTerra.Cancelacion_Orden_Pedido, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("Serv_Parciales_Construccion", Pedido_OrdenTerra.Serv_Parciales_Construccion, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("Indicado_Documento", Pedido_OrdenTerra.Indicado_Documento, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("SO", Pedido_OrdenTerra.SO, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("HBL", Pedido_OrdenTerra.HBL, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("NombreEjecutivo", Pedido_OrdenTerra.NombreEjecutivo, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("OtraReferencia", Pedido_OrdenTerra.OtraReferencia, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("CteGasto", Pedido_OrdenTerra.CteGasto, ModEnums.FieldType.CADENA))
                    ' Detail values are read from the same info object as the header, so an order
                    ' written through this method carries exactly one detail line.
                    Dim DetailFields As New List(Of CLS_FieldValues)

                    DetailFields.Add(New CLS_FieldValues("RFCProveedor", Pedido_OrdenTerra.RFCProveedor, ModEnums.FieldType.CADENA))
                    DetailFields.Add(New CLS_FieldValues("NoOC", Pedido_OrdenTerra.NoOC, ModEnums.FieldType.CADENA))
                    DetailFields.Add(New CLS_FieldValues("NoOP", Pedido_OrdenTerra.NoOP, ModEnums.FieldType.CADENA))
                    DetailFields.Add(New CLS_FieldValues("Cantidad", Pedido_OrdenTerra.Cantidad, ModEnums.FieldType.FLOTANTE))
                    DetailFields.Add(New CLS_FieldValues("Clave", Pedido_OrdenTerra.Clave, ModEnums.FieldType.CADENA))
                    DetailFields.Add(New CLS_FieldValues("DescripcionD", Pedido_OrdenTerra.DescripcionD, ModEnums.FieldType.CADENA))
                    DetailFields.Add(New CLS_FieldValues("Unidad", Pedido_OrdenTerra.Unidad, ModEnums.FieldType.CADENA))
                    DetailFields.Add(New CLS_FieldValues("Precio", Pedido_OrdenTerra.Precio, ModEnums.FieldType.FLOTANTE))
                    DetailFields.Add(New CLS_FieldValues("IVA", Pedido_OrdenTerra.IVA, ModEnums.FieldType.CADENA))
                    DetailFields.Add(New CLS_FieldValues("Total", Pedido_OrdenTerra.Total, ModEnums.FieldType.CADENA))
                    ' Outer list of detail rows, with one inner list per row. Only one row is
                    ' added, so InsertinBook receives a list of count 1.
                    Dim GenericosList As New List(Of List(Of CLS_FieldValues))
                    GenericosList.Add(DetailFields)
                    ' Uses BookName, not the table-name properties. The helper gets the book name
                    ' and the two field lists and uses ConnectionString as it is at the moment of
                    ' the call.
                    Return Functions.InsertinBook(BookName, HeaderFields, GenericosList, Me.ConnectionString)
                End If
            Catch ex As Exception
                ' Any failure, including one inside InsertinBook, is rethrown as a plain
                ' Exception. The new exception's message is the original message with an "Error en
                ' Insert: " prefix.
                Throw New Exception("Error en Insert: " & ex.Message)
            End Try
            ' Reached only when the argument was Nothing, because a successful path returns inside
            ' the Try and a failure throws.
            Return -1
        End Function


        ''' <summary>
        ''' Rewrites an existing order, identified by its Id, with the same header and detail lists
        ''' that Insert builds. Returns the result of UpdateinBook, or 0 when nothing is sent.
        ''' </summary>
        Public Function Update(ByVal Pedido_OrdenTerra As CLS_OrdenPedidoInfo) As Integer
            Try
                If Pedido_OrdenTerra IsNot Nothing Then

                    Dim HeaderFields As New List(Of CLS_FieldValues)

                    ' This list must stay in step with the one in Insert. A field added to only
                    ' one of them would be written on create but not on update, or the other way
                    ' round.
                    HeaderFields.Add(New CLS_FieldValues("NumeroOrdendeCo", Pedido_OrdenTerra.NumeroOrdendeCompra, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("NumeroOrdendeAc", Pedido_OrdenTerra.NumeroOrdendeAceptacion, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("FechadeAceptaci", Pedido_OrdenTerra.FechadeAceptacion, ModEnums.FieldType.FECHA))
                    HeaderFields.Add(New CLS_FieldValues("Descripcion", Pedido_OrdenTerra.Descripcion, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("Monto", Pedido_OrdenTerra.Monto, ModEnums.FieldType.FLOTANTE))
                    HeaderFields.Add(New CLS_FieldValues("Moneda", Pedido_OrdenTerra.Moneda, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("TipodeCambio", Pedido_OrdenTerra.TipodeCambio, ModEnums.FieldType.FLOTANTE))
                    HeaderFields.Add(New CLS_FieldValues("Estatus", Pedido_OrdenTerra.Estatus, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("Motivo", Pedido_OrdenTerra.Motivo, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("CentrodeCosto", Pedido_OrdenTerra.CentrodeCosto, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("FechadePago", Pedido_OrdenTerra.FechadePago, ModEnums.FieldType.FECHA))
                    HeaderFields.Add(New CLS_FieldValues("NumeroTransacci", Pedido_OrdenTerra.NumeroTransaccionPago, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("MontodePago", Pedido_OrdenTerra.MontodePago, ModEnums.FieldType.FLOTANTE))
                    HeaderFields.Add(New CLS_FieldValues("MonedadePago", Pedido_OrdenTerra.MonedadePago, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("TipodeCambioPag", Pedido_OrdenTerra.TipodeCambioPago, ModEnums.FieldType.FLOTANTE))
                    HeaderFields.Add(New CLS_FieldValues("UUID", Pedido_OrdenTerra.UUID, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("metodoPago", Pedido_OrdenTerra.metodoPago, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("serviciosParcia", Pedido_OrdenTerra.serviciosParciales, ModEnums.FieldType.CHECKBOX))
                    HeaderFields.Add(New CLS_FieldValues("Origen", Pedido_OrdenTerra.Origen, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("USERRECHAZO", Pedido_OrdenTerra.USERRECHAZO, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("FHACARGAFACTURA", Pedido_OrdenTerra.FHACARGAFACTURA, ModEnums.FieldType.FECHA))
                    HeaderFields.Add(New CLS_FieldValues("FHAAUTORIZA", Pedido_OrdenTerra.FHAAUTORIZA, ModEnums.FieldType.FECHA))
                    HeaderFields.Add(New CLS_FieldValues("FHARECHAZO", Pedido_OrdenTerra.FHARECHAZO, ModEnums.FieldType.FECHA))
                    HeaderFields.Add(New CLS_FieldValues("FechaProgramada", Pedido_OrdenTerra.FechaProgramada, ModEnums.FieldType.FECHA))
                    HeaderFields.Add(New CLS_FieldValues("FHAPAGADA", Pedido_OrdenTerra.FHAPAGADA, ModEnums.FieldType.FECHA))
                    HeaderFields.Add(New CLS_FieldValues("FHACARGACOMPLEMENTO", Pedido_OrdenTerra.FHACARGACOMPLEMENTO, ModEnums.FieldType.FECHA))
                    HeaderFields.Add(New CLS_FieldValues("Devolucion", Pedido_OrdenTerra.Devolucion, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("Cancelacion_Orden_Pedido", Pedido_OrdenTerra.Cancelacion_Orden_Pedido, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("Serv_Parciales_Construccion", Pedido_OrdenTerra.Serv_Parciales_Construccion, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("Indicado_Documento", Pedido_OrdenTerra.Indicado_Documento, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("SO", Pedido_OrdenTerra.SO, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("HBL", Pedido_OrdenTerra.HBL, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("NombreEjecutivo", Pedido_OrdenTerra.NombreEjecutivo, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("OtraReferencia", Pedido_OrdenTerra.OtraReferencia, ModEnums.FieldType.CADENA))
                    HeaderFields.Add(New CLS_FieldValues("CteGasto", Pedido_OrdenTerra.CteGasto, ModEnums.FieldType.CADENA))
                    Dim DetailFields As New List(Of CLS_FieldValues)

                    DetailFields.Add(New CLS_FieldValues("RFCProveedor", Pedido_OrdenTerra.RFCProveedor, ModEnums.FieldType.CADENA))
                    DetailFields.Add(New CLS_FieldValues("NoOC", Pedido_OrdenTerra.NoOC, ModEnums.FieldType.CADENA))
                    DetailFields.Add(New CLS_FieldValues("NoOP", Pedido_OrdenTerra.NoOP, ModEnums.FieldType.CADENA))
                    DetailFields.Add(New CLS_FieldValues("Cantidad", Pedido_OrdenTerra.Cantidad, ModEnums.FieldType.FLOTANTE))
                    DetailFields.Add(New CLS_FieldValues("Clave", Pedido_OrdenTerra.Clave, ModEnums.FieldType.CADENA))
                    DetailFields.Add(New CLS_FieldValues("DescripcionD", Pedido_OrdenTerra.DescripcionD, ModEnums.FieldType.CADENA))
                    DetailFields.Add(New CLS_FieldValues("Unidad", Pedido_OrdenTerra.Unidad, ModEnums.FieldType.CADENA))
                    DetailFields.Add(New CLS_FieldValues("Precio", Pedido_OrdenTerra.Precio, ModEnums.FieldType.FLOTANTE))
                    DetailFields.Add(New CLS_FieldValues("IVA", Pedido_OrdenTerra.IVA, ModEnums.FieldType.CADENA))
                    DetailFields.Add(New CLS_FieldValues("Total", Pedido_OrdenTerra.Total, ModEnums.FieldType.CADENA))

                    ' As in Insert, only one detail row is sent, built from the same info object
                    ' as the header.
                    Dim GenericosList As New List(Of List(Of CLS_FieldValues))
                    GenericosList.Add(DetailFields)
                    ' HeaderTableName always ends in "ENC" in this class, so the check can only
                    ' stop the update when a subclass overrides HeaderTableName and returns an
                    ' empty value. In that case the method returns 0.
                    If Not String.IsNullOrEmpty(Me.HeaderTableName) Then
                        ' The Id of the info object selects the record to overwrite. Unlike
                        ' Insert, this call passes the key alongside the book name, field lists
                        ' and connection string.
                        Return Functions.UpdateinBook(BookName, HeaderFields, GenericosList, Pedido_OrdenTerra.Id, Me.ConnectionString)
                    End If
                End If
            Catch ex As Exception
                ' Rethrows any failure as a plain Exception whose message is the original message
                ' with an "Error en Update: " prefix.
                Throw New Exception("Error en Update: " & ex.Message)
            End Try
            ' Returned when the argument is Nothing or the header name check fails. This differs
            ' from Insert's -1, so callers must test each method's own sentinel.
            Return 0
        End Function

#End Region


    End Class
End Namespace

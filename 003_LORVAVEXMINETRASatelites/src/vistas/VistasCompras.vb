' Builds and saves purchase-document form views on top of a book's base template, with one method
' per view variant, each returning an integer id. Every method follows the same path. It loads a
' fixed book and base template and returns at once if a template built from the requested view
' name already has a positive id. Otherwise it takes the base template's field collection, looks
' up each field by name and group code, sets its mandatory, hidden, read-only, default-value and
' position settings, and saves. The class keeps no state, so the methods need no call order and
' can be used independently. The first three variants use the book 'sc_DocumentoGeneral' and the
' last two use 'DocumentoGeneralOC'; they differ in which fields are required, shown and placed.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace vistas
''' <summary>
''' Stateless set of view builders: nothing is shared between calls, and each method repeats the
''' whole lookup-and-configure sequence, so a change to a field rule has to be made in every variant
''' that should get it.
''' </summary>
Public Class VistasCompras
    ''' <summary>
    ''' Empty constructor; the view methods need no setup beyond creating the instance.
    ''' </summary>
    Public Sub New()

    End Sub

#Region "Vista Vistas"
    ''' <summary>
    ''' Get-or-create for the base requisition view on 'sc_DocumentoGeneral'. Department key and
    ''' name, VAT type and discount type are required and shown, supplier data and retentions are
    ''' hidden, and Autorizada and QuienAutoriza are hidden but still given positions. Returns the
    ''' id of an existing template for ViewName, otherwise whatever oViews.Save returns.
    ''' </summary>
    Public Function GetOrCreateVieweReq(ByVal ViewName As String) As Integer

        ' Any exception in the lookup, configuration or save is rethrown wrapped, with the
        ' original kept as the inner exception, so callers always receive a plain Exception
        ' whatever failed.
        Try


            ' The new view is only written through the Save call at the end, so an exception
            ' thrown before that point leaves it unsaved by this method.
            Dim oViews As New CLS_View
            ' The book is looked up by a fixed name, and its Id is used for both BookId and
            ' ParentTemplate below.
            Dim oBookInfo As CLS_BookInfo = New CLS_Book().GetBook("sc_DocumentoGeneral")
            ' A template constructed from the requested name serves as the existence check for the
            ' get-or-create step.
            Dim Temp = New CLS_Template(ViewName)

            ' The base template supplies the full field set the new view starts from. It is loaded
            ' before the early-return check, so it is built even when an existing id is returned.
            Dim oTemplate = New CLS_Template("sc_DocumentoGeneral")
            ' Get-or-create step: with an Id of 1 or more, the stored id is returned at once and
            ' none of the configuration below runs; an Id of 0 or less falls through to build a
            ' new view. Because of this, changes to the rules below do not reach a view already
            ' stored under the same name.
            If Temp IsNot Nothing And Temp.Id > 0 Then Return Temp.Id

            oViews.Description = ViewName

            ' Every GetField call below reads from this collection, so it must be assigned before
            ' them.
            oViews.Fields = oTemplate.Fields
            oViews.BookId = oBookInfo.Id
            oViews.ParentTemplate = oBookInfo.Id

            ' Each field is fetched by name plus a group code, 'E' here and 'D' for the line-item
            ' fields further down. If a lookup yields Nothing, the first property set on that
            ' variable throws, and the Catch wraps that exception.
            Dim ClaveProveedor = oViews.Fields.GetField("ClaveProveedor", "E")
            Dim NombreProveedor = oViews.Fields.GetField("NombreProveedor", "E")
            Dim Factura = oViews.Fields.GetField("Factura", "E")
            Dim OrdendeCompra = oViews.Fields.GetField("OrdendeCompra", "E")
            Dim DocDevolucion = oViews.Fields.GetField("DocDevolucion", "E")
            Dim DocumentoEntrad = oViews.Fields.GetField("DocumentoEntrad", "E")
            Dim Almacen = oViews.Fields.GetField("Almacen", "E")
            Dim Observaciones1 = oViews.Fields.GetField("Observaciones1", "E")
            Dim Observaciones2 = oViews.Fields.GetField("Observaciones2", "E")


            Dim ClaveDepartamen = oViews.Fields.GetField("ClaveDepartamen", "E")
            Dim NombreDepartame = oViews.Fields.GetField("NombreDepartame", "E")
            Dim TipodeIVA = oViews.Fields.GetField("TipodeIVA", "E")
            Dim TipoDescuento = oViews.Fields.GetField("TipoDescuento", "E")
            Dim Descuento = oViews.Fields.GetField("Descuento", "E")
            Dim PorImpuestos = oViews.Fields.GetField("PorImpuestos", "E")

            Dim TotalSubTotal = oViews.Fields.GetField("TotalSubTotal", "E")
            Dim TotalDescuentos = oViews.Fields.GetField("TotalDescuentos", "E")
            Dim TotalImpuestos = oViews.Fields.GetField("TotalImpuestos", "E")
            Dim TotalGeneral = oViews.Fields.GetField("TotalGeneral", "E")

            Dim RetIVA = oViews.Fields.GetField("RetIVA", "E")
            Dim RetISR = oViews.Fields.GetField("RetISR", "E")
            Dim RetFlete = oViews.Fields.GetField("RetFlete", "E")
            Dim RetIVAxArren = oViews.Fields.GetField("RetIVAxArren", "E")
            Dim RetISRxArren = oViews.Fields.GetField("RetISRxArren", "E")

            Dim TipodeDocumento = oViews.Fields.GetField("TipodeDocumento", "E")
            Dim Estatus = oViews.Fields.GetField("Estatus", "E")
            Dim Documento = oViews.Fields.GetField("Documento", "E")
            Dim REF1 = oViews.Fields.GetField("REF1", "E")
            Dim REF2 = oViews.Fields.GetField("REF2", "E")
            Dim FechaDocumento = oViews.Fields.GetField("FechaDocumento", "E")
            Dim GranTotal = oViews.Fields.GetField("GranTotal", "E")

            Dim ProcesadaOc = oViews.Fields.GetField("ProcesadaOc", "E")
            Dim Autorizada = oViews.Fields.GetField("Autorizada", "E")
            Dim QuienAutoriza = oViews.Fields.GetField("QuienAutoriza", "E")
            Dim Actualizoinventario = oViews.Fields.GetField("ProcesadaOc", "E")

            ' The 'D' group holds Cantidad, Codigo, PrecioUnitario, Descripcion, SubTotal,
            ' CantAutorizada and DocProveedor. In this variant the last two are fetched but left
            ' with the template's settings.
            Dim cantidad = oViews.Fields.GetField("Cantidad", "D")
            Dim codigo = oViews.Fields.GetField("Codigo", "D")
            Dim punit = oViews.Fields.GetField("PrecioUnitario", "D")
            Dim desc = oViews.Fields.GetField("Descripcion", "D")
            Dim subtotal = oViews.Fields.GetField("SubTotal", "D")
            Dim candAutorizada = oViews.Fields.GetField("CantAutorizada", "D")
            Dim DocProveedor = oViews.Fields.GetField("DocProveedor", "D")

            ' validaciones de construccion Grilla Encabezado
            ClaveProveedor.isMandatory = False
            ' Required fields: ClaveDepartamen, NombreDepartame, TipodeIVA, TipoDescuento and
            ' Cantidad must be filled, while the supplier key and name set just above are optional
            ' in this view.
            NombreProveedor.isMandatory = False
            ClaveDepartamen.isMandatory = True
            NombreDepartame.isMandatory = True
            TipodeIVA.isMandatory = True
            TipoDescuento.isMandatory = True
            cantidad.isMandatory = True

            'validaciones de construccion Grilla Detalle
            TipodeDocumento.isMandatory = False
            ' TipodeDocumento, Estatus, Documento, REF1 and REF2 stay optional here, unlike the OC
            ' department view, which makes all five required.
            Estatus.isMandatory = False
            Documento.isMandatory = False
            REF1.isMandatory = False
            REF2.isMandatory = False

            ' ocultar campos Grilla Encabezado
            ClaveProveedor.Hide = True
            ' Visibility: ClaveProveedor through Almacen stay hidden, while both Observaciones
            ' fields are shown.
            NombreProveedor.Hide = True
            Factura.Hide = True
            OrdendeCompra.Hide = True
            DocDevolucion.Hide = True
            DocumentoEntrad.Hide = True
            Almacen.Hide = True
            Observaciones1.Hide = False
            Observaciones2.Hide = False

            ' Department, VAT and discount inputs are shown, and PorImpuestos stays hidden, so tax
            ' appears only through TotalImpuestos in this view.
            ClaveDepartamen.Hide = False
            NombreDepartame.Hide = False
            TipodeIVA.Hide = False
            TipoDescuento.Hide = False
            Descuento.Hide = False
            PorImpuestos.Hide = True

            ' The four totals are shown while all five retention fields, RetIVA through
            ' RetISRxArren, are hidden; both OC views show them instead.
            TotalSubTotal.Hide = False
            TotalDescuentos.Hide = False
            TotalImpuestos.Hide = False
            TotalGeneral.Hide = False
            RetIVA.Hide = True
            RetISR.Hide = True
            RetFlete.Hide = True
            RetIVAxArren.Hide = True
            RetISRxArren.Hide = True

            'ocultar campos de Grilla Detalle
            TipodeDocumento.Hide = True
            ' Document metadata fields are hidden, while FechaDocumento and GranTotal are shown.
            ' Autorizada and QuienAutoriza are hidden here, although positions are still assigned
            ' to them below.
            Estatus.Hide = True
            Documento.Hide = True
            REF1.Hide = True
            REF2.Hide = True
            FechaDocumento.Hide = False
            GranTotal.Hide = False
            ProcesadaOc.Hide = True
            Autorizada.Hide = True
            QuienAutoriza.Hide = True
            Actualizoinventario.Hide = True

            ' The five core line-item columns are shown.
            cantidad.Hide = False
            codigo.Hide = False
            punit.Hide = False
            desc.Hide = False
            subtotal.Hide = False
            ' deshabilitar campos Grilla Encabezado
            NombreDepartame.Read_Only = True
            ' NombreDepartame, locked just above, and the header totals are read-only, so users
            ' can see them but cannot edit them in this view.
            TotalSubTotal.Read_Only = True
            TotalDescuentos.Read_Only = True
            TotalImpuestos.Read_Only = True
            TotalGeneral.Read_Only = True
            'deshabilitar campos de grilla detalle 
            FechaDocumento.Read_Only = True
            ' FechaDocumento, GranTotal, Descripcion and SubTotal are locked the same way, while
            ' Codigo, Cantidad and PrecioUnitario stay editable.
            GranTotal.Read_Only = True
            desc.Read_Only = True
            subtotal.Read_Only = True

            ' Defaults are strings: CStr(0) gives "0", so TotalDescuentos, TotalImpuestos,
            ' TotalGeneral and GranTotal start at zero, while TotalSubTotal gets no default from
            ' this code.
            TotalDescuentos.DefaultValue = CStr(0)
            TotalImpuestos.DefaultValue = CStr(0)
            TotalGeneral.DefaultValue = CStr(0)
            GranTotal.DefaultValue = CStr(0)


            ' Layout in three columns: X=5 on the left, 393 in the middle and 757 on the right.
            ' Rows step by 21, for example ClaveDepartamen at Y=25 and NombreDepartame at
            ' 25+21=46.
            ClaveDepartamen.Coord_X = 5
            ClaveDepartamen.Coord_Y = 25

            NombreDepartame.Coord_X = 5
            NombreDepartame.Coord_Y = 46

            ' Autorizada and QuienAutoriza take the next two left-column rows, 46+21=67 and
            ' 67+21=88, even though this variant hides them.
            Autorizada.Coord_X = 5
            Autorizada.Coord_Y = 67

            QuienAutoriza.Coord_X = 5
            QuienAutoriza.Coord_Y = 88


            ' The middle column starts lower, at Y=66, and steps by 21 to 87 for TipoDescuento and
            ' 108 for Descuento.
            TipodeIVA.Coord_X = 393
            TipodeIVA.Coord_Y = 66

            TipoDescuento.Coord_X = 393
            TipoDescuento.Coord_Y = 87

            Descuento.Coord_X = 393
            Descuento.Coord_Y = 108

            ' The Observaciones fields sit further down the left column, at 245 and 245+21=266.
            Observaciones1.Coord_X = 5
            Observaciones1.Coord_Y = 245

            Observaciones2.Coord_X = 5
            Observaciones2.Coord_Y = 266

            ' The right column uses the same rows as the left one: the totals at 25, 46, 67 and
            ' 88, then FechaDocumento at 109.
            TotalSubTotal.Coord_X = 757
            TotalSubTotal.Coord_Y = 25

            TotalDescuentos.Coord_X = 757
            TotalDescuentos.Coord_Y = 46

            TotalImpuestos.Coord_X = 757
            TotalImpuestos.Coord_Y = 67

            TotalGeneral.Coord_X = 757
            TotalGeneral.Coord_Y = 88

            FechaDocumento.Coord_X = 757
            FechaDocumento.Coord_Y = 109

            ' GranTotal breaks the 21 step: 125 is only 16 below FechaDocumento at 109.
            GranTotal.Coord_X = 757
            GranTotal.Coord_Y = 125


            ' Save runs only after every setting is applied, and its integer result becomes the
            ' method's result.
            Return oViews.Save()
        Catch ex As Exception
            ' The message prefix is fixed text repeated in all five methods, so the inner
            ' exception and stack trace are what identify which variant failed.
            Throw New Exception(String.Format("CLS_DocumentoGeneralBAL.GetOrCreateViewEC: {0}", ex.Message), ex)
        End Try

    End Function

    ''' <summary>
    ''' Same flow, book and base template as GetOrCreateVieweReq, adjusted for an approval step.
    ''' CantAutorizada becomes required and visible, Autorizada is set optional, and Autorizada and
    ''' QuienAutoriza are shown at (5,67) and (5,88) instead of being hidden.
    ''' </summary>
    Public Function GetOrCreateVieweReqAutorizada(ByVal ViewName As String) As Integer

        ' Failures are wrapped the same way as in the other variants.
        Try


            Dim oViews As New CLS_View
            Dim oBookInfo As CLS_BookInfo = New CLS_Book().GetBook("sc_DocumentoGeneral")
            Dim Temp = New CLS_Template(ViewName)

            Dim oTemplate = New CLS_Template("sc_DocumentoGeneral")
            ' An existing template for ViewName short-circuits everything below, so views already
            ' saved under that name keep their old settings.
            If Temp IsNot Nothing And Temp.Id > 0 Then Return Temp.Id

            oViews.Description = ViewName

            ' The fields come from the 'sc_DocumentoGeneral' base template, so the same names
            ' resolve here as in the base requisition view.
            oViews.Fields = oTemplate.Fields
            oViews.BookId = oBookInfo.Id
            oViews.ParentTemplate = oBookInfo.Id

            Dim ClaveProveedor = oViews.Fields.GetField("ClaveProveedor", "E")
            Dim NombreProveedor = oViews.Fields.GetField("NombreProveedor", "E")
            Dim Factura = oViews.Fields.GetField("Factura", "E")
            Dim OrdendeCompra = oViews.Fields.GetField("OrdendeCompra", "E")
            Dim DocDevolucion = oViews.Fields.GetField("DocDevolucion", "E")
            Dim DocumentoEntrad = oViews.Fields.GetField("DocumentoEntrad", "E")
            Dim Almacen = oViews.Fields.GetField("Almacen", "E")
            Dim Observaciones1 = oViews.Fields.GetField("Observaciones1", "E")
            Dim Observaciones2 = oViews.Fields.GetField("Observaciones2", "E")


            Dim ClaveDepartamen = oViews.Fields.GetField("ClaveDepartamen", "E")
            Dim NombreDepartame = oViews.Fields.GetField("NombreDepartame", "E")
            Dim TipodeIVA = oViews.Fields.GetField("TipodeIVA", "E")
            Dim TipoDescuento = oViews.Fields.GetField("TipoDescuento", "E")
            Dim Descuento = oViews.Fields.GetField("Descuento", "E")
            Dim PorImpuestos = oViews.Fields.GetField("PorImpuestos", "E")

            Dim TotalSubTotal = oViews.Fields.GetField("TotalSubTotal", "E")
            Dim TotalDescuentos = oViews.Fields.GetField("TotalDescuentos", "E")
            Dim TotalImpuestos = oViews.Fields.GetField("TotalImpuestos", "E")
            Dim TotalGeneral = oViews.Fields.GetField("TotalGeneral", "E")

            Dim RetIVA = oViews.Fields.GetField("RetIVA", "E")
            Dim RetISR = oViews.Fields.GetField("RetISR", "E")
            Dim RetFlete = oViews.Fields.GetField("RetFlete", "E")
            Dim RetIVAxArren = oViews.Fields.GetField("RetIVAxArren", "E")
            Dim RetISRxArren = oViews.Fields.GetField("RetISRxArren", "E")

            Dim TipodeDocumento = oViews.Fields.GetField("TipodeDocumento", "E")
            Dim Estatus = oViews.Fields.GetField("Estatus", "E")
            Dim Documento = oViews.Fields.GetField("Documento", "E")
            Dim REF1 = oViews.Fields.GetField("REF1", "E")
            Dim REF2 = oViews.Fields.GetField("REF2", "E")
            Dim FechaDocumento = oViews.Fields.GetField("FechaDocumento", "E")
            Dim GranTotal = oViews.Fields.GetField("GranTotal", "E")

            Dim ProcesadaOc = oViews.Fields.GetField("ProcesadaOc", "E")
            ' Autorizada is configured further down as optional but visible, and QuienAutoriza as
            ' visible.
            Dim Autorizada = oViews.Fields.GetField("Autorizada", "E")
            Dim QuienAutoriza = oViews.Fields.GetField("QuienAutoriza", "E")
            Dim Actualizoinventario = oViews.Fields.GetField("ProcesadaOc", "E")

            Dim cantidad = oViews.Fields.GetField("Cantidad", "D")
            Dim codigo = oViews.Fields.GetField("Codigo", "D")
            Dim punit = oViews.Fields.GetField("PrecioUnitario", "D")
            Dim desc = oViews.Fields.GetField("Descripcion", "D")
            Dim subtotal = oViews.Fields.GetField("SubTotal", "D")
            Dim candAutorizada = oViews.Fields.GetField("CantAutorizada", "D")
            Dim DocProveedor = oViews.Fields.GetField("DocProveedor", "D")

            ' validaciones de construccion Grilla Encabezado
            ClaveProveedor.isMandatory = False
            NombreProveedor.isMandatory = False
            ClaveDepartamen.isMandatory = True
            NombreDepartame.isMandatory = True
            TipodeIVA.isMandatory = True
            TipoDescuento.isMandatory = True
            cantidad.isMandatory = True

            'validaciones de construccion Grilla Detalle
            TipodeDocumento.isMandatory = False
            Estatus.isMandatory = False
            Documento.isMandatory = False
            REF1.isMandatory = False
            REF2.isMandatory = False
            ' Autorizada is explicitly optional here, while CantAutorizada, set just below, is the
            ' one added required field in this variant.
            Autorizada.isMandatory = False

            candAutorizada.isMandatory = True

            ' ocultar campos

            ClaveProveedor.Hide = True
            NombreProveedor.Hide = True
            Factura.Hide = True
            OrdendeCompra.Hide = True
            DocDevolucion.Hide = True
            DocumentoEntrad.Hide = True
            Almacen.Hide = True
            Observaciones1.Hide = False
            Observaciones2.Hide = False

            ClaveDepartamen.Hide = False
            NombreDepartame.Hide = False
            TipodeIVA.Hide = False
            TipoDescuento.Hide = False
            Descuento.Hide = False
            PorImpuestos.Hide = True

            TotalSubTotal.Hide = False
            TotalDescuentos.Hide = False
            TotalImpuestos.Hide = False
            TotalGeneral.Hide = False
            RetIVA.Hide = True
            RetISR.Hide = True
            RetFlete.Hide = True
            RetIVAxArren.Hide = True
            RetISRxArren.Hide = True

            'ocultar campos de Grilla Detalle
            TipodeDocumento.Hide = True
            Estatus.Hide = True
            Documento.Hide = True
            REF1.Hide = True
            REF2.Hide = True
            FechaDocumento.Hide = False
            GranTotal.Hide = False
            ProcesadaOc.Hide = True
            ' The difference from the base view is that Autorizada and QuienAutoriza are shown
            ' here, at the left-column positions assigned below.
            Autorizada.Hide = False
            QuienAutoriza.Hide = False
            Actualizoinventario.Hide = True

            cantidad.Hide = False
            codigo.Hide = False
            punit.Hide = False
            desc.Hide = False
            subtotal.Hide = False
            ' CantAutorizada is shown alongside the standard line-item columns, while DocProveedor
            ' is fetched but left as the template has it.
            candAutorizada.Hide = False

            ' deshabilitar campos Grilla Encabezado
            NombreDepartame.Read_Only = True
            TotalSubTotal.Read_Only = True
            TotalDescuentos.Read_Only = True
            TotalImpuestos.Read_Only = True
            TotalGeneral.Read_Only = True
            'deshabilitar campos de grilla detalle 
            FechaDocumento.Read_Only = True
            GranTotal.Read_Only = True
            desc.Read_Only = True
            subtotal.Read_Only = True

            TotalDescuentos.DefaultValue = CStr(0)
            TotalImpuestos.DefaultValue = CStr(0)
            TotalGeneral.DefaultValue = CStr(0)
            GranTotal.DefaultValue = CStr(0)


            ClaveDepartamen.Coord_X = 5
            ClaveDepartamen.Coord_Y = 25

            NombreDepartame.Coord_X = 5
            NombreDepartame.Coord_Y = 46

            ' (5,67) and (5,88) are the rows directly under NombreDepartame at 46, stepping by 21.
            Autorizada.Coord_X = 5
            Autorizada.Coord_Y = 67

            QuienAutoriza.Coord_X = 5
            QuienAutoriza.Coord_Y = 88


            TipodeIVA.Coord_X = 393
            TipodeIVA.Coord_Y = 66

            TipoDescuento.Coord_X = 393
            TipoDescuento.Coord_Y = 87

            Descuento.Coord_X = 393
            Descuento.Coord_Y = 108

            Observaciones1.Coord_X = 5
            Observaciones1.Coord_Y = 245

            Observaciones2.Coord_X = 5
            Observaciones2.Coord_Y = 266

            TotalSubTotal.Coord_X = 757
            TotalSubTotal.Coord_Y = 25

            TotalDescuentos.Coord_X = 757
            TotalDescuentos.Coord_Y = 46

            TotalImpuestos.Coord_X = 757
            TotalImpuestos.Coord_Y = 67

            TotalGeneral.Coord_X = 757
            TotalGeneral.Coord_Y = 88

            FechaDocumento.Coord_X = 757
            FechaDocumento.Coord_Y = 109

            GranTotal.Coord_X = 757
            GranTotal.Coord_Y = 125


            ' Returns Save's result; the early return above supplies the existing id instead when
            ' the view name is already taken.
            Return oViews.Save()
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_DocumentoGeneralBAL.GetOrCreateViewEC: {0}", ex.Message), ex)
        End Try

    End Function

    ''' <summary>
    ''' Same flow, book and base template as the base requisition view, adjusted for assignment.
    ''' CantAutorizada and DocProveedor become required and visible, and Autorizada and
    ''' QuienAutoriza stay hidden and, unlike the two variants above, get no coordinates.
    ''' </summary>
    Public Function GetOrCreateVieweReqAsignada(ByVal ViewName As String) As Integer

        Try


            Dim oViews As New CLS_View
            Dim oBookInfo As CLS_BookInfo = New CLS_Book().GetBook("sc_DocumentoGeneral")
            Dim Temp = New CLS_Template(ViewName)

            Dim oTemplate = New CLS_Template("sc_DocumentoGeneral")
            ' Same get-or-create check: a positive Id returns immediately and skips all the field
            ' rules below.
            If Temp IsNot Nothing And Temp.Id > 0 Then Return Temp.Id

            oViews.Description = ViewName

            oViews.Fields = oTemplate.Fields
            oViews.BookId = oBookInfo.Id
            oViews.ParentTemplate = oBookInfo.Id

            Dim ClaveProveedor = oViews.Fields.GetField("ClaveProveedor", "E")
            Dim NombreProveedor = oViews.Fields.GetField("NombreProveedor", "E")
            Dim Factura = oViews.Fields.GetField("Factura", "E")
            Dim OrdendeCompra = oViews.Fields.GetField("OrdendeCompra", "E")
            Dim DocDevolucion = oViews.Fields.GetField("DocDevolucion", "E")
            Dim DocumentoEntrad = oViews.Fields.GetField("DocumentoEntrad", "E")
            Dim Almacen = oViews.Fields.GetField("Almacen", "E")
            Dim Observaciones1 = oViews.Fields.GetField("Observaciones1", "E")
            Dim Observaciones2 = oViews.Fields.GetField("Observaciones2", "E")


            Dim ClaveDepartamen = oViews.Fields.GetField("ClaveDepartamen", "E")
            Dim NombreDepartame = oViews.Fields.GetField("NombreDepartame", "E")
            Dim TipodeIVA = oViews.Fields.GetField("TipodeIVA", "E")
            Dim TipoDescuento = oViews.Fields.GetField("TipoDescuento", "E")
            Dim Descuento = oViews.Fields.GetField("Descuento", "E")
            Dim PorImpuestos = oViews.Fields.GetField("PorImpuestos", "E")

            Dim TotalSubTotal = oViews.Fields.GetField("TotalSubTotal", "E")
            Dim TotalDescuentos = oViews.Fields.GetField("TotalDescuentos", "E")
            Dim TotalImpuestos = oViews.Fields.GetField("TotalImpuestos", "E")
            Dim TotalGeneral = oViews.Fields.GetField("TotalGeneral", "E")

            Dim RetIVA = oViews.Fields.GetField("RetIVA", "E")
            Dim RetISR = oViews.Fields.GetField("RetISR", "E")
            Dim RetFlete = oViews.Fields.GetField("RetFlete", "E")
            Dim RetIVAxArren = oViews.Fields.GetField("RetIVAxArren", "E")
            Dim RetISRxArren = oViews.Fields.GetField("RetISRxArren", "E")

            Dim TipodeDocumento = oViews.Fields.GetField("TipodeDocumento", "E")
            Dim Estatus = oViews.Fields.GetField("Estatus", "E")
            Dim Documento = oViews.Fields.GetField("Documento", "E")
            Dim REF1 = oViews.Fields.GetField("REF1", "E")
            Dim REF2 = oViews.Fields.GetField("REF2", "E")
            Dim FechaDocumento = oViews.Fields.GetField("FechaDocumento", "E")
            Dim GranTotal = oViews.Fields.GetField("GranTotal", "E")

            Dim ProcesadaOc = oViews.Fields.GetField("ProcesadaOc", "E")
            Dim Autorizada = oViews.Fields.GetField("Autorizada", "E")
            Dim QuienAutoriza = oViews.Fields.GetField("QuienAutoriza", "E")
            Dim Actualizoinventario = oViews.Fields.GetField("ProcesadaOc", "E")

            Dim cantidad = oViews.Fields.GetField("Cantidad", "D")
            Dim codigo = oViews.Fields.GetField("Codigo", "D")
            Dim punit = oViews.Fields.GetField("PrecioUnitario", "D")
            Dim desc = oViews.Fields.GetField("Descripcion", "D")
            Dim subtotal = oViews.Fields.GetField("SubTotal", "D")
            Dim candAutorizada = oViews.Fields.GetField("CantAutorizada", "D")
            ' DocProveedor and CantAutorizada are both configured in this variant, made required
            ' below and shown in the detail columns.
            Dim DocProveedor = oViews.Fields.GetField("DocProveedor", "D")

            ' validaciones de construccion Grilla Encabezado
            ClaveProveedor.isMandatory = False
            NombreProveedor.isMandatory = False
            ClaveDepartamen.isMandatory = True
            NombreDepartame.isMandatory = True
            TipodeIVA.isMandatory = True
            TipoDescuento.isMandatory = True
            cantidad.isMandatory = True

            'validaciones de construccion Grilla Detalle
            TipodeDocumento.isMandatory = False
            Estatus.isMandatory = False
            Documento.isMandatory = False
            REF1.isMandatory = False
            REF2.isMandatory = False

            ' These are the two extra required line-item fields; the other mandatory flags match
            ' the base requisition view.
            candAutorizada.isMandatory = True
            DocProveedor.isMandatory = True


            ' ocultar campos
            ClaveProveedor.Hide = True
            NombreProveedor.Hide = True
            Factura.Hide = True
            OrdendeCompra.Hide = True
            DocDevolucion.Hide = True
            DocumentoEntrad.Hide = True
            Almacen.Hide = True
            Observaciones1.Hide = False
            Observaciones2.Hide = False

            ClaveDepartamen.Hide = False
            NombreDepartame.Hide = False
            TipodeIVA.Hide = False
            TipoDescuento.Hide = False
            Descuento.Hide = False
            PorImpuestos.Hide = True

            TotalSubTotal.Hide = False
            TotalDescuentos.Hide = False
            TotalImpuestos.Hide = False
            TotalGeneral.Hide = False
            RetIVA.Hide = True
            RetISR.Hide = True
            RetFlete.Hide = True
            RetIVAxArren.Hide = True
            RetISRxArren.Hide = True

            'ocultar campos de Grilla Detalle
            TipodeDocumento.Hide = True
            Estatus.Hide = True
            Documento.Hide = True
            REF1.Hide = True
            REF2.Hide = True
            FechaDocumento.Hide = False
            GranTotal.Hide = False
            ProcesadaOc.Hide = True
            ' The approval fields are hidden again in this variant.
            Autorizada.Hide = True
            QuienAutoriza.Hide = True
            Actualizoinventario.Hide = True

            cantidad.Hide = False
            codigo.Hide = False
            punit.Hide = False
            desc.Hide = False
            subtotal.Hide = False
            candAutorizada.Hide = False
            ' This is the only method that sets DocProveedor visible.
            DocProveedor.Hide = False

            ' deshabilitar campos Grilla Encabezado
            NombreDepartame.Read_Only = True
            TotalSubTotal.Read_Only = True
            TotalDescuentos.Read_Only = True
            TotalImpuestos.Read_Only = True
            TotalGeneral.Read_Only = True
            'deshabilitar campos de grilla detalle 
            FechaDocumento.Read_Only = True
            GranTotal.Read_Only = True
            desc.Read_Only = True
            subtotal.Read_Only = True

            TotalDescuentos.DefaultValue = CStr(0)
            TotalImpuestos.DefaultValue = CStr(0)
            TotalGeneral.DefaultValue = CStr(0)
            GranTotal.DefaultValue = CStr(0)

            ' The positions match the other requisition views except that Autorizada and
            ' QuienAutoriza are not placed, so rows (5,67) and (5,88) are left unassigned by this
            ' method.
            ClaveDepartamen.Coord_X = 5
            ClaveDepartamen.Coord_Y = 25

            NombreDepartame.Coord_X = 5
            NombreDepartame.Coord_Y = 46


            TipodeIVA.Coord_X = 393
            TipodeIVA.Coord_Y = 66

            TipoDescuento.Coord_X = 393
            TipoDescuento.Coord_Y = 87

            Descuento.Coord_X = 393
            Descuento.Coord_Y = 108

            Observaciones1.Coord_X = 5
            Observaciones1.Coord_Y = 245

            Observaciones2.Coord_X = 5
            Observaciones2.Coord_Y = 266

            TotalSubTotal.Coord_X = 757
            TotalSubTotal.Coord_Y = 25

            TotalDescuentos.Coord_X = 757
            TotalDescuentos.Coord_Y = 46

            TotalImpuestos.Coord_X = 757
            TotalImpuestos.Coord_Y = 67

            TotalGeneral.Coord_X = 757
            TotalGeneral.Coord_Y = 88

            FechaDocumento.Coord_X = 757
            FechaDocumento.Coord_Y = 109

            GranTotal.Coord_X = 757
            GranTotal.Coord_Y = 125


            ' Returns Save's result for the newly built view.
            Return oViews.Save()
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_DocumentoGeneralBAL.GetOrCreateViewEC: {0}", ex.Message), ex)
        End Try

    End Function

    ''' <summary>
    ''' Get-or-create for an OC entry view on the 'DocumentoGeneralOC' book. The supplier replaces
    ''' the department as the required party, and Factura, OrdendeCompra, Almacen, PorImpuestos and
    ''' all retentions are shown. The Observaciones and department fields are hidden.
    ''' </summary>
    Public Function GetOrCreateVieweOCEntramcia(ByVal ViewName As String) As Integer

        Try


            Dim oViews As New CLS_View
            ' This variant and the next read the 'DocumentoGeneralOC' book and base template, so
            ' every field name used below must resolve there rather than in 'sc_DocumentoGeneral'.
            Dim oBookInfo As CLS_BookInfo = New CLS_Book().GetBook("DocumentoGeneralOC")
            Dim Temp = New CLS_Template(ViewName)

            Dim oTemplate = New CLS_Template("DocumentoGeneralOC")
            ' A positive Id for an existing template with this name returns at once, and nothing
            ' below runs.
            If Temp IsNot Nothing And Temp.Id > 0 Then Return Temp.Id

            oViews.Description = ViewName

            oViews.Fields = oTemplate.Fields
            oViews.BookId = oBookInfo.Id
            oViews.ParentTemplate = oBookInfo.Id

            Dim ClaveProveedor = oViews.Fields.GetField("ClaveProveedor", "E")
            Dim NombreProveedor = oViews.Fields.GetField("NombreProveedor", "E")
            Dim Factura = oViews.Fields.GetField("Factura", "E")
            Dim OrdendeCompra = oViews.Fields.GetField("OrdendeCompra", "E")
            Dim DocDevolucion = oViews.Fields.GetField("DocDevolucion", "E")
            Dim DocumentoEntrad = oViews.Fields.GetField("DocumentoEntrad", "E")
            Dim Almacen = oViews.Fields.GetField("Almacen", "E")
            Dim Observaciones1 = oViews.Fields.GetField("Observaciones1", "E")
            Dim Observaciones2 = oViews.Fields.GetField("Observaciones2", "E")


            Dim ClaveDepartamen = oViews.Fields.GetField("ClaveDepartamen", "E")
            Dim NombreDepartame = oViews.Fields.GetField("NombreDepartame", "E")
            Dim TipodeIVA = oViews.Fields.GetField("TipodeIVA", "E")
            Dim TipoDescuento = oViews.Fields.GetField("TipoDescuento", "E")
            Dim Descuento = oViews.Fields.GetField("Descuento", "E")
            Dim PorImpuestos = oViews.Fields.GetField("PorImpuestos", "E")

            Dim TotalSubTotal = oViews.Fields.GetField("TotalSubTotal", "E")
            Dim TotalDescuentos = oViews.Fields.GetField("TotalDescuentos", "E")
            Dim TotalImpuestos = oViews.Fields.GetField("TotalImpuestos", "E")
            Dim TotalGeneral = oViews.Fields.GetField("TotalGeneral", "E")

            Dim RetIVA = oViews.Fields.GetField("RetIVA", "E")
            Dim RetISR = oViews.Fields.GetField("RetISR", "E")
            Dim RetFlete = oViews.Fields.GetField("RetFlete", "E")
            Dim RetIVAxArren = oViews.Fields.GetField("RetIVAxArren", "E")
            Dim RetISRxArren = oViews.Fields.GetField("RetISRxArren", "E")

            Dim TipodeDocumento = oViews.Fields.GetField("TipodeDocumento", "E")
            Dim Estatus = oViews.Fields.GetField("Estatus", "E")
            Dim Documento = oViews.Fields.GetField("Documento", "E")
            Dim REF1 = oViews.Fields.GetField("REF1", "E")
            Dim REF2 = oViews.Fields.GetField("REF2", "E")
            Dim FechaDocumento = oViews.Fields.GetField("FechaDocumento", "E")
            Dim GranTotal = oViews.Fields.GetField("GranTotal", "E")

            Dim ProcesadaOc = oViews.Fields.GetField("ProcesadaOc", "E")
            Dim Autorizada = oViews.Fields.GetField("Autorizada", "E")
            Dim QuienAutoriza = oViews.Fields.GetField("QuienAutoriza", "E")
            Dim Actualizoinventario = oViews.Fields.GetField("ProcesadaOc", "E")

            Dim cantidad = oViews.Fields.GetField("Cantidad", "D")
            Dim codigo = oViews.Fields.GetField("Codigo", "D")
            Dim punit = oViews.Fields.GetField("PrecioUnitario", "D")
            Dim desc = oViews.Fields.GetField("Descripcion", "D")
            Dim subtotal = oViews.Fields.GetField("SubTotal", "D")
            Dim candAutorizada = oViews.Fields.GetField("CantAutorizada", "D")
            Dim DocProveedor = oViews.Fields.GetField("DocProveedor", "D")

            ' validaciones de construccion Grilla Encabezado
            ClaveProveedor.isMandatory = True
            ' ClaveProveedor and NombreProveedor are required and the department key and name are
            ' optional, the reverse of the three requisition views; TipodeIVA, TipoDescuento and
            ' Cantidad stay required.
            NombreProveedor.isMandatory = True
            ClaveDepartamen.isMandatory = False
            NombreDepartame.isMandatory = False
            TipodeIVA.isMandatory = True
            TipoDescuento.isMandatory = True
            cantidad.isMandatory = True

            'validaciones de construccion Grilla Detalle
            TipodeDocumento.isMandatory = False
            ' The document metadata fields remain optional even though this view shows them.
            Estatus.isMandatory = False
            Documento.isMandatory = False
            REF1.isMandatory = False
            REF2.isMandatory = False

            ' ocultar campos
            ClaveProveedor.Hide = False
            ' Supplier fields, Factura, OrdendeCompra and Almacen are shown, DocDevolucion and
            ' DocumentoEntrad stay hidden, and both Observaciones fields are hidden, unlike in the
            ' requisition views.
            NombreProveedor.Hide = False
            Factura.Hide = False
            OrdendeCompra.Hide = False
            DocDevolucion.Hide = True
            DocumentoEntrad.Hide = True
            Almacen.Hide = False
            Observaciones1.Hide = True
            Observaciones2.Hide = True

            ' The department fields are hidden, while TipodeIVA, TipoDescuento, Descuento and
            ' PorImpuestos are shown.
            ClaveDepartamen.Hide = True
            NombreDepartame.Hide = True
            TipodeIVA.Hide = False
            TipoDescuento.Hide = False
            Descuento.Hide = False
            PorImpuestos.Hide = False

            TotalSubTotal.Hide = False
            TotalDescuentos.Hide = False
            TotalImpuestos.Hide = False
            TotalGeneral.Hide = False
            ' All five retention fields are visible next to the totals in this view.
            RetIVA.Hide = False
            RetISR.Hide = False
            RetFlete.Hide = False
            RetIVAxArren.Hide = False
            RetISRxArren.Hide = False

            'ocultar campos de Grilla Detalle
            TipodeDocumento.Hide = False
            ' Document metadata is visible here, while ProcesadaOc, Autorizada and QuienAutoriza
            ' stay hidden.
            Estatus.Hide = False
            Documento.Hide = False
            REF1.Hide = False
            REF2.Hide = False
            FechaDocumento.Hide = False
            GranTotal.Hide = False
            ProcesadaOc.Hide = True
            Autorizada.Hide = True
            QuienAutoriza.Hide = True
            Actualizoinventario.Hide = True

            cantidad.Hide = False
            codigo.Hide = False
            punit.Hide = False
            desc.Hide = False
            subtotal.Hide = False
            ' deshabilitar campos Grilla Encabezado
            NombreDepartame.Read_Only = True
            ' The read-only and default rules are the same as in every other variant, including
            ' NombreDepartame, which is locked even though it is hidden here.
            TotalSubTotal.Read_Only = True
            TotalDescuentos.Read_Only = True
            TotalImpuestos.Read_Only = True
            TotalGeneral.Read_Only = True
            'deshabilitar campos de grilla detalle 
            FechaDocumento.Read_Only = True
            GranTotal.Read_Only = True
            desc.Read_Only = True
            subtotal.Read_Only = True

            TotalDescuentos.DefaultValue = CStr(0)
            TotalImpuestos.DefaultValue = CStr(0)
            TotalGeneral.DefaultValue = CStr(0)
            GranTotal.DefaultValue = CStr(0)


            ' ClaveDepartamen, NombreDepartame and both Observaciones fields still get their usual
            ' positions, even though this view hides them.
            ClaveDepartamen.Coord_X = 5
            ClaveDepartamen.Coord_Y = 25

            NombreDepartame.Coord_X = 5
            NombreDepartame.Coord_Y = 46

            TipodeIVA.Coord_X = 393
            TipodeIVA.Coord_Y = 66

            TipoDescuento.Coord_X = 393
            TipoDescuento.Coord_Y = 87

            Descuento.Coord_X = 393
            Descuento.Coord_Y = 108

            Observaciones1.Coord_X = 5
            Observaciones1.Coord_Y = 245

            Observaciones2.Coord_X = 5
            Observaciones2.Coord_Y = 266

            TotalSubTotal.Coord_X = 757
            TotalSubTotal.Coord_Y = 25

            TotalDescuentos.Coord_X = 757
            TotalDescuentos.Coord_Y = 46

            TotalImpuestos.Coord_X = 757
            TotalImpuestos.Coord_Y = 67

            TotalGeneral.Coord_X = 757
            TotalGeneral.Coord_Y = 88

            FechaDocumento.Coord_X = 757
            FechaDocumento.Coord_Y = 109

            GranTotal.Coord_X = 757
            GranTotal.Coord_Y = 125


            ' Returns Save's result, or the existing id from the early return.
            Return oViews.Save()
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_DocumentoGeneralBAL.GetOrCreateViewEC: {0}", ex.Message), ex)
        End Try

    End Function
    ''' <summary>
    ''' Get-or-create for an OC department view on 'DocumentoGeneralOC'. The supplier fields and the
    ''' five document metadata fields are required and shown, VAT, discount and Cantidad are
    ''' optional, and ProcesadaOc, Autorizada and QuienAutoriza are visible.
    ''' </summary>
    Public Function GetOrCreateVieweOCDepartamento(ByVal ViewName As String) As Integer

        Try


            Dim oViews As New CLS_View
            Dim oBookInfo As CLS_BookInfo = New CLS_Book().GetBook("DocumentoGeneralOC")
            Dim Temp = New CLS_Template(ViewName)

            Dim oTemplate = New CLS_Template("DocumentoGeneralOC")
            ' A positive Id for an existing template with this name returns at once, and nothing
            ' below runs.
            If Temp IsNot Nothing And Temp.Id > 0 Then Return Temp.Id

            oViews.Description = ViewName

            oViews.Fields = oTemplate.Fields
            oViews.BookId = oBookInfo.Id
            oViews.ParentTemplate = oBookInfo.Id

            Dim ClaveProveedor = oViews.Fields.GetField("ClaveProveedor", "E")
            Dim NombreProveedor = oViews.Fields.GetField("NombreProveedor", "E")
            Dim Factura = oViews.Fields.GetField("Factura", "E")
            Dim OrdendeCompra = oViews.Fields.GetField("OrdendeCompra", "E")
            Dim DocDevolucion = oViews.Fields.GetField("DocDevolucion", "E")
            Dim DocumentoEntrad = oViews.Fields.GetField("DocumentoEntrad", "E")
            Dim Almacen = oViews.Fields.GetField("Almacen", "E")
            Dim Observaciones1 = oViews.Fields.GetField("Observaciones1", "E")
            Dim Observaciones2 = oViews.Fields.GetField("Observaciones2", "E")


            Dim ClaveDepartamen = oViews.Fields.GetField("ClaveDepartamen", "E")
            Dim NombreDepartame = oViews.Fields.GetField("NombreDepartame", "E")
            Dim TipodeIVA = oViews.Fields.GetField("TipodeIVA", "E")
            Dim TipoDescuento = oViews.Fields.GetField("TipoDescuento", "E")
            Dim Descuento = oViews.Fields.GetField("Descuento", "E")
            Dim PorImpuestos = oViews.Fields.GetField("PorImpuestos", "E")

            Dim TotalSubTotal = oViews.Fields.GetField("TotalSubTotal", "E")
            Dim TotalDescuentos = oViews.Fields.GetField("TotalDescuentos", "E")
            Dim TotalImpuestos = oViews.Fields.GetField("TotalImpuestos", "E")
            Dim TotalGeneral = oViews.Fields.GetField("TotalGeneral", "E")

            Dim RetIVA = oViews.Fields.GetField("RetIVA", "E")
            Dim RetISR = oViews.Fields.GetField("RetISR", "E")
            Dim RetFlete = oViews.Fields.GetField("RetFlete", "E")
            Dim RetIVAxArren = oViews.Fields.GetField("RetIVAxArren", "E")
            Dim RetISRxArren = oViews.Fields.GetField("RetISRxArren", "E")

            Dim TipodeDocumento = oViews.Fields.GetField("TipodeDocumento", "E")
            Dim Estatus = oViews.Fields.GetField("Estatus", "E")
            Dim Documento = oViews.Fields.GetField("Documento", "E")
            Dim REF1 = oViews.Fields.GetField("REF1", "E")
            Dim REF2 = oViews.Fields.GetField("REF2", "E")
            Dim FechaDocumento = oViews.Fields.GetField("FechaDocumento", "E")
            Dim GranTotal = oViews.Fields.GetField("GranTotal", "E")

            Dim ProcesadaOc = oViews.Fields.GetField("ProcesadaOc", "E")
            Dim Autorizada = oViews.Fields.GetField("Autorizada", "E")
            Dim QuienAutoriza = oViews.Fields.GetField("QuienAutoriza", "E")
            Dim Actualizoinventario = oViews.Fields.GetField("ProcesadaOc", "E")

            Dim cantidad = oViews.Fields.GetField("Cantidad", "D")
            Dim codigo = oViews.Fields.GetField("Codigo", "D")
            Dim punit = oViews.Fields.GetField("PrecioUnitario", "D")
            Dim desc = oViews.Fields.GetField("Descripcion", "D")
            Dim subtotal = oViews.Fields.GetField("SubTotal", "D")
            Dim candAutorizada = oViews.Fields.GetField("CantAutorizada", "D")
            Dim DocProveedor = oViews.Fields.GetField("DocProveedor", "D")

            ' validaciones de construccion Grilla Encabezado
            ClaveProveedor.isMandatory = True
            ' Compared with the OC entry view, TipodeIVA, TipoDescuento and Cantidad drop to
            ' optional; this is the only variant where Cantidad is not required.
            NombreProveedor.isMandatory = True
            ClaveDepartamen.isMandatory = False
            NombreDepartame.isMandatory = False
            TipodeIVA.isMandatory = False
            TipoDescuento.isMandatory = False
            cantidad.isMandatory = False

            'validaciones de construccion Grilla Detalle
            TipodeDocumento.isMandatory = True
            ' This is the only variant that makes TipodeDocumento, Estatus, Documento, REF1 and
            ' REF2 required.
            Estatus.isMandatory = True
            Documento.isMandatory = True
            REF1.isMandatory = True
            REF2.isMandatory = True

            ' ocultar campos
            ClaveProveedor.Hide = False
            ' Factura, OrdendeCompra and Almacen are hidden again, while Observaciones1 and
            ' Observaciones2 are shown, as in the requisition views.
            NombreProveedor.Hide = False
            Factura.Hide = True
            OrdendeCompra.Hide = True
            DocDevolucion.Hide = True
            DocumentoEntrad.Hide = True
            Almacen.Hide = True
            Observaciones1.Hide = False
            Observaciones2.Hide = False

            ' Department, VAT and discount inputs are all hidden, in line with their optional
            ' status above, while PorImpuestos remains visible.
            ClaveDepartamen.Hide = True
            NombreDepartame.Hide = True
            TipodeIVA.Hide = True
            TipoDescuento.Hide = True
            Descuento.Hide = True
            PorImpuestos.Hide = False

            TotalSubTotal.Hide = False
            TotalDescuentos.Hide = False
            TotalImpuestos.Hide = False
            TotalGeneral.Hide = False
            ' The totals and all five retention fields are visible, as in the OC entry view.
            RetIVA.Hide = False
            RetISR.Hide = False
            RetFlete.Hide = False
            RetIVAxArren.Hide = False
            RetISRxArren.Hide = False

            'ocultar campos de Grilla Detalle
            TipodeDocumento.Hide = False
            Estatus.Hide = False
            Documento.Hide = False
            REF1.Hide = False
            REF2.Hide = False
            FechaDocumento.Hide = False
            GranTotal.Hide = False
            ' This is the only variant that shows ProcesadaOc, Autorizada and QuienAutoriza;
            ' Autorizada and QuienAutoriza still get no coordinates in this method.
            ProcesadaOc.Hide = False
            Autorizada.Hide = False
            QuienAutoriza.Hide = False
            Actualizoinventario.Hide = False

            cantidad.Hide = False
            codigo.Hide = False
            punit.Hide = False
            desc.Hide = False
            subtotal.Hide = False
            ' deshabilitar campos Grilla Encabezado
            NombreDepartame.Read_Only = True
            ' The read-only rules are the same as in every other variant.
            TotalSubTotal.Read_Only = True
            TotalDescuentos.Read_Only = True
            TotalImpuestos.Read_Only = True
            TotalGeneral.Read_Only = True
            'deshabilitar campos de grilla detalle 
            FechaDocumento.Read_Only = True
            GranTotal.Read_Only = True
            desc.Read_Only = True
            subtotal.Read_Only = True

            ' Each of these four fields starts at the string "0".
            TotalDescuentos.DefaultValue = CStr(0)
            TotalImpuestos.DefaultValue = CStr(0)
            TotalGeneral.DefaultValue = CStr(0)
            GranTotal.DefaultValue = CStr(0)


            ' Positions are the same as in the OC entry view, so the hidden department and
            ' discount fields still receive slots.
            ClaveDepartamen.Coord_X = 5
            ClaveDepartamen.Coord_Y = 25

            NombreDepartame.Coord_X = 5
            NombreDepartame.Coord_Y = 46

            TipodeIVA.Coord_X = 393
            TipodeIVA.Coord_Y = 66

            TipoDescuento.Coord_X = 393
            TipoDescuento.Coord_Y = 87

            Descuento.Coord_X = 393
            Descuento.Coord_Y = 108

            Observaciones1.Coord_X = 5
            Observaciones1.Coord_Y = 245

            Observaciones2.Coord_X = 5
            Observaciones2.Coord_Y = 266

            TotalSubTotal.Coord_X = 757
            TotalSubTotal.Coord_Y = 25

            TotalDescuentos.Coord_X = 757
            TotalDescuentos.Coord_Y = 46

            TotalImpuestos.Coord_X = 757
            TotalImpuestos.Coord_Y = 67

            TotalGeneral.Coord_X = 757
            TotalGeneral.Coord_Y = 88

            FechaDocumento.Coord_X = 757
            FechaDocumento.Coord_Y = 109

            GranTotal.Coord_X = 757
            GranTotal.Coord_Y = 125


            ' Returns Save's result for the newly built view.
            Return oViews.Save()
        Catch ex As Exception
            ' Same wrapping as the other variants: the fixed prefix plus the original message,
            ' with the original exception kept as inner.
            Throw New Exception(String.Format("CLS_DocumentoGeneralBAL.GetOrCreateViewEC: {0}", ex.Message), ex)
        End Try

    End Function

#End Region

End Class
End Namespace

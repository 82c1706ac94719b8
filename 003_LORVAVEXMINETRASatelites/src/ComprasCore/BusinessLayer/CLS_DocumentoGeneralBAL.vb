' Builds and maintains the eBook setup for the purchasing general-document book, and passes entity
' reads and writes through to CLS_DocumentoGeneralDAL. GetTemplateFieldCollection defines every
' header and detail field, and GetBookStructure wraps those fields into a book structure. The
' remaining setup methods fetch that book by BookName from the database, so the book has to be
' registered before help, binding, view or subset setup can do anything. Most setup methods first
' look for a record by a description or code string and only create one when none is found.
' Subsets find their view template by the same ViewName & Depto string that GetOrCreateView gives
' its views, so views come first.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.DataLayer
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer
Imports CLS_DepartamentoInfo = LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects.CLS_DepartamentoInfo
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace ComprasCore.BusinessLayer

''' <summary>
''' Clase para el manejo del negocio de la entidad DOCUMENTO GENERAL
''' </summary>
''' <remarks>
''' </remarks>
Public Class CLS_DocumentoGeneralBAL

    'Nombre del libro
    Public Const BookName As String = "COM_DocumentoGeneral"

    'Nombre de binding
    Public Const BindingName As String = "Binding-" & BookName

    'Nombre del subset
    Public Const SubSetName As String = "SubSet-" & BookName

    'Nombre de view
    Public Const ViewNameREQ As String = "REQUISICION"
    ''' <summary>
    ''' These view names are used three ways: as the Select Case labels in GetOrCreateView and
    ''' GetOrCreateSubset, as template names, and as parts of subset codes and titles. If one of
    ''' these strings changes, both methods look for records under the new text. Views, filters and
    ''' subsets stored under the old text are then not found, and new ones are created.
    ''' </summary>
    Public Const ViewNameOC As String = "ORDEN DE COMPRA"
    Public Const ViewNameSUR As String = "DOCUMENTO DE SURTIDO"
    Public Const ViewNameRC As String = "REQUISICION DE COMPRA"
    Public Const ViewNameRA As String = "REQUISICION A ALMACEN"
    Public Const ViewNameOCS As String = "ORDEN DE COMPRA SERVICIOS"
    Public Const ViewNameOCF As String = "ORDEN DE COMPRA ACTIVO FIJO"
    Public Const ViewNameOCD As String = "ORDEN DE COMPRA ACTIVO DIFERIDO"

    'Acceso a datos fijo de la clase
    Dim m_EntityObjectDAL As New CLS_DocumentoGeneralDAL

    'Versión de la plantilla
    Public Const TemplateVersion As String = "4.2.6.1"

#Region "EBOOK CONFIGURATION"

    ''' <summary>
    ''' Obtiene la colección de funciones para la estructura del ebook de La DOCUMENTO GENERAL
    ''' </summary>
    ''' <returns>eBOOK.BusinessLayer.CLS_Template_Field_Collection</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function GetTemplateFieldCollection() As eBOOK.BusinessLayer.CLS_Template_Field_Collection

        ' Collects every header (Encabezado) and detail (Detalle) field. The order of the Add
        ' calls is the order of the returned collection. Placement comes only from
        ' Coord_X/Coord_Y, and keyboard order comes from TabIndex, so the block order below can
        ' change without moving anything.
        Dim FieldCollection As New CLS_Template_Field_Collection
        ' Each block below assigns a fresh CLS_Template_Fields before setting its properties, so
        ' every Add receives a distinct object. Reusing one instance would add the same reference
        ' over and over, and every entry would end up with the last block's values. The object
        ' created on this line is replaced by the first block and is never added.
        Dim Field As New CLS_Template_Fields
        'Orden de Compra
        Field = New CLS_Template_Fields
        ' Shown at (13,11) but read-only, so the purchase-order number is displayed rather than
        ' typed. NumRequisicion, NumReqCompra and FueFaltante share these coordinates and TabIndex
        ' 5 but start hidden. GetOrCreateView decides, view by view, which of these numbers is
        ' shown in this spot.
        Field.Coord_X = 13
        Field.Coord_Y = 11
        Field.Description = "Orden de Compra"
        Field.FieldName = "OrdendeCompra"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 5
        Field.Width = 112
        Field.Hide = False
        Field.Length = 50
        Field.Read_Only = True
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Num Requisicion
        Field = New CLS_Template_Fields
        ' Hidden by default. The REQUISICION and REQUISICION A ALMACEN views both show it and hide
        ' OrdendeCompra, so only one number occupies (13,11). Only the first of those views also
        ' gives it the default "0".
        Field.Coord_X = 13
        Field.Coord_Y = 11
        Field.Description = "Num de Requisición"
        Field.FieldName = "NumRequisicion"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 5
        Field.Width = 112
        Field.Hide = True
        Field.Length = 50
        Field.Read_Only = True
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Num Req Compra
        Field = New CLS_Template_Fields
        ' Shown only by the REQUISICION DE COMPRA view, which also gives it the default "0" and
        ' hides both OrdendeCompra and NumRequisicion that share this position.
        Field.Coord_X = 13
        Field.Coord_Y = 11
        Field.Description = "Num Req. Compra"
        Field.FieldName = "NumReqCompra"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 5
        Field.Width = 112
        Field.Hide = True
        Field.Length = 50
        Field.Read_Only = True
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Clave Proveedor
        Field = New CLS_Template_Fields
        ' The only editable mandatory supplier field. ImportDocumentoGeneral later binds it as the
        ' key field to the supplier RFC column, and AyudaDocumentoGeneral attaches the supplier
        ' help from CLS_SupplierBAL. The REQUISICION, REQUISICION A ALMACEN and REQUISICION DE
        ' COMPRA views hide it and clear isMandatory in the same step.
        Field.Coord_X = 13
        Field.Coord_Y = 32
        Field.Description = "Clave Proveedor"
        Field.FieldName = "ClaveProveedor"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = True
        Field.BaseField = 0
        Field.TabIndex = 10
        Field.Width = 112
        Field.Hide = False
        Field.Length = 50
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Nombre Proveedor
        Field = New CLS_Template_Fields
        ' Mandatory but read-only, so no typing fills it. ImportDocumentoGeneral binds it as a
        ' non-key field to the RazonSocial column through BProveedor.GetBinding, the same call
        ' that gives ClaveProveedor its RFC binding.
        Field.Coord_X = 13
        Field.Coord_Y = 53
        Field.Description = "Nombre Proveedor"
        Field.FieldName = "NombreProveedor"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = True
        Field.BaseField = 0
        Field.TabIndex = 15
        Field.Width = 200
        Field.Hide = False
        Field.Length = 200
        Field.Read_Only = True
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Clave Proveedor SAP
        Field = New CLS_Template_Fields
        ' ClaveProveedSAP, CentroDeCosto and TotalOC start hidden, and no case in GetOrCreateView
        ' changes their Hide flag. They therefore stay hidden in every view created by this class.
        ' The same holds for DescripcionOrde, Moneda, NumerodeProveed, Observaciones2, Autorizada,
        ' QuienAutoriza, ProcesadaOC, Monto, TipodeCambio and FechaOrdendeCom.
        Field.Coord_X = 13
        Field.Coord_Y = 74
        Field.Description = "Clave Proveedor SAP"
        Field.FieldName = "ClaveProveedSAP"
        Field.FieldType = enumFieldType.CLAVE
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 20
        Field.Width = 200
        Field.Hide = True
        Field.Length = 200
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Centro de Costo
        Field = New CLS_Template_Fields
        Field.Coord_X = 13
        Field.Coord_Y = 95
        Field.Description = "Centro de Costo"
        Field.FieldName = "CentroDeCosto"
        Field.FieldType = enumFieldType.CLAVE
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 25
        Field.Width = 200
        Field.Hide = True
        Field.Length = 200
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Total OC
        Field = New CLS_Template_Fields
        ' The default "0" gives this numeric field a starting value. It has no Letter, so none of
        ' the formulas in this collection can refer to it.
        Field.Coord_X = 13
        Field.Coord_Y = 116
        Field.Description = "Total OC"
        Field.FieldName = "TotalOC"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 30
        Field.Width = 200
        Field.Hide = True
        Field.Length = 200
        Field.Read_Only = False
        Field.DefaultValue = "0"
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Clave Departamento
        Field = New CLS_Template_Fields
        ' Hidden at (362,32) by default. The three requisition views unhide it and move it to
        ' (13,32), the spot ClaveProveedor holds, after hiding the supplier fields.
        ' ImportDocumentoGeneral binds it as the key to the department Clave column.
        ' AyudaDocumentoGeneral gives it the department help.
        Field.Coord_X = 362
        Field.Coord_Y = 32
        Field.Description = "Clave Departamento"
        Field.FieldName = "ClaveDepartamen"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 35
        Field.Width = 112
        Field.Hide = True
        Field.Length = 50
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        Field.SpecialValidation = "Compras_ValidaClaveDepartamento"
        FieldCollection.Add(Field)
        'Nombre Depto
        Field = New CLS_Template_Fields
        ' Read-only partner of ClaveDepartamen, moved with it to (13,53) by the requisition views.
        ' ImportDocumentoGeneral binds it as a non-key field to the department Descripcion column.
        ' In the REQUISICION view built for a given department, its default is also read from that
        ' department's record.
        Field.Coord_X = 350
        Field.Coord_Y = 53
        Field.Description = "Nombre Depto"
        Field.FieldName = "NombreDepartame"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 40
        Field.Width = 200
        Field.Hide = True
        Field.Length = 200
        Field.Read_Only = True
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Uso
        Field = New CLS_Template_Fields
        ' Hidden at (13,86) here. The requisition views show it in place. The order-type views end
        ' up showing it at Y=159 with width 200 and TabIndex 30.
        Field.Coord_X = 13
        Field.Coord_Y = 86
        Field.Description = "Uso"
        Field.FieldName = "Uso"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 45
        Field.Width = 400
        Field.Hide = True
        Field.Length = 400
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Factura
        Field = New CLS_Template_Fields
        ' Factura shares TabIndex 30 with TotalOC and the coordinates (13,74) with
        ' ClaveProveedSAP. All three are hidden, and GetOrCreateView fetches Factura but never
        ' unhides it, so the overlap never appears on screen.
        Field.Coord_X = 13
        Field.Coord_Y = 74
        Field.Description = "Factura"
        Field.FieldName = "Factura"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 30
        Field.Width = 112
        Field.Hide = True
        Field.Length = 50
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Observaciones1
        Field = New CLS_Template_Fields
        ' One of the few free-text header fields visible by default, with Length 1000. The
        ' REQUISICION and REQUISICION A ALMACEN views move it to (13,107), above the delivery date
        ' they place at (13,128).
        Field.Coord_X = 12
        Field.Coord_Y = 180
        Field.Description = "Observaciones [1]:"
        Field.FieldName = "Observaciones1"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 32
        Field.Width = 400
        Field.Hide = False
        Field.Length = 1000
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Tiempo de Entrega
        Field = New CLS_Template_Fields
        ' Shares (12,201) and TabIndex 35 with the hidden FechaEntrega below. The order views and
        ' REQUISICION DE COMPRA move TiempoEntrega to X=257 with Width 155. The 112-wide date at
        ' X=12 then ends at 124, and the two sit side by side. REQUISICION and REQUISICION A
        ' ALMACEN hide TiempoEntrega instead.
        Field.Coord_X = 12
        Field.Coord_Y = 201
        Field.Description = "Tiempo de Entrega:"
        Field.FieldName = "TiempoEntrega"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 35
        Field.Width = 400
        Field.Hide = False
        Field.Length = 1000
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Fecha de Entrega
        Field = New CLS_Template_Fields
        ' FECHA field with an empty default, so no date is prefilled. Every case in
        ' GetOrCreateView's Select Case makes it both visible and mandatory. Only the base book
        ' template and DOCUMENTO DE SURTIDO, which has no case, keep it hidden and optional.
        Field.Coord_X = 12
        Field.Coord_Y = 201
        Field.Description = "Fecha de Entrega:"
        Field.FieldName = "FechaEntrega"
        Field.FieldType = enumFieldType.FECHA
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 35
        Field.Width = 112
        Field.Hide = True
        Field.Read_Only = False
        Field.DefaultValue = ""
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Condiciones de Pago
        Field = New CLS_Template_Fields
        ' Visible by default. REQUISICION, REQUISICION A ALMACEN and REQUISICION DE COMPRA hide
        ' it. The purchase-order views leave it visible.
        Field.Coord_X = 12
        Field.Coord_Y = 222
        Field.Description = "Condiciones Pago:"
        Field.FieldName = "CondicionesPago"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 38
        Field.Width = 400
        Field.Hide = False
        Field.Length = 1000
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Descripcion Orden de Compra
        Field = New CLS_Template_Fields
        ' The longest text field, at Length 5000. It is hidden and no view unhides it.
        Field.Coord_X = 12
        Field.Coord_Y = 243
        Field.Description = "Descripcion Orden de Compra"
        Field.FieldName = "DescripcionOrde"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 38
        Field.Width = 400
        Field.Hide = True
        Field.Length = 5000
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Moneda
        Field = New CLS_Template_Fields
        Field.Coord_X = 12
        Field.Coord_Y = 264
        Field.Description = "Moneda"
        Field.FieldName = "Moneda"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 38
        Field.Width = 400
        Field.Hide = True
        Field.Length = 1000
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Numero de Proveedor
        Field = New CLS_Template_Fields
        Field.Coord_X = 12
        Field.Coord_Y = 285
        Field.Description = "Numero de Proveedor"
        Field.FieldName = "NumerodeProveed"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 38
        Field.Width = 400
        Field.Hide = True
        Field.Length = 1000
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Observaciones2
        Field = New CLS_Template_Fields
        Field.Coord_X = 12
        Field.Coord_Y = 208
        Field.Description = "Observaciones [2]:"
        Field.FieldName = "Observaciones2"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 40
        Field.Width = 400
        Field.Hide = True
        Field.Length = 1000
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)

        'Prioridad
        Field = New CLS_Template_Fields
        ' The default "N" is set again by every view that shows this field. REQUISICION places it
        ' at Y=151 and REQUISICION A ALMACEN at Y=149, both with TabIndex 35. The order views and
        ' REQUISICION DE COMPRA use Y=138 with TabIndex 28. AyudaDocumentoGeneral attaches the
        ' priority help from CLS_PrioridadBAL.
        Field.Coord_X = 12
        Field.Coord_Y = 208
        Field.Description = "Prioridad:"
        Field.FieldName = "Prioridad"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 40
        Field.Width = 112
        Field.Hide = True
        Field.Length = 50
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        Field.DefaultValue = "N"
        FieldCollection.Add(Field)
        'Autorizada
        Field = New CLS_Template_Fields
        ' Autorizada, QuienAutoriza and ProcesadaOC are hidden text fields with Length 1000 and no
        ' default. GetOrCreateView fetches them but changes none of their properties.
        Field.Coord_X = 12
        Field.Coord_Y = 208
        Field.Description = "Autorizada"
        Field.FieldName = "Autorizada"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 40
        Field.Width = 400
        Field.Hide = True
        Field.Length = 1000
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Quien Autoriza
        Field = New CLS_Template_Fields
        Field.Coord_X = 12
        Field.Coord_Y = 208
        Field.Description = "¿Quién Autoriza?"
        Field.FieldName = "QuienAutoriza"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 40
        Field.Width = 400
        Field.Hide = True
        Field.Length = 1000
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Procesada OC
        Field = New CLS_Template_Fields
        Field.Coord_X = 12
        Field.Coord_Y = 208
        Field.Description = "¿Procesado a OC?"
        Field.FieldName = "ProcesadaOC"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 40
        Field.Width = 400
        Field.Hide = True
        Field.Length = 1000
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Tipo de IVA
        Field = New CLS_Template_Fields
        ' Length 1 with default "2", so this mandatory, visible field holds a single-character
        ' code. Six header fields name the same Compras_ValidaTotalesEnc validation: TipodeIVA,
        ' PorcTotalIVA, TipoDescuento, Descuento, TotalIVA and IEPS. The requisition views hide
        ' all six.
        Field.Coord_X = 302
        Field.Coord_Y = 86
        Field.Description = "Tipo de IVA"
        Field.FieldName = "TipodeIVA"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = True
        Field.BaseField = 0
        Field.TabIndex = 45
        Field.Width = 112
        Field.Hide = False
        Field.Length = 1
        Field.Read_Only = False
        Field.DefaultValue = "2"
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        Field.SpecialValidation = "Compras_ValidaTotalesEnc"
        FieldCollection.Add(Field)
        '% IVA
        Field = New CLS_Template_Fields
        ' Letter Y is assigned here, but neither header formula uses it. The percentage is
        ' mandatory, numeric and defaults to "0".
        Field.Coord_X = 302
        Field.Coord_Y = 107
        Field.Description = "% de IVA"
        Field.FieldName = "PorcTotalIVA"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = True
        Field.BaseField = 0
        Field.TabIndex = 48
        Field.Width = 112
        Field.Hide = False
        Field.Length = 50
        Field.Read_Only = False
        Field.DefaultValue = "0"
        Field.Letter = "Y"
        Field.SectionType = enumSectionType.Encabezado
        Field.SpecialValidation = "Compras_ValidaTotalesEnc"
        FieldCollection.Add(Field)
        'Tipo Descuento
        Field = New CLS_Template_Fields
        ' Like TipodeIVA, this is a one-character mandatory code, with default "0".
        ' AyudaDocumentoGeneral attaches the discount-type help from CLS_TipoDescuentoBAL so the
        ' code can be picked from a list.
        Field.Coord_X = 302
        Field.Coord_Y = 128
        Field.Description = "Tipo Descuento"
        Field.FieldName = "TipoDescuento"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = True
        Field.BaseField = 0
        Field.TabIndex = 50
        Field.Width = 112
        Field.Hide = False
        Field.Length = 1
        Field.Read_Only = False
        Field.DefaultValue = "0"
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        Field.SpecialValidation = "Compras_ValidaTotalesEnc"
        FieldCollection.Add(Field)
        'Descuento
        Field = New CLS_Template_Fields
        ' Carries Letter A, which neither formula in this collection reads. It has no Length,
        ' unlike the text fields around it.
        Field.Coord_X = 301
        Field.Coord_Y = 149
        Field.Description = "Descuento"
        Field.FieldName = "Descuento"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 55
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = False
        Field.DefaultValue = "0"
        Field.Letter = "A"
        Field.SectionType = enumSectionType.Encabezado
        Field.SpecialValidation = "Compras_ValidaTotalesEnc"
        FieldCollection.Add(Field)
        'TotalSubTotal
        Field = New CLS_Template_Fields
        ' Letters B through F and G through L are the operands of the two header formulas below.
        ' The subtotal, discount and IVA totals are read-only and start at "0". IEPS (E) stays
        ' editable.
        Field.Coord_X = 628
        Field.Coord_Y = 11
        Field.Description = "SubTotal"
        Field.FieldName = "TotalSubTotal"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 60
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = "B"
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'TotalDescuentos
        Field = New CLS_Template_Fields
        Field.Coord_X = 628
        Field.Coord_Y = 32
        Field.Description = "Total Descuentos"
        Field.FieldName = "TotalDescuentos"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 65
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = "C"
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'TotalIVA
        Field = New CLS_Template_Fields
        Field.Coord_X = 628
        Field.Coord_Y = 53
        Field.Description = "Total IVA"
        Field.FieldName = "TotalIVA"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 70
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = "D"
        Field.SectionType = enumSectionType.Encabezado
        Field.SpecialValidation = "Compras_ValidaTotalesEnc"
        FieldCollection.Add(Field)
        'IEPS
        Field = New CLS_Template_Fields
        Field.Coord_X = 628
        Field.Coord_Y = 74
        Field.Description = "Total IEPS"
        Field.FieldName = "IEPS"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 75
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = False
        Field.DefaultValue = "0"
        Field.Letter = "E"
        Field.SectionType = enumSectionType.Encabezado
        Field.SpecialValidation = "Compras_ValidaTotalesEnc"
        FieldCollection.Add(Field)
        'TotalGeneral
        Field = New CLS_Template_Fields
        ' Formula B-C+D+E reads the letters set above: SubTotal minus TotalDescuentos plus
        ' TotalIVA plus IEPS. With B=1000, C=100, D=144 and E=0 the result is 1000-100+144+0 =
        ' 1044. Reassigning any of those letters changes which field this formula reads.
        Field.Coord_X = 628
        Field.Coord_Y = 95
        Field.Description = "Total General"
        Field.FieldName = "TotalGeneral"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 80
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = "F"
        Field.SectionType = enumSectionType.Encabezado
        Field.Formula = "B-C+D+E"
        FieldCollection.Add(Field)
        'RetIVA
        Field = New CLS_Template_Fields
        ' The retention fields G through K are editable and default to "0". GranTotal therefore
        ' starts equal to TotalGeneral until a retention is entered.
        Field.Coord_X = 628
        Field.Coord_Y = 116
        Field.Description = "Ret. IVA"
        Field.FieldName = "RetIVA"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 85
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = False
        Field.DefaultValue = "0"
        Field.Letter = "G"
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'RetISR
        Field = New CLS_Template_Fields
        Field.Coord_X = 628
        Field.Coord_Y = 137
        Field.Description = "Ret. ISR"
        Field.FieldName = "RetISR"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 90
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = False
        Field.DefaultValue = "0"
        Field.Letter = "H"
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'RetFlete
        Field = New CLS_Template_Fields
        Field.Coord_X = 628
        Field.Coord_Y = 158
        Field.Description = "Ret. 4% Fletes"
        Field.FieldName = "RetFlete"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 95
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = False
        Field.DefaultValue = "0"
        Field.Letter = "I"
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'RetIVAxArren
        Field = New CLS_Template_Fields
        Field.Coord_X = 628
        Field.Coord_Y = 179
        Field.Description = "Ret.IVAxArren"
        Field.FieldName = "RetIVAxArren"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 100
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = False
        Field.DefaultValue = "0"
        Field.Letter = "J"
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'RetISRxArren
        Field = New CLS_Template_Fields
        Field.Coord_X = 628
        Field.Coord_Y = 200
        Field.Description = "Ret. ISRxArren"
        Field.FieldName = "RetISRxArren"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 105
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = False
        Field.DefaultValue = "0"
        Field.Letter = "K"
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'GranTotal
        Field = New CLS_Template_Fields
        ' Formula F-G-H-I-J-K subtracts all five retentions from TotalGeneral. Continuing the
        ' example, F=1044 with RetISR H=100 and the other retentions at 0 gives 944.
        ' CalculationOrder 1 is set only on this field, the one formula whose operands include
        ' another formula's result (F).
        Field.Coord_X = 628
        Field.Coord_Y = 221
        Field.Description = "Gran Total"
        Field.FieldName = "GranTotal"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 110
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = "L"
        Field.SectionType = enumSectionType.Encabezado
        Field.CalculationOrder = 1
        Field.Formula = "F-G-H-I-J-K"
        FieldCollection.Add(Field)
        'Monto
        Field = New CLS_Template_Fields
        ' Monto and TipodeCambio are hidden, read-only numbers with an empty Formula and no
        ' Letter. Nothing in this collection computes them or refers to them.
        Field.Coord_X = 628
        Field.Coord_Y = 242
        Field.Description = "Monto"
        Field.FieldName = "Monto"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 111
        Field.Width = 112
        Field.Hide = True
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        Field.Formula = ""
        FieldCollection.Add(Field)
        'Tipo de Cambio
        Field = New CLS_Template_Fields
        Field.Coord_X = 628
        Field.Coord_Y = 263
        Field.Description = "Tipo de Cambio"
        Field.FieldName = "TipodeCambio"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 112
        Field.Width = 112
        Field.Hide = True
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        Field.Formula = ""
        FieldCollection.Add(Field)
        'TipoDeDocumento
        Field = New CLS_Template_Fields
        ' The default "1" is replaced per view: ORDEN DE COMPRA "2", REQUISICION and REQUISICION A
        ' ALMACEN "1", REQUISICION DE COMPRA "5", and the services, fixed-asset and deferred-asset
        ' orders "6", "7" and "8". The subset filters select rows by this same number.
        ' AyudaDocumentoGeneral attaches the document-type help.
        Field.Coord_X = 905
        Field.Coord_Y = 11
        Field.Description = "Tipo de Documento"
        Field.FieldName = "TipodeDocumento"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = True
        Field.BaseField = 0
        Field.TabIndex = 115
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = True
        Field.DefaultValue = "1"
        Field.Letter = "M"
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Estatus
        Field = New CLS_Template_Fields
        ' The default "N" falls inside every active subset filter. Those filters accept N and PS,
        ' plus F when no department is given. The REQUISICION view overrides the default to "PS",
        ' which both active filter variants also accept.
        Field.Coord_X = 905
        Field.Coord_Y = 32
        Field.Description = "Estatus"
        Field.FieldName = "Estatus"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = True
        Field.BaseField = 0
        Field.TabIndex = 120
        Field.Width = 112
        Field.Hide = False
        Field.Length = 50
        Field.Read_Only = True
        Field.DefaultValue = "N"
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        Field.Read_Only = True
        FieldCollection.Add(Field)
        'NumDoc2
        Field = New CLS_Template_Fields
        ' Read-only number with default "0". It is the first column of the help list built for
        ' document types other than "2".
        Field.Coord_X = 905
        Field.Coord_Y = 53
        Field.Description = "Documento"
        Field.FieldName = "Documento"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = True
        Field.BaseField = 0
        Field.TabIndex = 125
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = "N"
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'REF1
        Field = New CLS_Template_Fields
        ' REF1 and REF2 are mandatory, read-only numbers with default "0" and Letters O and P,
        ' which neither formula reads.
        Field.Coord_X = 905
        Field.Coord_Y = 74
        Field.Description = "REF1"
        Field.FieldName = "REF1"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = True
        Field.BaseField = 0
        Field.TabIndex = 130
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = "O"
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'REF2
        Field = New CLS_Template_Fields
        Field.Coord_X = 905
        Field.Coord_Y = 95
        Field.Description = "REF2"
        Field.FieldName = "REF2"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = True
        Field.BaseField = 0
        Field.TabIndex = 135
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = "P"
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'FechaDocumento
        Field = New CLS_Template_Fields
        ' Read-only date with an empty default. It is one of the four columns of the
        ' purchase-order help that GetHelp_DocumentoGeneral builds for type "2".
        Field.Coord_X = 905
        Field.Coord_Y = 116
        Field.Description = "Fecha Documento"
        Field.FieldName = "FechaDocumento"
        Field.FieldType = enumFieldType.FECHA
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 140
        Field.Width = 112
        Field.Hide = False
        Field.Read_Only = True
        Field.DefaultValue = ""
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'DoctoSD
        Field = New CLS_Template_Fields
        ' Header letters continue as AN through AQ after the detail letters AA through AM. The
        ' requisition views unhide DoctoSD, DoctoRC, DoctoRA and DoctoOrigen. The order views
        ' unhide only DoctoOrigen, which they move to Y=137.
        Field.Coord_X = 905
        Field.Coord_Y = 137
        Field.Description = "Docto Salida a Depto"
        Field.FieldName = "DoctoSD"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 143
        Field.Width = 112
        Field.Hide = True
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = "AN"
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'FechaOrdendeCom
        Field = New CLS_Template_Fields
        Field.Coord_X = 905
        Field.Coord_Y = 158
        Field.Description = "Fecha Orden de Compra"
        Field.FieldName = "FechaOrdendeCom"
        Field.FieldType = enumFieldType.FECHA
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 140
        Field.Width = 112
        Field.Hide = True
        Field.Read_Only = True
        Field.DefaultValue = ""
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'DoctoRC
        Field = New CLS_Template_Fields
        Field.Coord_X = 905
        Field.Coord_Y = 158
        Field.Description = "Docto Req. Compra"
        Field.FieldName = "DoctoRC"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 143
        Field.Width = 112
        Field.Hide = True
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = "AO"
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'DoctoRA
        Field = New CLS_Template_Fields
        Field.Coord_X = 905
        Field.Coord_Y = 179
        Field.Description = "Docto Req. Almacen"
        Field.FieldName = "DoctoRA"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 143
        Field.Width = 112
        Field.Hide = True
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = "AP"
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'DoctoOrigen
        Field = New CLS_Template_Fields
        Field.Coord_X = 905
        Field.Coord_Y = 200
        Field.Description = "Docto Origen"
        Field.FieldName = "DoctoOrigen"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 143
        Field.Width = 112
        Field.Hide = True
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = "AQ"
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'Definitiva
        Field = New CLS_Template_Fields
        ' SINO field with no default. Only the ORDEN DE COMPRA view shows it, placing it at
        ' (12,117) with TabIndex 27.
        Field.Coord_X = 905
        Field.Coord_Y = 221
        Field.Description = "Definitiva"
        Field.FieldName = "Definitiva"
        Field.FieldType = enumFieldType.SINO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 145
        Field.Width = 112
        Field.Hide = True
        Field.Read_Only = False
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        FieldCollection.Add(Field)
        'FueFaltante
        Field = New CLS_Template_Fields
        ' Hidden, read-only text defaulting to "N". It reuses OrdendeCompra's position (13,11) and
        ' TabIndex 5, and no view unhides it.
        Field.Coord_X = 13
        Field.Coord_Y = 11
        Field.Description = "Fue Faltante"
        Field.FieldName = "FueFaltante"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.BaseField = 0
        Field.TabIndex = 5
        Field.Width = 112
        Field.Hide = True
        Field.Length = 50
        Field.Read_Only = True
        Field.Letter = ""
        Field.SectionType = enumSectionType.Encabezado
        Field.DefaultValue = "N" 'Debe de salir como NO
        FieldCollection.Add(Field)
        '------------------------------------------------------------------------------------------------------------------
        '////////////////////////////////////////////// DETALLE //////////////////////////////////////////////////////////
        '------------------------------------------------------------------------------------------------------------------

        'Cantidad (Det)
        Field = New CLS_Template_Fields
        ' Detail fields set no Coord_X, Coord_Y or BaseField, only Width and TabIndex. Their tab
        ' indexes start at 160, above the highest header TabIndex of 145 (Definitiva). Cantidad is
        ' the only mandatory detail field and carries Letter Q.
        Field.Description = "Cantidad"
        Field.FieldName = "Cantidad"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = True
        Field.TabIndex = 160
        Field.Width = 60
        Field.Hide = False
        Field.Read_Only = False
        Field.DefaultValue = ""
        Field.Letter = "Q"
        Field.SectionType = enumSectionType.Detalle
        Field.SpecialValidation = "Compras_ValidaCantidad"
        FieldCollection.Add(Field)
        'Codigo (Det)
        Field = New CLS_Template_Fields
        ' GetBinding_Articulo runs here, while the template is being built, so building the field
        ' collection reads binding rows and may insert one. If no eProduct book is registered it
        ' returns 0, and the field gets BindingTable 0. isKeyField True marks the product code as
        ' the key, while Descripcion below is bound as a non-key field.
        Field.Description = "Codigo"
        Field.FieldName = "Codigo"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.TabIndex = 165
        Field.Width = 60
        Field.Hide = False
        Field.Length = 50
        Field.Read_Only = False
        Field.DefaultValue = ""
        Field.Letter = ""
        Field.SectionType = enumSectionType.Detalle
        Field.SpecialValidation = "Compras_ValidaClave"
        Field.BindingTable = GetBinding_Articulo("Clave", Field.Description)
        Field.BindingField = "Clave"
        Field.isKeyField = True
        FieldCollection.Add(Field)
        'Descripcion (Det)
        Field = New CLS_Template_Fields
        ' Bound through a second binding row, coded from the eProduct book Id plus
        ' "DescripcionLarga", to the product's long description. It is read-only and not a key.
        Field.Description = "Descripción"
        Field.FieldName = "Descripcion"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.TabIndex = 170
        Field.Width = 250
        Field.Hide = False
        Field.Length = 100
        Field.Read_Only = True
        Field.DefaultValue = ""
        Field.Letter = ""
        Field.SectionType = enumSectionType.Detalle
        Field.BindingTable = GetBinding_Articulo("DescripcionLarga", Field.Description)
        Field.BindingField = "DescripcionLarga"
        Field.isKeyField = False
        FieldCollection.Add(Field)
        'PrecioUnitario (Det)
        Field = New CLS_Template_Fields
        ' Letters R to W cover unit price, IVA rate and amount, IEPS rate and amount, and
        ' SubTotal, but no detail field here carries a Formula. PrecioUnitario, PorcIVA and
        ' PorcIEPS name the Compras_ValidaTotalesDet validation. ValorIVA, ValorIEPS and SubTotal
        ' are read-only. The requisition views hide all six.
        Field.Description = "P. Unitario"
        Field.FieldName = "PrecioUnitario"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 175
        Field.Width = 70
        Field.Hide = False
        Field.Read_Only = False
        Field.DefaultValue = ""
        Field.Letter = "R"
        Field.SectionType = enumSectionType.Detalle
        Field.SpecialValidation = "Compras_ValidaTotalesDet"
        FieldCollection.Add(Field)
        '%IVA (Det)
        Field = New CLS_Template_Fields
        Field.Description = "% IVA"
        Field.FieldName = "PorcIVA"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 180
        Field.Width = 50
        Field.Hide = False
        Field.Read_Only = False
        Field.DefaultValue = ""
        Field.Letter = "S"
        Field.SectionType = enumSectionType.Detalle
        Field.SpecialValidation = "Compras_ValidaTotalesDet"
        FieldCollection.Add(Field)
        'ValorIVA (Det)
        Field = New CLS_Template_Fields
        Field.Description = "Valor IVA"
        Field.FieldName = "ValorIVA"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 185
        Field.Width = 60
        Field.Hide = False
        Field.Read_Only = True
        Field.DefaultValue = ""
        Field.Letter = "T"
        Field.SectionType = enumSectionType.Detalle
        Field.SpecialValidation = ""
        FieldCollection.Add(Field)
        '%IEPS (Det)
        Field = New CLS_Template_Fields
        Field.Description = "% IEPS"
        Field.FieldName = "PorcIEPS"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 190
        Field.Width = 50
        Field.Hide = False
        Field.Read_Only = False
        Field.DefaultValue = ""
        Field.Letter = "U"
        Field.SectionType = enumSectionType.Detalle
        Field.SpecialValidation = "Compras_ValidaTotalesDet"
        FieldCollection.Add(Field)
        'ValorIEPS (Det)
        Field = New CLS_Template_Fields
        Field.Description = "Valor IEPS"
        Field.FieldName = "ValorIEPS"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 195
        Field.Width = 60
        Field.Hide = False
        Field.Read_Only = True
        Field.DefaultValue = ""
        Field.Letter = "V"
        Field.SectionType = enumSectionType.Detalle
        Field.SpecialValidation = ""
        FieldCollection.Add(Field)
        'SubTotal (Det)
        Field = New CLS_Template_Fields
        ' isTotalizable is set on this detail field and on no other field in the collection.
        Field.Description = "SubTotal"
        Field.FieldName = "SubTotal"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 200
        Field.Width = 90
        Field.Hide = False
        Field.Read_Only = True
        Field.DefaultValue = ""
        Field.Letter = "W"
        Field.SectionType = enumSectionType.Detalle
        Field.isTotalizable = True
        FieldCollection.Add(Field)
        'Notas (Det)
        Field = New CLS_Template_Fields
        Field.Description = "Notas"
        Field.FieldName = "Notas"
        Field.FieldType = enumFieldType.TEXTO
        Field.isMandatory = False
        Field.TabIndex = 205
        Field.Width = 300
        Field.Length = 300
        Field.Hide = False
        Field.Read_Only = False
        Field.Letter = ""
        Field.DefaultValue = ""
        Field.SectionType = enumSectionType.Detalle
        FieldCollection.Add(Field)
        'RefDet1
        Field = New CLS_Template_Fields
        Field.Description = "RefDet1"
        Field.FieldName = "REFDET1"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 210
        Field.Width = 110
        Field.Hide = True
        Field.Read_Only = True
        Field.DefaultValue = ""
        Field.Letter = "X"
        Field.SectionType = enumSectionType.Detalle
        FieldCollection.Add(Field)
        'CantSurtir
        Field = New CLS_Template_Fields
        ' Several inventory quantity columns are hidden by default: CantSurtir, Existencia,
        ' CantCompra, Minimo, Maximo, CantSalidas, CantReqCompra and CantReqAlmacen. Only the
        ' REQUISICION A ALMACEN view shows them. That view moves CantSurtir to TabIndex 163, so
        ' tabbing runs Cantidad (160), CantSurtir (163), Codigo (165). Among these columns only
        ' CantSurtir and CantCompra are editable.
        Field.Description = "Cant. A Surtir"
        Field.FieldName = "CantSurtir"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 215
        Field.Width = 60
        Field.Hide = True
        Field.Read_Only = False
        Field.DefaultValue = "0"
        Field.Letter = "Z"
        Field.SectionType = enumSectionType.Detalle
        Field.SpecialValidation = "Compras_ValidaCantidadASurtir"
        FieldCollection.Add(Field)
        'Existencia
        Field = New CLS_Template_Fields
        Field.Description = "Existencia"
        Field.FieldName = "Existencia"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 220
        Field.Width = 60
        Field.Hide = True
        Field.DefaultValue = "0"
        Field.Letter = "AA"
        Field.SectionType = enumSectionType.Detalle
        Field.Read_Only = True
        FieldCollection.Add(Field)
        'CantCompra
        Field = New CLS_Template_Fields
        Field.Description = "Cant. Compra"
        Field.FieldName = "CantCompra"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 225
        Field.Width = 60
        Field.Hide = True
        Field.Read_Only = False
        Field.DefaultValue = "0"
        Field.Letter = "AB"
        Field.SectionType = enumSectionType.Detalle
        Field.SpecialValidation = "Compras_ValidaCantidadAComprar"
        FieldCollection.Add(Field)
        'Minimo
        Field = New CLS_Template_Fields
        Field.Description = "Mínimo"
        Field.FieldName = "Minimo"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 230
        Field.Width = 60
        Field.Hide = True
        Field.DefaultValue = "0"
        Field.Letter = "AC"
        Field.SectionType = enumSectionType.Detalle
        Field.Read_Only = True
        FieldCollection.Add(Field)
        'Maximo
        Field = New CLS_Template_Fields
        Field.Description = "Máximo"
        Field.FieldName = "Maximo"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 235
        Field.Width = 60
        Field.Hide = True
        Field.DefaultValue = "0"
        Field.Letter = "AD"
        Field.SectionType = enumSectionType.Detalle
        Field.Read_Only = True
        FieldCollection.Add(Field)
        'CantSalidas
        Field = New CLS_Template_Fields
        Field.Description = "Cant. Salidas"
        Field.FieldName = "CantSalidas"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 240
        Field.Width = 60
        Field.Hide = True
        Field.DefaultValue = "0"
        Field.Letter = "AE"
        Field.SectionType = enumSectionType.Detalle
        Field.Read_Only = True
        FieldCollection.Add(Field)
        'CantReqCompra
        Field = New CLS_Template_Fields
        Field.Description = "Cant. ReqCompra"
        Field.FieldName = "CantReqCompra"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 245
        Field.Width = 60
        Field.Hide = True
        Field.DefaultValue = "0"
        Field.Letter = "AF"
        Field.SectionType = enumSectionType.Detalle
        Field.Read_Only = True
        FieldCollection.Add(Field)
        'DocSalida
        Field = New CLS_Template_Fields
        ' DocSalida, DocReqCompra and DocReqAlmacen are hidden, read-only references. Only the
        ' ORDEN DE COMPRA view changes them: it shows DocReqCompra at width 112 and keeps
        ' DocReqAlmacen hidden.
        Field.Description = "Doc. Salida"
        Field.FieldName = "DocSalida"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 250
        Field.Width = 60
        Field.Hide = True
        Field.DefaultValue = "0"
        Field.Letter = "AG"
        Field.SectionType = enumSectionType.Detalle
        Field.Read_Only = True
        FieldCollection.Add(Field)
        'DocReqCompra
        Field = New CLS_Template_Fields
        Field.Description = "Doc. Req. Compra"
        Field.FieldName = "DocReqCompra"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 255
        Field.Width = 60
        Field.Hide = True
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = "AH"
        Field.SectionType = enumSectionType.Detalle
        FieldCollection.Add(Field)
        'DocReqAlmacen
        Field = New CLS_Template_Fields
        Field.Description = "Doc. Req. Almacen"
        Field.FieldName = "DocReqAlmacen"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 260
        Field.Width = 60
        Field.Hide = True
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = "AI"
        Field.SectionType = enumSectionType.Detalle
        FieldCollection.Add(Field)
        'CantReqAlmacen
        Field = New CLS_Template_Fields
        Field.Description = "Cant. Req. Almacen"
        Field.FieldName = "CantReqAlmacen"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 265
        Field.Width = 60
        Field.Hide = True
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = "AJ"
        Field.SectionType = enumSectionType.Detalle
        FieldCollection.Add(Field)
        'CantAutCompra
        Field = New CLS_Template_Fields
        ' Shown only by the REQUISICION DE COMPRA view, at TabIndex 163, together with
        ' FolioProveedor at TabIndex 173. FolioProveedor's index sits between Descripcion (170)
        ' and PrecioUnitario (175).
        Field.Description = "Cant. Aut. Comprar"
        Field.FieldName = "CantAutCompra"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 270
        Field.Width = 70
        Field.Hide = True
        Field.Read_Only = False
        Field.DefaultValue = "0"
        Field.Letter = "AK"
        Field.SectionType = enumSectionType.Detalle
        Field.SpecialValidation = "Compras_ValidaCantAutCompra"
        FieldCollection.Add(Field)
        'Cant. Faltante
        Field = New CLS_Template_Fields
        ' Shares TabIndex 160 with Cantidad. It is hidden, read-only and no view unhides it.
        Field.Description = "Cant. Faltante"
        Field.FieldName = "CantFaltante"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 160
        Field.Width = 60
        Field.Hide = True
        Field.Read_Only = True
        Field.DefaultValue = "0"
        Field.Letter = "AL"
        Field.SectionType = enumSectionType.Detalle
        FieldCollection.Add(Field)
        'Proveedor
        Field = New CLS_Template_Fields
        ' Numeric supplier folio with Letter AM. AyudaDocumentoGeneral attaches GetHelp_Proveedor
        ' to it, a help over the eSupplier book that lists num_doc, RFC and the two supplier
        ' names.
        Field.Description = "Proveedor"
        Field.FieldName = "FolioProveedor"
        Field.FieldType = enumFieldType.NUMERO
        Field.isMandatory = False
        Field.TabIndex = 275
        Field.Width = 70
        Field.Hide = True
        Field.Read_Only = False
        Field.SpecialValidation = "Compras_ValidaFolioProv"
        Field.Letter = "AM"
        Field.SectionType = enumSectionType.Detalle
        FieldCollection.Add(Field)
        'Autorizado?
        Field = New CLS_Template_Fields
        ' CStr(0) gives the string "0" as the default. The field has no Letter, and only the
        ' REQUISICION DE COMPRA view shows it, still read-only.
        Field.Description = "Autorizado"
        Field.FieldName = "Autorizado"
        Field.FieldType = enumFieldType.SINO
        Field.isMandatory = False
        Field.TabIndex = 280
        Field.Width = 70
        Field.Hide = True
        Field.Read_Only = True
        Field.DefaultValue = CStr(0)
        Field.SectionType = enumSectionType.Detalle
        FieldCollection.Add(Field)

        ' The FieldName strings set above are the same names that FindBy probes and GetField calls
        ' use later in this class. If one is renamed here, those lookups no longer find the field
        ' in newly built templates.
        Return FieldCollection
    End Function

    ''' <summary>
    ''' Constructor de la estructura del libro
    ''' </summary>
    ''' <param name="AssemblyName">nombre del archivo con la version "#.#.#.#"</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Public Function GetBookStructure(ByVal AssemblyName As String) As eBOOK.BusinessLayer.CLS_BookStructure

        ' Stays Nothing only when an exception occurs, and the Catch rethrows in that case. A
        ' normal return therefore always carries a built structure.
        Dim BookStructure As eBOOK.BusinessLayer.CLS_BookStructure = Nothing
        Try

            'Creando el libro e insertandolo en la base de datos
            Dim BookInfo As New eBOOK.EntityObjects.CLS_BookInfo
            ' Name is set to BookName, the key every other method here passes to GetBook.
            ' HeaderTableName is read back from the stored book by the help methods and used as
            ' their TableName.
            BookInfo.Description = "Documento General Compras"
            BookInfo.HeaderTableName = "COM_DocumentoGeneralENC"
            BookInfo.DetailTableName = "COM_DocumentoGeneralDET"
            BookInfo.Name = BookName

            'Creando la plantilla e insertandola en la base de datos
            Dim Template As New eBOOK.BusinessLayer.CLS_Template
            Template.Description = "Documento General Compras"
            ' GetTemplateFieldCollection calls GetBinding_Articulo twice, so assembling this
            ' structure already reads, and may write, binding rows in the database.
            Template.Fields = GetTemplateFieldCollection()

            'Creando la estructura del libro
            BookStructure = New eBOOK.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, "Book para la captura de Documentos de Compras.", Template)

        Catch Ex As Exception

            ' Unlike the DATA OBJECT methods, this wrapper keeps the original exception as
            ' InnerException, so its type and stack trace remain available to the caller.
            Throw New Exception(String.Format("CLS_DocumentoGeneralBAL.GetBookStructure: {0}", Ex.Message), Ex)

        End Try

        Return BookStructure

    End Function

#End Region

#Region "DATA OBJECT"

    ''' <summary>
    ''' Guarda los datos del objeto proporcionado
    ''' </summary>
    ''' <param name="EntityObject">Objeto conteniendo los valores a guardar</param>
    ''' <returns>Identificador del registro insertado o actualizado</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function Save(ByVal EntityObject As CLS_DocumentoGeneralInfo) As Integer

        ' Holds the Id to return: the DAL's Insert result for a new record, or the record's
        ' existing Id on update.
        Dim intReturn As Integer = 0

        Try

            ' A Nothing argument raises an exception that the Catch below catches and wraps again.
            ' The caller therefore sees "CLS_DocumentoGeneralBAL.Save: No recibí el parámetro
            ' correcto para guardar los datos.".
            If EntityObject IsNot Nothing Then

                With EntityObject

                    'Checar el estatus del caso, si esta updateando entonces no viene el numero de caso
                    If .Id = 0 Then

                        'Actualizar entityObject con el nuevo numero de caso
                        intReturn = m_EntityObjectDAL.Insert(EntityObject)

                    Else

                        'Actualizamos
                        m_EntityObjectDAL.Update(EntityObject)
                        ' On update the Id comes from the object itself; no value is taken from
                        ' Update.
                        intReturn = .Id

                    End If

                    Return intReturn

                End With

            Else
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")

            End If

        Catch ex As Exception
            ' The new exception is built from the message text alone. Callers get the prefixed
            ' text but not the original exception type or an InnerException, and the same text is
            ' also written to the console.
            Dim strError As String = String.Format("CLS_DocumentoGeneralBAL.Save: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)

        End Try

    End Function

    ''' <summary>
    ''' Makes the same insert-or-update choice on Id = 0 as the overload above, but passes
    ''' ConnString through to both Insert and Update.
    ''' </summary>
    Public Function Save(ByVal EntityObject As CLS_DocumentoGeneralInfo, ByVal ConnString As String) As Integer

        Dim intReturn As Integer = 0

        Try

            If EntityObject IsNot Nothing Then

                With EntityObject

                    'Checar el estatus del caso, si esta updateando entonces no viene el numero de caso
                    If .Id = 0 Then

                        'Actualizar entityObject con el nuevo numero de caso
                        intReturn = m_EntityObjectDAL.Insert(EntityObject, ConnString)

                    Else

                        'Actualizamos
                        m_EntityObjectDAL.Update(EntityObject, ConnString)
                        intReturn = .Id

                    End If

                    Return intReturn

                End With

            Else
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")

            End If

        Catch ex As Exception
            Dim strError As String = String.Format("CLS_DocumentoGeneralBAL.Save: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)

        End Try

    End Function

    ''' <summary>
    ''' Obtiene los datos para llenar la entidad
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Public Function GetEntityObject(ByVal Filtro As String) As CLS_DocumentoGeneralInfo

        Try

            ' Filtro goes to the DAL unchanged. Its syntax is whatever
            ' CLS_DocumentoGeneralDAL.GetEntityObject accepts, and what is returned when nothing
            ' matches is decided there too.
            Return m_EntityObjectDAL.GetEntityObject(Filtro)

        Catch ex As Exception
            ' Like Save, any failure is written to the console and rethrown as a new exception
            ' carrying only the prefixed message.
            Dim strError As String = String.Format("CLS_DocumentoGeneralDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)

        End Try

    End Function

    ''' <summary>
    ''' Looks the document up by Num_Doc rather than by a filter string. The next overload does the
    ''' same against an explicit connection string.
    ''' </summary>
    Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_DocumentoGeneralInfo

        Try

            Return m_EntityObjectDAL.GetEntityObject(Num_Doc)

        Catch ex As Exception
            Dim strError As String = String.Format("CLS_DocumentoGeneralDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)

        End Try

    End Function

    Public Function GetEntityObject(ByVal Num_Doc As Integer, ByVal ConnString As String) As CLS_DocumentoGeneralInfo

        Try

            ' Only ConnString differs from the overload above; the error handling is identical.
            Return m_EntityObjectDAL.GetEntityObject(Num_Doc, ConnString)

        Catch ex As Exception
            Dim strError As String = String.Format("CLS_DocumentoGeneralDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)

        End Try

    End Function

    ''' <summary>
    ''' Obtiene los documenots por el filtro de Id del programa
    ''' </summary>
    ''' <param name="Filtro"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDoxumentosXFiltro(ByVal Filtro As String) As List(Of CLS_DocumentoGeneralInfo)

        Try

            ' Returns the DAL's list as it is, with no filtering or sorting added here.
            Return m_EntityObjectDAL.GetDocumentosXFiltro(Filtro)

        Catch ex As Exception
            Dim strError As String = String.Format("CLS_DocumentoGeneralDAL.GetDocumentosXFiltro: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)

        End Try

    End Function

#End Region

    'Executa codigo especial para afectar el documento general
    Public Sub ExecuteScript_AfectaDocumento_INSERT()

        Try

            ' Creates its own DAL instance instead of using m_EntityObjectDAL. The DAL method
            ' takes no arguments, so no document held by this object is involved.
            Dim m_DAL As New CLS_DocumentoGeneralDAL

            m_DAL.ExecuteScript_AfectaDocumento_INSERT()

        Catch ex As Exception
            Dim strError As String = String.Format("CLS_DocumentoGeneralBAL.ExecuteScript_AfectaDocumento_INSERT: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)

        End Try

    End Sub

#Region "AYUDA DOCUMENTO GENERAL"

    ''' <summary>
    ''' Returns the Id of this book's help (TabEst) record for one document type, creating the
    ''' record on first use. If the book is not registered, no Return is reached and the function
    ''' yields 0, the Integer default.
    ''' </summary>
    Public Function GetHelp_DocumentoGeneral(ByVal TipoDoc As String) As Integer

        Try

            'Ayuda del libro COM_DocumentoGeneral
            Dim BookInfoConfig As CLS_BookInfo = New CLS_Book().GetBook(BookName)

            If BookInfoConfig IsNot Nothing AndAlso BookInfoConfig.Id > 0 Then

                'Si ya tiene la estructura definida Obtenemos la ayuda
                Dim TabEst As New CLS_TabEstInfo
                Dim HelpBal As New eBOOK.BusinessLayer.CLS_HELP

                ' The description is the lookup key: TipoDoc "2" gives
                ' "AYUDA-COM_DocumentoGeneral-2". GetHelp_DocumentoGeneralRep builds the same key,
                ' so for a given TipoDoc, whichever method runs first decides the columns both
                ' return afterwards.
                TabEst.Description = String.Format("AYUDA-{0}-{1}", BookName, TipoDoc)

                'Buscamos si ya existe el apuntador a la ayuda general para mi libro
                Dim Coleccion As List(Of CLS_TabEstInfo) = HelpBal.FindBy(TabEst)

                ' FindBy is called before any column properties are filled in, so the probe
                ' carries only the description. If several records match, the first one in the
                ' list is used.
                If Coleccion IsNot Nothing AndAlso Coleccion.Count > 0 Then

                    Return Coleccion(0).Id

                End If

                ' TipoDoc is compared with the literal string "2". That value gets the
                ' purchase-order columns: order number, supplier, date and GranTotal. Any other
                ' value gets the document number and department columns, with Field4 and Header4
                ' left unset.
                If TipoDoc = "2" Then

                    TabEst.Field1 = "OrdendeCompra"
                    TabEst.Field2 = "ClaveProveedor"
                    TabEst.Field3 = "FechaDocumento"
                    TabEst.Field4 = "GranTotal"
                    TabEst.Header1 = "OrdendeCompra"
                    TabEst.Header2 = "ClaveProveedor"
                    TabEst.Header3 = "FechaDocumento"
                    TabEst.Header4 = "GranTotal"

                Else

                    TabEst.Field1 = "Documento"
                    TabEst.Field2 = "ClaveDepartamen"
                    TabEst.Field3 = "NombreDepartame"
                    TabEst.Header1 = "Documento"
                    TabEst.Header2 = "ClaveDepartamen"
                    TabEst.Header3 = "NombreDepartame"

                End If

                TabEst.TableName = BookInfoConfig.HeaderTableName
                ' Code is "AF4-" followed by the book Id, so book Id 15 gives "AF4-15". The
                ' eSupplier and eProduct helps further down use the same prefix with their own
                ' book Ids.
                TabEst.Code = "AF4-" + BookInfoConfig.Id.ToString
                TabEst.Status = CLS_TabEstInfo.eStatus.Activo
                Dim BTipoDoc As New CLS_TipoDocumentoBAL
                ' The filter that restricts the help to this document type comes from
                ' CLS_TipoDocumentoBAL, called with BookName. It does not come from this class's
                ' GetFilter_TipoDocumento overloads, which work on view names.
                TabEst.FilterId = BTipoDoc.GetFilter_TipoDocumento(BookName, TipoDoc)

                ' Whatever HelpBal.Save returns becomes the help Id given to the caller.
                Return HelpBal.Save(TabEst)


            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    'Ayuda para reporte
    Public Function GetHelp_DocumentoGeneralRep(ByVal TipoDoc As String) As Integer

        ' Report version of the help: same lookup key and find-or-create steps as
        ' GetHelp_DocumentoGeneral. The columns depend on the general configuration rather than on
        ' a hard-coded type, and num_doc is added as the first column.
        Try

            'Ayuda del libro COM_DocumentoGeneral
            Dim BookInfoConfig As CLS_BookInfo = New CLS_Book().GetBook(BookName)

            If BookInfoConfig IsNot Nothing AndAlso BookInfoConfig.Id > 0 Then

                'Si ya tiene la estructura definida Obtenemos la ayuda
                Dim TabEst As New CLS_TabEstInfo
                Dim HelpBal As New eBOOK.BusinessLayer.CLS_HELP

                TabEst.Description = String.Format("AYUDA-{0}-{1}", BookName, TipoDoc)

                'Buscamos si ya existe el apuntador a la ayuda general para mi libro
                Dim Coleccion As List(Of CLS_TabEstInfo) = HelpBal.FindBy(TabEst)

                If Coleccion IsNot Nothing AndAlso Coleccion.Count > 0 Then

                    Return Coleccion(0).Id

                End If
                Dim BConfigG As New CLS_ConfigGeneralBAL
                Dim ConfigInfo As New CLS_ConfigGeneralInfo
                ' Reads the configuration row that matches "Num_Doc = 1". Its ID_OC and ID_RC
                ' values decide whether TipoDoc gets the purchase-order columns or the
                ' purchase-requisition columns.
                ConfigInfo = BConfigG.GetEntityObject("Num_Doc = 1")

                ' The two checks are independent. If both IDs equal TipoDoc, the second block
                ' overwrites the first. If neither matches, the help is saved with no column
                ' fields.
                If TipoDoc = ConfigInfo.ID_OC Then

                    TabEst.Field1 = "num_doc"
                    TabEst.Field2 = "OrdendeCompra"
                    TabEst.Field3 = "ClaveProveedor"
                    TabEst.Field4 = "NombreProveedor"
                    TabEst.Field5 = "GranTotal"

                    TabEst.Header1 = "num_doc"
                    TabEst.Header2 = "OrdendeCompra"
                    TabEst.Header3 = "ClaveProveedor"
                    TabEst.Header4 = "NombreProveedor"
                    TabEst.Header5 = "GranTotal"

                End If
                If TipoDoc = ConfigInfo.ID_RC Then

                    TabEst.Field1 = "num_doc"
                    TabEst.Field2 = "NumReqCompra"
                    TabEst.Field3 = "NombreDepartame"
                    TabEst.Field4 = "FechaEntrega"
                    TabEst.Field5 = "Prioridad"

                    TabEst.Header1 = "num_doc"
                    TabEst.Header2 = "NumReqCompra"
                    TabEst.Header3 = "NombreDepartame"
                    TabEst.Header4 = "FechaEntrega"
                    TabEst.Header5 = "Prioridad"

                End If

                ' From here on the steps match GetHelp_DocumentoGeneral: the book's header table,
                ' the AF4 code, Active status and a filter by document type, then Save.
                TabEst.TableName = BookInfoConfig.HeaderTableName
                TabEst.Code = "AF4-" + BookInfoConfig.Id.ToString
                TabEst.Status = CLS_TabEstInfo.eStatus.Activo
                Dim BTipoDoc As New CLS_TipoDocumentoBAL
                TabEst.FilterId = BTipoDoc.GetFilter_TipoDocumento(BookName, TipoDoc)

                Return HelpBal.Save(TabEst)


            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns the book-level subset stored under SubSetName ("SubSet-COM_DocumentoGeneral"),
    ''' creating it when absent. Returns Nothing when neither the subset nor the book exists.
    ''' </summary>
    Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
        Dim SubSetConfigInfo As CLS_SubsetInfo = Nothing
        Dim BSubSetConfig As New CLS_SubSet
        Dim SubSetInfo As CLS_SubsetInfo = BSubSetConfig.GetSubSetConfiguration(SubSetName)
        Dim BDoc As New CLS_DocumentoGeneralBAL

        If SubSetInfo IsNot Nothing Then

            SubSetConfigInfo = SubSetInfo

        Else

            Dim BBook As New CLS_Book

            ' GetId returns the book's Id. A value of 0 or less skips creation, and the method
            ' falls through to return Nothing.
            Dim IdBook As Integer = BBook.GetId(BookName)

            If IdBook > 0 Then

                SubSetInfo = New CLS_SubsetInfo

                Dim Processes As New List(Of CLS_SubsetProcessInfo)
                Dim Reports As New CLS_ReportBAL

                SubSetInfo = New CLS_SubsetInfo

                Dim SubsetDetail As New CLS_SubsetProcessInfo

                'Template_DocumentoGeneral
                With SubSetInfo
                    ' AllowEdit True with AllowNew False, and SourceType Book. This subset edits
                    ' existing documents straight from the book rather than through one of the
                    ' views, and it never offers new rows.
                    .AllowEdit = True
                    .AllowNew = False
                    .ReadOnly = False
                    .Code = SubSetName
                    .DisplayEmailButton = False
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .SourceId = IdBook
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.Book
                    .Title = "Documento General"

                    ' Save's result becomes the Id before the object is returned, so the caller
                    ' receives the subset as stored.
                    .Id = BSubSetConfig.Save(SubSetInfo)

                End With

                Return SubSetInfo

            End If

        End If

        ' Carries the subset that already existed, or Nothing when the book Id was not positive.
        Return SubSetConfigInfo

    End Function

#End Region

#Region "AFECTACIÓN BASE DE DATOS"

#Region "REPORTE"

    ''' <summary>
    ''' Attaches lookup helps to fields of this book's stored template. Each block finds the first
    ''' template field with the given name and section under BookInfo.TemplateId, sets its HelpId
    ''' and saves it. A field that is not found is skipped without error.
    ''' </summary>
    Public Sub AyudaDocumentoGeneral()

        Dim Bbook As New CLS_Book
        ' Fetched outside the Try, so a failure in GetBook itself bypasses the Catch. A Nothing
        ' result fails later, at BookInfo.TemplateId inside the Try.
        Dim BookInfo As CLS_BookInfo = Bbook.GetBook(BookName)

        Try

            'AYUDAS
            Dim BDepartamento As New CLS_DepartamentoBAL
            ' The department help comes from the inventory department class. It is saved on
            ' ClaveDepartamen, the field ImportDocumentoGeneral binds to department data.
            Dim IdAyudaDepartamento As Integer = BDepartamento.GetHelp_Departamento
            Dim Fields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "ClaveDepartamen", .SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado, .TemplateId = BookInfo.TemplateId})
            If Fields IsNot Nothing AndAlso Fields.Count > 0 Then

                With Fields(0)

                    .HelpId = IdAyudaDepartamento
                    .Save()

                End With

            End If

            'Tipo Documento
            Dim BTipoDoc As New CLS_TipoDocumentoBAL
            Dim IdAyudaTipoDocumento As Integer = BTipoDoc.GetHelp_TipoDocumento
            Dim TipoDocFields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "TipodeDocumento", .SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado, .TemplateId = BookInfo.TemplateId})
            If TipoDocFields IsNot Nothing AndAlso TipoDocFields.Count > 0 Then

                With TipoDocFields(0)

                    .HelpId = IdAyudaTipoDocumento
                    .Save()

                End With

            End If

            Dim BTipoIVA As New CLS_TipoIVABAL
            Dim IdAyudaTipoIVA As Integer = BTipoIVA.GetHelp_TipoIVA()
            Dim TipoIVAFields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "TipodeIVA", .SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado, .TemplateId = BookInfo.TemplateId})
            If TipoIVAFields IsNot Nothing AndAlso TipoIVAFields.Count > 0 Then

                With TipoIVAFields(0)

                    .HelpId = IdAyudaTipoIVA
                    .Save()

                End With

            End If

            ' GetHelp_Articulo and GetHelp_Proveedor are this class's own helps. They go to the
            ' detail fields Codigo and FolioProveedor, so these two probes use the Detalle section
            ' type, while every other probe here uses Encabezado.
            Dim IdAyudaArticulo As Integer = GetHelp_Articulo()
            Dim ArticuloFields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "Codigo", .SectionType = eBook.CoreFoundation.Enums.enumSectionType.Detalle, .TemplateId = BookInfo.TemplateId})
            If ArticuloFields IsNot Nothing AndAlso ArticuloFields.Count > 0 Then

                With ArticuloFields(0)

                    .HelpId = IdAyudaArticulo
                    .Save()

                End With

            End If

            Dim IdAyudaFolioProveedor As Integer = GetHelp_Proveedor()
            Dim ProveFields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "FolioProveedor", .SectionType = eBook.CoreFoundation.Enums.enumSectionType.Detalle, .TemplateId = BookInfo.TemplateId})
            If ProveFields IsNot Nothing AndAlso ProveFields.Count > 0 Then

                With ProveFields(0)

                    .HelpId = IdAyudaFolioProveedor
                    .Save()

                End With

            End If

            'Clave Proveedor
            Dim BSupplier As New CLS_SupplierBAL
            ' The header ClaveProveedor gets the help from CLS_SupplierBAL. The detail
            ' FolioProveedor above got this class's GetHelp_Proveedor instead.
            Dim IdAyudaProveedor As Integer = BSupplier.GetSupplierHelpConfiguration()
            Dim ClaveProveedField As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "ClaveProveedor", .SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado, .TemplateId = BookInfo.TemplateId})
            If ClaveProveedField IsNot Nothing AndAlso ClaveProveedField.Count > 0 Then

                With ClaveProveedField(0)

                    .HelpId = IdAyudaProveedor
                    .Save()


                End With

            End If

            'Estatus
            Dim BEstatus As New CLS_EstatusBAL
            ' Estatus, Prioridad and TipoDescuento below each get the help of their own catalog
            ' class. They follow the same find-first-field, set-HelpId, Save pattern.
            Dim IdAyudaEstatus As Integer = BEstatus.GetHelp_Estatus()
            Dim EstatusField As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "Estatus", .SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado, .TemplateId = BookInfo.TemplateId})
            If EstatusField IsNot Nothing AndAlso EstatusField.Count > 0 Then

                With EstatusField(0)

                    .HelpId = IdAyudaEstatus
                    .Save()


                End With

            End If

            'Prioridad
            Dim BPrioridad As New CLS_PrioridadBAL
            Dim IdAyudaPrioridad As Integer = BPrioridad.GetHelp_Prioridad()
            Dim PrioridadField As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "Prioridad", .SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado, .TemplateId = BookInfo.TemplateId})
            If PrioridadField IsNot Nothing AndAlso PrioridadField.Count > 0 Then

                With PrioridadField(0)

                    .HelpId = IdAyudaPrioridad
                    .Save()

                End With

            End If

            'Tipo Descuento
            Dim BTipoDescuento As New CLS_TipoDescuentoBAL
            Dim IdAyudaTipoDescuento As Integer = BTipoDescuento.GetHelp_TipoDescuento()
            Dim TipoDescuentoField As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "TipoDescuento", .SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado, .TemplateId = BookInfo.TemplateId})
            If TipoDescuentoField IsNot Nothing AndAlso TipoDescuentoField.Count > 0 Then

                With TipoDescuentoField(0)

                    .HelpId = IdAyudaTipoDescuento
                    .Save()

                End With

            End If

            'Ayudas OC
            Dim DTConfigSys As New DataTable
            Dim BDocumento As New CLS_DocumentoGeneralBAL
            ' Uses SystemConnectionString to read the header table of the INV_DocumentoGeneral
            ' book, but only when its configuration block has status 'A' and fol_init above 0. The
            ' query returns tab_enc, but the row is indexed as "TAB_ENC". DataTable column lookup
            ' by name ignores case when no other column differs only in case.
            DTConfigSys = SqlHelper.ExecuteDatatable("select m.tab_enc from dbmaestra m inner join dbconf_bloq bloq on m.cve_bloq = bloq.cve_bloq where bloq.des_bloq = 'INV_DocumentoGeneral' and bloq.estatus = 'A' and bloq.fol_init > 0;", SystemConnectionString)

            If DTConfigSys IsNot Nothing AndAlso DTConfigSys.Rows.Count > 0 Then
                ' An empty or blank table name is treated like a missing row, and the cross-book
                ' help is skipped.
                If Not DTConfigSys.Rows(0)("TAB_ENC").ToString().Trim = String.Empty Then

                    '1.- Orden de Compra
                    Dim IdAyudaOrdenCompra As Integer = BDocumento.GetHelp_DocumentoGeneral("2")
                    ' The type-"2" help of this book, listing its purchase orders, is attached to
                    ' the OrdendeCompra header field of the INV_DocumentoGeneral template rather
                    ' than to this book's own field.
                    Dim OrderDeCompraField As New CLS_Template_Fields With {.FieldName = "OrdendeCompra", .SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado}
                    Dim BookReq As CLS_BookInfo = Bbook.GetBook("INV_DocumentoGeneral")
                    OrderDeCompraField.TemplateId = BookReq.TemplateId
                    Dim OrderDeCompraFields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(OrderDeCompraField)
                    If OrderDeCompraFields IsNot Nothing AndAlso OrderDeCompraFields.Count > 0 Then

                        With OrderDeCompraFields(0)

                            .HelpId = IdAyudaOrdenCompra
                            .Save()


                        End With

                    End If


                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Public Sub InsertarReporteDocumentoGeneral()

        Dim BookBAL As New CLS_Book
        Dim BookInfo As CLS_BookInfo = BookBAL.GetBook(BookName)
        Dim m_ReportBAL As New CLS_ReportBAL

        ' Links the report registered as "COM_DocumentoGeneralID" to the book's Report1 slot.
        ' GetOrCreateSubset uses the same report Id for its print button. There is no Try here, so
        ' a missing book or report surfaces as the raw exception.
        BookInfo.Report1 = m_ReportBAL.GetId("COM_DocumentoGeneralID")

        'Guardando cambios
        BookBAL.Save(BookInfo)

        BookBAL.Save(BookInfo)

    End Sub

#End Region

#Region "BINDING"

    ''' <summary>
    ''' Binds four header fields to master data: supplier RFC and RazonSocial, and department Clave
    ''' and Descripcion. In each pair the code field is the key (isKeyField True) and the name field
    ''' is not.
    ''' </summary>
    Public Sub ImportDocumentoGeneral()

        ' GetBook runs outside the Try. A missing book fails at BookInfo.TemplateId, inside the
        ' Try, and is rethrown by the Catch.
        Dim BookInfo As CLS_BookInfo = New CLS_Book().GetBook(BookName)
        Dim BDepartamento As New CLS_DepartamentoBAL
        Dim BProveedor As New CLS_SupplierBAL

        Try

            'Configuracion Proveedor
            Dim FieldId As New CLS_Template_Fields

            'Clave Proveedor
            FieldId.FieldName = "ClaveProveedor"
            ' The probe carries the field name, the header section and this book's template Id.
            ' The first field FindBy returns is the one that gets updated.
            FieldId.SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado
            FieldId.TemplateId = BookInfo.TemplateId

            'Buscamos el field
            Dim TemplateFields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(FieldId)

            If TemplateFields IsNot Nothing AndAlso TemplateFields.Count > 0 Then

                'Obtenemos el field
                FieldId = TemplateFields(0)

                'Identificamos la tabla a enlazar y actualizamos
                FieldId.BindingTable = BProveedor.GetBinding("RFC", FieldId.Description)
                ' BindingField is set to the same column name that was passed to GetBinding on the
                ' line above, and the field is flagged as the key.
                FieldId.BindingField = "RFC"
                FieldId.isKeyField = True
                ' Save stores the new binding on the template field that FindBy returned, because
                ' FieldId now refers to that field rather than the probe.
                FieldId.Save()

            End If

            'Nombre Proveedor
            Dim FieldId1 As New CLS_Template_Fields

            FieldId1.FieldName = "NombreProveedor"
            FieldId1.SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado
            FieldId1.TemplateId = BookInfo.TemplateId
            Dim TemplateFields1 As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(FieldId1)

            If TemplateFields1 IsNot Nothing AndAlso TemplateFields1.Count > 0 Then

                'Obtenemos el field
                FieldId1 = TemplateFields1(0)

                'Identificamos la tabla a enlazar y actualizamos
                FieldId1.BindingTable = BProveedor.GetBinding("RazonSocial", FieldId1.Description)
                FieldId1.BindingField = "RazonSocial"
                FieldId1.isKeyField = False
                FieldId1.Save()

            End If

            'Configuración Clave Departamento
            Dim FieldId2 As New CLS_Template_Fields

            FieldId2.FieldName = "ClaveDepartamen"
            FieldId2.SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado
            FieldId2.TemplateId = BookInfo.TemplateId
            Dim TemplateFields2 As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(FieldId2)

            If TemplateFields2 IsNot Nothing AndAlso TemplateFields2.Count > 0 Then

                'Obtenemos el field
                FieldId2 = TemplateFields2(0)

                'Identificamos la tabla a enlazar y actualizamos
                FieldId2.BindingTable = BDepartamento.GetBinding("Clave", FieldId2.Description)
                ' Departments are bound through CLS_DepartamentoBAL.GetBinding, the same way
                ' suppliers are bound through CLS_SupplierBAL.
                FieldId2.BindingField = "Clave"
                FieldId2.isKeyField = True
                FieldId2.Save()

            End If

            'Configuración Nombre Departamento
            Dim FieldId3 As New CLS_Template_Fields

            FieldId3.FieldName = "NombreDepartame"
            FieldId3.SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado
            FieldId3.TemplateId = BookInfo.TemplateId
            Dim TemplateFields3 As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(FieldId3)

            If TemplateFields3 IsNot Nothing AndAlso TemplateFields3.Count > 0 Then

                'Obtenemos el field
                FieldId3 = TemplateFields3(0)

                'Identificamos la tabla a enlazar y actualizamos
                FieldId3.BindingTable = BDepartamento.GetBinding("Descripcion", FieldId3.Description)
                FieldId3.BindingField = "Descripcion"
                FieldId3.isKeyField = False
                FieldId3.Save()

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

#End Region

#End Region

#Region "VIEWS"

#Region "FILTROS"

    ''' <summary>
    ''' Obtiene el identificador del filtro de la configuración del tipo de documento
    ''' </summary>
    ''' <param name="TipoDoc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFilter_TipoDocumento(ByVal ViewName As String, ByVal TipoDoc As String, ByVal activo As Boolean) As Integer

        ' ActiveStr only feeds the description, which is the lookup key. The real status condition
        ' is written separately into FilterSelection further down.
        Dim ActiveStr As String = ""
        If activo Then
            ActiveStr = " y Estatus: N,PS,F"
        Else
            ActiveStr = " y Estatus: SP,ST,AC,A,T"
        End If

        Try

            Dim IdResult As Integer

            ' The template Id comes from the view's name and becomes part of the description. For
            ' example, template 42 with TipoDoc "1" and activo True gives "Solo Documentos Tipo: 1
            ' y Estatus: N,PS,F Book: 42", so each view keeps its own filter.
            Dim TemplateId As Integer = (New eBook.BusinessLayer.CLS_Template(ViewName)).Id

            Dim FilterInfo As New InternalBooks.CLS_TemplateFilters
            FilterInfo.FilterDescription = "Solo Documentos Tipo: " & TipoDoc & ActiveStr & " Book: " & TemplateId.ToString

            ' A stored filter with this exact description is returned by its FilterId, and its
            ' selection is not compared with what this call would build.
            Dim FilterInfoResult As List(Of InternalBooks.CLS_TemplateFilters) = InternalBooks.CLS_TemplateFilters.FindBy(FilterInfo)
            If FilterInfoResult IsNot Nothing AndAlso FilterInfoResult.Count > 0 Then
                IdResult = FilterInfoResult(0).FilterId
            Else

                FilterInfo.TemplateId = TemplateId
                If activo Then
                    ' TipoDoc is concatenated without quotes because TipodeDocumento is numeric.
                    ' The active selection reads "[TipodeDocumento] = 1 AND ( [Estatus] = 'N' OR
                    ' [Estatus] = 'PS' OR [Estatus] = 'F' )".
                    FilterInfo.FilterSelection = "[TipodeDocumento] = " & TipoDoc & " AND ( [" & "Estatus" & "] = 'N' OR [" & "Estatus" & "] = 'PS' OR [" & "Estatus" & "] = 'F' )"
                Else
                    ' The historic selection is the complement: any status other than N, PS and F.
                    ' That includes values beyond the SP, ST, AC, A and T listed in the
                    ' description.
                    FilterInfo.FilterSelection = "[TipodeDocumento] = " & TipoDoc & " AND ( [" & "Estatus" & "] <> 'N' AND [" & "Estatus" & "] <> 'PS' AND [" & "Estatus" & "] <> 'F' )"
                End If

                ' The detail entries @ftro1 to @ftro4 are built the same way for both values of
                ' activo. They are TipodeDocumento equal to TipoDoc and Estatus equal to PS, N and
                ' F, all joined with Y.
                Dim oFilterTipo As eBook.BusinessLayer.CLS_TemplateFilters_Detail = New eBook.BusinessLayer.CLS_TemplateFilters_Detail
                oFilterTipo.VariableName = "@ftro1"
                oFilterTipo.Concatena = eBook.CoreFoundation.Enums.enumConcat.Y
                oFilterTipo.FieldName = "TipodeDocumento"
                oFilterTipo.FieldDescription = "TipodeDocumento"
                oFilterTipo.FieldBookType = eBook.CoreFoundation.Enums.enumFieldType.NUMERO
                oFilterTipo.SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado
                oFilterTipo.Operator = eBook.CoreFoundation.Enums.enumCondicion.IGUAL
                oFilterTipo.DefValue = TipoDoc

                Dim oFilterEstatus As eBook.BusinessLayer.CLS_TemplateFilters_Detail = New eBook.BusinessLayer.CLS_TemplateFilters_Detail
                oFilterEstatus.VariableName = "@ftro2"
                oFilterEstatus.Concatena = eBook.CoreFoundation.Enums.enumConcat.Y
                oFilterEstatus.FieldName = "Estatus"
                oFilterEstatus.FieldDescription = "Estatus"
                oFilterEstatus.FieldBookType = eBook.CoreFoundation.Enums.enumFieldType.TEXTO
                oFilterEstatus.SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado
                oFilterEstatus.Operator = eBook.CoreFoundation.Enums.enumCondicion.IGUAL
                oFilterEstatus.DefValue = "PS"

                Dim oFilterEstatusN As eBook.BusinessLayer.CLS_TemplateFilters_Detail = New eBook.BusinessLayer.CLS_TemplateFilters_Detail
                oFilterEstatusN.VariableName = "@ftro3"
                oFilterEstatusN.Concatena = eBook.CoreFoundation.Enums.enumConcat.Y
                oFilterEstatusN.FieldName = "Estatus"
                oFilterEstatusN.FieldDescription = "Estatus"
                oFilterEstatusN.FieldBookType = eBook.CoreFoundation.Enums.enumFieldType.TEXTO
                oFilterEstatusN.SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado
                oFilterEstatusN.Operator = eBook.CoreFoundation.Enums.enumCondicion.IGUAL
                oFilterEstatusN.DefValue = "N"

                Dim oFilterEstatusF As eBook.BusinessLayer.CLS_TemplateFilters_Detail = New eBook.BusinessLayer.CLS_TemplateFilters_Detail
                oFilterEstatusF.VariableName = "@ftro4"
                oFilterEstatusF.Concatena = eBook.CoreFoundation.Enums.enumConcat.Y
                oFilterEstatusF.FieldName = "Estatus"
                oFilterEstatusF.FieldDescription = "Estatus"
                oFilterEstatusF.FieldBookType = eBook.CoreFoundation.Enums.enumFieldType.TEXTO
                oFilterEstatusF.SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado
                oFilterEstatusF.Operator = eBook.CoreFoundation.Enums.enumCondicion.IGUAL
                oFilterEstatusF.DefValue = "F"


                'Cargando colección de campos.
                FilterInfo.FilterCollection = New List(Of eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                FilterInfo.FilterCollection.Add(oFilterTipo)
                FilterInfo.FilterCollection.Add(oFilterEstatus)
                FilterInfo.FilterCollection.Add(oFilterEstatusN)
                FilterInfo.FilterCollection.Add(oFilterEstatusF)

                ' Save returns the Id of the newly stored filter, which the subset code puts in
                ' FilterId.
                IdResult = FilterInfo.Save()

            End If

            Return IdResult

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Type-only filter with no status condition, keyed for example as "Solo Documentos Tipo: 2
    ''' Book: 42". That text differs from the status and department variants, so the three overloads
    ''' never return each other's filters for the same view.
    ''' </summary>
    Public Function GetFilter_TipoDocumento(ByVal ViewName As String, ByVal TipoDoc As String) As Integer

        Try

            Dim IdResult As Integer

            Dim TemplateId As Integer = (New eBook.BusinessLayer.CLS_Template(ViewName)).Id

            Dim FilterInfo As New InternalBooks.CLS_TemplateFilters
            FilterInfo.FilterDescription = "Solo Documentos Tipo: " & TipoDoc & " Book: " & TemplateId.ToString

            Dim FilterInfoResult As List(Of InternalBooks.CLS_TemplateFilters) = InternalBooks.CLS_TemplateFilters.FindBy(FilterInfo)
            If FilterInfoResult IsNot Nothing AndAlso FilterInfoResult.Count > 0 Then
                IdResult = FilterInfoResult(0).FilterId
            Else

                FilterInfo.TemplateId = TemplateId
                ' The selection compares only the document type, so active and historic documents
                ' appear together.
                FilterInfo.FilterSelection = "[TipodeDocumento] = " & TipoDoc

                Dim oFilter1 As eBook.BusinessLayer.CLS_TemplateFilters_Detail = New eBook.BusinessLayer.CLS_TemplateFilters_Detail
                oFilter1.VariableName = "@ftro1"
                oFilter1.Concatena = eBook.CoreFoundation.Enums.enumConcat.Y
                oFilter1.FieldName = "TipodeDocumento"
                oFilter1.FieldDescription = "TipodeDocumento"
                oFilter1.FieldBookType = eBook.CoreFoundation.Enums.enumFieldType.NUMERO
                oFilter1.SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado
                oFilter1.Operator = eBook.CoreFoundation.Enums.enumCondicion.IGUAL
                oFilter1.DefValue = TipoDoc

                'Cargando colección de campos.
                FilterInfo.FilterCollection = New List(Of eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                FilterInfo.FilterCollection.Add(oFilter1)

                IdResult = FilterInfo.Save()

            End If

            Return IdResult

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Obtiene el identificador del filtro de la configuración del tipo de documento
    ''' </summary>
    ''' <param name="TipoDoc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFilter_TipoDocumento(ByVal ViewName As String, ByVal TipoDoc As String, ByVal CveDepto As String, ByVal activo As Boolean) As Integer

        ' Department variant: its active set is N and PS only, without the F that the
        ' three-argument overload includes.
        Dim ActiveStr As String = ""
        If activo Then
            ActiveStr = " y Estatus: N,PS"
        Else
            ActiveStr = " y Estatus: SP,ST,AC,A,T"
        End If

        Try

            Dim IdResult As Integer

            Dim TemplateId As Integer = (New eBook.BusinessLayer.CLS_Template(ViewName)).Id

            Dim FilterInfo As New InternalBooks.CLS_TemplateFilters
            ' Example: TipoDoc "1", CveDepto "A1", activo True and template 42 give "Solo
            ' Documentos Tipo: 1 Depto: A1 y Estatus: N,PS Book: 42".
            FilterInfo.FilterDescription = "Solo Documentos Tipo: " & TipoDoc & " Depto: " & CveDepto & ActiveStr & " Book: " & TemplateId.ToString

            Dim FilterInfoResult As List(Of InternalBooks.CLS_TemplateFilters) = InternalBooks.CLS_TemplateFilters.FindBy(FilterInfo)
            If FilterInfoResult IsNot Nothing AndAlso FilterInfoResult.Count > 0 Then
                IdResult = FilterInfoResult(0).FilterId
            Else

                FilterInfo.TemplateId = TemplateId
                If activo Then
                    ' CveDepto is wrapped in single quotes because ClaveDepartamen is text. The
                    ' example above produces "[TipodeDocumento] = 1 AND [ClaveDepartamen] = 'A1'
                    ' AND ( [Estatus] = 'N' OR [Estatus] = 'PS' )".
                    FilterInfo.FilterSelection = "[TipodeDocumento] = " & TipoDoc & " AND [" & "ClaveDepartamen" & "] = '" & CveDepto _
                        & "' AND ( [" & "Estatus" & "] = 'N' OR [" & "Estatus" & "] = 'PS' )"
                Else
                    FilterInfo.FilterSelection = "[TipodeDocumento] = " & TipoDoc & " AND [" & "ClaveDepartamen" & "] = '" & CveDepto _
                        & "' AND ( [" & "Estatus" & "] <> 'N' AND [" & "Estatus" & "] <> 'PS' )"
                End If

                ' The four detail entries are the type, the department code, and Estatus equal to
                ' PS and to N. They are the same whichever branch was taken above.
                Dim oFilterTipo As eBook.BusinessLayer.CLS_TemplateFilters_Detail = New eBook.BusinessLayer.CLS_TemplateFilters_Detail
                oFilterTipo.VariableName = "@ftro1"
                oFilterTipo.Concatena = eBook.CoreFoundation.Enums.enumConcat.Y
                oFilterTipo.FieldName = "TipodeDocumento"
                oFilterTipo.FieldDescription = "TipodeDocumento"
                oFilterTipo.FieldBookType = eBook.CoreFoundation.Enums.enumFieldType.NUMERO
                oFilterTipo.SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado
                oFilterTipo.Operator = eBook.CoreFoundation.Enums.enumCondicion.IGUAL
                oFilterTipo.DefValue = TipoDoc

                Dim oFilterClaveDepto As eBook.BusinessLayer.CLS_TemplateFilters_Detail = New eBook.BusinessLayer.CLS_TemplateFilters_Detail
                oFilterClaveDepto.VariableName = "@ftro2"
                oFilterClaveDepto.Concatena = eBook.CoreFoundation.Enums.enumConcat.Y
                oFilterClaveDepto.FieldName = "ClaveDepartamen"
                oFilterClaveDepto.FieldDescription = "ClaveDepartamen"
                oFilterClaveDepto.FieldBookType = eBook.CoreFoundation.Enums.enumFieldType.TEXTO
                oFilterClaveDepto.SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado
                oFilterClaveDepto.Operator = eBook.CoreFoundation.Enums.enumCondicion.IGUAL
                oFilterClaveDepto.DefValue = CveDepto

                Dim oFilterEstatus As eBook.BusinessLayer.CLS_TemplateFilters_Detail = New eBook.BusinessLayer.CLS_TemplateFilters_Detail
                oFilterEstatus.VariableName = "@ftro3"
                oFilterEstatus.Concatena = eBook.CoreFoundation.Enums.enumConcat.Y
                oFilterEstatus.FieldName = "Estatus"
                oFilterEstatus.FieldDescription = "Estatus"
                oFilterEstatus.FieldBookType = eBook.CoreFoundation.Enums.enumFieldType.TEXTO
                oFilterEstatus.SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado
                oFilterEstatus.Operator = eBook.CoreFoundation.Enums.enumCondicion.IGUAL
                oFilterEstatus.DefValue = "PS"

                Dim oFilterEstatusN As eBook.BusinessLayer.CLS_TemplateFilters_Detail = New eBook.BusinessLayer.CLS_TemplateFilters_Detail
                oFilterEstatusN.VariableName = "@ftro4"
                oFilterEstatusN.Concatena = eBook.CoreFoundation.Enums.enumConcat.Y
                oFilterEstatusN.FieldName = "Estatus"
                oFilterEstatusN.FieldDescription = "Estatus"
                oFilterEstatusN.FieldBookType = eBook.CoreFoundation.Enums.enumFieldType.TEXTO
                oFilterEstatusN.SectionType = eBook.CoreFoundation.Enums.enumSectionType.Encabezado
                oFilterEstatusN.Operator = eBook.CoreFoundation.Enums.enumCondicion.IGUAL
                oFilterEstatusN.DefValue = "N"

                'Cargando colección de campos.
                FilterInfo.FilterCollection = New List(Of eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                FilterInfo.FilterCollection.Add(oFilterTipo)
                FilterInfo.FilterCollection.Add(oFilterClaveDepto)
                FilterInfo.FilterCollection.Add(oFilterEstatus)
                FilterInfo.FilterCollection.Add(oFilterEstatusN)

                IdResult = FilterInfo.Save()

            End If

            Return IdResult

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region "CREAR VISTAS"

    ''' <summary>
    ''' Creates or updates the view named ViewName &amp; Depto on top of this book's template. It
    ''' then adjusts field visibility, defaults, positions and tab order for the document type the
    ''' view name selects, and returns Save's result.
    ''' </summary>
    Public Function GetOrCreateView(ByVal ViewName As String, ByVal Depto As String) As Integer

        Try

            Dim ViewBal As New CLS_View
            Dim BookInfo As CLS_BookInfo = (New eBOOK.BusinessLayer.CLS_Book).GetBook(BookName)

            ' The view starts from the book template's fields, so the per-view changes below only
            ' alter properties and never add or remove fields.
            Dim BookTemplateBal As New eBook.BusinessLayer.CLS_Template(BookInfo.TemplateId)

            'La plantilla para la nueva vista
            Dim NewTemplateId As New eBook.BusinessLayer.CLS_Template(ViewName & Depto)

            ' Depto is appended with no separator: "REQUISICION" and "A1" give "REQUISICIONA1".
            ' GetOrCreateSubset's department overload looks up the same string.
            ViewBal.Description = ViewName & Depto
            ViewBal.Fields = BookTemplateBal.Fields
            ViewBal.BookId = BookInfo.Id
            ViewBal.ParentTemplate = BookInfo.TemplateId

            ' When a template with that name already exists, its Id is reused so that Save updates
            ' it instead of adding another. Running this again therefore reapplies all the
            ' settings below.
            If NewTemplateId IsNot Nothing And NewTemplateId.Id > 0 Then
                ViewBal.Id = NewTemplateId.Id
            End If


            'Propeidades especiales para esta vista
            Dim ClaveProvee As CLS_Template_Fields = ViewBal.Fields.GetField("ClaveProveedor", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim NombreProvee As CLS_Template_Fields = ViewBal.Fields.GetField("NombreProveedor", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim ClaveDepartamen As CLS_Template_Fields = ViewBal.Fields.GetField("ClaveDepartamen", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim NombreDepartame As CLS_Template_Fields = ViewBal.Fields.GetField("NombreDepartame", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim OrdendeCompra As CLS_Template_Fields = ViewBal.Fields.GetField("OrdendeCompra", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim NumFactura As CLS_Template_Fields = ViewBal.Fields.GetField("Factura", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim TipodeDocumento As CLS_Template_Fields = ViewBal.Fields.GetField("TipodeDocumento", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim TipodeIVA As CLS_Template_Fields = ViewBal.Fields.GetField("TipodeIVA", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim TipoDescuento As CLS_Template_Fields = ViewBal.Fields.GetField("TipoDescuento", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim Descuento As CLS_Template_Fields = ViewBal.Fields.GetField("Descuento", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim Autorizada As CLS_Template_Fields = ViewBal.Fields.GetField("Autorizada", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim QuienAutoriza As CLS_Template_Fields = ViewBal.Fields.GetField("QuienAutoriza", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim ProcesadaOC As CLS_Template_Fields = ViewBal.Fields.GetField("ProcesadaOC", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim Observaciones1 As CLS_Template_Fields = ViewBal.Fields.GetField("Observaciones1", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim TiempoEntrega As CLS_Template_Fields = ViewBal.Fields.GetField("TiempoEntrega", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim CondicionesPago As CLS_Template_Fields = ViewBal.Fields.GetField("CondicionesPago", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim FechaEntrega As CLS_Template_Fields = ViewBal.Fields.GetField("FechaEntrega", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim Uso As CLS_Template_Fields = ViewBal.Fields.GetField("Uso", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim NumRequisicion As CLS_Template_Fields = ViewBal.Fields.GetField("NumRequisicion", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim NumReqCompra As CLS_Template_Fields = ViewBal.Fields.GetField("NumReqCompra", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim Estatus As CLS_Template_Fields = ViewBal.Fields.GetField("Estatus", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim Prioridad As CLS_Template_Fields = ViewBal.Fields.GetField("Prioridad", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim DoctoSD As CLS_Template_Fields = ViewBal.Fields.GetField("DoctoSD", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim DoctoRC As CLS_Template_Fields = ViewBal.Fields.GetField("DoctoRC", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim DoctoRA As CLS_Template_Fields = ViewBal.Fields.GetField("DoctoRA", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim DoctoOrigen As CLS_Template_Fields = ViewBal.Fields.GetField("DoctoOrigen", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim TotalSubTotal As CLS_Template_Fields = ViewBal.Fields.GetField("TotalSubTotal", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim TotalDescuentos As CLS_Template_Fields = ViewBal.Fields.GetField("TotalDescuentos", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim PorcTotalIVA As CLS_Template_Fields = ViewBal.Fields.GetField("PorcTotalIVA", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim TotalIVA As CLS_Template_Fields = ViewBal.Fields.GetField("TotalIVA", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim IEPS As CLS_Template_Fields = ViewBal.Fields.GetField("IEPS", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim TotalGeneral As CLS_Template_Fields = ViewBal.Fields.GetField("TotalGeneral", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim RetFlete As CLS_Template_Fields = ViewBal.Fields.GetField("RetFlete", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim RetISR As CLS_Template_Fields = ViewBal.Fields.GetField("RetISR", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim RetISRxArren As CLS_Template_Fields = ViewBal.Fields.GetField("RetISRxArren", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim RetIVA As CLS_Template_Fields = ViewBal.Fields.GetField("RetIVA", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim RetIVAxArren As CLS_Template_Fields = ViewBal.Fields.GetField("RetIVAxArren", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim GranTotal As CLS_Template_Fields = ViewBal.Fields.GetField("GranTotal", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim Definitiva As CLS_Template_Fields = ViewBal.Fields.GetField("Definitiva", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim ClaveProveeSAP As CLS_Template_Fields = ViewBal.Fields.GetField("ClaveProveedSAP", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim CentroCosto As CLS_Template_Fields = ViewBal.Fields.GetField("CentroDeCosto", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim TotalOC As CLS_Template_Fields = ViewBal.Fields.GetField("TotalOC", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim DescripcionOrde As CLS_Template_Fields = ViewBal.Fields.GetField("DescripcionOrde", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim Moneda As CLS_Template_Fields = ViewBal.Fields.GetField("Moneda", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim NumerodeProveed As CLS_Template_Fields = ViewBal.Fields.GetField("NumerodeProveed", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim FechaOrdendeCom As CLS_Template_Fields = ViewBal.Fields.GetField("FechaOrdendeCom", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim Monto As CLS_Template_Fields = ViewBal.Fields.GetField("Monto", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)
            Dim TipodeCambio As CLS_Template_Fields = ViewBal.Fields.GetField("TipodeCambio", eBook.CoreFoundation.Enums.enumSectionType.Encabezado)

            'DETALLE
            Dim PrecioUnitario As CLS_Template_Fields = ViewBal.Fields.GetField("PrecioUnitario", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim SubTotal As CLS_Template_Fields = ViewBal.Fields.GetField("SubTotal", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim ValorIVA As CLS_Template_Fields = ViewBal.Fields.GetField("ValorIVA", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim ValorIEPS As CLS_Template_Fields = ViewBal.Fields.GetField("ValorIEPS", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim PorcIVA As CLS_Template_Fields = ViewBal.Fields.GetField("PorcIVA", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim PorcIEPS As CLS_Template_Fields = ViewBal.Fields.GetField("PorcIEPS", eBook.CoreFoundation.Enums.enumSectionType.Detalle)

            Dim Cant As CLS_Template_Fields = ViewBal.Fields.GetField("Cantidad", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim Codigo As CLS_Template_Fields = ViewBal.Fields.GetField("Codigo", eBook.CoreFoundation.Enums.enumSectionType.Detalle)

            Dim CantSurtir As CLS_Template_Fields = ViewBal.Fields.GetField("CantSurtir", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim Existencia As CLS_Template_Fields = ViewBal.Fields.GetField("Existencia", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim CantCompra As CLS_Template_Fields = ViewBal.Fields.GetField("CantCompra", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim Minimo As CLS_Template_Fields = ViewBal.Fields.GetField("Minimo", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim Maximo As CLS_Template_Fields = ViewBal.Fields.GetField("Maximo", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim CantSalidas As CLS_Template_Fields = ViewBal.Fields.GetField("CantSalidas", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim CantReqCompra As CLS_Template_Fields = ViewBal.Fields.GetField("CantReqCompra", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim DocSalida As CLS_Template_Fields = ViewBal.Fields.GetField("DocSalida", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim DocReqCompra As CLS_Template_Fields = ViewBal.Fields.GetField("DocReqCompra", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim DocReqAlmacen As CLS_Template_Fields = ViewBal.Fields.GetField("DocReqAlmacen", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim CantReqAlmacen As CLS_Template_Fields = ViewBal.Fields.GetField("CantReqAlmacen", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim CantAutCompra As CLS_Template_Fields = ViewBal.Fields.GetField("CantAutCompra", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim FolioProv As CLS_Template_Fields = ViewBal.Fields.GetField("FolioProveedor", eBook.CoreFoundation.Enums.enumSectionType.Detalle)
            Dim Autorizado As CLS_Template_Fields = ViewBal.Fields.GetField("Autorizado", eBook.CoreFoundation.Enums.enumSectionType.Detalle)

            ' ViewName is matched against the class constants. A name with no case here, such as
            ' DOCUMENTO DE SURTIDO, is saved with the book template's settings unchanged.
            Select Case ViewName

                Case ViewNameOC

                    ' Purchase order: department fields are hidden and made optional, the type
                    ' defaults to "2", and DoctoOrigen is shown in the right-hand column at Y=137.
                    ClaveDepartamen.Hide = True
                    NombreDepartame.Hide = True

                    ClaveDepartamen.isMandatory = False
                    NombreDepartame.isMandatory = False

                    Uso.Hide = True
                    NumRequisicion.Hide = True

                    TipodeDocumento.DefaultValue = "2"
                    DoctoOrigen.Coord_Y = 137
                    DoctoOrigen.Hide = False

                    Prioridad.Hide = False
                    Prioridad.Coord_Y = 138
                    Prioridad.TabIndex = 28
                    Prioridad.DefaultValue = "N"

                    ' Uso was hidden a few lines above and is shown again here. The later
                    ' assignment wins, so it appears at Y=159 with width 200 and TabIndex 30.
                    Uso.Hide = False
                    Uso.TabIndex = 30
                    Uso.Coord_Y = 159
                    Uso.Width = 200

                    ' FechaEntrega becomes visible and mandatory with TabIndex 32. TiempoEntrega
                    ' moves to X=257 with width 155, so the two fields no longer overlap at
                    ' (12,201).
                    FechaEntrega.Hide = False
                    FechaEntrega.isMandatory = True
                    FechaEntrega.TabIndex = 32

                    TiempoEntrega.Coord_X = 257
                    TiempoEntrega.Width = 155

                    DocReqAlmacen.Hide = True
                    DocReqAlmacen.Read_Only = True

                    ' Only this view shows DocReqCompra (width 112, read-only) and Definitiva at
                    ' (12,117) with TabIndex 27.
                    DocReqCompra.Hide = False
                    DocReqCompra.Read_Only = True
                    DocReqCompra.Width = 112

                    Definitiva.Hide = False
                    Definitiva.TabIndex = 27
                    Definitiva.Coord_X = 12
                    Definitiva.Coord_Y = 117

                Case ViewNameREQ

                    ' An empty Depto leaves the department code editable. A given Depto is locked
                    ' as the read-only default, and its name is looked up below.
                    If Depto = "" Then
                        ClaveDepartamen.Read_Only = False
                    Else
                        ClaveDepartamen.Read_Only = True
                    End If

                    TipodeDocumento.DefaultValue = "1"
                    ClaveDepartamen.DefaultValue = Depto
                    ' New requisitions start with status "PS", a value that both active filter
                    ' variants include.
                    Estatus.DefaultValue = "PS"
                    Dim BDepartamento As New CLS_DepartamentoBAL
                    Dim DeptoInfo As New CLS_DepartamentoInfo
                    ' Quotes in Depto are doubled before the value goes into the filter text, so
                    ' "O'B" becomes Clave = 'O''B'. The call's result replaces the New instance
                    ' above. When it is Nothing, the department name gets no default.
                    DeptoInfo = BDepartamento.GetEntityObject("Clave".ToString() + " = '" + Replace(Depto, "'", "''") + "'", SystemConnectionString)
                    If DeptoInfo IsNot Nothing Then
                        NombreDepartame.DefaultValue = DeptoInfo.Descripcion
                    End If
                    NombreDepartame.Read_Only = True

                    ' Supplier fields are hidden and made optional, and the department fields take
                    ' their place at (13,32) and (13,53). Of all the views here, only this one
                    ' makes ClaveDepartamen mandatory.
                    ClaveProvee.Hide = True
                    NombreProvee.Hide = True

                    ClaveProvee.isMandatory = False
                    NombreProvee.isMandatory = False

                    ClaveDepartamen.Hide = False
                    NombreDepartame.Hide = False

                    ClaveDepartamen.isMandatory = True
                    NombreDepartame.isMandatory = False

                    ClaveDepartamen.Coord_X = 13
                    ClaveDepartamen.Coord_Y = 32

                    NombreDepartame.Coord_X = 13
                    NombreDepartame.Coord_Y = 53

                    Uso.Hide = False
                    NumRequisicion.Hide = False

                    NumRequisicion.DefaultValue = "0"
                    OrdendeCompra.Hide = True

                    TiempoEntrega.Hide = True
                    CondicionesPago.Hide = True

                    FechaEntrega.Hide = False
                    FechaEntrega.isMandatory = True

                    FechaEntrega.Coord_X = 13
                    FechaEntrega.Coord_Y = 128

                    Observaciones1.Coord_Y = 107
                    Observaciones1.Coord_X = 13

                    Prioridad.Hide = False
                    Prioridad.Coord_Y = 151
                    Prioridad.TabIndex = 35
                    Prioridad.DefaultValue = "N"

                    ' Every tax, discount, total and retention header field and the pricing detail
                    ' columns are hidden, so the requisition form shows no amounts.
                    TipodeIVA.Hide = True
                    TipoDescuento.Hide = True
                    Descuento.Hide = True
                    PorcTotalIVA.Hide = True

                    TotalIVA.Hide = True
                    IEPS.Hide = True
                    TotalSubTotal.Hide = True
                    TotalDescuentos.Hide = True

                    TotalGeneral.Hide = True
                    GranTotal.Hide = True
                    RetFlete.Hide = True
                    RetISR.Hide = True

                    RetISRxArren.Hide = True
                    RetIVA.Hide = True
                    RetIVAxArren.Hide = True
                    PrecioUnitario.Hide = True
                    SubTotal.Hide = True

                    ValorIVA.Hide = True
                    ValorIEPS.Hide = True
                    PorcIVA.Hide = True

                    PorcIEPS.Hide = True
                    ' All four document-reference headers are shown: DoctoSD, DoctoRC, DoctoRA and
                    ' DoctoOrigen.
                    DoctoSD.Hide = False
                    DoctoRC.Hide = False
                    DoctoRA.Hide = False
                    DoctoOrigen.Hide = False

                Case ViewNameRA

                    ' The warehouse requisition uses type "1", like REQUISICION. It shows the
                    ' inventory quantity columns and makes Cantidad and Codigo read-only. Among
                    ' the new columns, only CantSurtir and CantCompra are editable.
                    TipodeDocumento.DefaultValue = "1"
                    CantSurtir.TabIndex = 163
                    CantSurtir.Hide = False
                    Existencia.Hide = False
                    CantCompra.Hide = False
                    Minimo.Hide = False
                    Maximo.Hide = False
                    CantSalidas.Hide = False
                    CantReqCompra.Hide = False
                    CantReqAlmacen.Hide = False

                    ' Department fields are shown read-only without a default and are not
                    ' mandatory, unlike the REQUISICION view.
                    ClaveDepartamen.Read_Only = True
                    NombreDepartame.Read_Only = True

                    ClaveProvee.Hide = True
                    NombreProvee.Hide = True

                    ClaveProvee.isMandatory = False
                    NombreProvee.isMandatory = False

                    ClaveDepartamen.Hide = False
                    NombreDepartame.Hide = False

                    ClaveDepartamen.isMandatory = False
                    NombreDepartame.isMandatory = False

                    ClaveDepartamen.Coord_X = 13
                    ClaveDepartamen.Coord_Y = 32

                    NombreDepartame.Coord_X = 13
                    NombreDepartame.Coord_Y = 53

                    Uso.Hide = False
                    NumRequisicion.Hide = False

                    OrdendeCompra.Hide = True
                    TiempoEntrega.Hide = True
                    CondicionesPago.Hide = True

                    FechaEntrega.Hide = False
                    FechaEntrega.isMandatory = True

                    FechaEntrega.Coord_X = 13
                    FechaEntrega.Coord_Y = 128

                    Observaciones1.Coord_X = 13
                    Observaciones1.Coord_Y = 107

                    Prioridad.Hide = False
                    Prioridad.Coord_Y = 149
                    Prioridad.TabIndex = 35
                    Prioridad.DefaultValue = "N"

                    TipodeIVA.Hide = True
                    TipoDescuento.Hide = True
                    Descuento.Hide = True
                    PorcTotalIVA.Hide = True

                    TotalIVA.Hide = True
                    IEPS.Hide = True
                    TotalSubTotal.Hide = True
                    TotalDescuentos.Hide = True

                    TotalGeneral.Hide = True
                    GranTotal.Hide = True
                    RetFlete.Hide = True
                    RetISR.Hide = True

                    RetISRxArren.Hide = True
                    RetIVA.Hide = True
                    RetIVAxArren.Hide = True
                    PrecioUnitario.Hide = True
                    SubTotal.Hide = True

                    ValorIVA.Hide = True
                    ValorIEPS.Hide = True
                    PorcIVA.Hide = True

                    PorcIEPS.Hide = True
                    DoctoSD.Hide = False

                    DoctoRC.Hide = False
                    DoctoRA.Hide = False
                    DoctoOrigen.Hide = False

                    Cant.Read_Only = True
                    Codigo.Read_Only = True

                Case ViewNameRC

                    ' Purchase requisition, type "5". CantAutCompra (TabIndex 163) and
                    ' FolioProveedor (TabIndex 173) become visible, so tabbing runs Cantidad,
                    ' CantAutCompra, Codigo, Descripcion, FolioProveedor, PrecioUnitario.
                    TipodeDocumento.DefaultValue = "5"
                    CantAutCompra.TabIndex = 163
                    FolioProv.TabIndex = 173
                    CantAutCompra.Hide = False
                    FolioProv.Hide = False
                    CondicionesPago.Hide = True
                    Prioridad.Hide = False
                    Prioridad.Coord_Y = 138
                    Prioridad.TabIndex = 28
                    Prioridad.DefaultValue = "N"

                    Uso.Hide = False
                    Uso.TabIndex = 30
                    Uso.Coord_Y = 159
                    Uso.Width = 200

                    FechaEntrega.Hide = False
                    FechaEntrega.isMandatory = True
                    FechaEntrega.TabIndex = 32

                    TiempoEntrega.Coord_X = 257
                    TiempoEntrega.Width = 155

                    NumRequisicion.Hide = True
                    OrdendeCompra.Hide = True

                    ' NumReqCompra is shown with the default "0" in the place of the hidden order
                    ' and requisition numbers. The department code stays editable while its name
                    ' is read-only.
                    NumReqCompra.Hide = False
                    NumReqCompra.DefaultValue = "0"

                    ClaveDepartamen.Read_Only = False
                    NombreDepartame.Read_Only = True

                    ClaveProvee.Hide = True
                    NombreProvee.Hide = True

                    ClaveProvee.isMandatory = False
                    NombreProvee.isMandatory = False

                    ClaveDepartamen.Hide = False
                    NombreDepartame.Hide = False

                    ClaveDepartamen.isMandatory = False
                    NombreDepartame.isMandatory = False

                    ClaveDepartamen.Coord_X = 13
                    ClaveDepartamen.Coord_Y = 32

                    NombreDepartame.Coord_X = 13
                    NombreDepartame.Coord_Y = 53

                    DoctoOrigen.Coord_Y = 137
                    DoctoOrigen.Hide = False

                    Cant.Read_Only = True
                    Codigo.Read_Only = True

                    ' The Autorizado flag is shown but stays read-only, so it can be seen but not
                    ' edited in this view.
                    Autorizado.Hide = False

                Case ViewNameOCS

                    ' Services, fixed-asset and deferred-asset orders (types 6, 7 and 8) repeat
                    ' the ORDEN DE COMPRA layout. They leave out the DocReqAlmacen, DocReqCompra
                    ' and Definitiva changes, which only the plain purchase order makes.
                    ClaveDepartamen.Hide = True
                    NombreDepartame.Hide = True

                    ClaveDepartamen.isMandatory = False
                    NombreDepartame.isMandatory = False

                    Uso.Hide = True
                    NumRequisicion.Hide = True

                    TipodeDocumento.DefaultValue = "6"
                    DoctoOrigen.Coord_Y = 137
                    DoctoOrigen.Hide = False

                    Prioridad.Hide = False
                    Prioridad.Coord_Y = 138
                    Prioridad.TabIndex = 28
                    Prioridad.DefaultValue = "N"

                    Uso.Hide = False
                    Uso.TabIndex = 30
                    Uso.Coord_Y = 159
                    Uso.Width = 200

                    FechaEntrega.Hide = False
                    FechaEntrega.isMandatory = True
                    FechaEntrega.TabIndex = 32

                    TiempoEntrega.Coord_X = 257
                    TiempoEntrega.Width = 155

                Case ViewNameOCF

                    ClaveDepartamen.Hide = True
                    NombreDepartame.Hide = True

                    ClaveDepartamen.isMandatory = False
                    NombreDepartame.isMandatory = False

                    Uso.Hide = True
                    NumRequisicion.Hide = True

                    TipodeDocumento.DefaultValue = "7"
                    DoctoOrigen.Coord_Y = 137
                    DoctoOrigen.Hide = False

                    Prioridad.Hide = False
                    Prioridad.Coord_Y = 138
                    Prioridad.TabIndex = 28
                    Prioridad.DefaultValue = "N"

                    Uso.Hide = False
                    Uso.TabIndex = 30
                    Uso.Coord_Y = 159
                    Uso.Width = 200

                    FechaEntrega.Hide = False
                    FechaEntrega.isMandatory = True
                    FechaEntrega.TabIndex = 32

                    TiempoEntrega.Coord_X = 257
                    TiempoEntrega.Width = 155

                Case ViewNameOCD

                    ClaveDepartamen.Hide = True
                    NombreDepartame.Hide = True

                    ClaveDepartamen.isMandatory = False
                    NombreDepartame.isMandatory = False

                    Uso.Hide = True
                    NumRequisicion.Hide = True

                    TipodeDocumento.DefaultValue = "8"
                    DoctoOrigen.Coord_Y = 137
                    DoctoOrigen.Hide = False

                    Prioridad.Hide = False
                    Prioridad.Coord_Y = 138
                    Prioridad.TabIndex = 28
                    Prioridad.DefaultValue = "N"

                    Uso.Hide = False
                    Uso.TabIndex = 30
                    Uso.Coord_Y = 159
                    Uso.Width = 200

                    FechaEntrega.Hide = False
                    FechaEntrega.isMandatory = True
                    FechaEntrega.TabIndex = 32

                    TiempoEntrega.Coord_X = 257
                    TiempoEntrega.Width = 155

            End Select

            ' Save's return value is this method's result and serves as the view Id.
            Return ViewBal.Save()

        Catch ex As Exception
            ' As in GetBookStructure, the original exception is kept as InnerException.
            Throw New Exception(String.Format("CLS_DocumentoGeneralBAL.GetOrCreateView: {0}", ex.Message), ex)
        End Try

    End Function

#End Region

#Region "SUBSET"

    ''' <summary>
    ''' Returns the active or historic subset of one view, creating it on first use with its type
    ''' filter, optional processes and a print button. Returns Nothing when no template exists under
    ''' ViewName.
    ''' </summary>
    Public Function GetOrCreateSubset(ByVal ViewName As String, ByVal activo As Boolean) As CLS_SubsetInfo

        Dim SubSetConfigInfo As CLS_SubsetInfo = Nothing

        Dim ActiveStr As String = ""
        If activo Then
            ' The suffix separates the two modes in code and title, for example "SubSet-ORDEN DE
            ' COMPRA-ACTIVOS" versus "SubSet-ORDEN DE COMPRA-HISTORICOS". Each mode is stored as
            ' its own subset.
            ActiveStr = "-ACTIVOS"
        Else
            ActiveStr = "-HISTORICOS"
        End If

        Dim BSubSetConfig As New CLS_SubSet
        Dim SubSetInfo As CLS_SubsetInfo = BSubSetConfig.GetSubSetConfiguration("SubSet-" & ViewName & ActiveStr)
        Dim BDoc As New CLS_DocumentoGeneralBAL

        ' Processes is used by the REQUISICION A ALMACEN and REQUISICION DE COMPRA branches only.
        ' At most one entry is added per call because the cases exclude each other.
        Dim Processes As New List(Of CLS_SubsetProcessInfo)
        Dim SubsetDetail As CLS_SubsetProcessInfo

        If SubSetInfo IsNot Nothing Then

            SubSetConfigInfo = SubSetInfo

        Else

            ' Looks the view template up by ViewName alone, which matches the views
            ' GetOrCreateView creates with an empty Depto.
            Dim IdTemplate As Integer = (New eBOOK.BusinessLayer.CLS_Template(ViewName)).Id

            If IdTemplate > 0 Then

                SubSetInfo = New CLS_SubsetInfo

                With SubSetInfo
                    .Code = "SubSet-" & ViewName & ActiveStr
                    .Title = ViewName & ActiveStr
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.View
                    .SourceId = IdTemplate
                    .DisplayEmailButton = False
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .AllowEdit = True
                    .ReadOnly = False

                    Select Case ViewName

                        ' The active subsets of REQUISICION and of the order views allow new
                        ' documents; their historic subsets do not.
                        Case ViewNameREQ

                            If activo Then
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "1", True) 'Tipo Requisién
                                .AllowNew = True
                            Else
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "1", False) 'Tipo Requisición
                                .AllowNew = False
                            End If

                        Case ViewNameOC

                            If activo Then
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "2", True) 'Tipo Orden de Compra
                                .AllowNew = True
                            Else
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "2", False) 'Tipo Orden de Compra
                                .AllowNew = False
                            End If

                        Case ViewNameSUR

                            ' Surtido subsets (type "3") never allow new documents in either mode.
                            .AllowNew = False

                            If activo Then
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "3", True) 'Documento de Surtido
                            Else
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "3", False) 'Documento de Surtido
                            End If

                        Case ViewNameRA

                            .AllowNew = False

                            If activo Then
                                ' Filters on type "1", the same type as REQUISICION. The filter
                                ' description contains this view's template Id, so it is stored
                                ' apart from the REQUISICION filter.
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "1", True) 'Tipo Requisición
                                'Surtir Requisición Inventarios
                                SubsetDetail = New CLS_SubsetProcessInfo()
                                ' The active warehouse subset gets a process that runs invent.exe
                                ' with the parameter string "&USR &PWD SURTEREQ &NUM_DOC".
                                ' UpdateAfterExecution and Visible are set on it.
                                SubsetDetail.ProcessName = "Surtir Requisición"
                                SubsetDetail.FullPath = "invent.exe"
                                SubsetDetail.Parameters = String.Format("&USR &PWD {0} &NUM_DOC", "SURTEREQ")
                                SubsetDetail.UpdateAfterExecution = True
                                SubsetDetail.Visible = True
                                Processes.Add(SubsetDetail)
                                .Processes = Processes
                            Else
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "1", False) 'Tipo Requisición
                            End If

                        Case ViewNameRC

                            ' The purchase-requisition subset allows new documents in both modes.
                            ' In active mode it gets an invent.exe process with "AUTORIZAOC" in
                            ' place of SURTEREQ.
                            .AllowNew = True

                            If activo Then
                                'Tipo Requisición RC
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "5", True)
                                'Autorizar Requisición de Compra Inventarios
                                SubsetDetail = New CLS_SubsetProcessInfo()
                                SubsetDetail.ProcessName = "Autorizar Requisición de Compra"
                                SubsetDetail.FullPath = "invent.exe"
                                SubsetDetail.Parameters = String.Format("&USR &PWD {0} &NUM_DOC", "AUTORIZAOC")
                                SubsetDetail.UpdateAfterExecution = True
                                SubsetDetail.Visible = True
                                Processes.Add(SubsetDetail)
                                .Processes = Processes
                            Else
                                'Tipo Requisición RC
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "5", False)
                            End If

                        Case ViewNameOCS

                            If activo Then
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "6", True) 'Tipo Orden de Compra
                                .AllowNew = True
                            Else
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "6", False) 'Tipo Orden de Compra
                                .AllowNew = False
                            End If

                        Case ViewNameOCF

                            If activo Then
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "7", True) 'Tipo Orden de Compra
                                .AllowNew = True
                            Else
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "7", False) 'Tipo Orden de Compra
                                .AllowNew = False
                            End If

                        Case ViewNameOCD

                            If activo Then
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "8", True) 'Tipo Orden de Compra
                                .AllowNew = True
                            Else
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "8", False) 'Tipo Orden de Compra
                                .AllowNew = False
                            End If

                    End Select

                End With

                ' The subset is saved before the button is built, because the button's
                ' IdConfiguracion needs the subset Id.
                SubSetInfo.Id = BSubSetConfig.Save(SubSetInfo)

                'Insertando botón
                Dim objButton As New eBOOK.BusinessLayer.InternalBooks.CLS_Button
                ' The print button is created only on this creation path, so calling this method
                ' again for an existing subset never adds a second button.
                Dim objButtonInfo As New eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
                Dim bal As New eBOOK.BusinessLayer.CLS_ReportBAL

                objButtonInfo.ProgramName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.INVENTARIO.ToString
                objButtonInfo.ProgramSectionName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SEL_DOCUMENTOS.ToString
                objButtonInfo.IdConfiguracion = SubSetInfo.Id
                objButtonInfo.ProcessType = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Impresion
                objButtonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.GENERADOR_EBOOK
                ' The report Id is looked up by the same "COM_DocumentoGeneralID" name as Report1
                ' in InsertarReporteDocumentoGeneral. MinetraParameters passes the current
                ' document as "FILTER_RESP01=&NUM_DOC".
                objButtonInfo.OptionTypeId = bal.GetId("COM_DocumentoGeneralID").ToString
                objButtonInfo.MinetraParameters = "FILTER_RESP01=&NUM_DOC"
                objButtonInfo.Prompt = "Imprimir"
                objButtonInfo.Description = "Ver reporte de la orden de compra"
                objButtonInfo.Order = 1

                ' Path.Combine with an empty first part returns "Temp", a folder relative to the
                ' current working directory. The icon goes to Temp combined with "Print.PNG".
                ' String.Format with no placeholders returns its text unchanged.
                Dim strRutaTemp As String = IO.Path.Combine(String.Empty, "Temp")
                Dim strPath As String = String.Format("Print.PNG")
                Dim strFullPath As String = IO.Path.Combine(strRutaTemp, strPath)
                If Not IO.Directory.Exists(strRutaTemp) Then IO.Directory.CreateDirectory(strRutaTemp)
                ' The embedded print resource is written to disk because the button stores
                ' IconPath, and the file path is then handed to UploadIconImageFile.
                My.Resources.print.Save(strFullPath)
                objButtonInfo.IconPath = strFullPath

                Dim intIdButtonResult As Integer = objButton.Save(objButtonInfo)
                ' The upload uses the Id returned by Save and the current user's initials.
                objButton.UploadIconImageFile(intIdButtonResult, strFullPath, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales)

                SubSetConfigInfo = SubSetInfo
            End If

        End If

        Return SubSetConfigInfo

    End Function

    'Obtiene el subset, o la crea en caso de que no exista para esta vista
    Public Function GetOrCreateSubset(ByVal ViewName As String, ByVal Depto As String, ByVal activo As Boolean) As CLS_SubsetInfo

        ' Department version: codes and template names join ViewName and Depto with no separator,
        ' for example "SubSet-REQUISICIONA1-ACTIVOS". It never adds processes or a print button.
        Dim SubSetConfigInfo As CLS_SubsetInfo = Nothing

        Dim ActiveStr As String = ""
        If activo Then
            ActiveStr = "-ACTIVOS"
        Else
            ActiveStr = "-HISTORICOS"
        End If

        Dim BSubSetConfig As New CLS_SubSet
        Dim SubSetInfo As CLS_SubsetInfo = BSubSetConfig.GetSubSetConfiguration("SubSet-" & ViewName & Depto & ActiveStr)
        Dim BDoc As New CLS_DocumentoGeneralBAL

        If SubSetInfo IsNot Nothing Then

            SubSetConfigInfo = SubSetInfo

        Else

            ' Finds the view created by GetOrCreateView for the same ViewName and Depto. It
            ' returns Nothing when that view does not exist yet.
            Dim IdTemplate As Integer = (New eBOOK.BusinessLayer.CLS_Template(ViewName & Depto)).Id

            If IdTemplate > 0 Then

                SubSetInfo = New CLS_SubsetInfo

                With SubSetInfo
                    .Code = "SubSet-" & ViewName & Depto & ActiveStr
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.View
                    .SourceId = IdTemplate
                    ' The title puts " Depto " between the view name and the department, unlike
                    ' the code, which joins them directly.
                    .Title = ViewName & " Depto " & Depto & ActiveStr
                    .DisplayEmailButton = False
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .AllowEdit = True
                    .ReadOnly = False

                    Select Case ViewName

                        Case ViewNameREQ

                            If activo Then
                                ' Only REQUISICION uses the department-and-status filter, so each
                                ' department and mode gets its own filter.
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "1", Depto, True) 'Tipo Requisién
                                .AllowNew = True
                            Else
                                .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "1", Depto, False) 'Tipo Requisición
                                .AllowNew = False
                            End If

                        Case ViewNameOC

                            ' ORDEN DE COMPRA and DOCUMENTO DE SURTIDO use the type-only filter,
                            ' so neither activo nor Depto narrows those subsets. AllowNew keeps
                            ' whatever value a new CLS_SubsetInfo starts with.
                            .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "2") 'Tipo Orden de Compra

                        Case ViewNameSUR

                            .FilterId = BDoc.GetFilter_TipoDocumento(ViewName, "3") 'Documento de Surtido

                    End Select

                End With

                SubSetInfo.Id = BSubSetConfig.Save(SubSetInfo)

                SubSetConfigInfo = SubSetInfo

            End If

        End If

        Return SubSetConfigInfo

    End Function

#End Region

#End Region

#Region "HELPS"

    ''' <summary>
    ''' Find-or-create help over the eSupplier book, keyed by "AYUDA-INV_ProveedorRC". Returns 0
    ''' when that book is not registered. Unlike the document helps, it sets no FilterId.
    ''' </summary>
    Public Function GetHelp_Proveedor() As Integer

        Try

            'Ayuda del libro eSupplier
            Dim BookInfoConfig As CLS_BookInfo = New CLS_Book().GetBook("eSupplier")

            If BookInfoConfig IsNot Nothing AndAlso BookInfoConfig.Id > 0 Then

                'Si ya tiene la estructura definida Obtenemos la ayuda
                Dim TabEst As New CLS_TabEstInfo
                Dim HelpBal As New eBOOK.BusinessLayer.CLS_HELP

                TabEst.Description = "AYUDA-INV_ProveedorRC"

                'Buscamos si ya existe el apuntador a la ayuda general para mi libro
                Dim Coleccion As List(Of CLS_TabEstInfo) = HelpBal.FindBy(TabEst)

                If Coleccion IsNot Nothing AndAlso Coleccion.Count > 0 Then

                    Return Coleccion(0).Id

                End If

                ' The help shows num_doc, RFC, RazonSocial and NombreComercial. RFC and
                ' RazonSocial are also the columns ImportDocumentoGeneral binds the header
                ' supplier fields to.
                TabEst.Field1 = "num_doc"
                TabEst.Field2 = "RFC"
                TabEst.Field3 = "RazonSocial"
                TabEst.Field4 = "NombreComercial"
                TabEst.Header1 = "num_doc"
                TabEst.Header2 = "RFC"
                TabEst.Header3 = "RazonSocial"
                TabEst.Header4 = "NombreComercial"
                TabEst.TableName = BookInfoConfig.HeaderTableName
                TabEst.Code = "AF4-" + BookInfoConfig.Id.ToString
                TabEst.Status = CLS_TabEstInfo.eStatus.Activo

                Return HelpBal.Save(TabEst)

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Find-or-create help over the eProduct book, keyed by "AYUDA-INV_Articulos". Returns 0 when
    ''' that book is not registered, and sets no FilterId.
    ''' </summary>
    Public Function GetHelp_Articulo() As Integer

        Try

            'Ayuda del libro eProduct
            Dim BookInfoConfig As CLS_BookInfo = New CLS_Book().GetBook("eProduct")

            If BookInfoConfig IsNot Nothing AndAlso BookInfoConfig.Id > 0 Then

                'Si ya tiene la estructura definida Obtenemos la ayuda
                Dim TabEst As New CLS_TabEstInfo
                Dim HelpBal As New eBOOK.BusinessLayer.CLS_HELP

                TabEst.Description = "AYUDA-INV_Articulos"

                'Buscamos si ya existe el apuntador a la ayuda general para mi libro
                Dim Coleccion As List(Of CLS_TabEstInfo) = HelpBal.FindBy(TabEst)

                If Coleccion IsNot Nothing AndAlso Coleccion.Count > 0 Then

                    Return Coleccion(0).Id

                End If

                ' Five columns: code, description, Exis_TeorU and the minimum and maximum
                ' quantities. These match the Existencia, Minimo and Maximo columns the warehouse
                ' view shows.
                TabEst.Field1 = "Clave"
                TabEst.Field2 = "Descripcion"
                TabEst.Field3 = "Exis_TeorU"
                TabEst.Field4 = "CantidadMinima"
                TabEst.Field5 = "CantidadMaxima"
                TabEst.Header1 = "Clave"
                TabEst.Header2 = "Descripcion"
                TabEst.Header3 = "Exis_TeorU"
                TabEst.Header4 = "CantidadMinima"
                TabEst.Header5 = "CantidadMaxima"
                TabEst.TableName = BookInfoConfig.HeaderTableName
                TabEst.Code = "AF4-" + BookInfoConfig.Id.ToString
                TabEst.Status = CLS_TabEstInfo.eStatus.Activo

                Return HelpBal.Save(TabEst)

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region "BINDINGS"

    ''' <summary>
    ''' Returns the Id of the binding record that links one product column to a field, inserting it
    ''' the first time. Returns 0 when no eProduct book exists. GetTemplateFieldCollection calls it
    ''' for "Clave" and for "DescripcionLarga".
    ''' </summary>
    Public Function GetBinding_Articulo(ByVal FieldName As String, ByVal FieldDescription As String) As Integer

        Dim BindingInfo As New CLS_TabEstInfo
        Dim coleccion As List(Of CLS_TabEstInfo)
        Dim bal As New eBOOK.DataLayer.CLS_TAB_EST()

        Try

            ' The eProduct book's configuration Id, which serves both as a registration check and
            ' as the prefix of the binding code.
            Dim IdConfBloq As Integer = (New eBOOK.DataLayer.CLS_Conf_Bloq).GetBookId("eProduct")

            If IdConfBloq > 0 Then

                Dim BookTable As New CLS_MAESTRA

                ' Example: IdConfBloq 7 and FieldName "Clave" give Code "7-Clave". Code,
                ' description, table, Field1 and Header1 are all set before FindBy is called.
                BindingInfo.Code = String.Format("{0}-{1}", IdConfBloq, FieldName)
                BindingInfo.Description = "Binding-INV_Articulos"
                BindingInfo.TableName = BookTable.GetHeaderTableName("eProduct")
                BindingInfo.Field1 = FieldName
                BindingInfo.Header1 = FieldDescription

                coleccion = bal.FindBy(BindingInfo)

                If coleccion IsNot Nothing AndAlso coleccion.Count > 0 Then

                    Return coleccion(0).Id
                Else
                    ' When nothing matches, Insert's return value is handed back as the new
                    ' binding Id.
                    Return bal.Insert(BindingInfo)
                End If

            Else

                Return 0

            End If

        Catch ex As Exception
            Throw (ex)
        End Try

    End Function

#End Region

End Class

End Namespace

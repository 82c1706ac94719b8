' Defines and maintains the inventory general-document book: the header and detail field layout of
' its template, one view and subset per movement type, lookup helps and bindings, and save and
' query calls passed on to CLS_DocumentoGeneralDAL. GetBookStructure packs the field list from
' GetTemplateFieldCollection into a book structure. The setup methods then find fields in the
' stored template again by FieldName, SectionType and TemplateId, so the field names are shared
' keys across the class. Each movement view fixes a TipodeDocumento number from 1 to 12:
' GetOrCreateView writes it as the field default, and GetOrCreateSubset turns the same number into
' a filter. Most lookup-or-create methods search by a description or code first and insert a
' record only when nothing matches.
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.FinancialCore
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.LOGIC
Namespace InventCore.BusinessLayer

    ''' <summary>
    ''' Instances hold only the DAL object made in the constructor. The setup methods read book,
    ''' template, help and subset records afresh by name on every call, so calling them again finds
    ''' the records that an earlier call saved.
    ''' </summary>
    Public Class CLS_DocumentoGeneralBAL

#Region " DECLARACIONES "
        ''' <summary>
        ''' BookName is the key passed to CLS_Book.GetBook and GetId in the setup methods. It is
        ''' also embedded in help descriptions, such as "AYUDA-INV_DocumentoGeneral-2". Renaming it
        ''' stops those lookups from matching records that were stored under the old name.
        ''' </summary>
        Public Const BookName As String = "INV_DocumentoGeneral"
        Public Const BindingName As String = "Binding-INV_DocumentoGeneral"
        ''' <summary>
        ''' GetOrCreateDefaultSubset both searches for and saves this code. As a result, a second
        ''' call returns the subset created by the first call instead of adding another one.
        ''' </summary>
        Public Const SubSetName As String = "SubSet-INV_DocumentoGeneral"
        ''' <summary>
        ''' Each view name is used in several places: as the view Description, as the name
        ''' CLS_Template(ViewName) resolves, as the subset title, as the suffix of the "SubSet-"
        ''' code, and as a Select Case key. Taken in the order EC through ST, the views get
        ''' TipodeDocumento values 1 through 12 in both GetOrCreateView and GetOrCreateSubset.
        ''' </summary>
        Public Const ViewNameEC As String = "ENTRADA POR COMPRA"
        Public Const ViewNameSD As String = "SALIDA A DEPARTAMENTO"
        Public Const ViewNameDP As String = "DEVOLUCION AL PROVEEDOR"
        Public Const ViewNameDD As String = "DEVOLUCION A DEPARTAMENTO"
        Public Const ViewNameEE As String = "ENTRADA DIRECTA"
        Public Const ViewNameSS As String = "SALIDA DIRECTA"
        Public Const ViewNameFA As String = "FACTURA"
        Public Const ViewNameSV As String = "SALIDA VENTA"
        Public Const ViewNameAS As String = "AJUSTE INV. SALIDA"
        Public Const ViewNameAE As String = "AJUSTE INV. ENTRADA"
        Public Const ViewNameET As String = "ENTRADA POR TRASPASO"
        Public Const ViewNameST As String = "SALIDA POR TRASPASO"
        ''' <summary>
        ''' Created once in the constructor and used by both Save overloads, GetEntityObject and
        ''' GetDoxumentosXFiltro. The script methods at the end of the class create their own
        ''' CLS_DocumentoGeneralDAL instead.
        ''' </summary>
        Private m_EntityObjectDAL As CLS_DocumentoGeneralDAL
        ''' <summary>
        ''' Stamped on the book template in GetBookStructure and on every view saved by
        ''' GetOrCreateView, so the book and its views carry the same version string.
        ''' </summary>
        Public Const TemplateVersion As String = "4.1.6.8"
#End Region

#Region " CONSTRUTOR "
        Public Sub New()
            m_EntityObjectDAL = New CLS_DocumentoGeneralDAL
        End Sub
#End Region

#Region " EBOOK STRUCT "
        ''' <summary>
        ''' Builds the complete field list in insertion order: the header (Encabezado) fields with
        ''' form coordinates first, then the detail (Detalle) fields. Letters label the numeric
        ''' fields, and the GranTotal Formula refers to those letters. SpecialValidation attaches a
        ''' validation name to a field. Building the list is not free of side effects, because the
        ''' Codigo and Descripcion fields call GetBinding_Articulo, which searches for binding
        ''' records and may insert them. The method therefore needs a working data connection.
        ''' </summary>
        Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Dim m_TemplateFieldCollection As CLS_Template_Field_Collection = New CLS_Template_Field_Collection
            Dim m_TemplateFields As eBook.BusinessLayer.CLS_Template_Fields = New eBook.BusinessLayer.CLS_Template_Fields

            '##SECCION ENCABEZADO
            'hoja:1

            'ClaveProveedor-*
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            ' Each block begins with a new CLS_Template_Fields. Any property a block leaves unset
            ' therefore keeps the class default instead of inheriting the previous field's value.
            ' Coord_X and Coord_Y place the field on the header form.
            m_TemplateFields.Coord_X = 13
            m_TemplateFields.Coord_Y = 11
            m_TemplateFields.Description = "Clave Proveedor"
            m_TemplateFields.FieldName = "ClaveProveedor"
            m_TemplateFields.FieldType = "TEXTO"
            m_TemplateFields.isMandatory = True
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 5
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Length = 50
            m_TemplateFields.Read_Only = False
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Encabezado
            ' ClaveProveedor is mandatory in the base template. Every view that hides it (SALIDA A
            ' DEPARTAMENTO, DEVOLUCION A DEPARTAMENTO, SALIDA VENTA and AJUSTE INV. SALIDA) also
            ' clears isMandatory, so those views do not require a field the user cannot see.
            m_TemplateFields.SpecialValidation = "Inventarios_ValidaProveedor"
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'NombreProveedor
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 13
            m_TemplateFields.Coord_Y = 33
            m_TemplateFields.Description = "Nombre Proveedor"
            m_TemplateFields.FieldName = "NombreProveedor"
            m_TemplateFields.FieldType = "TEXTO"
            m_TemplateFields.isMandatory = True
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 10
            m_TemplateFields.Width = 200
            m_TemplateFields.Hide = False
            m_TemplateFields.Length = 200
            ' Read-only because ImportDocumentoGeneral binds this field to the supplier's
            ' RazonSocial column. Its value comes from the supplier record rather than from
            ' typing.
            m_TemplateFields.Read_Only = True
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)
            'RFCCliente

            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            ' RFCCliente and RSCliente use the same coordinates as ClaveProveedor (13,11) and
            ' NombreProveedor (13,33), and they start hidden and optional. Only the SALIDA VENTA
            ' view shows them and makes them mandatory, while hiding the supplier pair, so on that
            ' form they take the supplier fields' place.
            m_TemplateFields.Coord_X = 13
            m_TemplateFields.Coord_Y = 11
            m_TemplateFields.Description = "RFC Cliente"
            m_TemplateFields.FieldName = "RFCCliente"
            m_TemplateFields.FieldType = "TEXTO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 5
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = True
            m_TemplateFields.Length = 50
            m_TemplateFields.Read_Only = False
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)


            'RSCliente
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 13
            m_TemplateFields.Coord_Y = 33
            m_TemplateFields.Description = "Nombre Cliente"
            m_TemplateFields.FieldName = "RSCliente"
            m_TemplateFields.FieldType = "TEXTO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 10
            m_TemplateFields.Width = 200
            m_TemplateFields.Hide = True
            m_TemplateFields.Length = 200
            m_TemplateFields.Read_Only = True
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'ClaveDepartamento-
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 362
            m_TemplateFields.Coord_Y = 13
            m_TemplateFields.Description = "Clave Departamento"
            ' "ClaveDepartamen", "NombreDepartame" and "DocumentoEntrad" are the exact strings
            ' that AyudaDocumentoGeneral, ImportDocumentoGeneral, GetOrCreateView and the help
            ' column lists use to find these fields. A change here has to be made in all of those
            ' places.
            m_TemplateFields.FieldName = "ClaveDepartamen"
            m_TemplateFields.FieldType = "TEXTO"
            m_TemplateFields.isMandatory = True
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 15
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Length = 50
            m_TemplateFields.Read_Only = False
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'NombreDepartamento
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 350
            m_TemplateFields.Coord_Y = 34
            ' Read-only like NombreProveedor, because ImportDocumentoGeneral binds it to the
            ' department's Descripcion column. It stays mandatory here, and the views that hide
            ' the department pair (ENTRADA POR COMPRA and DEVOLUCION AL PROVEEDOR) clear that
            ' flag.
            m_TemplateFields.Description = "Nombre Depto"
            m_TemplateFields.FieldName = "NombreDepartame"
            m_TemplateFields.FieldType = "TEXTO"
            m_TemplateFields.isMandatory = True
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 20
            m_TemplateFields.Width = 200
            m_TemplateFields.Hide = False
            m_TemplateFields.Length = 200
            m_TemplateFields.Read_Only = True
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'Factura
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 13
            m_TemplateFields.Coord_Y = 60
            m_TemplateFields.Description = "Factura"
            m_TemplateFields.FieldName = "Factura"
            m_TemplateFields.FieldType = "TEXTO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 25
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Length = 50
            m_TemplateFields.Read_Only = False
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Encabezado
            ' Factura and OrdendeCompra are optional but carry validation names.
            ' AyudaDocumentoGeneral gives OrdendeCompra a purchasing help only when the purchasing
            ' document block is active.
            m_TemplateFields.SpecialValidation = "Inventarios_ValidarFacturaXProveedor"
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'OrdendeCompra
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 13
            m_TemplateFields.Coord_Y = 81
            m_TemplateFields.Description = "Orden de Compra"
            m_TemplateFields.FieldName = "OrdendeCompra"
            m_TemplateFields.FieldType = "TEXTO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 30
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Length = 50
            m_TemplateFields.Read_Only = False
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFields.SpecialValidation = "Compras_ValidaOrdenCompra"
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'DocDevolucion
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 0
            m_TemplateFields.Coord_Y = 102
            m_TemplateFields.Description = "Documento Devolución"
            m_TemplateFields.FieldName = "DocDevolucion"
            ' A numeric document reference. AyudaDocumentoGeneral attaches the help built by
            ' GetHelp_DocumentoGeneral("2"), whose columns are Documento, ClaveDepartamen and
            ' NombreDepartame. The DEVOLUCION A DEPARTAMENTO view moves this field to the top of
            ' the form and gives it TabIndex 1.
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 35
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Length = 50
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = ""
            m_TemplateFields.Letter = "V"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFields.SpecialValidation = "Inventarios_ValidaDocDevolucion"
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'DocumentoEntrada
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 13
            m_TemplateFields.Coord_Y = 123
            m_TemplateFields.Description = "Documento Entrada"
            m_TemplateFields.FieldName = "DocumentoEntrad"
            ' Receives the help built by GetHelp_DocumentoGeneral("1"), which lists Documento,
            ' ClaveProveedor, NombreProveedor and Factura. The DEVOLUCION AL PROVEEDOR view places
            ' this field first and shifts the supplier fields below it.
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 40
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Length = 50
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = ""
            m_TemplateFields.Letter = "W"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFields.SpecialValidation = "Inventarios_ValidaDocEntrada"
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'Almacen
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 13
            m_TemplateFields.Coord_Y = 144
            m_TemplateFields.Description = "Almacén"
            ' Has no validation name. Its lookup comes from the help that CLS_AlmacenBAL supplies,
            ' attached in AyudaDocumentoGeneral. Most movement views hide it.
            m_TemplateFields.FieldName = "Almacen"
            m_TemplateFields.FieldType = "TEXTO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 45
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Length = 50
            m_TemplateFields.Read_Only = False
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'Observaciones1
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 12
            m_TemplateFields.Coord_Y = 166
            m_TemplateFields.Description = "Observaciones [1]:"
            m_TemplateFields.FieldName = "Observaciones1"
            m_TemplateFields.FieldType = "TEXTO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 50
            m_TemplateFields.Width = 400
            m_TemplateFields.Hide = False
            m_TemplateFields.Length = 1000
            m_TemplateFields.Read_Only = False
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'Observaciones2
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 12
            m_TemplateFields.Coord_Y = 187
            m_TemplateFields.Description = "Observaciones [2]:"
            m_TemplateFields.FieldName = "Observaciones2"
            m_TemplateFields.FieldType = "TEXTO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 55
            m_TemplateFields.Width = 400
            m_TemplateFields.Hide = False
            m_TemplateFields.Length = 1000
            m_TemplateFields.Read_Only = False
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'TipoIVA
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 302
            m_TemplateFields.Coord_Y = 86
            m_TemplateFields.Description = "Tipo de IVA"
            ' A one-character code with default "2", whose lookup comes from CLS_TipoIVABAL. The
            ' same "Inventarios_ValidaTotalesEnc" name is attached to TipoDescuento, Descuento,
            ' TotalImpuestos and IEPS, so every header input that feeds the totals carries one
            ' validation name.
            m_TemplateFields.FieldName = "TipodeIVA"
            m_TemplateFields.FieldType = "TEXTO"
            m_TemplateFields.isMandatory = True
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 60
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Length = 1
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = "2"
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFields.SpecialValidation = "Inventarios_ValidaTotalesEnc"
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'TipoDescuento
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 302
            m_TemplateFields.Coord_Y = 107
            m_TemplateFields.Description = "Tipo Descuento"
            ' A one-character code with default "0", whose help comes from CLS_TipoDescuentoBAL.
            ' The same views that hide TipodeIVA hide this field and Descuento too, so the three
            ' always appear or disappear together.
            m_TemplateFields.FieldName = "TipoDescuento"
            m_TemplateFields.FieldType = "TEXTO"
            m_TemplateFields.isMandatory = True
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 65
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Length = 1
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = "0"
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFields.SpecialValidation = "Inventarios_ValidaTotalesEnc"
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'Descuento
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 301
            m_TemplateFields.Coord_Y = 128
            m_TemplateFields.Description = "Descuento"
            m_TemplateFields.FieldName = "Descuento"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 70
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = "0"
            ' Header letters run A Descuento, B PorImpuestos, C TotalSubTotal, D TotalDescuentos,
            ' E TotalImpuestos, F TotalGeneral, G to K the five retentions, L GranTotal, M
            ' TipodeDocumento, N Documento, O REF1 and P REF2. Only the GranTotal Formula refers
            ' to these letters in this class.
            m_TemplateFields.Letter = "A"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFields.SpecialValidation = "Inventarios_ValidaTotalesEnc"
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'PorcImpuestos
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 619
            m_TemplateFields.Coord_Y = 19
            m_TemplateFields.Description = "Porcentaje Impuestos"
            m_TemplateFields.FieldName = "PorImpuestos"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 75
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = "0"
            m_TemplateFields.Letter = "B"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'TotalSubTotal
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 628
            m_TemplateFields.Coord_Y = 40
            m_TemplateFields.Description = "SubTotal"
            m_TemplateFields.FieldName = "TotalSubTotal"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 80
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            ' The computed totals (TotalSubTotal, TotalDescuentos, TotalImpuestos, TotalGeneral
            ' and GranTotal) are read-only. IEPS and the five retention amounts remain editable.
            m_TemplateFields.Read_Only = True
            m_TemplateFields.DefaultValue = "0"
            m_TemplateFields.Letter = "C"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'TotalDescuentos
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 628
            m_TemplateFields.Coord_Y = 61
            m_TemplateFields.Description = "Total Descuentos"
            m_TemplateFields.FieldName = "TotalDescuentos"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 85
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = True
            m_TemplateFields.DefaultValue = "0"
            m_TemplateFields.Letter = "D"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'TotalImpuestos
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 628
            m_TemplateFields.Coord_Y = 82
            m_TemplateFields.Description = "Total IVA"
            m_TemplateFields.FieldName = "TotalImpuestos"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 90
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = True
            m_TemplateFields.DefaultValue = "0"
            m_TemplateFields.Letter = "E"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFields.SpecialValidation = "Inventarios_ValidaTotalesEnc"
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'IEPS
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 628
            m_TemplateFields.Coord_Y = 103
            m_TemplateFields.Description = "IEPS"
            m_TemplateFields.FieldName = "IEPS"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 95
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = "0"
            m_TemplateFields.Letter = "V"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFields.SpecialValidation = "Inventarios_ValidaTotalesEnc"
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'TotalGeneral
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 628
            m_TemplateFields.Coord_Y = 124
            m_TemplateFields.Description = "Total General"
            m_TemplateFields.FieldName = "TotalGeneral"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 100
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = True
            m_TemplateFields.DefaultValue = "0"
            m_TemplateFields.Letter = "F"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'RetencionIVA
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 628
            m_TemplateFields.Coord_Y = 145
            m_TemplateFields.Description = "Ret. IVA"
            ' The five retention fields (RetIVA, RetISR, RetFlete, RetIVAxArren, RetISRxArren)
            ' default to "0" and have letters G to K. Because the GranTotal Formula subtracts each
            ' of them, an empty retention would otherwise have no value to subtract.
            m_TemplateFields.FieldName = "RetIVA"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 105
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = "0"
            m_TemplateFields.Letter = "G"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'RetencionISR
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 628
            m_TemplateFields.Coord_Y = 166
            m_TemplateFields.Description = "Ret. ISR"
            m_TemplateFields.FieldName = "RetISR"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 110
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = "0"
            m_TemplateFields.Letter = "H"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'RetencionFletes
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 628
            m_TemplateFields.Coord_Y = 187
            m_TemplateFields.Description = "Ret. 4% Fletes"
            m_TemplateFields.FieldName = "RetFlete"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 115
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = "0"
            m_TemplateFields.Letter = "I"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'RetencionIVAxArren
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 628
            m_TemplateFields.Coord_Y = 208
            m_TemplateFields.Description = "Ret.IVAxArren"
            m_TemplateFields.FieldName = "RetIVAxArren"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 120
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = "0"
            m_TemplateFields.Letter = "J"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'RetencionISRxArren
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 628
            m_TemplateFields.Coord_Y = 229
            m_TemplateFields.Description = "Ret. ISRxArren"
            m_TemplateFields.FieldName = "RetISRxArren"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 125
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = "0"
            m_TemplateFields.Letter = "K"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'GranTotal
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 628
            m_TemplateFields.Coord_Y = 250
            m_TemplateFields.Description = "Gran Total"
            m_TemplateFields.FieldName = "GranTotal"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 130
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = True
            m_TemplateFields.DefaultValue = "0"
            m_TemplateFields.Letter = "L"
            m_TemplateFields.SectionType = SectionType.Encabezado
            ' GranTotal is the only field in this collection with a Formula and a
            ' CalculationOrder. Read through the letters above, it is TotalGeneral minus the five
            ' retentions. For example, TotalGeneral 1160 with RetIVA 106.67 and RetISR 100 and the
            ' other three at 0 gives 953.33.
            m_TemplateFields.CalculationOrder = 1
            m_TemplateFields.Formula = "F-G-H-I-J-K"
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'TipodeDocumento
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 905
            m_TemplateFields.Coord_Y = 6
            m_TemplateFields.Description = "Tipo de Documento"
            m_TemplateFields.FieldName = "TipodeDocumento"
            ' Read-only and mandatory, with a base default of "1". GetOrCreateView replaces the
            ' default with each view's own number, and GetOrCreateSubset filters on
            ' "[TipodeDocumento] = n" with the same number. A record created through a view
            ' therefore carries the type that its view's subset selects.
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = True
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 133
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = True
            m_TemplateFields.DefaultValue = "1"
            m_TemplateFields.Letter = "M"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'Estatus
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 905
            m_TemplateFields.Coord_Y = 27
            m_TemplateFields.Description = "Estatus"
            m_TemplateFields.FieldName = "Estatus"
            m_TemplateFields.FieldType = "TEXTO"
            m_TemplateFields.isMandatory = True
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 135
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Length = 50
            m_TemplateFields.Read_Only = True
            ' Defaults to "N" and is read-only on the form. Its help comes from CLS_EstatusBAL and
            ' is attached in AyudaDocumentoGeneral.
            m_TemplateFields.DefaultValue = "N"
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFields.Read_Only = True
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'Documento
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 905
            m_TemplateFields.Coord_Y = 48
            m_TemplateFields.Description = "Documento"
            m_TemplateFields.FieldName = "Documento"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = True
            m_TemplateFields.BaseField = 0
            ' Has TabIndex 1, the lowest value in the header, so it is first in tab order. The
            ' DEVOLUCION views also give TabIndex 1 to DocumentoEntrad or DocDevolucion.
            m_TemplateFields.TabIndex = 1
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = True
            m_TemplateFields.DefaultValue = "0"
            m_TemplateFields.Letter = "N"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'REF1
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 905
            m_TemplateFields.Coord_Y = 69
            m_TemplateFields.Description = "REF1"
            m_TemplateFields.FieldName = "REF1"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = True
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 145
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = True
            m_TemplateFields.DefaultValue = "0"
            m_TemplateFields.Letter = "O"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'REF2
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 905
            m_TemplateFields.Coord_Y = 90
            m_TemplateFields.Description = "REF2"
            m_TemplateFields.FieldName = "REF2"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = True
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 150
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = True
            m_TemplateFields.DefaultValue = "0"
            m_TemplateFields.Letter = "P"
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'FechaDocumento
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Coord_X = 905
            m_TemplateFields.Coord_Y = 111
            m_TemplateFields.Description = "Fecha Documento"
            m_TemplateFields.FieldName = "FechaDocumento"
            ' The only FECHA-typed field. It is read-only with an empty default, so the form never
            ' asks the user for it.
            m_TemplateFields.FieldType = "FECHA"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.BaseField = 0
            m_TemplateFields.TabIndex = 155
            m_TemplateFields.Width = 112
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = True
            m_TemplateFields.DefaultValue = ""
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Encabezado
            m_TemplateFieldCollection.Add(m_TemplateFields)

            '##SECCIÓN DETALLE
            'Cantidad
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            ' Detail fields set no Coord_X, Coord_Y or BaseField. Their placement comes from
            ' TabIndex and Width alone, and TabIndex continues upward from 160 after the header
            ' values.
            m_TemplateFields.Description = "Cantidad"
            m_TemplateFields.FieldName = "Cantidad"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = True
            m_TemplateFields.TabIndex = 160
            m_TemplateFields.Width = 110
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = ""
            m_TemplateFields.Letter = "Q"
            m_TemplateFields.SectionType = SectionType.Detalle
            ' Cantidad, PrecioUnitario, PorcIVA and PorcIEPS are the editable detail inputs and
            ' share "Inventarios_ValidaTotalesDet". ValorIVA, ValorIEPS and SubTotal are read-only
            ' with no validation name.
            m_TemplateFields.SpecialValidation = "Inventarios_ValidaTotalesDet"
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'Codigo
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Description = "Codigo"
            m_TemplateFields.FieldName = "Codigo"
            m_TemplateFields.FieldType = "TEXTO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.TabIndex = 165
            m_TemplateFields.Width = 110
            m_TemplateFields.Hide = False
            m_TemplateFields.Length = 50
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = ""
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Detalle
            m_TemplateFields.SpecialValidation = "Inventarios_ValidaClave"
            ' Binds the article code through GetBinding_Articulo("Clave", "Codigo"), which returns
            ' the id of the binding record coded "<eProduct book id>-Clave". If the eProduct book
            ' is not configured, that call returns 0. Codigo is the detail key field and is marked
            ' Definitive.
            m_TemplateFields.BindingTable = GetBinding_Articulo("Clave", m_TemplateFields.Description)
            m_TemplateFields.BindingField = "Clave"
            m_TemplateFields.isKeyField = True
            m_TemplateFields.Definitive = True
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'Descripcion
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Description = "Descripcion"
            m_TemplateFields.FieldName = "Descripcion"
            m_TemplateFields.FieldType = "TEXTO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.TabIndex = 170
            m_TemplateFields.Width = 250
            m_TemplateFields.Hide = False
            m_TemplateFields.Length = 100
            m_TemplateFields.Read_Only = True
            m_TemplateFields.DefaultValue = ""
            m_TemplateFields.Letter = ""
            m_TemplateFields.SectionType = SectionType.Detalle
            ' Read-only and bound to the article's DescripcionLarga column through a second
            ' binding record, coded "<eProduct book id>-DescripcionLarga".
            m_TemplateFields.BindingTable = GetBinding_Articulo("DescripcionLarga", m_TemplateFields.Description)
            m_TemplateFields.BindingField = "DescripcionLarga"
            m_TemplateFields.isKeyField = False
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'PrecioUnitario
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Description = "Precio Unitario"
            m_TemplateFields.FieldName = "PrecioUnitario"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.TabIndex = 175
            m_TemplateFields.Width = 110
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = ""
            m_TemplateFields.Letter = "R"
            m_TemplateFields.SectionType = SectionType.Detalle
            m_TemplateFields.SpecialValidation = "Inventarios_ValidaTotalesDet"
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'PorcIVA
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Description = "Porcentaje IVA"
            m_TemplateFields.FieldName = "PorcIVA"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.TabIndex = 180
            m_TemplateFields.Width = 110
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = ""
            m_TemplateFields.Letter = "S"
            m_TemplateFields.SectionType = SectionType.Detalle
            m_TemplateFields.SpecialValidation = "Inventarios_ValidaTotalesDet"
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'ValorIVA
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Description = "Valor IVA"
            m_TemplateFields.FieldName = "ValorIVA"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.TabIndex = 185
            m_TemplateFields.Width = 110
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = True
            m_TemplateFields.DefaultValue = ""
            m_TemplateFields.Letter = "T"
            m_TemplateFields.SectionType = SectionType.Detalle
            m_TemplateFields.SpecialValidation = ""
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'PorcIEPS
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Description = "Porcentaje IEPS"
            m_TemplateFields.FieldName = "PorcIEPS"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.TabIndex = 190
            m_TemplateFields.Width = 110
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = False
            m_TemplateFields.DefaultValue = ""
            m_TemplateFields.Letter = "U"
            m_TemplateFields.SectionType = SectionType.Detalle
            m_TemplateFields.SpecialValidation = "Inventarios_ValidaTotalesDet"
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'ValorIEPS
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Description = "Valor IEPS"
            m_TemplateFields.FieldName = "ValorIEPS"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.TabIndex = 195
            m_TemplateFields.Width = 110
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = True
            m_TemplateFields.DefaultValue = ""
            m_TemplateFields.Letter = "V"
            m_TemplateFields.SectionType = SectionType.Detalle
            m_TemplateFields.SpecialValidation = ""
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'SubTotal
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Description = "SubTotal"
            m_TemplateFields.FieldName = "SubTotal"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.TabIndex = 200
            m_TemplateFields.Width = 110
            m_TemplateFields.Hide = False
            m_TemplateFields.Read_Only = True
            m_TemplateFields.DefaultValue = ""
            m_TemplateFields.Letter = "T"
            m_TemplateFields.SectionType = SectionType.Detalle
            m_TemplateFieldCollection.Add(m_TemplateFields)

            'REFDET1
            m_TemplateFields = New eBook.BusinessLayer.CLS_Template_Fields
            m_TemplateFields.Description = "RefDet1"
            m_TemplateFields.FieldName = "REFDET1"
            m_TemplateFields.FieldType = "NUMERO"
            m_TemplateFields.isMandatory = False
            m_TemplateFields.TabIndex = 195
            m_TemplateFields.Width = 110
            ' Hidden and read-only, so it exists only as a stored detail value.
            m_TemplateFields.Hide = True
            m_TemplateFields.Read_Only = True
            m_TemplateFields.DefaultValue = ""
            m_TemplateFields.Letter = "U"
            m_TemplateFields.SectionType = SectionType.Detalle
            m_TemplateFieldCollection.Add(m_TemplateFields)
            ' The collection keeps insertion order: all header fields come before all detail
            ' fields.
            Return m_TemplateFieldCollection
        End Function

        ''' <summary>
        ''' Assembles the book description, the header and detail table names, the report name and
        ''' the template, which holds the full field list at TemplateVersion. AssemblyName is passed
        ''' through unchanged. Any failure, including one from GetBinding_Articulo during field
        ''' building, is rethrown with this method's name prefixed and the original kept as
        ''' InnerException.
        ''' </summary>
        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim _BookStructure As CLS_BookStructure = Nothing
            Try
                Dim m_BookInfo As New CLS_BookInfo
                m_BookInfo.Description = "Documento General Inventario"
                ' GetHelp_DocumentoGeneral later reads the header table name back from the stored
                ' book as the table a help record points at.
                m_BookInfo.HeaderTableName = "INV_DocumentoGeneralENC"
                m_BookInfo.DetailTableName = "INV_DocumentoGeneralDET"
                ' Report1 starts as a report name here. InsertarReporteDocumentoGeneral later
                ' overwrites it with a report id converted to text.
                m_BookInfo.Report1 = "inv_DocumentoGeneral"
                m_BookInfo.Name = BookName

                Dim _template As New eBook.BusinessLayer.CLS_Template
                _template.Description = "Documento General Inventario"
                _template.Version = TemplateVersion
                _template.Fields = GetTemplateFieldCollection()
                _BookStructure = New CLS_BookStructure(AssemblyName, m_BookInfo, "Book para la captura de entradas y salidas de Inventarios.", _template)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_DocumentoGeneralBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try

            Return _BookStructure
        End Function
#End Region
#Region "CRUD BÁSICO"
        ''' <summary>
        ''' Chooses insert or update from the Id: 0 means insert, and the id returned by the DAL is
        ''' passed back. Any other Id updates that record and returns the same Id. A Nothing
        ''' argument raises an exception inside the Try, so it reaches the caller with the same
        ''' prefixed message as a DAL failure.
        ''' </summary>
        Public Function Save(EntityObject As CLS_DocumentoGeneralInfo) As Integer
            Dim savedId As Integer = 0
            Try
                If EntityObject IsNot Nothing Then
                    With EntityObject
                        If .Id = 0 Then
                            savedId = m_EntityObjectDAL.Insert(EntityObject)
                        Else
                            m_EntityObjectDAL.Update(EntityObject)
                            savedId = .Id
                        End If
                    End With
                    Return savedId
                Else
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                End If
            Catch ex As Exception
                Dim errorMessage As String = String.Format("CLS_DocumentoGeneralBAL.Save: {0}", ex.Message)
                Console.WriteLine(errorMessage)
                ' The message is written to the console and rethrown in a new exception that
                ' carries only the text. The original exception is not attached as InnerException.
                Throw New Exception(errorMessage)
            End Try
        End Function
        ''' <summary>
        ''' Same insert-or-update rule as the other overload, but the given connection string is
        ''' passed to both the DAL Insert and the DAL Update.
        ''' </summary>
        Public Function Save(EntityObject As CLS_DocumentoGeneralInfo, ConnString As String) As Integer
            Dim savedId As Integer = 0
            Try
                If EntityObject IsNot Nothing Then
                    With EntityObject
                        If .Id = 0 Then
                            savedId = m_EntityObjectDAL.Insert(EntityObject, ConnString)
                        Else
                            m_EntityObjectDAL.Update(EntityObject, ConnString)
                            savedId = .Id
                        End If
                    End With
                    Return savedId
                Else
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                End If
            Catch ex As Exception
                Dim errorMessage As String = String.Format("CLS_DocumentoGeneralBAL.Save: {0}", ex.Message)
                Console.WriteLine(errorMessage)
                Throw New Exception(errorMessage)
            End Try
        End Function
        ''' <summary>
        ''' Passes Filtro to the DAL unchanged. Errors are logged and rethrown with a message
        ''' prefixed by the DAL method name.
        ''' </summary>
        Public Function GetEntityObject(Filtro As String) As CLS_DocumentoGeneralInfo
            Try
                Return m_EntityObjectDAL.GetEntityObject(Filtro)
            Catch ex As Exception
                Dim errorMessage As String = String.Format("CLS_DocumentoGeneralDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(errorMessage)
                Throw New Exception(errorMessage)
            End Try
        End Function
        ''' <summary>
        ''' Forwards to CLS_DocumentoGeneralDAL.GetDocumentosXFiltro with the filter text as given,
        ''' and returns its list. Failures are logged and rethrown in the same way as
        ''' GetEntityObject.
        ''' </summary>
        Public Function GetDoxumentosXFiltro(Filtro As String) As List(Of CLS_DocumentoGeneralInfo)
            Try
                Return m_EntityObjectDAL.GetDocumentosXFiltro(Filtro)
            Catch ex As Exception
                Dim errorMessage As String = String.Format("CLS_DocumentoGeneralDAL.GetDocumentosXFiltro: {0}", ex.Message)
                Console.WriteLine(errorMessage)
                Throw New Exception(errorMessage)
            End Try
        End Function
#End Region
#Region "AYUDAS"
        ''' <summary>
        ''' Returns the id of the help record for one document type, creating the record on first
        ''' use. If the book is missing or has Id 0, HELPID is never assigned and 0 is returned. The
        ''' method writes nothing in that case.
        ''' </summary>
        Public Function GetHelp_DocumentoGeneral(TipoDoc As String) As Integer
            Try
                Dim BookInfo As CLS_BookInfo = New CLS_Book().GetBook(BookName)
                Dim HELPID As Integer
                If BookInfo IsNot Nothing AndAlso BookInfo.Id > 0 Then
                    Dim TabEstInfo As New CLS_TabEstInfo
                    Dim m_HelpBAL As New CLS_HELP
                    ' The help is found by its description alone, for example
                    ' "AYUDA-INV_DocumentoGeneral-2". An existing help is therefore returned as
                    ' stored, even if the column setup below has changed since it was saved.
                    TabEstInfo.Description = String.Format("AYUDA-{0}-{1}", BookName, TipoDoc)
                    Dim resArr As List(Of CLS_TabEstInfo) = m_HelpBAL.FindBy(TabEstInfo)
                    If resArr IsNot Nothing AndAlso resArr.Count > 0 Then
                        HELPID = resArr(0).Id
                    Else
                        ' The value "1" builds the supplier-side column list, which has four
                        ' columns and ends with Factura. Any other value builds the three
                        ' department-side columns. AyudaDocumentoGeneral passes "1" for
                        ' DocumentoEntrad and "2" for DocDevolucion.
                        If (TipoDoc = 1) Then
                            TabEstInfo.Field1 = "Documento"
                            TabEstInfo.Field2 = "ClaveProveedor"
                            TabEstInfo.Field3 = "NombreProveedor"
                            TabEstInfo.Field4 = "Factura"

                            TabEstInfo.Header1 = "Documento"
                            TabEstInfo.Header2 = "ClaveProveedor"
                            TabEstInfo.Header3 = "NombreProveedor"
                            TabEstInfo.Header4 = "Factura"
                        Else
                            TabEstInfo.Field1 = "Documento"
                            TabEstInfo.Field2 = "ClaveDepartamen"
                            TabEstInfo.Field3 = "NombreDepartame"


                            TabEstInfo.Header1 = "Documento"
                            TabEstInfo.Header2 = "ClaveDepartamen"
                            TabEstInfo.Header3 = "NombreDepartame"
                        End If
                        TabEstInfo.TableName = BookInfo.HeaderTableName
                        ' The code joins a fixed prefix with the book id; for a book id of 57 it
                        ' is "AF4-57". The help reads the book's header table.
                        TabEstInfo.Code = "AF4-" & BookInfo.Id.ToString
                        TabEstInfo.Status = CLS_TabEstInfo.eStatus.Activo
                        ' Filtro por tipo de Doc
                        Dim _bal As New CLS_TipoDocumentoBAL
                        ' The filter comes from CLS_TipoDocumentoBAL, which receives BookName and
                        ' the type. It is not this class's GetFilter_TipoDocumento, which expects
                        ' a view name.
                        TabEstInfo.FilterId = _bal.GetFilter_TipoDocumento(BookName, TipoDoc)
                        HELPID = m_HelpBAL.Save(TabEstInfo)
                    End If
                End If
                Return HELPID
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region
#Region " MÉTODOS PARA SUBSETS "
        ''' <summary>
        ''' Returns the book-level subset saved under SubSetName, creating it when missing. Creation
        ''' needs the book to exist. If GetId returns 0, nothing is saved and Nothing is returned.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim m_SubsetInfo As CLS_SubsetInfo = Nothing
            Dim _subSet As New CLS_SubSet
            Dim m_Subset1Info As CLS_SubsetInfo = _subSet.GetSubSetConfiguration(SubSetName)
            Dim _Obj As New CLS_DocumentoGeneralBAL
            If m_Subset1Info IsNot Nothing Then
                m_SubsetInfo = m_Subset1Info
            Else
                Dim _bookid As Integer = New CLS_Book().GetId(BookName)
                If _bookid > 0 Then
                    m_SubsetInfo = New CLS_SubsetInfo
                    Dim _processArr As New List(Of CLS_SubsetProcessInfo)
                    Dim _ReportBal As New CLS_ReportBAL
                    Dim process As CLS_SubsetProcessInfo = Nothing
                    ' INVENTARIOS - CAMBIO A DOC
                    m_SubsetInfo = New CLS_SubsetInfo
                    process = New CLS_SubsetProcessInfo
                    process.ProcessName = "Cambiar Estatus a Documento"
                    process.FullPath = "invent.exe"
                    ' The parameter string places the id of report "inv_traspasoAlmacen" between
                    ' fixed tokens. For example, report id 42 gives "&USR &PWD 42 &NUM_DOC".
                    process.Parameters = String.Format("&USR &PWD {0} &NUM_DOC", _ReportBal.GetId("inv_traspasoAlmacen"))
                    process.UpdateAfterExecution = True
                    process.Visible = True
                    _processArr.Add(process)

                    ' The book-level subset allows editing but not new records; new documents are
                    ' entered through the per-view subsets that allow it.
                    m_SubsetInfo.AllowEdit = True
                    m_SubsetInfo.AllowNew = False
                    m_SubsetInfo.ReadOnly = False
                    m_SubsetInfo.Code = SubSetName
                    m_SubsetInfo.DisplayEmailButton = False
                    m_SubsetInfo.DisplayExcelButton = True
                    m_SubsetInfo.DisplayPreviewButton = True
                    m_SubsetInfo.SourceId = _bookid
                    m_SubsetInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.Book
                    m_SubsetInfo.Title = "Documento General"
                    m_SubsetInfo.Processes = _processArr
                    ' The id returned by Save is stored back on the object, so the caller receives
                    ' the subset with its persisted Id.
                    m_SubsetInfo.Id = _subSet.Save(m_SubsetInfo)
                    Return m_SubsetInfo
                End If
            End If
            Return m_SubsetInfo
        End Function
#End Region
#Region " VISTAS Y REPORTES "
        ''' <summary>
        ''' Attaches a help id to each lookup field of the stored template. Each block follows the
        ''' same pattern: find the field by name, section and the book's TemplateId, then take the
        ''' first match, set HelpId and save it. A field that is not found is skipped without error.
        ''' BookInfo is used without a Nothing check, so the book must already be registered under
        ''' BookName.
        ''' </summary>
        Public Sub AyudaDocumentoGeneral()
            Dim bookbal As New CLS_Book
            Dim BookInfo As CLS_BookInfo = bookbal.GetBook(BookName)
            Try
                Dim bk As New CLS_DepartamentoBAL
                Dim help As Integer = bk.GetHelp_Departamento
                Dim item As CLS_Template_Fields = Nothing
                Dim colr = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "ClaveDepartamen", .SectionType = SectionType.Encabezado, .TemplateId = BookInfo.TemplateId})
                If colr IsNot Nothing AndAlso colr.Count > 0 Then
                    item = colr(0)
                    item.HelpId = help
                    item.Save()
                End If

                'Para Almacen
                Dim objBalAlamcen As CLS_AlmacenBAL = New CLS_AlmacenBAL
                Dim helpAlmacen As Integer = objBalAlamcen.GetHelp_Almacen
                Dim colrTipoDoc = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "Almacen", .SectionType = SectionType.Encabezado, .TemplateId = BookInfo.TemplateId})
                If colrTipoDoc IsNot Nothing AndAlso colrTipoDoc.Count > 0 Then
                    item = colrTipoDoc(0)
                    item.HelpId = helpAlmacen
                    item.Save()
                End If

                'Para Tipo de Documento
                Dim objBalTipoDoc As CLS_TipoDocumentoBAL = New CLS_TipoDocumentoBAL
                Dim helpTipoDocumento As Integer = objBalTipoDoc.GetHelp_TipoDocumento

                Dim colrTipoDocMov = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "TipodeDocumento", .SectionType = SectionType.Encabezado, .TemplateId = BookInfo.TemplateId})
                If colrTipoDocMov IsNot Nothing AndAlso colrTipoDocMov.Count > 0 Then
                    item = colrTipoDocMov(0)
                    item.HelpId = helpTipoDocumento
                    item.Save()
                End If

                'Para Documento de Devolucion
                Dim objBalDocGeneral As CLS_DocumentoGeneralBAL = New CLS_DocumentoGeneralBAL
                ' A separate instance of this class supplies the document helps. "2" builds the
                ' department-side list for DocDevolucion, and the later call with "1" builds the
                ' supplier-side list for DocumentoEntrad.
                Dim helpDocumentoDocDevolucion_DocPadre As Integer = objBalDocGeneral.GetHelp_DocumentoGeneral("2")

                Dim colrDocDevolucion = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "DocDevolucion", .SectionType = SectionType.Encabezado, .TemplateId = BookInfo.TemplateId})
                If colrDocDevolucion IsNot Nothing AndAlso colrDocDevolucion.Count > 0 Then
                    item = colrDocDevolucion(0)
                    item.HelpId = helpDocumentoDocDevolucion_DocPadre
                    item.Save()
                End If

                'Para Documento de Entrada ó Salidas
                Dim helpDocumentoDocEntradaSalida_DocHijoEntSal As Integer = objBalDocGeneral.GetHelp_DocumentoGeneral("1")

                Dim colrDocumentoDocEntradaSalida = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "DocumentoEntrad", .SectionType = SectionType.Encabezado, .TemplateId = BookInfo.TemplateId})
                If colrDocumentoDocEntradaSalida IsNot Nothing AndAlso colrDocumentoDocEntradaSalida.Count > 0 Then
                    item = colrDocumentoDocEntradaSalida(0)
                    item.HelpId = helpDocumentoDocEntradaSalida_DocHijoEntSal
                    item.Save()
                End If

                Dim EnlazaComprasActivo As New DataTable

                Dim _DocumentoGeneralBAL As New LORVAVEX.MINETRA.Satelites.ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL
                ' Checks, on the system connection, whether a configuration block named
                ' 'COM_DocumentoGeneral' is active with fol_init above 0, and returns its tab_enc.
                ' Only a row with a non-blank value links OrdendeCompra to the purchasing help.
                ' Without such a row, the field keeps whatever help it had.
                Dim Cadena As String = "select m.tab_enc from dbmaestra m inner join dbconf_bloq bloq on m.cve_bloq = bloq.cve_bloq where bloq.des_bloq = 'COM_DocumentoGeneral' and bloq.estatus = 'A' and bloq.fol_init > 0;"
                EnlazaComprasActivo = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Cadena, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

                If EnlazaComprasActivo IsNot Nothing AndAlso EnlazaComprasActivo.Rows.Count > 0 Then
                    ' The query returns tab_enc and the code reads "TAB_ENC". This works because a
                    ' DataTable column lookup falls back to a case-insensitive match.
                    If EnlazaComprasActivo.Rows(0)("TAB_ENC").ToString.Trim <> String.Empty Then

                        ' This help comes from the purchasing module's document class
                        ' (ComprasCore), not from this class, and is built for that book's type
                        ' "2".
                        Dim hlpOrdendeCompra As Integer = _DocumentoGeneralBAL.GetHelp_DocumentoGeneral("2")

                        'Para Orden de Compra del Documento General debe tener la AYUDA de Compras
                        Dim _field As New CLS_Template_Fields With {.FieldName = "OrdendeCompra", .SectionType = SectionType.Encabezado}
                        Dim BookInfoPrincipal As CLS_BookInfo = bookbal.GetBook(BookName)
                        _field.TemplateId = BookInfo.TemplateId
                        Dim _collPrincipal As CLS_Template_Field_Collection = eBook.BusinessLayer.CLS_Template_Fields.FindBy(_field)

                        If _collPrincipal IsNot Nothing AndAlso _collPrincipal.Count > 0 Then
                            Dim _fA As CLS_Template_Fields = _collPrincipal(0)
                            _fA.HelpId = hlpOrdendeCompra
                            _fA.Save()
                        End If
                    End If
                End If

                ' Para Tipo de IVA
                Dim objBalTipoIva As CLS_TipoIVABAL = New CLS_TipoIVABAL
                Dim helpTipoIva As Integer = objBalTipoIva.GetHelp_TipoIVA

                Dim colrTipoIva = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "TipodeIVA", .SectionType = SectionType.Encabezado, .TemplateId = BookInfo.TemplateId})
                If colrTipoIva IsNot Nothing AndAlso colrTipoIva.Count > 0 Then
                    item = colrTipoIva(0)
                    item.HelpId = helpTipoIva
                    item.Save()
                End If

                ' Codigo
                Dim helpArticulo As Integer = GetHelp_Articulo()
                ' GetHelp_Articulo returns 0 when the eProduct book is missing. In that case the
                ' Codigo detail field is still saved, with HelpId 0.
                Dim colrCodigoArticulo = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {
                                                            .FieldName = "Codigo",
                                                            .SectionType = SectionType.Detalle,
                                                            .TemplateId = BookInfo.TemplateId})
                If colrCodigoArticulo IsNot Nothing AndAlso colrCodigoArticulo.Count > 0 Then
                    Dim item_Other = colrCodigoArticulo(0)
                    item_Other.HelpId = helpArticulo
                    item_Other.Save()
                End If

                'ClaveProveedor-*
                Dim _proveedorBal As New CLS_SupplierBAL
                ' The supplier help comes from CLS_SupplierBAL and goes on ClaveProveedor, the
                ' field that ImportDocumentoGeneral binds to the supplier RFC.
                Dim helpProveedor As Integer = _proveedorBal.GetSupplierHelpConfiguration
                Dim colrProveedorBusinessPartner = CLS_Template_Fields.FindBy(New CLS_Template_Fields() With {
                                                                 .FieldName = "ClaveProveedor",
                                                                 .SectionType = SectionType.Encabezado,
                                                                 .TemplateId = BookInfo.TemplateId})
                If colrProveedorBusinessPartner IsNot Nothing AndAlso colrProveedorBusinessPartner.Count > 0 Then
                    Dim actualField = colrProveedorBusinessPartner(0)
                    actualField.HelpId = helpProveedor
                    actualField.Save()
                End If

                ' Estatus
                Dim _bal As New CLS_EstatusBAL
                ' The status help from CLS_EstatusBAL gives the read-only Estatus field its list
                ' of values.
                Dim hlpEstatus As Integer = _bal.GetHelp_Estatus
                Dim docEstatus = CLS_Template_Fields.FindBy(New CLS_Template_Fields() With {
                                                                .FieldName = "Estatus",
                                                                .SectionType = SectionType.Encabezado,
                                                                .TemplateId = BookInfo.TemplateId})
                If docEstatus IsNot Nothing AndAlso docEstatus.Count > 0 Then
                    Dim actualField = docEstatus(0)
                    actualField.HelpId = hlpEstatus
                    actualField.Save()
                End If

                ' Tipos de Descuento
                Dim _bal1 As New CLS_TipoDescuentoBAL
                ' The discount-type help from CLS_TipoDescuentoBAL is the last link made; every
                ' block before it has already been saved if this one fails.
                Dim helpTipoDesc As Integer = _bal1.GetHelp_TipoDescuento
                Dim colTipoDesc = CLS_Template_Fields.FindBy(New CLS_Template_Fields() With {
                                                             .FieldName = "TipoDescuento",
                                                             .SectionType = SectionType.Encabezado,
                                                             .TemplateId = BookInfo.TemplateId})
                If colTipoDesc IsNot Nothing AndAlso colTipoDesc.Count > 0 Then
                    Dim _item As CLS_Template_Fields = colTipoDesc(0)
                    _item.HelpId = helpTipoDesc
                    _item.Save()
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Replaces the book's Report1 with the id of report "inv_EntradasySalidasID" as text (id
        ''' 15 becomes "15") and saves the book. The book must exist, because BookInfo is used
        ''' directly.
        ''' </summary>
        Public Sub InsertarReporteDocumentoGeneral()
            Dim bookbal As New CLS_Book
            Dim BookInfo As CLS_BookInfo = bookbal.GetBook(BookName)
            Dim reportbal As New CLS_ReportBAL
            BookInfo.Report1 = CStr(reportbal.GetId("inv_EntradasySalidasID"))
            bookbal.Save(BookInfo)
        End Sub
        ''' <summary>
        ''' Binds the supplier and department header fields to their source tables. ClaveProveedor
        ''' is bound to RFC and ClaveDepartamen to Clave, both marked as key fields. The name fields
        ''' are bound to RazonSocial and Descripcion and are not key fields. Any field not found in
        ''' the stored template is left untouched.
        ''' </summary>
        Public Sub ImportDocumentoGeneral()
            Dim bookbal As New CLS_Book
            Dim BookInfo As CLS_BookInfo = bookbal.GetBook(BookName)
            Dim m_DepartamentoBAL As New CLS_DepartamentoBAL
            Dim m_ProveedorBAL As New CLS_SupplierBAL

            Try
                Dim _field As New CLS_Template_Fields
                _field.FieldName = "ClaveProveedor"
                _field.SectionType = SectionType.Encabezado
                _field.TemplateId = BookInfo.TemplateId
                Dim _coll As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_field)

                If _coll IsNot Nothing AndAlso _coll.Count > 0 Then
                    _field = _coll(0)
                    ' The binding table id comes from CLS_SupplierBAL for the RFC column, using
                    ' the field's stored description as the header. The supplier key field
                    ' therefore holds the RFC.
                    _field.BindingTable = m_ProveedorBAL.GetBinding("RFC", _field.Description)
                    _field.BindingField = "RFC"
                    _field.isKeyField = True
                    _field.Save()
                End If

                '=========================================
                Dim _field1 As New CLS_Template_Fields
                _field1.FieldName = "NombreProveedor"
                _field1.SectionType = SectionType.Encabezado
                _field1.TemplateId = BookInfo.TemplateId
                Dim _coll1 As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_field1)

                If _coll1 IsNot Nothing AndAlso _coll1.Count > 0 Then
                    _field1 = _coll1(0)
                    ' NombreProveedor is bound to RazonSocial and is not a key field; together
                    ' with its read-only flag, this makes it a display of the chosen supplier.
                    _field1.BindingTable = m_ProveedorBAL.GetBinding("RazonSocial", _field1.Description)
                    _field1.BindingField = "RazonSocial"
                    _field1.isKeyField = False
                    _field1.Save()
                End If

                '=============================================================


                Dim _field2 As New CLS_Template_Fields
                _field2.FieldName = "ClaveDepartamen"
                _field2.SectionType = SectionType.Encabezado
                _field2.TemplateId = BookInfo.TemplateId
                Dim _coll2 As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_field2)

                If _coll2 IsNot Nothing AndAlso _coll2.Count > 0 Then
                    _field2 = _coll2(0)
                    ' The department pair follows the same pattern through CLS_DepartamentoBAL:
                    ' Clave is the key and Descripcion the displayed name.
                    _field2.BindingTable = m_DepartamentoBAL.GetBinding("Clave", _field2.Description)
                    _field2.BindingField = "Clave"
                    _field2.isKeyField = True
                    _field2.Save()
                End If

                '=============================================================

                Dim _field3 As New CLS_Template_Fields
                _field3.FieldName = "NombreDepartame"
                _field3.SectionType = SectionType.Encabezado
                _field3.TemplateId = BookInfo.TemplateId
                Dim _coll3 As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_field3)

                If _coll3 IsNot Nothing AndAlso _coll3.Count > 0 Then
                    _field3 = _coll3(0)
                    _field3.BindingTable = m_DepartamentoBAL.GetBinding("Descripcion", _field3.Description)
                    _field3.BindingField = "Descripcion"
                    _field3.isKeyField = False
                    _field3.Save()
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Returns the id of the filter that restricts a view to one TipodeDocumento, creating the
        ''' filter on first use. The view's template id is resolved from its name. If no template
        ''' matches, the description and the saved filter carry whatever Id CLS_Template reports for
        ''' a missing name.
        ''' </summary>
        Public Function GetFilter_TipoDocumento(ViewName As String, TipoDoc As String) As Integer
            Try
                Dim TemplateId As Integer = New CLS_Template(ViewName).Id
                Dim _Filter As New CLS_TemplateFilters
                Dim FilterId As Integer
                ' The description is the lookup key. For type "3" and template 57 it is "Solo
                ' Documentos Tipo: 3 Book: 57", and a change to this format would make later calls
                ' miss filters saved under the old text.
                _Filter.FilterDescription = "Solo Documentos Tipo: " & TipoDoc & " Book: " & TemplateId.ToString
                Dim _FilterArr As List(Of CLS_TemplateFilters) = CLS_TemplateFilters.FindBy(_Filter)
                If _FilterArr IsNot Nothing AndAlso _FilterArr.Count > 0 Then
                    FilterId = _FilterArr(0).FilterId
                Else
                    _Filter.TemplateId = TemplateId
                    ' For type "3" the selection text is "[TipodeDocumento] = 3". The matching
                    ' detail row compares header field TipodeDocumento with "=" against default
                    ' value 3 through variable @ftro1.
                    _Filter.FilterSelection = "[TipodeDocumento] = " & TipoDoc
                    Dim _FilterDetail As New CLS_TemplateFilters_Detail
                    _FilterDetail.VariableName = "@ftro1"
                    _FilterDetail.Concatena = "Y"
                    _FilterDetail.FieldName = "TipodeDocumento"
                    _FilterDetail.FieldDescription = "TipodeDocumento"
                    _FilterDetail.FieldBookType = "NUMERO"
                    _FilterDetail.SectionType = "E"
                    _FilterDetail.Operator = "="
                    _FilterDetail.DefValue = TipoDoc
                    _Filter.FilterCollection = New List(Of CLS_TemplateFilters_Detail)
                    _Filter.FilterCollection.Add(_FilterDetail)
                    ' Save returns the new filter's id, which GetOrCreateSubset stores as the
                    ' subset's FilterId.
                    FilterId = _Filter.Save()
                End If
                Return FilterId
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Saves the view for one movement type and returns its id. The view takes the book
        ''' template's current fields, then hides, moves or relabels some of them and sets the
        ''' TipodeDocumento default. When a template with the view's name already exists, its Id is
        ''' set on the view before saving, so the save targets that record.
        ''' </summary>
        Public Function GetOrCreateView(ViewName As String) As Integer
            Try
                Dim _view As New CLS_View
                Dim BookInfo As CLS_BookInfo = New CLS_Book().GetBook(BookName)
                Dim _temp As New CLS_Template(BookInfo.TemplateId)
                Dim _Template1 As New CLS_Template(ViewName)

                _view.Description = ViewName
                ' The fields are read from the book template on every call. Changes made to the
                ' book layout therefore reach the view the next time this method runs.
                _view.Fields = _temp.Fields
                _view.BookId = BookInfo.Id
                _view.ParentTemplate = BookInfo.TemplateId
                _view.Version = TemplateVersion
                If _Template1 IsNot Nothing And _Template1.Id > 0 Then
                    _view.Id = _Template1.Id
                End If

                ' These are the fields that the movement cases change. The names must match
                ' GetTemplateFieldCollection exactly, including the shortened department and entry
                ' names.
                Dim Prov As CLS_Template_Fields = _view.Fields.GetField("ClaveProveedor", SectionType.Encabezado)
                Dim NombreProveedor As CLS_Template_Fields = _view.Fields.GetField("NombreProveedor", SectionType.Encabezado)
                Dim ClaveDepartamen As CLS_Template_Fields = _view.Fields.GetField("ClaveDepartamen", SectionType.Encabezado)
                Dim NombreDepartame As CLS_Template_Fields = _view.Fields.GetField("NombreDepartame", SectionType.Encabezado)
                Dim DocDevolucion As CLS_Template_Fields = _view.Fields.GetField("DocDevolucion", SectionType.Encabezado)
                Dim DocumentoEntrad As CLS_Template_Fields = _view.Fields.GetField("DocumentoEntrad", SectionType.Encabezado)
                Dim OrdendeCompra As CLS_Template_Fields = _view.Fields.GetField("OrdendeCompra", SectionType.Encabezado)
                Dim Factura As CLS_Template_Fields = _view.Fields.GetField("Factura", SectionType.Encabezado)
                Dim TipoDoc As CLS_Template_Fields = _view.Fields.GetField("TipodeDocumento", SectionType.Encabezado)
                Dim Almacen As CLS_Template_Fields = _view.Fields.GetField("Almacen", SectionType.Encabezado)
                Dim TipoIva As CLS_Template_Fields = _view.Fields.GetField("TipodeIVA", SectionType.Encabezado)
                Dim TipoDesc As CLS_Template_Fields = _view.Fields.GetField("TipoDescuento", SectionType.Encabezado)
                Dim Descuento As CLS_Template_Fields = _view.Fields.GetField("Descuento", SectionType.Encabezado)
                Dim RFCCLiente As CLS_Template_Fields = _view.Fields.GetField("RFCCliente", SectionType.Encabezado)
                Dim RSCLiente As CLS_Template_Fields = _view.Fields.GetField("RSCliente", SectionType.Encabezado)

                ' A name that matches none of the constants still saves a view, keeping the book
                ' template's layout and its TipodeDocumento default.
                Select Case ViewName
                    Case ViewNameEC
                        ' ENTRADA POR COMPRA is the supplier purchase form. It hides the
                        ' department, return, entry and warehouse fields, drops the department
                        ' requirement, and sets type 1.
                        ClaveDepartamen.Hide = True
                        NombreDepartame.Hide = True
                        DocDevolucion.Hide = True
                        DocumentoEntrad.Hide = True
                        Almacen.Hide = True
                        ClaveDepartamen.isMandatory = False
                        NombreDepartame.isMandatory = False
                        TipoDoc.DefaultValue = "1"
                    Case ViewNameSD
                        Prov.Hide = True
                        NombreProveedor.Hide = True
                        DocDevolucion.Hide = True
                        DocumentoEntrad.Hide = True
                        OrdendeCompra.Hide = True
                        Factura.Hide = True
                        Almacen.Hide = True
                        TipoIva.Hide = True
                        TipoDesc.Hide = True
                        Descuento.Hide = True
                        Prov.isMandatory = False
                        NombreProveedor.isMandatory = False
                        ' The department pair moves to X 13, the column where the now-hidden
                        ' supplier pair sat. Clave stays at Y 13 and the name at Y 34.
                        ClaveDepartamen.Coord_X = Prov.Coord_X
                        NombreDepartame.Coord_X = NombreProveedor.Coord_X
                        TipoDoc.DefaultValue = "2"
                    Case ViewNameDP
                        ClaveDepartamen.Hide = True
                        NombreDepartame.Hide = True
                        DocDevolucion.Hide = True
                        TipoIva.Hide = True
                        TipoDesc.Hide = True
                        Descuento.Hide = True
                        OrdendeCompra.Hide = False
                        Factura.Hide = False
                        Almacen.Hide = True
                        ClaveDepartamen.isMandatory = False
                        NombreDepartame.isMandatory = False
                        Prov.Read_Only = True
                        OrdendeCompra.Read_Only = True
                        Factura.Read_Only = True
                        ' The steps must run in this order, because DocumentoEntrad copies Prov's
                        ' Y before Prov moves. The result is DocumentoEntrad 11, ClaveProveedor
                        ' 32, NombreProveedor 53, Factura 74 and OrdendeCompra 95. The supplier,
                        ' factura and order fields also become read-only in this view.
                        DocumentoEntrad.TabIndex = 1
                        DocumentoEntrad.Coord_Y = Prov.Coord_Y
                        Prov.Coord_Y = DocumentoEntrad.Coord_Y + 21
                        NombreProveedor.Coord_Y = Prov.Coord_Y + 21
                        Factura.Coord_Y = NombreProveedor.Coord_Y + 21
                        OrdendeCompra.Coord_Y = Factura.Coord_Y + 21
                        TipoDoc.DefaultValue = "3"
                    Case ViewNameDD
                        Prov.Hide = True
                        NombreProveedor.Hide = True
                        DocumentoEntrad.Hide = True
                        OrdendeCompra.Hide = True
                        Factura.Hide = True
                        Almacen.Hide = True
                        Prov.isMandatory = False
                        NombreProveedor.isMandatory = False
                        ClaveDepartamen.Read_Only = True
                        ' As in the previous case, DocDevolucion takes ClaveDepartamen's Y before
                        ' that field moves. The result is DocDevolucion 13, ClaveDepartamen 34 and
                        ' NombreDepartame 55. The pair is then moved to X 13, and ClaveDepartamen
                        ' becomes read-only.
                        DocDevolucion.TabIndex = 1
                        DocDevolucion.Coord_Y = ClaveDepartamen.Coord_Y
                        ClaveDepartamen.Coord_Y = DocDevolucion.Coord_Y + 21
                        NombreDepartame.Coord_Y = ClaveDepartamen.Coord_Y + 21
                        ClaveDepartamen.Coord_X = Prov.Coord_X
                        NombreDepartame.Coord_X = NombreProveedor.Coord_X
                        TipoDoc.DefaultValue = "4"
                    Case ViewNameEE
                        ' ENTRADA DIRECTA hides only the return, entry and warehouse fields. The
                        ' supplier, department and tax fields stay visible and keep their base
                        ' mandatory flags.
                        DocDevolucion.Hide = True
                        DocumentoEntrad.Hide = True
                        Almacen.Hide = True
                        TipoDoc.DefaultValue = "5"
                    Case ViewNameSS
                        DocDevolucion.Hide = True
                        DocumentoEntrad.Hide = True
                        Almacen.Hide = True
                        TipoIva.Hide = True
                        TipoDesc.Hide = True
                        Descuento.Hide = True
                        TipoDoc.DefaultValue = "6"
                    Case ViewNameFA
                        ' FACTURA keeps the return and entry fields visible and hides the
                        ' warehouse and the three tax and discount inputs.
                        TipoDoc.DefaultValue = "7"
                        Almacen.Hide = True
                        TipoIva.Hide = True
                        TipoDesc.Hide = True
                        Descuento.Hide = True
                    Case ViewNameSV
                        TipoDoc.DefaultValue = "8"
                        TipoIva.Hide = True
                        TipoDesc.Hide = True
                        Descuento.Hide = True
                        Prov.Hide = True
                        NombreProveedor.Hide = True
                        Prov.isMandatory = False
                        NombreProveedor.isMandatory = False
                        ' SALIDA VENTA swaps the supplier pair for the customer pair, which
                        ' already occupies the same coordinates, and makes the customer fields
                        ' mandatory.
                        RFCCLiente.Hide = False
                        RSCLiente.Hide = False
                        RFCCLiente.isMandatory = True
                        RSCLiente.isMandatory = True
                    Case ViewNameAS
                        Almacen.Hide = True
                        Prov.Hide = True
                        NombreProveedor.Hide = True
                        Prov.isMandatory = False
                        NombreProveedor.isMandatory = False
                        TipoIva.Hide = True
                        TipoDesc.Hide = True
                        Descuento.Hide = True
                        ' Same relocation as SALIDA A DEPARTAMENTO: with the supplier hidden, the
                        ' department pair moves to X 13.
                        ClaveDepartamen.Coord_X = Prov.Coord_X
                        NombreDepartame.Coord_X = NombreProveedor.Coord_X
                        TipoDoc.DefaultValue = "9"
                    Case ViewNameAE
                        Almacen.Hide = True
                        TipoDoc.DefaultValue = "10"
                    Case ViewNameET
                        TipoDoc.DefaultValue = "11"
                    Case ViewNameST
                        TipoDoc.DefaultValue = "12"
                        TipoIva.Hide = True
                        TipoDesc.Hide = True
                        Descuento.Hide = True
                End Select
                ' Returns the id from the view's Save. GetOrCreateSubset later finds the same view
                ' by name through CLS_Template.
                Return _view.Save
            Catch ex As Exception
                ' The exception is rethrown with a method-name prefix, and the original is kept as
                ' InnerException.
                Throw New Exception(String.Format("CLS_DocumentoGeneralBAL.GetOrCreateViewEC: {0}", ex.Message), ex)
            End Try
        End Function
        ''' <summary>
        ''' Returns the subset coded "SubSet-" plus the view name, creating it when missing. It is
        ''' sourced from the view, and the view's template must already exist. If that template's id
        ''' is not above 0, nothing is saved and Nothing is returned.
        ''' </summary>
        Public Function GetOrCreateSubset(ViewName As String) As CLS_SubsetInfo
            Dim m_SubsetInfo As CLS_SubsetInfo = Nothing
            Dim _subSet As New CLS_SubSet
            Dim m_Subset1Info As CLS_SubsetInfo = _subSet.GetSubSetConfiguration("SubSet-" & ViewName)
            Dim _Obj As New CLS_DocumentoGeneralBAL
            If m_Subset1Info IsNot Nothing Then
                m_SubsetInfo = m_Subset1Info
            Else
                Dim _bookid As Integer = New CLS_Template(ViewName).Id
                If _bookid > 0 Then
                    m_SubsetInfo = New CLS_SubsetInfo
                    With m_SubsetInfo
                        .Code = "SubSet-" & ViewName
                        .SourceType = CLS_SubsetInfo.eSubSetSourceType.View
                        .SourceId = _bookid
                        .Title = ViewName
                        .DisplayEmailButton = False
                        .DisplayExcelButton = True
                        .DisplayPreviewButton = True
                        .AllowNew = True
                        .AllowEdit = True
                        .ReadOnly = False
                        ' The filter number for each view matches the default set in
                        ' GetOrCreateView, from 1 for ENTRADA POR COMPRA to 12 for SALIDA POR
                        ' TRASPASO. SALIDA DIRECTA and the adjustment and transfer views become
                        ' read-only with AllowNew off, so those documents can be listed but not
                        ' created here.
                        Select Case ViewName
                            Case ViewNameEC
                                .FilterId = GetFilter_TipoDocumento(ViewName, "1")
                            Case ViewNameSD
                                .FilterId = GetFilter_TipoDocumento(ViewName, "2")
                            Case ViewNameDP
                                .FilterId = GetFilter_TipoDocumento(ViewName, "3")
                            Case ViewNameDD
                                .FilterId = GetFilter_TipoDocumento(ViewName, "4")
                            Case ViewNameEE
                                .FilterId = GetFilter_TipoDocumento(ViewName, "5")
                            Case ViewNameSS
                                .AllowNew = False
                                .ReadOnly = True
                                .FilterId = GetFilter_TipoDocumento(ViewName, "6")
                            Case ViewNameFA
                                .FilterId = GetFilter_TipoDocumento(ViewName, "7")
                            Case ViewNameSV
                                .FilterId = GetFilter_TipoDocumento(ViewName, "8")
                            Case ViewNameAS
                                .FilterId = GetFilter_TipoDocumento(ViewName, "9")
                                .AllowNew = False
                                .ReadOnly = True
                            Case ViewNameAE
                                .FilterId = GetFilter_TipoDocumento(ViewName, "10")
                                .AllowNew = False
                                .ReadOnly = True
                            Case ViewNameET
                                .FilterId = GetFilter_TipoDocumento(ViewName, "11")
                                .AllowNew = False
                                .ReadOnly = True
                            Case ViewNameST
                                .FilterId = GetFilter_TipoDocumento(ViewName, "12")
                                .AllowNew = False
                                .ReadOnly = True
                        End Select
                    End With

                    ' Stores the saved id back, as GetOrCreateDefaultSubset does, before returning
                    ' the new subset.
                    m_SubsetInfo.Id = _subSet.Save(m_SubsetInfo)
                    Return m_SubsetInfo
                End If


            End If

            Return m_SubsetInfo
        End Function
#End Region
#Region "BINDING"
        ''' <summary>
        ''' Returns the article help id, creating a five-column help (code, description, theoretical
        ''' stock, minimum, maximum) on first use. The help is found by the description
        ''' "AYUDA-INV_Articulos" only. If the eProduct book is missing or has Id 0 or less, the
        ''' method returns 0 and writes nothing.
        ''' </summary>
        Public Function GetHelp_Articulo() As Integer
            Try
                Dim BookInfo As CLS_BookInfo = New CLS_Book().GetBook("eProduct")
                Dim HELPID As Integer
                If BookInfo Is Nothing OrElse BookInfo.Id <= 0 Then Return 0
                Dim TabEstInfo As New CLS_TabEstInfo
                Dim m_HelpBAL As New CLS_HELP
                TabEstInfo.Description = "AYUDA-INV_Articulos"
                Dim resArr As List(Of CLS_TabEstInfo) = m_HelpBAL.FindBy(TabEstInfo)
                If resArr IsNot Nothing AndAlso resArr.Count > 0 Then
                    HELPID = resArr(0).Id
                Else
                    TabEstInfo.Field1 = "Clave"
                    TabEstInfo.Field2 = "Descripcion"
                    TabEstInfo.Field3 = "Exis_TeorU"
                    TabEstInfo.Field4 = "CantidadMinima"
                    TabEstInfo.Field5 = "CantidadMaxima"
                    TabEstInfo.Header1 = "Clave"
                    TabEstInfo.Header2 = "Descripcion"
                    TabEstInfo.Header3 = "Exis_TeorU"
                    TabEstInfo.Header4 = "CantidadMinima"
                    TabEstInfo.Header5 = "CantidadMaxima"
                    TabEstInfo.TableName = BookInfo.HeaderTableName
                    TabEstInfo.Code = "AF4-" & BookInfo.Id.ToString
                    TabEstInfo.Status = CLS_TabEstInfo.eStatus.Activo
                    HELPID = m_HelpBAL.Save(TabEstInfo)
                End If
                Return HELPID
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Returns the id of the binding record for one article column, inserting it when missing.
        ''' If the eProduct block id is 0 or less, it returns 0, which callers then store as the
        ''' field's BindingTable.
        ''' </summary>
        Public Function GetBinding_Articulo(FieldName As String, FieldDescription As String) As Integer
            Dim ENC As New CLS_TabEstInfo
            Dim TabEstArr As List(Of CLS_TabEstInfo)
            Dim _Dal As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TAB_EST
            Try
                Dim BookId As Integer = New CLS_Conf_Bloq().GetBookId("eProduct")
                If BookId > 0 Then
                    Dim MaestraBal As New CLS_MAESTRA
                    ' The code combines the eProduct book id and the column. For book 12 and
                    ' "Clave" it is "12-Clave", so each bound column gets its own record.
                    ENC.Code = String.Format("{0}-{1}", BookId, FieldName)
                    ENC.Description = "Binding-INV_Articulos"
                    ENC.TableName = MaestraBal.GetHeaderTableName("eProduct")
                    ENC.Field1 = FieldName
                    ENC.Header1 = FieldDescription
                    ' The search uses every property set above, including the header text. The
                    ' same column bound with a different description therefore does not match, and
                    ' a new record is inserted.
                    TabEstArr = _Dal.FindBy(ENC)
                    If TabEstArr IsNot Nothing AndAlso TabEstArr.Count > 0 Then
                        Return TabEstArr(0).Id
                    Else
                        Return _Dal.Insert(ENC)
                    End If
                Else
                    Return 0
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region
#Region "SCRIPTS"
        ''' <summary>
        ''' The four script methods share one pattern: each creates a new DAL, runs one existence or
        ''' relation script, and on failure logs and rethrows a message prefixed with its own method
        ''' name. The original exception is not kept.
        ''' </summary>
        Public Sub ExecuteScript_AfectaExistencia_DELETE()
            Try
                Dim dao As New CLS_DocumentoGeneralDAL
                dao.ExecuteScript_AfectaExistencia_DELETE()
            Catch ex As Exception
                Dim exMessage As String = String.Format("CLS_DocumentoGeneralBAL.ExecuteScript_AfectaExistencia_DELETE: {0}", ex.Message)
                Console.WriteLine(exMessage)
                Throw New Exception(exMessage)
            End Try
        End Sub
        Public Sub ExecuteScript_AfectaExistencia_INSERT()
            Try
                Dim dao As New CLS_DocumentoGeneralDAL
                dao.ExecuteScript_AfectaExistencia_INSERT()
            Catch ex As Exception
                Dim exMessage As String = String.Format("CLS_DocumentoGeneralBAL.ExecuteScript_AfectaExistencia_INSERT: {0}", ex.Message)
                Console.WriteLine(exMessage)
                Throw New Exception(exMessage)
            End Try
        End Sub
        Public Sub ExecuteScript_AfectaExistencia_UPDATE()
            Try
                Dim dao As New CLS_DocumentoGeneralDAL
                dao.ExecuteScript_AfectaExistencia_UPDATE()
            Catch ex As Exception
                Dim exMessage As String = String.Format("CLS_DocumentoGeneralBAL.ExecuteScript_AfectaExistencia_UPDATE: {0}", ex.Message)
                Console.WriteLine(exMessage)
                Throw New Exception(exMessage)
            End Try
        End Sub
        Public Sub ExecuteScript_AfectaRelacion_UPDATE()
            Try
                Dim dao As New CLS_DocumentoGeneralDAL
                dao.ExecuteScript_AfectaRelacion_UPDATE()
            Catch ex As Exception
                Dim exMessage As String = String.Format("CLS_DocumentoGeneralBAL.ExecuteScript_AfectaRelacion_UPDATE: {0}", ex.Message)
                Console.WriteLine(exMessage)
                Throw New Exception(exMessage)
            End Try
        End Sub
#End Region
    End Class

End Namespace

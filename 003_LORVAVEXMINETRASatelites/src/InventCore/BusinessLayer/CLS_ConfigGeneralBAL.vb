' Defines the inventory general-configuration book for the eBOOK framework and the setup work
' around it. GetBookStructure wraps the field list from GetTemplateFieldCollection (header fields
' with position, type, length, tab order and some lookup help ids) in a book structure. Save and
' GetEntityObject pass the configuration entity to and from the data-layer object made in the
' constructor. AyudaConfigGeneral and ImportConfigGeneral reopen the stored template fields of the
' book named BookName, matching on field name, section "E" and the book's TemplateId, then set
' help ids or binding columns and save each field. InsertaRegistrosDefault seeds a default
' configuration row and registers special events on other books, and GetOrCreateDefaultSubset
' finds or creates the subset for this book.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK

Namespace InventCore.BusinessLayer

    ''' <summary>
    ''' Each instance owns one data-layer object, created in the constructor, and only Save and the
    ''' two GetEntityObject overloads use it; every other method works through eBOOK classes and
    ''' other business objects that it creates locally.
    ''' </summary>
    Public Class CLS_ConfigGeneralBAL

#Region "Propiedades"
        'nombre del libro
        Public Const BookName As String = "INV_Config_General"
        Public Const BindingName As String = "Binding-INV_Config_General"

        ''' <summary>
        ''' Nombre del Subset
        ''' </summary>
        ''' <remarks></remarks>
        Public Const SubSetName As String = "SubSet-INV_Config_General"

        ''' <summary>
        ''' Set only in the constructor and never replaced, so each method call on this instance
        ''' works through the same data-layer object.
        ''' </summary>
        Private m_EntityObjectDAL As DataLayer.CLS_ConfigGeneralDAL

#End Region

#Region "Constructor"
        Public Sub New()
            ' Created eagerly, so the data-layer object exists even when the caller only needs
            ' GetBookStructure or the setup routines.
            m_EntityObjectDAL = New DataLayer.CLS_ConfigGeneralDAL()

        End Sub
#End Region

#Region "Métodos"

        Public Const TemplateVersion As String = "4.0.8.9"

        ''' <summary>
        ''' Regresa la coleccion de campos del libro
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetTemplateFieldCollection() As eBOOK.BusinessLayer.CLS_Template_Field_Collection


            ' Fields are added in screen order, not tab order: for example ID_EDI (TabIndex 85) is
            ' added before ID_SC (65), so anything that needs tab order must sort on TabIndex
            ' rather than rely on the collection's order. Every field here has SectionType "E",
            ' the same section the setup routines later search in.
            Dim loFieldCol As New eBOOK.BusinessLayer.CLS_Template_Field_Collection()
            Dim loNewField As eBOOK.BusinessLayer.CLS_Template_Fields

            ' Looks up the help record described as "AYUDA-eCuentas(Nivel8)" once, and reuses it
            ' for the five accounting fields from CCtIvaAcre to CCRetISRxArr. If the search
            ' returns Nothing or an empty list, those fields are added without a HelpId.
            Dim oBAL As New eBook.BusinessLayer.CLS_HELP
            Dim olist As List(Of eBook.EntityObjects.CLS_TabEstInfo)
            Dim oEntity As New eBook.EntityObjects.CLS_TabEstInfo

            oEntity.Description = "AYUDA-eCuentas(Nivel8)"
            olist = oBAL.FindBy(oEntity)

            loNewField = New eBook.BusinessLayer.CLS_Template_Fields

            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            ' In this collection only NomEmpresa sets BaseField.
            loNewField.BaseField = 1     'NomEmpresa
            loNewField.Coord_X = 37
            loNewField.Coord_Y = 8
            loNewField.Description = "Nombre de la Empresa"
            loNewField.FieldName = "NomEmpresa"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Length = 100
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 5
            loNewField.Width = 300
            loFieldCol.Add(loNewField)

            ' PorcTolerancia is the only NUMERO field, one of the few fields that are not
            ' mandatory, and the only field with a non-empty Letter ("A"). InsertaRegistrosDefault
            ' seeds it with the string "20".
            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 27
            loNewField.Coord_Y = 29
            loNewField.Description = "Porcentaje de Tolerancia"
            loNewField.FieldName = "PorcTolerancia"
            loNewField.FieldType = "NUMERO"

            loNewField.Hide = False
            loNewField.isMandatory = False
            loNewField.Length = 50
            loNewField.Letter = "A"
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 10
            loNewField.Width = 112
            loFieldCol.Add(loNewField)

            ' ProvAjuste and NombreProveedor form a key/description pair on the same row (Y 50 and
            ' 51). ImportConfigGeneral later binds ProvAjuste to the supplier RFC column as a key
            ' field, and NombreProveedor to NombreComercial as a non-key field.
            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 8
            loNewField.Coord_Y = 50
            loNewField.Description = "Clave de Proveedor Ajustes"
            loNewField.FieldName = "ProvAjuste"
            loNewField.FieldType = "TEXTO"

            'CAMPO:1 - LLAVE
            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 15
            loNewField.Width = 112
            loFieldCol.Add(loNewField)

            ' This description field is read-only, 250 long and 400 wide, so the user never types
            ' it. Its value comes from the binding that ImportConfigGeneral sets on it, which
            ' pairs it with the ProvAjuste key.
            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 307
            loNewField.Coord_Y = 51
            loNewField.Description = "Nombre Proveedor"
            loNewField.FieldName = "NombreProveedor"
            loNewField.FieldType = "TEXTO"

            'CAMPO:2 - Descripcion
            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Length = 250
            loNewField.Letter = ""
            loNewField.Read_Only = True
            loNewField.SectionType = "E"
            loNewField.TabIndex = 20
            loNewField.Width = 400
            loFieldCol.Add(loNewField)


            '--------------------------------------------------------
            'SECCION INVENTARIOS
            '--------------------------------------------------------
            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            ' DeptoAjustes and NombreDepto repeat the key/description pattern for departments.
            ' AyudaConfigGeneral attaches the department help to DeptoAjustes, and
            ' ImportConfigGeneral binds the pair to Clave and Descripcion.
            loNewField.Coord_X = 51
            loNewField.Coord_Y = 71
            loNewField.Description = "Clave Depto Ajustes"
            loNewField.FieldName = "DeptoAjustes"
            loNewField.FieldType = "TEXTO"

            'CAMPO:1 - LLAVE
            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 25
            loNewField.Width = 112
            loFieldCol.Add(loNewField)

            ' This field is read-only like the other description fields and sits at X 307, lined
            ' up with its key on the same row.
            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 307
            loNewField.Coord_Y = 72
            loNewField.Description = "Nombre Depto"
            loNewField.FieldName = "NombreDepto"
            loNewField.FieldType = "TEXTO"

            'CAMPO:2 - Descripcion
            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Length = 250
            loNewField.Letter = ""
            loNewField.Read_Only = True
            loNewField.SectionType = "E"
            loNewField.TabIndex = 30
            loNewField.Width = 400
            loFieldCol.Add(loNewField)


            ' TipoAlmacen and NombreAlmacen pair up for warehouse types. The help id and the
            ' Clave/Descripcion bindings are set later by AyudaConfigGeneral and
            ' ImportConfigGeneral.
            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 49
            loNewField.Coord_Y = 92
            loNewField.Description = "Tipo Almacén"
            loNewField.FieldName = "TipoAlmacen"
            loNewField.FieldType = "TEXTO"

            'CAMPO:1 - LLAVE
            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 35
            loNewField.Width = 112
            loFieldCol.Add(loNewField)

            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 307
            loNewField.Coord_Y = 93
            loNewField.Description = "Nombre Almacen"
            loNewField.FieldName = "NombreAlmacen"
            loNewField.FieldType = "TEXTO"

            'CAMPO:2 - Descripcion
            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Length = 250
            loNewField.Letter = ""
            loNewField.Read_Only = True
            loNewField.SectionType = "E"
            loNewField.TabIndex = 40
            loNewField.Width = 400
            loFieldCol.Add(loNewField)

            ' The document-type fields form two columns: entries at X of about 35 to 48 and exits
            ' at X of about 302 to 311, with rows at Y 121 to 207. AyudaConfigGeneral gives one
            ' document-type help id to ID_EC, ID_ED, ID_EA, ID_SC, ID_SD, ID_SA and ID_ST. ID_ET
            ' and ID_EDI are not in that list.
            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 48
            loNewField.Coord_Y = 121
            loNewField.Description = "Entrada por Compra"
            loNewField.FieldName = "ID_EC"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 45
            loNewField.Width = 112
            loFieldCol.Add(loNewField)

            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 35
            loNewField.Coord_Y = 143
            loNewField.Description = "Entrada por Devolución"
            loNewField.FieldName = "ID_ED"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 50
            loNewField.Width = 112
            loFieldCol.Add(loNewField)

            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 48
            loNewField.Coord_Y = 165
            loNewField.Description = "Entrada por Ajuste"
            loNewField.FieldName = "ID_EA"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 55
            loNewField.Width = 112
            loFieldCol.Add(loNewField)

            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 48
            loNewField.Coord_Y = 186
            loNewField.Description = "Entrada por Traspaso"
            loNewField.FieldName = "ID_ET"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 60
            loNewField.Width = 112
            loFieldCol.Add(loNewField)

            ' TabIndex 85 places this field after ID_ST (80) in tab order, although it is added
            ' before every exit field.
            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 48
            loNewField.Coord_Y = 207
            loNewField.Description = "Entrada Directa"
            loNewField.FieldName = "ID_EDI"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 85
            loNewField.Width = 112
            loFieldCol.Add(loNewField)

            ' The exit column starts here. Its TabIndex values 65 to 80 sit between ID_ET (60) and
            ' ID_EDI (85).
            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 306
            loNewField.Coord_Y = 123
            loNewField.Description = "Salida por Consumo"
            loNewField.FieldName = "ID_SC"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 65
            loNewField.Width = 112
            loFieldCol.Add(loNewField)

            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 302
            loNewField.Coord_Y = 144
            loNewField.Description = "Salida por Devolución"
            loNewField.FieldName = "ID_SD"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 70
            loNewField.Width = 112
            loFieldCol.Add(loNewField)

            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 306
            loNewField.Coord_Y = 165
            loNewField.Description = "Salida por Ajuste"
            loNewField.FieldName = "ID_SA"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 75
            loNewField.Width = 112
            loFieldCol.Add(loNewField)

            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 311
            loNewField.Coord_Y = 186
            loNewField.Description = "Salida por Traspaso"
            loNewField.FieldName = "ID_ST"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 80
            loNewField.Width = 112
            loFieldCol.Add(loNewField)

            ' The date field is placed far to the right (X 861) and is read-only. No Length or
            ' Letter is set, so those keep whatever defaults CLS_Template_Fields gives them.
            ' InsertaRegistrosDefault fills it with the current date and time when it seeds the
            ' row.
            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 861
            loNewField.Coord_Y = 6
            loNewField.Description = "Fecha Sistema"
            loNewField.FieldName = "fhaSistema"
            loNewField.FieldType = "FECHA"

            loNewField.Hide = False
            loNewField.isMandatory = True
            loNewField.Read_Only = True
            loNewField.SectionType = "E"
            loNewField.TabIndex = 140
            loNewField.Width = 112
            loFieldCol.Add(loNewField)


            ' The project help id is fetched while the list is built, so building the field list
            ' calls CLS_ProyectosBAL each time. This is the only field that sets ActualizaChecka,
            ' and it is optional.
            Dim ProyBAL As New CLS_ProyectosBAL
            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 861
            loNewField.Coord_Y = 27
            loNewField.Description = "Proyecto Compras"
            loNewField.FieldName = "IdProyectoCompras"
            loNewField.FieldType = "TEXTO"
            loNewField.Hide = False
            loNewField.isMandatory = False
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 145
            loNewField.Width = 112
            loNewField.ActualizaChecka = True
            loNewField.HelpId = ProyBAL.GetHelp_Proyectos
            loFieldCol.Add(loNewField)

            ' From here on, the fields leave isMandatory unset, so they take the
            ' CLS_Template_Fields default.
            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 48
            loNewField.Coord_Y = 228
            loNewField.Description = "Cuenta Iva x Acred."
            loNewField.FieldName = "CCtIvaAcre"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 90
            loNewField.Width = 112

            ' Assigns the help only when the "AYUDA-eCuentas(Nivel8)" lookup found at least one
            ' record, and always takes the first record. An empty result leaves HelpId at its
            ' default instead of failing.
            If olist IsNot Nothing AndAlso olist.Count > 0 Then
                loNewField.HelpId = olist(0).Id
            End If

            loFieldCol.Add(loNewField)

            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 48
            loNewField.Coord_Y = 249
            loNewField.Description = "Cuenta Ret. IVA."
            loNewField.FieldName = "CCRetIVA"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 95
            loNewField.Width = 112

            If olist IsNot Nothing AndAlso olist.Count > 0 Then
                loNewField.HelpId = olist(0).Id
            End If

            loFieldCol.Add(loNewField)

            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 48
            loNewField.Coord_Y = 270
            loNewField.Description = "Cuenta Ret. ISR."
            loNewField.FieldName = "CCRetISR"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 100
            loNewField.Width = 112

            If olist IsNot Nothing AndAlso olist.Count > 0 Then
                loNewField.HelpId = olist(0).Id
            End If

            loFieldCol.Add(loNewField)

            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 48
            loNewField.Coord_Y = 291
            loNewField.Description = "Cuenta Ret. FLETE"
            loNewField.FieldName = "CCRetFlete"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 105
            loNewField.Width = 112

            If olist IsNot Nothing AndAlso olist.Count > 0 Then
                loNewField.HelpId = olist(0).Id
            End If

            loFieldCol.Add(loNewField)

            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 48
            loNewField.Coord_Y = 312
            loNewField.Description = "Cuenta Ret. IVAxArr"
            loNewField.FieldName = "CCRetIVAxArr"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 110
            loNewField.Width = 112

            If olist IsNot Nothing AndAlso olist.Count > 0 Then
                loNewField.HelpId = olist(0).Id
            End If

            loFieldCol.Add(loNewField)

            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 48
            loNewField.Coord_Y = 333
            loNewField.Description = "Cuenta Ret. ISRxArr"
            loNewField.FieldName = "CCRetISRxArr"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 115
            loNewField.Width = 112

            If olist IsNot Nothing AndAlso olist.Count > 0 Then
                loNewField.HelpId = olist(0).Id
            End If

            loFieldCol.Add(loNewField)

            ' CDBalance is the only field typed "CLAVE", and it gets no help from the lookup list
            ' here. AyudaConfigGeneral later gives it the level-8 account help.
            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 48
            loNewField.Coord_Y = 354
            loNewField.Description = "Cuenta de Balance"
            loNewField.FieldName = "CDBalance"
            loNewField.FieldType = "CLAVE"

            loNewField.Hide = False
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 120
            loNewField.Width = 112

            loFieldCol.Add(loNewField)

            ' CCIEPS does not take the lookup help while the list is built. AyudaConfigGeneral
            ' attaches the account help later, and only when the accounting book's header table
            ' name resolves.
            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 48
            loNewField.Coord_Y = 375
            loNewField.Description = "Cuenta Contable IEPS"
            loNewField.FieldName = "CCIEPS"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 125
            loNewField.Width = 112

            loFieldCol.Add(loNewField)


            ' CCTraspaso explicitly sets an empty DefaultValue, unlike the other account fields.
            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 48
            loNewField.Coord_Y = 396
            loNewField.Description = "Cuenta de Traspaso"
            loNewField.FieldName = "CCTraspaso"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 130
            loNewField.Width = 112
            loNewField.DefaultValue = ""
            loFieldCol.Add(loNewField)

            Dim olist1 As List(Of eBook.EntityObjects.CLS_TabEstInfo)
            Dim oEntity1 As New eBook.EntityObjects.CLS_TabEstInfo

            oEntity1.Description = "AYUDA-eDepartamentos"
            olist1 = oBAL.FindBy(oEntity1)

            If olist IsNot Nothing AndAlso olist.Count > 0 Then
                loNewField.HelpId = olist(0).Id
            End If

            ' The yes/no price-cap flag is added last, with DefaultValue "N".
            ' InsertaRegistrosDefault also seeds "N", and AyudaConfigGeneral attaches the yes/no
            ' help to it.
            loNewField = New eBook.BusinessLayer.CLS_Template_Fields
            loNewField.Coord_X = 48
            loNewField.Coord_Y = 417
            loNewField.Description = "¿Tope de Precios?"
            loNewField.FieldName = "TopeDePrecios"
            loNewField.FieldType = "TEXTO"

            loNewField.Hide = False
            loNewField.Length = 50
            loNewField.Letter = ""
            loNewField.Read_Only = False
            loNewField.SectionType = "E"
            loNewField.TabIndex = 135
            loNewField.Width = 112
            loNewField.DefaultValue = "N"

            loFieldCol.Add(loNewField)

            ' The caller receives a new collection on every call. Nothing here is cached, so each
            ' call repeats the help lookups made above.
            Return loFieldCol

        End Function


        ''' <summary>
        ''' Regresa la estructura del libro
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure

            ' Stays Nothing only if an exception occurs, and in that case the Catch rethrows. A
            ' normal return always carries a built structure.
            Dim loBookStructure As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing

            Try
                ' The header and detail table names tell the eBOOK framework where this book's
                ' rows live. BookName ties the structure to the same book that the setup routines
                ' look up by name.
                Dim oBook As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                oBook.Description = "Configuracion General de Inventario"
                oBook.HeaderTableName = "INV_Config_GeneralENC"
                oBook.DetailTableName = "INV_Config_GeneralDET"
                oBook.Name = BookName

                'Recupera la estructura del Libro
                Dim oTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template
                oTemplate.Description = "Configuracion General de Inventario"
                ' The field list is rebuilt here through GetTemplateFieldCollection, so any change
                ' to the field definitions shows up in the next structure built.
                oTemplate.Fields = Me.GetTemplateFieldCollection()

                ' AssemblyName is passed through unchanged. The description string is stored with
                ' the structure, separate from the template description.
                loBookStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, oBook, "Book para la captura de la Configuracion General de Inventarios.", oTemplate)

            Catch ex As Exception
                ' The wrapper adds the method name to the message and keeps the original exception
                ' as InnerException, so the first stack trace is kept.
                Throw New Exception(String.Format("CLS_ConfigGeneralBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try

            Return loBookStructure

        End Function

        ''' <summary>
        ''' Guarda el objeto
        ''' </summary>
        ''' <param name="EntityObject"></param>
        ''' <returns>Regresa 0 si no guardó los datos, en caso contrario, el Id generado</returns>
        ''' <remarks></remarks>
        Public Function Save(ByVal EntityObject As EntityObjects.CLS_ConfigGeneralInfo) As Integer

            ' An Id of 0 means the entity is new. Insert's return value becomes the result, and
            ' the documentation says that value is 0 when nothing was saved. Any other Id means
            ' update, and the same Id is returned. For example, an entity with Id 7 is updated and
            ' Save returns 7.
            Dim loResult As Integer = 0

            Try

                ' A Nothing argument throws inside the Try, so the caller receives it already
                ' rewrapped by the Catch below with the method-name prefix.
                If EntityObject Is Nothing Then
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                Else
                    With EntityObject
                        If .Id = 0 Then
                            'Insertar 
                            loResult = Me.m_EntityObjectDAL.Insert(EntityObject)

                        Else
                            'Actualizar 
                            Me.m_EntityObjectDAL.Update(EntityObject)
                            loResult = .Id
                        End If
                    End With
                End If

                Return loResult

            Catch ex As Exception
                ' The message is written to the console, then thrown as a new Exception that
                ' carries only the text. The original exception is not attached as InnerException,
                ' so its type and stack trace are lost to the caller.
                Dim lsMessage As String = String.Format("CLS_ConfigGeneralBAL.Save: {0}", ex.Message)
                Console.WriteLine(lsMessage)
                Throw New Exception(lsMessage)
            End Try

        End Function

        ''' <summary>
        ''' Recupera un objeto
        ''' </summary>
        ''' <param name="Filtro"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetEntityObject(ByVal Filtro As String) As EntityObjects.CLS_ConfigGeneralInfo
            Try
                ' Filtro is handed to the data layer unchanged. What it must contain, and what
                ' comes back when nothing matches, is decided by CLS_ConfigGeneralDAL.
                Return Me.m_EntityObjectDAL.GetEntityObject(Filtro)
            Catch ex As Exception
                Dim lsMessage As String = String.Format("CLS_ConfigGeneralBAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(lsMessage)
                Throw New Exception(lsMessage)
            End Try
        End Function

        ''' <summary>
        ''' Recupera un objeto
        ''' </summary>
        ''' <param name="Filtro"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetEntityObject(ByVal Filtro As String, ByVal ConnString As String) As EntityObjects.CLS_ConfigGeneralInfo
            Try
                ' Same as the single-argument overload, except the data layer receives an explicit
                ' connection string instead of using its own.
                Return Me.m_EntityObjectDAL.GetEntityObject(Filtro, ConnString)
            Catch ex As Exception
                Dim lsMessage As String = String.Format("CLS_ConfigGeneralBAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(lsMessage)
                Throw New Exception(lsMessage)
            End Try
        End Function

        ''' <summary>
        ''' Run after the book and its template fields exist in storage. Each lookup searches by
        ''' example for FieldName, SectionType "E" and this book's TemplateId. It sets HelpId on the
        ''' first match only and saves it at once, so fields updated before a failure stay saved. A
        ''' field that is not found is skipped without error.
        ''' </summary>
        Public Sub AyudaConfigGeneral()


            ' GetBook runs outside the Try, so a failure here propagates unchanged. Every later
            ' search reads TemplateId from this object, so the book must already be registered
            ' under BookName.
            Dim loBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = _
                New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(BookName)

            Try

                Dim loDeptoBAL As New CLS_DepartamentoBAL
                Dim liDeptoId As Integer


                ' The department help id is fetched once and used only for DeptoAjustes.
                liDeptoId = loDeptoBAL.GetHelp_Departamento

                Dim loColDepto As eBook.BusinessLayer.CLS_Template_Field_Collection
                ' This is a search by example: the new object carries only the matching criteria
                ' and is not saved itself. Only the element at index 0 of the result is changed.
                loColDepto = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
                      {.FieldName = "DeptoAjustes", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loColDepto IsNot Nothing AndAlso loColDepto.Count > 0 Then
                    With loColDepto(0)
                        .HelpId = liDeptoId
                        .Save()
                    End With
                End If

                Dim loTipoAlmacenBAL As New CLS_TipoAlmacenBAL
                Dim liTipoAlmacenId As Integer

                liTipoAlmacenId = loTipoAlmacenBAL.GetHelp_TipoAlmacen

                Dim loColTipoAlmacen As eBook.BusinessLayer.CLS_Template_Field_Collection
                loColTipoAlmacen = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
                      {.FieldName = "TipoAlmacen", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loColTipoAlmacen IsNot Nothing AndAlso loColTipoAlmacen.Count > 0 Then
                    With loColTipoAlmacen(0)
                        .HelpId = liTipoAlmacenId
                        .Save()
                    End With
                End If

                ' One document-type help id is fetched and reused for seven fields. For each
                ' field, FindBy replaces loColTipoDocumento with a fresh result before the
                ' first-match update.
                Dim loTipoDocBAL As New CLS_TipoDocumentoBAL
                Dim liTipoDocumento As Integer

                liTipoDocumento = loTipoDocBAL.GetHelp_TipoDocumento

                Dim loColTipoDocumento As eBook.BusinessLayer.CLS_Template_Field_Collection


                loColTipoDocumento = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
                                   {.FieldName = "ID_EA", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loColTipoDocumento IsNot Nothing AndAlso loColTipoDocumento.Count > 0 Then
                    With loColTipoDocumento(0)
                        .HelpId = liTipoDocumento
                        .Save()
                    End With
                End If


                loColTipoDocumento = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
                                 {.FieldName = "ID_EC", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loColTipoDocumento IsNot Nothing AndAlso loColTipoDocumento.Count > 0 Then
                    With loColTipoDocumento(0)
                        .HelpId = liTipoDocumento
                        .Save()
                    End With
                End If

                loColTipoDocumento = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
                                 {.FieldName = "ID_ED", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loColTipoDocumento IsNot Nothing AndAlso loColTipoDocumento.Count > 0 Then
                    With loColTipoDocumento(0)
                        .HelpId = liTipoDocumento
                        .Save()
                    End With
                End If

                loColTipoDocumento = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
                                 {.FieldName = "ID_SA", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loColTipoDocumento IsNot Nothing AndAlso loColTipoDocumento.Count > 0 Then
                    With loColTipoDocumento(0)
                        .HelpId = liTipoDocumento
                        .Save()
                    End With
                End If


                loColTipoDocumento = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
                                 {.FieldName = "ID_SC", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loColTipoDocumento IsNot Nothing AndAlso loColTipoDocumento.Count > 0 Then
                    With loColTipoDocumento(0)
                        .HelpId = liTipoDocumento
                        .Save()
                    End With
                End If

                loColTipoDocumento = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
                                 {.FieldName = "ID_SD", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loColTipoDocumento IsNot Nothing AndAlso loColTipoDocumento.Count > 0 Then
                    With loColTipoDocumento(0)
                        .HelpId = liTipoDocumento
                        .Save()
                    End With
                End If
                loColTipoDocumento = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
                         {.FieldName = "ID_ST", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loColTipoDocumento IsNot Nothing AndAlso loColTipoDocumento.Count > 0 Then
                    With loColTipoDocumento(0)
                        .HelpId = liTipoDocumento
                        .Save()
                    End With
                End If

                ' TopeDePrecios gets the yes/no help so that its stored "N" default can be picked
                ' from a list.
                Dim loSiNoBAL As New CLS_SiNoBAL
                Dim liSiNoId As Integer

                liSiNoId = loSiNoBAL.GetHelp_SiNo

                Dim loSiNoTemplate As eBook.BusinessLayer.CLS_Template_Field_Collection = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
          {.FieldName = "TopeDePrecios", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loSiNoTemplate IsNot Nothing AndAlso loSiNoTemplate.Count > 0 Then
                    With loSiNoTemplate(0)
                        .HelpId = liSiNoId
                        .Save()
                    End With
                End If

                Dim loSuppliBAL As New CLS_SupplierBAL
                Dim liSupplierId As Integer

                ' The supplier help id comes from a separate configuration method on
                ' CLS_SupplierBAL and is attached to the ProvAjuste key field only.
                liSupplierId = loSuppliBAL.GetSupplierHelpConfiguration

                Dim loProvTemplate As eBook.BusinessLayer.CLS_Template_Field_Collection = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
                                   {.FieldName = "ProvAjuste", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loProvTemplate IsNot Nothing AndAlso loProvTemplate.Count > 0 Then
                    With loProvTemplate(0)
                        .HelpId = liSupplierId
                        .Save()
                    End With
                End If

                Dim strTableHead As String = ""

                ' The accounting fields are touched only when GetHeaderTableName returns a
                ' non-empty name for "eCuentaContable". Otherwise all eight account fields keep
                ' whatever HelpId they had, including one set from the lookup list when the book
                ' structure was built.
                strTableHead = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eCuentaContable")

                If strTableHead <> String.Empty AndAlso strTableHead <> "" Then
                    Dim obj As New eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                    Dim loCuenta As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                    Dim loTemplate As New eBOOK.BusinessLayer.CLS_Template_Field_Collection()


                    loCuenta.FieldName = "CCtIvaAcre"
                    loCuenta.SectionType = "E"
                    loCuenta.TemplateId = loBook.TemplateId
                    ' Each account field gets a new example object with FieldName, SectionType and
                    ' TemplateId set. That way, criteria from the previous search cannot carry
                    ' over into the next one.
                    loTemplate = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(loCuenta)

                    If loTemplate IsNot Nothing AndAlso loTemplate.Count > 0 Then
                        With loTemplate(0)
                            ' GetHelp_CuentaNivel8 is a shared call repeated for each field, so
                            ' the help id is fetched again for every account field instead of
                            ' once.
                            .HelpId = eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL.GetHelp_CuentaNivel8
                            .Save()
                        End With
                    End If


                    loCuenta = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                    ' The empty collection created here is replaced straight away by the FindBy
                    ' result. Only that result is checked and updated.
                    loTemplate = New eBOOK.BusinessLayer.CLS_Template_Field_Collection()
                    loCuenta.FieldName = "CCIEPS"
                    loCuenta.SectionType = "E"
                    loCuenta.TemplateId = loBook.TemplateId
                    loTemplate = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(loCuenta)

                    If loTemplate IsNot Nothing AndAlso loTemplate.Count > 0 Then
                        With loTemplate(0)
                            .HelpId = eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL.GetHelp_CuentaNivel8
                            .Save()
                        End With
                    End If


                    loCuenta = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                    loTemplate = New eBOOK.BusinessLayer.CLS_Template_Field_Collection()
                    loCuenta.FieldName = "CCRetIVA"
                    loCuenta.SectionType = "E"
                    loCuenta.TemplateId = loBook.TemplateId
                    loTemplate = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(loCuenta)

                    If loTemplate IsNot Nothing AndAlso loTemplate.Count > 0 Then
                        With loTemplate(0)
                            .HelpId = eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL.GetHelp_CuentaNivel8
                            .Save()
                        End With
                    End If

                    loCuenta = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                    loTemplate = New eBOOK.BusinessLayer.CLS_Template_Field_Collection()
                    loCuenta.FieldName = "CCRetISR"
                    loCuenta.SectionType = "E"
                    loCuenta.TemplateId = loBook.TemplateId
                    loTemplate = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(loCuenta)

                    If loTemplate IsNot Nothing AndAlso loTemplate.Count > 0 Then
                        With loTemplate(0)
                            .HelpId = eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL.GetHelp_CuentaNivel8
                            .Save()
                        End With
                    End If


                    loCuenta = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                    loTemplate = New eBOOK.BusinessLayer.CLS_Template_Field_Collection()
                    loCuenta.FieldName = "CCRetFlete"
                    loCuenta.SectionType = "E"
                    loCuenta.TemplateId = loBook.TemplateId
                    loTemplate = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(loCuenta)

                    If loTemplate IsNot Nothing AndAlso loTemplate.Count > 0 Then
                        With loTemplate(0)
                            .HelpId = eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL.GetHelp_CuentaNivel8
                            .Save()
                        End With
                    End If
                    Dim loCuenta2 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                    loTemplate = New eBOOK.BusinessLayer.CLS_Template_Field_Collection()
                    loCuenta2.FieldName = "CCRetIVAxArr"
                    loCuenta2.SectionType = "E"
                    loCuenta2.TemplateId = loBook.TemplateId
                    loTemplate = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(loCuenta2)

                    If loTemplate IsNot Nothing AndAlso loTemplate.Count > 0 Then
                        With loTemplate(0)
                            .HelpId = eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL.GetHelp_CuentaNivel8
                            .Save()
                        End With
                    End If


                    Dim loCuenta3 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                    loTemplate = New eBOOK.BusinessLayer.CLS_Template_Field_Collection()
                    loCuenta3.FieldName = "CCRetISRxArr"
                    loCuenta3.SectionType = "E"
                    loCuenta3.TemplateId = loBook.TemplateId
                    loTemplate = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(loCuenta3)

                    If loTemplate IsNot Nothing AndAlso loTemplate.Count > 0 Then
                        With loTemplate(0)
                            .HelpId = eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL.GetHelp_CuentaNivel8
                            .Save()
                        End With
                    End If

                    Dim loCuenta5 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                    loTemplate = New eBOOK.BusinessLayer.CLS_Template_Field_Collection()


                    ' CDBalance is typed "CLAVE" in the template but still receives the same
                    ' level-8 account help as the TEXTO account fields.
                    loCuenta5.FieldName = "CDBalance"
                    loCuenta5.SectionType = "E"
                    loCuenta5.TemplateId = loBook.TemplateId
                    loTemplate = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(loCuenta5)

                    If loTemplate IsNot Nothing AndAlso loTemplate.Count > 0 Then
                        With loTemplate(0)
                            .HelpId = eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL.GetHelp_CuentaNivel8
                            .Save()
                        End With
                    End If

                    Dim loCuenta4 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                    loTemplate = New eBOOK.BusinessLayer.CLS_Template_Field_Collection()
                    loCuenta4.FieldName = "CCTraspaso"
                    loCuenta4.SectionType = "E"
                    loCuenta4.TemplateId = loBook.TemplateId
                    loTemplate = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(loCuenta4)

                    If loTemplate IsNot Nothing AndAlso loTemplate.Count > 0 Then
                        With loTemplate(0)
                            .HelpId = eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL.GetHelp_CuentaNivel8
                            .Save()
                        End With
                    End If
                End If


            Catch ex As Exception
                ' Throw ex rethrows the same exception object but resets its stack trace to this
                ' line. Callers therefore see this method as the origin of the error.
                Throw ex
            End Try


        End Sub

        ''' <summary>
        ''' Sets lookup bindings on three key/description pairs of stored fields. Each key field
        ''' (department Clave, warehouse-type Clave, supplier RFC) is marked isKeyField True, and
        ''' its description partner is marked False. Each field is saved as soon as it is changed.
        ''' </summary>
        Public Sub ImportConfigGeneral()

            ' As in AyudaConfigGeneral, the book must already be registered under BookName,
            ' because each search reads its TemplateId. The three business objects below are
            ' created outside the Try, so failures in their constructors propagate unwrapped.
            Dim loBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = _
                 New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(BookName)

            Dim loDeptoBAL As New CLS_DepartamentoBAL
            Dim loTipoAlmacenBAL As New CLS_TipoAlmacenBAL
            Dim loSuppliBAL As New CLS_SupplierBAL

            Try

                Dim loColDepto As eBook.BusinessLayer.CLS_Template_Field_Collection
                loColDepto = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
                    {.FieldName = "DeptoAjustes", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loColDepto IsNot Nothing AndAlso loColDepto.Count > 0 Then
                    With loColDepto(0)
                        .BindingField = "Clave"
                        ' BindingTable comes from the owning business object and is given the
                        ' binding column plus the field's stored Description. Both arguments must
                        ' match what GetBinding expects for that catalog.
                        .BindingTable = loDeptoBAL.GetBinding("Clave", .Description)
                        .isKeyField = True
                        .Save()
                    End With
                End If

                Dim loColDeptoNom As eBook.BusinessLayer.CLS_Template_Field_Collection
                loColDeptoNom = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
                    {.FieldName = "NombreDepto", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loColDeptoNom IsNot Nothing AndAlso loColDeptoNom.Count > 0 Then
                    With loColDeptoNom(0)
                        .BindingField = "Descripcion"
                        .BindingTable = loDeptoBAL.GetBinding("Descripcion", .Description)
                        .isKeyField = False
                        .Save()
                    End With
                End If

                Dim loColTipoAlmacen As eBook.BusinessLayer.CLS_Template_Field_Collection
                loColTipoAlmacen = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
                    {.FieldName = "TipoAlmacen", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loColTipoAlmacen IsNot Nothing AndAlso loColTipoAlmacen.Count > 0 Then
                    With loColTipoAlmacen(0)
                        .BindingField = "Clave"
                        .BindingTable = loTipoAlmacenBAL.GetBinding("Clave", .Description)
                        .isKeyField = True
                        .Save()
                    End With
                End If


                Dim loColTipoAlmacenNom As eBook.BusinessLayer.CLS_Template_Field_Collection
                loColTipoAlmacenNom = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
                    {.FieldName = "NombreAlmacen", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loColTipoAlmacenNom IsNot Nothing AndAlso loColTipoAlmacenNom.Count > 0 Then
                    With loColTipoAlmacenNom(0)
                        .BindingField = "Descripcion"
                        .BindingTable = loTipoAlmacenBAL.GetBinding("Descripcion", .Description)
                        .isKeyField = False
                        .Save()
                    End With
                End If


                Dim loColProvId As eBook.BusinessLayer.CLS_Template_Field_Collection
                loColProvId = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
                    {.FieldName = "ProvAjuste", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loColProvId IsNot Nothing AndAlso loColProvId.Count > 0 Then
                    With loColProvId(0)
                        ' The supplier key binds on RFC. That column is what
                        ' InsertaRegistrosDefault relies on when it stores "99" in ProvAjuste and
                        ' creates a supplier with RFC "99".
                        .BindingField = "RFC"
                        .BindingTable = loSuppliBAL.GetBinding("RFC", .Description)
                        .isKeyField = True
                        .Save()
                    End With
                End If

                Dim loColProv As eBook.BusinessLayer.CLS_Template_Field_Collection
                loColProv = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields() With _
                    {.FieldName = "NombreProveedor", .SectionType = "E", .TemplateId = loBook.TemplateId})

                If loColProv IsNot Nothing AndAlso loColProv.Count > 0 Then
                    With loColProv(0)
                        ' The supplier name binds on NombreComercial, not RazonSocial. The seeded
                        ' supplier sets both to the same text, so either would show the same value
                        ' for it.
                        .BindingField = "NombreComercial"
                        .BindingTable = loSuppliBAL.GetBinding("NombreComercial", .Description)
                        .isKeyField = False
                        .Save()
                    End With
                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Installation seeding with two independent parts. First, a configuration row is inserted
        ''' only when the book has no rows with num_doc &gt; 0. Second, special events are
        ''' registered on INV_DocumentoGeneral, INV_InventarioFisico and eProduct, with each set
        ''' added only while its row count is below the expected number. Running the method again
        ''' does not duplicate rows once everything exists.
        ''' </summary>
        Public Sub InsertaRegistrosDefault()
            Try
                ' The filter "num_doc > 0" decides whether a configuration row already exists. If
                ' HeaderTable is Nothing, nothing is seeded and the method moves straight on to
                ' the event registration.
                Dim lODS As New eBOOK.BusinessLayer.CLS_BookDataset(BookName, "num_doc > 0")

                Dim obookinfointeral As eBook.EntityObjects.CLS_BookInfo
                Dim loBooksDs As eBook.BusinessLayer.CLS_BookDataset

                If lODS.HeaderTable IsNot Nothing Then
                    If lODS.HeaderTable.Rows.Count = 0 Then

                        Dim oProvInfo As New eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo
                        Dim oProvBAL As New eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL With {.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
                        Dim loSupplierBAL As New CLS_SupplierBAL()
                        Dim oProvInfo2 As New EntityObjects.CLS_SupplierInfo

                        ' The seeded row points ProvAjuste at RFC "99", so that supplier is
                        ' created first if the lookup finds none. The lookup uses the inventory
                        ' supplier business object, while the insert goes through the eBOOK
                        ' default-books supplier object on the system connection string.
                        If loSupplierBAL.GetSupplierByRFC("99") Is Nothing Then
                            oProvInfo.RFC = "99"
                            oProvInfo.NombreComercial = "Proveedor para Ajustes"
                            oProvInfo.RazonSocial = "Proveedor para Ajustes"
                            oProvBAL.Save(oProvInfo)
                        End If

                        ' Every value except the date is stored as a string, including the numeric
                        ' tolerance and the document-type ids. Department "99" and warehouse type
                        ' "1" are written as given; nothing here creates those catalog entries.
                        Dim loConfigRow As DataRow = lODS.HeaderTable.NewRow()
                        loConfigRow("NomEmpresa") = "Almacen General"
                        loConfigRow("PorcTolerancia") = "20"
                        loConfigRow("ProvAjuste") = "99"
                        loConfigRow("NombreProveedor") = "Proveedor para Ajustes"
                        loConfigRow("DeptoAjustes") = "99"
                        loConfigRow("NombreDepto") = "Departamento para Ajustes"
                        loConfigRow("TipoAlmacen") = "1"
                        loConfigRow("NombreAlmacen") = "Principal"
                        loConfigRow("ID_EC") = "1"
                        loConfigRow("ID_ED") = "4"
                        loConfigRow("ID_EDI") = "5"
                        loConfigRow("ID_EA") = "10"
                        loConfigRow("ID_SC") = "2"
                        loConfigRow("ID_SD") = "3"
                        loConfigRow("ID_SA") = "9"
                        loConfigRow("ID_ST") = "12"
                        loConfigRow("ID_ET") = "11"
                        loConfigRow("fhaSistema") = Now
                        loConfigRow("TopeDePrecios") = "N"
                        lODS.HeaderTable.Rows.Add(loConfigRow)
                        ' Update writes the new row to storage. Until it runs, the row exists only
                        ' in the in-memory HeaderTable.
                        lODS.Update()
                    End If
                End If

                Dim Obk As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book

                'PARA AGREGAR EL EVENTO AL LIBRO DOCUMENTO GENERAL CUANDO SE INSTALA POR PRIMERA VEZ Y NO CUENTA CON ESTE LIBRO Y SUS EVENTOS
                obookinfointeral = Obk.GetBook("INV_DocumentoGeneral")
                ' The special-event book is found through the BookName of a fresh
                ' CLS_BookSpecialEvent. Its dataset is then filtered to the events whose BookId is
                ' the general document book.
                Dim BookId2 As Integer = Obk.GetId((New eBook.BusinessLayer.InternalBooks.CLS_BookSpecialEvent).BookName)
                loBooksDs = New eBook.BusinessLayer.CLS_BookDataset(BookId2, String.Format("BookId = {0}", obookinfointeral.Id))

                If loBooksDs.HeaderTable IsNot Nothing Then
                    ' Events are matched by count, not by content, and the blocks cascade.
                    ' Rows.Add raises the count by one, so unless Update changes the count, each
                    ' block also triggers the next one. With 0 existing rows all five events are
                    ' added in order. With 2 existing rows, only the third to fifth are added.
                    ' With 5 or more, none are added.
                    If loBooksDs.HeaderTable.Rows.Count = 0 Then
                        Dim oSEBF1 As DataRow = loBooksDs.HeaderTable.NewRow()
                        oSEBF1("BookId") = obookinfointeral.Id
                        oSEBF1("EventTypeId") = eBook.EntityObjects.InternalBooks.BookSpecialEventInfo.eEventType.DisableBook
                        oSEBF1("xBookDelegateName") = "comprasdeshabilitaoc"
                        loBooksDs.HeaderTable.Rows.Add(oSEBF1)
                        loBooksDs.Update()
                    End If

                    ' The second event runs after validation. If a single event of another kind
                    ' already exists for this book, only events two to five are added, because the
                    ' existing row is assumed to be the first one.
                    If loBooksDs.HeaderTable.Rows.Count = 1 Then
                        Dim oSEBF2 As DataRow = loBooksDs.HeaderTable.NewRow()
                        oSEBF2("BookId") = obookinfointeral.Id
                        oSEBF2("EventTypeId") = eBook.EntityObjects.InternalBooks.BookSpecialEventInfo.eEventType.AfterValidate
                        oSEBF2("xBookDelegateName") = "inventariosvalidadocumentogeneral"
                        loBooksDs.HeaderTable.Rows.Add(oSEBF2)
                        loBooksDs.Update()
                    End If
                    If loBooksDs.HeaderTable.Rows.Count = 2 Then
                        Dim oSEBF3 As DataRow = loBooksDs.HeaderTable.NewRow()
                        oSEBF3("BookId") = obookinfointeral.Id
                        oSEBF3("EventTypeId") = eBook.EntityObjects.InternalBooks.BookSpecialEventInfo.eEventType.DisableBook
                        oSEBF3("xBookDelegateName") = "comprasdeshabilitarordencompra"
                        loBooksDs.HeaderTable.Rows.Add(oSEBF3)
                        loBooksDs.Update()
                    End If
                    If loBooksDs.HeaderTable.Rows.Count = 3 Then
                        Dim oSEBF4 As DataRow = loBooksDs.HeaderTable.NewRow()
                        oSEBF4("BookId") = obookinfointeral.Id
                        oSEBF4("EventTypeId") = eBook.EntityObjects.InternalBooks.BookSpecialEventInfo.eEventType.AfterDelete
                        oSEBF4("xBookDelegateName") = "inventariosafectaordencompra"
                        loBooksDs.HeaderTable.Rows.Add(oSEBF4)
                        loBooksDs.Update()
                    End If
                    ' The fifth event registers the same delegate as the first
                    ' (comprasdeshabilitaoc) but under AllowEditBook instead of DisableBook.
                    If loBooksDs.HeaderTable.Rows.Count = 4 Then
                        Dim oSEBF4 As DataRow = loBooksDs.HeaderTable.NewRow()
                        oSEBF4("BookId") = obookinfointeral.Id
                        oSEBF4("EventTypeId") = eBook.EntityObjects.InternalBooks.BookSpecialEventInfo.eEventType.AllowEditBook
                        oSEBF4("xBookDelegateName") = "comprasdeshabilitaoc"
                        loBooksDs.HeaderTable.Rows.Add(oSEBF4)
                        loBooksDs.Update()
                    End If
                End If

                Dim obbk As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim obookinfointeralInvFisico As eBook.EntityObjects.CLS_BookInfo

                ' The physical-inventory book gets a single after-validate event, and only when it
                ' has no special events at all. If any event already exists, the method does not
                ' check which one it is.
                obookinfointeralInvFisico = Obk.GetBook("INV_InventarioFisico")
                Dim BookId3 As Integer = obbk.GetId((New eBook.BusinessLayer.InternalBooks.CLS_BookSpecialEvent).BookName)
                Dim loBooksDsInvFisico As eBook.BusinessLayer.CLS_BookDataset
                loBooksDsInvFisico = New eBook.BusinessLayer.CLS_BookDataset(BookId3, String.Format("BookId = {0}", obookinfointeralInvFisico.Id))
                If loBooksDsInvFisico.HeaderTable IsNot Nothing Then
                    If loBooksDsInvFisico.HeaderTable.Rows.Count = 0 Then
                        Dim oSEBF1 As DataRow = loBooksDsInvFisico.HeaderTable.NewRow()
                        oSEBF1("BookId") = obookinfointeralInvFisico.Id
                        oSEBF1("EventTypeId") = eBook.EntityObjects.InternalBooks.BookSpecialEventInfo.eEventType.AfterValidate
                        oSEBF1("xBookDelegateName") = "inventariosvalidainventariofisico"
                        loBooksDsInvFisico.HeaderTable.Rows.Add(oSEBF1)
                        loBooksDsInvFisico.Update()
                    End If
                End If


                '-----------------------------------------------------------
                '----EVENTO EN PRODUCTO PARA VALIDAR MODIFICACION DE CLAVE
                '------------------------------------------------------------
                Dim obookProd As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim obookinfointeralProd As eBook.EntityObjects.CLS_BookInfo
                ' The product book gets one DisableBook event for its key field, added only when
                ' that book has no special events yet.
                obookinfointeralProd = Obk.GetBook("eProduct")

                Dim BookIdProd As Integer = obookProd.GetId((New eBook.BusinessLayer.InternalBooks.CLS_BookSpecialEvent).BookName)
                Dim loBooksDsProd As eBook.BusinessLayer.CLS_BookDataset
                loBooksDsProd = New eBook.BusinessLayer.CLS_BookDataset(BookIdProd, String.Format("BookId = {0}", obookinfointeralProd.Id))
                If loBooksDsProd.HeaderTable IsNot Nothing Then
                    If loBooksDsProd.HeaderTable.Rows.Count = 0 Then
                        Dim oSEBF1 As DataRow = loBooksDsProd.HeaderTable.NewRow()
                        oSEBF1("BookId") = obookinfointeralProd.Id
                        oSEBF1("EventTypeId") = eBook.EntityObjects.InternalBooks.BookSpecialEventInfo.eEventType.DisableBook
                        oSEBF1("xBookDelegateName") = "inventariosdeshabilitarclavearticulo"
                        loBooksDsProd.HeaderTable.Rows.Add(oSEBF1)
                        loBooksDsProd.Update()
                    End If
                End If
            Catch ex As Exception
                ' As in the other setup routines, Throw ex resets the stack trace. A failure in
                ' any of the four sections stops the rest, and work that earlier sections already
                ' updated stays saved.
                Throw ex
            End Try


        End Sub

        ''' <summary>
        ''' Returns the subset stored under SubSetName, creating it on the first call. If the book
        ''' named BookName has no Id greater than 0, nothing is created and the result is Nothing,
        ''' so callers must handle Nothing.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

            Dim loResult As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing
            Dim loSubSet As New eBook.BusinessLayer.InternalBooks.CLS_SubSet
            Dim loSubSetInfo As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

            'primero lo busco
            loSubSetInfo = loSubSet.GetSubSetConfiguration(SubSetName)

            'si ya existe regreso el valor encontrado
            If loSubSetInfo IsNot Nothing Then
                ' An existing subset is returned as stored, even if its settings differ from the
                ' ones this method would create.
                loResult = loSubSetInfo
            Else

                'recupero el Id del Libro
                Dim loBookId As Integer = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetId(BookName)

                'este es el libro que puedo crear
                If loBookId > 0 Then

                    ' The new subset allows editing but not new records. It shows the Excel and
                    ' preview buttons and hides email. SourceType Book together with SourceId ties
                    ' it to this configuration book.
                    loSubSetInfo = New eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                    With loSubSetInfo
                        .AllowEdit = True
                        .AllowNew = False
                        .Code = SubSetName
                        .DisplayEmailButton = False
                        .DisplayExcelButton = True
                        .DisplayPreviewButton = True
                        .SourceId = loBookId
                        .SourceType = eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Book
                        .Title = "Configuracion General"

                        'Crea el nuevo registro
                        .Id = loSubSet.Save(loSubSetInfo)
                        ' The Id returned by Save is copied onto the info object before it is
                        ' returned, so the caller receives the stored record's Id.
                        loResult = loSubSetInfo
                    End With

                End If

            End If

            ' The result is Nothing only when no subset exists and the book Id lookup returned 0
            ' or less.
            Return loResult

        End Function

#End Region

    End Class
End Namespace

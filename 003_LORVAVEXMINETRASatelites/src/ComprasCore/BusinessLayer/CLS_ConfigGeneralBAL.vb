' Defines the general purchasing configuration book: its field template, its storage structure and
' its one default record. GetTemplateFieldCollection builds the header fields, and
' GetBookStructure wraps them with the header and detail table names. Save and the GetEntityObject
' overloads pass configuration entities to one shared data-access object. AyudaConfigGeneral and
' ImportConfigGeneral look up stored template fields by FieldName, SectionType "E" and the book's
' TemplateId, then attach lookup helps and bindings. For that reason they only take effect once
' the book and its fields are stored. InsertaRegistrosDefault seeds the configuration row, a
' supplier and special-event rows, and GetOrCreateDefaultSubset returns or creates the book's
' subset.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects

Namespace ComprasCore.BusinessLayer

    Public Class CLS_ConfigGeneralBAL
        ''' <summary>
        ''' Key used to find this book by name in GetBook, GetId and the CLS_BookDataset
        ''' constructor. Renaming it detaches the code from any book already stored under the old
        ''' name.
        ''' </summary>
        Public Const BookName As String = "COM_Config_General"
        Public Const BindingName As String = "Binding-COM_Config_General"
        ''' <summary>
        ''' Acts both as the lookup key in GetOrCreateDefaultSubset and as the Code given to a newly
        ''' created subset, so a later call finds the subset created by an earlier one.
        ''' </summary>
        Public Const SubSetName As String = "SubSet-COM_Config_General"
        ''' <summary>
        ''' One data-access instance per business object, shared by Save and both GetEntityObject
        ''' overloads.
        ''' </summary>
        Private m_EntityObjectDAL As New DataLayer.CLS_ConfigGeneralDAL
        Public Const TemplateVersion As String = "4.2.5.8"

        ''' <summary>
        ''' Returns a new collection on each call, holding the header fields in the order they are
        ''' added. The FieldName strings here are the same ones used as column names in
        ''' InsertaRegistrosDefault and as lookup keys in AyudaConfigGeneral and
        ''' ImportConfigGeneral, so renaming a field means changing all of those places.
        ''' </summary>
        Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Dim returnCollection As New CLS_Template_Field_Collection
            '----------------------------------
            Dim BLL_Help As New CoreFoundation.eBook.BusinessLayer.CLS_HELP
            Dim EO_TabEstInfo As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo

            EO_TabEstInfo.Description = "AYUDA-eCuentas(Nivel8)"
            BLL_Help.FindBy(EO_TabEstInfo)

            Dim objClass As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                ' BaseField is set on this first field only; the other fields leave it at whatever
                ' the class starts with.
                .BaseField = 1
                .Coord_X = 37
                .Coord_Y = 8
                .Description = "Nombre de la Empresa"
                .FieldName = "NomEmpresa"
                .FieldType = "TEXTO"
                .Hide = False
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                ' Every field in this collection uses section "E". The FindBy queries in
                ' AyudaConfigGeneral and ImportConfigGeneral filter on that same value, so a field
                ' moved to another section would no longer be found there.
                .SectionType = "E"
                .TabIndex = 5
                .Width = 300
            End With
            ' The same variable is reassigned to a new instance before each field is filled, so
            ' every Add stores a distinct object rather than the same one mutated again.
            returnCollection.Add(objClass)
            
            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 27
                .Coord_Y = 29
                .Description = "Porcentaje de Tolerancia"
                .FieldName = "PorcTolerancia"
                .FieldType = "NUMERO"
                .Hide = False
                .isMandatory = False
                .Length = 50
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                .Width = 112
            End With
            returnCollection.Add(objClass)

            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 8
                .Coord_Y = 50
                .Description = "Clave de Proveedor Ajustes"
                .FieldName = "ProvAjuste"
                .FieldType = "TEXTO"
                .Hide = False
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                .Width = 112
            End With
            returnCollection.Add(objClass)

            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 307
                .Coord_Y = 51
                .Description = "Nombre Proveedor"
                .FieldName = "NombreProveedor"
                .FieldType = "TEXTO"
                .Hide = False
                .isMandatory = True
                .Length = 250
                .Letter = ""
                ' Set read-only because ImportConfigGeneral binds this field to the supplier's
                ' NombreComercial as a non-key field. The value is filled from the binding on
                ' ProvAjuste rather than typed in.
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 20
                .Width = 400
            End With
            returnCollection.Add(objClass)

            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 51
                .Coord_Y = 71
                .Description = "Clave Depto Ajustes"
                .FieldName = "DeptoAjustes"
                .FieldType = "TEXTO"
                .Hide = False
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            returnCollection.Add(objClass)

            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 307
                .Coord_Y = 72
                .Description = "Nombre Depto"
                .FieldName = "NombreDepto"
                .FieldType = "TEXTO"
                .Hide = False
                .isMandatory = True
                .Length = 250
                .Letter = ""
                ' Read-only for the same reason as NombreProveedor: ImportConfigGeneral binds it
                ' to the department Descripcion, keyed by DeptoAjustes.
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 30
                .Width = 400
            End With
            returnCollection.Add(objClass)

            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 48
                .Coord_Y = 93
                .Description = "Documento de Requisición"
                .FieldName = "ID_REQ"
                .FieldType = "TEXTO"
                .Hide = False
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 45
                .Width = 112
                ' Only the document-type fields and the two yes/no fields carry a DefaultValue.
                ' InsertaRegistrosDefault writes its own literal values and does not read these
                ' defaults, so changing one here leaves the seeded row unchanged.
                .DefaultValue = "1"
            End With
            returnCollection.Add(objClass)

            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 35
                .Coord_Y = 114
                .Description = "Docto de Req. a Almacen"
                .FieldName = "ID_RA"
                .FieldType = "TEXTO"
                .Hide = False
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 50
                .Width = 112
                .DefaultValue = "4"
            End With
            returnCollection.Add(objClass)

            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 35
                .Coord_Y = 135
                .Description = "Docto de Req. de Compra"
                .FieldName = "ID_RC"
                .FieldType = "TEXTO"
                .Hide = False
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 55
                .Width = 112
                .DefaultValue = "5"
            End With
            returnCollection.Add(objClass)

            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 35
                .Coord_Y = 156
                .Description = "OC Insumos"
                .FieldName = "ID_OC"
                .FieldType = "TEXTO"
                .Hide = False
                .isMandatory = True
                .Length = 60
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 50
                .Width = 112
                .DefaultValue = "2"
            End With
            returnCollection.Add(objClass)

            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 35
                .Coord_Y = 177
                .Description = "OC Servicios"
                .FieldName = "ID_OCS"
                .FieldType = "TEXTO"
                .Hide = False
                .isMandatory = True
                .Length = 60
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 55
                .Width = 112
                .DefaultValue = "6"
            End With
            returnCollection.Add(objClass)

            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 35
                .Coord_Y = 198
                .Description = "OC Activos Fijos"
                .FieldName = "ID_OCF"
                .FieldType = "TEXTO"
                .Hide = False
                .isMandatory = True
                .Length = 60
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 60
                .Width = 112
                .DefaultValue = "7"
            End With
            returnCollection.Add(objClass)

            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 35
                .Coord_Y = 219
                .Description = "OC Activos Diferidos"
                .FieldName = "ID_OCD"
                .FieldType = "TEXTO"
                .Hide = False
                .isMandatory = True
                .Length = 65
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 60
                .Width = 112
                .DefaultValue = "8"
            End With
            returnCollection.Add(objClass)
            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 48
                .Coord_Y = 240
                .Description = "Documento de Surtido"
                .FieldName = "ID_SUR"
                .FieldType = "TEXTO"
                .Hide = False
                .isMandatory = True
                .Length = 65
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 70
                .Width = 112
                ' Unlike the fields above it, ID_SUR has no DefaultValue; the seeded row in
                ' InsertaRegistrosDefault stores "3" for it directly.
                .ActualizaChecka = True
            End With
            returnCollection.Add(objClass)

            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 861
                .Coord_Y = 6
                .Description = "Fecha Sistema"
                .FieldName = "fhaSistema"
                ' A FECHA field sets no Length. The seeded row fills it with Now, and Read_Only
                ' keeps it out of manual entry.
                .FieldType = "FECHA"
                .Hide = False
                .isMandatory = True
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 85
                .Width = 112
                .ActualizaChecka = True
            End With
            returnCollection.Add(objClass)

            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 48
                .Coord_Y = 261
                ' isMandatory is not assigned for this field, so it keeps whatever value a new
                ' CLS_Template_Fields starts with.
                .Description = "¿Tope de Precios?"
                .FieldName = "TopeDePrecios"
                .FieldType = "TEXTO"
                .Hide = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 75
                .Width = 112
                ' Holds a yes/no style value. AyudaConfigGeneral attaches the Si/No help to this
                ' field, which fits the "N" default.
                .DefaultValue = "N"
                .ActualizaChecka = True
            End With
            returnCollection.Add(objClass)

            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 48
                .Coord_Y = 177
                .Description = "¿Contabilizar?"
                .FieldName = "Contabilizar"
                .FieldType = "TEXTO"
                ' Hidden fields still exist in the template and in the seeded row, which writes
                ' "N" to this column; only their display is suppressed.
                .Hide = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 135
                .Width = 112
                .DefaultValue = "N"
                .ActualizaChecka = True
            End With
            returnCollection.Add(objClass)

            objClass = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objClass
                .Coord_X = 8
                .Coord_Y = 198
                .Description = "¿Usar Lista de Peecios Con Fecha?"
                .FieldName = "PreciosConFecha"
                .FieldType = "TEXTO"
                .Hide = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 135
                .Width = 112
                .DefaultValue = "S"
                .ActualizaChecka = True
            End With
            returnCollection.Add(objClass)

            ' The result is built in memory only; nothing is persisted here. GetBookStructure
            ' places it into the book structure.
            Return returnCollection
        End Function

        ''' <summary>
        ''' Pairs the book metadata with a template whose Fields come from
        ''' GetTemplateFieldCollection. AssemblyName is passed straight to CLS_BookStructure.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim returnValue As CLS_BookStructure = Nothing
            Try
                '==Book====================================================
                Dim BookInfo As New CLS_BookInfo
                BookInfo.Description = "Configuracion General de Compras"
                ' The header table holds the configuration fields defined above.
                ' InsertaRegistrosDefault writes its row into the header table through
                ' CLS_BookDataset.
                BookInfo.HeaderTableName = "COM_Config_GeneralENC"
                BookInfo.DetailTableName = "COM_Config_GeneralDET"
                BookInfo.Name = BookName
                '==Template================================================
                Dim TemplateInfo As New CLS_Template
                TemplateInfo.Description = "Configuracion General de Compras"
                TemplateInfo.Fields = GetTemplateFieldCollection()
                returnValue = New CLS_BookStructure(AssemblyName, BookInfo, "Book para la captura de la Configuracion General de Compras.", TemplateInfo)
            Catch ex As Exception
                ' Any failure is rethrown with the method name prefixed to the message, and the
                ' original exception is kept as the inner exception. On success returnValue is
                ' never Nothing.
                Throw New Exception(String.Format("CLS_ConfigGeneralBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' Returns the record Id. A new record takes its Id from the Insert result, while an
        ''' existing one returns its own Id after Update. For example, an entity with Id 0 gets the
        ''' value Insert returns, and one with Id 12 is updated and 12 comes back.
        ''' </summary>
        Public Function Save(ByVal EntityObject As EntityObjects.CLS_ConfigGeneralInfo) As Integer
            Dim returnValue As Integer = 0
            Try
                If (Not EntityObject Is Nothing) Then
                    With EntityObject
                        ' Id 0 marks an entity not yet stored, so any non-zero Id, negative values
                        ' included, goes to Update.
                        If (.Id = 0) Then
                            returnValue = m_EntityObjectDAL.Insert(EntityObject)
                        Else
                            m_EntityObjectDAL.Update(EntityObject)
                            returnValue = .Id
                        End If
                    End With
                    Return returnValue
                Else
                    ' This exception is thrown inside the Try, so it is caught below and reaches
                    ' the caller with the "CLS_ConfigGeneralBAL.Save:" prefix added.
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_ConfigGeneralBAL.Save: {0}", ex.Message)
                Console.WriteLine(msg)
                ' The message is also written to the console before rethrowing. The new exception
                ' carries only the prefixed text, not the original exception object.
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Passes the filter string unchanged to the data layer and returns whatever entity it
        ''' finds. Errors are prefixed, printed and rethrown the same way as in Save.
        ''' </summary>
        Public Function GetEntityObject(ByVal Filtro As String) As EntityObjects.CLS_ConfigGeneralInfo
            Try
                Return m_EntityObjectDAL.GetEntityObject(Filtro)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_ConfigGeneralBAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Same as the single-argument overload, but forwards an explicit connection string to the
        ''' data layer instead of relying on its default connection.
        ''' </summary>
        Public Function GetEntityObject(ByVal Filtro As String, ByVal ConnString As String) As EntityObjects.CLS_ConfigGeneralInfo
            Try
                Return m_EntityObjectDAL.GetEntityObject(Filtro, ConnString)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_ConfigGeneralBAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Attaches lookup helps to six stored header fields of this book's template: DeptoAjustes,
        ''' ID_OC, ID_REQ, ID_SUR, TopeDePrecios and ProvAjuste. Each field is found by name,
        ''' section "E" and the book's TemplateId, then its HelpId is set and saved. A field that is
        ''' not found is skipped without error.
        ''' </summary>
        Public Sub AyudaConfigGeneral()
            ' Fetched before the Try, so an error from GetBook reaches the caller directly. Every
            ' later lookup depends on BookEO.TemplateId.
            Dim BookEO As CLS_BookInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook(BookName)
            Try
                'Departamento Ajustes
                Dim DeptoBLL As New InventCore.BusinessLayer.CLS_DepartamentoBAL()
                Dim TemplateHelpId As Integer = DeptoBLL.GetHelp_Departamento
                ' The query object carries only the three criteria FieldName, SectionType and
                ' TemplateId. FindBy returns the matching stored fields as a collection, which may
                ' be Nothing or empty.
                Dim matchedDeptoField As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {.FieldName = "DeptoAjustes",
                                                                                                                                                                         .SectionType = "E",
                                                                                                                                                                         .TemplateId = BookEO.TemplateId})
                If (Not matchedDeptoField Is Nothing) Then
                    If (matchedDeptoField.Count > 0) Then
                        ' Only the first match is updated. If several stored fields matched the
                        ' same name, section and template, the rest keep their current HelpId.
                        With matchedDeptoField.Item(0)
                            .HelpId = TemplateHelpId
                            .Save()
                        End With
                    End If
                End If

                'OC Insumos
                Dim tipoDocumentoBLL As New CLS_TipoDocumentoBAL()
                ' This single help id is used for ID_OC, ID_REQ and ID_SUR, because TemplateHelpId
                ' is not reassigned until the Si/No help is loaded below.
                TemplateHelpId = tipoDocumentoBLL.GetHelp_TipoDocumento


                Dim matchedOCField As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {.FieldName = "ID_OC",
                                                                                                                                                                         .SectionType = "E",
                                                                                                                                                                         .TemplateId = BookEO.TemplateId})
                If (Not matchedOCField Is Nothing) Then
                    If (matchedOCField.Count > 0) Then
                        With matchedOCField.Item(0)
                            .HelpId = TemplateHelpId
                            .Save()
                        End With
                    End If
                End If

                'Doc Req Insumos
                Dim matchedDocReqField As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {.FieldName = "ID_REQ",
                                                                                                                                                                         .SectionType = "E",
                                                                                                                                                                         .TemplateId = BookEO.TemplateId})
                If (Not matchedDocReqField Is Nothing) Then
                    If (matchedDocReqField.Count > 0) Then
                        With matchedDocReqField.Item(0)
                            .HelpId = TemplateHelpId
                            .Save()
                        End With
                    End If
                End If

                'Doc Surtido
                Dim matchedDocSurtido As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {.FieldName = "ID_SUR",
                                                                                                                                                                         .SectionType = "E",
                                                                                                                                                                         .TemplateId = BookEO.TemplateId})
                If (Not matchedDocSurtido Is Nothing) Then
                    If (matchedDocSurtido.Count > 0) Then
                        With matchedDocSurtido.Item(0)
                            .HelpId = TemplateHelpId
                            .Save()
                        End With
                    End If
                End If

                'Ayuda de Si/No
                Dim SiNoBLL As New CLS_SiNoBAL()
                ' From here on TemplateHelpId holds the Si/No help. It is applied only to
                ' TopeDePrecios; Contabilizar and PreciosConFecha are not given a help here.
                TemplateHelpId = SiNoBLL.GetHelp_SiNo

                'Tope de Precios
                Dim MatchedTopePrecioField As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {.FieldName = "TopeDePrecios",
                                                                                                                                                                         .SectionType = "E",
                                                                                                                                                                         .TemplateId = BookEO.TemplateId})
                If (Not MatchedTopePrecioField Is Nothing) Then
                    If (MatchedTopePrecioField.Count > 0) Then
                        With MatchedTopePrecioField.Item(0)
                            .HelpId = TemplateHelpId
                            .Save()
                        End With
                    End If
                End If

                'Ayuda de Proveedor Ajuste
                Dim supplierBLL As New InventCore.BusinessLayer.CLS_SupplierBAL
                ' The supplier help goes on the key field ProvAjuste. The name field
                ' NombreProveedor receives its value through the binding set in
                ' ImportConfigGeneral instead.
                TemplateHelpId = supplierBLL.GetSupplierHelpConfiguration()

                Dim matchedProvField As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {.FieldName = "ProvAjuste",
                                                                                                                                                                         .SectionType = "E",
                                                                                                                                                                         .TemplateId = BookEO.TemplateId})
                If (Not matchedProvField Is Nothing) Then
                    If (matchedProvField.Count > 0) Then
                        With matchedProvField.Item(0)
                            .HelpId = TemplateHelpId
                            .Save()
                        End With
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Binds the department and supplier fields to their source tables as two key/description
        ''' pairs: DeptoAjustes (key, Clave) with NombreDepto (Descripcion), and ProvAjuste (key,
        ''' RFC) with NombreProveedor (NombreComercial). Each pair lets the description follow the
        ''' key entered.
        ''' </summary>
        Public Sub ImportConfigGeneral()

            Dim BookEO As CLS_BookInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook(BookName)
            Dim DeptoBLL As New InventCore.BusinessLayer.CLS_DepartamentoBAL()
            Dim ProviderBLL As New InventCore.BusinessLayer.CLS_SupplierBAL

            Try

                ' FieldClass first serves as the search criteria. Once a match exists it is
                ' replaced by the stored field, so Save updates that stored record rather than the
                ' criteria object.
                Dim FieldClass As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()

                'Departamento Ajuste - Clave
                FieldClass.FieldName = "DeptoAjustes"
                FieldClass.SectionType = "E"
                FieldClass.TemplateId = BookEO.TemplateId
                Dim matchedFields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(FieldClass)
                If (Not matchedFields Is Nothing) Then
                    If (matchedFields.Count > 0) Then
                        FieldClass = matchedFields.Item(0)
                        FieldClass.BindingField = "Clave"
                        ' GetBinding receives the source column and the stored field's
                        ' Description. Its result becomes the binding table the field reads from.
                        FieldClass.BindingTable = DeptoBLL.GetBinding("Clave", FieldClass.Description)
                        ' Marking the code field as the key is what ties the two fields of a pair
                        ' together. The matching description field below is explicitly set to
                        ' False.
                        FieldClass.isKeyField = True
                        FieldClass.Save()
                    End If
                End If

                'Departamento Ajuste - Descripcion
                Dim FieldClass1 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                FieldClass1.FieldName = "NombreDepto"
                FieldClass1.SectionType = "E"
                FieldClass1.TemplateId = BookEO.TemplateId
                Dim matchedFields1 As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(FieldClass1)
                If (Not matchedFields1 Is Nothing) Then
                    If (matchedFields1.Count > 0) Then
                        FieldClass1 = matchedFields1.Item(0)
                        FieldClass1.BindingField = "Descripcion"
                        FieldClass1.BindingTable = DeptoBLL.GetBinding("Descripcion", FieldClass1.Description)
                        FieldClass1.isKeyField = False
                        FieldClass1.Save()
                    End If
                End If

                'Proveedor Ajuste - Clave
                Dim FieldClass2 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                FieldClass2.FieldName = "ProvAjuste"
                FieldClass2.SectionType = "E"
                FieldClass2.TemplateId = BookEO.TemplateId
                Dim matchedFields2 As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(FieldClass2)
                If (Not matchedFields2 Is Nothing) Then
                    If (matchedFields2.Count > 0) Then
                        FieldClass2 = matchedFields2.Item(0)
                        FieldClass2.BindingField = "RFC"
                        ' The supplier key is the RFC. InsertaRegistrosDefault seeds ProvAjuste
                        ' with "99", the same RFC it makes sure a supplier exists for, so the
                        ' bound lookup can resolve it.
                        FieldClass2.BindingTable = ProviderBLL.GetBinding("RFC", FieldClass2.Description)
                        FieldClass2.isKeyField = True
                        FieldClass2.Save()
                    End If
                End If

                'Proveedor Ajuste - Nombre
                Dim FieldClass3 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                FieldClass3.FieldName = "NombreProveedor"
                FieldClass3.SectionType = "E"
                FieldClass3.TemplateId = BookEO.TemplateId
                Dim matchedFields3 As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(FieldClass3)

                If (Not matchedFields3 Is Nothing) Then
                    If (matchedFields3.Count > 0) Then
                        FieldClass3 = matchedFields3.Item(0)
                        FieldClass3.BindingField = "NombreComercial"
                        FieldClass3.BindingTable = ProviderBLL.GetBinding("NombreComercial", FieldClass3.Description)
                        FieldClass3.isKeyField = False
                        FieldClass3.Save()
                    End If
                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Seeds default data for three books. The configuration header gets one row only when it
        ''' has no row with num_doc above zero, and that step first makes sure the adjustment
        ''' supplier exists. COM_DocumentoGeneral and eProduct get their special-event handlers
        ''' added according to how many event rows each book already has.
        ''' </summary>
        Public Sub InsertaRegistrosDefault()
            Try
                ' The filter loads only stored rows with num_doc greater than zero. An empty
                ' result is taken to mean the configuration record has not been created yet.
                Dim BookDS As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BookName, "num_doc > 0")
                If (Not BookDS.HeaderTable Is Nothing) Then
                    If (BookDS.HeaderTable.Rows.Count = 0) Then
                        'If line does not exists, then creates a row
                        Dim SupplierEO As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo
                        Dim SupplierBLL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL With {.ConnectionString = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString}

                        Dim supplierDAL As New InventCore.BusinessLayer.CLS_SupplierBAL()
                        Dim EO_Supplier As New InventCore.EntityObjects.CLS_SupplierInfo()

                        ' The supplier is looked up through the InventCore business layer by RFC
                        ' "99", but it is created below through a different supplier business
                        ' object that uses the system connection string.
                        EO_Supplier = supplierDAL.GetSupplierByRFC("99")

                        ' Creates the supplier only when no supplier with RFC "99" is found, so
                        ' running this twice does not add a second supplier.
                        If IsNothing(EO_Supplier) Then
                            SupplierEO.RFC = "99"
                            SupplierEO.NombreComercial = "Proveedor para Ajustes"
                            SupplierEO.RazonSocial = "Proveedor para Ajustes"

                            SupplierBLL.Save(SupplierEO)
                        End If
                        '---------------------------------------
                        Dim myRow As DataRow
                        ' NewRow gives a row with the header table's schema. Each Item name below
                        ' must exist as a column, or the assignment throws and the whole method
                        ' stops.
                        myRow = BookDS.HeaderTable.NewRow()
                        '********CAMPOS FIJOS*******************
                        myRow.Item("NomEmpresa") = "Nombre de Empresa"
                        myRow.Item("PorcTolerancia") = "20"
                        ' Matches the RFC of the supplier ensured above, so the key bound by
                        ' ImportConfigGeneral points to an existing supplier.
                        myRow.Item("ProvAjuste") = "99"
                        myRow.Item("NombreProveedor") = "Proveedor para Ajustes"
                        myRow.Item("DeptoAjustes") = "99"
                        myRow.Item("NombreDepto") = "Departamento para Ajustes"
                        myRow.Item("ID_OC") = "2"
                        myRow.Item("ID_REQ") = "1"
                        myRow.Item("ID_RA") = "4"
                        myRow.Item("ID_RC") = "5"
                        myRow.Item("ID_SUR") = "3"
                        myRow.Item("ID_OCS") = "6"
                        myRow.Item("ID_OCF") = "7"
                        myRow.Item("ID_OCD") = "8"
                        ' Stamps the current local date and time into the read-only system date
                        ' field when the row is created.
                        myRow.Item("fhaSistema") = Now
                        myRow.Item("TopeDePrecios") = "N"
                        myRow.Item("PreciosConFecha") = "N"
                        myRow.Item("Contabilizar") = "N"

                        BookDS.HeaderTable.Rows.Add(myRow)
                        ' Rows.Add only changes the in-memory table; Update is the call that
                        ' writes the new row through the book dataset.
                        BookDS.Update()
                    End If
                End If

                'Carga registros default
                '----------DOCUMENTO GENERAL
                Dim bookBLL As New CoreFoundation.eBook.BusinessLayer.CLS_Book()
                ' The target book is found by name, and its Id is used both in the filter and in
                ' each new event row.
                Dim BookInfoEO As CLS_BookInfo = bookBLL.GetBook("COM_DocumentoGeneral")

                Dim SpecialEventBookEO As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_BookSpecialEvent
                'Obtiene el Id del Book de documentos
                Dim BookIdSeEvent As Integer = bookBLL.GetId(SpecialEventBookEO.BookName)
                Dim SpecialEventBook As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BookIdSeEvent, String.Format("BookId = {0}", BookInfoEO.Id))
                If (Not SpecialEventBook.HeaderTable Is Nothing) Then
                    ' The three blocks check only the row count, not the event type. Each Rows.Add
                    ' raises the count by one, so an empty table falls through all three in turn
                    ' (0 to 1 to 2 to 3), as long as Update keeps the rows in the table. With one
                    ' existing row, of any type, only OnValidate and OnNew are added.
                    If (SpecialEventBook.HeaderTable.Rows.Count = 0) Then
                        Dim myNewRow As DataRow
                        myNewRow = SpecialEventBook.HeaderTable.NewRow()
                        myNewRow.Item("BookId") = BookInfoEO.Id
                        myNewRow.Item("EventTypeId") = BookSpecialEventInfo.eEventType.OnLoad
                        myNewRow.Item("xBookDelegateName") = "comprasdeshabilitacontroles2"
                        SpecialEventBook.HeaderTable.Rows.Add(myNewRow)
                        SpecialEventBook.Update()
                    End If
                    If (SpecialEventBook.HeaderTable.Rows.Count = 1) Then
                        Dim myNewRow As DataRow
                        myNewRow = SpecialEventBook.HeaderTable.NewRow()
                        myNewRow.Item("BookId") = BookInfoEO.Id
                        myNewRow.Item("EventTypeId") = BookSpecialEventInfo.eEventType.OnValidate
                        myNewRow.Item("xBookDelegateName") = "comprasvalidadocumentogeneral"
                        SpecialEventBook.HeaderTable.Rows.Add(myNewRow)
                        SpecialEventBook.Update()
                    End If
                    ' Three or more existing event rows for this book skip all three blocks, so
                    ' nothing is added again on later runs.
                    If (SpecialEventBook.HeaderTable.Rows.Count = 2) Then
                        Dim myNewRow As DataRow
                        myNewRow = SpecialEventBook.HeaderTable.NewRow()
                        myNewRow.Item("BookId") = BookInfoEO.Id
                        myNewRow.Item("EventTypeId") = BookSpecialEventInfo.eEventType.OnNew
                        myNewRow.Item("xBookDelegateName") = "comprasenabledforreqcompra"
                        SpecialEventBook.HeaderTable.Rows.Add(myNewRow)
                        SpecialEventBook.Update()
                    End If
                End If

                '----------------NO.Producto---------------------
                Dim bookBLL_pr As New CoreFoundation.eBook.BusinessLayer.CLS_Book()
                ' Same pattern as above for the eProduct book, but with a single OnLoad handler,
                ' added only when that book has no special-event rows yet.
                Dim BookInfoEO_pr As CLS_BookInfo = bookBLL.GetBook("eProduct")

                Dim SpecialEventBookEO_pr As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_BookSpecialEvent
                'Obtiene el Id del Book de documentos
                Dim BookIdSeEvent_pr As Integer = bookBLL_pr.GetId(SpecialEventBookEO_pr.BookName)
                Dim SpecialEventBook_pr As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BookIdSeEvent_pr, String.Format("BookId = {0}", BookInfoEO_pr.Id))
                If (Not SpecialEventBook_pr.HeaderTable Is Nothing) Then
                    If (SpecialEventBook_pr.HeaderTable.Rows.Count = 0) Then
                        Dim myNewRow_pr As DataRow
                        myNewRow_pr = SpecialEventBook_pr.HeaderTable.NewRow()
                        myNewRow_pr.Item("BookId") = BookInfoEO_pr.Id
                        myNewRow_pr.Item("EventTypeId") = BookSpecialEventInfo.eEventType.OnLoad
                        myNewRow_pr.Item("xBookDelegateName") = "inventariosdeshabilitarclavearticulo"
                        SpecialEventBook_pr.HeaderTable.Rows.Add(myNewRow_pr)
                        SpecialEventBook_pr.Update()
                    End If
                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Returns the subset stored under SubSetName if one exists. Otherwise it creates, saves
        ''' and returns one for this book. It returns Nothing when the subset is missing and the
        ''' book's Id is not positive.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            Dim returnValue As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing

            Dim SubSetBLL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            Dim SubsetEO As CLS_SubsetInfo = SubSetBLL.GetSubSetConfiguration(SubSetName)

            If (Not SubsetEO Is Nothing) Then
                returnValue = SubsetEO
            Else
                Dim bookId As Integer = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetId(BookName)
                ' A bookId of zero or less means the book is not registered, so no subset is
                ' created and the method returns Nothing.
                If (bookId > 0) Then
                    SubsetEO = New CLS_SubsetInfo
                    With SubsetEO
                        .AllowEdit = True
                        ' The subset allows editing the existing configuration row but not adding
                        ' new rows, in line with the single record seeded by
                        ' InsertaRegistrosDefault.
                        .AllowNew = False
                        .Code = SubSetName
                        .DisplayEmailButton = False
                        .DisplayExcelButton = True
                        .DisplayPreviewButton = True
                        .SourceId = bookId
                        .SourceType = CLS_SubsetInfo.eSubSetSourceType.BOOK
                        .Title = "Configuracion General"
                        ' The Id returned by Save is written back into the entity, so the caller
                        ' receives the new subset with its stored Id rather than zero.
                        .Id = SubSetBLL.Save(SubsetEO)
                    End With
                    returnValue = SubsetEO
                End If
            End If

            Return returnValue
        End Function

    End Class

End Namespace

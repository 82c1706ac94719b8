' Stand-in for the default books of LORVAVEX.MINETRA.CoreFoundation.eBook (BusinessLayer.DefaultBooks) of the maker's
' framework (not available here): the framework's own books and the field lists of its default books (schema.md).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

    ''' <summary>Field lists and structures of the framework's books.</summary>
    Friend Module FrameworkBooks

        ''' <summary>A header ('E') or detail ('D') template field.</summary>
        Friend Function Fld(ByVal Name As String, ByVal Type As String, ByVal Description As String, ByVal TabIndex As Integer,
                            Optional ByVal Length As Integer = 50, Optional ByVal DefaultValue As String = "", Optional ByVal Section As String = "E") As CLS_Template_Fields
            Return New CLS_Template_Fields With {.FieldName = Name, .FieldType = Type, .Description = Description, .Length = Length,
                .Width = 112, .Coord_X = 5, .Coord_Y = 5 + TabIndex * 4, .TabIndex = TabIndex, .SectionType = Section, .DefaultValue = DefaultValue, .Letter = ""}
        End Function

        Friend Function Collection(ParamArray Fields() As CLS_Template_Fields) As CLS_Template_Field_Collection
            Dim c As New CLS_Template_Field_Collection
            c.AddRange(Fields)
            Return c
        End Function

        Friend Function BookStruct(ByVal AssemblyName As String, ByVal BookName As String, ByVal Description As String, ByVal Fields As CLS_Template_Field_Collection) As CLS_BookStructure
            Dim info As New CLS_BookInfo With {.Name = BookName, .Description = Description, .ModuleName = AssemblyName,
                .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login}
            Return New CLS_BookStructure(AssemblyName, info, Description, BookName, Fields)
        End Function

        ''' <summary>The books the framework itself keeps (created by the base CHK when missing).</summary>
        Friend Function GetStructures(ByVal AssemblyName As String) As List(Of CLS_BookStructure)
            Return New List(Of CLS_BookStructure) From {
                BookStruct(AssemblyName, "eAviso", "Avisos", Collection(
                    Fld("Fecha", "FECHA", "Fecha", 5), Fld("Usuario", "TEXTO", "Usuario", 10), Fld("Asunto", "TEXTO", "Asunto", 15, 255),
                    Fld("Mensaje", "TEXTO", "Mensaje", 20, 4000), Fld("Estatus", "TEXTO", "Estatus", 25, 10))),
                BookStruct(AssemblyName, "eCuentaContable", "Cuentas contables", Collection(
                    Fld("Cuenta", "TEXTO", "Cuenta", 5), Fld("Descripcion", "TEXTO", "Descripción", 10, 255), Fld("Nivel", "NUMERO", "Nivel", 15))),
                BookStruct(AssemblyName, "eDepartamentos", "Departamentos", Collection(
                    Fld("Clave", "TEXTO", "Clave", 5), Fld("Descripcion", "TEXTO", "Descripción", 10, 255), Fld("Nivel", "NUMERO", "Nivel", 15))),
                BookStruct(AssemblyName, "BookSpecialEvent", "Eventos especiales de los books", Collection(
                    Fld("BookId", "NUMERO", "Book", 5), Fld("EventTypeId", "NUMERO", "Evento", 10), Fld("xBookDelegateName", "TEXTO", "Delegado", 15, 255)))}
        End Function

        ''' <summary>Finds or creates a help (pick list) over a book's header table.</summary>
        Friend Function GetOrCreateHelp(ByVal Description As String, ByVal BookName As String, ByVal Field1 As String, ByVal Field2 As String) As Integer
            Dim bizHelp As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_HELP
            Dim help As New CLS_TabEstInfo With {.Description = Description}
            Dim found As List(Of CLS_TabEstInfo) = bizHelp.FindBy(help)
            If found IsNot Nothing AndAlso found.Count > 0 Then Return found(0).Id
            Dim book As CLS_BookInfo = New CLS_Book().GetBook(BookName)
            If book Is Nothing OrElse book.Id <= 0 Then Return 0
            help.Field1 = Field1
            help.Field2 = Field2
            help.Header1 = Field1
            help.Header2 = Field2
            help.TableName = book.HeaderTableName
            help.Code = "AF4-" & book.Id.ToString
            help.Status = CLS_TabEstInfo.eStatus.Active
            Return bizHelp.Save(help)
        End Function

    End Module

    ''' <summary>Field list of the client book, which the supplier book eSupplier reuses.</summary>
    Public Class Client
        Public Shared Function ClientsFieldCollection() As CLS_Template_Field_Collection
            Return FrameworkBooks.Collection(
                FrameworkBooks.Fld("Clave", "TEXTO", "Clave", 5), FrameworkBooks.Fld("RFC", "TEXTO", "RFC", 10, 20),
                FrameworkBooks.Fld("RFCType", "NUMERO", "Tipo de RFC", 15), FrameworkBooks.Fld("RazonSocial", "TEXTO", "Razón social", 20, 255),
                FrameworkBooks.Fld("NombreComercial", "TEXTO", "Nombre comercial", 25, 255), FrameworkBooks.Fld("Calle", "TEXTO", "Calle", 30, 255),
                FrameworkBooks.Fld("NoExterior", "TEXTO", "No. exterior", 35), FrameworkBooks.Fld("NoInterior", "TEXTO", "No. interior", 40),
                FrameworkBooks.Fld("Colonia", "TEXTO", "Colonia", 45, 255), FrameworkBooks.Fld("CodigoPostal", "TEXTO", "Código postal", 50, 10),
                FrameworkBooks.Fld("Localidad", "TEXTO", "Localidad", 55, 255), FrameworkBooks.Fld("Municipio", "TEXTO", "Municipio", 60, 255),
                FrameworkBooks.Fld("Estado", "TEXTO", "Estado", 65, 255), FrameworkBooks.Fld("IdEstado", "NUMERO", "Id estado", 70),
                FrameworkBooks.Fld("Pais", "TEXTO", "País", 75), FrameworkBooks.Fld("Referencia", "TEXTO", "Referencia", 80, 255),
                FrameworkBooks.Fld("Telefono", "TEXTO", "Teléfono", 85), FrameworkBooks.Fld("Telefono2", "TEXTO", "Teléfono 2", 90),
                FrameworkBooks.Fld("Fax", "TEXTO", "Fax", 95), FrameworkBooks.Fld("Email", "TEXTO", "Correo", 100, 255),
                FrameworkBooks.Fld("Web", "TEXTO", "Web", 105, 255), FrameworkBooks.Fld("DiasCredito", "NUMERO", "Días de crédito", 110),
                FrameworkBooks.Fld("CoreBusinessId", "NUMERO", "Giro", 115), FrameworkBooks.Fld("ExecutiveId", "NUMERO", "Ejecutivo", 120),
                FrameworkBooks.Fld("MarketSegmentId", "NUMERO", "Segmento", 125), FrameworkBooks.Fld("ParentId", "NUMERO", "Padre", 130),
                FrameworkBooks.Fld("IsActive", "NUMERO", "Activo", 135, 50, "1"))
        End Function
    End Class

    ''' <summary>Field list of the end-user (contact) book, which eSupplierUser reuses.</summary>
    Public Class EndUser
        Public Shared Function EndUserFieldCollection() As CLS_Template_Field_Collection
            Return FrameworkBooks.Collection(
                FrameworkBooks.Fld("ClientId", "NUMERO", "Cliente", 5), FrameworkBooks.Fld("SupplierId", "NUMERO", "Proveedor", 10),
                FrameworkBooks.Fld("Nombre", "TEXTO", "Nombre", 15, 255), FrameworkBooks.Fld("Email", "TEXTO", "Correo", 20, 255),
                FrameworkBooks.Fld("Telefono", "TEXTO", "Teléfono", 25))
        End Function
    End Class

    ''' <summary>Chart of accounts default book (eCuentaContable).</summary>
    Public Class CLS_CuentaContableBAL
        ''' <summary>Id of the help over the accounts book ("AYUDA-eCuentas(Nivel8)"), created when missing; 0 without the book.</summary>
        Public Shared Function GetHelp_CuentaNivel8() As Integer
            Return FrameworkBooks.GetOrCreateHelp("AYUDA-eCuentas(Nivel8)", "eCuentaContable", "Cuenta", "Descripcion")
        End Function
    End Class

    ''' <summary>Departments default book (eDepartamentos).</summary>
    Public Class CLS_DepartamentoBAL
        ''' <summary>Id of the help over the departments book ("AYUDA-eDepartamentos"), created when missing; 0 without the book.</summary>
        Public Function GetHelp_DepartamentoNivel8() As Integer
            Return FrameworkBooks.GetOrCreateHelp("AYUDA-eDepartamentos", "eDepartamentos", "Clave", "Descripcion")
        End Function
    End Class

    ''' <summary>Currencies default book (eCurrency).</summary>
    Public Class CLS_Currency
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return FrameworkBooks.BookStruct(AssemblyName, "eCurrency", "Monedas", FrameworkBooks.Collection(
                FrameworkBooks.Fld("Clave", "TEXTO", "Clave", 5), FrameworkBooks.Fld("Descripcion", "TEXTO", "Descripción", 10, 255),
                FrameworkBooks.Fld("TipoCambio", "NUMERO", "Tipo de cambio", 15, 50, "1")))
        End Function
    End Class

    ''' <summary>Product categories default book (eProductCategory).</summary>
    Public Class CLS_ProductCategoryBAL
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return FrameworkBooks.BookStruct(AssemblyName, "eProductCategory", "Categorías de productos", FrameworkBooks.Collection(
                FrameworkBooks.Fld("Clave", "TEXTO", "Clave", 5), FrameworkBooks.Fld("Descripcion", "TEXTO", "Descripción", 10, 255)))
        End Function
    End Class

End Namespace

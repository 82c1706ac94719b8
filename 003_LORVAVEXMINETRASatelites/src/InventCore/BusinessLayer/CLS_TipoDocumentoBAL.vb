Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace InventCore.BusinessLayer
    ''' <summary>
    ''' Business layer for the inventory document types (book INV_TipoDocumento). TipodeDocumento is
    ''' the number the documents, the views of CLS_DocumentoGeneralBAL and the ID_ fields of the
    ''' general configuration refer to.
    ''' </summary>
    Public Class CLS_TipoDocumentoBAL
        Public Const BookName As String = "INV_TipoDocumento"
        Public Const BindingName As String = "Binding-INV_TipoDocumento"
        Public Const SubSetName As String = "SubSet-INV_TipoDocumento"
        Public Const TemplateVersion As String = "4.0.5.6"

        Private m_EntityObjectDAL As CLS_TipoDocumentoDAL

        Public Sub New()
            m_EntityObjectDAL = New CLS_TipoDocumentoDAL
        End Sub

#Region "eBook"
        ''' <summary>
        ''' One header field per column the DAL reads and writes. The S/N columns get the Si/No help
        ''' and EntradaSalida the E/S help in AyudaTipoDocumento.
        ''' </summary>
        Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Dim Fields As New CLS_Template_Field_Collection
            ' The type number and the name identify a type; the type number is unique.
            Fields.Add(Campo("TipodeDocumento", "Tipo de Documento", "NUMERO", 1, True, True))
            Fields.Add(Campo("Nombre", "Nombre", "TEXTO", 2, True, False, 50, 400))
            Fields.Add(Campo("EntradaSalida", "Entrada o Salida", "TEXTO", 3, True, False, 1, 50))
            Fields.Add(Campo("AfectaExistenci", "Afecta Existencia", "TEXTO", 4, False, False, 1, 50))
            Fields.Add(Campo("GeneraSalida", "Genera Salida", "TEXTO", 5, False, False, 1, 50))
            Fields.Add(Campo("Modificable", "Modificable", "TEXTO", 6, False, False, 1, 50))
            Fields.Add(Campo("ControldePrecio", "Control de Precio", "TEXTO", 7, False, False, 1, 50))
            Fields.Add(Campo("Relacion1", "Relación 1", "NUMERO", 8, False))
            Fields.Add(Campo("Relacion2", "Relación 2", "NUMERO", 9, False))
            Fields.Add(Campo("NextFolio", "Siguiente Folio", "NUMERO", 10, False))
            Fields.Add(Campo("GeneraPoliza", "Genera Póliza", "TEXTO", 11, False, False, 1, 50))
            Return Fields
        End Function

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim MyBook As New CLS_BookInfo
                MyBook.Description = "Tipos de Documento Inventario"
                MyBook.HeaderTableName = "INV_TipoDocumentoENC"
                MyBook.DetailTableName = "INV_TipoDocumentoDET"
                MyBook.Name = BookName
                Dim MyTemplate As New CLS_Template
                MyTemplate.Description = "Tipos de Documento Inventario"
                MyTemplate.Fields = GetTemplateFieldCollection()
                Return New CLS_BookStructure(AssemblyName, MyBook, "Book para la captura de los tipos de documento de Inventarios.", MyTemplate)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_TipoDocumentoBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function
#End Region

#Region "Operaciones basicas"
        Public Function GetTipoDocumento() As List(Of CLS_TipoDocumentoInfo)
            Try
                Return m_EntityObjectDAL.GetTiposDocumento()
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_TipoDocumentoBAL.GetTipoDocumento: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Function GetEntityObject(ByVal Filtro As String) As CLS_TipoDocumentoInfo
            Try
                Return m_EntityObjectDAL.GetEntityObject(Filtro)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_TipoDocumentoBAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Id 0 inserts and returns the new Id; any other Id updates and returns that Id.
        ''' </summary>
        Public Function Save(ByVal EntityObject As CLS_TipoDocumentoInfo) As Integer
            Try
                If EntityObject Is Nothing Then Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                If EntityObject.Id = 0 Then Return m_EntityObjectDAL.Insert(EntityObject)
                m_EntityObjectDAL.Update(EntityObject)
                Return EntityObject.Id
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_TipoDocumentoBAL.Save: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
#End Region

#Region "Ayudas, filtros y subsets"
        ''' <summary>
        ''' Help listing the document types; the value picked is TipodeDocumento.
        ''' </summary>
        Public Function GetHelp_TipoDocumento() As Integer
            Return Ayuda(BookName, "TipodeDocumento", "Nombre")
        End Function

        ''' <summary>
        ''' Filter on TipodeDocumento for the template named NameBook; the same filter
        ''' CLS_DocumentoGeneralBAL builds for its views, so both find the one already stored.
        ''' </summary>
        Public Function GetFilter_TipoDocumento(ByVal NameBook As String, ByVal TipoDoc As String) As Integer
            Return New CLS_DocumentoGeneralBAL().GetFilter_TipoDocumento(NameBook, TipoDoc)
        End Function

        ''' <summary>
        ''' Attaches the E/S help to EntradaSalida and the Si/No help to the S/N columns of the
        ''' stored template.
        ''' </summary>
        Public Sub AyudaTipoDocumento()
            Dim Book As CLS_BookInfo = New CLS_Book().GetBook(BookName)
            Dim HelpSiNo As Integer = New CLS_SiNoBAL().GetHelp_SiNo()
            For Each FieldName As String In {"EntradaSalida", "AfectaExistenci", "GeneraSalida", "Modificable", "GeneraPoliza"}
                Dim Found As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = FieldName, .SectionType = "E", .TemplateId = Book.TemplateId})
                If Found IsNot Nothing AndAlso Found.Count > 0 Then
                    Found(0).HelpId = If(FieldName = "EntradaSalida", New CLS_EntradaSalidaBAL().GetHelp_EntradaSalida(), HelpSiNo)
                    Found(0).Save()
                End If
            Next
        End Sub

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Return SubsetCatalogo(BookName, "Tipos de Documento")
        End Function
#End Region

        ''' <summary>
        ''' Seeds the twelve movement types once, while the book has no rows. The numbers are the
        ''' ones the document views filter on and the general configuration's ID_ fields name.
        ''' </summary>
        Public Sub InsertaRegistrosDefault()
            Dim Columns As String() = {"TipodeDocumento", "Nombre", "EntradaSalida", "AfectaExistenci", "Modificable", "ControldePrecio", "Relacion1", "Relacion2", "GeneraSalida", "NextFolio", "GeneraPoliza"}
            ' Devolución al proveedor relates to Entrada por compra, devolución a departamento to
            ' Salida a departamento and Entrada por traspaso to Salida por traspaso (Relacion1).
            RegistrosDefault(BookName, Columns, {
                {"1", CLS_DocumentoGeneralBAL.ViewNameEC, "E", "S", "S", "C", "0", "0", "N", "1", "S"},
                {"2", CLS_DocumentoGeneralBAL.ViewNameSD, "S", "S", "S", "P", "0", "0", "N", "1", "S"},
                {"3", CLS_DocumentoGeneralBAL.ViewNameDP, "S", "S", "S", "P", "1", "0", "N", "1", "S"},
                {"4", CLS_DocumentoGeneralBAL.ViewNameDD, "E", "S", "S", "P", "2", "0", "N", "1", "S"},
                {"5", CLS_DocumentoGeneralBAL.ViewNameEE, "E", "S", "S", "C", "0", "0", "N", "1", "S"},
                {"6", CLS_DocumentoGeneralBAL.ViewNameSS, "S", "S", "N", "P", "0", "0", "N", "1", "S"},
                {"7", CLS_DocumentoGeneralBAL.ViewNameFA, "E", "N", "S", "C", "0", "0", "N", "1", "S"},
                {"8", CLS_DocumentoGeneralBAL.ViewNameSV, "S", "S", "S", "P", "0", "0", "N", "1", "S"},
                {"9", CLS_DocumentoGeneralBAL.ViewNameAS, "S", "S", "N", "P", "0", "0", "N", "1", "S"},
                {"10", CLS_DocumentoGeneralBAL.ViewNameAE, "E", "S", "N", "P", "0", "0", "N", "1", "S"},
                {"11", CLS_DocumentoGeneralBAL.ViewNameET, "E", "S", "N", "P", "12", "0", "N", "1", "S"},
                {"12", CLS_DocumentoGeneralBAL.ViewNameST, "S", "S", "N", "P", "0", "0", "N", "1", "S"}})
        End Sub

    End Class
End Namespace

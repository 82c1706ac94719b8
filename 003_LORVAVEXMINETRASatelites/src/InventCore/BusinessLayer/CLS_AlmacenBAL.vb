Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace InventCore.BusinessLayer
    ''' <summary>
    ''' Business layer for the warehouses (book INV_Almacenes). Each warehouse names the project
    ''' whose database it is (ProyectoID, a row of INV_Proyectos) and the document type its transfer
    ''' entries take (EntradaTraspaso).
    ''' </summary>
    Public Class CLS_AlmacenBAL
        ''' <summary>
        ''' BookName and SubSetName are copied from the data layer's constants, so this class and
        ''' CLS_AlmacenDAL always refer to the same book and subset.
        ''' </summary>
        Public Const BookName As String = CLS_AlmacenDAL.BookName
        Public Const SubSetName As String = CLS_AlmacenDAL.SubSetName

        ''' <summary>
        ''' Each instance of this class creates its own data layer object, and every data operation
        ''' in the class goes through it.
        ''' </summary>
        Private m_EntityObjectDAL As New CLS_AlmacenDAL

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Fields As New CLS_Template_Field_Collection
                Fields.Add(Campo("Descripcion", "Descripción", "TEXTO", 1, True, False, 100, 400))
                Fields.Add(Campo("ProyectoID", "Proyecto", "NUMERO", 2))
                Fields.Add(Campo("EntradaTraspaso", "Tipo Doc. Entrada Traspaso", "NUMERO", 3, False))
                ' The structure is titled "Almacenes Inventario". Any failure while building it is
                ' rewrapped with the method name, and the original exception is kept as the inner
                ' exception. The other wrapping methods in this class keep only the message.
                Return Estructura(AssemblyName, BookName, "Almacenes Inventario", Fields)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_AlmacenBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

#Region "Operaciones basicas"
        ''' <summary>
        ''' The warehouses with their project (num_doc, Descripcion, ProyectoId = the project's Clave).
        ''' </summary>
        Public Function GetEntity() As DataTable
            ' There is no Try here, so exceptions from the data layer reach the caller as thrown,
            ' without this class's prefix.
            Return m_EntityObjectDAL.GetEntity()
        End Function

        Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_AlmacenInfo
            Try
                ' This overload looks up the warehouse by its document number. The string overload
                ' below passes its filter text to the data layer unchanged.
                Return m_EntityObjectDAL.GetEntityObject(Num_Doc)
            Catch ex As Exception
                Dim texto As String = String.Format("CLS_AlmacenBAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(texto)
                ' The text is written to the console and thrown again as a plain Exception, so the
                ' caller loses the original exception type and inner exception.
                Throw New Exception(texto)
            End Try
        End Function

        Public Function GetEntityObject(ByVal Filtro As String) As CLS_AlmacenInfo
            Try
                Return m_EntityObjectDAL.GetEntityObject(Filtro)
            Catch ex As Exception
                Dim texto As String = String.Format("CLS_AlmacenBAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(texto)
                Throw New Exception(texto)
            End Try
        End Function

        Public Function Save(ByVal EntityObject As CLS_AlmacenInfo) As Integer
            Try
                ' The message for a Nothing entity is itself caught below, so the caller sees it
                ' prefixed with "CLS_AlmacenBAL.Save:".
                If EntityObject Is Nothing Then Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                ' An Id of 0 marks a new warehouse, and the method returns what Insert returns.
                ' Any other Id is updated, and that same Id is returned while Update's return
                ' value is ignored. For example, Id 7 goes to Update and the method returns 7.
                If EntityObject.Id = 0 Then Return m_EntityObjectDAL.Insert(EntityObject)
                m_EntityObjectDAL.Update(EntityObject)
                Return EntityObject.Id
            Catch ex As Exception
                Dim texto As String = String.Format("CLS_AlmacenBAL.Save: {0}", ex.Message)
                Console.WriteLine(texto)
                Throw New Exception(texto)
            End Try
        End Function
#End Region

        ''' <summary>
        ''' Help listing the warehouses; the value picked is the warehouse's ProyectoID, the key
        ''' the transfer and document Almacen fields hold.
        ''' </summary>
        Public Function GetHelp_Almacen() As Integer
            ' The returned Integer is the help id, which AyudaAlmacen stores in a template field's
            ' HelpId.
            Return Ayuda(BookName, "ProyectoID", "Descripcion")
        End Function

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            ' The default subset is found or created under the title "Almacenes".
            Return SubsetCatalogo(BookName, "Almacenes")
        End Function

        ''' <summary>
        ''' Attaches the project help to ProyectoID and the document type help to EntradaTraspaso.
        ''' </summary>
        Public Sub AyudaAlmacen()
            Dim Book As CLS_BookInfo = New CLS_Book().GetBook(BookName)
            ' Building the dictionary calls both BALs before any field is touched, so a failure in
            ' either help leaves both fields unchanged.
            Dim Helps As New Dictionary(Of String, Integer) From {
                {"ProyectoID", New CLS_ProyectosBAL().GetHelp_Proyectos()},
                {"EntradaTraspaso", New CLS_TipoDocumentoBAL().GetHelp_TipoDocumento()}}
            For Each Help As KeyValuePair(Of String, Integer) In Helps
                ' The lookup matches by field name, header section "E" and this book's template.
                ' Only the first match is updated, and a field that is not found is skipped
                ' without an error.
                Dim Found As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = Help.Key, .SectionType = "E", .TemplateId = Book.TemplateId})
                If Found IsNot Nothing AndAlso Found.Count > 0 Then
                    Found(0).HelpId = Help.Value
                    Found(0).Save()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Binds ProyectoID to the project list, so picking a project fills the field from
        ''' INV_Proyectos.
        ''' </summary>
        Public Sub ImportAlmacen()
            Dim Book As CLS_BookInfo = New CLS_Book().GetBook(BookName)
            Dim Found As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "ProyectoID", .SectionType = "E", .TemplateId = Book.TemplateId})
            If Found IsNot Nothing AndAlso Found.Count > 0 Then
                ' The binding table comes from the project BAL, keyed on its Clave column and
                ' labelled with the field's own description. Marking ProyectoID as a key field
                ' makes it the field whose value the binding is matched on.
                Found(0).BindingTable = New CLS_ProyectosBAL().GetBinding("Clave", Found(0).Description)
                Found(0).BindingField = "Clave"
                Found(0).isKeyField = True
                Found(0).Save()
            End If
        End Sub

    End Class
End Namespace

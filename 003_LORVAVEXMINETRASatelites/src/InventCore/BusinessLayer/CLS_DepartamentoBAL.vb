' Describes an eBook of departments (header table INV_DepartamentosENC) to the eBook framework and
' provides the business-layer entry points around it. GetBookStructure builds the book definition
' from the three template fields returned by GetTemplateFieldCollection. The remaining methods
' look up or create framework records tied to the book by its name: a help entry, field bindings,
' a default subset, a per-department filter and a default row. The help, binding, subset and
' filter lookups search first and save only when nothing is found, so repeated calls reuse the
' same record. Department reads and saves go through the shared CLS_DepartamentoDAL instance, and
' ReplicateToInvet copies one department into each matching project database.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.ClassFinder
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports System.Data.SqlClient

Namespace InventCore.BusinessLayer

Public Class CLS_DepartamentoBAL
#Region " Definitions for eBook Template"

    ''' <summary>
    ''' Key under which the framework registers the book. The binding and subset names below, and
    ''' the lookups in GetHelp_Departamento, GetBinding, GetOrCreateDefaultSubset and
    ''' InsertaRegistrosDefault, all derive from it.
    ''' </summary>
    Public Const BookName As String = "INV_Departamentos"

    ''' <summary>
    ''' These resolve at compile time to "Binding-INV_Departamentos" and "SubSet-INV_Departamentos".
    ''' They are the search keys for existing binding and subset records, so changing BookName
    ''' changes which stored records are found.
    ''' </summary>
    Public Const BindingName As String = "Binding-" & BookName
    Public Const SubSetName As String = "SubSet-" & BookName

    ''' <summary>
    ''' One data-access instance is created with the object and shared by GetEntityObject,
    ''' GetEntityObjects and Save. ReplicateToInvet creates its own instead.
    ''' </summary>
    Private m_EntityObjectDAL As CLS_DepartamentoDAL = New CLS_DepartamentoDAL
    
    ' Version of this template: 4.0.5.7
    Public Const TemplateVersion As String = "4.0.5.7"

    ''' <summary>
    ''' Builds the three capture fields in display order: BaseField 1 to 3, TabIndex 5, 10 and 15,
    ''' and Coord_Y 25, 45 and 65, so each field sits 20 units below the previous one in header
    ''' section "E". Only Clave is marked unique. Clave and Descripcion are mandatory, while
    ''' NumeroDepto is optional and limited to 3 characters.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Dim Mi_coleccion As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Dim Mi_campo As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

        Mi_campo = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        Mi_campo.BaseField = 1
        Mi_campo.Coord_X = 5
        Mi_campo.Coord_Y = 25
        Mi_campo.Description = "Clave"
        Mi_campo.FieldName = "Clave"
        Mi_campo.FieldType = "TEXTO"
        Mi_campo.Hide = False
        Mi_campo.isMandatory = True
        Mi_campo.Length = 50
        Mi_campo.Letter = ""
        Mi_campo.Read_Only = False
        Mi_campo.SectionType = "E"c
        Mi_campo.TabIndex = 5
        Mi_campo.Unique = True
        Mi_campo.Width = 112
        Mi_coleccion.Add(Mi_campo)
        Mi_campo = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        Mi_campo.BaseField = 2
        Mi_campo.Coord_X = 5
        Mi_campo.Coord_Y = 45
        Mi_campo.Description = "Descripción"
        Mi_campo.FieldName = "Descripcion"
        Mi_campo.FieldType = "TEXTO"
        Mi_campo.Hide = False
        Mi_campo.isMandatory = True
        Mi_campo.Length = 50
        Mi_campo.Letter = ""
        Mi_campo.Read_Only = False
        Mi_campo.SectionType = "E"c
        Mi_campo.TabIndex = 10
        Mi_campo.Width = 400
        Mi_coleccion.Add(Mi_campo)
        Mi_campo = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        Mi_campo.BaseField = 3
        Mi_campo.Coord_X = 5
        Mi_campo.Coord_Y = 65
        Mi_campo.Description = "Num. Depto Contable"
        Mi_campo.FieldName = "NumeroDepto"
        Mi_campo.FieldType = "CLAVE"
        Mi_campo.Hide = False
        Mi_campo.isMandatory = False
        Mi_campo.Length = 3
        Mi_campo.Letter = ""
        Mi_campo.Read_Only = False
        Mi_campo.SectionType = "E"c
        Mi_campo.TabIndex = 15
        Mi_campo.Width = 50
        'Para obtener el Help correspondiente al campo NumeroDepto
        Dim Ayuda As New CoreFoundation.eBook.BusinessLayer.CLS_HELP
        Dim TabEstTmp As New CLS_TabEstInfo
        ' Looks up the help entry whose description is "AYUDA-eDepartamentos". When none exists,
        ' the field is still added, only without a HelpId.
        TabEstTmp.Description = String.Format("AYUDA-{0}", "eDepartamentos")
        Dim lista_ayuda_Alm As List(Of CLS_TabEstInfo) = Ayuda.FindBy(TabEstTmp)
        If Not lista_ayuda_Alm Is Nothing AndAlso lista_ayuda_Alm.Count > 0 Then
            Mi_campo.HelpId = lista_ayuda_Alm(0).Id
        End If
        Mi_coleccion.Add(Mi_campo)

        Return Mi_coleccion
    End Function

    ''' <summary>
    ''' Crea una estructura para el eBook usando una lista de campos y un objeto eBook
    ''' </summary>
    ''' <returns>regresa el objeto con la estructura del Template</returns>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Dim RvBookStructure As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing
        Try
            ' Definición del objeto CLS_BookInfo
            Dim MyBook As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            MyBook.Description = "Departamentos Inventarios"
            MyBook.HeaderTableName = "INV_DepartamentosENC"
            MyBook.DetailTableName = "INV_DepartamentosDET"
            ' Name ties the book to BookName, which every other lookup in this class relies on.
            ' ModuleName records the assembly passed in by the caller.
            MyBook.Name = BookName
            MyBook.IsForModule = True
            MyBook.ModuleName = AssemblyName
            ' Configuracion del eTemplate
            Dim MyTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template
            MyTemplate.Description = "Departamentos Inventario"
            ' Fields are rebuilt on each call, so the help lookup for NumeroDepto runs again every
            ' time the structure is requested.
            MyTemplate.Fields = GetTemplateFieldCollection()
            ' Definicion del Book eTemplate
            RvBookStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, MyBook, "Book para la captura de los departamentos de Inventarios.", MyTemplate)
        Catch ex As Exception
            ' This wrapper keeps the original exception as InnerException and prefixes the method
            ' name to the message.
            Throw New Exception(String.Format("CLS_DepartamentoBAL.GetBookStructure: {0}", ex.Message), ex)
        End Try

        Return RvBookStructure
    End Function
#End Region

    ''' <summary>
    ''' Passes the filter and connection string straight to the data layer. On failure the message
    ''' is written to the console, and a new exception is thrown that carries only the prefixed
    ''' message text.
    ''' </summary>
    Public Function GetEntityObject(ByVal filtro As String, connString As String) As CLS_DepartamentoInfo
        Try
            Return m_EntityObjectDAL.GetEntityObject(filtro, connString)
        Catch ex As Exception
            Dim texto As String = String.Format("CLS_DepartamentoBAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(texto)
            Throw New Exception(texto)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same error handling as GetEntityObject. Which departments are returned is decided
    ''' by the data layer.
    ''' </summary>
    Public Function GetEntityObjects() As List(Of CLS_DepartamentoInfo)
        Try
            Return m_EntityObjectDAL.GetEntityObjects
        Catch ex As Exception
            Dim texto As String = String.Format("CLS_DepartamentoBAL.GetEntityObjects: {0}", ex.Message)
            Console.WriteLine(texto)
            Throw New Exception(texto)
        End Try
    End Function

    ''' <summary>
    ''' An Id of 0 marks a new department, and the result is whatever Insert returns. Any other Id
    ''' is updated in place and returned unchanged, so Id 12 returns 12.
    ''' </summary>
    Public Function Save(ByVal EntityObject As CLS_DepartamentoInfo) As Integer
        Dim res_value As Integer = 0
        Try
            If Not EntityObject Is Nothing Then
                Dim Obj_to_save As CLS_DepartamentoInfo = EntityObject
                If Obj_to_save.Id = 0 Then
                    res_value = Me.m_EntityObjectDAL.Insert(EntityObject)
                Else
                    Me.m_EntityObjectDAL.Update(EntityObject)
                    res_value = Obj_to_save.Id
                End If
                Return res_value
            Else
                ' A Nothing argument lands in the catch below, so callers see this message
                ' prefixed with "CLS_DepartamentoBAL.Save: ".
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
            End If
        Catch ex As Exception
            Dim texto As String = String.Format("CLS_DepartamentoBAL.Save: {0}", ex.Message)
            Console.WriteLine(texto)
            Throw New Exception(texto)
        End Try
    End Function

    ''' <summary>
    ''' Returns the Id of the help entry described as "AYUDA-INV_Departamentos", creating it over
    ''' the book's header table when it is absent. If the book is not found or its Id is not
    ''' positive, nothing is created and the default 0 is returned.
    ''' </summary>
    Public Function GetHelp_Departamento() As Integer
        Dim res_value As Integer

        Try
            Dim MyBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            MyBook = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(BookName)
            If Not MyBook Is Nothing AndAlso MyBook.Id > 0 Then
                ' *********************************************************
                'Para ver si ya existe el help 
                ' *********************************************************
                Dim Help As New CLS_TabEstInfo
                Dim BizHelp As New CoreFoundation.eBook.BusinessLayer.CLS_HELP
                Help.Description = String.Format("AYUDA-{0}", BookName)
                Dim ListaAyuda As List(Of CLS_TabEstInfo) = BizHelp.FindBy(Help)
                If Not ListaAyuda Is Nothing AndAlso ListaAyuda.Count > 0 Then
                    'Si ya existe el Help no hago nada
                    res_value = ListaAyuda(0).Id
                Else
                    'No encontre el Help, por lo tanto debo crearlo
                    Help.Field1 = "Clave"
                    Help.Field2 = "Descripcion"
                    Help.Header1 = "Clave"
                    Help.Header2 = "Descripcion"
                    ' The new help lists Clave and Descripcion from the header table that GetBook
                    ' reports for this book.
                    Help.TableName = MyBook.HeaderTableName
                    ' The code is built from the book Id, so book 8 gives "AF4-8".
                    Help.Code = "AF4-" + MyBook.Id.ToString
                    Help.Status = CLS_TabEstInfo.eStatus.Active
                    res_value = BizHelp.Save(Help)
                End If
            End If


            Return res_value
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the Id of the binding record for one field of this book, inserting it when FindBy
    ''' returns no match for the definition built below. Returns 0 when the book has no positive Id.
    ''' </summary>
    Public Function GetBinding(ByVal FieldName As String, ByVal FieldDescription As String) As Integer
        Dim TabEstDef As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
        Dim ListTabEst As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo)
        Dim BinDal As New CoreFoundation.eBook.DataLayer.CLS_TAB_EST
        Try
            ' The book Id comes from CLS_Conf_Bloq and the header table name from CLS_MAESTRA,
            ' both keyed by BookName.
            Dim BookId As Integer = New CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq().GetBookId(BookName)
            If BookId > 0 Then
                Dim DatTemp As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                ' The code combines the book Id and field name, so book 7 with "NumeroDepto" gives
                ' "7-NumeroDepto".
                TabEstDef.Code = String.Format("{0}-{1}", BookId, FieldName)
                TabEstDef.Description = BindingName
                TabEstDef.TableName = DatTemp.GetHeaderTableName(BookName)
                TabEstDef.Field1 = FieldName
                TabEstDef.Header1 = FieldDescription
                ListTabEst = BinDal.FindBy(TabEstDef)
                If Not ListTabEst Is Nothing AndAlso ListTabEst.Count > 0 Then
                    Return ListTabEst(0).Id
                Else
                    'No lo encontre por lo tanto debo insertarlo
                    Return BinDal.Insert(TabEstDef)
                End If
            Else
                Return 0
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Obtiene el SubSet relacionado a los Departamentos
    ''' </summary>
    Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
        ' Returns the stored subset configuration named SubSetName. If there is none and the book
        ' is registered, it creates one over the book with editing, new rows, Excel and preview
        ' enabled, and returns Nothing when neither exists. Exceptions are not caught here.
        Dim DefaultSubSet As CLS_SubsetInfo = Nothing
        Dim SubSetBiz As New CLS_SubSet
        Dim DefaultSubSetTmp As CLS_SubsetInfo = SubSetBiz.GetSubSetConfiguration(SubSetName)
        If Not DefaultSubSetTmp Is Nothing Then
            DefaultSubSet = DefaultSubSetTmp
        Else
            ' The book is looked up only when no subset exists, so an existing configuration is
            ' returned without checking the book.
            Dim BookId As Integer = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetId(BookName)
            If BookId > 0 Then
                DefaultSubSet = New CLS_SubsetInfo
                DefaultSubSet.AllowEdit = True
                DefaultSubSet.AllowNew = True

                DefaultSubSet.Code = SubSetName
                DefaultSubSet.DisplayEmailButton = False
                DefaultSubSet.DisplayExcelButton = True
                DefaultSubSet.DisplayPreviewButton = True
                ' SourceId and SourceType tie the subset to the book. The Id returned by Save is
                ' written back, so the caller receives the stored subset.
                DefaultSubSet.SourceId = BookId
                DefaultSubSet.SourceType = CLS_SubsetInfo.eSubSetSourceType.eBook
                DefaultSubSet.Title = "Todos los Departamentos"

                ' Se manda a guardar
                DefaultSubSet.Id = SubSetBiz.Save(DefaultSubSet)
            End If
        End If
        Return DefaultSubSet
    End Function

    ''' <summary>
    ''' Returns the Id of a template filter that restricts the named book to one department key,
    ''' creating it on first use. Existing filters are found by description alone, so CveDepto "99"
    ''' on template 12 searches for "Solo Departamento: 99 Book: 12". That text must stay identical
    ''' between calls for the filter to be reused.
    ''' </summary>
    Public Function GetFilter_CveDepto(ByVal NameBook As String, ByVal CveDepto As String) As Integer
        Try
            Dim Book As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(NameBook)
            Dim TemplateId As Integer = Book.TemplateId
            Dim FilterId As Integer
            Dim NewFilter As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters
            NewFilter.FilterDescription = "Solo Departamento: " & CveDepto & " Book: " & TemplateId.ToString
            Dim TemplateFilters As List(Of CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters) = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(NewFilter)
            If Not TemplateFilters Is Nothing AndAlso TemplateFilters.Count > 0 Then
                FilterId = TemplateFilters(0).FilterId
            Else
                ' The new filter carries a selection string, for example "[Clave] = '99'". It also
                ' carries one detail row describing the same condition on the Clave header field,
                ' with "99" as the default value.
                NewFilter.TemplateId = TemplateId
                NewFilter.FilterSelection = "[Clave] = '" & CveDepto & "'"
                Dim NewFilterDet As New CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail
                NewFilterDet.VariableName = "@ftro1"
                NewFilterDet.Concatena = "Y"
                NewFilterDet.FieldName = "Clave"
                NewFilterDet.FieldDescription = "Clave"
                NewFilterDet.FieldBookType = "TEXTO"
                NewFilterDet.SectionType = "E"
                NewFilterDet.Operator = "="
                NewFilterDet.DefValue = CveDepto
                NewFilter.FilterCollection = New List(Of CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                NewFilter.FilterCollection.Add(NewFilterDet)
                ' Save returns the new filter Id, which is returned just like an Id found by the
                ' search.
                FilterId = NewFilter.Save()
            End If
            Return FilterId
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Seeds the department book with a single row, key "99" described as the adjustments
    ''' department, only when reading rows with num_doc &gt; 0 returns none. If the header table is
    ''' Nothing, nothing is written, and once any row exists later calls do nothing.
    ''' </summary>
    Public Sub InsertaRegistrosDefault()
        Try
            Dim BookSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BookName, "num_doc > 0")
            If Not BookSet.HeaderTable Is Nothing AndAlso BookSet.HeaderTable.Rows.Count = 0 Then
                Dim New_Reg As DataRow = BookSet.HeaderTable.NewRow()
                New_Reg("Clave") = "99"
                New_Reg("Descripcion") = "Departamento para Ajustes"
                BookSet.HeaderTable.Rows.Add(New_Reg)
                ' Update writes the added row back through the same CLS_BookDataset that was built
                ' from the book name and row filter.
                BookSet.Update()
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Copies department Num_Doc into project databases, but only when the general configuration
    ''' record with Num_Doc = 1 has TipoAlmacen equal to 1. For every warehouse row, its ProyectoID
    ''' is matched against the deserialized projects. The department is then replicated to each
    ''' matching project's system connection string, so a project referenced by two warehouse rows
    ''' receives it twice.
    ''' </summary>
    Public Function ReplicateToInvet(ByVal Num_Doc As Integer) As Integer
        Dim res As Integer = 0
        Try
            Dim ConfigGeneralBO As New CLS_ConfigGeneralBAL
            Dim EntObj As CLS_ConfigGeneralInfo
            EntObj = ConfigGeneralBO.GetEntityObject("Num_Doc = 1")

            If EntObj.TipoAlmacen = 1 Then
                Dim MiDataLayer As New CLS_DepartamentoDAL
                Dim AlmacenDAL As New CLS_AlmacenDAL
                Dim ProyectoBiz = New CLS_Project()
                Dim ProyectosMaestros = ProyectoBiz.DeserializeProjects()
                Dim tabla As DataTable = AlmacenDAL.GetEntity()
                For Each reg As DataRow In tabla.Rows
                    Dim ProyectoId As Integer = reg("ProyectoID")

                    For Each Proyecto As CLS_ProjectInfo In ProyectosMaestros
                        If Proyecto.Id = ProyectoId Then
                            Dim P As CLS_Config99 = ProyectoBiz.GetConnectionStringsObject(Proyecto)
                            ' The department is read again for each match. When it does not exist,
                            ' nothing is replicated and no error is raised.
                            Dim Departamento As CLS_DepartamentoInfo = MiDataLayer.GetEntityObject(Num_Doc)
                            If Not Departamento Is Nothing Then
                                MiDataLayer.Replicate(Departamento, P.SystemConnectionString)
                            End If
                        End If
                    Next
                Next
            End If

            Return res
        Catch ex As Exception
            ' Same console-and-rethrow handling as the other data methods, carrying only the
            ' prefixed message text.
            Dim texto As String = String.Format("CLS_DepartamentoBAL.ReplicateToInvet: {0}", ex.Message)
            Console.WriteLine(texto)
            Throw New Exception(texto)
        End Try
    End Function
End Class
End Namespace

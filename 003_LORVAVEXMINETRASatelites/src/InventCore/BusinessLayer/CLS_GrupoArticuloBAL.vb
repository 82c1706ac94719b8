' Defines and maintains the eBook catalog for inventory article groups. GetBookStructure wraps the
' book's table names with the field layout from GetTemplateFieldCollection. Save sends records to
' the data layer. ReplicateToInvet copies one record into each matching project database.
' GetHelp_GrupoArticulo, GetOrCreateDefaultSubset, ImportGrupoArticulo and AyudaGrupoArticulo all
' look up the already registered book by BookName, so the book must exist before they are called.
' The two last methods then change saved detail fields so they bind to, and get help from,
' department data.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports System.Data.SqlClient
Imports System.Data
Imports LORVAVEX.MINETRA.Satelites.VentCore.DataLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook


Namespace InventCore.BusinessLayer

Public Class CLS_GrupoArticuloBAL
    ''' <summary>
    ''' BookName is the key for finding the stored book. It also forms the help table description
    ''' "AYUDA-INV_Grupos" in GetHelp_GrupoArticulo.
    ''' </summary>
    Public Const BookName As String = "INV_Grupos"
    Public Const BindingName As String = "Binding-INV_Grupos"
    ''' <summary>
    ''' SubSetName is both the lookup key and the Code given to a newly created subset, so a subset
    ''' created once is found again by later calls.
    ''' </summary>
    Public Const SubSetName As String = "SubSet-INV_Grupos"

    ''' <summary>
    ''' Created once per instance in the constructor and used by Save; ReplicateToInvet creates its
    ''' own separate instance.
    ''' </summary>
    Private m_EntityObjectDAL As CLS_GrupoArticuloDAL

    Public Const TemplateVersion As String = "4.0.5.7"

    Public Sub New()
        m_EntityObjectDAL = New CLS_GrupoArticuloDAL()
    End Sub

#Region "eBOOK Configuration"

    ''' <summary>
    ''' Builds seven header fields (SectionType "E") and three detail fields ("D"). Header fields
    ''' stack vertically at X 5, with Y rising by 20 from 25 to 145. TabIndex rises by 5 from 5 to
    ''' 50 across all ten fields, so new fields need a free TabIndex slot to keep tab order.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Dim BookFields As New eBook.BusinessLayer.CLS_Template_Field_Collection

        Dim ClsBookHelp As New eBook.BusinessLayer.CLS_HELP
        Dim TabEstInfo As New eBook.EntityObjects.CLS_TabEstInfo
        TabEstInfo.Description = "AYUDA-eCuentas(Nivel8)"
        ' The help table is found by its description. When the lookup returns Nothing or an empty
        ' list, the account fields below are added without a HelpId.
        Dim HelpCollection As List(Of eBook.EntityObjects.CLS_TabEstInfo) = ClsBookHelp.FindBy(TabEstInfo)

        Dim Field As New eBook.BusinessLayer.CLS_Template_Fields

        Field = New eBook.BusinessLayer.CLS_Template_Fields
        ' Only Tipo, Clave and Descripcion are given a BaseField value; the account and detail
        ' fields leave it unset.
        Field.BaseField = 3
        Field.Coord_X = 5
        Field.Coord_Y = 25
        Field.Description = "Tipo"
        Field.FieldName = "Tipo"
        Field.FieldType = "NUMERO"
        Field.Hide = False
        Field.isMandatory = True
        Field.Length = 50
        Field.Letter = "A"
        Field.Read_Only = False
        Field.SectionType = "E"c
        Field.TabIndex = 5
        Field.Width = 112
        BookFields.Add(Field)

        Field = New eBook.BusinessLayer.CLS_Template_Fields
        Field.BaseField = 1
        Field.Coord_X = 5
        Field.Coord_Y = 45
        Field.Description = "Clave"
        Field.FieldName = "Clave"
        Field.FieldType = "TEXTO"
        Field.Hide = False
        Field.isMandatory = True
        Field.Length = 50
        Field.Letter = ""
        Field.Read_Only = False
        Field.SectionType = "E"c
        Field.TabIndex = 10
        ' Clave is the only field marked Unique, so it identifies a group within the book.
        Field.Unique = True
        Field.Width = 112
        BookFields.Add(Field)

        Field = New eBook.BusinessLayer.CLS_Template_Fields
        Field.BaseField = 2
        Field.Coord_X = 5
        Field.Coord_Y = 65
        Field.Description = "Descripción"
        Field.FieldName = "Descripcion"
        Field.FieldType = "TEXTO"
        Field.Hide = False
        Field.isMandatory = True
        Field.Length = 100
        Field.Letter = ""
        Field.Read_Only = False
        Field.SectionType = "E"c
        Field.TabIndex = 15
        Field.Width = 400
        BookFields.Add(Field)

        Field = New eBook.BusinessLayer.CLS_Template_Fields
        Field.Coord_X = 5
        Field.Coord_Y = 85
        Field.Description = "Cuenta Almacen"
        Field.FieldName = "CveCon36"
        Field.FieldType = "TEXTO"
        Field.Hide = False
        Field.isMandatory = False
        Field.Length = 50
        Field.Letter = ""
        Field.Read_Only = False
        Field.SectionType = "E"c
        Field.TabIndex = 20
        Field.Width = 112
        ' The first matching help table's Id is attached to each account field: CveCon36,
        ' CveGas36, CveIng36, CveCos36 and the detail field CuentaContable.
        If HelpCollection IsNot Nothing AndAlso HelpCollection.Count > 0 Then
            Field.HelpId = HelpCollection(0).Id
        End If
        BookFields.Add(Field)

        Field = New eBook.BusinessLayer.CLS_Template_Fields
        Field.Coord_X = 5
        Field.Coord_Y = 105
        Field.Description = "Cuenta Gasto"
        Field.FieldName = "CveGas36"
        Field.FieldType = "TEXTO"
        Field.Hide = False
        Field.isMandatory = False
        Field.Length = 50
        Field.Letter = ""
        Field.Read_Only = False
        Field.SectionType = "E"c
        Field.TabIndex = 25
        Field.Width = 112
        If HelpCollection IsNot Nothing AndAlso HelpCollection.Count > 0 Then
            Field.HelpId = HelpCollection(0).Id
        End If
        BookFields.Add(Field)

        Field = New eBook.BusinessLayer.CLS_Template_Fields
        Field.Coord_X = 5
        Field.Coord_Y = 125
        Field.Description = "Cuenta Ingreso"
        Field.FieldName = "CveIng36"
        Field.FieldType = "TEXTO"
        Field.Hide = False
        Field.isMandatory = False
        Field.Length = 50
        Field.Letter = ""
        Field.Read_Only = False
        Field.SectionType = "E"c
        Field.TabIndex = 30
        Field.Width = 112
        If HelpCollection IsNot Nothing AndAlso HelpCollection.Count > 0 Then
            Field.HelpId = HelpCollection(0).Id
        End If
        BookFields.Add(Field)

        Field = New eBook.BusinessLayer.CLS_Template_Fields
        Field.Coord_X = 5
        Field.Coord_Y = 145
        Field.Description = "Cuenta Costo"
        Field.FieldName = "CveCos36"
        Field.FieldType = "TEXTO"
        Field.Hide = False
        Field.isMandatory = False
        Field.Length = 50
        Field.Letter = ""
        Field.Read_Only = False
        Field.SectionType = "E"c
        Field.TabIndex = 35
        Field.Width = 112
        If HelpCollection IsNot Nothing AndAlso HelpCollection.Count > 0 Then
            Field.HelpId = HelpCollection(0).Id
        End If
        BookFields.Add(Field)

        ' Detail section fields get no coordinates, only TabIndex and Width.
        Field = New eBook.BusinessLayer.CLS_Template_Fields
        Field.Description = "Clave Departamento"
        Field.FieldName = "CveDepto"
        Field.FieldType = "TEXTO"
        Field.Hide = False
        Field.isMandatory = False
        Field.Length = 50
        Field.Letter = ""
        Field.Read_Only = False
        Field.SectionType = "D"c
        Field.TabIndex = 40
        Field.Width = 110
        BookFields.Add(Field)

        Field = New eBook.BusinessLayer.CLS_Template_Fields
        Field.Description = "Departamento"
        Field.FieldName = "Departamento"
        Field.FieldType = "TEXTO"
        Field.Hide = False
        Field.isMandatory = False
        Field.Length = 50
        Field.Letter = ""
        Field.Read_Only = False
        Field.SectionType = "D"c
        Field.TabIndex = 45
        Field.Width = 210
        BookFields.Add(Field)

        Field = New eBook.BusinessLayer.CLS_Template_Fields
        Field.Description = "Cuenta Contable"
        Field.FieldName = "CuentaContable"
        Field.FieldType = "TEXTO"
        Field.Hide = False
        Field.isMandatory = False
        Field.Length = 50
        Field.Letter = ""
        Field.Read_Only = False
        Field.SectionType = "D"c
        Field.TabIndex = 50
        Field.Width = 110
        If HelpCollection IsNot Nothing AndAlso HelpCollection.Count > 0 Then
            Field.HelpId = HelpCollection(0).Id
        End If
        BookFields.Add(Field)

        Return BookFields

    End Function

    ''' <summary>
    ''' AssemblyName is used twice: as the book's ModuleName and as the first argument of the
    ''' structure constructor. Any failure is rethrown with the method name prefixed, and the
    ''' original exception is kept as the inner exception.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Dim EFileBookInfo As eBook.EntityObjects.CLS_BookInfo
        Dim EFileTemplate As eBook.BusinessLayer.CLS_Template

        Dim ClasificadorBookStruct As eBook.BusinessLayer.CLS_BookStructure = Nothing

        Try

            EFileBookInfo = New eBook.EntityObjects.CLS_BookInfo
            EFileBookInfo.Description = "Grupos de Articulos Inventario"
            ' Header and detail rows are stored in separate tables; GetHelp_GrupoArticulo later
            ' points its help table at the header table.
            EFileBookInfo.HeaderTableName = "INV_GruposENC"
            EFileBookInfo.DetailTableName = "INV_GruposDET"
            EFileBookInfo.Name = BookName
            EFileBookInfo.IsForModule = True
            EFileBookInfo.ModuleName = AssemblyName

            EFileTemplate = New eBook.BusinessLayer.CLS_Template()
            EFileTemplate.Description = "Grupos de Articulos Inventario"
            EFileTemplate.Fields = GetTemplateFieldCollection()

            ClasificadorBookStruct = New eBook.BusinessLayer.CLS_BookStructure(
                AssemblyName,
                EFileBookInfo,
                "Book para la captura de Grupos de Articulos de Inventarios.",
                EFileTemplate)

        Catch ex As Exception
            Throw New Exception(String.Format("CLS_GrupoArticuloBAL.GetBookStructure: {0}", ex.Message), ex)
        End Try

        Return ClasificadorBookStruct
    End Function

#End Region

    ''' <summary>
    ''' A record with Id 0 is inserted, and the DAL's return value becomes the result. Any other Id
    ''' is updated and returned unchanged. For example, Id 0 returns whatever Insert yields, while
    ''' Id 12 updates and returns 12. Errors are written to the console and rethrown as a new
    ''' exception with a prefixed message.
    ''' </summary>
    Public Overloads Function Save(ByVal EntityObject As EntityObjects.CLS_GrupoArticuloInfo) As Integer
        Dim Result As Integer = 0
        Try

            If Not EntityObject Is Nothing Then
                With EntityObject
                    If .Id = 0 Then
                        'Inserta un objeto
                        Result = m_EntityObjectDAL.Insert(EntityObject)
                    Else
                        'Actuliza un Objeto
                        m_EntityObjectDAL.Update(EntityObject)
                        Result = .Id
                    End If
                End With
                Return Result
            End If
            ' Reached only when EntityObject is Nothing. The method's own Catch rewraps it, so the
            ' caller sees the message prefixed with "CLS_GrupoArticuloBAL.Save:".
            Throw New Exception("No recibí el parámetro correcto para guardar los datos.")

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_GrupoArticuloBAL.Save: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
#Region "Obtiene la Ayuda para obtener la clave de GrupoArticulo"

    ''' <summary>
    ''' Returns the Id of this book's help table, creating the table on first use. If the book is
    ''' not registered or has Id 0, Result keeps its default and 0 is returned.
    ''' </summary>
    Public Function GetHelp_GrupoArticulo() As Integer
        Try
            Dim BookHI As eBook.EntityObjects.CLS_BookInfo = (New eBOOK.BusinessLayer.CLS_Book).GetBook(BookName)
            Dim Result As Integer
            If Not BookHI Is Nothing AndAlso BookHI.Id > 0 Then
                Dim Tab As New eBook.EntityObjects.CLS_TabEstInfo
                Dim HelpBL As New eBook.BusinessLayer.CLS_HELP

                ' The description is set before the search and stays on Tab when it is saved. A
                ' help table created here is therefore found by the same search on later calls
                ' instead of being created again.
                Tab.Description = String.Format("AYUDA-{0}", BookName)
                Dim Tbls As List(Of eBook.EntityObjects.CLS_TabEstInfo) = HelpBL.FindBy(Tab)
                If Not Tbls Is Nothing AndAlso Tbls.Count > 0 Then
                    Result = Tbls.Item(0).Id
                Else
                    ' The new help table shows the Clave, Descripcion and Tipo columns of the
                    ' book's header table.
                    Tab.Field1 = "Clave"
                    Tab.Field2 = "Descripcion"
                    Tab.Field3 = "Tipo"
                    Tab.Header1 = "Clave"
                    Tab.Header2 = "Descripcion"
                    Tab.Header3 = "Tipo"
                    Tab.TableName = BookHI.HeaderTableName
                    ' The code joins a fixed prefix with the book Id; for example, a book with Id
                    ' 7 gives "AF4-7".
                    Tab.Code = "AF4-" + BookHI.Id.ToString()
                    Tab.Status = eBook.EntityObjects.CLS_TabEstInfo.eStatus.Active
                    ' The Save result becomes the returned help Id.
                    Result = HelpBL.Save(Tab)
                End If
            End If
            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#Region "SubSet"

    ''' <summary>
    ''' Returns the stored subset configuration, creating a default one only when none exists.
    ''' Returns Nothing when no subset exists and the book Id is not greater than 0.
    ''' </summary>
    Public Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
        Dim Result As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing

        Dim SubSet As New eBook.BusinessLayer.InternalBooks.CLS_SubSet
        Dim Info As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
        Info = SubSet.GetSubSetConfiguration(SubSetName)
        If Not Info Is Nothing Then
            Result = Info
        Else
            Dim BookId As Integer = (New eBOOK.BusinessLayer.CLS_Book).GetId(BookName)
            If BookId > 0 Then
                Info = New eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                Info.AllowEdit = True
                Info.AllowNew = True
                Info.Code = SubSetName
                Info.DisplayEmailButton = False
                Info.DisplayExcelButton = True
                Info.DisplayPreviewButton = True
                Info.SourceId = BookId
                Info.SourceType = eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.eBOOK
                Info.Title = "Grupo de Artículos"
                ' The Id from Save is written back so the caller receives the persisted Id along
                ' with the settings.
                Info.Id = SubSet.Save(Info)
                Result = Info
            End If
        End If

        Return Result
    End Function

#End Region

#Region "Replicador"
    ''' <summary>
    ''' Every row from CLS_AlmacenDAL.GetEntity is compared against every deserialized project by
    ''' ProyectoID. For each match, document Num_Doc is reloaded and replicated through that
    ''' project's SystemConnectionString. Rows sharing a ProyectoID replicate the same document
    ''' again. Result is never changed, so every completed call returns 0.
    ''' </summary>
    Public Function ReplicateToInvet(ByVal Num_Doc As Integer) As Integer
        Try

            Dim v_EntityObject As CLS_GrupoArticuloInfo
            Dim v_EntityObjectDAL As CLS_GrupoArticuloDAL
            Dim Result As Integer = 0
            v_EntityObjectDAL = New CLS_GrupoArticuloDAL
            Dim DalAlmacen As New CLS_AlmacenDAL
            Dim BLProject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            Dim Projects As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
            Dim EmpresasTbl As DataTable
            Projects = BLProject.DeserializeProjects()
            EmpresasTbl = DalAlmacen.GetEntity()
            For Each Row As DataRow In EmpresasTbl.Rows
                ' CInt raises an error on a null or non-numeric ProyectoID. The Catch below then
                ' stops the loop, and projects not yet reached are not replicated.
                Dim ProyectoID As Integer = CInt(Row("ProyectoID"))
                For Each Proyecto As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In Projects
                    If Proyecto.Id = ProyectoID Then
                        Dim ConfigObj As CLS_Config99 = BLProject.GetConnectionStringsObject(Proyecto)
                        ' The document is fetched separately for each matching project. If Num_Doc
                        ' does not exist, nothing is replicated and no error is raised.
                        v_EntityObject = v_EntityObjectDAL.GetEntityObject(Num_Doc)
                        If v_EntityObject IsNot Nothing Then
                            v_EntityObjectDAL.Replicate(v_EntityObject, ConfigObj.SystemConnectionString)
                        End If
                    End If
                Next
            Next
            Return Result
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_GrupoArticuloBAL.ReplicateToInvet: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
#End Region

#Region "Templates para empresas"
    ''' <summary>
    ''' Binds the saved detail fields to department data. CveDepto is linked to the department Clave
    ''' column and marked as key field; Departamento is linked to Descripcion and is not a key. The
    ''' book is read before the Try, but its TemplateId is read inside it, so a missing book fails
    ''' there and goes through the Catch.
    ''' </summary>
    Public Sub ImportGrupoArticulo()
       Dim BookInfo As eBook.EntityObjects.CLS_BookInfo = (New eBOOK.BusinessLayer.CLS_Book()).GetBook(BookName)
      Dim DepartamentoBL As New CLS_DepartamentoBAL
       Dim SupplierBL As New CLS_SupplierBAL
       Try
       'Departamento biding
       Dim Field As New eBook.BusinessLayer.CLS_Template_Fields
             Field.FieldName = "CveDepto"
             Field.SectionType = "D"c
             Field.TemplateId = BookInfo.TemplateId
             ' Saved fields are found by FieldName, SectionType and TemplateId. If no match is
             ' found, that binding is skipped without error.
             Dim Fields As eBOOK.BusinessLayer.CLS_Template_Field_Collection = eBook.BusinessLayer.CLS_Template_Fields.FindBy(Field)
             If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
              Field = Fields(0)
              ' The department layer supplies the binding table for the Clave column, using this
              ' field's description.
              Field.BindingTable = DepartamentoBL.GetBinding("Clave", Field.Description)
              Field.BindingField = "Clave"
              Field.isKeyField = True
              Field.Save()
             End If

            'Departamento Descripcion Biding
            Dim Field2 As New eBook.BusinessLayer.CLS_Template_Fields
             Field2.FieldName = "Departamento"
             Field2.SectionType = "D"c
             Field2.TemplateId = BookInfo.TemplateId
             Dim Fields2 As eBOOK.BusinessLayer.CLS_Template_Field_Collection = eBook.BusinessLayer.CLS_Template_Fields.FindBy(Field2)
              If Fields2 IsNot Nothing AndAlso Fields2.Count > 0 Then
              Field2 = Fields2(0)
              ' Same lookup and save as above, but for the Descripcion column of department data.
              Field2.BindingTable = DepartamentoBL.GetBinding("Descripcion", Field2.Description)
              Field2.BindingField = "Descripcion"
              Field2.isKeyField = False
              Field2.Save()
              End If
        Catch ex As Exception
           Throw ex
       End Try

    End Sub

    ''' <summary>
    ''' Attaches the department help table to the saved CveDepto detail field, so the key can be
    ''' chosen from departments. The book must already be registered, because its TemplateId is used
    ''' in the search.
    ''' </summary>
    Public Sub AyudaGrupoArticulo()
    Dim BookInfo As eBook.EntityObjects.CLS_BookInfo = (New eBOOK.BusinessLayer.CLS_Book()).GetBook(BookName)
    Try
        Dim DepartamentoBL As New CLS_DepartamentoBAL
        ' The department help Id is obtained before the field lookup, so it is requested even when
        ' no matching field is found.
        Dim HelpId As Integer = DepartamentoBL.GetHelp_Departamento()
        Dim field As New eBook.BusinessLayer.CLS_Template_Fields
        field.FieldName = "CveDepto"
        field.SectionType = "D"c
        field.TemplateId = BookInfo.TemplateId
        Dim Fields As eBOOK.BusinessLayer.CLS_Template_Field_Collection = eBook.BusinessLayer.CLS_Template_Fields.FindBy(field)
        If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
        field = Fields(0)
        ' If no CveDepto field is found, nothing is saved and the call ends silently.
        field.HelpId = HelpId
        field.Save()
        End If

    Catch ex As Exception
          Throw ex
    End Try
    End Sub
#End Region


End Class

End Namespace

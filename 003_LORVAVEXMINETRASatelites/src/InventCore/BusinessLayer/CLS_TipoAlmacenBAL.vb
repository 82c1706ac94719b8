' Defines the warehouse-type catalog on the eBook framework: a two-field book template (Clave,
' Descripcion), saving entities through a data-layer object, get-or-create lookups for a help
' entry, a field binding and a default subset, seeding of two starter rows, and copying one record
' into each project's system database. The constants BookName, BindingName and SubSetName are the
' keys that tie these lookups together. The help, binding and subset methods only create anything
' once the book exists with an Id above zero. Until then they return 0 or Nothing instead of
' failing.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace InventCore.BusinessLayer
Public Class CLS_TipoAlmacenBAL

    'Variables
    Public Const BookName = "INV_TipoAlmacen"
    ''' <summary>
    ''' BindingName and SubSetName are search keys. GetBinding matches binding rows by BindingName,
    ''' and GetOrCreateDefaultSubset finds its configuration by SubSetName, so renaming either one
    ''' makes the next call create a new entry instead of finding the old one.
    ''' </summary>
    Public Const BindingName = "Binding-INV_TipoAlmacen"
    Public Const SubSetName = "SubSet-INV_TipoAlmacen"
    ''' <summary>
    ''' Created once in the constructor and used only by Save. ReplicateToInvet builds its own
    ''' data-layer instance.
    ''' </summary>
    Dim m_EntityObjectDAL As DataLayer.CLS_TipoAlmacenDAL

    Public Sub New()

        m_EntityObjectDAL = New DataLayer.CLS_TipoAlmacenDAL

    End Sub

#Region " Book "

    Public Const TemplateVersion = "4.0.5.6"

    ''' <summary>
    ''' Each field gets a fresh CLS_Template_Fields before its properties are set, so the two
    ''' collection entries are separate objects. Clave sits at Y 25 with TabIndex 5 and Descripcion
    ''' at Y 45 with TabIndex 10, so tab order follows the vertical layout.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

        Dim iOut As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Dim iField As New eBook.BusinessLayer.CLS_Template_Fields

        '---
        iField = New eBook.BusinessLayer.CLS_Template_Fields
        With iField
            .BaseField = 1
            .Coord_X = 5
            .Coord_Y = 25
            .Description = "Clave"
            .FieldName = "Clave"
            .FieldType = "TEXTO"
            .Hide = False
            .isMandatory = True
            .Length = 50
            .Letter = ""
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 5
            ' Only Clave is marked Unique. Descripcion values may repeat.
            .Unique = True
            .Width = 112
        End With
        iOut.Add(iField)

        iField = New eBook.BusinessLayer.CLS_Template_Fields
        With iField
            .BaseField = 2
            .Coord_X = 5
            .Coord_Y = 45
            .Description = "Descripción"
            .FieldName = "Descripcion"
            .FieldType = "TEXTO"
            .Hide = False
            .isMandatory = True
            .Length = 50
            .Letter = ""
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 10
            .Width = 400
        End With
        iOut.Add(iField)

        Return iOut

    End Function

    ''' <summary>
    ''' Combines the book metadata (name, header and detail table names) with the template from
    ''' GetTemplateFieldCollection into one CLS_BookStructure for the given assembly.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure

        Dim iOut As eBook.BusinessLayer.CLS_BookStructure = Nothing

        '------------

        Try

            Dim iInfo As New eBook.EntityObjects.CLS_BookInfo
            iInfo.Description = "Tipos de Almacé Inventario"
            iInfo.HeaderTableName = "INV_TipoAlmacenENC"
            iInfo.DetailTableName = "INV_TipoAlmacenDET"
            iInfo.Name = BookName

            Dim iTemplate As New eBook.BusinessLayer.CLS_Template
            iTemplate.Description = "Tipos de Almacé Inventario"
            iTemplate.Fields = GetTemplateFieldCollection()

            iOut = New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, iInfo, "Book para la captura de tipo de almacén de Inventarios.", iTemplate)

        Catch ex As Exception
            ' The original exception is passed as the inner exception, so its stack trace is kept
            ' under the prefixed message.
            Throw New Exception(String.Format("CLS_TipoAlmacenBAL.GetBookStructure: {0}", ex.Message), ex)
        End Try

        Return iOut

    End Function

#End Region

#Region "Operaciones basicas"

    ''' <summary>
    ''' An Id of exactly 0 means a new record: the value returned by Insert is passed back. Any
    ''' other Id, including a negative one, goes to Update and the caller gets that same Id back.
    ''' </summary>
    Public Function Save(ByVal EntityObject As EntityObjects.CLS_TipoAlmacenInfo) As Integer

        Dim iOut As Integer = 0

        Try

            If Not EntityObject Is Nothing Then

                With EntityObject
                    'insert entity
                    If .Id = 0 Then
                        iOut = m_EntityObjectDAL.Insert(EntityObject)
                    Else
                        'update entity
                        m_EntityObjectDAL.Update(EntityObject)
                        iOut = .Id
                    End If
                End With

                Return iOut

            Else
                ' This Throw is inside the Try, so the catch below rewraps it. The caller sees
                ' "CLS_TipoAlmacenBAL.Save: No recibí el parámetro correcto para guardar los
                ' datos."
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
            End If

        Catch ex As Exception
            Dim iMsg As String = String.Format("CLS_TipoAlmacenBAL.Save: {0}", ex.Message)
            Console.WriteLine(iMsg)
            ' Only the message text is carried forward. The inner exception and its stack trace
            ' are dropped, and the message is also written to the console.
            Throw New Exception(iMsg)
        End Try

    End Function

#End Region

#Region " Preconfigurados "

    ''' <summary>
    ''' Returns the Id of the help entry described as "AYUDA-INV_TipoAlmacen", creating it on the
    ''' first call. If the book is missing or its Id is not above zero, no Return runs and the
    ''' function yields the Integer default, 0.
    ''' </summary>
    Public Function GetHelp_TipoAlmacen() As Integer

        Try

            Dim iBook As eBook.EntityObjects.CLS_BookInfo = (New eBOOK.BusinessLayer.CLS_Book).GetBook(BookName)

            If Not iBook Is Nothing Then
                If iBook.Id > 0 Then

                    Dim iEntity As New eBook.EntityObjects.CLS_TabEstInfo
                    Dim iBLHelp As New eBook.BusinessLayer.CLS_HELP

                    iEntity.Description = String.Format("AYUDA-{0}", BookName)
                    ' The search uses only Description, because the other fields are filled in
                    ' after the lookup. An existing entry is therefore reused even if its columns
                    ' differ.
                    Dim iList As List(Of eBook.EntityObjects.CLS_TabEstInfo) = iBLHelp.FindBy(iEntity)

                    If Not iList Is Nothing AndAlso iList.Count > 0 Then
                        Return iList(0).Id
                    Else
                        iEntity.Field1 = "Clave"
                        iEntity.Field2 = "Descripcion"
                        iEntity.Header1 = "Clave"
                        iEntity.Header2 = "Descripcion"
                        iEntity.TableName = iBook.HeaderTableName
                        ' The help code is built from the book Id; for example, book Id 12 gives
                        ' "AF4-12".
                        iEntity.Code = "AF4-" + iBook.Id.ToString
                        iEntity.Status = eBook.EntityObjects.CLS_TabEstInfo.eStatus.activo

                        Return iBLHelp.Save(iEntity)
                    End If

                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function


#End Region
#Region "Funciones para crear Datos maestros"

    ''' <summary>
    ''' Get-or-create for a binding row on one field of this book. It returns the first matching
    ''' row's Id, otherwise the Id from Insert, and returns 0 when the book Id is not above zero.
    ''' </summary>
    Public Function GetBinding(ByVal FieldName As String, ByVal FieldDescription As String) As Integer

        Dim iEntity As New eBook.EntityObjects.CLS_TabEstInfo
        Dim iList As List(Of eBook.EntityObjects.CLS_TabEstInfo)
        Dim MyDAl As New eBook.DataLayer.CLS_TAB_EST

        Try

            Dim iBookId As Integer = (New eBOOK.DataLayer.CLS_Conf_Bloq).GetBookId(BookName)

            If iBookId > 0 Then

                Dim MyDAlMaestra As New eBOOK.DataLayer.CLS_MAESTRA

                ' The code joins the book Id and field name; for example, Id 7 and "Clave" give
                ' "7-Clave". All five properties are set before FindBy, so they all take part in
                ' the match.
                iEntity.Code = String.Format("{0}-{1}", iBookId, FieldName)
                iEntity.Description = BindingName
                iEntity.TableName = MyDAlMaestra.GetHeaderTableName(BookName)
                iEntity.Field1 = FieldName
                iEntity.Header1 = FieldDescription

                iList = MyDAl.FindBy(iEntity)

                If Not iList Is Nothing AndAlso iList.Count > 0 Then
                    Return iList(0).Id
                Else
                    Return MyDAl.Insert(iEntity)
                End If

            Else
                Return 0
            End If

        Catch ex As Exception
            Throw ex
        End Try


    End Function

#End Region
#Region "SubSet"

    ''' <summary>
    ''' Returns the saved subset configuration named SubSetName or, if none exists yet, creates a
    ''' catalog subset over this book. It returns Nothing when the book Id is not above zero. There
    ''' is no Try here, so exceptions from the lookups reach the caller unchanged.
    ''' </summary>
    Public Function GetOrCreateDefaultSubset() As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

        Dim iOut As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing
        Dim iDAL As New eBook.BusinessLayer.InternalBooks.CLS_SubSet
        Dim iInfo As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

        iInfo = iDAL.GetSubSetConfiguration(SubSetName)

        If Not iInfo Is Nothing Then
            iOut = iInfo
        Else
            ' The book Id is read through CLS_Book.GetId, not through the CLS_Conf_Bloq lookup
            ' that GetBinding uses.
            Dim iBookId As Integer = (New eBOOK.BusinessLayer.CLS_Book).GetId(BookName)
            If iBookId > 0 Then

                iInfo = New eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                iInfo.AllowEdit = True
                iInfo.AllowNew = False
                iInfo.ReadOnly = True
                iInfo.Code = SubSetName
                iInfo.DisplayEmailButton = False
                iInfo.DisplayExcelButton = True
                iInfo.DisplayPreviewButton = True
                iInfo.SourceId = iBookId
                iInfo.SourceType = eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.catalogo
                iInfo.Title = "Tipos de Almacén"

                ' The Id returned by Save is stored on the object, so the returned configuration
                ' matches the saved record.
                iInfo.Id = iDAL.Save(iInfo)

                iOut = iInfo
            End If
        End If

        Return iOut

    End Function

#End Region
#Region "Inserta Registros Default"

    ''' <summary>
    ''' Seeds keys "1" Principal and "2" Secundario, but only when the header table loaded with
    ''' filter "num_doc &gt; 0" exists and has no rows. Any existing row skips seeding, so a
    ''' repeated call does not add duplicates to a populated table.
    ''' </summary>
    Public Sub InsertaRegistrosDefault()
        Try
            Dim MyDataset As New eBook.BusinessLayer.CLS_BookDataset(BookName, "num_doc > 0")
            If Not MyDataset.HeaderTable Is Nothing AndAlso MyDataset.HeaderTable.Rows.Count = 0 Then
                Dim iRow_Content As DataRow = MyDataset.HeaderTable.NewRow()
                iRow_Content.Item("Clave") = "1"
                iRow_Content.Item("Descripcion") = "Principal"
                MyDataset.HeaderTable.Rows.Add(iRow_Content)
                iRow_Content = MyDataset.HeaderTable.NewRow()
                iRow_Content.Item("Clave") = "2"
                iRow_Content.Item("Descripcion") = "Secundario"
                MyDataset.HeaderTable.Rows.Add(iRow_Content)
                ' One Update call sends both new rows together after they have been added to the
                ' table.
                MyDataset.Update()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' For every row returned by the warehouse data layer, finds the project whose Id equals that
    ''' row's ProyectoID. It then copies record Num_Doc into that project's system connection.
    ''' </summary>
    Public Function ReplicateToInvet(ByVal Num_Doc As Integer) As Integer

        Dim res As Integer = 0

        Dim iEntityObject As EntityObjects.CLS_TipoAlmacenInfo
        Dim iEntityObjectDal As DataLayer.CLS_TipoAlmacenDAL

        Try

            iEntityObjectDal = New DataLayer.CLS_TipoAlmacenDAL
            Dim dal As New DataLayer.CLS_AlmacenDAL
            Dim Project As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            Dim iProyectList As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
            iProyectList = Project.DeserializeProjects
            Dim iTable As DataTable
            iTable = dal.GetEntity

            For Each x As DataRow In iTable.Rows

                Dim Proyecto As Integer
                ' The ProyectoID column is converted to Integer implicitly. A null or non-numeric
                ' value throws here and ends up in the wrapped exception below.
                Proyecto = x("ProyectoID")

                For Each y In iProyectList
                    If y.Id = Proyecto Then
                        Dim iconfig99 As PROCNASA.BusinessLayer.CLS_Config99 = Project.GetConnectionStringsObject(y)
                        ' The record is read again for every matching project and warehouse row.
                        ' When GetEntityObject returns Nothing, that project is skipped without an
                        ' error.
                        iEntityObject = iEntityObjectDal.GetEntityObject(Num_Doc)
                        If Not iEntityObject Is Nothing Then
                            iEntityObjectDal.Replicate(iEntityObject, iconfig99.SystemConnectionString)
                        End If
                    End If
                Next


            Next

            Return res

        Catch ex As Exception
            ' As in Save, only the message is kept, prefixed with the class and method name.
            Dim iMsg As String = String.Format("CLS_TipoAlmacenBAL.ReplicateToInvet: {0}", ex.Message)
            Console.WriteLine(iMsg)
            Throw New Exception(iMsg)
        End Try

    End Function

End Class
End Namespace

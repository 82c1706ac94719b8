' Manages a yes/no catalog stored as an e-Book named by BookName. It describes the book's template
' and structure, and loads and saves entries through one CLS_SiNoDAL instance created in the
' constructor. It also finds or creates the supporting records the book relies on: a help entry, a
' field binding and a default subset. Each of these helpers first resolves the registered book id
' and returns 0 or Nothing when the book is not registered. It can also replicate a document to
' the system connections of the projects listed in the warehouse table, and seed the two default
' rows S/Si and N/No into an empty header table.
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace InventCore.BusinessLayer

Public Class CLS_SiNoBAL
    ''' <summary>
    ''' BookName, BindingName and SubSetName act as lookup keys in the shared eBook tables, so
    ''' renaming any of them makes the helpers miss existing records and create new ones.
    ''' </summary>
    Public Const BookName As String = "INV_SiNo"
    Public Const BindingName As String = "Binding-INV_SiNo"
    Public Const SubSetName As String = "SubSet-INV_SiNo"
    ''' <summary>
    ''' Shared by GetEntity and Save, so both use the same data-layer object for the life of this
    ''' instance.
    ''' </summary>
    Private m_EntityObjectDAL As DataLayer.CLS_SiNoDAL
    Public Const TemplateVersion As String = "4.0.5.6"

    Sub New()
        Me.m_EntityObjectDAL = New DataLayer.CLS_SiNoDAL
    End Sub

#Region "Template de e-Book"
    ''' <summary>
    ''' Returns the two captured text fields, Clave and Descripcion, in BaseField order 1 and 2.
    ''' They are stacked vertically at Y 25 and Y 45 with tab order 5 then 10.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Dim llave As New CLS_Template_Field_Collection
        Dim t_f As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        ' Replaces the instance created on the declaration line; a new instance is made before
        ' each field is filled and added.
        t_f = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        t_f.BaseField = 1
        t_f.Coord_X = 5
        t_f.Coord_Y = 25
        t_f.Description = "Clave"
        t_f.FieldName = "Clave"
        t_f.FieldType = "TEXTO"
        t_f.Hide = False
        t_f.isMandatory = True
        t_f.Length = 50
        t_f.Letter = ""
        t_f.Read_Only = False
        t_f.SectionType = "E"c
        t_f.TabIndex = 5
        ' Only Clave is marked Unique; Descripcion leaves Unique at its default.
        t_f.Unique = True
        t_f.Width = 112
        llave.Add(t_f)
        t_f = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        t_f.BaseField = 2
        t_f.Coord_X = 5
        t_f.Coord_Y = 45
        t_f.Description = "Descripción"
        t_f.FieldName = "Descripcion"
        t_f.FieldType = "TEXTO"
        t_f.Hide = False
        t_f.isMandatory = True
        t_f.Length = 50
        t_f.Letter = ""
        t_f.Read_Only = False
        t_f.SectionType = "E"c
        t_f.TabIndex = 10
        t_f.Width = 400
        llave.Add(t_f)

        Return llave
    End Function


    ''' <summary>
    ''' Combines the book info, header and detail table names and the template into a
    ''' CLS_BookStructure for the given assembly name. Any failure is rethrown with the method name
    ''' prefixed and the original exception kept as the inner exception.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure

        Dim bs As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        bs = Nothing

        Try
            Dim this_book As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            this_book = New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            this_book.Description = "Si o No Inventario"
            this_book.HeaderTableName = "INV_SiNoENC"
            this_book.DetailTableName = "INV_SiNoDET"
            this_book.Name = BookName

            Dim this_template As New CoreFoundation.eBook.BusinessLayer.CLS_Template
            this_template.Description = "Si o No Inventario"
            this_template.Fields = GetTemplateFieldCollection()

            bs = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, this_book, "Book para la captura de Si o No de Inventarios.", this_template)
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_SiNoBAL.GetBookStructure: {0}", ex.Message), ex)
        End Try

        Return bs

    End Function
#End Region
    ''' <summary>
    ''' Permite obtener un objeto de la clase CLS_SiNoInfo
    ''' </summary>
    Public Function GetEntity(ByVal num_doc As Integer) As CLS_SiNoInfo

        ' Returns whatever the data layer yields for the document number, with no extra check
        ' here.
        Return Me.m_EntityObjectDAL.GetEntityObject(num_doc)

    End Function

    ''' <summary>
    ''' An Id of 0 marks a new entity: Insert is called and its returned key is passed back, so an
    ''' insert returning 17 gives 17. Any other Id is updated in place and returned unchanged, so Id
    ''' 5 gives 5. Errors, including a Nothing argument, are written to the console and rethrown
    ''' with only the prefixed message, without an inner exception.
    ''' </summary>
    Public Function Save(ByVal EntityObject As CLS_SiNoInfo) As Integer

        Dim llave As Integer
        llave = 0
        Try
            If EntityObject IsNot Nothing Then
                With EntityObject
                    If .Id = 0 Then
                        llave = Me.m_EntityObjectDAL.Insert(EntityObject)

                    Else
                        Me.m_EntityObjectDAL.Update(EntityObject)
                        llave = .Id
                    End If
                End With

                Return llave

            Else
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")

            End If

        Catch ex As Exception
            Dim msg As String
            msg = String.Format("CLS_SiNoBAL.Save: {0}", ex.Message)
            System.Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function
#Region "Utiles"

    ''' <summary>
    ''' Finds or creates the help entry described as "AYUDA-" plus BookName and returns its id. The
    ''' result stays 0 when the book is not found or its id is not positive.
    ''' </summary>
    Public Function GetHelp_SiNo() As Integer

        Dim temAuxId As Integer

        Try
            Dim o_bno As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim b_inf As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            b_inf = o_bno.GetBook(BookName)

            If b_inf IsNot Nothing AndAlso b_inf.Id > 0 Then
                Dim AFS_EstF As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                Dim af_helpBA As New CoreFoundation.eBook.BusinessLayer.CLS_HELP

                AFS_EstF.Description = String.Format("AYUDA-{0}", BookName)
                Dim ayuda As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo)
                ' At this point the filter has only Description set; the column, table and code
                ' values below are filled only on the create path.
                ayuda = af_helpBA.FindBy(AFS_EstF)

                If ayuda IsNot Nothing AndAlso ayuda.Count > 0 Then
                    temAuxId = ayuda.Item(0).Id
                Else
                    AFS_EstF.Field1 = "Clave"
                    AFS_EstF.Field2 = "Descripcion"
                    AFS_EstF.Header1 = "Clave"
                    AFS_EstF.Header2 = "Descripcion"

                    AFS_EstF.TableName = b_inf.HeaderTableName
                    ' The code is built from the book id, so book id 12 gives "AF4-12".
                    AFS_EstF.Code = "AF4-" & b_inf.Id.ToString

                    AFS_EstF.Status = CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo.eStatus.Activo
                    temAuxId = af_helpBA.Save(AFS_EstF)
                End If
            End If


            Return temAuxId

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Finds or inserts the binding row for one header field and returns its id. A binding is
    ''' returned only when the book id is positive; otherwise the result is 0.
    ''' </summary>
    Public Function GetBinding(ByVal FieldName As String, ByVal FieldDescription As String) As Integer

        Dim TabEstInfo As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
        Dim myTabEstInfo As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo)
        Dim TabEstDAL As New CoreFoundation.eBook.DataLayer.CLS_TAB_EST

        Try
            Dim OwnerId As Integer
            Dim ConfBloq_DAL As New CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq
            OwnerId = ConfBloq_DAL.GetBookId(BookName)

            If OwnerId > 0 Then
                Dim bookmanager = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

                ' The code joins the book id and the field name, so book 12 with field "Clave"
                ' gives "12-Clave".
                TabEstInfo.Code = String.Format("{0}-{1}", OwnerId, FieldName)
                TabEstInfo.Description = BindingName
                TabEstInfo.TableName = bookmanager.GetHeaderTableName(BookName)
                TabEstInfo.Field1 = FieldName
                TabEstInfo.Header1 = FieldDescription

                ' Searches using the filter object with code, description, table, field and header
                ' set, and returns the first match's id if any. Otherwise it inserts the same
                ' object and returns the new id.
                myTabEstInfo = TabEstDAL.FindBy(TabEstInfo)
                If myTabEstInfo IsNot Nothing AndAlso myTabEstInfo.Count > 0 Then
                    Return myTabEstInfo.Item(0).Id

                Else
                    Return TabEstDAL.Insert(TabEstInfo)
                End If
            Else
                Return 0
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the stored subset configuration named SubSetName if one exists. Otherwise it creates
    ''' one only when the book id is positive, and returns Nothing when the book is not registered.
    ''' </summary>
    Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

        Dim subsetinfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
        subsetinfo = Nothing

        Dim subSetBalBase As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        Dim ws As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
        ws = subSetBalBase.GetSubSetConfiguration(SubSetName)
        If ws IsNot Nothing Then
            subsetinfo = ws
        Else
            Dim id_Book As Integer
            Dim bookBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            id_Book = bookBAL.GetId(BookName)

            If id_Book > 0 Then
                ws = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                ' The new subset disallows new rows, is read-only, and offers Excel export and
                ' preview but no email button.
                ws.AllowEdit = True
                ws.AllowNew = False
                ws.ReadOnly = True
                ws.Code = SubSetName
                ws.DisplayEmailButton = False
                ws.DisplayExcelButton = True
                ws.DisplayPreviewButton = True
                ws.SourceId = id_Book
                ws.SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.eBook
                ws.Title = "Si o No"
                ' Assigning the saved id back means the returned object carries its stored
                ' identity.
                ws.Id = subSetBalBase.Save(ws)
                subsetinfo = ws

            End If
        End If

        Return subsetinfo

    End Function

    ''' <summary>
    ''' Each warehouse row names a ProyectoID, and each project with that Id has its connection
    ''' strings resolved. The document is then replicated to that project's system connection.
    ''' Several warehouse rows with the same project cause repeated replication of the same
    ''' document.
    ''' </summary>
    Public Function ReplicateToInvet(ByVal Num_Doc As Integer) As Integer
        Dim Cont As New Integer
        Cont = 0

        Try

            Dim siNo As CLS_SiNoInfo
            Dim siNoDal As New CLS_SiNoDAL

            Dim Almacen As New CLS_AlmacenDAL

            'Creando una instancia de CLS_Project para obtener las conexiones
            Dim objProject As New CLS_Project()

            Dim proyectos As List(Of CLS_ProjectInfo) = objProject.DeserializeProjects


            'llenando el dataset
            Dim Ds As DataTable = Almacen.GetEntity()
            For Each row As DataRow In Ds.Rows
                Dim ProyectoID As Integer
                ' A non-numeric or DBNull value throws here and ends up in the Catch, which
                ' rethrows with a prefixed message.
                ProyectoID = CInt(row("ProyectoID"))

                For Each proy As CLS_ProjectInfo In proyectos
                    If proy.Id = ProyectoID Then
                        'recuperando la configuración
                        Dim admSys As CLS_Config99 = objProject.GetConnectionStringsObject(proy)
                        ' The document is reloaded for every matching project; when it is Nothing,
                        ' that project is skipped.
                        siNo = siNoDal.GetEntityObject(Num_Doc)
                        If siNo IsNot Nothing Then
                            siNoDal.Replicate(siNo, admSys.SystemConnectionString)
                        End If
                    End If
                Next
            Next

            Return Cont

        Catch ex As Exception
            Dim msg As String
            msg = String.Format("CLS_MarcaArticuloBAL.ReplicateToInvet: {0}", ex.Message)
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Loads the book's header rows with num_doc above 0. Only when that table exists and has no
    ''' rows does it add S/Si and N/No and persist them with Update, so calling it again after
    ''' seeding changes nothing.
    ''' </summary>
    Public Sub InsertaRegistrosDefault()
        Try
            Dim _eBook As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BookName, "num_doc > 0")
            If _eBook.HeaderTable IsNot Nothing Then
                If _eBook.HeaderTable.Rows.Count = 0 Then
                    Dim dr As DataRow = _eBook.HeaderTable.NewRow
                    dr("Clave") = "S"
                    dr("Descripcion") = "Si"
                    _eBook.HeaderTable.Rows.Add(dr)

                    dr = _eBook.HeaderTable.NewRow
                    dr("Clave") = "N"
                    dr("Descripcion") = "No"
                    _eBook.HeaderTable.Rows.Add(dr)

                    _eBook.Update()
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region
End Class
End Namespace

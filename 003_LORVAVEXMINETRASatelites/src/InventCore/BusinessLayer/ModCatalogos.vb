Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace InventCore.BusinessLayer
    ''' <summary>
    ''' The steps every inventory catalog BAL repeats (template field, book structure, help, binding,
    ''' default subset, seed rows and the warehouse databases a record is replicated to), written
    ''' once for the catalog classes that share that shape.
    ''' </summary>
    Friend Module ModCatalogos

        ''' <summary>
        ''' One header field. Fields are stacked 20 apart from Y 25, in tab order.
        ''' </summary>
        Friend Function Campo(ByVal FieldName As String, ByVal Description As String, ByVal FieldType As String, ByVal Position As Integer,
                              Optional ByVal Mandatory As Boolean = True, Optional ByVal Unique As Boolean = False,
                              Optional ByVal Length As Integer = 50, Optional ByVal Width As Integer = 112,
                              Optional ByVal Section As Char = "E"c) As CLS_Template_Fields
            Dim Field As New CLS_Template_Fields
            Field.BaseField = Position
            Field.Coord_X = 5
            Field.Coord_Y = 5 + (Position * 20)
            Field.Description = Description
            Field.FieldName = FieldName
            Field.FieldType = FieldType
            Field.Hide = False
            Field.isMandatory = Mandatory
            Field.Length = Length
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = Section
            Field.TabIndex = Position * 5
            Field.Unique = Unique
            Field.Width = Width
            Return Field
        End Function

        ''' <summary>
        ''' Book BookName with tables BookName &amp; "ENC" / "DET" and one template.
        ''' </summary>
        Friend Function Estructura(ByVal AssemblyName As String, ByVal BookName As String, ByVal Description As String,
                                   ByVal Fields As CLS_Template_Field_Collection) As CLS_BookStructure
            Dim Book As New CLS_BookInfo
            Book.Description = Description
            Book.HeaderTableName = BookName & "ENC"
            Book.DetailTableName = BookName & "DET"
            Book.Name = BookName
            Dim Template As New CLS_Template
            Template.Description = Description
            Template.Fields = Fields
            Return New CLS_BookStructure(AssemblyName, Book, String.Format("Book para la captura de {0}.", Description), Template)
        End Function

        ''' <summary>
        ''' Returns the help "AYUDA-" &amp; BookName, creating it over Field1/Field2 of the header
        ''' table when missing. 0 when the book is not registered.
        ''' </summary>
        Friend Function Ayuda(ByVal BookName As String, ByVal Field1 As String, ByVal Field2 As String, Optional ByVal Field3 As String = "") As Integer
            Dim Book As CLS_BookInfo = New CLS_Book().GetBook(BookName)
            If Book Is Nothing OrElse Book.Id <= 0 Then Return 0
            Dim Help As New CLS_TabEstInfo
            Dim HelpBAL As New CLS_HELP
            Help.Description = String.Format("AYUDA-{0}", BookName)
            Dim Found As List(Of CLS_TabEstInfo) = HelpBAL.FindBy(Help)
            If Found IsNot Nothing AndAlso Found.Count > 0 Then Return Found(0).Id
            Help.Field1 = Field1
            Help.Field2 = Field2
            Help.Header1 = Field1
            Help.Header2 = Field2
            If Field3 <> "" Then
                Help.Field3 = Field3
                Help.Header3 = Field3
            End If
            Help.TableName = Book.HeaderTableName
            Help.Code = "AF4-" & Book.Id.ToString
            Help.Status = CLS_TabEstInfo.eStatus.Activo
            Return HelpBAL.Save(Help)
        End Function

        ''' <summary>
        ''' Binding of one header column of BookName, found by "Binding-" &amp; BookName and the
        ''' code "BookId-FieldName"; 0 when the book is not registered.
        ''' </summary>
        Friend Function Enlace(ByVal BookName As String, ByVal FieldName As String, ByVal FieldDescription As String) As Integer
            Dim BookId As Integer = New CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq().GetBookId(BookName)
            If BookId <= 0 Then Return 0
            Dim TabEst As New CLS_TabEstInfo
            Dim TabEstDAL As New CoreFoundation.eBook.DataLayer.CLS_TAB_EST
            TabEst.Code = String.Format("{0}-{1}", BookId, FieldName)
            TabEst.Description = "Binding-" & BookName
            TabEst.TableName = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(BookName)
            TabEst.Field1 = FieldName
            TabEst.Header1 = FieldDescription
            Dim Found As List(Of CLS_TabEstInfo) = TabEstDAL.FindBy(TabEst)
            If Found IsNot Nothing AndAlso Found.Count > 0 Then Return Found(0).Id
            Return TabEstDAL.Insert(TabEst)
        End Function

        ''' <summary>
        ''' Returns the subset "SubSet-" &amp; BookName, creating it over the book when missing;
        ''' Nothing when the book is not registered.
        ''' </summary>
        Friend Function SubsetCatalogo(ByVal BookName As String, ByVal Title As String, Optional ByVal AllowNew As Boolean = True) As CLS_SubsetInfo
            Dim SubSetBAL As New CLS_SubSet
            Dim Subset As CLS_SubsetInfo = SubSetBAL.GetSubSetConfiguration("SubSet-" & BookName)
            If Subset IsNot Nothing Then Return Subset
            Dim BookId As Integer = New CLS_Book().GetId(BookName)
            If BookId <= 0 Then Return Nothing
            Subset = New CLS_SubsetInfo
            Subset.AllowEdit = True
            Subset.AllowNew = AllowNew
            Subset.Code = "SubSet-" & BookName
            Subset.DisplayEmailButton = False
            Subset.DisplayExcelButton = True
            Subset.DisplayPreviewButton = True
            Subset.SourceId = BookId
            Subset.SourceType = CLS_SubsetInfo.eSubSetSourceType.eBook
            Subset.Title = Title
            Subset.Id = SubSetBAL.Save(Subset)
            Return Subset
        End Function

        ''' <summary>
        ''' Returns the subset "SubSet-" &amp; ViewName, creating it over the view of that name when
        ''' missing; Nothing while the view does not exist.
        ''' </summary>
        Friend Function SubsetVista(ByVal ViewName As String) As CLS_SubsetInfo
            Dim SubSetBAL As New CLS_SubSet
            Dim Subset As CLS_SubsetInfo = SubSetBAL.GetSubSetConfiguration("SubSet-" & ViewName)
            If Subset IsNot Nothing Then Return Subset
            Dim ViewId As Integer = New CLS_Template(ViewName).Id
            If ViewId <= 0 Then Return Nothing
            Subset = New CLS_SubsetInfo
            Subset.Code = "SubSet-" & ViewName
            Subset.SourceType = CLS_SubsetInfo.eSubSetSourceType.View
            Subset.SourceId = ViewId
            Subset.Title = ViewName
            Subset.DisplayEmailButton = False
            Subset.DisplayExcelButton = True
            Subset.DisplayPreviewButton = True
            Subset.AllowNew = True
            Subset.AllowEdit = True
            Subset.ReadOnly = False
            Subset.Id = SubSetBAL.Save(Subset)
            Return Subset
        End Function

        ''' <summary>
        ''' Seeds Rows (one value per Column) only while the book has no row with num_doc &gt; 0,
        ''' so a second check adds nothing.
        ''' </summary>
        Friend Sub RegistrosDefault(ByVal BookName As String, ByVal Columns As String(), ByVal Rows As String(,))
            Dim BookSet As New CLS_BookDataset(BookName, "num_doc > 0")
            If BookSet.HeaderTable Is Nothing OrElse BookSet.HeaderTable.Rows.Count > 0 Then Exit Sub
            For r As Integer = 0 To Rows.GetUpperBound(0)
                Dim Row As DataRow = BookSet.HeaderTable.NewRow()
                For c As Integer = 0 To Columns.Length - 1
                    Row(Columns(c)) = Rows(r, c)
                Next
                BookSet.HeaderTable.Rows.Add(Row)
            Next
            BookSet.Update()
        End Sub

        ''' <summary>
        ''' System connection strings of the projects the warehouses point to, when the general
        ''' configuration has TipoAlmacen 1; empty otherwise. A project named by two warehouses is
        ''' listed twice, as the other catalogs replicate once per warehouse.
        ''' </summary>
        Friend Function ConexionesAlmacenes() As List(Of String)
            Dim Result As New List(Of String)
            If CDbl(New CLS_ConfigGeneralBAL().GetEntityObject("Num_Doc = 1").TipoAlmacen) <> 1 Then Return Result
            Dim ProjectBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            Dim Projects As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = ProjectBAL.DeserializeProjects()
            For Each Row As DataRow In New CLS_AlmacenDAL().GetEntity().Rows
                For Each Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In Projects
                    If Project.Id = CInt(Row("ProyectoID")) Then Result.Add(ProjectBAL.GetConnectionStringsObject(Project).SystemConnectionString)
                Next
            Next
            Return Result
        End Function

    End Module
End Namespace

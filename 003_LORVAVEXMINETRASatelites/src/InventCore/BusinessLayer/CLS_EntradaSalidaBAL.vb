' Defines and maintains the inventory entry/exit book. It describes the book's header template,
' makes sure the help lookup, default subset and field bindings exist in the eBook catalog, and
' seeds the two default records. It also saves entity objects through a data-layer object and
' copies one document to each linked project database. The book-name constants key every catalog
' lookup, and the help, subset and binding methods return 0 or Nothing until the book is
' registered with a positive Id. The get-or-create methods follow one pattern: search by a fixed
' key, return the first match's Id, otherwise build and save a new record.
Imports LORVAVEX.MINETRA.CoreFoundation.Catalogo

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer

Namespace InventCore.BusinessLayer
    Public Class CLS_EntradaSalidaBAL
        ''' <summary>
        ''' Book name used as the lookup key by the help, subset, binding and seeding methods, and
        ''' embedded in the help record's description as "AYUDA-INV_EntradaSalida".
        ''' </summary>
        Public Const BookName As String = "INV_EntradaSalida"
        ''' <summary>
        ''' Stored as the Description of every binding record GetBinding creates, so it is part of
        ''' the object used to search for an existing binding.
        ''' </summary>
        Public Const BindingName As String = "Binding-INV_EntradaSalida"
        ''' <summary>
        ''' Code under which the default subset is looked up and saved; changing it makes
        ''' GetOrCreateDefaultSubset miss the stored subset and create another.
        ''' </summary>
        Public Const SubSetName As String = "SubSet-INV_EntradaSalida"
        ''' <summary>
        ''' One data-layer instance reused by every Save call on this object; ReplicateToInvet
        ''' creates its own instead.
        ''' </summary>
        Dim m_EntityObjectDAL As New CLS_EntradaSalidaDAL
#Region "Configuración del Libro"
        Public Const TemplateVersion As String = "4.0.5.6"
        ''' <summary>
        ''' Builds the header fields of the book template; the FieldName values "Clave" and
        ''' "Descripcion" must match the column names written by InsertaRegistrosDefault and listed
        ''' by the help lookup.
        ''' </summary>
        Public Function GetTemplateFieldCollection() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim FieldCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim TemplateField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
#Region "Campos del template"
            ' Key field: mandatory and unique, placed at the top of the header section "E" with
            ' the lowest tab index, so it is entered first.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.BaseField = 1
            TemplateField.Coord_X = 5
            TemplateField.Coord_Y = 25
            TemplateField.Description = "Clave"
            TemplateField.FieldName = "Clave"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.isMandatory = True
            TemplateField.Length = 50
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 5
            TemplateField.Unique = True
            TemplateField.Width = 112
            FieldCollection.Add(TemplateField)

            ' Description field sits 20 units below the key (Y 45 against 25) at the same X, with
            ' tab index 10 following 5; unlike the key it sets no Unique flag.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.BaseField = 2
            TemplateField.Coord_X = 5
            TemplateField.Coord_Y = 45
            TemplateField.Description = "Descripción"
            TemplateField.FieldName = "Descripcion"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.isMandatory = True
            TemplateField.Length = 50
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 10
            TemplateField.Width = 400
            FieldCollection.Add(TemplateField)
#End Region

            Return FieldCollection
        End Function
        ''' <exclude />
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim BookStructure As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing
            Try
                Dim Book As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                Book.Description = "Entrada o Salida Inventario"
                ' Header and detail tables are named separately; GetHelp_EntradaSalida later reads
                ' the header table name from the stored book when it creates the help record.
                Book.HeaderTableName = "INV_EntradaSalidaENC"
                Book.DetailTableName = "INV_EntradaSalidaDET"
                Book.Name = BookName

                Dim BookTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template
                BookTemplate.Description = "Entrada o Salida Inventario"
                BookTemplate.Fields = GetTemplateFieldCollection()

                ' Combines the caller's assembly name, the book description and the template built
                ' above into one structure returned to the caller.
                BookStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, Book, "Book para la captura si es entrada o salida de Inventarios.", BookTemplate)

            Catch ex As Exception
                ' The original exception is kept as inner exception, so callers receive either a
                ' built structure or an exception prefixed with the method name.
                Throw New Exception(String.Format("CLS_EntradaSalidaBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
            Return BookStructure
        End Function
#End Region
        Public Function Save(ByVal EntityObject As EntityObjects.CLS_EntradaSalidaInfo) As Integer
            Dim RegId As Integer = 0
            Try
                If EntityObject IsNot Nothing Then
                    With EntityObject
                        ' An Id of 0 marks a new record and Insert returns the Id the data layer
                        ' assigns; any other Id is updated in place and returned unchanged, so on
                        ' success the result is the record's Id.
                        If .Id = 0 Then
                            RegId = m_EntityObjectDAL.Insert(EntityObject)
                        Else
                            m_EntityObjectDAL.Update(EntityObject)
                            RegId = .Id
                        End If
                    End With
                    Return RegId
                Else
                    ' A Nothing argument is rejected here, and the catch below rewraps this like
                    ' any other failure.
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                End If

            Catch ex As Exception
                ' The rewrapped exception carries only the message text, not the original as inner
                ' exception, so the data-layer stack trace is lost after the message is written to
                ' the console.
                Dim strException As String = String.Format("CLS_DepartamentoBAL.Save: {0}", ex.Message)
                Console.WriteLine(strException)
                Throw New Exception(strException)
            End Try
        End Function
        ''' <summary>
        ''' Returns the Id of the help lookup record for this book, creating it on first use;
        ''' returns 0 when the book is not registered.
        ''' </summary>
        Public Function GetHelp_EntradaSalida() As Integer
            Try
                '------------------Configuracion del libro-------------------------------------------------------------
                Dim oBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetBook(BookName)
                Dim templateId As Integer = 0
                If oBook IsNot Nothing AndAlso oBook.Id > 0 Then
                    Dim oTabFilter As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                    Dim oBAL_TAB_EST As New CoreFoundation.eBook.BusinessLayer.CLS_HELP
                    ' The description "AYUDA-" plus the book name is the only search criterion set
                    ' at this point, so it alone identifies the help record.
                    oTabFilter.Description = String.Format("AYUDA-{0}", BookName)
                    Dim oTAB_EST As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = oBAL_TAB_EST.FindBy(oTabFilter)
                    If oTAB_EST IsNot Nothing AndAlso oTAB_EST.Count > 0 Then
                        templateId = oTAB_EST(0).Id
                    Else
                        ' The filter object is reused as the new record, so it keeps the
                        ' description set above and a later call finds it; its code joins "AF4-"
                        ' and the book Id, e.g. book Id 12 gives "AF4-12".
                        oTabFilter.Field1 = "Clave"
                        oTabFilter.Field2 = "Descripcion"
                        oTabFilter.Header1 = "Clave"
                        oTabFilter.Header2 = "Descripcion"
                        oTabFilter.TableName = oBook.HeaderTableName
                        oTabFilter.Code = "AF4-" & oBook.Id.ToString
                        oTabFilter.Status = CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo.eStatus.Activo
                        templateId = oBAL_TAB_EST.Save(oTabFilter)
                    End If
                End If
                Return templateId
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            Dim DefaultSubset As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing
            Dim Bal_SubSet As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            ' An existing subset with the fixed code is returned as stored; the defaults below
            ' never overwrite its settings.
            Dim EXisteDefaultSubSet As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Bal_SubSet.GetSubSetConfiguration(SubSetName)
            If EXisteDefaultSubSet IsNot Nothing Then
                DefaultSubset = EXisteDefaultSubSet
            Else
                Dim BookId As Integer = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetId(BookName)
                ' If the book is not registered no subset is created and Nothing is returned.
                If BookId > 0 Then
                    EXisteDefaultSubSet = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                    ' AllowEdit is set true while AllowNew is false and ReadOnly true; Excel and
                    ' preview buttons are shown and the e-mail button hidden.
                    EXisteDefaultSubSet.AllowEdit = True
                    EXisteDefaultSubSet.AllowNew = False
                    EXisteDefaultSubSet.ReadOnly = True
                    EXisteDefaultSubSet.Code = SubSetName
                    EXisteDefaultSubSet.DisplayEmailButton = False
                    EXisteDefaultSubSet.DisplayExcelButton = True
                    EXisteDefaultSubSet.DisplayPreviewButton = True
                    EXisteDefaultSubSet.SourceId = BookId
                    EXisteDefaultSubSet.SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.eBook
                    EXisteDefaultSubSet.Title = "Entrada o Salida"
                    ' The Id returned by Save is written back so the caller receives a subset
                    ' carrying the stored record's Id.
                    EXisteDefaultSubSet.Id = Bal_SubSet.Save(EXisteDefaultSubSet)
                    DefaultSubset = EXisteDefaultSubSet
                End If
            End If
            Return DefaultSubset
        End Function
        ''' <summary>
        ''' Returns the Id of the binding record for one field of this book, inserting it if absent;
        ''' returns 0 if the book Id cannot be found.
        ''' </summary>
        Public Function GetBinding(ByVal FieldName As String, ByVal FieldDescription As String) As Integer
            Dim EntityObject As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
            Dim Filter As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo)
            Dim DAL_TAB_EST As New CoreFoundation.eBook.DataLayer.CLS_TAB_EST
            Try
                Dim DAL_CONF_BLOQ As New CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq
                Dim BookId As Integer = DAL_CONF_BLOQ.GetBookId(BookName)
                If BookId > 0 Then
                    Dim DAL_MAESTRA As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    ' Code is the book Id and field name joined by a hyphen, e.g. book 12 and
                    ' field "Clave" give "12-Clave"; the whole object serves both as search filter
                    ' and, when nothing matches, as the inserted record.
                    EntityObject.Code = String.Format("{0}-{1}", BookId, FieldName)
                    EntityObject.Description = BindingName
                    EntityObject.TableName = DAL_MAESTRA.GetHeaderTableName(BookName)
                    EntityObject.Field1 = FieldName
                    EntityObject.Header1 = FieldDescription

                    Filter = DAL_TAB_EST.FindBy(EntityObject)
                    If Filter IsNot Nothing AndAlso Filter.Count > 0 Then
                        Return Filter(0).Id
                    Else
                        Return DAL_TAB_EST.Insert(EntityObject)
                    End If
                End If
                Return 0
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        Public Sub InsertaRegistrosDefault()
            Try
                ' Loads only rows with num_doc greater than zero, so the emptiness test below
                ' means no saved record exists yet.
                Dim BookDs As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BookName, "num_doc > 0")

                ' Seeding happens only when the table is empty, so repeated calls add nothing once
                ' any record exists; a Nothing header table also skips seeding.
                If BookDs.HeaderTable IsNot Nothing AndAlso BookDs.HeaderTable.Rows.Count = 0 Then
                    Dim drNew As DataRow

                    drNew = BookDs.HeaderTable.NewRow()
                    drNew("Clave") = "E"
                    drNew("Descripcion") = "Entrada"
                    BookDs.HeaderTable.Rows.Add(drNew)


                    drNew = BookDs.HeaderTable.NewRow()
                    drNew("Clave") = "S"
                    drNew("Descripcion") = "Salida"
                    BookDs.HeaderTable.Rows.Add(drNew)


                    ' A single Update writes both new rows; until then they exist only in the
                    ' in-memory table.
                    BookDs.Update()
                End If


            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Copies document Num_Doc to the system database of each project linked to a warehouse;
        ''' returns 0 on success and reports failures as exceptions.
        ''' </summary>
        Public Function ReplicateToInvet(Num_Doc As Integer) As Integer
            Dim RegId As Integer = 0
            Try
                Dim m_DAL As New CLS_EntradaSalidaDAL()
                Dim Eobj As EntityObjects.CLS_EntradaSalidaInfo
                Dim m_AlmacenDAL As New CLS_AlmacenDAL
                Dim ChkBal As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                Dim Projects As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = ChkBal.DeserializeProjects()
                Dim Almacenes As DataTable = m_AlmacenDAL.GetEntity()
                ' The nested loop matches each warehouse's ProyectoID against the deserialized
                ' projects; warehouses without a matching project are skipped. E.g. rows with
                ' ProyectoID 3 and 3 and projects 3 and 7 replicate twice to project 3 and never
                ' to 7.
                For Each Row As DataRow In Almacenes.Rows
                    ' A null or non-numeric ProyectoID makes this conversion throw, which the
                    ' catch turns into a prefixed exception.
                    Dim ProyectoId As Integer = CType(Row("ProyectoID"), Integer)
                    For Each Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In Projects
                        If Project.Id = ProyectoId Then
                            Dim ConfNet As PROCNASA.BusinessLayer.CLS_Config99 = ChkBal.GetConnectionStringsObject(Project)
                            ' The document is read again for each matching project; if it does not
                            ' exist nothing is replicated and no error is raised.
                            Eobj = m_DAL.GetEntityObject(Num_Doc)
                            If Eobj IsNot Nothing Then
                                m_DAL.Replicate(Eobj, ConfNet.SystemConnectionString)
                            End If
                        End If
                    Next
                Next
                Return RegId
            Catch ex As Exception
                Dim strException As String = String.Format("CLS_EntradaSalidaBAL.ReplicateToInvet: {0}", ex.Message)
                Console.WriteLine(strException)
                Throw New Exception(strException)
            End Try
        End Function
    End Class

End Namespace

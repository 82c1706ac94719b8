' Manages suppliers: loading, saving and searching supplier records, and setting up the eBook
' configuration that displays and edits them. The CRUD methods pass work to CLS_SupplierDAL. The
' GetOrCreate methods look up the supplier schedule, subset, integrador and tabs by fixed codes
' and create them only when they are missing. GetOrCreateDefaultIntegrador calls the schedule and
' subset methods before it adds its own tabs, and every record it builds is tied to the Id of the
' saved integrador. ReplicateToInvet copies one supplier into the databases of the projects listed
' in the warehouse table.
Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace InventCore.BusinessLayer
    Public Class CLS_SupplierBAL
        ''' <summary>
        ''' Name of the supplier book. The help, binding, field and integrador methods use it to
        ''' find that book.
        ''' </summary>
        Public Const BookName As String = "eSupplier"
        ''' <summary>
        ''' Used as the Description on every binding record that GetBinding creates or looks up.
        ''' </summary>
        Public Const BindingName As String = "Binding-eSupplier"
        ''' <summary>
        ''' Key that GetOrCreateDefaultIntegrador uses to find the existing integrador and to name a
        ''' new one.
        ''' </summary>
        Public Const IntegradorName As String = "Integrador-eSupplier"
        ''' <summary>
        ''' Code that GetOrCreateDefaultSchedule uses to find the supplier follow-up schedule and to
        ''' name a new one.
        ''' </summary>
        Public Const ScheduleName As String = "eAgendaCRM"

        ''' <summary>
        ''' The constructor creates this object, and the ConnectionString property stores its value
        ''' here. Save replaces it with a new DAL each time it runs.
        ''' </summary>
        Private m_SupplierDAO As CLS_SupplierDAL
        ''' <summary>
        ''' Has no field of its own; reads and writes go straight to the current data object.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return m_SupplierDAO.ConnectionString
            End Get
            Set(value As String)
                m_SupplierDAO.ConnectionString = value
            End Set
        End Property

        Sub New()
            m_SupplierDAO = New CLS_SupplierDAL
        End Sub
        Public Const TemplateVersion As String = "4.0.5.6"
        ''' <summary>
        ''' Uses a new data object of its own, so this instance's ConnectionString is not passed on.
        ''' </summary>
        Public Function GetSupplier(ByVal Id As Integer) As CLS_SupplierInfo
            Dim objSupplierDAO As New CLS_SupplierDAL()

            Return objSupplierDAO.GetEntityObject(Id)

        End Function
        ''' <summary>
        ''' Makes the same data call as GetSupplierXRFC.
        ''' </summary>
        Public Function GetSupplierByRFC(ByVal RFC As String) As CLS_SupplierInfo
            Dim objSupplierDAO As New CLS_SupplierDAL()
            Return objSupplierDAO.GetEntityObjectXRFC(RFC)
        End Function

        Public Function GetSupplierXRFC(ByVal RFC As String) As CLS_SupplierInfo
            Dim objSupplierDAO As New CLS_SupplierDAL()
            Return objSupplierDAO.GetEntityObjectXRFC(RFC)
        End Function


        ''' <summary>
        ''' Id = 0 marks a new supplier, which is inserted; any other Id updates the existing row.
        ''' The result is whatever Insert or Update returns.
        ''' </summary>
        Public Function Save(ByVal SupplierInfo As CLS_SupplierInfo) As Integer

            Try
                ' The initializer reads Me.ConnectionString before the field is replaced, so the
                ' new DAL takes the connection string of the one it replaces.
                m_SupplierDAO = New CLS_SupplierDAL() With {.ConnectionString = Me.ConnectionString}
                If (SupplierInfo.Id = 0) Then
                    Return m_SupplierDAO.Insert(SupplierInfo)
                Else
                    Return m_SupplierDAO.Update(SupplierInfo)
                End If
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' The supplier object acts as the search filter. This instance's connection string is
        ''' passed to the data object.
        ''' </summary>
        Public Function FindBy(ByVal SupplierInfo As CLS_SupplierInfo) As List(Of CLS_SupplierInfo)
            Dim objSupplierDAO As New CLS_SupplierDAL() With {.ConnectionString = Me.ConnectionString}
            Return objSupplierDAO.FindBy(SupplierInfo)
        End Function

        ''' <summary>
        ''' Builds the definition used to register the supplier book for a module: book metadata, a
        ''' template and a description. It saves nothing itself.
        ''' </summary>
        Public Function GetBookStructure(AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try

                Dim Description As String = "Book para almacenar la configuración de los supplier."
                Dim SupplierBook As New CLS_BookInfo
                ' Folio numbering for the new book begins at 1.
                SupplierBook.ActualFolio = 1
                SupplierBook.InitialFolio = 1
                ' Records the global logged-in user as the last user to change the book.
                SupplierBook.LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login
                SupplierBook.Name = CLS_SupplierBAL.BookName
                SupplierBook.Description = "Proveedores"
                SupplierBook.Status = CLS_BookInfo.eStatus.Active
                ' Ties the book to the calling assembly. GetBookStructureSupplierUsers does not
                ' set these two flags.
                SupplierBook.IsForModule = True
                SupplierBook.ModuleName = AssemblyName

                Dim SupplierTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template
                SupplierTemplate.Description = "eClient"
                ' The template's fields come from the default client field collection.
                SupplierTemplate.Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client.ClientsFieldCollection()
                SupplierTemplate.Version = "4.0.4.2"

                Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, SupplierBook, Description, SupplierTemplate)

            Catch ex As Exception
                ' The error is written to the console, then thrown again as a plain Exception that
                ' carries only the message with this prefix. The original exception type is not
                ' kept.
                Dim errorm As String = String.Format("CLS_SupplierBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(errorm)

                Throw New Exception(errorm)
            End Try


        End Function

        ''' <summary>
        ''' Defines the "eSupplierUser" book. GetOrCreateDefaultIntegrador looks for that same name
        ''' when it adds the contacts tab.
        ''' </summary>
        Public Function GetBookStructureSupplierUsers(AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try

                Dim Description As String = "Book para almacenar la configuración de usuarios de los supplier."
                Dim SupplierUserBook As New CLS_BookInfo
                SupplierUserBook.ActualFolio = 1
                SupplierUserBook.InitialFolio = 1
                SupplierUserBook.LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login
                SupplierUserBook.Name = "eSupplierUser"
                SupplierUserBook.Description = "Usuarios Proveedores"
                SupplierUserBook.Status = CLS_BookInfo.eStatus.Active


                Dim SupplierTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template
                SupplierTemplate.Description = "eEndUser"
                ' Uses the default end-user field collection as the template fields.
                SupplierTemplate.Fields = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUser.EndUserFieldCollection()
                SupplierTemplate.Version = "4.2.7.2"


                Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, SupplierUserBook, Description, SupplierTemplate)


            Catch ex As Exception
                Dim errorm As String = String.Format("CLS_SupplierBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(errorm)

                Throw New Exception(errorm)
            End Try


        End Function

        ''' <summary>
        ''' Returns the Id of the supplier help record, creating it the first time. Returns 0 when
        ''' the eSupplier book is not registered.
        ''' </summary>
        Public Function GetSupplierHelpConfiguration() As Integer
            Try
                Dim Result As Integer
                Dim BookBAL = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                Dim book = BookBAL.GetBook(BookName)
                ' A missing book or an Id of 0 skips everything, so Result stays at its default of
                ' 0.
                If book IsNot Nothing AndAlso book.Id > 0 Then
                    Dim ayudaInfo As New CLS_TabEstInfo()
                    Dim ayudaBal = New CoreFoundation.eBook.BusinessLayer.CLS_HELP
                    ayudaInfo.Description = "AYUDA-PROVEEDORES"
                    'Buscamos si existe la ayuda
                    Dim ayudas = ayudaBal.FindBy(ayudaInfo)
                    ' The search uses only the description. If it finds several matches, the first
                    ' one is used.
                    If ayudas IsNot Nothing AndAlso ayudas.Count > 0 Then
                        'Existe la ayuda
                        Result = ayudas(0).Id
                    Else
                        'No existe, la creamos
                        ayudaInfo.Field1 = "RFC"
                        ' The help shows the RFC and trade name columns of the book's header
                        ' table.
                        ayudaInfo.Field2 = "NombreComercial"

                        ayudaInfo.Header1 = "RFC"
                        ayudaInfo.Header2 = "NombreComercial"

                        ayudaInfo.TableName = book.HeaderTableName
                        ' The code is built from the book Id; for book 12 it is "AF4-12".
                        ayudaInfo.Code = "AF4-" & book.Id.ToString
                        ayudaInfo.Status = CLS_TabEstInfo.eStatus.Active

                        ' The new record's Id is taken from whatever Save returns.
                        Result = ayudaBal.Save(ayudaInfo)

                    End If
                End If

                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Returns the Id of the binding for one field of the supplier header table, inserting the
        ''' binding if none matches. Returns 0 when the supplier book has no Id.
        ''' </summary>
        Public Function GetBinding(FieldName As String, FieldDescription As String) As Integer
            Dim Binding As New CLS_TabEstInfo
            Dim Bindings As List(Of CLS_TabEstInfo)
            Dim BindingBal = New CoreFoundation.eBook.DataLayer.CLS_TAB_EST()
            Dim Maestra As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Try
                ' The book Id comes from the block-configuration data object, not from CLS_Book.
                Dim BookID As Integer = New CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq().GetBookId(CLS_SupplierBAL.BookName)
                If BookID > 0 Then
                    Maestra = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    ' The code joins the book Id and the field name; book 7 and field "RFC" give
                    ' "7-RFC".
                    Binding.Code = String.Format("{0}-{1}", BookID, FieldName)
                    Binding.Description = BindingName
                    Binding.TableName = Maestra.GetHeaderTableName(CLS_SupplierBAL.BookName)

                    Binding.Field1 = FieldName
                    Binding.Header1 = FieldDescription

                    ' The lookup object holds code, description, table, field and header together.
                    ' The first match found supplies the Id.
                    Bindings = BindingBal.FindBy(Binding)


                    If Bindings IsNot Nothing AndAlso Bindings.Count > 0 Then
                        Return Bindings(0).Id
                    Else
                        ' The result is whatever Insert returns, taken as the new binding's Id.
                        Return BindingBal.Insert(Binding)
                    End If
                Else
                    Return 0

                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Function
        ''' <summary>
        ''' Links the DiasCredito field of the supplier template to the credit-days help record.
        ''' </summary>
        Public Sub AyudaSupplier()
            Dim tmp As CoreFoundation.eBOOK.BusinessLayer.CLS_Book = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            ' The book is fetched outside the Try, so a failure here reaches the caller without
            ' going through the Catch below.
            Dim Book = tmp.GetBook(CLS_SupplierBAL.BookName)

            Try
                Dim DiasCreditoBal As New CLS_DiasCreditoBAL()
                Dim HelpIDDiasCredito = DiasCreditoBal.GetHelpId()
                ' The search looks for the DiasCredito field in section 'E' of the supplier book's
                ' template.
                Dim _Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "DiasCredito", .SectionType = "E"c, .TemplateId = Book.TemplateId}
                Dim _colField = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(_Field)

                ' If the field is not found, nothing changes. If several match, only the first
                ' gets the help Id.
                If _colField IsNot Nothing AndAlso _colField.Count > 0 Then

                    With _colField(0)
                        .HelpId = HelpIDDiasCredito
                        .Save()
                    End With

                End If


            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Returns the supplier integrador, building it and its links on first use. Returns Nothing
        ''' when it does not exist and the eSupplier book is not registered.
        ''' </summary>
        Public Function GetOrCreateDefaultIntegrador() As CLS_IntegradorConfigInfo

            Dim integrador As CLS_IntegradorConfigInfo = Nothing

            Dim integradorBAl = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL
            Dim existingIntegrador = integradorBAl.GetEntityObject(IntegradorName)

            ' A found object with Id 0 or less is not treated as existing, but it is reused below
            ' as the object to fill in and save.
            If existingIntegrador IsNot Nothing AndAlso existingIntegrador.Id > 0 Then
                integrador = existingIntegrador
            Else
                Dim bookbal = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                Dim SupplierBookId = bookbal.GetId(BookName)

                If SupplierBookId > 0 Then
                    ' The schedule comes first because its Id, and whether one exists at all,
                    ' decide ScheduleId and UsarAgenda.
                    Dim agendaSistema = GetOrCreateDefaultSchedule()


                    If existingIntegrador Is Nothing Then
                        existingIntegrador = New CLS_IntegradorConfigInfo
                    End If

                    existingIntegrador.BookId = SupplierBookId
                    existingIntegrador.Clave = IntegradorName
                    existingIntegrador.Descripcion = "Integrador default del sistema para ver los Proveedores."
                    existingIntegrador.Nombre = "Integrador Proveedores"
                    ' With no schedule, ScheduleId is 0 and UsarAgenda is False.
                    existingIntegrador.ScheduleId = If(agendaSistema IsNot Nothing, agendaSistema.Id, 0)

                    existingIntegrador.UsarAgenda = agendaSistema IsNot Nothing

                    ' The Id must be stored before the subset link and tabs are built, because
                    ' they point to it through IntegradorId and IdConfiguracion.
                    existingIntegrador.Id = integradorBAl.Save(existingIntegrador)

                    ' ahora creemos su pestaña default de los proveedores
                    Dim defaultSubconjunto = GetOrCreateDefaultSubset()

                    ' The subset link is saved without first checking for an existing one.
                    Dim subconjuntoBal = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubConjuntosIntegradorBAL

                    Dim _Subconjunto = New CLS_SubConjuntosIntegradorInfo With {
                        .IntegradorId = existingIntegrador.Id,
                        .SubconjuntoId = defaultSubconjunto.Id,
                        .SubconjuntoName = defaultSubconjunto.Title
                    }

                    subconjuntoBal.Save(_Subconjunto)

                    ' The contacts tab is added only if the eSupplierUser book is registered.
                    Dim SupplierUserBookId = bookbal.GetId("eSupplierUser")
                    'creamos pestaña de usuario

                    If SupplierUserBookId > 0 Then

                        Dim pestanasBal = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL

                        Dim _Pestania = New CLS_IntegradorPestanasInfo With {
                        .BookId = SupplierUserBookId,
                        .IdConfiguracion = existingIntegrador.Id
                        }

                        ' Searching by book and integrador first means running this again does not
                        ' create a second tab.
                        Dim pestanas = pestanasBal.FindBy(_Pestania)

                        If pestanas Is Nothing OrElse pestanas.Count <= 0 Then
                            _Pestania.BookId = SupplierUserBookId
                            _Pestania.IdConfiguracion = existingIntegrador.Id
                            ' Contacts is tab 1. It is a parent-child relation that links rows
                            ' through ClientId.
                            _Pestania.OrderIndex = 1
                            _Pestania.PageDescription = "Pestaña de creación de contactos de los clientes."
                            _Pestania.PageName = "Contactos"
                            _Pestania.RelationFieldName = "ClientId"
                            _Pestania.RelationType = CLS_IntegradorPestanasInfo.eRelationType.ParentSon

                            pestanasBal.Save(_Pestania)
                        End If

                    End If

                    'ahora debemos crear la pestaña de los SupplierConfig
                    Dim SupplierConfigBookId = bookbal.GetId("INV_ConfigTercero")


                    If SupplierConfigBookId > 0 Then

                        Dim pestanasBal = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL

                        Dim _Pestania = New CLS_IntegradorPestanasInfo With {
                        .BookId = SupplierConfigBookId,
                        .IdConfiguracion = existingIntegrador.Id
                        }

                        Dim pestanas = pestanasBal.FindBy(_Pestania)

                        If pestanas Is Nothing OrElse pestanas.Count <= 0 Then
                            _Pestania.BookId = SupplierConfigBookId
                            _Pestania.IdConfiguracion = existingIntegrador.Id
                            ' Tab 2. It is a one-to-one relation keyed by SupplierId.
                            _Pestania.OrderIndex = 2
                            _Pestania.PageDescription = "Pestaña de configuracion del Proveedor"
                            _Pestania.PageName = "Configuración Extra"
                            _Pestania.RelationFieldName = "SupplierId"
                            _Pestania.RelationType = CLS_IntegradorPestanasInfo.eRelationType.OneToOne

                            pestanasBal.Save(_Pestania)
                        End If

                    End If

                    integrador = existingIntegrador

                End If

            End If

            Return integrador
        End Function

        ''' <summary>
        ''' Returns the supplier follow-up schedule, creating it on the Agenda_Sistema book when it
        ''' is missing. Returns Nothing when neither the schedule nor that book exists.
        ''' </summary>
        Public Function GetOrCreateDefaultSchedule() As CLS_ScheduleConfigInfo

            Dim schedule As CLS_ScheduleConfigInfo = Nothing

            Dim scheduleBal = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ScheduleConfigBAL
            Dim existingSchedule = scheduleBal.GetScheduleConfig(ScheduleName)

            ' Any object that is not Nothing counts as existing; its Id is not checked.
            If existingSchedule IsNot Nothing Then
                schedule = existingSchedule
            Else
                Dim bookbal = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                Dim bookID = bookbal.GetId("Agenda_Sistema")

                If bookID > 0 Then
                    schedule = New CLS_ScheduleConfigInfo()
                    schedule.BookId = bookID
                    schedule.Code = ScheduleName
                    schedule.Description = "Agenda que permite llevar los seguimientos a los Proveedores."
                    ' Calling this can create the supplier help record. If the eSupplier book is
                    ' missing, the value is 0.
                    schedule.Help1Id = GetSupplierHelpConfiguration()
                    schedule.Name = "Seguimiento a Proveedores"

                    ' The Id is set from Save so the caller can store it as the integrador's
                    ' ScheduleId.
                    schedule.Id = scheduleBal.Save(schedule)

                    Return schedule

                End If

            End If

            Return schedule
        End Function

        ''' <summary>
        ''' Returns the supplier subset, which becomes the integrador's main tab, creating it on the
        ''' eSupplier book the first time. Returns Nothing when it is missing and the book is not
        ''' registered.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo

            Dim _ClienteBal = New CLS_SupplierBAL()
            Dim subset As CLS_SubsetInfo = Nothing

            Dim subsetBal = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet()
            ' An existing subset is found by its fixed code, and the same code is given to a new
            ' one.
            Dim existingSubset = subsetBal.GetSubSetConfiguration("SubSet-eSupplier")

            If existingSubset IsNot Nothing Then
                subset = existingSubset
            Else
                Dim bookbal = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                Dim SupplierBookId = bookbal.GetId(BookName)

                If SupplierBookId > 0 Then
                    subset = New CLS_SubsetInfo()
                    subset.Code = "SubSet-eSupplier"
                    subset.SourceType = CLS_SubsetInfo.eSubSetSourceType.Book
                    subset.SourceId = SupplierBookId
                    subset.Title = "PROVEEDORES"
                    ' The subset allows Excel export, preview, adding and editing, but not email.
                    subset.DisplayEmailButton = False
                    subset.DisplayExcelButton = True
                    subset.DisplayPreviewButton = True
                    subset.AllowNew = True
                    subset.AllowEdit = True
                    subset.ReadOnly = False

                    ' The Id must be set here because GetOrCreateDefaultIntegrador reads it, along
                    ' with Title, for the subset link.
                    subset.Id = subsetBal.Save(subset)

                    Return subset

                End If

            End If

            Return subset
        End Function
        ''' <summary>
        ''' Copies the supplier with this Num_Doc into the system database of every project listed
        ''' in the warehouse table. Returns 0 in every case that does not throw.
        ''' </summary>
        Public Function ReplicateToInvet(ByVal Num_Doc As Integer) As Integer
            Dim Result As Integer = 0
            Dim _Supplier As CLS_SupplierInfo
            Dim _Dao As CLS_SupplierDAL
            Dim _ProjectBAL As CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            Dim _ProjectCol As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)

            Try
                Dim clsConmfig As New CLS_ConfigGeneralBAL()
                ' The general configuration is read through the filter "Num_Doc = 1". Replication
                ' happens only when its TipoAlmacen is 1.
                Dim _ConfigGeneral = clsConmfig.GetEntityObject("Num_Doc = 1")
                If _ConfigGeneral.TipoAlmacen = 1 Then


                    _Dao = New CLS_SupplierDAL()
                    Dim _Dao1 As CLS_AlmacenDAL = New CLS_AlmacenDAL()

                    _ProjectBAL = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                    ' Loads the project list once; every warehouse row is matched against it by
                    ' Id.
                    _ProjectCol = _ProjectBAL.DeserializeProjects()

                    Dim _tabMaxWarehousesID As System.Data.DataTable = _Dao1.GetEntity()


                    ' Each warehouse row supplies a ProyectoID. A row with no matching project
                    ' adds nothing.
                    For Each Row As DataRow In _tabMaxWarehousesID.Rows

                        Dim _imprID As Integer = CInt(Row.Item("ProyectoID"))
                        For Each ProjectInfo In _ProjectCol
                            If ProjectInfo.Id = _imprID Then
                                ' The matching project's connection-string object supplies the
                                ' target database for this copy.
                                Dim Config99 As PROCNASA.BusinessLayer.CLS_Config99 = _ProjectBAL.GetConnectionStringsObject(ProjectInfo)

                                _Supplier = _Dao.GetEntityObject(Num_Doc)

                                ' If no supplier has this Num_Doc, nothing is replicated for that
                                ' project.
                                If _Supplier IsNot Nothing Then
                                    _Dao.Replicate(_Supplier, Config99.SystemConnectionString)
                                End If
                            End If
                        Next
                    Next
                End If
                Return Result
            Catch ex As Exception
                ' Every failure is written to the console, then thrown again as a plain Exception
                ' with this method's prefix.
                Dim ErrorString As String = String.Format("CLS_SupplierBAL.ReplicateToInvet: {0}", ex.Message)

                Console.WriteLine(ErrorString)

                Throw New Exception(ErrorString)

            End Try

        End Function


    End Class

End Namespace

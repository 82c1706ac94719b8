' Sets up the purchasing module in the shared book framework. It supplies the module's book
' structures, and when the framework runs the assembly build it fills in default records, helps,
' imports, product and document views, reports, a script, subsets, the supplier integrator, the
' menu tree, a date alert and the ribbon. Almost every step hands off to a catalog business class
' and runs in a fixed order, because later steps look up by code or caption what earlier steps
' created. The product subset needs the ARTICULOS view, the menu needs subsets, report ids and the
' integrator, and the ribbon needs menu options by their captions. Menu, ribbon and alert creation
' each check first for an existing entry, so a repeated run leaves those structures as they are.
' Errors are reported by adding the failing method's name, writing the message to the console and
' throwing a new exception.
Imports Microsoft.VisualBasic
Imports System
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Namespace ComprasCore.BusinessLayer
    ''' <summary>
    ''' Describes the purchasing module to the framework's assembly-structure base class. The
    ''' overrides return the module's name, description, icon, address and list of book structures.
    ''' ExecuteAssemblyBookStructure runs the setup sequence, and the private steps below are called
    ''' only from there.
    ''' </summary>
    Public Class CLS_ChkCompras : Inherits eBook.BusinessLayer.CLS_AssemblyStructure

#Region "Constantes de la Clase"
        ' Definición de constantes que corresponden con la tabla CSP_Ensamble
        Private Const m_Assembly As String = "COMPRAS"
        ''' <summary>
        ''' Caption of the root menu item that VerifyCompMenu creates and description of the ribbon
        ''' parent entry; GetAssemblyName also returns it.
        ''' </summary>
        Private Const m_AssemblyName As String = "ComprasNet"
        ''' <summary>
        ''' Description of the root menu item and the value GetAssemblyDescription returns.
        ''' </summary>
        Private Const m_AssemblyDescription As String = "Módulo Compras."
        Private Const m_AssemblyCode As String = "ComprasNET"
        ''' <summary>
        ''' Program code stamped on every menu item and option created below. VerifyCompMenu also
        ''' searches root menu entries by this code to tell a first install from a later run, so
        ''' changing it makes existing installations look new.
        ''' </summary>
        Private Const m_AssemblyCodeComp As String = "ComprasNET"
        ' Definición de variables que definen el archivo que abre la aplicación
        Private Const mDefaultExe As String = "ComprasNet.exe"
        Public ApplicationPath As String = ""
        Public Const TemplateVersion As String = "4.0.5.7"
#End Region

#Region "Metodos Override"
        ''' <summary>
        ''' ExecuteAssemblyBookStructure: Ejecuta la construcción del ensamble a partir de la definición de los Books
        ''' </summary>
        Public Overrides Function ExecuteAssemblyBookStructure() As Integer

            Try
                Dim total As Integer = 0
                ' The base build runs before any module step, and its return value is not used
                ' here.
                MyBase.ExecuteAssemblyBookStructure()
                ' Default catalog rows come first among the module steps. The department rows in
                ' particular are read back later by the subset, view and menu steps, which create
                ' one entry per department.
                InsertaRegistrosDefault()
                InsertaAyudaDefault()
                InsertaImportDefault()
                ' Views must come before InsertaSubSetDefault. GetOrCreateSubsetProduct creates
                ' 'SubSet-ARTICULOS' only when a template named ARTICULOS already exists, and
                ' GetOrCreateVieweProduct is what creates it.
                InsertaViewDefault()
                ' Reports are set up before the menu step, which resolves each report option by
                ' report code through CLS_ReportBAL.GetId.
                InsertaReportsDefault()
                InsertaReporteEnBook()
                InsertaScriptDefault()
                ' Subsets must exist before VerifyCompMenu, which reads the Id of each subset
                ' option by its code. A subset missing at that point makes the menu step fail.
                InsertaSubSetDefault()
                InsertaIntegradorDefault()
                ' The menu step comes before VerifyComprasNETRibbon. The ribbon finds its options
                ' by captions such as 'OC Insumos-Activos' and 'Req. De Compra-Activos', and those
                ' captions are created in the menu step.
                VerifyCompMenu()
                CreateAlertas()
                VerifyComprasNETRibbon()
                Return total
            Catch ex As Exception
                ' Errors from the steps, including ones they already wrapped, get this method's
                ' prefix too. A failure in InsertaRegistrosDefault ends up as
                ' 'CLS_ChkCompras.ExecuteAssemblyBookStructure:
                ' CLS_ChkCompras.InsertaRegistrosDefault: ' plus the original text, and is written
                ' to the console twice. Only the message text carries over, not the original
                ' exception or its stack.
                Dim mensaje As String = String.Format("CLS_ChkCompras.ExecuteAssemblyBookStructure: {0}", ex.Message)
                System.Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try

        End Function

        Private Sub InsertaScriptDefault()
            ' Runs the general document class's insert script routine. It is called after both
            ' report steps and before the subsets are created.
            Dim obj As New BusinessLayer.CLS_DocumentoGeneralBAL
            obj.ExecuteScript_AfectaDocumento_INSERT()
        End Sub

        ''' <summary>
        ''' InsertaRegistrosDefault: Realiza el llenado de los elementos de los Libros que están definidos en el módulo
        ''' </summary>
        Private Sub InsertaRegistrosDefault()
            Try

                ' Seeds default rows one catalog at a time. Catalogs shared with the inventory
                ' module use that module's business layer, and purchasing-only catalogs (document
                ' type, status, priority, general config) use this module's classes. A failure in
                ' any call stops the remaining ones.
                Dim cls_dep As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_DepartamentoBAL
                cls_dep.InsertaRegistrosDefault()

                Dim clsiva As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_TipoIVABAL
                clsiva.InsertaRegistrosDefault()

                Dim clslineav As New BusinessLayer.CLS_TipoDocumentoBAL
                clslineav.InsertaRegistrosDefault()

                Dim clsestatus As New BusinessLayer.CLS_EstatusBAL
                clsestatus.InsertaRegistrosDefault()

                Dim clsprioridad As New BusinessLayer.CLS_PrioridadBAL
                clsprioridad.InsertaRegistrosDefault()

                Dim clsconfig As New BusinessLayer.CLS_ConfigGeneralBAL
                clsconfig.InsertaRegistrosDefault()

                Dim clsorden As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_TipoOrdenacionBAL
                clsorden.InsertaRegistrosDefault()

                Dim clssino As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_SiNoBAL
                clssino.InsertaRegistrosDefault()

                Dim clsuempa As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_UnidadEmpaqueBAL
                clsuempa.InsertaRegistrosDefault()

                Dim clstipodes As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_TipoDescuentoBAL
                clstipodes.InsertaRegistrosDefault()

                Dim clsdiascre As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_DiasCreditoBAL
                clsdiascre.InsertaRegistrosDefault()

            Catch ex As Exception
                ' Same reporting pattern as the other handlers: prefix with the method name, print
                ' to the console, and rethrow a new exception that carries the message only.
                Dim mensaje As String = String.Format("CLS_ChkCompras.InsertaRegistrosDefault: {0}", ex.Message)
                System.Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try
        End Sub

        ''' <summary>
        ''' InsertaAyudaDefault: Realiza el llenado de los elementos de las ayudas
        ''' </summary>
        Private Sub InsertaAyudaDefault()
            ' Has no handler of its own, so any failure goes straight to
            ' ExecuteAssemblyBookStructure, which adds its prefix. Help records are registered for
            ' every catalog the menu and the product view later refer to.
            Dim clsconfig As New BusinessLayer.CLS_ConfigGeneralBAL
            clsconfig.AyudaConfigGeneral()

            Dim clsProvee As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_SupplierBAL
            clsProvee.AyudaSupplier()

            Dim clsorden As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_TipoOrdenacionBAL
            clsorden.GetHelp_TipoOrdenacion()

            Dim clsTipoIVA As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_TipoIVABAL
            clsTipoIVA.GetHelp_TipoIVA()

            Dim clstiplin As New BusinessLayer.CLS_TipoDocumentoBAL
            clstiplin.AyudaTipoDocumento()

            Dim clsestatus As New BusinessLayer.CLS_EstatusBAL
            clsestatus.GetHelp_Estatus()

            Dim clsprioridad As New BusinessLayer.CLS_PrioridadBAL
            clsprioridad.GetHelp_Prioridad()

            Dim clssino As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_SiNoBAL
            clssino.GetHelp_SiNo()

            Dim clsGrupoArticulo As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_GrupoArticuloBAL
            clsGrupoArticulo.AyudaGrupoArticulo()

            Dim clsLista As New BusinessLayer.CLS_ListaPreciosBAL
            clsLista.GetHelp_ListaPrecios()

            Dim docgen As New BusinessLayer.CLS_DocumentoGeneralBAL
            ' The general document class registers three helps in turn. The argument '2' is passed
            ' exactly as written.
            docgen.GetHelp_DocumentoGeneral("2")
            docgen.AyudaDocumentoGeneral()
            docgen.GetHelp_Articulo()
            Dim clsdiasc As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_DiasCreditoBAL
            ' The days-of-credit default subset is requested here in the help step, not in
            ' InsertaSubSetDefault. This call still runs before VerifyCompMenu looks up
            ' 'SubSet-INV_DiasCredito'.
            clsdiasc.GetOrCreateDefaultSubset()
        End Sub

        ''' <summary>
        ''' InsertaImportDefault: Realiza el llenado de los elementos de los documentos prediseñados
        ''' </summary>
        Private Sub InsertaImportDefault()
            ' Loads the predesigned documents for general config, article groups and the general
            ' document. Like the help step, it has no handler of its own.
            Dim config As New BusinessLayer.CLS_ConfigGeneralBAL
            config.ImportConfigGeneral()

            Dim clsgrupart As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_GrupoArticuloBAL
            clsgrupart.ImportGrupoArticulo()

            Dim dogen As New BusinessLayer.CLS_DocumentoGeneralBAL
            dogen.ImportDocumentoGeneral()
        End Sub

        ''' <summary>
        ''' InsertaSubSetDefault: Crea los Subsets asociados a las vistas o catálogos asociados al ensamble
        ''' </summary>
        Private Sub InsertaSubSetDefault()
            ' Fetches or creates the default subset of each catalog. VerifyCompMenu later reads
            ' subsets back by code and stores their Id in menu options, so this step has to stay
            ' ahead of it in ExecuteAssemblyBookStructure.
            Dim cls_dep As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_DepartamentoBAL
            cls_dep.GetOrCreateDefaultSubset()
            Dim clslineav As New BusinessLayer.CLS_TipoDocumentoBAL
            clslineav.GetOrCreateDefaultSubset()
            Dim clsiva As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_TipoIVABAL
            clsiva.GetOrCreateDefaultSubset()
            Dim clsestatus As New BusinessLayer.CLS_EstatusBAL
            clsestatus.GetOrCreateDefaultSubset()
            Dim clsprioridad As New BusinessLayer.CLS_PrioridadBAL
            clsprioridad.GetOrCreateDefaultSubset()
            Dim clsconfig As New BusinessLayer.CLS_ConfigGeneralBAL
            clsconfig.GetOrCreateDefaultSubset()
            Dim clssino As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_SiNoBAL
            clssino.GetOrCreateDefaultSubset()
            Dim clsorden As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_TipoOrdenacionBAL
            clsorden.GetOrCreateDefaultSubset()
            Dim clsgrupart As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_GrupoArticuloBAL
            clsgrupart.GetOrCreateDefaultSubset()
            Dim clsuempa As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_UnidadEmpaqueBAL
            clsuempa.GetOrCreateDefaultSubset()
            Dim clstipodes As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_TipoDescuentoBAL
            clstipodes.GetOrCreateDefaultSubset()
            ' Creates 'SubSet-ARTICULOS' over the ARTICULOS view built in InsertaViewDefault. If
            ' that template is missing, the call returns Nothing and creates nothing, and the
            ' 'Catálogo de artículos' menu lookup later fails.
            GetOrCreateSubsetProduct("ARTICULOS")
            Dim clsLista As New BusinessLayer.CLS_ListaPreciosBAL
            clsLista.GetOrCreateDefaultSubset()
            Dim clsdocgen As New BusinessLayer.CLS_DocumentoGeneralBAL
            clsdocgen.GetOrCreateDefaultSubset()
            ' Each of the seven purchase document types is requested twice, once with True and
            ' once with False. The menu later looks up an '-ACTIVOS' and a '-HISTORICOS' subset
            ' for these same type names.
            clsdocgen.GetOrCreateSubset("ORDEN DE COMPRA", True)
            clsdocgen.GetOrCreateSubset("REQUISICION", True)
            clsdocgen.GetOrCreateSubset("REQUISICION A ALMACEN", True)
            clsdocgen.GetOrCreateSubset("REQUISICION DE COMPRA", True)
            clsdocgen.GetOrCreateSubset("ORDEN DE COMPRA SERVICIOS", True)
            clsdocgen.GetOrCreateSubset("ORDEN DE COMPRA ACTIVO FIJO", True)
            clsdocgen.GetOrCreateSubset("ORDEN DE COMPRA ACTIVO DIFERIDO", True)
            clsdocgen.GetOrCreateSubset("ORDEN DE COMPRA", False)
            clsdocgen.GetOrCreateSubset("REQUISICION", False)
            clsdocgen.GetOrCreateSubset("REQUISICION A ALMACEN", False)
            clsdocgen.GetOrCreateSubset("REQUISICION DE COMPRA", False)
            clsdocgen.GetOrCreateSubset("ORDEN DE COMPRA SERVICIOS", False)
            clsdocgen.GetOrCreateSubset("ORDEN DE COMPRA ACTIVO FIJO", False)
            clsdocgen.GetOrCreateSubset("ORDEN DE COMPRA ACTIVO DIFERIDO", False)
            Dim lstdeptos As New List(Of LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects.CLS_DepartamentoInfo)
            ' The department list read here decides how many per-department requisition subsets
            ' exist. When it is Nothing or empty, the loop is skipped and only the shared
            ' REQUISICION subsets above are created.
            lstdeptos = cls_dep.GetEntityObjects()
            If Not lstdeptos Is Nothing AndAlso lstdeptos.Count > 0 Then
                For i As Integer = 0 To lstdeptos.Count - 1
                    ' The department key is passed as text. For a department whose Clave is 7 the
                    ' key is '7', and VerifyCompMenu later asks for 'SubSet-REQUISICION7-ACTIVOS'
                    ' and 'SubSet-REQUISICION7-HISTORICOS'.
                    clsdocgen.GetOrCreateSubset("REQUISICION", lstdeptos(i).Clave.ToString, True)
                    clsdocgen.GetOrCreateSubset("REQUISICION", lstdeptos(i).Clave.ToString, False)
                Next
            End If
        End Sub

        ''' <summary>
        ''' InsertaViewDefault: Crea las Vistas de PartNumber de acuerdo a la parametrización de los Libros
        ''' </summary>
        Private Sub InsertaViewDefault()
            'Revisa las vistas asociadas a la tabla de productos
            GetOrCreateVieweProduct("ARTICULOS")
            ' Each purchase document type gets a view, with an empty second argument for the
            ' shared, department-independent view. REQUISICION DE COMPRA is requested last, after
            ' the per-department views.
            Dim clsdocgen As New BusinessLayer.CLS_DocumentoGeneralBAL
            clsdocgen.GetOrCreateView("ORDEN DE COMPRA", "")
            clsdocgen.GetOrCreateView("REQUISICION", "")
            clsdocgen.GetOrCreateView("REQUISICION A ALMACEN", "")
            clsdocgen.GetOrCreateView("ORDEN DE COMPRA SERVICIOS", "")
            clsdocgen.GetOrCreateView("ORDEN DE COMPRA ACTIVO FIJO", "")
            clsdocgen.GetOrCreateView("ORDEN DE COMPRA ACTIVO DIFERIDO", "")
            Dim depatos As New List(Of LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects.CLS_DepartamentoInfo)
            Dim clsDep As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_DepartamentoBAL
            ' The department list is read again here rather than passed in from another step. Each
            ' department key gets its own REQUISICION view, matching the per-department subsets of
            ' InsertaSubSetDefault.
            depatos = clsDep.GetEntityObjects()
            If Not depatos Is Nothing AndAlso depatos.Count > 0 Then
                For i As Integer = 0 To depatos.Count - 1
                    ' Same key text as the subset step: Clave 7 requests the REQUISICION view for
                    ' '7'.
                    clsdocgen.GetOrCreateView("REQUISICION", depatos(i).Clave.ToString)
                Next
            End If
            clsdocgen.GetOrCreateView("REQUISICION DE COMPRA", "")
        End Sub
        Private Sub InsertaIntegradorDefault()
            Dim clsSupplier As New eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
            ' Makes sure the supplier integrator configuration exists. VerifyCompMenu calls the
            ' same method again and stops the whole menu build if it returns Nothing.
            clsSupplier.GetOrCreateDefaultIntegrador()
        End Sub

        Private Sub CreateAlertas()
            Try
                Dim alertas As New eBook.BusinessLayer.InternalBooks.CLS_AlertasConfigBAL
                Dim alerta As New eBook.EntityObjects.InternalBooks.CLS_AlertasConfigInfo
                Dim config As New BusinessLayer.CLS_ConfigGeneralBAL
                Dim empresa As New EntityObjects.CLS_ConfigGeneralInfo

                ' Reads the general config record selected by the filter 'num_doc=1'. If there is
                ' no such record, no alert is created and the method returns without error.
                empresa = config.GetEntityObject("num_doc=1")
                If Not empresa Is Nothing Then
                    alerta.Titulo = "FECHA DE COMPRAS"
                    ' The alert is created only when GetId for this title returns less than 1.
                    ' Repeated runs therefore keep the first alert and the date it was saved with.
                    If alertas.GetId(alerta.Titulo) < 1 Then
                        alerta.Activo = -1
                        ' The value is the config's system date as day/month/year with no zero
                        ' padding. For example, day 5 of month 3 gives '5/3/' followed by the
                        ' year.
                        alerta.Valor = String.Format("{0}/{1}/{2}", empresa.fhaSistema.Day.ToString, empresa.fhaSistema.Month.ToString, empresa.fhaSistema.Year.ToString)
                        alerta.IdProceso = 0
                        alertas.Save(alerta)
                    End If
                End If
            Catch ex As Exception
                Dim mensaje As String = String.Format("CLS_ChkCompras.CreateAlertas: {0}", ex.Message)
                System.Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try
        End Sub
        Private Sub VerifyCompMenu()
            Try
                Dim menu As New Estuder.EntityObjects.CLS_MenuInfo
                Dim mybook As New eBook.BusinessLayer.CLS_Book
                Dim mySubset As New eBook.BusinessLayer.InternalBooks.CLS_SubSet
                Dim mhelp As New eBook.BusinessLayer.CLS_ReportBAL
                Dim clsIntBal As New eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL
                Dim MiEBoook As New eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
                ' The supplier catalogue option links to this integrator's Id. A missing
                ' configuration therefore stops the menu build before any menu item is written.
                Dim mintSupplier As eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo = MiEBoook.GetOrCreateDefaultIntegrador
                If mintSupplier Is Nothing Then
                    Throw New Exception("No fue posible encontrar la configuración del Integrador para book de eSupplier")
                End If


                Dim cls_men As New Estuder.BusinessLayer.CLS_MENU
                menu.ProgramCode = m_AssemblyCodeComp
                menu.ParentId = 0
                ' Root entries carrying this module's program code decide between a first install
                ' and a later run. If any exist, the whole tree below is skipped, and existing
                ' installations receive only the 'Salidas' addition further down.
                Dim lstMenu As List(Of Estuder.EntityObjects.CLS_MenuInfo) = cls_men.FindBy(menu)
                If lstMenu Is Nothing OrElse lstMenu.Count = 0 Then 'Primera instalación
                    ' CreateMenuItem returns the new item's id, which becomes the parent of the
                    ' next level. Under the root sit Configuración, Operación, Reportes, Procesos
                    ' and Manuales y Videos, created in that order.
                    Dim rootid As Integer = cls_men.CreateMenuItem(0, m_AssemblyName, m_AssemblyDescription, m_AssemblyCodeComp)
                    Dim idconfig As Integer = cls_men.CreateMenuItem(rootid, "Configuración", "", m_AssemblyCodeComp)

                    '--------------------------------------------------------------
                    ' SUBMENÚS DE CONFIGURACIÓN BÁSICA (INICIO)
                    Dim idconfbas As Integer = cls_men.CreateMenuItem(idconfig, "Configuración Básica", "", m_AssemblyCodeComp)
                    ' Each SUBSET option stores the Id of a subset found by its code. If
                    ' GetSubSetConfiguration returns Nothing, reading Id throws and the catch at
                    ' the end rewraps the error with this method's name.
                    Dim idmenu As Integer = cls_men.CreateMenuOption(idconfbas, "Datos generales", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-COM_Config_General").Id, Nothing, "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idconfbas, "Departamentos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-INV_Departamentos").Id, Nothing, "", m_AssemblyCodeComp, "")
                    ' The supplier catalogue is an INTEGRADOR option that points at the integrator
                    ' configuration. Its icon is the Group resource converted to PNG bytes;
                    ' options that pass Nothing get no icon bytes.
                    idmenu = cls_men.CreateMenuOption(idconfbas, "Catálogo de Proveedores", "", "INTEGRADOR", mintSupplier.Id, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Group, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idconfbas, "Grupo de artículos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-INV_Grupos").Id, Nothing, "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idconfbas, "Unidad y empaque", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-INV_UnidadEmpaque").Id, Nothing, "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idconfbas, "Catálogo de artículos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-ARTICULOS").Id, Nothing, "", m_AssemblyCodeComp, "")
                    ' SUBMENÚS DE CONFIGURACIÓN BÁSICA (FIN)
                    '--------------------------------------------------------------

                    '--------------------------------------------------------------
                    ' SUBMENÚS DE CONFIGURACIÓN AVANZADA (INICIO)
                    Dim idconfavz As Integer = cls_men.CreateMenuItem(idconfig, "Configuración Avanzada", "", m_AssemblyCodeComp)
                    idmenu = cls_men.CreateMenuOption(idconfavz, "Si o No", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-INV_SiNo").Id, Nothing, "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idconfavz, "Tipo de IVA", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-INV_TipoIVA").Id, Nothing, "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idconfavz, "Tipo de Documento", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-COM_TipoDocumento").Id, Nothing, "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idconfavz, "Estatus Documento", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-COM_Estatus").Id, Nothing, "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idconfavz, "Tipo de Ordenación", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-INV_TipoOrdenacion").Id, Nothing, "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idconfavz, "Tipo de Descuento", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-INV_TipoDescuento").Id, Nothing, "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idconfavz, "Lista de Precios Compra", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-COM_ListaPrecios").Id, Nothing, "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idconfavz, "Días de Crédito", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-INV_DiasCredito").Id, Nothing, "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idconfavz, "Prioridades de Documento", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-COM_Prioridad").Id, Nothing, "", m_AssemblyCodeComp, "")
                    ' SUBMENÚS DE CONFIGURACIÓN AVANZADA (FIN)
                    '--------------------------------------------------------------

                    '--------------------------------------------------------------
                    ' SUBMENÚS DE OPERACIÓN DIARIA (INICIO)
                    Dim idoper As Integer = cls_men.CreateMenuItem(rootid, "Operación", "", m_AssemblyCodeComp)

                    ' Daily operations hold three requisition groups and the purchase order group.
                    ' The 'Mensual' item created further down stays without options.
                    Dim idreqdiaria As Integer = cls_men.CreateMenuItem(idoper, "Diaria", "", m_AssemblyCodeComp)

                    '--------------------------------------------------------------
                    ' REQUISICIONES
                    Dim iddeptoreq As Integer = cls_men.CreateMenuItem(idreqdiaria, "Requisiciones", "", m_AssemblyCodeComp)

                    Dim idtodosdeptos As Integer = cls_men.CreateMenuItem(iddeptoreq, "Todos Deptos", "", m_AssemblyCodeComp)
                    'Todos deptos
                    idmenu = cls_men.CreateMenuOption(idtodosdeptos, "Todos Deptos-Activos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-REQUISICION-ACTIVOS").Id, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Req_Deptos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idtodosdeptos, "Históricos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-REQUISICION-HISTORICOS").Id, Nothing, "", m_AssemblyCodeComp, "")

                    Dim clsDep As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_DepartamentoBAL
                    Dim LstDeptos As New List(Of LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects.CLS_DepartamentoInfo)
                    LstDeptos = clsDep.GetEntityObjects()
                    If Not LstDeptos Is Nothing AndAlso LstDeptos.Count > 0 Then
                        For i As Integer = 0 To LstDeptos.Count - 1
                            ' Each department gets its own submenu, captioned with its
                            ' Descripcion. Its subset codes put the Clave straight after
                            ' 'REQUISICION' with no separator, matching the keys passed in
                            ' InsertaSubSetDefault.
                            Dim idmenuop As Integer = cls_men.CreateMenuItem(iddeptoreq, LstDeptos(i).Descripcion.ToString(), "", m_AssemblyCodeComp)
                            ' The caption adds '-Activos' to the description, so a department
                            ' described as 'Compras' gets the option 'Compras-Activos'.
                            idmenu = cls_men.CreateMenuOption(idmenuop, LstDeptos(i).Descripcion + "-Activos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-REQUISICION" + LstDeptos(i).Clave.ToString() + "-ACTIVOS").Id, Nothing, "", m_AssemblyCodeComp, "")
                            idmenu = cls_men.CreateMenuOption(idmenuop, "Históricos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-REQUISICION" + LstDeptos(i).Clave.ToString() + "-HISTORICOS").Id, Nothing, "", m_AssemblyCodeComp, "")
                        Next
                    End If
                    ' Requisiciones de Almacén
                    Dim idreqalma As Integer = cls_men.CreateMenuItem(idreqdiaria, "Req. De Almacen", "", m_AssemblyCodeComp)
                    ' The warehouse requisition entry here uses the same subsets and icon as the
                    ' copy added under the inventory module's 'Salidas' item at the end of this
                    ' method.
                    idmenu = cls_men.CreateMenuOption(idreqalma, "Req. De Almacen-Activos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-REQUISICION A ALMACEN-ACTIVOS").Id, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Req_Almacen, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idreqalma, "Históricos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-REQUISICION A ALMACEN-HISTORICOS").Id, Nothing, "", m_AssemblyCodeComp, "")

                    'Requisiciones de Compra
                    Dim idreqcomp As Integer = cls_men.CreateMenuItem(idreqdiaria, "Req. De Compra", "", m_AssemblyCodeComp)
                    ' The caption 'Req. De Compra-Activos' is also a key: VerifyComprasNETRibbon
                    ' looks this exact text up among menu options.
                    idmenu = cls_men.CreateMenuOption(idreqcomp, "Req. De Compra-Activos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-REQUISICION DE COMPRA-ACTIVOS").Id, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Req_Compras, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idreqcomp, "Históricos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-REQUISICION DE COMPRA-HISTORICOS").Id, Nothing, "", m_AssemblyCodeComp, "")
                    ' FIN DE REQUISICIONES
                    '--------------------------------------------------------------

                    '--------------------------------------------------------------
                    ' ORDENES DE COMPRA (INICIO)
                    Dim idoRcompra As Integer = cls_men.CreateMenuItem(idreqdiaria, "Orden de Compra", "", m_AssemblyCodeComp)
                    ' Each purchase order kind gets an active and a historical option that share
                    ' one icon resource. The active captions are looked up by exact text when the
                    ' ribbon is built.
                    Dim idoImacompli As Integer = cls_men.CreateMenuItem(idoRcompra, "Insumos", "", m_AssemblyCodeComp)
                    idmenu = cls_men.CreateMenuOption(idoImacompli, "OC Insumos-Activos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA-ACTIVOS").Id, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.OC_Insumos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idoImacompli, "OC Insumos-Históricos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA-HISTORICOS").Id, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.OC_Insumos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "")

                    Dim idoServ As Integer = cls_men.CreateMenuItem(idoRcompra, "Servicios", "", m_AssemblyCodeComp)
                    idmenu = cls_men.CreateMenuOption(idoServ, "OC Servicios-Activos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA SERVICIOS-ACTIVOS").Id, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.OC_Servicios, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idoServ, "OC Servicios-Históricos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA SERVICIOS-HISTORICOS").Id, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.OC_Servicios, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "")

                    Dim idoFijo As Integer = cls_men.CreateMenuItem(idoRcompra, "Activos Fijos", "", m_AssemblyCodeComp)
                    idmenu = cls_men.CreateMenuOption(idoFijo, "OC Fijos-Activos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA ACTIVO FIJO-ACTIVOS").Id, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.OC_Activos_Fijos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idoFijo, "OC Fijos-Históricos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA ACTIVO FIJO-HISTORICOS").Id, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.OC_Activos_Fijos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "")

                    Dim idoDifer As Integer = cls_men.CreateMenuItem(idoRcompra, "Activos Diferidos", "", m_AssemblyCodeComp)
                    idmenu = cls_men.CreateMenuOption(idoDifer, "OC Diferidos-Activos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA ACTIVO DIFERIDO-ACTIVOS").Id, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.OC_Difridos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idoDifer, "OC Diferidos-Históricos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA ACTIVO DIFERIDO-HISTORICOS").Id, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.OC_Difridos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "")
                    ' FIN DE ORDENES DE COMPRA
                    '--------------------------------------------------------------

                    ' FIN DE OPERACIÓN DIARIA
                    '--------------------------------------------------------------

                    Dim idopmentsual As Integer = cls_men.CreateMenuItem(idoper, "Mensual", "", m_AssemblyCodeComp)
                    ' SUBMENÚS DE OPERACIÓN DIARIA (FIN)
                    '--------------------------------------------------------------

                    '--------------------------------------------------------------
                    ' SUBMENÚS DE OPERACIÓN REPORTE (INICIO)
                    Dim idreporte As Integer = cls_men.CreateMenuItem(rootid, "Reportes", "", m_AssemblyCodeComp)
                    Dim idrepbasicos As Integer = cls_men.CreateMenuItem(idreporte, "Básicos", "", m_AssemblyCodeComp)
                    ' Report options take their id from CLS_ReportBAL.GetId by report code. The
                    ' result is stored in the option exactly as returned.
                    idmenu = cls_men.CreateMenuOption(idrepbasicos, "Req. X Prioridad", "", "REPORTE", mhelp.GetId("COM_ReqEspeciales"), Nothing, "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idrepbasicos, "Formato de Req. Compra", "", "REPORTE", mhelp.GetId("COM_FormatoRC"), Nothing, "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idrepbasicos, "Formato de Orden de Compra", "", "REPORTE", mhelp.GetId("COM_FormatoOC"), Nothing, "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idrepbasicos, "Ordenes de Compra X Fechas", "", "REPORTE", mhelp.GetId("COM_OCXFECHA"), Nothing, "", m_AssemblyCodeComp, "")
                    ' SUBMENÚS DE REPORTES (FIN)
                    '--------------------------------------------------------------

                    '--------------------------------------------------------------
                    '  SUBMENÚS DE PROCESOS (INICIO)
                    Dim idprocesos As Integer = cls_men.CreateMenuItem(rootid, "Procesos", "", m_AssemblyCodeComp)
                    ' EXE options name an executable and an argument string. The three processes
                    ' use the same '&USR &PASS' prefix and differ only in the final keyword, and
                    ' the string is stored exactly as written.
                    idmenu = cls_men.CreateMenuOption(idprocesos, "Cierre de Día", "", "EXE", "INVENT.EXE", "&USR &PASS CIERRECOM", Nothing, "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idprocesos, "Apertura de Día", "", "EXE", "INVENT.EXE", "&USR &PASS ABRECOM", Nothing, "", m_AssemblyCodeComp, "")
                    idmenu = cls_men.CreateMenuOption(idprocesos, "Verificar tablas", "", "EXE", "INVENT.EXE", "&USR &PASS CHKCOM", Nothing, "", m_AssemblyCodeComp, "")
                    ' SUBMENÚS DE PROCESOS (FIN)
                    '--------------------------------------------------------------

                    '--------------------------------------------------------------
                    '  MANUALES Y VIDEOS (INICIO)
                    Dim idmanyvid As Integer = cls_men.CreateMenuItem(rootid, "Manuales y Videos", "", m_AssemblyCodeComp)
                    '  MANUALES Y VIDEOS (FIN)
                    '--------------------------------------------------------------

                End If

                ' Abrir opciones de Compras en Estructura Inicial
                Dim menuInv As New Estuder.EntityObjects.CLS_MenuInfo
                ' This block runs on every call, not only on a first install. It attaches the
                ' warehouse requisition entry under the inventory module's root item named
                ' 'Salidas'.
                menuInv.ProgramCode = "INVENT"
                menuInv.ParentId = 0
                Dim lstmenuinv As List(Of Estuder.EntityObjects.CLS_MenuInfo) = cls_men.FindBy(menuInv)
                ' When the inventory module has no root menu entries, nothing is attached and the
                ' method ends normally.
                If Not lstmenuinv Is Nothing AndAlso lstmenuinv.Count > 0 Then
                    For Each dato As Estuder.EntityObjects.CLS_MenuInfo In lstmenuinv
                        ' Only the first root item captioned exactly 'Salidas' is used. Exit For
                        ' stops the loop after it, whether or not anything was added.
                        If dato.OptionName = "Salidas" Then
                            Dim menuReq As New Estuder.EntityObjects.CLS_MenuInfo
                            menuReq.ProgramCode = m_AssemblyCodeComp
                            menuReq.ParentId = dato.Id
                            Dim lstReq As List(Of Estuder.EntityObjects.CLS_MenuInfo) = cls_men.FindBy(menuReq)
                            ' Any child of 'Salidas' carrying this module's program code counts as
                            ' already installed, so repeated runs do not add a second copy.
                            If lstReq Is Nothing OrElse lstReq.Count = 0 Then
                                Dim idreqalma As Integer = cls_men.CreateMenuItem(dato.Id, "Req. De Almacen", "", m_AssemblyCodeComp)
                                Dim idmenu As Integer = cls_men.CreateMenuOption(idreqalma, "Req. De Almacen-Activos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-REQUISICION A ALMACEN-ACTIVOS").Id, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Req_Almacen, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "")
                                idmenu = cls_men.CreateMenuOption(idreqalma, "Históricos", "", "SUBSET", mySubset.GetSubSetConfiguration("SubSet-REQUISICION A ALMACEN-HISTORICOS").Id, Nothing, "", m_AssemblyCodeComp, "")
                            End If
                            Exit For
                        End If
                    Next
                End If

            Catch ex As Exception
                ' Errors from anywhere in the menu build, including a missing subset, are reported
                ' here with the method name and rethrown.
                Dim mensaje As String = String.Format("CLS_ChkCompras.VerifyCompMenu: {0}", ex.Message)
                System.Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try
        End Sub
        Private Sub VerifyComprasNETRibbon()
            Dim clsRibb As New Estuder.BusinessLayer.CLS_RibbonConfiguration
            ' The ribbon table is read before the Try, so an error while loading it goes to the
            ' caller without this method's handler.
            Dim dt As DataTable = clsRibb.GetSimpleTable
            Dim m_total As Integer = 0
            Try
                ' Existing configuration is recognised by the description 'ComprasNET' or by the
                ' program code from the resources, and any match skips the whole ribbon build.
                ' DataTable.Select compares strings without regard to case unless the table's
                ' CaseSensitive is set, so the parent saved below as 'ComprasNet' also matches.
                Dim dataRows As DataRow() = dt.Select(String.Format("Description = 'ComprasNET' or ProgramCode = '{0}'", My.Resources.ProgramCodeCompras))
                If dataRows.Length <= 0 Then
                    'Padre
                    Dim CEDICOM As New Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                    CEDICOM.Descripcion = m_AssemblyName
                    CEDICOM.ParentId = 0
                    CEDICOM.Order = 0
                    ' ItemType 0 marks the top-level parent, 1 the two groups and 2 the option
                    ' entries. Each level is linked to the one above by the id that InsertParent
                    ' returns.
                    CEDICOM.ItemType = 0
                    CEDICOM.ProgramCode = My.Resources.ProgramCodeCompras
                    Dim idCompras As Integer = clsRibb.InsertParent(CEDICOM)
                    m_total = idCompras
                    Dim ent As New Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                    ent.Descripcion = "Requisiciones"
                    ent.ParentId = idCompras
                    ent.Order = 0
                    ent.ItemType = 1
                    ent.ProgramCode = My.Resources.ProgramCodeCompras
                    Dim idReq As Integer = clsRibb.InsertParent(ent)
                    ent = New Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                    ent.Descripcion = "Ordenes de Compras"
                    ent.ParentId = idCompras
                    ent.Order = 0
                    ent.ItemType = 1
                    ent.ProgramCode = My.Resources.ProgramCodeCompras
                    Dim idOCompras As Integer = clsRibb.InsertParent(ent)

                    Dim lstRequisiciones As New List(Of String)
                    lstRequisiciones.Add("Todos Deptos-Activos")
                    lstRequisiciones.Add("Req. De Almacen-Activos")
                    lstRequisiciones.Add("Req. De Compra-Activos")
                    ' Menu options arrive as a table whose first column is the option id and whose
                    ' second is its caption. Each ribbon child copies both from the row whose
                    ' Opcion equals one of the listed captions.
                    Dim dtMenus As DataTable = clsRibb.GetOptionMenu
                    Dim id As Integer
                    Dim opc As String

                    For Each req As String In lstRequisiciones
                        ent = New Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                        Dim dr As DataRow
                        ' If no row matches the caption, GetValue(0) on the empty result throws,
                        ' and the catch below rethrows only the message. The strings in these
                        ' lists must therefore match the captions VerifyCompMenu created, letter
                        ' for letter.
                        dr = CType(dtMenus.Select(String.Format("Opcion = '{0}'", req)).GetValue(0), DataRow)
                        id = CType(dr.Item(0), Integer)
                        opc = CType(dr.Item(1), String)
                        ent.Descripcion = opc
                        ent.ItemType = 2
                        ent.MenuOptionId = id
                        ent.Order = 0
                        ent.ParentId = idReq
                        ent.ProgramCode = My.Resources.ProgramCodeCompras
                        clsRibb.InsertChild(ent)
                    Next

                    ' The four active purchase order options go under the 'Ordenes de Compras'
                    ' group in list order. Every child, like every group, is saved with Order 0.
                    Dim lstOCompras As New List(Of String)
                    lstOCompras.Add("OC Insumos-Activos")
                    lstOCompras.Add("OC Servicios-Activos")
                    lstOCompras.Add("OC Fijos-Activos")
                    lstOCompras.Add("OC Diferidos-Activos")

                    For Each oc As String In lstOCompras
                        ent = New Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                        Dim dr As DataRow
                        dr = CType(dtMenus.Select(String.Format("Opcion = '{0}'", oc)).GetValue(0), DataRow)
                        id = CType(dr.Item(0), Integer)
                        opc = CType(dr.Item(1), String)
                        ent.Descripcion = opc
                        ent.ItemType = 2
                        ent.MenuOptionId = id
                        ent.Order = 0
                        ent.ParentId = idOCompras
                        ent.ProgramCode = My.Resources.ProgramCodeCompras
                        clsRibb.InsertChild(ent)
                    Next
                    idCompras = m_total
                End If
            Catch ex As Exception
                ' Unlike the other handlers, this one adds no method prefix and writes nothing to
                ' the console. Only the original message survives.
                Throw New Exception(ex.Message)
            End Try
        End Sub
#End Region

#Region "Propiedades"
        ''' <summary>
        ''' GetAssemblyDescription: Devuelve la descripción del ensamble que se esta especificando
        ''' </summary>
        Overrides Function GetAssemblyDescription() As String
            Return m_AssemblyDescription
        End Function

        ''' <summary>
        ''' GetAssemblyIcon: Devuelve el icono específico del ensamble
        ''' </summary>
        Overrides Function GetAssemblyIcon() As System.Drawing.Image
            ' The icon is read from the module's embedded resources each time it is requested.
            Return My.Resources.inventarionet_02
        End Function

        ''' <summary>
        '''  GetAssemblyName: Devuelve el nombre del ensamble
        ''' </summary>
        Overrides Function GetAssemblyName() As String
            Return m_AssemblyName
        End Function

        ''' <summary>
        ''' GetAssemblyUrl: Devuelve la Url que tiene asignado el ensamble
        ''' </summary>
        Overrides Function GetAssemblyUrl() As String
            Return "http://www.modulo.example/Compras/"
        End Function

        ''' <summary>
        ''' GetDefaultBookStruct: Devuelve la lista de Estructuras de Books asociadas a los Documetos que intervienen en el Modulo
        ''' </summary>
        Overrides Function GetDefaultBookStruct() As List(Of eBook.BusinessLayer.CLS_BookStructure)

            Try
                ' Builds the module's list of 17 book structures, each requested with the module
                ' key 'COMPRAS'. The supplier class contributes two: its own structure and the
                ' supplier-users structure. A failure in any class stops the list and is reported
                ' with this method's name.
                Dim defaultBook As New List(Of eBook.BusinessLayer.CLS_BookStructure)
                Dim clsdep As New Satelites.InventCore.BusinessLayer.CLS_DepartamentoBAL
                defaultBook.Add(clsdep.GetBookStructure(m_Assembly))
                Dim clslineav As New BusinessLayer.CLS_TipoDocumentoBAL
                defaultBook.Add(clslineav.GetBookStructure(m_Assembly))
                Dim clsconfig As New BusinessLayer.CLS_ConfigGeneralBAL
                defaultBook.Add(clsconfig.GetBookStructure(m_Assembly))
                Dim clsestatus As New BusinessLayer.CLS_EstatusBAL
                defaultBook.Add(clsestatus.GetBookStructure(m_Assembly))
                Dim clsprioridad As New BusinessLayer.CLS_PrioridadBAL
                defaultBook.Add(clsprioridad.GetBookStructure(m_Assembly))
                Dim clsiva As New Satelites.InventCore.BusinessLayer.CLS_TipoIVABAL
                defaultBook.Add(clsiva.GetBookStructure(m_Assembly))
                Dim clssino As New Satelites.InventCore.BusinessLayer.CLS_SiNoBAL
                defaultBook.Add(clssino.GetBookStructure(m_Assembly))
                Dim clsorden As New Satelites.InventCore.BusinessLayer.CLS_TipoOrdenacionBAL
                defaultBook.Add(clsorden.GetBookStructure(m_Assembly))
                Dim clsgrupart As New Satelites.InventCore.BusinessLayer.CLS_GrupoArticuloBAL
                defaultBook.Add(clsgrupart.GetBookStructure(m_Assembly))
                Dim clsuempa As New Satelites.InventCore.BusinessLayer.CLS_UnidadEmpaqueBAL
                defaultBook.Add(clsuempa.GetBookStructure(m_Assembly))
                Dim clstipodes As New Satelites.InventCore.BusinessLayer.CLS_TipoDescuentoBAL
                defaultBook.Add(clstipodes.GetBookStructure(m_Assembly))
                Dim clsdiascre As New Satelites.InventCore.BusinessLayer.CLS_DiasCreditoBAL
                defaultBook.Add(clsdiascre.GetBookStructure(m_Assembly))
                'PROVEEDOR
                Dim clsprove As New Satelites.InventCore.BusinessLayer.CLS_SupplierBAL
                defaultBook.Add(clsprove.GetBookStructure(m_Assembly))
                defaultBook.Add(clsprove.GetBookStructureSupplierUsers(m_Assembly))
                'LISTA DE PRECIOS
                Dim clsplista As New BusinessLayer.CLS_ListaPreciosBAL
                defaultBook.Add(clsplista.GetBookStructure(m_Assembly))

                'ARTICULOS
                Dim clsproduct As New eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL
                ' The product structure comes from the framework's default product business class,
                ' not from the inventory layer used for the other shared catalogs.
                defaultBook.Add(clsproduct.GetBookStructure(m_Assembly))

                'Documento Generico para el trajo de datos del DOCTO
                Dim clsdocgen As New BusinessLayer.CLS_DocumentoGeneralBAL
                ' The general document structure is added last; its business class also supplies
                ' the document subsets, views, helps and reports used in the other steps.
                defaultBook.Add(clsdocgen.GetBookStructure(m_Assembly))

                Return defaultBook

            Catch ex As Exception
                Dim mensaje As String = String.Format("CLS_ChkCompras.GetDefaultBookStruct: {0}", ex.Message)
                System.Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try
        End Function

        ''' <summary>
        ''' Creates the basic report definitions. This runs before InsertaReporteEnBook and before
        ''' the menu step resolves report options by code.
        ''' </summary>
        Private Sub InsertaReportsDefault()
            Dim clsrepo As New BusinessLayer.CLS_BasicReportBAL
            clsrepo.CreateBasicReports()
        End Sub

        ''' <summary>
        ''' Attaches reports to the general document book through its business class; the report
        ''' definitions are created first, in InsertaReportsDefault.
        ''' </summary>
        Private Sub InsertaReporteEnBook()
            Dim clsrepo As New BusinessLayer.CLS_DocumentoGeneralBAL
            clsrepo.InsertarReporteDocumentoGeneral()
        End Sub

#End Region

#Region "INVENTARIOS MOD/ Actualizacion de Valores en Libros"
        Private Function GetOrCreateVieweProduct(ByVal ViewName As String) As Integer
            ' If a template named ViewName exists, returns its id. Otherwise it builds a view on
            ' the 'eProduct' book from the 'eProduct' template's fields, adapts those fields for
            ' purchasing and returns what Save yields. InsertaViewDefault does not use the
            ' returned value.
            Try
                Dim msys As New eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL
                Dim mView As New eBook.BusinessLayer.CLS_View
                Dim mBook As eBook.EntityObjects.CLS_BookInfo = (New eBOOK.BusinessLayer.CLS_Book).GetBook("eProduct")
                Dim mTpl As New eBook.BusinessLayer.CLS_Template(ViewName)
                Dim mTplMod As eBook.BusinessLayer.CLS_Template = New eBook.BusinessLayer.CLS_Template("eProduct")
                ' An existing template is returned as is, and none of the field settings below are
                ' applied to it. Layout changes made here only take effect where the view does not
                ' exist yet.
                If mTpl IsNot Nothing And mTpl.Id > 0 Then Return mTpl.Id
                mView.Description = ViewName
                'nuevo compras
                mView.Fields = mTplMod.Fields
                mView.BookId = mBook.Id
                mView.ParentTemplate = mBook.Id
                ' Each field is fetched by its exact name with the same 'E'c selector. The local
                ' variables are then changed one property at a time before the view is saved.
                Dim mClave As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("Clave", "E"c)
                Dim mNombre As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("Descripcion", "E"c)
                Dim mDesLarga As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("DescripcionLarga", "E"c)
                Dim mIdCategoria As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("IdCategoria", "E"c)
                Dim mValorUnitario As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("ValorUnitario", "E"c)
                Dim mImpuesto As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("Impuesto", "E"c)
                Dim mIdMoneda As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("IdMoneda", "E"c)
                Dim mCodProd As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("CodigoProducto", "E"c)
                Dim mMedida As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("Medida", "E"c)

                Dim mCveCtaContable As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("CveCtaContable", "E"c)
                'Cantidad por unidad de compra (Empaque: Caja, fardo, paquete) ://Unidad empaque
                Dim mEmpaque As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("Empaque", "E"c)
                'Agrupacion1 //Grupo
                Dim agrup1 As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("Agrupacion1", "E"c)
                'Agrupacion2 //Linea
                Dim agrup2 As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("Agrupacion2", "E"c)
                'std_Empaque
                Dim mstdEmp As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("CanEmp", "E"c)
                'Unidad de medida
                Dim mUM As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("CanUM", "E"c)
                'Cantidad minima
                Dim canMin As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("CantidadMinima", "E"c)
                'Cantidad maxima
                Dim canMax As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("CantidadMaxima", "E"c)
                'PrecioDeVenta2
                Dim prov2 As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("PrecioDeVenta2", "E"c)
                'PrecioDeVenta3
                Dim prov3 As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("PrecioDeVenta3", "E"c)
                'PrecioDeVenta4
                Dim prov4 As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("PrecioDeVenta4", "E"c)
                'Peso
                Dim mPeso As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("Peso", "E"c)
                'Impuestos
                Dim mimpuestos As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("Impuestos", "E"c)
                'campos de impuestos multiples
                Dim mimpuestos_multid As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("Impuestos_multid", "E"c)
                'Agregamos Campos para Compras
                Dim mExisTC As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("Exis_TeorC", "E"c)
                Dim mExisTU As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("Exis_TeorU", "E"c)
                Dim mUltPrec As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("Ult_Prec", "E"c)
                Dim mUltEnt As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("fha_ent", "E"c)
                Dim mUltPrsal As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("Ult_Prsa", "E"c)
                Dim mUltSal As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("fhaSal", "E"c)
                'Precio mínimo
                Dim mPrecMin As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("PrecioMinimo", "E"c)
                'Precio máximo
                Dim mPrecMax As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("PrecioMaximo", "E"c)
                Dim mIeps As eBook.BusinessLayer.CLS_Template_Fields = mView.Fields.GetField("IEPS", "E"c)
                'Inventarios_ValidarcLAVEArticulo > verificar que el nombre sea unico
                mClave.SpecialValidation = "Inventarios_ValidarcLAVEArticulo"
                ' Clave and Descripcion each get a named special validation, attached by its
                ' string name.
                mNombre.SpecialValidation = "Inventarios_ValidarNombreArticulo"
                ' Impuesto, Agrupacion1 and IEPS become required, while the price limits and the
                ' currency stay optional. The currency field is also hidden.
                mImpuesto.isMandatory = True
                agrup1.isMandatory = True
                mIeps.isMandatory = True
                'Compras 19-09-2011
                mPrecMin.isMandatory = False
                mPrecMax.isMandatory = False
                mPrecMin.Hide = False
                mPrecMax.Hide = False
                mieps.Hide = False
                mImpuesto.Hide = False
                mIdMoneda.isMandatory = False
                mIdMoneda.Hide = True
                mEmpaque.Hide = False
                agrup1.Hide = False
                agrup2.Hide = False
                mstdEmp.Hide = False
                mUM.Hide = False
                canMin.Hide = False
                canMax.Hide = False
                prov2.Hide = False
                prov3.Hide = False
                prov4.Hide = False
                mpeso.Hide = False
                ' Impuestos is hidden yet made editable. Its multi-id companion Impuestos_multid
                ' is only repositioned further down.
                mimpuestos.Hide = True
                mExisTC.Hide = False
                mExisTU.Hide = False
                mUltPrec.Hide = False
                mUltEnt.Hide = False
                mUltPrsal.Hide = False
                mUltSal.Hide = False
                mimpuestos.Read_Only = False
                ' The stock and last-movement fields are shown but not editable in this view.
                mExisTC.Read_Only = True
                mExisTU.Read_Only = True
                mUltPrec.Read_Only = True
                mUltEnt.Read_Only = True
                mUltPrsal.Read_Only = True
                mUltSal.Read_Only = True

                ' Stock, tax, last purchase and sale prices, and IEPS get 0 as their default. The
                ' two last-movement date fields get no default here.
                mExisTC.DefaultValue = 0
                mExisTU.DefaultValue = 0
                mImpuesto.DefaultValue = 0
                mUltPrec.DefaultValue = 0
                mUltPrsal.DefaultValue = 0
                mIeps.DefaultValue = 0
                ' Only the captions shown to users change here; the field names used for lookup
                ' stay the same.
                mIeps.Description = "Porcentaje IEPS"
                'Porcentaje IVA
                mImpuesto.Description = "Porentaje IVA"
                mValorUnitario.Description = "Precio Unitario"

                ' The left column sits at X 5, with rows 21 units apart starting at Y 5: Clave 5,
                ' Descripcion 26, DescripcionLarga 47, IdCategoria 68, ValorUnitario 89, Impuesto
                ' 110, IEPS 131, IdMoneda 152, CodigoProducto 173, Medida 194, CveCtaContable 215,
                ' Empaque 236, Agrupacion1 257, Agrupacion2 278, and the three extra prices at
                ' 299, 320 and 341.
                mNombre.Coord_X = 5
                mNombre.Coord_Y = 26

                mDesLarga.Coord_X = 5
                mDesLarga.Coord_Y = 47

                mCodProd.Coord_X = 5
                mCodProd.Coord_Y = 173

                'Compras


                mEmpaque.Coord_X = 5
                mEmpaque.Coord_Y = 236

                agrup1.Coord_X = 5
                agrup1.Coord_Y = 257

                agrup2.Coord_X = 5
                agrup2.Coord_Y = 278

                ' Impuestos sits in the middle area at X 388, Y 171, on the same row as
                ' PrecioMinimo at X 393.
                mimpuestos.Coord_X = 388
                mimpuestos.Coord_Y = 171

                ' The right column, around X 753 to 766, holds the stock and last-movement fields
                ' in 21-unit steps: Exis_TeorC 10, Exis_TeorU 31, Ult_Prec 52, Ult_Prsa 73, fhaSal
                ' 94 and fha_ent 115.
                mUltEnt.Coord_X = 757
                mUltEnt.Coord_Y = 115

                mUltSal.Coord_X = 766
                mUltSal.Coord_Y = 94

                mIdCategoria.Coord_X = 5
                mIdCategoria.Coord_Y = 68

                mValorUnitario.Coord_X = 5
                mValorUnitario.Coord_Y = 89

                mImpuesto.Coord_X = 5
                mImpuesto.Coord_Y = 110

                'IEPS
                mIeps.Coord_X = 5
                mIeps.Coord_Y = 131

                mIdMoneda.Coord_X = 5
                mIdMoneda.Coord_Y = 152

                'Compras

                mstdEmp.Coord_X = 393
                ' The middle column, mostly at X 393, runs from Y 66 in 21-unit steps: CanEmp 66,
                ' CanUM 87 (at X 375), CantidadMinima 108, CantidadMaxima 129, Peso 150,
                ' PrecioMinimo 171 and PrecioMaximo 192.
                mstdEmp.Coord_Y = 66

                mUM.Coord_X = 375
                mUM.Coord_Y = 87

                canMin.Coord_X = 393
                canMin.Coord_Y = 108

                canMax.Coord_X = 393
                canMax.Coord_Y = 129

                prov2.Coord_X = 5
                prov2.Coord_Y = 299

                prov3.Coord_X = 5
                prov3.Coord_Y = 320

                prov4.Coord_X = 5
                prov4.Coord_Y = 341

                mPeso.Coord_X = 393
                mPeso.Coord_Y = 150

                mPrecMin.Coord_X = 393
                mPrecMin.Coord_Y = 171

                mPrecMax.Coord_X = 393
                mPrecMax.Coord_Y = 192

                ' Impuestos_multid shares row 192 with PrecioMaximo and is placed to its left at X
                ' 303.
                mimpuestos_multid.Coord_X = 303
                mimpuestos_multid.Coord_Y = 192

                mExisTC.Coord_X = 757
                mExisTC.Coord_Y = 10

                mExisTU.Coord_X = 757
                mExisTU.Coord_Y = 31

                mUltPrec.Coord_X = 753
                mUltPrec.Coord_Y = 52

                mUltPrsal.Coord_X = 762
                mUltPrsal.Coord_Y = 73


                mClave.Coord_X = 5
                mClave.Coord_Y = 5

                mMedida.Coord_X = 5
                mMedida.Coord_Y = 194

                mCveCtaContable.Coord_X = 5
                mCveCtaContable.Coord_Y = 215

                ' IEPS takes tab index 25, and the purchasing fields follow in steps of 5 from 60
                ' to 135. Fields without a TabIndex assignment here keep whatever value the
                ' template fields carried.
                mIeps.TabIndex = 25

                prov2.TabIndex = 60
                prov3.TabIndex = 65
                prov4.TabIndex = 70

                mstdEmp.TabIndex = 75
                mUM.TabIndex = 80
                canMin.TabIndex = 85
                canMax.TabIndex = 90
                mPeso.TabIndex = 95


                mPrecMin.TabIndex = 100
                mPrecMax.TabIndex = 105

                mExisTC.TabIndex = 110
                mExisTU.TabIndex = 115
                mUltPrec.TabIndex = 120
                mUltPrsal.TabIndex = 125
                mUltSal.TabIndex = 130
                mUltEnt.TabIndex = 135
                Dim unidad As LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_UnidadEmpaqueBAL = New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_UnidadEmpaqueBAL
                ' One unit-of-packaging help id serves both Medida and Empaque, and Agrupacion1
                ' uses the article group help. These helps are set right before saving, so the
                ' saved view carries them.
                mMedida.HelpId = unidad.GetHelp_UnidadEmpaque()
                mEmpaque.HelpId = mMedida.HelpId
                Dim mGrupArt As New LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer.CLS_GrupoArticuloBAL
                agrup1.HelpId = mGrupArt.GetHelp_GrupoArticulo()
                Return mView.Save

            Catch ex As Exception
                ' Unlike the other handlers, this one keeps the original exception as the inner
                ' exception of the new one.
                Throw New Exception(String.Format("CLS_ChkInventBAL.GetOrCreateVieweProduct: {0}", ex.Message), ex)
            End Try
        End Function
        ''' <summary>
        ''' Returns the subset coded 'SubSet-' plus ViewName if it exists. Otherwise it creates one
        ''' from the template of that name, or returns Nothing when no such template exists. For
        ''' 'ARTICULOS' the code is 'SubSet-ARTICULOS', which the 'Catálogo de artículos' menu
        ''' option reads.
        ''' </summary>
        Public Function GetOrCreateSubsetProduct(ByVal ViewName As String) As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            Dim mSubSetReturn As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing
            Dim mSubSetBAL As New eBook.BusinessLayer.InternalBooks.CLS_SubSet()
            ' The lookup code is built with the same 'SubSet-' prefix that VerifyCompMenu uses, so
            ' the two must change together.
            Dim mSubSetInfo As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = mSubSetBAL.GetSubSetConfiguration("SubSet-" & ViewName)
            If Not mSubSetInfo Is Nothing Then
                mSubSetReturn = mSubSetInfo
            Else
                Dim mViewId As Integer = (New eBook.BusinessLayer.CLS_Template(ViewName)).Id
                ' A template id of 0 or less is treated as a missing template, and the method then
                ' returns Nothing without saving anything.
                If mViewId > 0 Then
                    mSubSetInfo = New eBook.EntityObjects.InternalBooks.CLS_SubsetInfo()
                    mSubSetInfo.Code = "SubSet-" & ViewName
                    mSubSetInfo.SourceType = eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.ByTemplate
                    mSubSetInfo.SourceId = mViewId
                    mSubSetInfo.Title = ViewName
                    ' New product subsets allow adding and editing and show the Excel and preview
                    ' buttons, but not the e-mail button.
                    mSubSetInfo.DisplayEmailButton = False
                    mSubSetInfo.DisplayExcelButton = True
                    mSubSetInfo.DisplayPreviewButton = True
                    mSubSetInfo.AllowNew = True
                    mSubSetInfo.AllowEdit = True
                    mSubSetInfo.ReadOnly = False
                    ' The id from Save is written back, so the caller receives the stored record
                    ' with its Id filled in.
                    mSubSetInfo.Id = mSubSetBAL.Save(mSubSetInfo)
                    mSubSetReturn = mSubSetInfo
                End If
            End If
            Return mSubSetReturn
        End Function
#End Region
    End Class
End Namespace

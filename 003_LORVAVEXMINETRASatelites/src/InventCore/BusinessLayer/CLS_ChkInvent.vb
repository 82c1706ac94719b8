' Checks and seeds the database structures for the inventory module and its purchasing companion
' when the assembly check runs. ExecuteAssemblyBookStructure starts the check connections and
' publishes them through SqlHelper. It then runs the base step and a fixed sequence of private
' steps that insert default records, help lookups, imports, views, reports, scripts, subsets,
' integrators, menus, alerts, mandatory processes, a background image and ribbon entries, and it
' commits only when every step returns. The order matters: views come before the subsets built
' from them, subsets and reports come before the menus that look up their ids, and menus come
' before the ribbon buttons that look up menu options by caption. Several steps are get-or-create
' calls or sit behind an existence check, so on a repeated run they leave existing configuration
' in place.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports DevExpress.XtraSplashScreen
Imports System.IO

Namespace InventCore.BusinessLayer
''' <summary>
''' Fills in the CLS_AssemblyStructure hooks for this module: identity values such as name,
''' description, icon and address, the list of default book structures, and the structure check that
''' seeds every table, view, subset, menu and ribbon the module needs.
''' </summary>
Public Class CLS_ChkInvent
	Inherits CLS_AssemblyStructure

	''' <summary>
	''' Assembly key passed to every GetBookStructure call in GetDefaultBookStruct, including the
	''' purchasing-side classes, so all of those structures are requested under the same INVENT key.
	''' </summary>
	Const m_Assembly As String = "INVENT"
	''' <summary>
	''' Caption returned by GetAssemblyName. It is also the caption of the inventory menu root, the
	''' inventory ribbon root and one report option, so renaming it changes all of these together.
	''' </summary>
	Const m_AssemblyName As String = "Kardex"
	''' <summary>
	''' Purchasing counterparts of the name, description and code above. Only VerifyCompMenu and the
	''' purchasing ribbon root read them.
	''' </summary>
	Const m_AssemblyNameComp As String = "ComprasNet"
	Const m_AssemblyDescription As String = "Módulo Inventarios."
	Const m_AssemblyDescriptionComp As String = "Modulo Compras."
	''' <summary>
	''' ProgramCode stamped on every inventory menu item. VerifyInventMenu also searches for a root
	''' item with this code to decide whether the whole tree already exists.
	''' </summary>
	Const m_AssemblyCode As String = "INVENT"
	Const m_AssemblyCodeComp As String = "COMPRAS"
	''' <summary>
	''' Executable name used only by the setup-assistant menu option. The other EXE options write
	''' INVENT.EXE literally, so changing this constant does not move them.
	''' </summary>
	Const mDefaultExe As String = "Invent.exe"

	Public ApplicationPath As String = ""

	Public Const TemplateVersion As String = "4.0.5.7"

	''' <summary>
	''' Drives the whole check inside one set of check connections. It starts the connections,
	''' returns early when none opened, runs the base step, then runs each seeding step in sequence
	''' under a wait form. It commits at the end, or rolls back and rethrows on the first exception.
	''' Each private step below either wraps its own errors or lets them reach this handler.
	''' </summary>
	Public Overrides Function ExecuteAssemblyBookStructure() As Integer
		Dim m_CHKConnections As CLS_CHKConnections

		' Nothing in this method assigns this counter again, so the method returns 0 both on the
		' early exit and after a successful run. Failures surface only as exceptions.
		Dim m_RowsAffected As Integer = 0
		m_CHKConnections = New CLS_CHKConnections
		Try

			m_CHKConnections.StartConnectionsAndTransactions()
			' Reads every public property of the connections object by reflection. When all of
			' them are Nothing, no connection was opened, so the method returns before anything is
			' published, shown or written.
			If m_CHKConnections.GetType.GetProperties.All(Function(p) p.GetValue(m_CHKConnections) Is Nothing) Then Return m_RowsAffected

			' Publishes the connections on the shared SqlHelper slot before any step runs. The
			' rollback test in the handler depends on this slot, so a failure before this
			' assignment takes no rollback branch.
			SqlHelper.CHKConnections = m_CHKConnections
			' Runs the base class step once the shared connections are in place and before this
			' module's own seeding.
			MyBase.ExecuteAssemblyBookStructure()

			' Shows WaitForm1 through the DevExpress splash manager, parented to a new form that
			' is never shown. The description below is the only text set on it, and the Finally
			' block closes it.
			DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(New System.Windows.Forms.Form, GetType(WaitForm1), True, True, False)
			DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Kardex: Verificando estructuras...")

			' Requisition and purchase-order views are created here, ahead of GeneraSubRequisicion
			' and GeneraSubOrdenCompra, which build subsets under the same names.
			InsertaViewReq()
			InsertarViewOc()
			' Default catalogue rows, including departments, go in before InsertaSubSetDefault and
			' InsertaViewDefault read the department list to build per-department requisition
			' subsets and views.
			InsertaRegistrosDefault()
			InsertaAyudaDefault()
			InsertaImportDefault()
			' InsertaViewDefault creates the ARTICULOS product view. It must run before
			' InsertaSubSetDefault, because GetOrCreateSubsetProduct creates nothing and returns
			' Nothing when that view does not exist yet.
			InsertaViewDefault()
			' Reports are registered here, before the menu steps, because those steps resolve
			' report options through GetId on report codes.
			InsertaReportsDefault()
			InsertaReporteEnBook()
			InsertaScriptDefault()
			' Subsets are created here, before the menus, because every SUBSET menu option reads
			' GetSubSetConfiguration(code).Id. A subset missing at that point makes the Id access
			' fail inside the menu step.
			InsertaSubSetDefault()
			GeneraSubRequisicion()
			GeneraSubOrdenCompra()
			' The default supplier integrator is created here, and both menu steps call
			' GetOrCreateDefaultIntegrador again. They throw if it comes back as Nothing.
			InsertaIntegradorDefault()

			' Inventory menu first, then purchasing. The ribbon steps further down look up menu
			' options by caption, so the menus must already exist by then.
			VerifyInventMenu()
			VerifyCompMenu()

			CreateAlertas()
			CreateMandatoryProcess()
			InstallBackgroundImage()
			' Ribbon buttons are linked to menu options found by their Opcion caption. This only
			' works after VerifyInventMenu and VerifyCompMenu have created those options.
			VerifyInventarioNETRibbon()
			VerifyComprasNETRibbon()
			InstalarCompras()

			VerifyIntegrators()

			' Commit happens only after every step above has returned, so a single failure
			' anywhere discards the whole check's writes through the rollback in the handler.
			m_CHKConnections.CloseWithCommit()

		Catch ex As Exception
			' Rolls back only when the shared slot was assigned, that is, when the failure came
			' after the connections were published.
			If SqlHelper.CHKConnections IsNot Nothing Then m_CHKConnections.CloseWithRollBack()
			Dim msg As String = String.Format("CLS_ChkInvent.ExecuteAssemblyBookStructure: {0}", ex.Message)
			Console.WriteLine(msg)
			' Rethrows a new exception whose message carries this method's name in front of the
			' original message. The caught exception itself is not attached as the inner
			' exception.
			Throw New Exception(msg)
		Finally
			' Closes the wait form only if the splash manager exists and reports it visible. This
			' covers failures that happen before the form is shown, such as the early return.
			If SplashScreenManager.Default IsNot Nothing AndAlso SplashScreenManager.Default.IsSplashFormVisible Then SplashScreenManager.CloseForm()
		End Try
		Return m_RowsAffected
	End Function

	Public Overrides Function GetAssemblyDescription() As String
		Return m_AssemblyDescription
	End Function

	Public Overrides Function GetAssemblyIcon() As System.Drawing.Image
		Return My.Resources.inventarionet_02
	End Function

	Public Overrides Function GetAssemblyName() As String
		Return m_AssemblyName
	End Function

	Public Overrides Function GetAssemblyUrl() As String
		Return "http://www.kardexweb.example/Invent/"
	End Function

	''' <summary>
	''' Builds the list of book structures this module declares, one GetBookStructure result per
	''' business class, each requested with the INVENT key. The list order follows the call order.
	''' An exception from any class aborts the whole list and is rethrown with this method's name.
	''' </summary>
	Public Overrides Function GetDefaultBookStruct() As System.Collections.Generic.List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
		Try
			Dim m_Structures As New Generic.List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)

			Dim bal_Dpto As New CLS_DepartamentoBAL
			' Each class is instantiated only to obtain its structure. Adding a new catalogue to
			' the module means adding a pair of lines like this one.
			m_Structures.Add(bal_Dpto.GetBookStructure(m_Assembly))

			Dim bal_DBSaldo As New CLS_DBSaldoBAL
			m_Structures.Add(bal_DBSaldo.GetBookStructure(m_Assembly))

			Dim bal_Proyectos As New CLS_ProyectosBAL
			m_Structures.Add(bal_Proyectos.GetBookStructure(m_Assembly))


			Dim bal_Almacen As New CLS_AlmacenBAL
			m_Structures.Add(bal_Almacen.GetBookStructure(m_Assembly))

			Dim bal_GrupoArt As New CLS_GrupoArticuloBAL
			m_Structures.Add(bal_GrupoArt.GetBookStructure(m_Assembly))

			Dim bal_MarcaArt As New CLS_MarcaArticuloBAL
			m_Structures.Add(bal_MarcaArt.GetBookStructure(m_Assembly))

			Dim bal_UnidadEmp As New CLS_UnidadEmpaqueBAL
			m_Structures.Add(bal_UnidadEmp.GetBookStructure(m_Assembly))

			Dim bal_TipoDocto As New CLS_TipoDocumentoBAL
			m_Structures.Add(bal_TipoDocto.GetBookStructure(m_Assembly))

			Dim bal_TipoAlmacen As New CLS_TipoAlmacenBAL
			m_Structures.Add(bal_TipoAlmacen.GetBookStructure(m_Assembly))

			Dim tal_TipoDcto As New CLS_TipoDescuentoBAL
			m_Structures.Add(tal_TipoDcto.GetBookStructure(m_Assembly))

			Dim bal_Config As New CLS_ConfigGeneralBAL
			m_Structures.Add(bal_Config.GetBookStructure(m_Assembly))

			Dim bal_EntradaSalida As New CLS_EntradaSalidaBAL
			m_Structures.Add(bal_EntradaSalida.GetBookStructure(m_Assembly))

			Dim bal_ControlPrecio As New CLS_ControlPrecioBAL
			m_Structures.Add(bal_ControlPrecio.GetBookStructure(m_Assembly))

			Dim bal_SiNo As New CLS_SiNoBAL
			m_Structures.Add(bal_SiNo.GetBookStructure(m_Assembly))

			Dim bal_TipoOrden As New CLS_TipoOrdenacionBAL
			m_Structures.Add(bal_TipoOrden.GetBookStructure(m_Assembly))

			Dim bal_TipoIVA As New CLS_TipoIVABAL
			m_Structures.Add(bal_TipoIVA.GetBookStructure(m_Assembly))

			Dim bal_DiasCredito As New CLS_DiasCreditoBAL
			m_Structures.Add(bal_DiasCredito.GetBookStructure(m_Assembly))

			' The DefaultBooks prefix selects the shared product-category, currency and product
			' classes instead of same-named module classes.
			Dim bal_GrupoArt_ As New DefaultBooks.CLS_ProductCategoryBAL
			m_Structures.Add(bal_GrupoArt_.GetBookStructure(m_Assembly))

			Dim bal_Currency As New DefaultBooks.CLS_Currency
			m_Structures.Add(bal_Currency.GetBookStructure(m_Assembly))

			Dim bal_Product As New DefaultBooks.CLS_ProductBAL
			m_Structures.Add(bal_Product.GetBookStructure(m_Assembly))

			Dim bal_CLSProv As New CLS_SupplierBAL
			m_Structures.Add(bal_CLSProv.GetBookStructure(m_Assembly))
			' The supplier class contributes two structures: its main book and a separate one
			' returned by GetBookStructureSupplierUsers.
			m_Structures.Add(bal_CLSProv.GetBookStructureSupplierUsers(m_Assembly))

			Dim bal_estatus As New CLS_EstatusBAL
			m_Structures.Add(bal_estatus.GetBookStructure(m_Assembly))

			Dim bal_DocumentoGeneral As New CLS_DocumentoGeneralBAL
			m_Structures.Add(bal_DocumentoGeneral.GetBookStructure(m_Assembly))

			Dim bal_InventarioFisico As New CLS_InventarioFisicoBAL
			m_Structures.Add(bal_InventarioFisico.GetBookStructure(m_Assembly))

			Dim bal_TraspasoAlmacen As New CLS_TraspasoAlmacenBAL
			m_Structures.Add(bal_TraspasoAlmacen.GetBookStructure(m_Assembly))

			Dim bal_Invsae15 As New CLS_Invsae15BAL
			m_Structures.Add(bal_Invsae15.GetBookStructure(m_Assembly))

			Dim bal_Invsas16 As New CLS_Invsas16BAL
			m_Structures.Add(bal_Invsas16.GetBookStructure(m_Assembly))

			Dim bal_doc_eSupplier As New CLS_DocumentoGeneralOCBal
			m_Structures.Add(bal_doc_eSupplier.GetBookStructure(m_Assembly))

			Dim bal_doc_sc As New CLS_sc_DocumentoGeneral
			m_Structures.Add(bal_doc_sc.GetBookStructure(m_Assembly))


			' Classes written with the Satelites.ComprasCore prefix are the purchasing-side
			' counterparts of unqualified classes with the same names. Their structures join the
			' same list under the INVENT key.
			Dim m_TipoDocumentoBAl As New Satelites.ComprasCore.BusinessLayer.CLS_TipoDocumentoBAL
			m_Structures.Add(m_TipoDocumentoBAl.GetBookStructure(m_Assembly))

			Dim tvr_Config As New Satelites.ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL
			m_Structures.Add(tvr_Config.GetBookStructure(m_Assembly))

			Dim tvr_Estatus As New Satelites.ComprasCore.BusinessLayer.CLS_EstatusBAL
			m_Structures.Add(tvr_Estatus.GetBookStructure(m_Assembly))

			Dim tvr_Prioridad As New Satelites.ComprasCore.BusinessLayer.CLS_PrioridadBAL
			m_Structures.Add(tvr_Prioridad.GetBookStructure(m_Assembly))

			Dim tvr_ListadePrecios As New Satelites.ComprasCore.BusinessLayer.CLS_ListaPreciosBAL
			m_Structures.Add(tvr_ListadePrecios.GetBookStructure(m_Assembly))

			Dim tvr_Facturas As New Satelites.ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL
			m_Structures.Add(tvr_Facturas.GetBookStructure(m_Assembly))

			Dim tvr_OrdenesCompra As New CLS_OrdenesCompra_BAL
			m_Structures.Add(tvr_OrdenesCompra.GetBookStructure(m_Assembly))

			Dim bal_Partida As New CLS_Partidas_BAL
			m_Structures.Add(bal_Partida.GetBookStructure(m_Assembly))

			Dim tvr_TipoOC As New CLS_TiposOC_BAL
			m_Structures.Add(tvr_TipoOC.GetBookStructure(m_Assembly))

			Dim bal_ConceptoGasto As New CLS_ConceptosGastos_BAL
			m_Structures.Add(bal_ConceptoGasto.GetBookStructure(m_Assembly))

			Dim bal_CentrosDeCosto As New CLS_CentrosCostos_BAL
			m_Structures.Add(bal_CentrosDeCosto.GetBookStructure(m_Assembly))

			Dim bal_OrdenPedido As New CLS_OrdenesPedidosBAL
			m_Structures.Add(bal_OrdenPedido.GetBookStructure(m_Assembly))

			Dim bal_Contratos As New CLS_ContratosBAL
			m_Structures.Add(bal_Contratos.GetBookStructure(m_Assembly))

			' Returns the list with one entry per call above, two from the supplier class.
			Return m_Structures
		Catch ex As Exception
			Dim msg As String = String.Format("CLS_ChkInvent.GetDefaultBookStruct: {0}", ex.Message)
			Console.WriteLine(msg)
			Throw New Exception(msg)
		End Try

	End Function

	''' <summary>
	''' Asks each catalogue class, first the inventory ones and then the purchasing ones, to insert
	''' its default rows. This runs before the subset and view steps that read those rows back, for
	''' example the department list.
	''' </summary>
	Private Sub InsertaRegistrosDefault()
		Try
			Dim bal_DCredito As New CLS_TipoOrdenacionBAL
			bal_DCredito.InsertaRegistrosDefault()

			Dim DeptoBal As New CLS_DepartamentoBAL
			DeptoBal.InsertaRegistrosDefault()

			Dim DoctoBal As New CLS_TipoDocumentoBAL
			DoctoBal.InsertaRegistrosDefault()

			Dim TAlmacenBal As New CLS_TipoAlmacenBAL
			TAlmacenBal.InsertaRegistrosDefault()

			Dim ControlPrecioBal As New CLS_ControlPrecioBAL
			ControlPrecioBal.InsertaRegistrosDefault()

			Dim SiNoBal As New CLS_SiNoBAL
			SiNoBal.InsertaRegistrosDefault()

			Dim TipoIvaBal As New CLS_TipoIVABAL
			TipoIvaBal.InsertaRegistrosDefault()

			Dim DiasCBal As New CLS_DiasCreditoBAL
			DiasCBal.InsertaRegistrosDefault()

			Dim MarcaArtBal As New CLS_MarcaArticuloBAL
			MarcaArtBal.InsertaRegistrosDefault()

			Dim UniEmpBal As New CLS_UnidadEmpaqueBAL
			UniEmpBal.InsertaRegistrosDefault()

			Dim EstatusBal As New CLS_EstatusBAL
			EstatusBal.InsertaRegistrosDefault()

			Dim m_Config As New CLS_ConfigGeneralBAL
			m_Config.InsertaRegistrosDefault()

			Dim TipoDescBal As New CLS_TipoDescuentoBAL
			TipoDescBal.InsertaRegistrosDefault()

			Dim EntradaSalidaBal As New CLS_EntradaSalidaBAL
			EntradaSalidaBal.InsertaRegistrosDefault()

			Dim ProyectosBal As New CLS_ProyectosBAL
			ProyectosBal.InsertaRegistrosDefault()

			' The purchasing document-type, status, priority and configuration classes are seeded
			' after all inventory catalogues.
			Dim tvr_TipoDocumento As New Satelites.ComprasCore.BusinessLayer.CLS_TipoDocumentoBAL
			tvr_TipoDocumento.InsertaRegistrosDefault()

			Dim tvr_EstatusRequisicion As New Satelites.ComprasCore.BusinessLayer.CLS_EstatusBAL
			tvr_EstatusRequisicion.InsertaRegistrosDefault()

			Dim tvr_PrioridadRequisicion As New Satelites.ComprasCore.BusinessLayer.CLS_PrioridadBAL
			tvr_PrioridadRequisicion.InsertaRegistrosDefault()

			Dim tvr_EsqConfig As New Satelites.ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL
			tvr_EsqConfig.InsertaRegistrosDefault()

		Catch ex As Exception
			Dim msg As String = String.Format("CLS_ChkInvent.InsertaRegistrosDefault: {0}", ex.Message)
			Console.WriteLine(msg)
			Throw New Exception(msg)

		End Try
	End Sub

	''' <summary>
	''' Registers help lookups for the inventory and purchasing tables. It has no Try block, so any
	''' failure goes straight to the handler in ExecuteAssemblyBookStructure and rolls back the run.
	''' </summary>
	Private Sub InsertaAyudaDefault()


		''''AYUDAS TABLAS SC
		Dim tvr_OrdenaReq As New CLS_TipoOrdenacionBAL
		tvr_OrdenaReq.GetHelp_TipoOrdenacion()

		Dim tvr_ConfigReq As New CLS_ConfigGeneralBAL
		tvr_ConfigReq.AyudaConfigGeneral()

		Dim tvr_DocReq As New CLS_DocumentoGeneralBAL
		tvr_DocReq.AyudaDocumentoGeneral()

		''Ayuda para inventario fisico
		Dim tvr_InventarioFisico As New CLS_InventarioFisicoBAL
		tvr_InventarioFisico.AyudaInventarioFisico()

		''Ayuda de proveedores
		Dim tvr_AyudaProveedor As New CLS_SupplierBAL
		tvr_AyudaProveedor.AyudaSupplier()

		''Ayuda tablas inventario
		Dim bal_TipoDocumento As New CLS_TipoDocumentoBAL
		bal_TipoDocumento.AyudaTipoDocumento()

		''Ayuda traspaso
		Dim tvr_TraspasoAlmacen As New CLS_TraspasoAlmacenBAL
		tvr_TraspasoAlmacen.AyudaTraspasoAlmacen()

		Dim bal_Almacen_AYUDASAD As New CLS_AlmacenBAL
		bal_Almacen_AYUDASAD.AyudaAlmacen()

		''Ayuda tablas grupo articulo
		Dim tvr_GrupoArticulo As New CLS_GrupoArticuloBAL
		tvr_GrupoArticulo.AyudaGrupoArticulo()

		''AYUDAS TABLAS COMP
		Dim bal_ConfigReq As New Satelites.ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL
		bal_ConfigReq.AyudaConfigGeneral()

		''Ayuda de tablas compras faltantes
		Dim bal_TipoDocum As New Satelites.ComprasCore.BusinessLayer.CLS_TipoDocumentoBAL
		bal_TipoDocum.AyudaTipoDocumento()

		Dim bal_Estatud As New Satelites.ComprasCore.BusinessLayer.CLS_EstatusBAL
		bal_Estatud.GetHelp_Estatus()

		Dim bal_Prioridad As New Satelites.ComprasCore.BusinessLayer.CLS_PrioridadBAL
		bal_Prioridad.GetHelp_Prioridad()

		Dim bal_ListaPrecios As New Satelites.ComprasCore.BusinessLayer.CLS_ListaPreciosBAL
		bal_ListaPrecios.GetHelp_ListaPrecios()

		Dim bal_DRequis As New Satelites.ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL
		' Three separate help registrations on the same purchasing document object: one through
		' GetHelp_DocumentoGeneral with the argument "2", one general document help, and one for
		' articles.
		bal_DRequis.GetHelp_DocumentoGeneral("2")
		bal_DRequis.AyudaDocumentoGeneral()
		bal_DRequis.GetHelp_Articulo()
	End Sub

	''' <summary>
	''' Registers import definitions for the inventory configuration, documents, physical inventory,
	''' warehouses and article groups, then for the purchasing configuration and documents. Failures
	''' propagate unwrapped to the caller's handler.
	''' </summary>
	Private Sub InsertaImportDefault()
		Dim tvr_DocReq As New CLS_ConfigGeneralBAL
		tvr_DocReq.ImportConfigGeneral()

		Dim bal_DocRequis As New CLS_DocumentoGeneralBAL
		bal_DocRequis.ImportDocumentoGeneral()

		Dim bal_InventFisico As New CLS_InventarioFisicoBAL
		bal_InventFisico.ImportInventarioFisico()

		Dim bal_GrupoArticulo As New CLS_AlmacenBAL
		bal_GrupoArticulo.ImportAlmacen()

		Dim bal_GrupoArts As New CLS_GrupoArticuloBAL
		bal_GrupoArts.ImportGrupoArticulo()

		''Imports Tablas Compras

		Dim bal_Config As New Satelites.ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL
		bal_Config.ImportConfigGeneral()

		Dim bal_TipoDocum As New Satelites.ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL
		bal_TipoDocum.ImportDocumentoGeneral()

	End Sub

	''' <summary>
	''' Creates the browsing subsets for every catalogue and document type of both modules. It runs
	''' after the views exist, because document subsets and the ARTICULOS subset are built over
	''' views with the same names. The menus later look these subsets up by code.
	''' </summary>
	Private Sub InsertaSubSetDefault()

		Dim opt_Orden As New CLS_TipoOrdenacionBAL
		opt_Orden.GetOrCreateDefaultSubset()

		Dim opt_Depto As New CLS_DepartamentoBAL
		opt_Depto.GetOrCreateDefaultSubset()

		Dim opt_Gpo As New CLS_GrupoArticuloBAL
		opt_Gpo.GetOrCreateDefaultSubset()

		Dim opt_MarcaArt As New CLS_MarcaArticuloBAL
		opt_MarcaArt.GetOrCreateDefaultSubset()

		Dim opt_UniEmp As New CLS_UnidadEmpaqueBAL
		opt_UniEmp.GetOrCreateDefaultSubset()

		Dim opt_init As New CLS_ConfigGeneralBAL
		opt_init.GetOrCreateDefaultSubset()

		Dim opt_Almacen As New CLS_AlmacenBAL
		opt_Almacen.GetOrCreateDefaultSubset()

		Dim opt_SiNo As New CLS_SiNoBAL
		opt_SiNo.GetOrCreateDefaultSubset()

		Dim opt_EntradaSalida As New CLS_EntradaSalidaBAL
		opt_EntradaSalida.GetOrCreateDefaultSubset()

		Dim bal_ControlPrecio As New CLS_ControlPrecioBAL
		bal_ControlPrecio.GetOrCreateDefaultSubset()

		Dim opt_TipoIva As New CLS_TipoIVABAL
		opt_TipoIva.GetOrCreateDefaultSubset()

		Dim opt_DiaCred As New CLS_DiasCreditoBAL
		opt_DiaCred.GetOrCreateDefaultSubset()

		Dim opt_TipoAlmacen As New CLS_TipoAlmacenBAL
		opt_TipoAlmacen.GetOrCreateDefaultSubset()

		Dim opt_TipoDesc As New CLS_TipoDescuentoBAL
		opt_TipoDesc.GetOrCreateDefaultSubset()

		Dim opt_TipoDocumento As New CLS_TipoDocumentoBAL
		opt_TipoDocumento.GetOrCreateDefaultSubset()

		Dim opt_Estatus As New CLS_EstatusBAL
		opt_Estatus.GetOrCreateDefaultSubset()


		''Subsets para inventario fisico
		Dim tvr_InventarioFisico As New CLS_InventarioFisicoBAL
		' Physical inventory and warehouse transfers each get two subsets, Activos and Historicos,
		' instead of a single default one.
		tvr_InventarioFisico.GetOrCreateSubsetActivos()
		tvr_InventarioFisico.GetOrCreateSubsetHistoricos()

		Dim bal_TraspasoAlmacen As New CLS_TraspasoAlmacenBAL
		bal_TraspasoAlmacen.GetOrCreateSubsetActivos()
		bal_TraspasoAlmacen.GetOrCreateSubsetHistoricos()

		Dim opt_Documento As New CLS_DocumentoGeneralBAL
		' One subset per inventory document type. The names match the views created in
		' InsertaViewDefault and the subset codes the inventory menu looks up, such as
		' SubSet-ENTRADA POR COMPRA.
		opt_Documento.GetOrCreateDefaultSubset()
		opt_Documento.GetOrCreateSubset("ENTRADA POR COMPRA")
		opt_Documento.GetOrCreateSubset("SALIDA A DEPARTAMENTO")
		opt_Documento.GetOrCreateSubset("DEVOLUCION AL PROVEEDOR")
		opt_Documento.GetOrCreateSubset("DEVOLUCION A DEPARTAMENTO")
		opt_Documento.GetOrCreateSubset("ENTRADA DIRECTA")
		opt_Documento.GetOrCreateSubset("SALIDA DIRECTA")
		opt_Documento.GetOrCreateSubset("FACTURA")
		opt_Documento.GetOrCreateSubset("SALIDA VENTA")
		opt_Documento.GetOrCreateSubset("AJUSTE INV. SALIDA")
		opt_Documento.GetOrCreateSubset("AJUSTE INV. ENTRADA")
		opt_Documento.GetOrCreateSubset("ENTRADA POR TRASPASO")
		opt_Documento.GetOrCreateSubset("SALIDA POR TRASPASO")
		' The product subset comes from this class, not from a book class. It ends up with the
		' code SubSet-ARTICULOS, which both menus reference for the article catalogue option.
		GetOrCreateSubsetProduct("ARTICULOS")


		Dim opt_TipoDocumentoAux As New Satelites.ComprasCore.BusinessLayer.CLS_TipoDocumentoBAL
		opt_TipoDocumentoAux.GetOrCreateDefaultSubset()

		Dim opt_EstatusAux As New Satelites.ComprasCore.BusinessLayer.CLS_EstatusBAL
		opt_EstatusAux.GetOrCreateDefaultSubset()

		Dim opt_PrioridadAux As New Satelites.ComprasCore.BusinessLayer.CLS_PrioridadBAL
		opt_PrioridadAux.GetOrCreateDefaultSubset()

		Dim opt_ConfigCompra As New Satelites.ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL
		opt_ConfigCompra.GetOrCreateDefaultSubset()

		Dim opt_ListaPreciosCompra As New Satelites.ComprasCore.BusinessLayer.CLS_ListaPreciosBAL
		opt_ListaPreciosCompra.GetOrCreateDefaultSubset()

		Dim bal_Contratos As New Satelites.ComprasCore.BusinessLayer.CLS_ContratosBAL
		bal_Contratos.GetOrCreateDefaultSubSet()

		Dim bal_CentroCosto As New Satelites.ComprasCore.BusinessLayer.CLS_CentrosCostos_BAL
		bal_CentroCosto.GetOrCreateDefaultSubSet()

		Dim bal_ConceptoGasto As New Satelites.ComprasCore.BusinessLayer.CLS_ConceptosGastos_BAL
		bal_ConceptoGasto.GetOrCreateDefaultSubSet()

		Dim bal_DocumentoGeneral As New Satelites.ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL
		bal_DocumentoGeneral.GetOrCreateDefaultSubset()

		''Validar si se requiere versión especial para el SubSet de ORDEN DE COMPRA

		bal_DocumentoGeneral.GetOrCreateSubset("ORDEN DE COMPRA", True)

		' Each purchasing document name is requested once with True and once with False, so two
		' subsets exist per name. The menus look up -ACTIVOS and -HISTORICOS codes for these
		' names.
		bal_DocumentoGeneral.GetOrCreateSubset("REQUISICION", True)
		bal_DocumentoGeneral.GetOrCreateSubset("REQUISICION A ALMACEN", True)
		bal_DocumentoGeneral.GetOrCreateSubset("REQUISICION DE COMPRA", True)
		bal_DocumentoGeneral.GetOrCreateSubset("ORDEN DE COMPRA SERVICIOS", True)
		bal_DocumentoGeneral.GetOrCreateSubset("ORDEN DE COMPRA ACTIVO FIJO", True)
		bal_DocumentoGeneral.GetOrCreateSubset("ORDEN DE COMPRA ACTIVO DIFERIDO", True)

		' Second pass over the same seven names with the flag set to False.
		bal_DocumentoGeneral.GetOrCreateSubset("ORDEN DE COMPRA", False)
		bal_DocumentoGeneral.GetOrCreateSubset("REQUISICION", False)
		bal_DocumentoGeneral.GetOrCreateSubset("REQUISICION A ALMACEN", False)
		bal_DocumentoGeneral.GetOrCreateSubset("REQUISICION DE COMPRA", False)
		bal_DocumentoGeneral.GetOrCreateSubset("ORDEN DE COMPRA SERVICIOS", False)
		bal_DocumentoGeneral.GetOrCreateSubset("ORDEN DE COMPRA ACTIVO FIJO", False)
		bal_DocumentoGeneral.GetOrCreateSubset("ORDEN DE COMPRA ACTIVO DIFERIDO", False)

		''Requisiciones por departamento
		Dim m_Deptos As New List(Of InventCore.EntityObjects.CLS_DepartamentoInfo)
		' Reuses the department object from the subset calls above to read all departments. For
		' each one, two requisition subsets are created keyed by its Clave. An empty or Nothing
		' list skips the loop, and VerifyCompMenu later expects matching codes such as
		' SubSet-REQUISICION7-ACTIVOS for Clave 7.
		m_Deptos = opt_Depto.GetEntityObjects
		If m_Deptos IsNot Nothing AndAlso m_Deptos.Count > 0 Then
			For i_Deptos As Integer = 0 To m_Deptos.Count - 1
				bal_DocumentoGeneral.GetOrCreateSubset("REQUISICION", m_Deptos(i_Deptos).Clave.ToString, True)
				bal_DocumentoGeneral.GetOrCreateSubset("REQUISICION", m_Deptos(i_Deptos).Clave.ToString, False)
			Next
		End If

	End Sub

	''' <summary>
	''' Creates the default requisition subset and three named ones. The names match the views made
	''' earlier by InsertaViewReq.
	''' </summary>
	Private Sub GeneraSubRequisicion()

		Dim bal_DocumentoGeneralSC As New CLS_sc_DocumentoGeneral

		bal_DocumentoGeneralSC.GetOrCreateDefaultSubGR()

		bal_DocumentoGeneralSC.GetOrCreateSubset("sc_Requisicion")
		bal_DocumentoGeneralSC.GetOrCreateSubset("sc_ReqAutorizada")
		bal_DocumentoGeneralSC.GetOrCreateSubset("sc_ReqAsignada")

	End Sub

	''' <summary>
	''' Creates the default purchase-order subset and two named ones matching the views from
	''' InsertarViewOc.
	''' </summary>
	Private Sub GeneraSubOrdenCompra()
		Dim bal_DocumentoGeneralOC As New CLS_DocumentoGeneralOCBal

		bal_DocumentoGeneralOC.GetOrCreateDefaultSubOC()

		bal_DocumentoGeneralOC.GetOrCreateSubset("OCEntramcia")
		bal_DocumentoGeneralOC.GetOrCreateSubset("OCDepartamento")

	End Sub

	''' <summary>
	''' Ensures the default supplier integrator exists. Both menu steps depend on it for the
	''' Catálogo de Proveedores option.
	''' </summary>
	Private Sub InsertaIntegradorDefault()
		Dim bal_Prov As New DefaultBooks.CLS_SupplierBAL
		bal_Prov.GetOrCreateDefaultIntegrador()
	End Sub

	''' <summary>
	''' Creates the three requisition views that GeneraSubRequisicion later builds subsets over.
	''' </summary>
	Private Sub InsertaViewReq()
		Dim bal_DocumentoGeneralSC As New CLS_sc_DocumentoGeneral

		bal_DocumentoGeneralSC.GetOrCreateViewReq("sc_ReqAutorizada")
		bal_DocumentoGeneralSC.GetOrCreateViewReq("sc_Requisicion")
		bal_DocumentoGeneralSC.GetOrCreateViewReq("sc_ReqAsignada")
	End Sub

	''' <summary>
	''' Creates the two purchase-order views used by GeneraSubOrdenCompra.
	''' </summary>
	Private Sub InsertarViewOc()
		Dim bal_DocumentoGeneralOC As New CLS_DocumentoGeneralOCBal
		bal_DocumentoGeneralOC.GetOrCreateViewOC("OCEntramcia")
		bal_DocumentoGeneralOC.GetOrCreateViewOC("OCDepartamento")
	End Sub

	''' <summary>
	''' Creates the views behind the inventory document subsets, the ARTICULOS product view, and the
	''' purchasing document views, including one requisition view per department. These views must
	''' exist before InsertaSubSetDefault runs.
	''' </summary>
	Private Sub InsertaViewDefault()
		Dim opt_Documento As New CLS_DocumentoGeneralBAL
		opt_Documento.GetOrCreateView("ENTRADA POR COMPRA")
		opt_Documento.GetOrCreateView("SALIDA A DEPARTAMENTO")
		opt_Documento.GetOrCreateView("DEVOLUCION AL PROVEEDOR")
		opt_Documento.GetOrCreateView("DEVOLUCION A DEPARTAMENTO")
		opt_Documento.GetOrCreateView("ENTRADA DIRECTA")
		opt_Documento.GetOrCreateView("SALIDA DIRECTA")
		opt_Documento.GetOrCreateView("FACTURA")
		opt_Documento.GetOrCreateView("SALIDA VENTA")
		opt_Documento.GetOrCreateView("AJUSTE INV. SALIDA")
		opt_Documento.GetOrCreateView("AJUSTE INV. ENTRADA")
		opt_Documento.GetOrCreateView("ENTRADA POR TRASPASO")
		opt_Documento.GetOrCreateView("SALIDA POR TRASPASO")
		' Builds the product view from the eProduct template. It returns at once if a template
		' with this name already exists.
		GetOrCreateVieweProduct("ARTICULOS")

		Dim bal_DocumentoGeneralCompras As New Satelites.ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL
		' The empty second argument requests the general view of each purchasing document. The
		' department loop below passes a department Clave instead.
		bal_DocumentoGeneralCompras.GetOrCreateView("ORDEN DE COMPRA", "")
		bal_DocumentoGeneralCompras.GetOrCreateView("REQUISICION", "")
		bal_DocumentoGeneralCompras.GetOrCreateView("REQUISICION A ALMACEN", "")
		bal_DocumentoGeneralCompras.GetOrCreateView("ORDEN DE COMPRA SERVICIOS", "")
		bal_DocumentoGeneralCompras.GetOrCreateView("ORDEN DE COMPRA ACTIVO FIJO", "")
		bal_DocumentoGeneralCompras.GetOrCreateView("ORDEN DE COMPRA ACTIVO DIFERIDO", "")

		''Vistas de requisicion por departamento
		Dim m_Deptos As New List(Of InventCore.EntityObjects.CLS_DepartamentoInfo)
		Dim bal_Deptos As New CLS_DepartamentoBAL

		' Fresh department read. An empty or Nothing list leaves only the general requisition
		' view.
		m_Deptos = bal_Deptos.GetEntityObjects
		If m_Deptos IsNot Nothing AndAlso m_Deptos.Count > 0 Then
			For i_Deptos As Integer = 0 To m_Deptos.Count - 1
				bal_DocumentoGeneralCompras.GetOrCreateView("REQUISICION", m_Deptos(i_Deptos).Clave.ToString)
			Next
		End If

		bal_DocumentoGeneralCompras.GetOrCreateView("REQUISICION DE COMPRA", "")

	End Sub

	''' <summary>
	''' Runs the existence-affecting scripts on the inventory document class in this fixed order,
	''' delete, then insert, then update, then a relation update. It then calls a configuration
	''' data-layer routine directly, and finally the purchasing document insert script.
	''' </summary>
	Private Sub InsertaScriptDefault()
		Dim bal_DocumentoGeneral As New CLS_DocumentoGeneralBAL
		bal_DocumentoGeneral.ExecuteScript_AfectaExistencia_DELETE()
		bal_DocumentoGeneral.ExecuteScript_AfectaExistencia_INSERT()
		bal_DocumentoGeneral.ExecuteScript_AfectaExistencia_UPDATE()
		bal_DocumentoGeneral.ExecuteScript_AfectaRelacion_UPDATE()

		Dim dal_Config As New CLS_ConfigGeneralDAL
		' Called on the data-layer class directly, without a business-layer wrapper.
		dal_Config.CambiaInventarioNETxKardex()

		Dim bal_DocumentoGeneralCompras As New Satelites.ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL
		bal_DocumentoGeneralCompras.ExecuteScript_AfectaDocumento_INSERT()

	End Sub

	''' <summary>
	''' Attaches document and physical-inventory reports to their books, then the purchasing
	''' document report.
	''' </summary>
	Private Sub InsertaReporteEnBook()
		Dim bal_DocumentoGeneral As New CLS_DocumentoGeneralBAL
		bal_DocumentoGeneral.InsertarReporteDocumentoGeneral()

		Dim bal_InventarioFisico As New CLS_InventarioFisicoBAL
		bal_InventarioFisico.InsertarReporteInventarioFisico()

		Dim bal_DocumentoGeneralCompras As New Satelites.ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL
		bal_DocumentoGeneralCompras.InsertarReporteDocumentoGeneral()
	End Sub

	''' <summary>
	''' Creates the basic report sets for both modules. Both menus later resolve their REPORTE
	''' options through GetId on codes such as inv_Kardex or COM_FormatoOC.
	''' </summary>
	Private Sub InsertaReportsDefault()
		Dim bal_DocumentoGeneral As New CLS_BasicReportBAL
		bal_DocumentoGeneral.CreateBasicReports()
		Dim bal_ReportesCompras As New Satelites.ComprasCore.BusinessLayer.CLS_BasicReportBAL
		bal_ReportesCompras.CreateBasicReports()
	End Sub

	''' <summary>
	''' Creates, only once, a view of the eProduct book named ViewName, with fields copied from the
	''' eProduct template and then given custom visibility, required flags, defaults, captions,
	''' positions, tab order and help lookups. It returns the existing template id when one is
	''' found, otherwise the id returned by Save. Any failure is rethrown with the original
	''' exception kept as the inner exception.
	''' </summary>
	Private Function GetOrCreateVieweProduct(ViewName As String) As Integer
		Try


			Dim oBal_Product As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL
			Dim oTplFields As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

			Dim oBal_View_Product As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_View
			Dim oBal_Book_Product As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
			' The eProduct book supplies the BookId and ParentTemplate for the new view.
			Dim oBook_Product As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = oBal_Book_Product.GetBook("eProduct")
			' Loading a template by the view name is how the existence check works: a positive Id
			' means the view was created on an earlier run.
			Dim oBal_Tpl As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template(ViewName)
			Dim productInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template("eProduct")

			'Si ya existe la vista, reggresar el Id y terminar
			If oBal_Tpl IsNot Nothing And oBal_Tpl.Id > 0 Then Return oBal_Tpl.Id

			oBal_View_Product.Description = ViewName
			' The new view takes the field collection of the eProduct template. All field changes
			' below are made on that collection before Save.
			oBal_View_Product.Fields = productInfo.Fields


			' Both BookId and ParentTemplate are set from the same book id.
			oBal_View_Product.BookId = oBook_Product.Id
			oBal_View_Product.ParentTemplate = oBook_Product.Id

			' Every field is fetched by name with the E marker. If a name is missing from the
			' eProduct template, the first property set on that field fails and the catch wraps
			' the error.
			oTplFields = oBal_View_Product.Fields.GetField("Clave", "E"c)
			Dim oTplFields1 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("Descripcion", "E"c)
			Dim oTplFields2 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("DescripcionLarga", "E"c)
			Dim oTplFields4 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("IdCategoria", "E"c)
			Dim oTplFields5 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("ValorUnitario", "E"c)
			Dim oTplFields6 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("Impuesto", "E"c)
			Dim oTplFields7 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("IdMoneda", "E"c)
			Dim oTplFields8 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("CodigoProducto", "E"c)
			Dim oTplFields9 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("Medida", "E"c)
			Dim oTplFields10 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("CveCtaContable", "E"c)
			Dim oTplFields11 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("Empaque", "E"c)
			Dim oTplFields12 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("Agrupacion1", "E"c)
			Dim oTplFields13 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("Agrupacion2", "E"c)
			Dim oTplFields14 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("CanEmp", "E"c)
			Dim oTplFields15 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("CanUM", "E"c)
			Dim oTplFields16 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("CantidadMinima", "E"c)
			Dim oTplFields17 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("CantidadMaxima", "E"c)
			Dim oTplFields18 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("PrecioDeVenta2", "E"c)
			Dim oTplFields19 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("PrecioDeVenta3", "E"c)
			Dim oTplFields20 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("PrecioDeVenta4", "E"c)
			Dim oTplFields21 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("Peso", "E"c)
			Dim oTplFields22 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("Impuestos", "E"c)
			Dim oTplFields34 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("Impuestos_multid", "E"c)
			Dim oTplFields23 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("Exis_TeorC", "E"c)
			Dim oTplFields24 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("Exis_TeorU", "E"c)
			Dim oTplFields25 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("Ult_Prec", "E"c)
			Dim oTplFields26 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("fha_ent", "E"c)
			Dim oTplFields27 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("Ult_Prsa", "E"c)
			Dim oTplFields28 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("fhaSal", "E"c)
			Dim oTplFields29 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("PrecioMinimo", "E"c)
			Dim oTplFields30 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("PrecioMaximo", "E"c)
			Dim oTplFields31 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("IEPS", "E"c)
			Dim oTplFields222 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("AfectaExistencia", "E"c)
			Dim oTplFieldsCC As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = oBal_View_Product.Fields.GetField("CveDeptoContable", "E"c)

			' Named special validations are attached to the key and name fields only. The routines
			' themselves are stored as names and are not defined in this class.
			oTplFields.SpecialValidation = "Inventarios_ValidarClaveArticulo"
			oTplFields1.SpecialValidation = "Inventarios_ValidarNombreArticulo"

			' Tax percentage, first grouping and IEPS become required. Minimum and maximum price
			' are explicitly made optional.
			oTplFields6.isMandatory = True ''Porcentaje impuestos

			oTplFields12.isMandatory = True
			oTplFields31.isMandatory = True

			oTplFields29.isMandatory = False
			oTplFields30.isMandatory = False

			' Visibility changes: most fields are shown, while the accounting department key, the
			' currency and the Impuestos field are hidden.
			oTplFields29.Hide = False
			oTplFields30.Hide = False
			oTplFields31.Hide = False
			oTplFieldsCC.Hide = True
			oTplFields6.Hide = False

			oTplFields7.isMandatory = False ''Moneda
			oTplFields7.Hide = True ''Moneda

			oTplFields11.Hide = False ''Empaque
			oTplFields12.Hide = False ''Agrupacion 1
			oTplFields13.Hide = False ''Agrupacion 2

			oTplFields14.Hide = False
			oTplFields15.Hide = False
			oTplFields16.Hide = False
			oTplFields17.Hide = False
			oTplFields18.Hide = False
			oTplFields19.Hide = False
			oTplFields20.Hide = False
			oTplFields21.Hide = False
			oTplFields22.Hide = True
			oTplFields23.Hide = False
			oTplFields24.Hide = False
			oTplFields25.Hide = False

			oTplFields26.Hide = False
			oTplFields27.Hide = False
			oTplFields28.Hide = False
			oTplFields222.Hide = False

			' Existence, price and date fields, from Exis_TeorC through fhaSal, are read-only.
			' Impuestos is explicitly left editable.
			oTplFields22.Read_Only = False

			oTplFields23.Read_Only = True
			oTplFields24.Read_Only = True
			oTplFields25.Read_Only = True
			oTplFields26.Read_Only = True
			oTplFields27.Read_Only = True
			oTplFields28.Read_Only = True

			' Both existence fields, the tax and IEPS percentages, the average price and the last
			' exit value start at 0 on new records.
			oTplFields23.DefaultValue = 0
			oTplFields24.DefaultValue = 0

			'PorcentajeImpuesto
			oTplFields6.DefaultValue = 0

			'Precio Promedio
			oTplFields25.DefaultValue = 0

			'Ultima Salida
			oTplFields27.DefaultValue = 0

			'Porcentaje de IEPS
			oTplFields31.DefaultValue = 0


			' Visible captions for IEPS, tax percentage and unit price. They replace the captions
			' inherited from the template.
			oTplFields31.Description = "Porcentaje IEPS"
			oTplFields6.Description = "Porentaje IVA"
			oTplFields5.Description = "Precio Unitario"

			' Left column at X=5 with rows 21 apart, so a field at row k sits at Y = 5 + 21k.
			' Clave is at 5, Descripcion at 26, and so on down to PrecioDeVenta4 at 341 (k=16).
			' IEPS takes row 6 at 131, between tax at 110 and currency at 152.
			oTplFields.Coord_X = 5
			oTplFields.Coord_Y = 5

			oTplFields1.Coord_X = 5
			oTplFields1.Coord_Y = 26

			oTplFields2.Coord_X = 5
			oTplFields2.Coord_Y = 47

			oTplFields4.Coord_X = 5
			oTplFields4.Coord_Y = 68

			oTplFields5.Coord_X = 5
			oTplFields5.Coord_Y = 89

			oTplFields6.Coord_X = 5
			oTplFields6.Coord_Y = 110

			oTplFields31.Coord_X = 5
			oTplFields31.Coord_Y = 131

			oTplFields7.Coord_X = 5
			oTplFields7.Coord_Y = 152

			'Codigo alterno
			oTplFields8.Coord_X = 5
			oTplFields8.Coord_Y = 173

			oTplFields9.Coord_X = 5
			oTplFields9.Coord_Y = 194

			oTplFields10.Coord_X = 5
			oTplFields10.Coord_Y = 215

			'Empaque
			oTplFields11.Coord_X = 5
			oTplFields11.Coord_Y = 236

			'Agrupacion 1
			oTplFields12.Coord_X = 5
			oTplFields12.Coord_Y = 257

			'Agrupacion 2
			oTplFields13.Coord_X = 5
			oTplFields13.Coord_Y = 278

			oTplFields18.Coord_X = 5
			oTplFields18.Coord_Y = 299

			oTplFields19.Coord_X = 5
			oTplFields19.Coord_Y = 320

			oTplFields20.Coord_X = 5
			oTplFields20.Coord_Y = 341

			' Impuestos is placed inside the middle column area at (388, 171).
			oTplFields22.Coord_X = 388
			oTplFields22.Coord_Y = 171

			oTplFields26.Coord_X = 757
			oTplFields26.Coord_Y = 115


			oTplFields28.Coord_X = 766
			oTplFields28.Coord_Y = 94

			' Middle column, mostly at X=393 (CanUM at 375), with Y stepping by 21 from 66 to 213:
			' CanEmp, CanUM, minimum, maximum, Peso, minimum price, maximum price, then
			' AfectaExistencia.
			oTplFields14.Coord_X = 393
			oTplFields14.Coord_Y = 66

			oTplFields15.Coord_X = 375
			oTplFields15.Coord_Y = 87

			oTplFields16.Coord_X = 393
			oTplFields16.Coord_Y = 108

			oTplFields17.Coord_X = 393
			oTplFields17.Coord_Y = 129

			'Peso
			oTplFields21.Coord_X = 393
			oTplFields21.Coord_Y = 150

			oTplFields29.Coord_X = 393
			oTplFields29.Coord_Y = 171

			oTplFields30.Coord_X = 393
			oTplFields30.Coord_Y = 192

			oTplFields222.Coord_X = 393
			oTplFields222.Coord_Y = 213

			' Impuestos_multid gets a position only. Nothing else on it is changed here.
			oTplFields34.Coord_X = 303
			oTplFields34.Coord_Y = 192

			' Right column around X=757 with Y at 10, 31, 52, 73, 94 and 115 for the two existence
			' fields, the last price, the last exit value, fhaSal and fha_ent.
			oTplFields23.Coord_X = 757
			oTplFields23.Coord_Y = 10

			oTplFields24.Coord_X = 757
			oTplFields24.Coord_Y = 31

			oTplFields25.Coord_X = 753
			oTplFields25.Coord_Y = 52

			oTplFields27.Coord_X = 762
			oTplFields27.Coord_Y = 73

			' Tab stops step by 5, so new fields can be slotted in between. AfectaExistencia takes
			' 108, between maximum price at 105 and the right column at 110. fhaSal at 130 comes
			' before fha_ent at 135, matching their vertical order.
			oTplFields31.TabIndex = 25
			oTplFields18.TabIndex = 60
			oTplFields19.TabIndex = 65
			oTplFields20.TabIndex = 70

			oTplFields14.TabIndex = 75
			oTplFields15.TabIndex = 80

			oTplFields16.TabIndex = 85
			oTplFields17.TabIndex = 90

			oTplFields21.TabIndex = 95 'Peso

			oTplFields29.TabIndex = 100
			oTplFields30.TabIndex = 105
			oTplFields222.TabIndex = 108

			oTplFields23.TabIndex = 110
			oTplFields24.TabIndex = 115
			oTplFields25.TabIndex = 120
			oTplFields27.TabIndex = 125
			oTplFields28.TabIndex = 130
			oTplFields26.TabIndex = 135


			' AfectaExistencia is required, defaults to "S", and gets the yes/no help lookup set
			' further down.
			oTplFields222.isMandatory = True
			oTplFields222.DefaultValue = "S"

			Dim objHelpUnidad As New CLS_UnidadEmpaqueBAL
			' Unit and package share the same unit/package help id. Grouping 1 uses the article
			' group help.
			oTplFields9.HelpId = objHelpUnidad.GetHelp_UnidadEmpaque
			oTplFields11.HelpId = oTplFields9.HelpId
			Dim objHelpAgrupacion As New CLS_GrupoArticuloBAL
			oTplFields12.HelpId = objHelpAgrupacion.GetHelp_GrupoArticulo

			Dim objHelpSiNo As New CLS_SiNoBAL
			oTplFields222.HelpId = objHelpSiNo.GetHelp_SiNo

			' Account key and accounting department use shared-book help lookups. The account help
			' is called as a shared method, without an instance.
			oTplFields10.HelpId = CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL.GetHelp_CuentaNivel8()
			Dim obal_Dep As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_DepartamentoBAL
			oTplFieldsCC.HelpId = obal_Dep.GetHelp_DepartamentoNivel8

			' Save stores the new view and its value becomes this method's result.
			Return oBal_View_Product.Save

		Catch ex As Exception
			Throw New Exception(String.Format("CLS_ChkInventBAL.GetOrCreateVieweProduct: {0}", ex.Message), ex)
		End Try
	End Function

	''' <summary>
	''' Returns the subset coded SubSet- plus ViewName, creating it over the view of the same name
	''' if it is missing. For ARTICULOS the code is SubSet-ARTICULOS. The result is Nothing when
	''' neither the subset nor the view exists.
	''' </summary>
	Public Function GetOrCreateSubsetProduct(ViewName As String) As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
		Dim oBal_SubSet As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet

		'Verifica la definición de SubSet
		Dim objSet As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing
		' Existing configuration wins, so a second run returns the stored subset unchanged.
		Dim oInfo_SubSet As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = oBal_SubSet.GetSubSetConfiguration("SubSet-" & ViewName)
		If oInfo_SubSet IsNot Nothing Then
			objSet = oInfo_SubSet
		Else
			' The template id of the view decides whether a subset can be built. An id of 0 or
			' less skips creation.
			Dim viewId As Integer = (New CoreFoundation.eBook.BusinessLayer.CLS_Template(ViewName).Id)
			If viewId > 0 Then
				oInfo_SubSet = New CLS_SubsetInfo
				oInfo_SubSet.Code = "SubSet-" & ViewName
				' The subset is sourced from the view, shows Excel and preview buttons but not
				' email, and allows new and edited records.
				oInfo_SubSet.SourceType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.View
				oInfo_SubSet.SourceId = viewId
				oInfo_SubSet.Title = ViewName
				oInfo_SubSet.DisplayEmailButton = False
				oInfo_SubSet.DisplayExcelButton = True
				oInfo_SubSet.DisplayPreviewButton = True
				oInfo_SubSet.AllowNew = True
				oInfo_SubSet.AllowEdit = True
				oInfo_SubSet.ReadOnly = False
				' Save returns the id, which is written back so the returned object carries it.
				oInfo_SubSet.Id = oBal_SubSet.Save(oInfo_SubSet)
				objSet = oInfo_SubSet
			End If
		End If
		Return objSet
	End Function

	''' <summary>
	''' Builds the purchasing menu tree once, under the COMPRAS program code. Each CreateMenuItem
	''' returns the id used as the parent of the next level, and each option points at a subset,
	''' report, integrator or executable. The tree is skipped entirely when a root item with this
	''' code exists, so departments added after the first run get no menu entries here. Errors are
	''' rethrown with this method's name.
	''' </summary>
	Private Sub VerifyCompMenu()
		Try
			Dim mInfo As New CLS_MenuInfo
			Dim poBal_Book As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
			Dim poBal_SubSet As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
			Dim poBal_Reporte As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
			Dim bal_Integrador As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL
			Dim integrador As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo
			Dim BAL As New DefaultBooks.CLS_SupplierBAL
			' The supplier catalogue option needs the integrator id. A Nothing result stops the
			' menu build with an error before anything is written.
			integrador = BAL.GetOrCreateDefaultIntegrador()
			If integrador Is Nothing Then Throw New Exception("No fue posible encontrar la configuración del Integrador para book de eSupplier")

			Dim bal_Menu As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU

			mInfo.ProgramCode = m_AssemblyCodeComp
			mInfo.ParentId = 0
			' Searches for root items, parent 0, with the purchasing code. Any hit means the tree
			' was built before.
			Dim mLista As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo) = bal_Menu.FindBy(mInfo)
			If mLista Is Nothing OrElse mLista.Count = 0 Then
				' Root item. Its returned id anchors the Configuración, Operación, Reportes,
				' Procesos and Manuales branches.
				Dim m1_1 As Integer = bal_Menu.CreateMenuItem(0, m_AssemblyNameComp, m_AssemblyDescriptionComp, m_AssemblyCodeComp) 'Creando Menu COMPRAS

				Dim m11_1 As Integer = bal_Menu.CreateMenuItem(m1_1, "Configuración", "", m_AssemblyCodeComp) 'Creando Menu Configuración
				Dim m11_11_1 As Integer = bal_Menu.CreateMenuItem(m11_1, "Configuración Básica", "", m_AssemblyCodeComp) 'Creando Menu Configuración Básica
				' SUBSET options take the subset id from its code. If a code has no subset, the Id
				' access fails and the catch rethrows with this method's name.
				bal_Menu.CreateMenuOption(m11_11_1, "Datos generales", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-COM_Config_General").Id, Nothing, "", m_AssemblyCodeComp, "") ''Opcion de Configuración General
				' INTEGRADOR options take the integrator id and a PNG icon converted from
				' resources. Options without an icon pass Nothing.
				bal_Menu.CreateMenuOption(m11_11_1, "Catálogo de Proveedores", "", "INTEGRADOR", integrador.Id, CLS_Image.ConvertImageToByteArray(My.Resources.Group, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "") ''Opcion de Catálogo de Proveedores
				bal_Menu.CreateMenuOption(m11_11_1, "Catálogo de artículos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-ARTICULOS").Id, Nothing, "", m_AssemblyCodeComp, "") '''Catalogo de articulos

				Dim m11_12_1 As Integer = bal_Menu.CreateMenuItem(m11_1, "Configuración Avanzada", "", m_AssemblyCodeComp) 'Creando Menu Configuración Avanzada
				bal_Menu.CreateMenuOption(m11_12_1, "Tipo de Documento", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-COM_TipoDocumento").Id, Nothing, "", m_AssemblyCodeComp, "") ''Opcion de Tipo de Documento
				bal_Menu.CreateMenuOption(m11_12_1, "Estatus Documento", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-COM_Estatus").Id, Nothing, "", m_AssemblyCodeComp, "") ''Opcion de Estatus del documento
				bal_Menu.CreateMenuOption(m11_12_1, "Lista de Precios Compra", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-COM_ListaPrecios").Id, Nothing, "", m_AssemblyCodeComp, "") ''Opcion de lista de Precios Compra
				bal_Menu.CreateMenuOption(m11_12_1, "Prioridades de Documento", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-COM_Prioridad").Id, Nothing, "", m_AssemblyCodeComp, "") ''Opcion de prioridad

				Dim m2 As Integer = bal_Menu.CreateMenuItem(m1_1, "Operación", "", m_AssemblyCodeComp) 'Creando Menu Operación
				Dim m2_1 As Integer = bal_Menu.CreateMenuItem(m2, "Diaria", "", m_AssemblyCodeComp)

				Dim m2_1_1 As Integer = bal_Menu.CreateMenuItem(m2_1, "Requisiciones", "", m_AssemblyCodeComp) ''Menú de Requisiciones
				Dim m2_1_1_1 As Integer = bal_Menu.CreateMenuItem(m2_1_1, "Todos Deptos", "", m_AssemblyCodeComp) ''SubMenú de Todos los Deptos
				bal_Menu.CreateMenuOption(m2_1_1_1, "Todos Deptos-Activos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-REQUISICION-ACTIVOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Req_Deptos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "") ''Opcion de todos los deptos activos
				bal_Menu.CreateMenuOption(m2_1_1_1, "Históricos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-REQUISICION-HISTORICOS").Id, Nothing, "", m_AssemblyCodeComp, "")  ''Opcion de todos los deptos historicos

				' One submenu per department under Requisiciones. Each has an Activos and a
				' Históricos option.
				Dim mBal_Departamento As New CLS_DepartamentoBAL
				Dim m_Departamento As New List(Of InventCore.EntityObjects.CLS_DepartamentoInfo)

				''Obtiene todos los Deptos
				m_Departamento = mBal_Departamento.GetEntityObjects()

				If m_Departamento IsNot Nothing AndAlso m_Departamento.Count > 0 Then
					For i_Departamento As Integer = 0 To m_Departamento.Count - 1
						Dim m2_1_1_2 As Integer = bal_Menu.CreateMenuItem(m2_1_1, m_Departamento(i_Departamento).Descripcion.ToString, "", m_AssemblyCodeComp) 'Creando SubMenu

						' The subset code joins the department Clave with no separator. For
						' example, Clave 7 gives SubSet-REQUISICION7-ACTIVOS, matching the
						' per-department subsets created in InsertaSubSetDefault.
						bal_Menu.CreateMenuOption(m2_1_1_2, m_Departamento(i_Departamento).Descripcion + "-Activos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-REQUISICION" + m_Departamento(i_Departamento).Clave.ToString + "-ACTIVOS").Id, Nothing, "", m_AssemblyCodeComp, "") ''Opción de Activos
						bal_Menu.CreateMenuOption(m2_1_1_2, "Históricos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-REQUISICION" + m_Departamento(i_Departamento).Clave.ToString + "-HISTORICOS").Id, Nothing, "", m_AssemblyCodeComp, "") ''Opción de Historicos
					Next
				End If

				Dim m2_1_1_3 As Integer = bal_Menu.CreateMenuItem(m2_1, "Req. De Almacen", "", m_AssemblyCodeComp) 'Creando SubMenu
				bal_Menu.CreateMenuOption(m2_1_1_3, "Req. De Almacen-Activos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-REQUISICION A ALMACEN-ACTIVOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Req_Almacen, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "") ''Opcion de Activos
				bal_Menu.CreateMenuOption(m2_1_1_3, "Históricos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-REQUISICION A ALMACEN-HISTORICOS").Id, Nothing, "", m_AssemblyCodeComp, "") ''Opcion de Historicos

				Dim m2_1_1_4 As Integer = bal_Menu.CreateMenuItem(m2_1, "Req. De Compra", "", m_AssemblyCodeComp) 'Creando SubMenu
				bal_Menu.CreateMenuOption(m2_1_1_4, "Req. De Compra-Activos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-REQUISICION DE COMPRA-ACTIVOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Req_Compras, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "") ''Opcion de Activos
				bal_Menu.CreateMenuOption(m2_1_1_4, "Históricos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-REQUISICION DE COMPRA-HISTORICOS").Id, Nothing, "", m_AssemblyCodeComp, "") ''Opcion de Historicos

				Dim m2_1_2 As Integer = bal_Menu.CreateMenuItem(m2_1, "Orden de Compra", "", m_AssemblyCodeComp) 'Creando Menu de ordenes de compra
				Dim m2_1_2_1 As Integer = bal_Menu.CreateMenuItem(m2_1_2, "Insumos", "", m_AssemblyCodeComp) 'Creando SubMenu
				bal_Menu.CreateMenuOption(m2_1_2_1, "OC Insumos-Activos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA-ACTIVOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.OC_Insumos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "") ''Opcion de Activos
				bal_Menu.CreateMenuOption(m2_1_2_1, "OC Insumos-Históricos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA-HISTORICOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.OC_Insumos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "") ''Opcion de Historicos

				Dim m2_1_2_2 As Integer = bal_Menu.CreateMenuItem(m2_1_2, "Servicios", "", m_AssemblyCodeComp) 'Creando SubMenu
				bal_Menu.CreateMenuOption(m2_1_2_2, "OC Servicios-Activos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA SERVICIOS-ACTIVOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.OC_Servicios, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "") ''Opcion de Activos
				bal_Menu.CreateMenuOption(m2_1_2_2, "OC Servicios-Históricos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA SERVICIOS-HISTORICOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.OC_Servicios, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "") ''Opcion de Historicos

				Dim m2_1_2_3 As Integer = bal_Menu.CreateMenuItem(m2_1_2, "Activos Fijos", "", m_AssemblyCodeComp) 'Creando SubMenu
				bal_Menu.CreateMenuOption(m2_1_2_3, "OC Fijos-Activos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA ACTIVO FIJO-ACTIVOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.OC_Activos_Fijos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "") ''Opcion de Activos
				bal_Menu.CreateMenuOption(m2_1_2_3, "OC Fijos-Históricos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA ACTIVO FIJO-HISTORICOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.OC_Activos_Fijos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "") ''Opcion de Historicos

				Dim m2_1_2_4 As Integer = bal_Menu.CreateMenuItem(m2_1_2, "Activos Diferidos", "", m_AssemblyCodeComp) 'Creando SubMenu
				bal_Menu.CreateMenuOption(m2_1_2_4, "OC Diferidos-Activos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA ACTIVO DIFERIDO-ACTIVOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.OC_Difridos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "") ''Opcion de Activos
				bal_Menu.CreateMenuOption(m2_1_2_4, "OC Diferidos-Históricos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA ACTIVO DIFERIDO-HISTORICOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.OC_Difridos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp, "") ''Opcion de Historicos


				' The Mensual and Manuales y Videos items are created here with no options under
				' them.
				Dim m2_2 As Integer = bal_Menu.CreateMenuItem(m2, "Mensual", "", m_AssemblyCodeComp) 'Creando Menu Operación Mensual

				Dim m3 As Integer = bal_Menu.CreateMenuItem(m1_1, "Reportes", "", m_AssemblyCodeComp) 'Creando Menu Reportes
				Dim m3_1 As Integer = bal_Menu.CreateMenuItem(m3, "Básicos", "", m_AssemblyCodeComp) 'Creando Menu reportes básicos
				' Report options carry the id that GetId returns for each report code registered
				' by InsertaReportsDefault or InsertaReporteEnBook.
				bal_Menu.CreateMenuOption(m3_1, "Req. X Prioridad", "", "REPORTE", poBal_Reporte.GetId("COM_ReqEspeciales"), Nothing, "", m_AssemblyCodeComp, "") ''Opcion de Requisiciones Especiales
				bal_Menu.CreateMenuOption(m3_1, "Formato de Req. Compra", "", "REPORTE", poBal_Reporte.GetId("COM_FormatoRC"), Nothing, "", m_AssemblyCodeComp, "") ''Opcion de Formato Req. de compra
				bal_Menu.CreateMenuOption(m3_1, "Formato de Orden de Compra", "", "REPORTE", poBal_Reporte.GetId("COM_FormatoOC"), Nothing, "", m_AssemblyCodeComp, "") ''Opcion de Formato Orden de compra libre
				bal_Menu.CreateMenuOption(m3_1, "Ordenes de Compra X Fechas", "", "REPORTE", poBal_Reporte.GetId("COM_OCXFECHA"), Nothing, "", m_AssemblyCodeComp, "") ''Opcion de ordenes de compra por fechas

				Dim m4 As Integer = bal_Menu.CreateMenuItem(m1_1, "Procesos", "", m_AssemblyCodeComp) 'Creando Menu Procesos
				' EXE options take an executable name and an argument string. The last word of
				' each argument string (CIERRECOM, ABRECOM, CHKCOM) is different from the words
				' the inventory menu uses.
				bal_Menu.CreateMenuOption(m4, "Cierre de Día", "", "EXE", "INVENT.EXE", "&USR &PASS CIERRECOM", Nothing, "", m_AssemblyCodeComp, "")
				bal_Menu.CreateMenuOption(m4, "Apertura de Día", "", "EXE", "INVENT.EXE", "&USR &PASS ABRECOM", Nothing, "", m_AssemblyCodeComp, "")
				bal_Menu.CreateMenuOption(m4, "Verificar tablas", "", "EXE", "INVENT.EXE", "&USR &PASS CHKCOM", Nothing, "", m_AssemblyCodeComp, "")

				Dim m5 As Integer = bal_Menu.CreateMenuItem(m1_1, "Manuales y Videos", "", m_AssemblyCodeComp) 'Creando Menu manuales y video
			End If
		Catch ex As Exception
			Dim msg As String = String.Format("CLS_ChkInvent.VerifyCompMenu: {0}", ex.Message)
			Console.WriteLine(msg)
			Throw New Exception(msg)
		End Try
	End Sub

	''' <summary>
	''' Builds the inventory menu tree once, under the INVENT program code, in the same way as
	''' VerifyCompMenu. It covers configuration, daily and monthly operations, reports and
	''' processes. It is skipped entirely when an INVENT root item already exists, and errors are
	''' rethrown with this method's name.
	''' </summary>
	Private Sub VerifyInventMenu()
		Try
			Dim mInfo As New CLS_MenuInfo
			Dim poBal_Book As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
			Dim poBal_SubSet As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
			Dim poBal_Reporte As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
			Dim bal_Integrador As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL
			Dim integrador As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo
			Dim BAL As New DefaultBooks.CLS_SupplierBAL
			integrador = BAL.GetOrCreateDefaultIntegrador()
			If integrador Is Nothing Then Throw New Exception("No fue posible encontrar la configuración del Integrador para book de eSupplier")

			mInfo.ProgramCode = m_AssemblyCode
			mInfo.ParentId = 0
			Dim bal_Menu As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU
			Dim mLista As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo) = bal_Menu.FindBy(mInfo)
			' Only a missing root triggers the build. Options are never added to an existing tree
			' by this method.
			If mLista Is Nothing OrElse mLista.Count = 0 Then
				Dim m1_1 As Integer = bal_Menu.CreateMenuItem(0, m_AssemblyName, m_AssemblyDescription, m_AssemblyCode) 'Creando Menu INVENT

				Dim m11_1 As Integer = bal_Menu.CreateMenuItem(m1_1, "Configuración", "", m_AssemblyCode) 'Creando Menu Configuración
				Dim m11_11 As Integer = bal_Menu.CreateMenuItem(m11_1, "Inicializa Sistema", "", m_AssemblyCode) 'Creando Menu Inicializa Sistema
				' The setup-assistant option is the only one whose executable comes from
				' mDefaultExe.
				bal_Menu.CreateMenuOption(m11_11, "Asistente de configuracion Inicial", "", "EXE", String.Format("{0}", mDefaultExe), "&USR &PASS ASISTENTE", Nothing, "", m_AssemblyCode, "")

				Dim m11_12 As Integer = bal_Menu.CreateMenuItem(m11_1, "Configuración Básica", "", m_AssemblyCode) 'Creando Menu Configuración Básica
				bal_Menu.CreateMenuOption(m11_12, "Departamentos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_Departamentos").Id, Nothing, "", m_AssemblyCode, "") ''Opcion de Departamentos
				bal_Menu.CreateMenuOption(m11_12, "Catálogo de Proveedores", "", "INTEGRADOR", integrador.Id, CLS_Image.ConvertImageToByteArray(My.Resources.Group, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCode, "") ''Opcion de Catálogo de Proveedores
				bal_Menu.CreateMenuOption(m11_12, "Grupo de artículos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_Grupos").Id, Nothing, "", m_AssemblyCode, "") ''Opcion de Grupos de Artículos
				bal_Menu.CreateMenuOption(m11_12, "Marcas de artículos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_Marcas").Id, Nothing, "", m_AssemblyCode, "") ''Opcion de Marcas de Artículos
				bal_Menu.CreateMenuOption(m11_12, "Unidad y empaque", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_UnidadEmpaque").Id, Nothing, "", m_AssemblyCode, "") ''Opcion de Unidad y Empaque
				bal_Menu.CreateMenuOption(m11_12, "Catálogo de artículos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-ARTICULOS").Id, Nothing, "", m_AssemblyCode, "") '''Catalogo de articulos
				bal_Menu.CreateMenuOption(m11_12, "Datos generales", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_Config_General").Id, Nothing, "", m_AssemblyCode, "") ''Opcion de Datos Generales
				bal_Menu.CreateMenuOption(m11_12, "Tabla de almacenes", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_Almacenes").Id, Nothing, "", m_AssemblyCode, "") ''Opcion de Tabla de almacenes

				Dim m11_13 As Integer = bal_Menu.CreateMenuItem(m11_1, "Configuración Avanzada", "", m_AssemblyCode) 'Creando Menu Configuración Avanzada
				bal_Menu.CreateMenuOption(m11_13, "Si o No", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_SiNo").Id, Nothing, "", m_AssemblyCode, "") ''Opción de si y no
				bal_Menu.CreateMenuOption(m11_13, "Entrada o salida", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_EntradaSalida").Id, Nothing, "", m_AssemblyCode, "") ''Opcion de Entrada o Salida
				bal_Menu.CreateMenuOption(m11_13, "Control de precio", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_ControlPrecio").Id, Nothing, "", m_AssemblyCode, "") ''Opcion de Control de Precio
				bal_Menu.CreateMenuOption(m11_13, "Tipo de IVA", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_TipoIVA").Id, Nothing, "", m_AssemblyCode, "") ''Opcion de Tipo de IVA
				bal_Menu.CreateMenuOption(m11_13, "Tipo de Almacén", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_TipoAlmacen").Id, Nothing, "", m_AssemblyCode, "") ''Opcion de Tipo de Almacen
				bal_Menu.CreateMenuOption(m11_13, "Tipo de Documento", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_TipoDocumento").Id, Nothing, "", m_AssemblyCode, "") ''Opcion de Tipo de Documento
				bal_Menu.CreateMenuOption(m11_13, "Tipo de Descuento", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_TipoDescuento").Id, Nothing, "", m_AssemblyCode, "") ''Opcion de Tipo de Descuento
				bal_Menu.CreateMenuOption(m11_13, "Estatus Documento", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_Estatus").Id, Nothing, "", m_AssemblyCode, "") ''Opcion de Estatus del documento
				bal_Menu.CreateMenuOption(m11_13, "Documento General", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_DocumentoGeneral").Id, Nothing, "", m_AssemblyCode, "") ''Opcion de Documento General
				bal_Menu.CreateMenuOption(m11_13, "Días de Crédito", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_DiasCredito").Id, Nothing, "", m_AssemblyCode, "") ''Opcion de Días de Crédito
				bal_Menu.CreateMenuOption(m11_13, "Tipo de Ordenación", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_TipoOrdenacion").Id, Nothing, "", m_AssemblyCode, "") ''Opcion de Tipo de Ordenación

				Dim m2 As Integer = bal_Menu.CreateMenuItem(m1_1, "Operación", "", m_AssemblyCode) 'Creando Menu Operación
				Dim m2_1 As Integer = bal_Menu.CreateMenuItem(m2, "Diaria", "", m_AssemblyCode)
				Dim m2_1_1 As Integer = bal_Menu.CreateMenuItem(m2_1, "Entradas", "", m_AssemblyCode) 'Creando Menu Documentos de Entrada
				' Entry and exit options reuse some icons. For example, entrada directa and salida
				' directa share one image, and both transfer options share another.
				bal_Menu.CreateMenuOption(m2_1_1, "Entrada por compra", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-ENTRADA POR COMPRA").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Entrada, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCode, "") ''Opcion de Entrada por compra
				bal_Menu.CreateMenuOption(m2_1_1, "Devolución a Departamento", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-DEVOLUCION A DEPARTAMENTO").Id, CLS_Image.ConvertImageToByteArray(My.Resources.DevolucionaDepto, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCode, "") ''Opcion de Devolución a Departamento
				bal_Menu.CreateMenuOption(m2_1_1, "Entrada directa", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-ENTRADA DIRECTA").Id, CLS_Image.ConvertImageToByteArray(My.Resources.SalidaDirecta, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCode, "") ''Opcion de Entrada Directa
				bal_Menu.CreateMenuOption(m2_1_1, "Ajuste inv. entrada", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-AJUSTE INV. ENTRADA").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Ajuste_ent_sal, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCode, "") ''Opcion de Ajuste entrada
				bal_Menu.CreateMenuOption(m2_1_1, "Entrada por traspaso", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-ENTRADA POR TRASPASO").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Salidaxtraspaso, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCode, "") ''Opcion de entrada por traspaso

				Dim m2_1_2 As Integer = bal_Menu.CreateMenuItem(m2_1, "Salidas", "", m_AssemblyCode) 'Creando Menu Documentos de Salida
				bal_Menu.CreateMenuOption(m2_1_2, "Salida a departamento", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-SALIDA A DEPARTAMENTO").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Salida, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCode, "") ''Opcion de Salida por departamento
				bal_Menu.CreateMenuOption(m2_1_2, "Devolución a proveedor", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-DEVOLUCION AL PROVEEDOR").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Devolucion, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCode, "") ''Opcion de Devolución a proveedor
				bal_Menu.CreateMenuOption(m2_1_2, "Salida Directa", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-SALIDA DIRECTA").Id, CLS_Image.ConvertImageToByteArray(My.Resources.SalidaDirecta, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCode, "") ''Opcion de Salida Directa
				bal_Menu.CreateMenuOption(m2_1_2, "Ajuste inv. salida", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-AJUSTE INV. SALIDA").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Ajuste_ent_sal, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCode, "") ''Opcion de Ajuste inventario salida
				bal_Menu.CreateMenuOption(m2_1_2, "Salida por traspaso", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-SALIDA POR TRASPASO").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Salidaxtraspaso, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCode, "") ''Opcion de salida por traspaso

				' Transfer and physical-inventory options use the -Activo and -Historico subset
				' codes created by GetOrCreateSubsetActivos and GetOrCreateSubsetHistoricos.
				Dim m2_1_3 As Integer = bal_Menu.CreateMenuItem(m2_1, "Salida por Traspas", "", m_AssemblyCode) 'Creando Menu Documentos por traspasos
				bal_Menu.CreateMenuOption(m2_1_3, "Activos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_TraspasoAlmacen-Activo").Id, Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m2_1_3, "Historicos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_TraspasoAlmacen-Historico").Id, Nothing, "", m_AssemblyCode, "")


				Dim m2_2 As Integer = bal_Menu.CreateMenuItem(m2, "Mensual", "", m_AssemblyCode) 'Creando Menu Operación Mensual
				Dim m2_2_1 As Integer = bal_Menu.CreateMenuItem(m2_2, "Inventario Fisico", "", m_AssemblyCode) 'Creando Menu Inventario Fisico
				bal_Menu.CreateMenuOption(m2_2_1, "Activos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_InventarioFisico-Activo").Id, Nothing, "", m_AssemblyCode, "") ''Opcion Documentos Activos
				bal_Menu.CreateMenuOption(m2_2_1, "Historicos", "", "SUBSET", poBal_SubSet.GetSubSetConfiguration("SubSet-INV_InventarioFisico-Historico").Id, Nothing, "", m_AssemblyCode, "") ''Opcion Documentos Historicos
				bal_Menu.CreateMenuOption(m2_2_1, "Genera Inventario Fisico Inicial", "", "EXE", "INVENT.EXE", "&USR &PASS INVFISICO", Nothing, "", m_AssemblyCode, "") ''Opcion Genera Inventario Fisico

				Dim m3 As Integer = bal_Menu.CreateMenuItem(m1_1, "Reportes", "", m_AssemblyCode) 'Creando Menu
				Dim m3_1 As Integer = bal_Menu.CreateMenuItem(m3, "Basicos", "", m_AssemblyCode)
				bal_Menu.CreateMenuOption(m3_1, "Catálogos de artículos", "", "REPORTE", poBal_Reporte.GetId("inv_CatalogodeArticulos"), Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m3_1, "Catálogos de artículos Por Grupos", "", "REPORTE", poBal_Reporte.GetId("inv_CatalogodeArticulosXGrupos"), Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m3_1, "Entradas y Salidas", "", "REPORTE", poBal_Reporte.GetId("inv_EntradasySalidas"), Nothing, "", m_AssemblyCode, "") ''Opcion Reporte de Entradas y Salidas
				bal_Menu.CreateMenuOption(m3_1, "Entradas y Salidas Por Documento", "", "REPORTE", poBal_Reporte.GetId("inv_EntradasySalidasDoc"), Nothing, "", m_AssemblyCode, "") ''Opcion Reporte de Entradas y Salidas por documento
				' This option's caption is m_AssemblyName, so it follows any change to that
				' constant.
				bal_Menu.CreateMenuOption(m3_1, m_AssemblyName, "", "REPORTE", poBal_Reporte.GetId("inv_Kardex"), Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m3_1, "Movimientos", "", "REPORTE", poBal_Reporte.GetId("inv_Existencia"), Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m3_1, "Existencias", "", "REPORTE", poBal_Reporte.GetId("inv_ExistenciaEx"), Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m3_1, "Existencias Por Grupo", "", "REPORTE", poBal_Reporte.GetId("inv_ExistenciaXGrupo"), Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m3_1, "Formato de Inventario Físico", "", "REPORTE", poBal_Reporte.GetId("inv_FormatoInvFisico"), Nothing, "", m_AssemblyCode, "") ''Opcion Formato de Inventario Fisico para inventarios masivos
				bal_Menu.CreateMenuOption(m3_1, "Formato de Inventario Físico Grupos", "", "REPORTE", poBal_Reporte.GetId("inv_FormatoInventarioFisico"), Nothing, "", m_AssemblyCode, "") ''Opcion Formato de Inventario Fisico por grupos
				bal_Menu.CreateMenuOption(m3_1, "Reporte Final de Existencia", "", "REPORTE", poBal_Reporte.GetId("inv_ExistenciaFinal"), Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m3_1, "Art. No Capturados en Inv. Físico", "", "REPORTE", poBal_Reporte.GetId("inv_ArtFaltaCapturar"), Nothing, "", m_AssemblyCode, "")
				Dim m3_2 As Integer = bal_Menu.CreateMenuItem(m3, "Analíticos", "", m_AssemblyCode) 'Creando Menu
				bal_Menu.CreateMenuOption(m3_2, "Costo por Departamento", "", "REPORTE", poBal_Reporte.GetId("inv_CostoXDepto"), Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m3_2, "Máximos y Mínimos Por Grupos", "", "REPORTE", poBal_Reporte.GetId("inv_MaximosYMinimos"), Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m3_2, "Costo Artículos Por Departamento", "", "REPORTE", poBal_Reporte.GetId("inv_CostoArtXDeptoXGrupoDet"), Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m3_2, "Costo Salidas Por Traspaso", "", "REPORTE", poBal_Reporte.GetId("inv_SalidasXTraspaso"), Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m3_2, "Artículos de Lento Desplazamiento", "", "REPORTE", poBal_Reporte.GetId("inv_ArticulosLentoMovimiento"), Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m3_2, "Costo de Artículos Por Proveedor", "", "REPORTE", poBal_Reporte.GetId("inv_CostoXProveedor"), Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m3_2, "Aumento de Precios", "", "REPORTE", poBal_Reporte.GetId("inv_CambioPrecios"), Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m3_2, "Reposición de Stock", "", "REPORTE", poBal_Reporte.GetId("inv_ReposicionStock"), Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m3_2, "Analítico CXP", "", "REPORTE", poBal_Reporte.GetId("inv_AnaliticoCXP"), Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m3_2, "Entradas X Proveedor", "", "REPORTE", poBal_Reporte.GetId("inv_EntradaXProveedor"), Nothing, "", m_AssemblyCode, "")

				Dim m4 As Integer = bal_Menu.CreateMenuItem(m1_1, "Procesos", "", m_AssemblyCode) 'Creando Menu Procesos
				' Inventory process options pass different keywords (CIERRE, APERTURA, RECALCULO,
				' RCFROMINV, ESTATUS, CHK) to the same executable.
				bal_Menu.CreateMenuOption(m4, "Cierre de Día", "", "EXE", "INVENT.EXE", "&USR &PASS CIERRE", Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m4, "Apertura de Día", "", "EXE", "INVENT.EXE", "&USR &PASS APERTURA", Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m4, "Recalculo de Existencia", "", "EXE", "INVENT.EXE", "&USR &PASS RECALCULO", Nothing, "", m_AssemblyCode, "")
				' The Contabilización entries are REPORTE options on the entry and exit journal
				' report codes, not executables.
				Dim m4_2 As Integer = bal_Menu.CreateMenuItem(m4, "Contabilización", "", m_AssemblyCode) 'Creando Menu
				bal_Menu.CreateMenuOption(m4_2, "Entradas", "", "REPORTE", poBal_Reporte.GetId("inv_GeneraPolizaEntrada"), Nothing, "", m_AssemblyCode, "") ''Opcion Poliza de Entradas
				bal_Menu.CreateMenuOption(m4_2, "Salidas", "", "REPORTE", poBal_Reporte.GetId("inv_GeneraPolizaSalida"), Nothing, "", m_AssemblyCode, "") ''Opcion Poliza de Salidas
				bal_Menu.CreateMenuOption(m4, "Generar Req. Compra", "", "EXE", "INVENT.EXE", "&USR &PASS RCFROMINV", Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m4, "Cambiar Estatus de Documentos", "", "EXE", "INVENT.EXE", "&USR &PASS ESTATUS", Nothing, "", m_AssemblyCode, "")
				bal_Menu.CreateMenuOption(m4, "Verificar tablas", "", "EXE", "INVENT.EXE", "&USR &PASS CHK", Nothing, "", m_AssemblyCode, "")

				Dim m5 As Integer = bal_Menu.CreateMenuItem(m1_1, "Manuales y Videos", "", m_AssemblyCode) 'Creando Menu manuales y video
			End If
		Catch ex As Exception
			Dim msg As String = String.Format("CLS_ChkInvent.VerifyInventMenu: {0}", ex.Message)
			Console.WriteLine(msg)
			Throw New Exception(msg)
		End Try
	End Sub

	''' <summary>
	''' Adds two alert records only when their titles are not already present. The inventory alert
	''' takes today's date. The purchasing alert takes the system date from the purchasing
	''' configuration and is skipped when that configuration is missing.
	''' </summary>
	Private Sub CreateAlertas()
		Try
			Dim bal_Alertas As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AlertasConfigBAL
			Dim ainfo As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_AlertasConfigInfo
			ainfo.Titulo = "FECHA DE INVENTARIOS"
			' GetId below 1 means no alert with this title exists, so reruns keep the stored
			' value.
			If bal_Alertas.GetId(ainfo.Titulo) < 1 Then ' Solo se inserta el registro si no existe...
				ainfo.Activo = -1
				' Day, month and year without zero padding. For example, day 5 of month 3 gives
				' 5/3/ followed by the year.
				ainfo.Valor = String.Format("{0}/{1}/{2}", Now.Day.ToString, Now.Month.ToString, Now.Year.ToString)
				ainfo.IdProceso = 0
				bal_Alertas.Save(ainfo)
			End If

			Dim ainfo2 As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_AlertasConfigInfo
			Dim bal_Config As New Satelites.ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL
			Dim ConfigInfo As New Satelites.ComprasCore.EntityObjects.CLS_ConfigGeneralInfo
			' Reads the purchasing configuration row with the filter num_doc=1. Its fhaSistema
			' feeds the second alert.
			ConfigInfo = bal_Config.GetEntityObject("num_doc=1")
			If ConfigInfo IsNot Nothing Then
				ainfo2.Titulo = "FECHA DE COMPRAS"
				If bal_Alertas.GetId(ainfo2.Titulo) < 1 Then ' Solo se inserta el registro si no existe...
					ainfo2.Activo = -1
					' Same unpadded day/month/year format as the inventory alert, built from the
					' configured system date instead of today.
					ainfo2.Valor = String.Format("{0}/{1}/{2}", ConfigInfo.fhaSistema.Day.ToString, ConfigInfo.fhaSistema.Month.ToString, ConfigInfo.fhaSistema.Year.ToString)
					ainfo2.IdProceso = 0
					bal_Alertas.Save(ainfo2)
				End If
			End If
		Catch ex As Exception
			Dim msg As String = String.Format("CLS_ChkInvent.CreateAlertas: {0}", ex.Message)
			Console.WriteLine(msg)
			Throw New Exception(msg)
		End Try
	End Sub

	''' <summary>
	''' Sets the same mandatory process and parameter string on six books: departments, suppliers,
	''' groups, brands, unit/package and products. A book that is not found is skipped. Found books
	''' are overwritten and saved on every run.
	''' </summary>
	Private Sub CreateMandatoryProcess()
		Try
			Dim oBal_Book As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
			Dim pInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo

			'Departamento
			pInfo = oBal_Book.GetBook("INV_Departamentos")
			' Missing books are left alone, so the step still succeeds when a catalogue book has
			' not been created.
			If Not IsNothing(pInfo) Then
				pInfo.MandatoryProcess = "INVENT.EXE"
				pInfo.MandatoryParameters = "&USR &PASS REPLICATE &NUM_BLOQ &NUM_DOC"
				oBal_Book.Save(pInfo)
			End If
			pInfo = Nothing


			'Proveedor
			pInfo = oBal_Book.GetBook("eSupplier")
			If Not IsNothing(pInfo) Then
				pInfo.MandatoryProcess = "INVENT.EXE"
				pInfo.MandatoryParameters = "&USR &PASS REPLICATE &NUM_BLOQ &NUM_DOC"
				oBal_Book.Save(pInfo)
			End If
			pInfo = Nothing

			'Grupo
			pInfo = oBal_Book.GetBook("INV_Grupos")
			If Not IsNothing(pInfo) Then
				pInfo.MandatoryProcess = "INVENT.EXE"
				pInfo.MandatoryParameters = "&USR &PASS REPLICATE &NUM_BLOQ &NUM_DOC"
				oBal_Book.Save(pInfo)
			End If
			pInfo = Nothing

			'Marca
			pInfo = oBal_Book.GetBook("INV_Marcas")
			If Not IsNothing(pInfo) Then
				pInfo.MandatoryProcess = "INVENT.EXE"
				pInfo.MandatoryParameters = "&USR &PASS REPLICATE &NUM_BLOQ &NUM_DOC"
				oBal_Book.Save(pInfo)
			End If
			pInfo = Nothing

			'Unidad de Empaque
			pInfo = oBal_Book.GetBook("INV_UnidadEmpaque")
			If Not IsNothing(pInfo) Then
				pInfo.MandatoryProcess = "INVENT.EXE"
				pInfo.MandatoryParameters = "&USR &PASS REPLICATE &NUM_BLOQ &NUM_DOC"
				oBal_Book.Save(pInfo)
			End If
			pInfo = Nothing

			'Archivo de Articulos
			pInfo = oBal_Book.GetBook("eProduct")
			If Not IsNothing(pInfo) Then
				pInfo.MandatoryProcess = "INVENT.EXE"
				pInfo.MandatoryParameters = "&USR &PASS REPLICATE &NUM_BLOQ &NUM_DOC"
				oBal_Book.Save(pInfo)
			End If
			pInfo = Nothing
		Catch ex As Exception
			Dim msg As String = String.Format("CLS_ChkInvent.CreateMandatoryProcess: {0}", ex.Message)
			Console.WriteLine(msg)
			Throw New Exception(msg)
		End Try
	End Sub

	''' <summary>
	''' Writes the bundled JPEG into the process working directory and registers it as the client
	''' background. It returns True when it installed the image and False when the file already
	''' existed. The caller ignores the result.
	''' </summary>
	Private Function InstallBackgroundImage() As Boolean
		Dim fileName As String = "FondoInventarioNet.jpg"
		' Environment.CurrentDirectory is the working directory at run time, so the target folder
		' depends on how the process was started.
		Dim filePath As String = Path.Combine(Environment.CurrentDirectory, fileName)
		Dim doInstall As Boolean
		Try
			' An existing file of this name stops the install, even if its content differs from
			' the bundled image.
			doInstall = Not File.Exists(filePath)
			If Not doInstall Then Return False
			' The resource image is re-encoded as JPEG bytes before it is written to disk.
			Dim buffer = CLS_Image.ConvertImageToByteArray(My.Resources.FondoInventarioNet, System.Drawing.Imaging.ImageFormat.Jpeg)
			CLS_FileAccess.WriteFile(filePath, buffer)
			Dim ccBal = New CLS_ClientConfiguration()
			' Registration happens only after the file is written, so it always points at a file
			' that exists.
			ccBal.InstallBackgroundImage(filePath)
			Return True
		Catch ex As Exception
			' Rethrows with the file path in the message. Only the original message is carried
			' over.
			Throw New Exception(String.Format("Error al intentar instalar [{0}]: {1}", filePath, ex.Message))
		End Try
		Return False
	End Function

	''' <summary>
	''' Adds the inventory ribbon once: a root item, an Entradas group and a Salidas group. Each
	''' group gets one button per menu option, found by its caption. Item types are 0 for the root,
	''' 1 for groups and 2 for buttons.
	''' </summary>
	Private Sub VerifyInventarioNETRibbon()
		Dim RibbonBal As New CLS_RibbonConfiguration
		Dim InfoRibbon As CLS_RibbonConfigurationInfo
		' The table is read before the Try block, so a failure here reaches the caller without
		' this method's handling.
		Dim dt As DataTable = RibbonBal.GetSimpleTable()
		Dim NodeId As Integer
		Dim NodeIdRoot As Integer = 0
		Try
			' The rerun check matches on Description InventarioNet or on the resource program
			' code. The root inserted below has the description Kardex, so a later run is detected
			' by the program code.
			If dt.Select(String.Format("Description = 'InventarioNet' or ProgramCode = '{0}'", My.Resources.ProgramCode)).Length > 0 Then Exit Sub
			InfoRibbon = New CLS_RibbonConfigurationInfo
			InfoRibbon.Descripcion = m_AssemblyName
			InfoRibbon.ParentId = 0
			InfoRibbon.Order = 0
			InfoRibbon.ItemType = 0
			InfoRibbon.ProgramCode = My.Resources.ProgramCode
			' InsertParent returns the new node id, which becomes the ParentId of the groups.
			NodeId = RibbonBal.InsertParent(InfoRibbon)

			NodeIdRoot = NodeId
			InfoRibbon = New CLS_RibbonConfigurationInfo
			InfoRibbon.Descripcion = "Entradas"
			InfoRibbon.ParentId = NodeId
			InfoRibbon.Order = 0
			InfoRibbon.ItemType = 1
			InfoRibbon.ProgramCode = My.Resources.ProgramCode
			NodeId = RibbonBal.InsertParent(InfoRibbon)
			Dim ListOpciones = New List(Of String)
			ListOpciones.Add("Entrada por compra")
			ListOpciones.Add("Entrada directa")
			ListOpciones.Add("Entrada por traspaso")
			ListOpciones.Add("Ajuste inv. entrada")
			ListOpciones.Add("Devolución a Departamento")
			' Option table whose first column is the menu option id and whose second column is the
			' caption stored on the button.
			Dim dtOpt = RibbonBal.GetOptionMenu()
			For Each registro In ListOpciones
				InfoRibbon = New CLS_RibbonConfigurationInfo
				' Takes the first row whose Opcion equals the caption. The option must exist from
				' VerifyInventMenu, because an empty result makes the index 0 access fail.
				Dim row = dtOpt.Select(String.Format("Opcion = '{0}'", registro))(0)
				Dim cod_opcion As String
				Dim MenuOption As Integer
				' Column 0 becomes the button's MenuOptionId and column 1 its Descripcion.
				MenuOption = row(0)
				cod_opcion = row(1)
				InfoRibbon.Descripcion = cod_opcion
				InfoRibbon.ItemType = 2
				InfoRibbon.MenuOptionId = MenuOption
				InfoRibbon.Order = 0
				InfoRibbon.ParentId = NodeId
				InfoRibbon.ProgramCode = My.Resources.ProgramCode
				Dim idmenu = RibbonBal.InsertChild(InfoRibbon)
			Next

			' NodeId is set back to the root before the Salidas group, so both groups hang under
			' the root rather than under each other.
			NodeId = NodeIdRoot
			InfoRibbon = New CLS_RibbonConfigurationInfo
			InfoRibbon.Descripcion = "Salidas"
			InfoRibbon.ParentId = NodeId
			InfoRibbon.Order = 0
			InfoRibbon.ItemType = 1
			InfoRibbon.ProgramCode = My.Resources.ProgramCode
			NodeId = RibbonBal.InsertParent(InfoRibbon)
			ListOpciones = New List(Of String)
			ListOpciones.Add("Salida a departamento")
			ListOpciones.Add("Salida Directa")
			ListOpciones.Add("Salida por traspaso")
			ListOpciones.Add("Ajuste inv. salida")
			ListOpciones.Add("Devolución a Proveedor")
			' The option table is read again before the exit buttons are looked up.
			dtOpt = RibbonBal.GetOptionMenu()

			For Each registro In ListOpciones
				InfoRibbon = New CLS_RibbonConfigurationInfo
				Dim row = dtOpt.Select(String.Format("Opcion = '{0}'", registro))(0)
				Dim cod_opcion As String
				Dim MenuOption As Integer
				MenuOption = row(0)
				cod_opcion = row(1)
				InfoRibbon.Descripcion = cod_opcion
				InfoRibbon.ItemType = 2
				InfoRibbon.MenuOptionId = MenuOption
				InfoRibbon.Order = 0
				InfoRibbon.ParentId = NodeId
				InfoRibbon.ProgramCode = My.Resources.ProgramCode
				Dim idmenu = RibbonBal.InsertChild(InfoRibbon)
			Next
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try

	End Sub

	''' <summary>
	''' Adds the purchasing ribbon once: a root item with a Requisiciones group and an Ordenes de
	''' Compras group. The buttons are linked to purchasing menu options found by caption, so they
	''' need the menus built by VerifyCompMenu.
	''' </summary>
	Private Sub VerifyComprasNETRibbon()
		Dim RibbonBal As New CLS_RibbonConfiguration
		Dim InfoRibbon As CLS_RibbonConfigurationInfo
		Dim dt As DataTable = RibbonBal.GetSimpleTable()
		Dim NodeId, NodeId2, NodeId3 As Integer
		Dim NodeId4 As Integer = 0
		Try
			' Same rerun rule as the inventory ribbon, here on ComprasNET or the purchasing
			' resource program code. The inserted root description is ComprasNet.
			If dt.Select(String.Format("Description = 'ComprasNET' or ProgramCode = '{0}'", My.Resources.ProgramCodeCompras)).Length > 0 Then Exit Sub
			InfoRibbon = New CLS_RibbonConfigurationInfo
			InfoRibbon.Descripcion = m_AssemblyNameComp
			InfoRibbon.ParentId = 0
			InfoRibbon.Order = 0
			InfoRibbon.ItemType = 0
			InfoRibbon.ProgramCode = My.Resources.ProgramCodeCompras
			NodeId = RibbonBal.InsertParent(InfoRibbon)

			NodeId4 = NodeId
			InfoRibbon = New CLS_RibbonConfigurationInfo
			InfoRibbon.Descripcion = "Requisiciones"
			InfoRibbon.ParentId = NodeId
			InfoRibbon.Order = 0
			InfoRibbon.ItemType = 1
			InfoRibbon.ProgramCode = My.Resources.ProgramCodeCompras
			' Both groups get the root node as parent. Their ids are kept in NodeId2 and NodeId3
			' for the two button loops.
			NodeId2 = RibbonBal.InsertParent(InfoRibbon)

			InfoRibbon = New CLS_RibbonConfigurationInfo
			InfoRibbon.Descripcion = "Ordenes de Compras"
			InfoRibbon.ParentId = NodeId
			InfoRibbon.Order = 0
			InfoRibbon.ItemType = 1
			InfoRibbon.ProgramCode = My.Resources.ProgramCodeCompras
			NodeId3 = RibbonBal.InsertParent(InfoRibbon)

			Dim ListOpciones = New List(Of String)
			ListOpciones.Add("Todos Deptos-Activos")
			ListOpciones.Add("Req. De Almacen-Activos")
			ListOpciones.Add("Req. De Compra-Activos")
			' The option table is read once and reused for both groups' lookups.
			Dim dtOpt = RibbonBal.GetOptionMenu()

			For Each registro In ListOpciones
				InfoRibbon = New CLS_RibbonConfigurationInfo
				Dim row = dtOpt.Select(String.Format("Opcion = '{0}'", registro))(0)
				Dim cod_opcion As String
				Dim MenuOption As Integer
				MenuOption = row(0)
				cod_opcion = row(1)
				InfoRibbon.Descripcion = cod_opcion
				InfoRibbon.ItemType = 2
				InfoRibbon.MenuOptionId = MenuOption
				InfoRibbon.Order = 0
				InfoRibbon.ParentId = NodeId2
				InfoRibbon.ProgramCode = My.Resources.ProgramCodeCompras
				Dim idmenu = RibbonBal.InsertChild(InfoRibbon)
			Next
			ListOpciones = New List(Of String)
			ListOpciones.Add("OC Insumos-Activos")
			ListOpciones.Add("OC Servicios-Activos")
			ListOpciones.Add("OC Fijos-Activos")
			ListOpciones.Add("OC Diferidos-Activos")
			For Each registro In ListOpciones
				InfoRibbon = New CLS_RibbonConfigurationInfo
				' Each caption must match an Opcion row created by VerifyCompMenu, or the index 0
				' access fails.
				Dim row = dtOpt.Select(String.Format("Opcion = '{0}'", registro))(0)
				Dim cod_opcion As String
				Dim MenuOption As Integer
				MenuOption = row(0)
				cod_opcion = row(1)
				InfoRibbon.Descripcion = cod_opcion
				InfoRibbon.ItemType = 2
				InfoRibbon.MenuOptionId = MenuOption
				InfoRibbon.Order = 0
				InfoRibbon.ParentId = NodeId3
				InfoRibbon.ProgramCode = My.Resources.ProgramCodeCompras
				Dim idmenu = RibbonBal.InsertChild(InfoRibbon)
			Next

			NodeId = NodeId4

		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try

	End Sub

	Private Sub InstalarCompras()
	End Sub

	''' <summary>
	''' Ensures the purchase-order integrator exists. Errors are rethrown with a prefixed message.
	''' </summary>
	Private Sub VerifyIntegrators()
		Try


			Dim bal_Compras As New CLS_OrdenesCompra_BAL
			bal_Compras.GetOrCreateIntegratorOC()

		Catch ex As Exception
			Throw New Exception(String.Format("VerigfyIntegrators: {0}", ex.Message))

		End Try

	End Sub
End Class
End Namespace

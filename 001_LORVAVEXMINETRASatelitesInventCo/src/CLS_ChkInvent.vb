' Registers the inventory (Kardex) and purchasing (ComprasNet) modules in the book framework and
' seeds them with data. It supplies the list of book structures to create, then fills them with
' default records, help lookups, imports, views, reports, scripts, subsets, menus, alerts,
' mandatory processes, a background image and ribbon entries. ExecuteAssemblyBookStructure runs
' all of this inside one connection set, which is committed at the end or rolled back on error.
' The steps depend on each other through lookups by name or code: views must exist before the
' product subset, subsets and reports before the menu options that store their Ids, and menu
' options before the ribbon buttons that find them by caption. Many steps are get-or-create calls
' or are guarded by an existence check, so a rerun mostly finds what is already there.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects

''' <summary>
''' Overrides the assembly hooks of CLS_AssemblyStructure for the inventory program. Each method
''' creates the business-layer objects it needs locally, so apart from its constants and public
''' fields the class keeps no state between calls.
''' </summary>
Public Class CLS_ChkInvent
    Inherits CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure

#Region " Constants "

    ''' <summary>
    ''' Key passed to every GetBookStructure call, and the ProgramCode stamped on the inventory menu
    ''' tree. VerifyInventMenu detects an existing installation by searching for a root menu with
    ''' this code, so changing the value makes a rerun build a second inventory menu.
    ''' </summary>
    Private Const m_Assembly As String = "INVENT"
    Private Const m_AssemblyName As String = "Kardex"
    ''' <summary>
    ''' Caption of the purchasing root menu and of the purchasing ribbon parent. The purchasing menu
    ''' tree is keyed separately by m_AssemblyCodeComp.
    ''' </summary>
    Private Const m_AssemblyNameComp As String = "ComprasNet"

    Private Const m_AssemblyDescription As String = "Módulo Inventarios."
    Private Const m_AssemblyDescriptionComp As String = "Modulo Compras."

    Private Const m_AssemblyCode As String = "INVENT"
    ''' <summary>
    ''' ProgramCode written on every purchasing menu entry. VerifyCompMenu searches for a root menu
    ''' with this code to decide whether the purchasing menu already exists.
    ''' </summary>
    Private Const m_AssemblyCodeComp As String = "COMPRAS"

    ''' <summary>
    ''' Executable launched by the initial setup wizard option. The other EXE menu options name
    ''' INVENT.EXE directly, so a rename has to be made in both places.
    ''' </summary>
    Private Const mDefaultExe As String = "Invent.exe"


#End Region

#Region " Public Variables Members "

    Public ApplicationPath As String = ""
    'Inc 5.1.0.10 10 Aug 17
    Public Const TemplateVersion As String = "4.0.5.7"

#End Region

#Region " Public Methods "


    ''' <summary>
    ''' Entry point for structure verification. It opens the shared connections and transactions,
    ''' runs the base structure check, then runs the seeding steps in a fixed order and commits once
    ''' at the end. On success it returns the base result. If the connection object has no non-null
    ''' properties, it does nothing and returns 0. Any exception triggers a rollback and is rethrown
    ''' with the method name prefixed, and the wait form is closed on every path.
    ''' </summary>
    Public Overrides Function ExecuteAssemblyBookStructure() As Integer

        Dim intResultado As Integer = 0
        ' A single connection set is shared by every step below, so their writes are committed or
        ' rolled back together.
        Dim chkConnections As New CLS_CHKConnections()
        Try

            chkConnections.StartConnectionsAndTransactions()

            ' Uses reflection to read every public property of the connection object. The result
            ' is True only when StartConnectionsAndTransactions left all of them as Nothing.
            Dim verifyConnetions As Boolean = chkConnections.GetType().GetProperties().All(Function(p) p.GetValue(chkConnections) Is Nothing)

            ' Work proceeds only when at least one property is set. Otherwise control falls to the
            ' Finally block and the method returns 0 without calling the base class or committing.
            If Not verifyConnetions Then

                ' Set on SqlHelper before the base call and the seeding steps. The Catch block
                ' also reads it to decide whether to roll back.
                SqlHelper.CHKConnections = chkConnections

                ' The base structure check runs before the wait form appears. Its integer result
                ' is what the method returns when every later step succeeds.
                intResultado = MyBase.ExecuteAssemblyBookStructure()


                ' Shows a DevExpress wait form, owned by a fresh form, for the length of the
                ' seeding sequence. The Finally block closes it whether or not an error occurs.
                DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(New Windows.Forms.Form, GetType(WaitForm1), True, True, False)
                DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Kardex: Verificando estructuras...")

                ' Default records, help lookups and imports come first. Later steps
                ' (InsertaSubSetDefault, InsertaViewDefault, VerifyCompMenu) loop over the
                ' department rows, and the department defaults are inserted here before those
                ' loops run.
                InsertaRegistrosDefault()
                InsertaAyudaDefault()
                InsertaImportDefault()

                ' Views are created before subsets because GetOrCreateSubsetProduct, called from
                ' InsertaSubSetDefault, returns Nothing unless the ARTICULOS template already has
                ' a positive Id. Reports follow so that the menu steps can resolve report Ids by
                ' name.
                InsertaViewDefault()
                InsertaReportsDefault()
                InsertaReporteEnBook()
                InsertaScriptDefault()

                ' Subsets and the default integrator must exist before the two menu steps. Those
                ' steps read GetSubSetConfiguration(...).Id and the integrator Id directly for
                ' each option they create.
                InsertaSubSetDefault()
                InsertaIntegradorDefault()
                VerifyInventMenu()
                VerifyCompMenu()

                ' Alerts and mandatory processes only update configuration and book records. No
                ' later step in this sequence reads them.
                CreateAlertas()
                CreateMandatoryProcess()

                InstallBackgroundImage()

                ' Ribbons run last because they find menu options by caption in the option table.
                ' The options created by VerifyInventMenu and VerifyCompMenu must therefore
                ' already exist.
                VerifyInventarioNETRibbon()
                VerifyComprasNETRibbon()


                ' The single commit point for everything done since
                ' StartConnectionsAndTransactions. The Return inside the Try still lets the
                ' Finally block run and close the wait form.
                chkConnections.CloseWithCommit()
                Return intResultado
            End If
        Catch ex As Exception
            ' A rollback is attempted only when SqlHelper.CHKConnections holds a connection set.
            If SqlHelper.CHKConnections IsNot Nothing Then
                chkConnections.CloseWithRollBack()
            End If
            ' The rethrown exception carries only the prefixed text. A failure inside
            ' VerifyCompMenu, for example, arrives as "CLS_ChkInvent.ExecuteAssemblyBookStructure:
            ' CLS_ChkInvent.VerifyCompMenu: " followed by the original message, because the
            ' private steps add their own prefix first.
            Dim msg As String = String.Format("CLS_ChkInvent.ExecuteAssemblyBookStructure: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        Finally
            ' Both checks keep CloseForm from running when the wait form was never shown, for
            ' example when the connection check fails or the base call throws.
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm()
                End If
            End If
        End Try
        ' Reached when the connection check fails, returning the initial value 0. The success path
        ' returns from inside the Try.
        Return intResultado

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
        Return "http://www.vendor-site.example/Invent/"
    End Function

    ''' <summary>
    ''' Builds, in a fixed order, the book structures this assembly needs by asking each
    ''' business-layer class for its structure under the INVENT key. Inventory catalogs come first,
    ''' then the shared category, currency, product and supplier books, the document books, and
    ''' finally the purchasing (ComprasCore) books. The list holds 36 entries, two of them from the
    ''' supplier class. Any failure abandons the whole list and is rethrown with the method name
    ''' prefixed.
    ''' </summary>
    Public Overrides Function GetDefaultBookStruct() As System.Collections.Generic.List(Of CLS_BookStructure)
        Try

            Dim lstBooksConfig As New List(Of CLS_BookStructure)

            Dim Departamento As New CLS_DepartamentoBAL()
            lstBooksConfig.Add(Departamento.GetBookStructure(m_Assembly))

            Dim Saldos As New CLS_DBSaldoBAL()
            lstBooksConfig.Add(Saldos.GetBookStructure(m_Assembly))

            Dim Proyectos As New CLS_ProyectosBAL()
            lstBooksConfig.Add(Proyectos.GetBookStructure(m_Assembly))

            Dim Almacen As New CLS_AlmacenBAL
            lstBooksConfig.Add(Almacen.GetBookStructure(m_Assembly))

            Dim GrupoArticulo As New CLS_GrupoArticuloBAL
            lstBooksConfig.Add(GrupoArticulo.GetBookStructure(m_Assembly))

            Dim MarcaArticulo As New CLS_MarcaArticuloBAL
            lstBooksConfig.Add(MarcaArticulo.GetBookStructure(m_Assembly))

            Dim UnidadEmpaque As New CLS_UnidadEmpaqueBAL
            lstBooksConfig.Add(UnidadEmpaque.GetBookStructure(m_Assembly))

            Dim TipoDocumento As New CLS_TipoDocumentoBAL
            lstBooksConfig.Add(TipoDocumento.GetBookStructure(m_Assembly))

            Dim TipoAlmacen As New CLS_TipoAlmacenBAL
            lstBooksConfig.Add(TipoAlmacen.GetBookStructure(m_Assembly))

            Dim TipoDescuento As New CLS_TipoDescuentoBAL
            lstBooksConfig.Add(TipoDescuento.GetBookStructure(m_Assembly))

            Dim ConfigGeneral As New CLS_ConfigGeneralBAL
            lstBooksConfig.Add(ConfigGeneral.GetBookStructure(m_Assembly))

            Dim EntradaSalida As New CLS_EntradaSalidaBAL
            lstBooksConfig.Add(EntradaSalida.GetBookStructure(m_Assembly))

            Dim ControlPrecio As New CLS_ControlPrecioBAL
            lstBooksConfig.Add(ControlPrecio.GetBookStructure(m_Assembly))

            Dim SiNo As New CLS_SiNoBAL
            lstBooksConfig.Add(SiNo.GetBookStructure(m_Assembly))

            Dim TipoOrdenacion As New CLS_TipoOrdenacionBAL
            lstBooksConfig.Add(TipoOrdenacion.GetBookStructure(m_Assembly))

            Dim TipoIVA As New CLS_TipoIVABAL()
            lstBooksConfig.Add(TipoIVA.GetBookStructure(m_Assembly))

            Dim DiasCredito As New CLS_DiasCreditoBAL()
            lstBooksConfig.Add(DiasCredito.GetBookStructure(m_Assembly))

            'Libros de eTender----------------
            Dim oCategoria As New DefaultBooks.CLS_ProductCategoryBAL()
            lstBooksConfig.Add(oCategoria.GetBookStructure(m_Assembly))
            'Libros de eTender------Inc. 5.1.0.03 03 Mayo 16-------------




            Dim oMoneda As New CLS_Currency()
            lstBooksConfig.Add(oMoneda.GetBookStructure(m_Assembly))

            Dim oProducto As New CLS_ProductBAL()
            lstBooksConfig.Add(oProducto.GetBookStructure(m_Assembly))


            Dim Supplier As New CLS_SupplierBAL()
            lstBooksConfig.Add(Supplier.GetBookStructure(m_Assembly))
            ' The supplier class contributes two structures: its main book and a second one
            ' returned by GetBookStructureSupplierUsers.
            lstBooksConfig.Add(Supplier.GetBookStructureSupplierUsers(m_Assembly))


            '--------------------- Documentos Generales

            Dim Estatus As New CLS_EstatusBAL()
            lstBooksConfig.Add(Estatus.GetBookStructure(m_Assembly))
            'Inc. 5.1.0.02 04 Enero 16
            Dim DocumentoGeneral As New CLS_DocumentoGeneralBAL()
            lstBooksConfig.Add(DocumentoGeneral.GetBookStructure(m_Assembly))

            Dim InventarioFisico As New CLS_InventarioFisicoBAL()
            lstBooksConfig.Add(InventarioFisico.GetBookStructure(m_Assembly))


            Dim TraspasoAlmacen As New CLS_TraspasoAlmacenBAL()
            lstBooksConfig.Add(TraspasoAlmacen.GetBookStructure(m_Assembly))


            'Libro InvSAE15
            Dim oDetInvsae15 As New CLS_Invsae15BAL()
            lstBooksConfig.Add(oDetInvsae15.GetBookStructure(m_Assembly))

            'Libro InvSAS16
            Dim oDetInvsas16 As New CLS_Invsas16BAL()
            lstBooksConfig.Add(oDetInvsas16.GetBookStructure(m_Assembly))

            'ordenes de compra
            Dim oDocumentoOC As New CLS_DocumentoGeneralOCBal()
            lstBooksConfig.Add(oDocumentoOC.GetBookStructure(m_Assembly))

            'subrequisicion
            'sc_DocumentoGeneral
            Dim scGeneral As New CLS_sc_DocumentoGeneral
            lstBooksConfig.Add(scGeneral.GetBookStructure(m_Assembly))

            'libros para sub requisicion

            Dim TipoDocumentoOC As New ComprasCore.BusinessLayer.CLS_TipoDocumentoBAL()
            ' These ComprasCore classes share their names with inventory classes used above
            ' (TipoDocumento, ConfigGeneral, Estatus, DocumentoGeneral), so they are
            ' namespace-qualified. Both variants end up in the list.
            lstBooksConfig.Add(TipoDocumentoOC.GetBookStructure(m_Assembly))
            Dim ConfigGeneralOC As New ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL()
            lstBooksConfig.Add(ConfigGeneralOC.GetBookStructure(m_Assembly))

            Dim EstatusOC As New ComprasCore.BusinessLayer.CLS_EstatusBAL()
            lstBooksConfig.Add(EstatusOC.GetBookStructure(m_Assembly))

            Dim Prioridad As New ComprasCore.BusinessLayer.CLS_PrioridadBAL()
            lstBooksConfig.Add(Prioridad.GetBookStructure(m_Assembly))

            Dim ListaPrecios As New ComprasCore.BusinessLayer.CLS_ListaPreciosBAL()
            lstBooksConfig.Add(ListaPrecios.GetBookStructure(m_Assembly))

            Dim oDocumento As New ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL()
            lstBooksConfig.Add(oDocumento.GetBookStructure(m_Assembly))

            Return lstBooksConfig


        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ChkInvent.GetDefaultBookStruct: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

#End Region

#Region " Private Members "

    ''' <summary>
    ''' Inserts the default rows of each catalog, inventory catalogs first and the ComprasCore ones
    ''' after. The department defaults inserted here are among the rows read later by the department
    ''' loops. Failures are rethrown with this method's name prefixed.
    ''' </summary>
    Private Sub InsertaRegistrosDefault()
        Try
            Dim oTipoOrdenacion As New CLS_TipoOrdenacionBAL
            oTipoOrdenacion.InsertaRegistrosDefault()

            Dim oDepartamento As New CLS_DepartamentoBAL
            oDepartamento.InsertaRegistrosDefault()

            Dim oTipoDocumento As New CLS_TipoDocumentoBAL
            oTipoDocumento.InsertaRegistrosDefault()

            Dim oTipoAlmacen As New CLS_TipoAlmacenBAL
            oTipoAlmacen.InsertaRegistrosDefault()

            Dim oControlPrecio As New CLS_ControlPrecioBAL
            oControlPrecio.InsertaRegistrosDefault()

            Dim oSiNo As New CLS_SiNoBAL
            oSiNo.InsertaRegistrosDefault()

            Dim oTipoIVA As New CLS_TipoIVABAL
            oTipoIVA.InsertaRegistrosDefault()

            Dim oDiasCredito As New CLS_DiasCreditoBAL
            oDiasCredito.InsertaRegistrosDefault()

            Dim oMarcaArticulo As New CLS_MarcaArticuloBAL
            oMarcaArticulo.InsertaRegistrosDefault()

            Dim oUnidadEmpaque As New CLS_UnidadEmpaqueBAL
            oUnidadEmpaque.InsertaRegistrosDefault()

            Dim oEstatus As New CLS_EstatusBAL
            oEstatus.InsertaRegistrosDefault()

            Dim oConfigGeneral As New CLS_ConfigGeneralBAL
            oConfigGeneral.InsertaRegistrosDefault()

            Dim oTipoDescuento As New CLS_TipoDescuentoBAL
            oTipoDescuento.InsertaRegistrosDefault()

            Dim oEntradaSalida As New CLS_EntradaSalidaBAL
            oEntradaSalida.InsertaRegistrosDefault()

            Dim oProyectos As New CLS_ProyectosBAL
            oProyectos.InsertaRegistrosDefault()

            '--------------------- ComprasNET
            Dim oTipoDoc As New ComprasCore.BusinessLayer.CLS_TipoDocumentoBAL()
            ' Purchasing defaults use the ComprasCore classes, which are separate from the
            ' inventory classes of the same name above.
            oTipoDoc.InsertaRegistrosDefault()

            Dim oEstatusOC As New ComprasCore.BusinessLayer.CLS_EstatusBAL()
            oEstatusOC.InsertaRegistrosDefault()

            Dim oPrioridad As New ComprasCore.BusinessLayer.CLS_PrioridadBAL()
            oPrioridad.InsertaRegistrosDefault()

            Dim oConfigGen As New ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL()
            oConfigGen.InsertaRegistrosDefault()



        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ChkInvent.InsertaRegistrosDefault: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Registers help lookups for the inventory and purchasing books. Unlike
    ''' InsertaRegistrosDefault it has no Try block, so an exception reaches
    ''' ExecuteAssemblyBookStructure unchanged and receives only that method's prefix.
    ''' </summary>
    Private Sub InsertaAyudaDefault()
        Dim oTipoOrdenacion As New CLS_TipoOrdenacionBAL
        oTipoOrdenacion.GetHelp_TipoOrdenacion()

        Dim oConfigGeneral As New CLS_ConfigGeneralBAL
        oConfigGeneral.AyudaConfigGeneral()

        Dim documentoGeneral As New CLS_DocumentoGeneralBAL()
        documentoGeneral.AyudaDocumentoGeneral()

        Dim InventarioFisico As New CLS_InventarioFisicoBAL()
        InventarioFisico.AyudaInventarioFisico()

        Dim Proveedor As New CLS_SupplierBAL
        Proveedor.AyudaSupplier()

        Dim TipoDocumento As New CLS_TipoDocumentoBAL()
        TipoDocumento.AyudaTipoDocumento()

        Dim TraspasoAlmacen As New CLS_TraspasoAlmacenBAL()
        TraspasoAlmacen.AyudaTraspasoAlmacen()


        Dim oAlmacen As New CLS_AlmacenBAL
        oAlmacen.AyudaAlmacen()

        Dim oGrupoArtculos As New CLS_GrupoArticuloBAL
        oGrupoArtculos.AyudaGrupoArticulo()

        '--------------------- ComprasNET
        Dim oConfigGen As New ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL()
        oConfigGen.AyudaConfigGeneral()

        Dim TipoDocOC As New ComprasCore.BusinessLayer.CLS_TipoDocumentoBAL()
        TipoDocOC.AyudaTipoDocumento()

        Dim EstatusOC As New ComprasCore.BusinessLayer.CLS_EstatusBAL()
        EstatusOC.GetHelp_Estatus()

        Dim Prioridad As New ComprasCore.BusinessLayer.CLS_PrioridadBAL()
        Prioridad.GetHelp_Prioridad()

        Dim listaPre As New ComprasCore.BusinessLayer.CLS_ListaPreciosBAL()
        listaPre.GetHelp_ListaPrecios()

        Dim oDocsGen As New ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL()
        ' The ComprasCore document class registers three helps, in order: GetHelp_DocumentoGeneral
        ' with the argument "2", the general document help, and the article help.
        oDocsGen.GetHelp_DocumentoGeneral("2")
        oDocsGen.AyudaDocumentoGeneral()
        oDocsGen.GetHelp_Articulo()


    End Sub

    ''' <summary>
    ''' Registers import definitions for configuration, documents, physical inventory, warehouses
    ''' and article groups, followed by the two ComprasCore counterparts. It has no Try block, so
    ''' errors propagate as raised.
    ''' </summary>
    Private Sub InsertaImportDefault()
        Dim oConfiGeneral As New CLS_ConfigGeneralBAL
        oConfiGeneral.ImportConfigGeneral()

        Dim DocumentoGeneral As New CLS_DocumentoGeneralBAL()
        DocumentoGeneral.ImportDocumentoGeneral()

        Dim InventarioFisico As New CLS_InventarioFisicoBAL()
        InventarioFisico.ImportInventarioFisico()

        Dim oAlmacen As New CLS_AlmacenBAL
        oAlmacen.ImportAlmacen()

        Dim oGrupoArtculos As New CLS_GrupoArticuloBAL
        oGrupoArtculos.ImportGrupoArticulo()

        '--------------------- ComprasNET
        Dim oConfigGen As New ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL()
        oConfigGen.ImportConfigGeneral()

        Dim oDocsGen As New ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL()
        oDocsGen.ImportDocumentoGeneral()

    End Sub

    ''' <summary>
    ''' Creates the browse subsets: a default subset per catalog, active and historical subsets for
    ''' physical inventory and warehouse transfers, one subset per inventory document type, and the
    ''' product subset. For purchasing it creates one subset per document type in a True and a False
    ''' variant, plus per-department requisition subsets. VerifyInventMenu and VerifyCompMenu later
    ''' read these subsets by code and take their Id, so every subset a menu option names must exist
    ''' by then.
    ''' </summary>
    Private Sub InsertaSubSetDefault()
        Dim oTipoOrdenacion As New CLS_TipoOrdenacionBAL
        oTipoOrdenacion.GetOrCreateDefaultSubset()

        Dim oDepto As New CLS_DepartamentoBAL
        oDepto.GetOrCreateDefaultSubset()

        Dim oGrupoArtculos As New CLS_GrupoArticuloBAL
        oGrupoArtculos.GetOrCreateDefaultSubset()

        Dim oMarcaArticulo As New CLS_MarcaArticuloBAL
        oMarcaArticulo.GetOrCreateDefaultSubset()

        Dim oUnidadEmpaque As New CLS_UnidadEmpaqueBAL
        oUnidadEmpaque.GetOrCreateDefaultSubset()

        Dim oConfigGeneral As New CLS_ConfigGeneralBAL
        oConfigGeneral.GetOrCreateDefaultSubset()

        Dim oAlmacen As New CLS_AlmacenBAL
        oAlmacen.GetOrCreateDefaultSubset()

        Dim oSiNo As New CLS_SiNoBAL
        oSiNo.GetOrCreateDefaultSubset()

        Dim oEntradaSalida As New CLS_EntradaSalidaBAL
        oEntradaSalida.GetOrCreateDefaultSubset()

        Dim oControlPrecio As New CLS_ControlPrecioBAL
        oControlPrecio.GetOrCreateDefaultSubset()

        Dim oTipoIVA As New CLS_TipoIVABAL
        oTipoIVA.GetOrCreateDefaultSubset()

        Dim oDiasCredito As New CLS_DiasCreditoBAL
        oDiasCredito.GetOrCreateDefaultSubset()

        Dim oTipoAlmacen As New CLS_TipoAlmacenBAL
        oTipoAlmacen.GetOrCreateDefaultSubset()

        Dim oTipoDescuento As New CLS_TipoDescuentoBAL
        oTipoDescuento.GetOrCreateDefaultSubset()

        Dim oTipoDoc As New CLS_TipoDocumentoBAL
        oTipoDoc.GetOrCreateDefaultSubset()

        Dim oEstatus As New CLS_EstatusBAL
        oEstatus.GetOrCreateDefaultSubset()


        '---- Activos - históricos

        Dim oInvFisico As New CLS_InventarioFisicoBAL
        ' Physical inventory and transfers each get separate active and historical subsets. The
        ' inventory menu's Activos and Historicos options under Inventario Fisico and Salida por
        ' Traspas read subsets coded with -Activo and -Historico suffixes.
        oInvFisico.GetOrCreateSubsetActivos()
        oInvFisico.GetOrCreateSubsetHistoricos()

        Dim oTraspasoAlm As New CLS_TraspasoAlmacenBAL
        oTraspasoAlm.GetOrCreateSubsetActivos()
        oTraspasoAlm.GetOrCreateSubsetHistoricos()

        'Documento general
        Dim oDocGen As New CLS_DocumentoGeneralBAL
        oDocGen.GetOrCreateDefaultSubset()

        ' Each name is an inventory document type and has a view created in InsertaViewDefault.
        ' VerifyInventMenu later reads a subset coded with the "SubSet-" prefix, for example
        ' "SubSet-ENTRADA POR COMPRA".
        oDocGen.GetOrCreateSubset("ENTRADA POR COMPRA")
        oDocGen.GetOrCreateSubset("SALIDA A DEPARTAMENTO")
        oDocGen.GetOrCreateSubset("DEVOLUCION AL PROVEEDOR")
        oDocGen.GetOrCreateSubset("DEVOLUCION A DEPARTAMENTO")
        oDocGen.GetOrCreateSubset("ENTRADA DIRECTA")
        oDocGen.GetOrCreateSubset("SALIDA DIRECTA")
        oDocGen.GetOrCreateSubset("FACTURA")
        oDocGen.GetOrCreateSubset("SALIDA VENTA")
        oDocGen.GetOrCreateSubset("AJUSTE INV. SALIDA")
        oDocGen.GetOrCreateSubset("AJUSTE INV. ENTRADA")
        oDocGen.GetOrCreateSubset("ENTRADA POR TRASPASO")
        oDocGen.GetOrCreateSubset("SALIDA POR TRASPASO")
        ' This class creates the product subset itself rather than through a BAL. Its code becomes
        ' "SubSet-ARTICULOS", which both menus look up for their article catalog option.
        GetOrCreateSubsetProduct("ARTICULOS")

        Dim oTipoDocOC As New ComprasCore.BusinessLayer.CLS_TipoDocumentoBAL()
        oTipoDocOC.GetOrCreateDefaultSubset()

        Dim oEstatusOC As New ComprasCore.BusinessLayer.CLS_EstatusBAL()
        oEstatusOC.GetOrCreateDefaultSubset()

        Dim oPrioridad As New ComprasCore.BusinessLayer.CLS_PrioridadBAL()
        oPrioridad.GetOrCreateDefaultSubset()

        Dim oConfigGen As New ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL()
        oConfigGen.GetOrCreateDefaultSubset()

        Dim listaPre As New ComprasCore.BusinessLayer.CLS_ListaPreciosBAL()
        listaPre.GetOrCreateDefaultSubset()

        Dim oDocsGen As New ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL()
        oDocsGen.GetOrCreateDefaultSubset()

        'SubSet Req y OC

        oDocsGen.GetOrCreateSubset("ORDEN DE COMPRA", True)
        ' Each purchasing document type is requested once with True here and once with False
        ' below. The purchasing menu reads codes ending in -ACTIVOS and -HISTORICOS for these
        ' types, for example "SubSet-ORDEN DE COMPRA-ACTIVOS".
        oDocsGen.GetOrCreateSubset("REQUISICION", True)
        oDocsGen.GetOrCreateSubset("REQUISICION A ALMACEN", True)
        oDocsGen.GetOrCreateSubset("REQUISICION DE COMPRA", True)
        oDocsGen.GetOrCreateSubset("ORDEN DE COMPRA SERVICIOS", True)
        oDocsGen.GetOrCreateSubset("ORDEN DE COMPRA ACTIVO FIJO", True)
        oDocsGen.GetOrCreateSubset("ORDEN DE COMPRA ACTIVO DIFERIDO", True)

        oDocsGen.GetOrCreateSubset("ORDEN DE COMPRA", False)
        oDocsGen.GetOrCreateSubset("REQUISICION", False)
        oDocsGen.GetOrCreateSubset("REQUISICION A ALMACEN", False)
        oDocsGen.GetOrCreateSubset("REQUISICION DE COMPRA", False)
        oDocsGen.GetOrCreateSubset("ORDEN DE COMPRA SERVICIOS", False)
        oDocsGen.GetOrCreateSubset("ORDEN DE COMPRA ACTIVO FIJO", False)
        oDocsGen.GetOrCreateSubset("ORDEN DE COMPRA ACTIVO DIFERIDO", False)


        Dim ResultadoDetpo As New List(Of CLS_DepartamentoInfo)
        ' Reuses the department object created above for its default subset. The department list
        ' drives one pair of requisition subsets per department.
        ResultadoDetpo = oDepto.GetEntityObjects()

        ' When the list is Nothing or empty, the loop is skipped and only the all-department
        ' requisition subsets exist.
        If ResultadoDetpo IsNot Nothing Then
            If ResultadoDetpo.Count > 0 Then
                For i = 0 To ResultadoDetpo.Count - 1
                    ' Keyed by department Clave. With two departments whose Claves are 3 and 7,
                    ' the loop makes four calls. VerifyCompMenu later reads codes such as
                    ' "SubSet-REQUISICION3-ACTIVOS" and "SubSet-REQUISICION7-HISTORICOS" for the
                    ' same departments.
                    oDocsGen.GetOrCreateSubset("REQUISICION", ResultadoDetpo(i).Clave.ToString(), True)
                    oDocsGen.GetOrCreateSubset("REQUISICION", ResultadoDetpo(i).Clave.ToString(), False)
                Next

            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the default requisition subset on the sc_DocumentoGeneral book and three named
    ''' subsets for plain, authorized and assigned requisitions.
    ''' </summary>
    Private Sub GeneraSubRequisicion()
        Dim sc_General As New CLS_sc_DocumentoGeneral()
        sc_General.GetOrCreateDefaultSubGR()
        sc_General.GetOrCreateSubset("sc_Requisicion")
        sc_General.GetOrCreateSubset("sc_ReqAutorizada")
        sc_General.GetOrCreateSubset("sc_ReqAsignada")
    End Sub

    ''' <summary>
    ''' Creates the default purchase-order subset on the DocumentoGeneralOC book and two named
    ''' subsets passed as plain codes.
    ''' </summary>
    Private Sub GeneraSubOrdenCompra()
        Dim sc_OC As New CLS_DocumentoGeneralOCBal()
        sc_OC.GetOrCreateDefaultSubOC()
        sc_OC.GetOrCreateSubset("OCEntramcia")
        sc_OC.GetOrCreateSubset("OCDepartamento")
    End Sub

    ''' <summary>
    ''' Ensures the default supplier integrator exists. The returned configuration is not kept here,
    ''' because both menu steps call GetOrCreateDefaultIntegrador again and need only its Id.
    ''' </summary>
    Private Sub InsertaIntegradorDefault()
        Dim Provider As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL()
        Dim ConfigIntegrator As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo = Provider.GetOrCreateDefaultIntegrador()
    End Sub

    ''' <summary>
    ''' Creates views on the sc_DocumentoGeneral book under the same three names used by
    ''' GeneraSubRequisicion.
    ''' </summary>
    Private Sub InsertaViewReq()
        Dim sc_General As New CLS_sc_DocumentoGeneral()
        sc_General.GetOrCreateViewReq("sc_ReqAutorizada")
        sc_General.GetOrCreateViewReq("sc_Requisicion")
        sc_General.GetOrCreateViewReq("sc_ReqAsignada")
    End Sub

    ''' <summary>
    ''' Creates views on the DocumentoGeneralOC book under the same two names used by
    ''' GeneraSubOrdenCompra.
    ''' </summary>
    Private Sub InsertarViewOc()
        Dim sc_OC As New CLS_DocumentoGeneralOCBal()
        sc_OC.GetOrCreateViewOC("OCEntramcia")
        sc_OC.GetOrCreateViewOC("OCDepartamento")
    End Sub


    ''' <summary>
    ''' Creates the entry views for each inventory document type, the ARTICULOS product view, and
    ''' the purchasing document views, both generic and per department. It runs before
    ''' InsertaSubSetDefault, and GetOrCreateSubsetProduct needs the ARTICULOS template created
    ''' here.
    ''' </summary>
    Private Sub InsertaViewDefault()
        '-------------------eBook ViewS. Cuando se agregan Vistas nuevas del Comprar (Por ejemplo; en Cuentas por Pagar)
        'se debe de ligar a una vista de eBook.
        'Esto lo debe de hacer el mismo que la agrego, a menos que este en una nueva versión y no tenga instalada la parte que usa el Procedimiento
        'de eBook, si este fuera el caso, deberia de hacerlo la nueva vista creandose un programa que agregue una opción de menu
        'el cual pueda ligar vista (por ejemplo; en Cuentas por Pagar)

        Dim oDocsGen As New CLS_DocumentoGeneralBAL()
        oDocsGen.GetOrCreateView("ENTRADA POR COMPRA")
        oDocsGen.GetOrCreateView("SALIDA A DEPARTAMENTO")
        oDocsGen.GetOrCreateView("DEVOLUCION AL PROVEEDOR")
        oDocsGen.GetOrCreateView("DEVOLUCION A DEPARTAMENTO")
        oDocsGen.GetOrCreateView("ENTRADA DIRECTA")
        'Inc 3.1.0.2 39 Nov 12
        oDocsGen.GetOrCreateView("SALIDA DIRECTA")
        oDocsGen.GetOrCreateView("FACTURA")
        oDocsGen.GetOrCreateView("SALIDA VENTA")
        'Inc 3.1.0.8 34 Ene 13
        oDocsGen.GetOrCreateView("AJUSTE INV. SALIDA")
        oDocsGen.GetOrCreateView("AJUSTE INV. ENTRADA")
        'Inc 3.1.0.9 14 Mar 13
        oDocsGen.GetOrCreateView("ENTRADA POR TRASPASO")
        oDocsGen.GetOrCreateView("SALIDA POR TRASPASO")

        ' If an ARTICULOS template already exists, its Id is returned as it stands, so a rerun
        ' does not rebuild the product form layout.
        Me.GetOrCreateVieweProduct("ARTICULOS")

        Dim oDocsGenOC As New ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL()
        ' The empty second argument requests the generic view of each purchasing type. The
        ' department loop below passes a department Clave in the same position.
        oDocsGenOC.GetOrCreateView("ORDEN DE COMPRA", "")
        oDocsGenOC.GetOrCreateView("REQUISICION", "")
        oDocsGenOC.GetOrCreateView("REQUISICION A ALMACEN", "")
        oDocsGenOC.GetOrCreateView("ORDEN DE COMPRA SERVICIOS", "")
        oDocsGenOC.GetOrCreateView("ORDEN DE COMPRA ACTIVO FIJO", "")
        oDocsGenOC.GetOrCreateView("ORDEN DE COMPRA ACTIVO DIFERIDO", "")

        Dim ResultadoDetpo As New List(Of CLS_DepartamentoInfo)
        Dim OCdepto As New CLS_DepartamentoBAL
        ResultadoDetpo = OCdepto.GetEntityObjects()

        If ResultadoDetpo IsNot Nothing Then
            If ResultadoDetpo.Count > 0 Then
                For i = 0 To ResultadoDetpo.Count - 1
                    ' Creates one requisition view per department, keyed by Clave in the same way
                    ' as the department requisition subsets.
                    oDocsGenOC.GetOrCreateView("REQUISICION", ResultadoDetpo(i).Clave.ToString())
                Next

            End If
        End If

        ' The purchase-requisition view is created after the department loop. In this method it
        ' has no per-department variant.
        oDocsGenOC.GetOrCreateView("REQUISICION DE COMPRA", "")
    End Sub

    ''' <summary>
    ''' Runs, in this order: the AfectaExistencia delete, insert and update scripts and the
    ''' AfectaRelacion update script on the inventory document book, then a data-layer configuration
    ''' change, then the ComprasCore AfectaDocumento insert script.
    ''' </summary>
    Private Sub InsertaScriptDefault()
        Dim oDocsGen As New CLS_DocumentoGeneralBAL
        oDocsGen.ExecuteScript_AfectaExistencia_DELETE()
        oDocsGen.ExecuteScript_AfectaExistencia_INSERT()
        oDocsGen.ExecuteScript_AfectaExistencia_UPDATE()
        oDocsGen.ExecuteScript_AfectaRelacion_UPDATE()

        Dim oConfiGen As New DataLayer.CLS_ConfigGeneralDAL
        ' The only step in this method that calls a data-layer class directly instead of a
        ' business class.
        oConfiGen.CambiaInventarioNETxKardex()

        Dim oDocs As New ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL()
        oDocs.ExecuteScript_AfectaDocumento_INSERT()
    End Sub

    ''' <summary>
    ''' Attaches the document and physical-inventory reports to their books, then the purchasing
    ''' document report. In the main sequence it runs right after InsertaReportsDefault.
    ''' </summary>
    Private Sub InsertaReporteEnBook()
        Dim oDocs As New CLS_DocumentoGeneralBAL()
        oDocs.InsertarReporteDocumentoGeneral()

        Dim oInvFis As New CLS_InventarioFisicoBAL()
        oInvFis.InsertarReporteInventarioFisico()


        Dim oDocsOC As New ComprasCore.BusinessLayer.CLS_DocumentoGeneralBAL()
        oDocsOC.InsertarReporteDocumentoGeneral()
    End Sub

    ''' <summary>
    ''' Creates the basic report set. The menu steps later resolve report names such as inv_Kardex
    ''' and COM_FormatoOC with reportBal.GetId.
    ''' </summary>
    Private Sub InsertaReportsDefault()
        Dim reporteBasico As New CLS_BasicReportBAL
        reporteBasico.CreateBasicReports()
    End Sub

    ''' <summary>
    ''' Get-or-create for the product entry view named ViewName. If a template with that name
    ''' already has a positive Id, that Id is returned. Otherwise a new view starts from the fields
    ''' of the eProduct template and is attached to the eProduct book. It is then customized field
    ''' by field (validations, mandatory flags, visibility, read-only state, defaults, captions,
    ''' positions, tab order, help lookups) and saved, and the value returned by Save is the result.
    ''' Errors are rewrapped with the original as inner exception.
    ''' </summary>
    Private Function GetOrCreateVieweProduct(ByVal ViewName As String) As Integer
        Try
            Dim eProductBal As New DefaultBooks.CLS_ProductBAL()
            Dim eProductView As New CLS_View()
            Dim eook As New CoreFoundation.eBook.BusinessLayer.CLS_Book()
            ' The eProduct book supplies both BookId and ParentTemplate of the new view. If
            ' GetBook returns Nothing, reading its Id below raises an error that the Catch
            ' rewraps.
            Dim eProductBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = eook.GetBook("eProduct")

            ' Loading a template by name is how existence is tested. Only a positive Id counts as
            ' an existing view.
            Dim Template As New CLS_Template(ViewName)
            Dim eProductTemplate As New CLS_Template("eProduct")

            If Not Template Is Nothing And Template.Id > 0 Then
                Return Template.Id
            End If

            eProductView.Description = ViewName

            ' The new view starts from the eProduct template's field set. The customizations below
            ' change only the fields fetched by name.
            eProductView.Fields = eProductTemplate.Fields
            eProductView.BookId = eProductBook.Id
            eProductView.ParentTemplate = eProductBook.Id
            ' Personalizar los campos

            Dim Clave As CLS_Template_Fields = eProductView.Fields.GetField("Clave", "E"c)
            ' Every field fetched here is used below without a null check, so the eProduct
            ' template must contain each of these names. A missing name surfaces as an exception
            ' that the Catch rewraps.
            Dim Descripcion As CLS_Template_Fields = eProductView.Fields.GetField("Descripcion", "E"c)
            Dim DescripcionLarga As CLS_Template_Fields = eProductView.Fields.GetField("DescripcionLarga", "E"c)
            Dim IdCategoria As CLS_Template_Fields = eProductView.Fields.GetField("IdCategoria", "E"c)
            Dim ValorUnitario As CLS_Template_Fields = eProductView.Fields.GetField("ValorUnitario", "E"c)
            Dim Impuesto As CLS_Template_Fields = eProductView.Fields.GetField("Impuesto", "E"c)
            Dim IdMoneda As CLS_Template_Fields = eProductView.Fields.GetField("IdMoneda", "E"c)
            Dim CodigoProducto As CLS_Template_Fields = eProductView.Fields.GetField("CodigoProducto", "E"c)
            Dim Medida As CLS_Template_Fields = eProductView.Fields.GetField("Medida", "E"c)
            Dim CveCtaContable As CLS_Template_Fields = eProductView.Fields.GetField("CveCtaContable", "E"c)
            Dim Empaque As CLS_Template_Fields = eProductView.Fields.GetField("Empaque", "E"c)
            Dim Agrupacion1 As CLS_Template_Fields = eProductView.Fields.GetField("Agrupacion1", "E"c)
            Dim Agrupacion2 As CLS_Template_Fields = eProductView.Fields.GetField("Agrupacion2", "E"c)
            Dim CanEmp As CLS_Template_Fields = eProductView.Fields.GetField("CanEmp", "E"c)
            Dim CanUM As CLS_Template_Fields = eProductView.Fields.GetField("CanUM", "E"c)
            Dim CantidadMinima As CLS_Template_Fields = eProductView.Fields.GetField("CantidadMinima", "E"c)
            Dim CantidadMaxima As CLS_Template_Fields = eProductView.Fields.GetField("CantidadMaxima", "E"c)
            Dim PrecioDeVenta2 As CLS_Template_Fields = eProductView.Fields.GetField("PrecioDeVenta2", "E"c)
            Dim PrecioDeVenta3 As CLS_Template_Fields = eProductView.Fields.GetField("PrecioDeVenta3", "E"c)
            Dim PrecioDeVenta4 As CLS_Template_Fields = eProductView.Fields.GetField("PrecioDeVenta4", "E"c)
            Dim Peso As CLS_Template_Fields = eProductView.Fields.GetField("Peso", "E"c)
            Dim Impuestos As CLS_Template_Fields = eProductView.Fields.GetField("Impuestos", "E"c)
            Dim Impuestos_multid As CLS_Template_Fields = eProductView.Fields.GetField("Impuestos_multid", "E"c)

            Dim Exis_TeorC As CLS_Template_Fields = eProductView.Fields.GetField("Exis_TeorC", "E"c)
            Dim Exis_TeorU As CLS_Template_Fields = eProductView.Fields.GetField("Exis_TeorU", "E"c)
            Dim Ult_Prec As CLS_Template_Fields = eProductView.Fields.GetField("Ult_Prec", "E"c)
            Dim fha_ent As CLS_Template_Fields = eProductView.Fields.GetField("fha_ent", "E"c)
            Dim Ult_Prsa As CLS_Template_Fields = eProductView.Fields.GetField("Ult_Prsa", "E"c)
            Dim fhaSal As CLS_Template_Fields = eProductView.Fields.GetField("fhaSal", "E"c)
            Dim PrecioMinimo As CLS_Template_Fields = eProductView.Fields.GetField("PrecioMinimo", "E"c)
            Dim PrecioMaximo As CLS_Template_Fields = eProductView.Fields.GetField("PrecioMaximo", "E"c)
            Dim Ieps As CLS_Template_Fields = eProductView.Fields.GetField("IEPS", "E"c)

            Dim AfectaExistencia As CLS_Template_Fields = eProductView.Fields.GetField("AfectaExistencia", "E"c)

            'Inc. 5.1.0.03 30 Abril 16
            Dim CveDeptoContable As CLS_Template_Fields = eProductView.Fields.GetField("CveDeptoContable", "E"c)

            ' Key and name use named special validations, which are referenced only by these
            ' strings.
            Clave.SpecialValidation = "Inventarios_ValidarClaveArticulo"
            Descripcion.SpecialValidation = "Inventarios_ValidarNombreArticulo"
            ' VAT percentage, the first grouping and IEPS must be entered. Minimum and maximum
            ' price stay optional. AfectaExistencia is made mandatory further down, together with
            ' its default.
            Impuesto.isMandatory = True
            Agrupacion1.isMandatory = True
            Ieps.isMandatory = True
            PrecioMinimo.isMandatory = False
            PrecioMaximo.isMandatory = False

            ' Hide = False shows a field on the form. IdMoneda, CveDeptoContable and the
            ' aggregated Impuestos field are the ones hidden here.
            PrecioMinimo.Hide = False
            PrecioMaximo.Hide = False
            Ieps.Hide = False
            CveDeptoContable.Hide = True

            Impuesto.Hide = False
            IdMoneda.isMandatory = False
            IdMoneda.Hide = True
            Empaque.Hide = False
            Agrupacion1.Hide = False
            Agrupacion2.Hide = False
            CanEmp.Hide = False
            CanUM.Hide = False
            CantidadMinima.Hide = False
            CantidadMaxima.Hide = False
            PrecioDeVenta2.Hide = False
            PrecioDeVenta3.Hide = False
            PrecioDeVenta4.Hide = False
            Peso.Hide = False
            Impuestos.Hide = True 'Inc 3.1.0.8 28 Ene 13
            Exis_TeorC.Hide = False
            Exis_TeorU.Hide = False
            Ult_Prec.Hide = False
            fha_ent.Hide = False
            Ult_Prsa.Hide = False
            fhaSal.Hide = False
            AfectaExistencia.Hide = False

            'Inc 3.1.0.4 25 Nov 12

            Impuestos.Read_Only = False
            ' Stock, last-price and last-movement date fields are shown but read-only. Impuestos
            ' is explicitly left editable, although it is hidden.
            Exis_TeorC.Read_Only = True
            Exis_TeorU.Read_Only = True
            Ult_Prec.Read_Only = True
            fha_ent.Read_Only = True
            Ult_Prsa.Read_Only = True
            fhaSal.Read_Only = True
            ' Stock, VAT, last prices and IEPS default to 0, so a new article starts with no tax
            ' and no stock unless values are entered.
            Exis_TeorC.DefaultValue = 0
            Exis_TeorU.DefaultValue = 0
            Impuesto.DefaultValue = 0
            Ult_Prec.DefaultValue = 0
            Ult_Prsa.DefaultValue = 0
            'Inc 5.1.0.06 04 Nov 16 (Cambio a 0 por default)
            Ieps.DefaultValue = 0

            'Inc 5.1.0.11 19 Agosto 17 (Descripción en Campos de Impuestos en Articulos (Catalogos))
            Ieps.Description = "Porcentaje IEPS"
            Impuesto.Description = "Porentaje IVA"
            ValorUnitario.Description = "Precio Unitario"

            ' The first column sits at X = 5, with rows 21 units apart: Clave at Y = 5,
            ' Descripcion at 26, and so on down to PrecioDeVenta4 at 5 + 16 × 21 = 341. Inserting
            ' a field in this column means shifting every Y below it by 21.
            Clave.Coord_X = 5
            Clave.Coord_Y = 5

            Descripcion.Coord_X = 5
            Descripcion.Coord_Y = 26

            DescripcionLarga.Coord_X = 5
            DescripcionLarga.Coord_Y = 47

            IdCategoria.Coord_X = 5
            IdCategoria.Coord_Y = 68

            ValorUnitario.Coord_X = 5
            ValorUnitario.Coord_Y = 89

            Impuesto.Coord_X = 5
            Impuesto.Coord_Y = 110

            Ieps.Coord_X = 5
            Ieps.Coord_Y = 131

            IdMoneda.Coord_X = 5
            IdMoneda.Coord_Y = 152

            CodigoProducto.Coord_X = 5
            CodigoProducto.Coord_Y = 173


            Medida.Coord_X = 5
            Medida.Coord_Y = 194


            CveCtaContable.Coord_X = 5
            CveCtaContable.Coord_Y = 215


            Empaque.Coord_X = 5
            Empaque.Coord_Y = 236

            Agrupacion1.Coord_X = 5
            Agrupacion1.Coord_Y = 257

            Agrupacion2.Coord_X = 5
            Agrupacion2.Coord_Y = 278

            PrecioDeVenta2.Coord_X = 5
            PrecioDeVenta2.Coord_Y = 299

            PrecioDeVenta3.Coord_X = 5
            PrecioDeVenta3.Coord_Y = 320

            PrecioDeVenta4.Coord_X = 5
            PrecioDeVenta4.Coord_Y = 341

            'Hoja 2
            Impuestos.Coord_X = 388
            Impuestos.Coord_Y = 171

            ' The second group uses two more columns, each also stepping by 21 in Y. The middle
            ' column sits at X 375 to 393, from Y 66 to 213. The right column sits at X 753 to
            ' 766, from Y 10 to 115, and holds the stock and last-movement fields.
            fha_ent.Coord_X = 757
            fha_ent.Coord_Y = 115

            fhaSal.Coord_X = 766
            fhaSal.Coord_Y = 94

            CanEmp.Coord_X = 393
            CanEmp.Coord_Y = 66

            CanUM.Coord_X = 375
            CanUM.Coord_Y = 87

            CantidadMinima.Coord_X = 393
            CantidadMinima.Coord_Y = 108

            CantidadMaxima.Coord_X = 393
            CantidadMaxima.Coord_Y = 129


            Peso.Coord_X = 393
            Peso.Coord_Y = 150

            PrecioMinimo.Coord_X = 393
            PrecioMinimo.Coord_Y = 171

            PrecioMaximo.Coord_X = 393
            PrecioMaximo.Coord_Y = 192

            AfectaExistencia.Coord_X = 393
            AfectaExistencia.Coord_Y = 213

            Impuestos_multid.Coord_X = 303
            Impuestos_multid.Coord_Y = 192

            Exis_TeorC.Coord_X = 757
            Exis_TeorC.Coord_Y = 10

            Exis_TeorU.Coord_X = 757
            Exis_TeorU.Coord_Y = 31

            Ult_Prec.Coord_X = 753
            Ult_Prec.Coord_Y = 52

            Ult_Prsa.Coord_X = 762
            Ult_Prsa.Coord_Y = 73

            ' Tab order runs in steps of 5 from 60 to 135, with IEPS at 25 and AfectaExistencia
            ' placed at 108, between PrecioMaximo (105) and Exis_TeorC (110). Fields not listed
            ' keep whatever tab index the copied field set carries.
            Ieps.TabIndex = 25
            PrecioDeVenta2.TabIndex = 60
            PrecioDeVenta3.TabIndex = 65
            PrecioDeVenta4.TabIndex = 70
            CanEmp.TabIndex = 75
            CanUM.TabIndex = 80
            CantidadMinima.TabIndex = 85
            CantidadMaxima.TabIndex = 90
            Peso.TabIndex = 95
            PrecioMinimo.TabIndex = 100
            PrecioMaximo.TabIndex = 105
            AfectaExistencia.TabIndex = 108
            Exis_TeorC.TabIndex = 110
            Exis_TeorU.TabIndex = 115
            Ult_Prec.TabIndex = 120
            Ult_Prsa.TabIndex = 125
            fhaSal.TabIndex = 130
            fha_ent.TabIndex = 135

            ' AfectaExistencia is mandatory and defaults to "S". Its allowed values come from the
            ' Si/No help attached below.
            AfectaExistencia.isMandatory = True
            AfectaExistencia.DefaultValue = "S"

            ' Configurar CatalogoOrigen y CampoOrigen
            Dim oUnidadEmpaqueBAL As New CLS_UnidadEmpaqueBAL()
            ' Unit and packaging use the same help lookup, the one returned for the unit/packaging
            ' catalog, so both fields pick from the same list.
            Medida.HelpId = oUnidadEmpaqueBAL.GetHelp_UnidadEmpaque()
            Empaque.HelpId = Medida.HelpId

            Dim oGrupoArticulo As New CLS_GrupoArticuloBAL()
            Agrupacion1.HelpId = oGrupoArticulo.GetHelp_GrupoArticulo()

            Dim oSiNoBAL As New CLS_SiNoBAL()
            AfectaExistencia.HelpId = oSiNoBAL.GetHelp_SiNo()

            ' The account and accounting-department helps come from the shared eBook DefaultBooks
            ' classes. The account help comes from a Shared method, the department help from an
            ' instance.
            CveCtaContable.HelpId = CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL.GetHelp_CuentaNivel8()


            Dim deptoContableBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_DepartamentoBAL()
            CveDeptoContable.HelpId = deptoContableBAL.GetHelp_DepartamentoNivel8()

            ' Guardar el template
            Return eProductView.Save()
        Catch ex As Exception
            ' Unlike the other methods in this class, the wrapped exception keeps the original as
            ' InnerException.
            Dim msg As String = String.Format("CLS_ChkInventBAL.GetOrCreateVieweProduct: {0}", ex.Message)
            Throw New Exception(msg, ex)
        End Try
    End Function

    ''' <summary>
    ''' Public get-or-create for the subset over the view named ViewName, with code "SubSet-" &amp;
    ''' ViewName ("SubSet-ARTICULOS" for ARTICULOS). An existing subset is returned as found.
    ''' Otherwise, if a template with that name has a positive Id, a new subset pointing at it is
    ''' saved and returned with its new Id. If no such template exists, the method returns Nothing,
    ''' and the later menu lookups of .Id on that code would then fail.
    ''' </summary>
    Public Function GetOrCreateSubsetProduct(ByVal ViewName As String) As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
        Dim oSubSetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing
        Dim SubSetBal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet()
        Dim oSubSet As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = SubSetBal.GetSubSetConfiguration("SubSet-" & ViewName)
        If Not (oSubSet Is Nothing) Then
            oSubSetInfo = oSubSet
        Else
            Dim oView As New CoreFoundation.eBook.BusinessLayer.CLS_Template(ViewName)

            Dim ViewId As Integer = oView.Id
            If ViewId > 0 Then
                oSubSet = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo()
                With oSubSet
                    .Code = "SubSet-" & ViewName
                    ' SourceId carries the template Id of the view found above, which binds the
                    ' subset to that view.
                    .SourceType = 2
                    .SourceId = ViewId
                    .Title = ViewName
                    ' The Excel export and preview buttons are shown and the email button is
                    ' hidden. Records can be added and edited.
                    .DisplayEmailButton = False
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .AllowNew = True
                    .AllowEdit = True
                    .ReadOnly = False
                End With

                ' Save returns the new Id, which is written back so the caller receives a subset
                ' with a usable Id.
                oSubSet.Id = SubSetBal.Save(oSubSet)
                oSubSetInfo = oSubSet
            End If
        End If
        Return oSubSetInfo
    End Function

    ''' <summary>
    ''' Builds the purchasing menu tree once. It searches for a root menu with ProgramCode COMPRAS
    ''' and ParentId 0, and does nothing when one is found. Otherwise it creates the configuration,
    ''' daily operation, monthly, reports, processes and manuals branches. Each SUBSET option stores
    ''' the Id of a subset fetched by code, each REPORTE option the Id of a report fetched by name,
    ''' and the supplier catalog the integrator Id, so all of those must already exist. Errors are
    ''' rethrown with the method name prefixed.
    ''' </summary>
    Private Sub VerifyCompMenu()
        Try
            '-----------ComprasNET
            ' Crear la configuración para el Integrador
            Dim oMenumComp As New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo()
            Dim oBook As New CoreFoundation.eBook.BusinessLayer.CLS_Book()
            Dim SubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            Dim reportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim IntegradorConfigBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL()
            Dim Provider As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL()
            ' The integrator is required by the supplier catalog option. A Nothing result stops
            ' the menu build with an error before any menu item is written.
            Dim ConfigIntegrator As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo = Provider.GetOrCreateDefaultIntegrador()
            If ConfigIntegrator Is Nothing Then
                Throw New Exception("No fue posible encontrar la configuración del Integrador para book de eSupplier")
            End If

            Dim oMenuBal As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU()

            oMenumComp.ProgramCode = m_AssemblyCodeComp
            oMenumComp.ParentId = 0
            ' The search uses the ProgramCode and ParentId 0 set on oMenumComp. Any match skips
            ' the whole build, so options added to this method later will not appear in an
            ' installation that already has the menu.
            Dim resultado As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo) = oMenuBal.FindBy(oMenumComp)
            If resultado Is Nothing OrElse resultado.Count = 0 Then
                'Se crea el menu de compras
                Dim idMenuComp As Integer = oMenuBal.CreateMenuItem(0, m_AssemblyNameComp, m_AssemblyDescriptionComp, m_AssemblyCodeComp)
                ' Item Ids chain the tree: each CreateMenuItem returns the Id used as ParentId of
                ' its children. Configuración hangs under the root, and Configuración Básica under
                ' Configuración.
                Dim idMenuConfigComp As Integer = oMenuBal.CreateMenuItem(idMenuComp, "Configuración", "", m_AssemblyCodeComp)
                Dim idMenuConfigBasicaComp As Integer = oMenuBal.CreateMenuItem(idMenuConfigComp, "Configuración Básica", "", m_AssemblyCodeComp)
                ' Uses the inventory configuration subset SubSet-INV_Config_General rather than a
                ' purchasing-specific one.
                Dim idMenuOptionDatosGenComp As Integer = oMenuBal.CreateMenuOption(idMenuConfigBasicaComp, "Datos generales", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_Config_General").Id, Nothing, "", m_AssemblyCodeComp)
                Dim idMenuOptionCatProvComp As Integer = oMenuBal.CreateMenuOption(idMenuConfigBasicaComp, "Catálogo de Proveedores", "", "INTEGRADOR", ConfigIntegrator.Id, CLS_Image.ConvertImageToByteArray(My.Resources.Group, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp)
                Dim idMenuOptionCatArticulosComp As Integer = oMenuBal.CreateMenuOption(idMenuConfigBasicaComp, "Catálogo de artículos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-ARTICULOS").Id, Nothing, "", m_AssemblyCodeComp)

                Dim idMenuConfigAvanzCop As Integer = oMenuBal.CreateMenuItem(idMenuConfigComp, "Configuración Avanzada", "", m_AssemblyCodeComp)
                Dim idMenuOptionTipoDocComp As Integer = oMenuBal.CreateMenuOption(idMenuConfigAvanzCop, "Tipo de Documento", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_TipoDocumento").Id, Nothing, "", m_AssemblyCodeComp)
                Dim idMenuOptionEstatDocComp As Integer = oMenuBal.CreateMenuOption(idMenuConfigAvanzCop, "Estatus Documento", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_Estatus").Id, Nothing, "", m_AssemblyCodeComp)
                Dim idMenuOptionLstPreComp As Integer = oMenuBal.CreateMenuOption(idMenuConfigAvanzCop, "Lista de Precios Compra", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-COM_ListaPrecios").Id, Nothing, "", m_AssemblyCodeComp)
                Dim idMenuOptionPrioridadComp As Integer = oMenuBal.CreateMenuOption(idMenuConfigAvanzCop, "Prioridades de Documento", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-COM_Prioridad").Id, Nothing, "", m_AssemblyCodeComp)


                Dim idMenuOperation As Integer = oMenuBal.CreateMenuItem(idMenuComp, "Operación", "", m_AssemblyCodeComp)
                Dim idMenuOperationDay As Integer = oMenuBal.CreateMenuItem(idMenuOperation, "Diaria", "", m_AssemblyCodeComp)

                Dim idOperatChildReq As Integer = oMenuBal.CreateMenuItem(idMenuOperationDay, "Requisiciones", "", m_AssemblyCodeComp)
                Dim idChildReqTodos As Integer = oMenuBal.CreateMenuItem(idOperatChildReq, "Todos Deptos", "", m_AssemblyCodeComp)
                Dim idMenuOptionReqActivosCom As Integer = oMenuBal.CreateMenuOption(idChildReqTodos, "Todos Deptos-Activos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-REQUISICION-ACTIVOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Req_Deptos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp)
                Dim idMenuOptionReqHistCom As Integer = oMenuBal.CreateMenuOption(idChildReqTodos, "Históricos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-REQUISICION-HISTORICOS").Id, Nothing, "", m_AssemblyCodeComp)
                Dim oDepartamento As New CLS_DepartamentoBAL()
                Dim ResultadoDetpoCom As New List(Of CLS_DepartamentoInfo)
                ' The departments are read again here. Each one gets its own submenu, captioned
                ' with its Descripcion, holding an active and a historical option.
                ResultadoDetpoCom = oDepartamento.GetEntityObjects()

                If ResultadoDetpoCom IsNot Nothing Then
                    If ResultadoDetpoCom.Count > 0 Then
                        For i = 0 To ResultadoDetpoCom.Count - 1
                            Dim idChildReqDeptoCom As Integer = oMenuBal.CreateMenuItem(idOperatChildReq, ResultadoDetpoCom(i).Descripcion.ToString(), "", m_AssemblyCodeComp)
                            ' The subset code joins the Clave with no separator: Clave 12 gives
                            ' "SubSet-REQUISICION12-ACTIVOS". The department loop in
                            ' InsertaSubSetDefault must already have produced that subset.
                            Dim idMenuOptionReqActivosCom2 As Integer = oMenuBal.CreateMenuOption(idChildReqDeptoCom, ResultadoDetpoCom(i).Descripcion + "-Activos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-REQUISICION" + ResultadoDetpoCom(i).Clave.ToString() + "-ACTIVOS").Id, Nothing, "", m_AssemblyCodeComp)
                            Dim idMenuOptionReqHistCom2 As Integer = oMenuBal.CreateMenuOption(idChildReqDeptoCom, "Históricos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-REQUISICION" + ResultadoDetpoCom(i).Clave.ToString() + "-HISTORICOS").Id, Nothing, "", m_AssemblyCodeComp)

                        Next

                    End If
                End If

                ' Warehouse requisitions and purchase requisitions each get an active and a
                ' historical option. Only the active captions are used by the ribbon.
                Dim idOperatChildReqAlm As Integer = oMenuBal.CreateMenuItem(idMenuOperationDay, "Req. De Almacen", "", m_AssemblyCodeComp)
                Dim idMenuOptionReqAlmApto As Integer = oMenuBal.CreateMenuOption(idOperatChildReqAlm, "Req. De Almacen-Activos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-REQUISICION A ALMACEN-ACTIVOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Req_Almacen, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp)
                Dim idMenuOptionReqAlmHis As Integer = oMenuBal.CreateMenuOption(idOperatChildReqAlm, "Históricos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-REQUISICION A ALMACEN-HISTORICOS").Id, Nothing, "", m_AssemblyCodeComp)

                Dim idOperatChildReqCompra As Integer = oMenuBal.CreateMenuItem(idMenuOperationDay, "Req. De Compra", "", m_AssemblyCodeComp)
                Dim idMenuOptionReqCompraApto As Integer = oMenuBal.CreateMenuOption(idOperatChildReqCompra, "Req. De Compra-Activos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-REQUISICION DE COMPRA-ACTIVOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Req_Compras, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp)
                Dim idMenuOptionReqCompraHis As Integer = oMenuBal.CreateMenuOption(idOperatChildReqCompra, "Históricos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-REQUISICION DE COMPRA-HISTORICOS").Id, Nothing, "", m_AssemblyCodeComp)
                ' ----- Orden de compra
                Dim idOperationParentOCompras As Integer = oMenuBal.CreateMenuItem(idMenuOperationDay, "Orden de Compra", "", m_AssemblyCodeComp)
                ' The four purchase-order kinds (supplies, services, fixed assets, deferred
                ' assets) follow the same pattern, with the same icon on the active and the
                ' historical option.
                Dim idOperatOCinsumos As Integer = oMenuBal.CreateMenuItem(idOperationParentOCompras, "Insumos", "", m_AssemblyCodeComp)
                Dim idMenuOptionOCINsActv As Integer = oMenuBal.CreateMenuOption(idOperatOCinsumos, "OC Insumos-Activos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA-ACTIVOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.OC_Insumos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp)
                Dim idMenuOptionOCinsHist As Integer = oMenuBal.CreateMenuOption(idOperatOCinsumos, "OC Insumos-Históricos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA-HISTORICOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.OC_Insumos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp)

                Dim idOperatOCservicios As Integer = oMenuBal.CreateMenuItem(idOperationParentOCompras, "Servicios", "", m_AssemblyCodeComp)
                Dim idMenuOptionOCServiciosActv As Integer = oMenuBal.CreateMenuOption(idOperatOCservicios, "OC Servicios-Activos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA SERVICIOS-ACTIVOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.OC_Servicios, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp)
                Dim idMenuOptionOCServiciosHist As Integer = oMenuBal.CreateMenuOption(idOperatOCservicios, "OC Servicios-Históricos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA SERVICIOS-HISTORICOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.OC_Servicios, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp)

                Dim idOperatOCActFijo As Integer = oMenuBal.CreateMenuItem(idOperationParentOCompras, "Activos Fijos", "", m_AssemblyCodeComp)
                Dim idMenuOptionOCFijosActv As Integer = oMenuBal.CreateMenuOption(idOperatOCActFijo, "OC Fijos-Activos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA ACTIVO FIJO-ACTIVOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.OC_Activos_Fijos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp)
                Dim idMenuOptionOCFijosHist As Integer = oMenuBal.CreateMenuOption(idOperatOCActFijo, "OC Fijos-Históricos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA ACTIVO FIJO-HISTORICOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.OC_Activos_Fijos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp)

                Dim idOperatOCActDif As Integer = oMenuBal.CreateMenuItem(idOperationParentOCompras, "Activos Diferidos", "", m_AssemblyCodeComp)
                Dim idMenuOptionOCDifActv As Integer = oMenuBal.CreateMenuOption(idOperatOCActDif, "OC Diferidos-Activos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA ACTIVO DIFERIDO-ACTIVOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.OC_Difridos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp)
                Dim idMenuOptionOCDifHis As Integer = oMenuBal.CreateMenuOption(idOperatOCActDif, "OC Diferidos-Históricos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-ORDEN DE COMPRA ACTIVO DIFERIDO-HISTORICOS").Id, CLS_Image.ConvertImageToByteArray(My.Resources.OC_Difridos, System.Drawing.Imaging.ImageFormat.Png), "", m_AssemblyCodeComp)

                Dim idMenuOperationMon As Integer = oMenuBal.CreateMenuItem(idMenuOperation, "Mensual", "", m_AssemblyCodeComp)

                Dim idMenuReportes As Integer = oMenuBal.CreateMenuItem(idMenuComp, "Reportes", "", m_AssemblyCodeComp)
                Dim idMenuReportesBasicos As Integer = oMenuBal.CreateMenuItem(idMenuReportes, "Básicos", "", m_AssemblyCodeComp)
                ' Report options store the Id returned by reportBal.GetId for the named report.
                ' The reports are created by earlier steps of ExecuteAssemblyBookStructure.
                Dim idMenuOptionReportesReqxPriorComp As Integer = oMenuBal.CreateMenuOption(idMenuReportesBasicos, "Req. X Prioridad", "", "REPORTE", reportBal.GetId("COM_ReqEspeciales"), Nothing, "", m_AssemblyCodeComp)
                Dim idMenuOptionReportesFormatRC As Integer = oMenuBal.CreateMenuOption(idMenuReportesBasicos, "Formato de Req. Compra", "", "REPORTE", reportBal.GetId("COM_FormatoRC"), Nothing, "", m_AssemblyCodeComp)
                Dim idMenuOptionReportesFormatOC As Integer = oMenuBal.CreateMenuOption(idMenuReportesBasicos, "Formato de Orden de Compra", "", "REPORTE", reportBal.GetId("COM_FormatoOC"), Nothing, "", m_AssemblyCodeComp)
                Dim idMenuOptionReportesOCXFecha As Integer = oMenuBal.CreateMenuOption(idMenuReportesBasicos, "Ordenes de Compra X Fechas", "", "REPORTE", reportBal.GetId("COM_OCXFECHA"), Nothing, "", m_AssemblyCodeComp)


                Dim idMenuProcessCOMP As Integer = oMenuBal.CreateMenuItem(idMenuComp, "Procesos", "", m_AssemblyCodeComp)
                ' EXE options run INVENT.EXE with an argument template. The trailing words here
                ' (CIERRECOM, ABRECOM, CHKCOM) differ from the ones used by the inventory menu
                ' (CIERRE, APERTURA, CHK).
                Dim idMenuOptionProcessCierreDiaCOMP As Integer = oMenuBal.CreateMenuOption(idMenuProcessCOMP, "Cierre de Día", "", "EXE", "INVENT.EXE", "&USR &PASS CIERRECOM", Nothing, "", m_AssemblyCodeComp)
                Dim idMenuOptionProcessAperturaDiaCOMP As Integer = oMenuBal.CreateMenuOption(idMenuProcessCOMP, "Apertura de Día", "", "EXE", "INVENT.EXE", "&USR &PASS ABRECOM", Nothing, "", m_AssemblyCodeComp)
                Dim idMenuOptionProcessVerificarTablasCOMP As Integer = oMenuBal.CreateMenuOption(idMenuProcessCOMP, "Verificar tablas", "", "EXE", "INVENT.EXE", "&USR &PASS CHKCOM", Nothing, "", m_AssemblyCodeComp)

                Dim idMenuVideosCOMP As Integer = oMenuBal.CreateMenuItem(idMenuComp, "Manuales y Videos", "", m_AssemblyCodeComp)

            End If
        Catch ex As Exception
            ' Errors are rethrown with the method name prefixed and without the original exception
            ' attached.
            Dim msg As String = String.Format("CLS_ChkInvent.VerifyCompMenu: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the inventory menu tree once, keyed by ProgramCode INVENT at root level, using the
    ''' same get-Id-by-code pattern as VerifyCompMenu. Branches: configuration (setup wizard, basic
    ''' and advanced catalogs), daily operation (entries, exits, transfers), monthly physical
    ''' inventory, basic and analytical reports, processes (day close and open, stock recalculation,
    ''' accounting postings, requisition generation, status change, table check), and manuals.
    ''' </summary>
    Private Sub VerifyInventMenu()
        Try
            ' Crear la configuración para el Integrador
            Dim oMenum As New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo()
            Dim BookBal As New CoreFoundation.eBook.BusinessLayer.CLS_Book()
            Dim SubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            Dim reportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim IntegradorConfigBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL()
            Dim Provider As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL()
            Dim ConfigIntegrator As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo = Provider.GetOrCreateDefaultIntegrador()
            If ConfigIntegrator Is Nothing Then
                Throw New Exception("No fue posible encontrar la configuración del Integrador para book de eSupplier")
            End If

            oMenum.ProgramCode = m_Assembly
            oMenum.ParentId = 0
            Dim oMenuBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU()
            Dim resultado As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo) = oMenuBAL.FindBy(oMenum)
            If resultado Is Nothing OrElse resultado.Count = 0 Then
                'Se crea el menu de inventarios
                Dim idMenu As Integer = oMenuBAL.CreateMenuItem(0, m_AssemblyName, m_AssemblyDescription, m_Assembly)
                Dim idMenuConfig As Integer = oMenuBAL.CreateMenuItem(idMenu, "Configuración", "", m_Assembly)
                Dim idMenuInicializaSist As Integer = oMenuBAL.CreateMenuItem(idMenuConfig, "Inicializa Sistema", "", m_Assembly)
                ' The setup wizard is the only option that uses mDefaultExe. String.Format("{0}",
                ' ...) passes its value through unchanged.
                Dim idMenuIniSist As Integer = oMenuBAL.CreateMenuOption(idMenuInicializaSist, "Asistente de configuracion Inicial", "", "EXE", String.Format("{0}", mDefaultExe), "&USR &PASS ASISTENTE", Nothing, "", m_Assembly)
                Dim idMenuConfigBasica As Integer = oMenuBAL.CreateMenuItem(idMenuConfig, "Configuración Básica", "", m_Assembly)
                ' Each catalog option reads a subset coded SubSet-INV_ plus the book name and
                ' takes its .Id directly, so a missing subset stops the whole menu build.
                Dim idMenuOptionDepartamentos As Integer = oMenuBAL.CreateMenuOption(idMenuConfigBasica, "Departamentos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_Departamentos").Id, Nothing, "", m_Assembly)
                Dim idMenuOptionCatalProv As Integer = oMenuBAL.CreateMenuOption(idMenuConfigBasica, "Catálogo de Proveedores", "", "INTEGRADOR", ConfigIntegrator.Id, CLS_Image.ConvertImageToByteArray(My.Resources.Group, System.Drawing.Imaging.ImageFormat.Png), "", m_Assembly)

                Dim idMenuOptionGrupoArticulos As Integer = oMenuBAL.CreateMenuOption(idMenuConfigBasica, "Grupo de artículos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_Grupos").Id, Nothing, "", m_Assembly)
                Dim idMenuOptionMarcaArticulos As Integer = oMenuBAL.CreateMenuOption(idMenuConfigBasica, "Marcas de artículos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_Marcas").Id, Nothing, "", m_Assembly)
                Dim idMenuOptionUniEmpaque As Integer = oMenuBAL.CreateMenuOption(idMenuConfigBasica, "Unidad y empaque", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_UnidadEmpaque").Id, Nothing, "", m_Assembly)
                ' Uses the same SubSet-ARTICULOS subset as the purchasing menu, the one created by
                ' GetOrCreateSubsetProduct.
                Dim idMenuOptionCatalArticulos As Integer = oMenuBAL.CreateMenuOption(idMenuConfigBasica, "Catálogo de artículos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-ARTICULOS").Id, Nothing, "", m_Assembly)
                Dim idMenuOptionDatosGen As Integer = oMenuBAL.CreateMenuOption(idMenuConfigBasica, "Datos generales", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_Config_General").Id, Nothing, "", m_Assembly)
                Dim idMenuOptionTablaAlmacenes As Integer = oMenuBAL.CreateMenuOption(idMenuConfigBasica, "Tabla de almacenes", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_Almacenes").Id, Nothing, "", m_Assembly)

                Dim idMenuConfigAvanz As Integer = oMenuBAL.CreateMenuItem(idMenuConfig, "Configuración Avanzada", "", m_Assembly)
                Dim idMenuOptionSiNo As Integer = oMenuBAL.CreateMenuOption(idMenuConfigAvanz, "Si o No", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_SiNo").Id, Nothing, "", m_Assembly)
                Dim idMenuOptionEntradaSalida As Integer = oMenuBAL.CreateMenuOption(idMenuConfigAvanz, "Entrada o salida", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_EntradaSalida").Id, Nothing, "", m_Assembly)
                Dim idMenuOptionControlPrecio As Integer = oMenuBAL.CreateMenuOption(idMenuConfigAvanz, "Control de precio", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_ControlPrecio").Id, Nothing, "", m_Assembly)
                Dim idMenuOptionTipoIVA As Integer = oMenuBAL.CreateMenuOption(idMenuConfigAvanz, "Tipo de IVA", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_TipoIVA").Id, Nothing, "", m_Assembly)
                Dim idMenuTipoAlmacen As Integer = oMenuBAL.CreateMenuOption(idMenuConfigAvanz, "Tipo de Almacén", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_TipoAlmacen").Id, Nothing, "", m_Assembly)
                Dim idMenuOptionTipoDoc As Integer = oMenuBAL.CreateMenuOption(idMenuConfigAvanz, "Tipo de Documento", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_TipoDocumento").Id, Nothing, "", m_Assembly)
                Dim idMenuTipoDescuento As Integer = oMenuBAL.CreateMenuOption(idMenuConfigAvanz, "Tipo de Descuento", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_TipoDescuento").Id, Nothing, "", m_Assembly)
                Dim idMenuOptionEstatDoc As Integer = oMenuBAL.CreateMenuOption(idMenuConfigAvanz, "Estatus Documento", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_Estatus").Id, Nothing, "", m_Assembly)
                Dim idMenuOptionDocGral As Integer = oMenuBAL.CreateMenuOption(idMenuConfigAvanz, "Documento General", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_DocumentoGeneral").Id, Nothing, "", m_Assembly)
                Dim idMenuOptionDiasCred As Integer = oMenuBAL.CreateMenuOption(idMenuConfigAvanz, "Días de Crédito", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_DiasCredito").Id, Nothing, "", m_Assembly)
                Dim idMenuOptionTipoOrd As Integer = oMenuBAL.CreateMenuOption(idMenuConfigAvanz, "Tipo de Ordenación", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_TipoOrdenacion").Id, Nothing, "", m_Assembly)

                Dim idMenuOperation As Integer = oMenuBAL.CreateMenuItem(idMenu, "Operación", "", m_Assembly)
                Dim idMenuOperationDay As Integer = oMenuBAL.CreateMenuItem(idMenuOperation, "Diaria", "", m_Assembly)

                'SubMenuEntradas

                Dim idMenuOperationEntradas As Integer = oMenuBAL.CreateMenuItem(idMenuOperationDay, "Entradas", "", m_Assembly)
                ' The entry and exit option captions are the exact strings
                ' VerifyInventarioNETRibbon looks up in the option table, for example "Entrada por
                ' compra".
                Dim idMenuEntradaxCompra As Integer = oMenuBAL.CreateMenuOption(idMenuOperationEntradas, "Entrada por compra", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-ENTRADA POR COMPRA").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Entrada, System.Drawing.Imaging.ImageFormat.Png), "", m_Assembly)
                Dim idmenuDevolucionAdepto As Integer = oMenuBAL.CreateMenuOption(idMenuOperationEntradas, "Devolución a Departamento", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-DEVOLUCION A DEPARTAMENTO").Id, CLS_Image.ConvertImageToByteArray(My.Resources.DevolucionaDepto, System.Drawing.Imaging.ImageFormat.Png), "", m_Assembly)
                Dim idMenuEntradaDirecta As Integer = oMenuBAL.CreateMenuOption(idMenuOperationEntradas, "Entrada directa", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-ENTRADA DIRECTA").Id, CLS_Image.ConvertImageToByteArray(My.Resources.SalidaDirecta, System.Drawing.Imaging.ImageFormat.Png), "", m_Assembly)
                Dim idMenuEntradaAjus As Integer = oMenuBAL.CreateMenuOption(idMenuOperationEntradas, "Ajuste inv. entrada", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-AJUSTE INV. ENTRADA").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Ajuste_ent_sal, System.Drawing.Imaging.ImageFormat.Png), "", m_Assembly)
                Dim idMenuEntradaTraspaso As Integer = oMenuBAL.CreateMenuOption(idMenuOperationEntradas, "Entrada por traspaso", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-ENTRADA POR TRASPASO").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Salidaxtraspaso, System.Drawing.Imaging.ImageFormat.Png), "", m_Assembly)


                'SubMenu Salidas

                Dim idMenuOperationSalidas As Integer = oMenuBAL.CreateMenuItem(idMenuOperationDay, "Salidas", "", m_Assembly)
                Dim idMenuSalidadepto As Integer = oMenuBAL.CreateMenuOption(idMenuOperationSalidas, "Salida a departamento", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-SALIDA A DEPARTAMENTO").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Salida, System.Drawing.Imaging.ImageFormat.Png), "", m_Assembly)
                Dim idMenuSalidaDevolprov As Integer = oMenuBAL.CreateMenuOption(idMenuOperationSalidas, "Devolución a proveedor", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-DEVOLUCION AL PROVEEDOR").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Devolucion, System.Drawing.Imaging.ImageFormat.Png), "", m_Assembly)
                Dim idMenuSalidaDirecta As Integer = oMenuBAL.CreateMenuOption(idMenuOperationSalidas, "Salida Directa", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-SALIDA DIRECTA").Id, CLS_Image.ConvertImageToByteArray(My.Resources.SalidaDirecta, System.Drawing.Imaging.ImageFormat.Png), "", m_Assembly)
                Dim IdMenuSalidaAjuste As Integer = oMenuBAL.CreateMenuOption(idMenuOperationSalidas, "Ajuste inv. salida", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-AJUSTE INV. SALIDA").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Ajuste_ent_sal, System.Drawing.Imaging.ImageFormat.Png), "", m_Assembly)
                Dim idMenuSalidaTraspaso As Integer = oMenuBAL.CreateMenuOption(idMenuOperationSalidas, "Salida por traspaso", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-SALIDA POR TRASPASO").Id, CLS_Image.ConvertImageToByteArray(My.Resources.Salidaxtraspaso, System.Drawing.Imaging.ImageFormat.Png), "", m_Assembly)


                ' ----- Activos - históricos
                Dim idMenuOperationSalTraspaso As Integer = oMenuBAL.CreateMenuItem(idMenuOperationDay, "Salida por Traspas", "", m_Assembly)
                ' The transfer and physical-inventory options use subset codes with -Activo and
                ' -Historico suffixes, unlike the -ACTIVOS and -HISTORICOS codes of the purchasing
                ' documents.
                Dim idMenuOptionSalaTraspApto As Integer = oMenuBAL.CreateMenuOption(idMenuOperationSalTraspaso, "Activos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_TraspasoAlmacen-Activo").Id, Nothing, "", m_Assembly)
                Dim idMenuOptionSalaTraspHist As Integer = oMenuBAL.CreateMenuOption(idMenuOperationSalTraspaso, "Historicos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_TraspasoAlmacen-Historico").Id, Nothing, "", m_Assembly)

                Dim idMenuOperationMon As Integer = oMenuBAL.CreateMenuItem(idMenuOperation, "Mensual", "", m_Assembly)

                Dim idMenuOperationInvFis As Integer = oMenuBAL.CreateMenuItem(idMenuOperationMon, "Inventario Fisico", "", m_Assembly)
                'Inc 3.1.0.6 05 Ene 13
                Dim idMenuOptionInvFisApto As Integer = oMenuBAL.CreateMenuOption(idMenuOperationInvFis, "Activos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_InventarioFisico-Activo").Id, Nothing, "", m_Assembly)
                Dim idMenuOptionInvFisHis As Integer = oMenuBAL.CreateMenuOption(idMenuOperationInvFis, "Historicos", "", "SUBSET", SubSetBAL.GetSubSetConfiguration("SubSet-INV_InventarioFisico-Historico").Id, Nothing, "", m_Assembly)
                Dim idMenuGenInvIni1 As Integer = oMenuBAL.CreateMenuOption(idMenuOperationInvFis, "Genera Inventario Fisico Inicial", "", "EXE", "INVENT.EXE", "&USR &PASS INVFISICO", Nothing, "", m_Assembly)

                Dim idMenuReportes As Integer = oMenuBAL.CreateMenuItem(idMenu, "Reportes", "", m_Assembly)
                Dim idMenuReportesBasicos As Integer = oMenuBAL.CreateMenuItem(idMenuReportes, "Basicos", "", m_Assembly)
                Dim idMenuOptionReportesCatArt As Integer = oMenuBAL.CreateMenuOption(idMenuReportesBasicos, "Catálogos de artículos", "", "REPORTE", reportBal.GetId("inv_CatalogodeArticulos"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesCatArtGrupos As Integer = oMenuBAL.CreateMenuOption(idMenuReportesBasicos, "Catálogos de artículos Por Grupos", "", "REPORTE", reportBal.GetId("inv_CatalogodeArticulosXGrupos"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesEntradaSalida As Integer = oMenuBAL.CreateMenuOption(idMenuReportesBasicos, "Entradas y Salidas", "", "REPORTE", reportBal.GetId("inv_EntradasySalidas"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesEntradaSalidaDoc As Integer = oMenuBAL.CreateMenuOption(idMenuReportesBasicos, "Entradas y Salidas Por Documento", "", "REPORTE", reportBal.GetId("inv_EntradasySalidasDoc"), Nothing, "", m_Assembly)
                ' The Kardex report option takes its caption from m_AssemblyName.
                Dim idMenuOptionReportesKardex As Integer = oMenuBAL.CreateMenuOption(idMenuReportesBasicos, m_AssemblyName, "", "REPORTE", reportBal.GetId("inv_Kardex"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesMov As Integer = oMenuBAL.CreateMenuOption(idMenuReportesBasicos, "Movimientos", "", "REPORTE", reportBal.GetId("inv_Existencia"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesExist As Integer = oMenuBAL.CreateMenuOption(idMenuReportesBasicos, "Existencias", "", "REPORTE", reportBal.GetId("inv_ExistenciaEx"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesExistGrupo As Integer = oMenuBAL.CreateMenuOption(idMenuReportesBasicos, "Existencias Por Grupo", "", "REPORTE", reportBal.GetId("inv_ExistenciaXGrupo"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesFormatoInvFis As Integer = oMenuBAL.CreateMenuOption(idMenuReportesBasicos, "Formato de Inventario Físico", "", "REPORTE", reportBal.GetId("inv_FormatoInvFisico"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesFormatInvGrupos As Integer = oMenuBAL.CreateMenuOption(idMenuReportesBasicos, "Formato de Inventario Físico Grupos", "", "REPORTE", reportBal.GetId("inv_FormatoInventarioFisico"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesExistes As Integer = oMenuBAL.CreateMenuOption(idMenuReportesBasicos, "Reporte Final de Existencia", "", "REPORTE", reportBal.GetId("inv_ExistenciaFinal"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesArtFalta As Integer = oMenuBAL.CreateMenuOption(idMenuReportesBasicos, "Art. No Capturados en Inv. Físico", "", "REPORTE", reportBal.GetId("inv_ArtFaltaCapturar"), Nothing, "", m_Assembly)
                'Inc 3.1.0.5 27 Nov 12
                Dim idMenuReportesAnaliticos As Integer = oMenuBAL.CreateMenuItem(idMenuReportes, "Analíticos", "", m_Assembly)
                Dim idMenuOptionReportesCostoDepto As Integer = oMenuBAL.CreateMenuOption(idMenuReportesAnaliticos, "Costo por Departamento", "", "REPORTE", reportBal.GetId("inv_CostoXDepto"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesCanMinMax As Integer = oMenuBAL.CreateMenuOption(idMenuReportesAnaliticos, "Máximos y Mínimos Por Grupos", "", "REPORTE", reportBal.GetId("inv_MaximosYMinimos"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesCostoArtXDeptoXGrupoDet As Integer = oMenuBAL.CreateMenuOption(idMenuReportesAnaliticos, "Costo Artículos Por Departamento", "", "REPORTE", reportBal.GetId("inv_CostoArtXDeptoXGrupoDet"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesCostoXTraspaso As Integer = oMenuBAL.CreateMenuOption(idMenuReportesAnaliticos, "Costo Salidas Por Traspaso", "", "REPORTE", reportBal.GetId("inv_SalidasXTraspaso"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesArtLentoMovimientos As Integer = oMenuBAL.CreateMenuOption(idMenuReportesAnaliticos, "Artículos de Lento Desplazamiento", "", "REPORTE", reportBal.GetId("inv_ArticulosLentoMovimiento"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesCostoArtXProv As Integer = oMenuBAL.CreateMenuOption(idMenuReportesAnaliticos, "Costo de Artículos Por Proveedor", "", "REPORTE", reportBal.GetId("inv_CostoXProveedor"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesCambioPrecios As Integer = oMenuBAL.CreateMenuOption(idMenuReportesAnaliticos, "Aumento de Precios", "", "REPORTE", reportBal.GetId("inv_CambioPrecios"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesReposicionStock As Integer = oMenuBAL.CreateMenuOption(idMenuReportesAnaliticos, "Reposición de Stock", "", "REPORTE", reportBal.GetId("inv_ReposicionStock"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesAnaliticoCxP As Integer = oMenuBAL.CreateMenuOption(idMenuReportesAnaliticos, "Analítico CXP", "", "REPORTE", reportBal.GetId("inv_AnaliticoCXP"), Nothing, "", m_Assembly)
                Dim idMenuOptionReportesEntradasXProveedor As Integer = oMenuBAL.CreateMenuOption(idMenuReportesAnaliticos, "Entradas X Proveedor", "", "REPORTE", reportBal.GetId("inv_EntradaXProveedor"), Nothing, "", m_Assembly)

                Dim idMenuProcess As Integer = oMenuBAL.CreateMenuItem(idMenu, "Procesos", "", m_Assembly)

                ' Each process option passes INVENT.EXE an argument template whose last word is
                ' specific to that option: CIERRE, APERTURA, RECALCULO, RCFROMINV, ESTATUS or CHK.
                Dim idMenuOptionProcessCierreDia As Integer = oMenuBAL.CreateMenuOption(idMenuProcess, "Cierre de Día", "", "EXE", "INVENT.EXE", "&USR &PASS CIERRE", Nothing, "", m_Assembly)
                Dim idMenuOptionProcessAperturaDia As Integer = oMenuBAL.CreateMenuOption(idMenuProcess, "Apertura de Día", "", "EXE", "INVENT.EXE", "&USR &PASS APERTURA", Nothing, "", m_Assembly)

                Dim munOptRecalculo As Integer = oMenuBAL.CreateMenuOption(idMenuProcess, "Recalculo de Existencia", "", "EXE", "INVENT.EXE", "&USR &PASS RECALCULO", Nothing, "", m_Assembly)

                Dim idMenuContabilizacion As Integer = oMenuBAL.CreateMenuItem(idMenuProcess, "Contabilización", "", m_Assembly)
                ' The accounting postings are REPORTE options pointing at the entry and exit
                ' posting reports.
                Dim idMenuConEntrada As Integer = oMenuBAL.CreateMenuOption(idMenuContabilizacion, "Entradas", "", "REPORTE", reportBal.GetId("inv_GeneraPolizaEntrada"), Nothing, "", m_Assembly)
                Dim idMenuConSalidas As Integer = oMenuBAL.CreateMenuOption(idMenuContabilizacion, "Salidas", "", "REPORTE", reportBal.GetId("inv_GeneraPolizaSalida"), Nothing, "", m_Assembly)

                Dim idMenuOptionProcessRCGenerar As Integer = oMenuBAL.CreateMenuOption(idMenuProcess, "Generar Req. Compra", "", "EXE", "INVENT.EXE", "&USR &PASS RCFROMINV", Nothing, "", m_Assembly)

                Dim idMenuOptionProcessEstatus As Integer = oMenuBAL.CreateMenuOption(idMenuProcess, "Cambiar Estatus de Documentos", "", "EXE", "INVENT.EXE", "&USR &PASS ESTATUS", Nothing, "", m_Assembly)

                Dim idMenuOptionProcessVerificarTablasINV As Integer = oMenuBAL.CreateMenuOption(idMenuProcess, "Verificar tablas", "", "EXE", "INVENT.EXE", "&USR &PASS CHK", Nothing, "", m_Assembly)

                Dim idMenuVideos As Integer = oMenuBAL.CreateMenuItem(idMenu, "Manuales y Videos", "", m_Assembly)

            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ChkInvent.VerifyInventMenu: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Creates two date alerts if they do not exist. FECHA DE INVENTARIOS gets today's date. FECHA
    ''' DE COMPRAS gets fhaSistema from the purchasing configuration row matching num_doc=1, and is
    ''' skipped when no such row exists. Existing alerts are left untouched, so a rerun does not
    ''' reset their dates.
    ''' </summary>
    Private Sub CreateAlertas()
        Try
            Dim alertaConfigBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AlertasConfigBAL()
            Dim alertaDeBorrado As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_AlertasConfigInfo()

            alertaDeBorrado.Titulo = "FECHA DE INVENTARIOS"

            If alertaConfigBAL.GetId(alertaDeBorrado.Titulo) < 1 Then
                alertaDeBorrado.Activo = -1
                ' Day, month and year are joined with slashes and no zero padding, so day 5 of
                ' month 3 produces a value starting "5/3/".
                alertaDeBorrado.Valor = String.Format("{0}/{1}/{2}", Now.Day.ToString(), Now.Month.ToString(), Now.Year.ToString())
                alertaDeBorrado.IdProceso = 0
                alertaConfigBAL.Save(alertaDeBorrado)
            End If

            Dim alertaDePagos As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_AlertasConfigInfo()
            Dim oConfigGeneral As New ComprasCore.BusinessLayer.CLS_ConfigGeneralBAL()
            Dim oConfigGGeneral As New ComprasCore.EntityObjects.CLS_ConfigGeneralInfo()

            ' The filter string goes straight to GetEntityObject. A Nothing result means no row
            ' matched num_doc=1, and the purchasing alert is then skipped.
            oConfigGGeneral = oConfigGeneral.GetEntityObject("num_doc=1")

            If Not oConfigGGeneral Is Nothing Then
                alertaDePagos.Titulo = "FECHA DE COMPRAS"
                If alertaConfigBAL.GetId(alertaDePagos.Titulo) < 1 Then
                    alertaDePagos.Activo = -1
                    alertaDePagos.Valor = String.Format("{0}/{1}/{2}", oConfigGGeneral.fhaSistema.Day.ToString(), oConfigGGeneral.fhaSistema.Month.ToString(), oConfigGGeneral.fhaSistema.Year.ToString())
                    alertaDePagos.IdProceso = 0
                    alertaConfigBAL.Save(alertaDePagos)
                End If
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ChkInvent.CreateAlertas: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the same mandatory process, INVENT.EXE with the REPLICATE argument template, on six
    ''' books: INV_Departamentos, eSupplier, INV_Grupos, INV_Marcas, INV_UnidadEmpaque and eProduct.
    ''' A book that is not found is skipped without error. Unlike the menus, this runs on every call
    ''' and overwrites whatever process those books already store.
    ''' </summary>
    Private Sub CreateMandatoryProcess()
        Try
            Dim BookBal As New CoreFoundation.eBook.BusinessLayer.CLS_Book()
            Dim Book As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = BookBal.GetBook("INV_Departamentos")
            If Not IsNothing(Book) Then
                Book.MandatoryProcess = "INVENT.EXE"
                Book.MandatoryParameters = "&USR &PASS REPLICATE &NUM_BLOQ &NUM_DOC"
                BookBal.Save(Book)
            End If
            Book = Nothing

            Book = BookBal.GetBook("eSupplier")
            If Not IsNothing(Book) Then
                Book.MandatoryProcess = "INVENT.EXE"
                Book.MandatoryParameters = "&USR &PASS REPLICATE &NUM_BLOQ &NUM_DOC"
                BookBal.Save(Book)
            End If
            Book = Nothing


            Book = BookBal.GetBook("INV_Grupos")
            If Not IsNothing(Book) Then
                Book.MandatoryProcess = "INVENT.EXE"
                Book.MandatoryParameters = "&USR &PASS REPLICATE &NUM_BLOQ &NUM_DOC"
                BookBal.Save(Book)
            End If
            Book = Nothing


            Book = BookBal.GetBook("INV_Marcas")
            If Not IsNothing(Book) Then
                Book.MandatoryProcess = "INVENT.EXE"
                Book.MandatoryParameters = "&USR &PASS REPLICATE &NUM_BLOQ &NUM_DOC"
                BookBal.Save(Book)
            End If
            Book = Nothing

            Book = BookBal.GetBook("INV_UnidadEmpaque")
            If Not IsNothing(Book) Then
                Book.MandatoryProcess = "INVENT.EXE"
                Book.MandatoryParameters = "&USR &PASS REPLICATE &NUM_BLOQ &NUM_DOC"
                BookBal.Save(Book)
            End If
            Book = Nothing

            Book = BookBal.GetBook("eProduct")
            If Not IsNothing(Book) Then
                Book.MandatoryProcess = "INVENT.EXE"
                Book.MandatoryParameters = "&USR &PASS REPLICATE &NUM_BLOQ &NUM_DOC"
                BookBal.Save(Book)
            End If
            Book = Nothing

        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ChkInvent.CreateMandatoryProcess: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the embedded background image as a JPEG into the current directory and registers it
    ''' in the client configuration, then returns True. If the file already exists, nothing is
    ''' written or registered and the method returns False, so a changed resource image does not
    ''' reach installations that already have the file. Errors are rethrown with the file path in
    ''' the message.
    ''' </summary>
    Private Function InstallBackgroundImage() As Boolean
        Const _FileName As String = "FondoInventarioNet.jpg"
        ' The path depends on Environment.CurrentDirectory, so the file lands wherever the process
        ' was started from.
        Dim FileName As String = System.IO.Path.Combine(Environment.CurrentDirectory, _FileName)
        Try
            If Not System.IO.File.Exists(FileName) Then
                Dim bytesImage As Byte() = CLS_Image.ConvertImageToByteArray(My.Resources.FondoInventarioNet, System.Drawing.Imaging.ImageFormat.Jpeg)
                CLS_FileAccess.WriteFile(FileName, bytesImage)

                Dim ClientConfB As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()
                ' Registration happens only after the file has been written, so the path given to
                ' the client configuration refers to an existing file.
                ClientConfB.InstallBackgroundImage(FileName)
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al intentar instalar [{0}]: {1}", FileName, ex.Message))
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Adds the inventory ribbon: a top-level parent with an Entradas group and a Salidas group,
    ''' each holding five buttons linked to existing menu options. The whole method is skipped if
    ''' any ribbon row already has the description InventarioNet or the inventory program code.
    ''' Buttons are bound by looking up the option caption in the option table, so VerifyInventMenu
    ''' must run first.
    ''' </summary>
    Private Sub VerifyInventarioNETRibbon()

        Dim RibbonConfig As New CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration() 'declara ribbon de inventarios
        Dim ribbonConfiguration As CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo 'declara configuracion del ribbon
        Dim TableConfig As DataTable = RibbonConfig.GetSimpleTable 'crea una tabla temporal, en esta es donde se coloca todo lo del ribbon en una tabla
        Dim int_IdSubSubMenu As Integer = 0
        Dim lngId As Integer 'Inicializa variable para obtener id de registros


        Try

            ' Either condition skips the method. The parent inserted below uses m_AssemblyName as
            ' its description, so on a rerun it is the program code condition that finds the
            ' earlier install.
            Dim FilaRibbonConfig As Array = TableConfig.Select($"Description = 'InventarioNet' or ProgramCode = '{My.Resources.ProgramCode}'") 'Verifica si el ribbon ya tiene colocado el programa de inventarios
            If FilaRibbonConfig.Length > 0 Then Exit Sub 'si existe en el ribbon terminar


            'Aquí se crean los menús del ribbon

            'Padre de Inventarios
            ribbonConfiguration = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo 'inicializa variable para manipular el ribbon
            With ribbonConfiguration ' Se le mandan variables a la clase del ribbon
                .Descripcion = m_AssemblyName 'se inserta el nombre del menu principal
                .ParentId = 0 'se indica que es el padre del menu
                .Order = 0 'es la posición
                .ItemType = 0 'se indica que es el menú superior
                .ProgramCode = My.Resources.ProgramCode  'se indica la clave del programa
            End With
            lngId = RibbonConfig.InsertParent(ribbonConfiguration) 'se inserta el menú padre de inventarios directamente en la tabla de MenuRibbonParent, regresa Id
            int_IdSubSubMenu = lngId 'se guarda el menu padre de inventarios, para luego obtener el id mas rapido

            'Hijo 1 de inventarios, Entradas
            ribbonConfiguration = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
            With ribbonConfiguration 'menú de entradas
                .Descripcion = "Entradas"
                .ParentId = lngId
                .Order = 0
                .ItemType = 1
                .ProgramCode = My.Resources.ProgramCode
            End With
            lngId = RibbonConfig.InsertParent(ribbonConfiguration) 'regresa Id para menu de entradas

            'Opciones de Entradas
            Dim MenuEntrada As New List(Of String) From
        {
        "Entrada por compra",
        "Entrada directa",
        "Entrada por traspaso",
        "Ajuste inv. entrada",
        "Devolución a Departamento"
        }
            ' Rows of the option table carry the option Id in column 0 and its caption in column
            ' 1, and are filtered on the Opcion column.
            Dim DatosMenuOption As DataTable = RibbonConfig.GetOptionMenu 'se inicializa la tabla que tiene los const de las opciones de menu

            For Each Menu In MenuEntrada
                ribbonConfiguration = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo 'inicializa la const de menu de ribbon
                ' If no option has this caption, Select returns an empty array and GetValue(0)
                ' throws. That stops the ribbon build and, through the outer Catch in
                ' ExecuteAssemblyBookStructure, rolls back the whole transaction.
                Dim FilaMenu As DataRow = DatosMenuOption.Select($"Opcion = '{Menu}'").GetValue(0) 'trae del temporal la const de la opción de menú

                Dim intOptionId As Integer = FilaMenu(0) 'trae el id de la option del menu
                Dim strOpcion As String = FilaMenu(1) 'trae el nombre de la option del menu
                'arma la const para insertar los padres menus de inventario
                With ribbonConfiguration
                    .Descripcion = strOpcion
                    .ItemType = 2
                    .MenuOptionId = intOptionId
                    .Order = 0
                    .ParentId = lngId
                    .ProgramCode = My.Resources.ProgramCode
                End With

                RibbonConfig.InsertChild(ribbonConfiguration)
            Next
            ' Restores the root Id saved earlier, so Salidas is created under the top-level parent
            ' beside Entradas rather than inside it.
            lngId = int_IdSubSubMenu

            'Hijo 2 de inventarios, Salidas
            ribbonConfiguration = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
            With ribbonConfiguration
                .Descripcion = "Salidas"
                .ParentId = lngId
                .Order = 0
                .ItemType = 1
                .ProgramCode = My.Resources.ProgramCode
            End With
            lngId = RibbonConfig.InsertParent(ribbonConfiguration)

            Dim MenuSalidas As New List(Of String) From
        {
        "Salida a departamento",
        "Salida Directa",
        "Salida por traspaso",
        "Ajuste inv. salida",
        "Devolución a Proveedor"
        }
            ' The option table is loaded again before the second loop.
            DatosMenuOption = RibbonConfig.GetOptionMenu

            For Each Menu In MenuSalidas
                ribbonConfiguration = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                Dim FilaMenu As DataRow = DatosMenuOption.Select($"Opcion = '{Menu}'").GetValue(0)

                Dim intOptionId As Integer = FilaMenu(0)
                Dim strOpcion As String = FilaMenu(1)

                With ribbonConfiguration
                    .Descripcion = strOpcion
                    .ItemType = 2
                    .MenuOptionId = intOptionId
                    .Order = 0
                    .ParentId = lngId
                    .ProgramCode = My.Resources.ProgramCode
                End With
                RibbonConfig.InsertChild(ribbonConfiguration)
            Next


        Catch ex As Exception
            ' Only the message is passed on. ExecuteAssemblyBookStructure adds its own prefix when
            ' it rethrows.
            Throw New Exception(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Adds the purchasing ribbon: a top-level parent with two groups, Requisiciones with three
    ''' buttons and Ordenes de Compras with four. Both groups are created before any button, and
    ''' each keeps its own Id (int_PadreId, int_OCId) so the button loops attach to the right group.
    ''' The existence check and the caption lookup work as in VerifyInventarioNETRibbon and depend
    ''' on the captions created by VerifyCompMenu.
    ''' </summary>
    Private Sub VerifyComprasNETRibbon()

        Dim RibbonConfig As New CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration() 'declara ribbon de comprasnet
        Dim ribbonConfiguration As CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo 'declara configuracion del ribbon
        Dim TableConfig As DataTable = RibbonConfig.GetSimpleTable 'crea una tabla temporal, en esta es donde se coloca todo lo del ribbon en una tabla
        Dim int_IdSubSubMenu As Integer = 0
        Dim lngId As Integer 'Inicializa variable para obtener id de registros
        Dim int_PadreId, int_OCId As Integer

        Try

            ' A match on either the description or the purchasing program code skips the whole
            ' method.
            Dim FilaRibbonConfig As Array = TableConfig.Select($"Description = 'ComprasNET' or ProgramCode = '{My.Resources.ProgramCodeCompras}'") 'Verifica si el ribbon ya tiene colocado el programa de comprasnet
            If FilaRibbonConfig.Length > 0 Then Exit Sub 'si existe en el ribbon terminar


            'Aquí se crean los menús del ribbon

            'Padre de COMPRAS
            ribbonConfiguration = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo 'inicializa variable para manipular el ribbon
            With ribbonConfiguration ' Se le mandan variables a la clase del ribbon
                .Descripcion = m_AssemblyNameComp 'se inserta el nombre del menu principal
                .ParentId = 0 'se indica que es el padre del menu
                .Order = 0 'es la posición
                .ItemType = 0 'se indica que es el menú superior
                .ProgramCode = My.Resources.ProgramCodeCompras  'se indica la clave del programa
            End With
            lngId = RibbonConfig.InsertParent(ribbonConfiguration) 'se inserta el menú padre de compras directamente en la tabla de MenuRibbonParent, regresa Id
            int_IdSubSubMenu = lngId 'se guarda el menu padre de compras, para luego obtener el id mas rapido

            'Hijo de Requisiciones
            ribbonConfiguration = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo 'Crea la constante para menus
            With ribbonConfiguration
                .Descripcion = "Requisiciones"
                .ParentId = lngId
                .Order = 0
                .ItemType = 1
                .ProgramCode = My.Resources.ProgramCodeCompras
            End With
            int_PadreId = RibbonConfig.InsertParent(ribbonConfiguration) 'regresa Id para menu padre

            'Hijo de Orden de Compras
            ribbonConfiguration = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo 'Crea la constante para menus
            With ribbonConfiguration
                .Descripcion = "Ordenes de Compras"
                .ParentId = lngId
                .Order = 0
                .ItemType = 1
                .ProgramCode = My.Resources.ProgramCodeCompras
            End With
            int_OCId = RibbonConfig.InsertParent(ribbonConfiguration) 'regresa Id para menu padre


            '--------------------Id de requisiciones
            Dim MenuReq As New List(Of String) From
            {
            "Todos Deptos-Activos",
            "Req. De Almacen-Activos",
            "Req. De Compra-Activos"
            }

            ' Loaded once and reused by both button loops below.
            Dim DatosMenuOption As DataTable = RibbonConfig.GetOptionMenu 'se inicializa la tabla que tiene los const de las opciones de menu

            For Each Menu In MenuReq
                ribbonConfiguration = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo 'inicializa la const de menu de ribbon
                Dim FilaMenu As DataRow = DatosMenuOption.Select($"Opcion = '{Menu}'").GetValue(0) 'trae del temporal la const de la opción de menú

                Dim intOptionId As Integer = FilaMenu(0) 'trae el id de la option del menu
                Dim strOpcion As String = FilaMenu(1) 'trae el nombre de la option del menu
                'arma la const para insertar los padres menus de compras
                With ribbonConfiguration
                    .Descripcion = strOpcion
                    .ItemType = 2
                    .MenuOptionId = intOptionId
                    .Order = 0
                    ' Requisition buttons attach to the Requisiciones group. The purchase-order
                    ' loop below uses int_OCId instead.
                    .ParentId = int_PadreId
                    .ProgramCode = My.Resources.ProgramCodeCompras
                End With
                RibbonConfig.InsertChild(ribbonConfiguration)

            Next

            '------------ Orden de compra
            Dim MenuOrdenCom As New List(Of String) From
            {
            "OC Insumos-Activos",
            "OC Servicios-Activos",
            "OC Fijos-Activos",
            "OC Diferidos-Activos"
            }

            For Each Menu In MenuOrdenCom
                ribbonConfiguration = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo 'inicializa la const de menu de ribbon
                Dim FilaMenu As DataRow = DatosMenuOption.Select($"Opcion = '{Menu}'").GetValue(0) 'trae del temporal la const de la opción de menú

                Dim intOptionId As Integer = FilaMenu(0) 'trae el id de la option del menu
                Dim strOpcion As String = FilaMenu(1) 'trae el nombre de la option del menu
                'arma la const para insertar los padres menus de compras
                With ribbonConfiguration
                    .Descripcion = strOpcion
                    .ItemType = 2
                    .MenuOptionId = intOptionId
                    .Order = 0
                    .ParentId = int_OCId
                    .ProgramCode = My.Resources.ProgramCodeCompras
                End With
                RibbonConfig.InsertChild(ribbonConfiguration)

            Next
            lngId = int_IdSubSubMenu

        Catch ex As Exception
            Throw New Exception(ex.Message)

        End Try

    End Sub
    Private Sub InstalarCompras()
        Try

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
#End Region

End Class

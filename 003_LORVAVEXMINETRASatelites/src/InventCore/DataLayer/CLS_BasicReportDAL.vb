' Reinstalls the inventory report stored procedures on the system database, and publishes the
' names of those procedures and of the reports as constants. Each ExecuteScript_ method runs the
' same three steps against [GLOBAL].CONFIG.SystemConnectionString. First it drops the procedure
' named by one of the sp constants, if that procedure exists. Then it reads the procedure script
' from My.Resources and replaces placeholder tokens such as EPRODUCTENC with table names looked up
' at run time. Finally it executes the rewritten script, and within each method the drop must come
' before the install. The methods keep no instance state; a failure is written to the console and
' rethrown as a new Exception that names the class and the method.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Utils

Imports LORVAVEX.MINETRA.CoreFoundation

Namespace InventCore.DataLayer
    Partial Public Class CLS_BasicReportDAL

        ' Reports
        Public Const rptGeneraCierreDia As String = "inv_GeneraCierreDia"
        ''' <summary>
        ''' Report identifiers are public constants, so callers refer to a report by member name
        ''' instead of repeating the inv_ literal, and changing a value here changes it for every
        ''' such caller.
        ''' </summary>
        Public Const rptGeneraApertura As String = "inv_GeneraApertura"
        Public Const rptGeneraRecalculoExistencia As String = "inv_GeneraRecalculoExistencia"
        Public Const rptInventarioFisico As String = "inv_InventarioFisico"
        Public Const rptTraspasoAlmacen As String = "inv_traspasoAlmacen"
        Public Const rptGeneraPolizaEntrada As String = "inv_GeneraPolizaEntrada"
        Public Const rptGeneraPolizaSalida As String = "inv_GeneraPolizaSalida"
        Public Const rptCatalogodeArticulos As String = "inv_CatalogodeArticulos"
        Public Const rptCatalogodeArticulosXGrupos As String = "inv_CatalogodeArticulosXGrupos"
        Public Const rptEntradasySalidas As String = "inv_EntradasySalidas"
        Public Const rptKardex As String = "inv_Kardex"
        Public Const rptExistencia As String = "inv_Existencia"
        Public Const rptExistenciaEx As String = "inv_ExistenciaEx"
        Public Const rptFormatoInvFisico As String = "inv_FormatoInvFisico"
        Public Const rptInvFisicoSoloExistencia As String = "inv_InvFisicoSoloExistencia"
        'Pólizas e Informes 
        Public Const rptConfigGeneral As String = "inv_ConfigGeneral"
        ''' <summary>
        ''' Like the constants around them, these two are plain strings; nothing in this class
        ''' builds or checks them.
        ''' </summary>
        Public Const rptTipoDocumento As String = "inv_TipoDocumento"
        Public Const rptDocumentoGeneral As String = "inv_DocumentoGeneral"
        ' Rportes Nuevos
        Public Const rptArticulosNegativos As String = "inv_ArticulosNegativos"
        ''' <summary>
        ''' Each value follows the inv_ prefix pattern of the earlier report names, except
        ''' rptCostoArtXDepto and rptCostoArtXDeptoDet, whose values carry an extra XGrupo suffix
        ''' that their member names lack.
        ''' </summary>
        Public Const rptCostoXDepto As String = "inv_CostoXDepto"
        Public Const rptMaximosYMinimos As String = "inv_MaximosYMinimos"
        Public Const rptCostoArtXDepto As String = "inv_CostoArtXDeptoXGrupo"
        Public Const rptCostoArtXDeptoDet As String = "inv_CostoArtXDeptoXGrupoDet"
        Public Const rptSalidasXTraspaso As String = "inv_SalidasXTraspaso"
        Public Const rptArticulosLentoMovimiento As String = "inv_ArticulosLentoMovimiento"
        Public Const rptCostoXProveedor As String = "inv_CostoXProveedor"
        Public Const rptFormatoInventarioFisico As String = "inv_FormatoInventarioFisico"
        Public Const rptExistenciaXGrupo As String = "inv_ExistenciaXGrupo"
        Public Const rptEntradasySalidasDoc As String = "inv_EntradasySalidasDoc"
        Public Const rptEntradasySalidasID As String = "inv_EntradasySalidasID"
        Public Const rptExistenciaFinal As String = "inv_ExistenciaFinal"
        Public Const rptCambioPrecios As String = "inv_CambioPrecios"
        Public Const rptReposicionStock As String = "inv_ReposicionStock"
        Public Const rptInvAnaliticoCXP As String = "inv_AnaliticoCXP"
        Public Const rptEntradaXProveedor As String = "inv_EntradaXProveedor"
        Public Const rptArtFaltaCapturar As String = "inv_ArtFaltaCapturar"

        ' Stored Procedures
        Public Const spCatalogoArticulos As String = "SP_CatalogoArticulos"
        ''' <summary>
        ''' The ExecuteScript_ methods put these names into their drop statements, so a value must
        ''' equal the name that its resource script gives the procedure; otherwise the drop removes
        ''' a different object than the one the script installs.
        ''' </summary>
        Public Const spCatalogoArticulosXGrupo As String = "SP_CatalogoArticulosXGrupo"
        Public Const spGeneraCierreDia As String = "SP_GeneraCierreDia"
        Public Const spGeneraApertura As String = "SP_GeneraApertura"
        Public Const spGeneraRecalculoExistencia As String = "SP_GeneraReCalculoExistencia"
        Public Const spGeneraPolizaEntrada As String = "SP_GeneraPolizaEntrada"
        Public Const spGeneraPolizaSalida As String = "SP_GeneraPolizaSalida"
        Public Const spGeneraKardex As String = "SP_GeneraKardex"
        Public Const spGeneraKardexEx As String = "SP_GeneraKardexEx"
        'sprocs que generan los nuevos reportes
        Public Const spCostoXDepto As String = "SP_CostoXDepto"
        Public Const spMaximosYMinimos As String = "SP_MaximosYMinimos"
        ''' <summary>
        ''' ExecuteScript_SP_EntradasYSalidas drops the procedure under exactly this string but
        ''' installs it from the RPT_EntradasySalidas resource, so this value and the name inside
        ''' that script have to be edited together.
        ''' </summary>
        Public Const spEntradasYSalidas As String = "usp_RPT_INV_EntradasySaludas"
        Public Const spCostoArtXDeptoXGrupo As String = "SP_CostoArtXDeptoXGrupo"
        Public Const spCostoArtXDeptoXGrupoDet As String = "SP_CostoArtXDeptoXGrupoDet"
        Public Const spSalidasXTraspaso As String = "SP_SalidasXTraspaso"
        Public Const spArticulosLentoMovimiento As String = "SP_ArticulosLentoMovimiento"
        Public Const spCostoXProveedor As String = "SP_CostoXProveedor"
        Public Const spFormatoInventarioFisico As String = "SP_FormatoInventarioFisico"
        ''' <summary>
        ''' The member is named for a group stock report, but its value is SP_GeneraKardexXGrupo,
        ''' and ExecuteScript_SP_ExistenciaXGrupo rebuilds it from the resource of that same name.
        ''' </summary>
        Public Const spExistenciaXGrupo As String = "SP_GeneraKardexXGrupo"
        Public Const spEntradasySalidasDoc As String = "SP_EntradasySalidasDoc"
        Public Const spEntradasySalidasID As String = "SP_EntradasySalidasID"
        Public Const spExistenciaFinal As String = "SP_ExistenciaFinal"
        Public Const spCambioPrecios As String = "SP_CambioPrecios"
        Public Const spInvFisicoSoloExistencia As String = "sp_InvFisicoSoloExistencia"
        ''' <summary>
        ''' ExecuteScript_SP_ReposicionStock drops this name and installs the SP_MAXIMOSYMINIMOS1
        ''' resource, so the ReposicionStock and MaximosYMinimos reinstalls work on two separate
        ''' procedures.
        ''' </summary>
        Public Const spReposicionStrock As String = "sp_MaximosyMinimos1"
        Public Const spInvAnaliticoCXP As String = "sp_InvAnaliticoCXP"
        Public Const spEntradaXProveedor As String = "sp_EntXProveedor"
        Public Const spArtFaltaCapturar As String = "sp_inv_artfaltacapturar"
        ''' <summary>
        ''' Every drop call passes this value as the third argument of SqlHelper.ExecuteNonQuery,
        ''' and so does each install call that passes a timeout, so changing it here changes them
        ''' together.
        ''' </summary>
        Private Const _Timeout As Integer = 999

        ''' <summary>
        ''' No state is set up here; each method reads the connection string from [GLOBAL].CONFIG at
        ''' the moment it runs.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Reinstalls SP_GeneraCierreDia, the only procedure in this class whose script receives
        ''' both the eProduct and the eAviso header table names.
        ''' </summary>
        Private Sub ExecuteScript_SP_GeneraCierreDia()
            Try
                ' String.Format puts the constant into both {0} slots, for example
                ' OBJECT_ID(N'[dbo].[SP_GeneraCierreDia]') and DROP PROCEDURE
                ' [dbo].[SP_GeneraCierreDia]. The EXISTS guard turns a first install into a no-op
                ' drop, and the type filter limits the drop to T-SQL (P) and CLR (PC) procedures.
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spGeneraCierreDia), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

                ' The procedure body lives in the project resources, so changing the procedure
                ' means editing that resource, not this method.
                Dim CommandText As String = My.Resources.SP_GeneraCierreDia
                ' The name is looked up on every call and then written into the procedure text as
                ' a literal, so if the configured header table name changes later, the procedure
                ' must be reinstalled to follow it.
                Dim eProductTableName As String = _
                   CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", [GLOBAL].CONFIG.SystemConnectionString)
                Dim eAvisoTableName As String = _
                  CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eAviso", [GLOBAL].CONFIG.SystemConnectionString)

                ' String.Replace is ordinal, case-sensitive and replaces every occurrence, so the
                ' resource must spell the tokens exactly EPRODUCTENC and EAVISOENC. For example,
                ' if eProduct resolved to PRODUCT_HDR, then FROM EPRODUCTENC p becomes FROM
                ' PRODUCT_HDR p, while a lowercase eproductenc would stay unchanged and reach SQL
                ' Server as written.
                Dim CommandText_1 As String = _
                    CommandText.Replace("EPRODUCTENC", eProductTableName). _
                    Replace("EAVISOENC", eAvisoTableName)
                ' This runs only after the drop has succeeded. If it throws, the old procedure is
                ' already gone and stays missing until a later call completes.
                SqlHelper.ExecuteNonQuery( _
                    CommandText_1, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                ' This catches failures from the drop, from either table lookup and from the
                ' install. Only ex.Message goes into the new Exception, so the caller sees neither
                ' the original exception type nor its stack trace.
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_GeneraCierreDia: {0}", ex.Message)
                ' The message is written before the rethrow, so it still appears even if a caller
                ' swallows the new exception.
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub

        ''' <summary>
        ''' Reinstalls SP_GeneraApertura; unlike the closing procedure, its script receives only the
        ''' eAviso header table name.
        ''' </summary>
        Private Sub ExecuteScript_SP_GeneraApertura()
            Try
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spGeneraApertura), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

                ' The resource name ends in Dia but the constant's value does not, and the drop
                ' uses the constant, so the script in this resource must create the procedure
                ' under the constant's name for the next drop to find it.
                Dim CommandText As String = My.Resources.SP_GeneraAperturaDia
                Dim eAvisoTableName As String = _
                   CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eAviso", [GLOBAL].CONFIG.SystemConnectionString)
                ' Only EAVISOENC is replaced, so any other token left in this resource would be
                ' sent to SQL Server unchanged.
                Dim CommandText_1 As String = _
                    CommandText.Replace("EAVISOENC", eAvisoTableName)
                SqlHelper.ExecuteNonQuery(CommandText_1, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_GeneraApertura: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub

        ''' <summary>
        ''' Reinstalls the existence recalculation procedure with only the eProduct header table
        ''' name substituted.
        ''' </summary>
        Private Sub ExecuteScript_SP_GeneraReCalculoExistencia()
            Try
                ' OBJECT_ID compares names using the database collation, so the capital C inside
                ' the constant's value matters only on a case-sensitive collation.
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spGeneraRecalculoExistencia), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
                ' The resource property has the same spelling as the constant's value, which makes
                ' the pair easy to match when either one is renamed.
                Dim CommandText As String = My.Resources.SP_GeneraReCalculoExistencia
                Dim eProductTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", [GLOBAL].CONFIG.SystemConnectionString)
                Dim CommandText_1 As String = _
                    CommandText.Replace("EPRODUCTENC", eProductTableName)
                SqlHelper.ExecuteNonQuery(CommandText_1, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_GeneraReCalculoExistencia: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub

        ''' <summary>
        ''' Reinstalls the entry voucher procedure with the product and supplier header table names
        ''' and the INV_Invsae15 table name substituted.
        ''' </summary>
        Private Sub ExecuteScript_SP_GeneraPolizaEntrada()
            ' If any of the three lookups below throws, nothing is installed, but the drop has
            ' already removed the previous procedure.
            Try
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spGeneraPolizaEntrada), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
                Dim CommandText As String = My.Resources.SP_GeneraPolizaEntrada
                Dim eProductTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", [GLOBAL].CONFIG.SystemConnectionString)
                Dim eSupplierTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eSupplier", [GLOBAL].CONFIG.SystemConnectionString)
                ' INV_Invsae15 is looked up through the same GetHeaderTableName call and
                ' connection as the two e-prefixed entities, and its result fills the
                ' INV_INVSAE15ENC token.
                Dim eInvsae15TableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("INV_Invsae15", [GLOBAL].CONFIG.SystemConnectionString)
                ' Each Replace works on the result of the one before it. None of the three tokens
                ' contains another, so their order does not change the output, as long as no
                ' looked-up table name itself contains a token replaced later in the chain.
                Dim CommandText_1 As String = _
                    CommandText.Replace("EPRODUCTENC", eProductTableName).
                    Replace("ESUPPLIERENC", eSupplierTableName).Replace("INV_INVSAE15ENC", eInvsae15TableName)
                SqlHelper.ExecuteNonQuery(CommandText_1, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_GeneraPolizaEntrada: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub

        ''' <summary>
        ''' Reinstalls the exit voucher procedure with the product and supplier header table names and
        ''' the INV_Invsas16 table name substituted.
        ''' </summary>
        Private Sub ExecuteScript_SP_GeneraPolizaSalida()
            ' The steps match the entry voucher method: drop, look up three table names,
            ' substitute, install.
            Try
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spGeneraPolizaSalida), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
                Dim CommandText As String = My.Resources.SP_GeneraPolizaSalida
                Dim eProductTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", [GLOBAL].CONFIG.SystemConnectionString)
                Dim eSupplierTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eSupplier", [GLOBAL].CONFIG.SystemConnectionString)
                ' The eInsva16TableName local holds the name looked up for INV_Invsas16, which
                ' replaces the INV_INVSAS16ENC token below.
                Dim eInsva16TableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("INV_Invsas16", [GLOBAL].CONFIG.SystemConnectionString)
                ' The order here is product, INV_Invsas16, then supplier, which swaps the last two
                ' compared with the entry voucher method; since no token overlaps another, the
                ' text comes out the same.
                Dim CommandText_1 As String = _
                    CommandText.Replace("EPRODUCTENC", eProductTableName).
                    Replace("INV_INVSAS16ENC", eInsva16TableName).Replace("ESUPPLIERENC", eSupplierTableName)
                ' Unlike the drop above it, this install call passes no timeout, so it runs with
                ' whatever the two-argument SqlHelper.ExecuteNonQuery overload applies.
                SqlHelper.ExecuteNonQuery(CommandText_1, [GLOBAL].CONFIG.SystemConnectionString)
            Catch ex As Exception
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_GeneraPolizaSalida: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub

        ''' <summary>
        ''' This applies the single-token sequence to the SP_GeneraKardex resource, using the
        ''' eProduct header table name.
        ''' </summary>
        Private Sub ExecuteScript_SP_GeneraKardex()
            Try
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spGeneraKardex), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
                Dim CommandText As String = My.Resources.SP_GeneraKardex
                Dim eProductTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", [GLOBAL].CONFIG.SystemConnectionString)
                Dim CommandText_1 As String = _
                    CommandText.Replace("EPRODUCTENC", eProductTableName)
                SqlHelper.ExecuteNonQuery(CommandText_1, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_GeneraKardex: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub

        ''' <summary>
        ''' My.Resources finds the script by property name, while the drop uses the lowercase
        ''' constant value, so only the constant has to match the name the script creates.
        ''' </summary>
        Private Sub ExecuteScript_SP_Inv_ArtFaltaCapturar()
            Try
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spArtFaltaCapturar), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
                ' Only EPRODUCTENC is substituted in this script.
                Dim CommandText As String = My.Resources.SP_INV_ARTFALTACAPTURAR
                Dim eProductTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", [GLOBAL].CONFIG.SystemConnectionString)
                Dim CommandText_1 As String = _
                    CommandText.Replace("EPRODUCTENC", eProductTableName)
                SqlHelper.ExecuteNonQuery(CommandText_1, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_Inv_ArtFaltaCapturar: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub

        ''' <summary>
        ''' Reinstalls SP_MaximosYMinimos from its own resource. The ReposicionStock method below
        ''' drops and installs a different procedure, so running one of these methods does not
        ''' affect the other's procedure.
        ''' </summary>
        Private Sub ExecuteScript_SP_MaximosYMinimos()
            Try
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spMaximosYMinimos), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
                Dim CommandText As String = My.Resources.SP_MaximosYMinimos
                Dim eProductTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", [GLOBAL].CONFIG.SystemConnectionString)
                Dim CommandText_1 As String = _
                    CommandText.Replace("EPRODUCTENC", eProductTableName)
                SqlHelper.ExecuteNonQuery(CommandText_1, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_MaximosYMinimos: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub

        ''' <summary>
        ''' Reinstalls the procedure named by spReposicionStrock from the SP_MAXIMOSYMINIMOS1
        ''' resource, with the eProduct header table name substituted.
        ''' </summary>
        Private Sub ExecuteScript_SP_ReposicionStock()
            Try
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spReposicionStrock), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

                ' The resource name is upper case while the dropped name is mixed case; as with
                ' the other mixed-case names, whether OBJECT_ID treats them as equal depends on
                ' the database collation.
                Dim CommandText As String = My.Resources.SP_MAXIMOSYMINIMOS1
                Dim eProductTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", [GLOBAL].CONFIG.SystemConnectionString)
                Dim CommandText_1 As String = _
                    CommandText.Replace("EPRODUCTENC", eProductTableName)
                SqlHelper.ExecuteNonQuery(CommandText_1, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_ReposicionStock: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub

        ''' <summary>
        ''' Reinstalls sp_InvAnaliticoCXP. This is one of two methods here that substitute both the
        ''' header and the detail table of eSupplier and no eProduct table.
        ''' </summary>
        Private Sub ExecuteScript_SP_AnaliticoCXP()
            Try
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spInvAnaliticoCXP), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

                Dim CommandText As String = My.Resources.SP_INVANALITICOCXP
                Dim eSupplierTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eSupplier", [GLOBAL].CONFIG.SystemConnectionString)
                ' GetDetailTableName is asked about the same eSupplier entity as the header lookup
                ' above, and its result fills the ESUPPLIERDET token.
                Dim eSupplierDetTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetDetailTableName("eSupplier", [GLOBAL].CONFIG.SystemConnectionString)
                ' ESUPPLIERENC and ESUPPLIERDET share the ESUPPLIER prefix but end differently, so
                ' replacing one leaves occurrences of the other untouched, whichever runs first.
                Dim CommandText_1 As String = _
                    CommandText.Replace("ESUPPLIERENC", eSupplierTableName).
                               Replace("ESUPPLIERDET", eSupplierDetTableName)
                SqlHelper.ExecuteNonQuery(CommandText_1, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_AnaliticoCXP: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub

        ''' <summary>
        ''' This uses the same eSupplier header and detail substitution as
        ''' ExecuteScript_SP_AnaliticoCXP, applied to the SP_ENTXPROVEEDOR resource and dropped
        ''' under sp_EntXProveedor.
        ''' </summary>
        Private Sub ExecuteScript_SP_EntXProveedor()
            Try
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spEntradaXProveedor), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

                Dim CommandText As String = My.Resources.SP_ENTXPROVEEDOR
                Dim eSupplierTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eSupplier", [GLOBAL].CONFIG.SystemConnectionString)

                ' As in the analytic method, the detail name comes from the same eSupplier entity
                ' and connection as the header name.
                Dim eSupplierDetTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetDetailTableName("eSupplier", [GLOBAL].CONFIG.SystemConnectionString)
                Dim CommandText_1 As String = _
                    CommandText.Replace("ESUPPLIERENC", eSupplierTableName).
                               Replace("ESUPPLIERDET", eSupplierDetTableName)
                SqlHelper.ExecuteNonQuery(CommandText_1, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_EntXProveedor: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub

        ''' <summary>
        ''' The drop targets the usp_RPT_ name held in spEntradasYSalidas, while the script comes
        ''' from RPT_EntradasySalidas; those two names must stay in step for a reinstall to replace
        ''' the old procedure.
        ''' </summary>
        Private Sub ExecuteScript_SP_EntradasYSalidas()
            Try
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spEntradasYSalidas), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
                ' Only EPRODUCTENC is substituted in this report script.
                Dim CommandText As String = My.Resources.RPT_EntradasySalidas
                Dim eProductTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", [GLOBAL].CONFIG.SystemConnectionString)
                Dim CommandText_1 As String = _
                    CommandText.Replace("EPRODUCTENC", eProductTableName)
                SqlHelper.ExecuteNonQuery(CommandText_1, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
            Catch ex As Exception
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_EntradasYSalidas: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub

        ''' <summary>
        ''' Reinstalls SP_SalidasXTraspaso with only the eProduct header table name substituted.
        ''' </summary>
        Private Sub ExecuteScript_SP_SalidasXTraspaso()
            Try
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spSalidasXTraspaso), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
                Dim CommandText As String = My.Resources.SP_SalidasXTraspaso
                Dim eProductTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", [GLOBAL].CONFIG.SystemConnectionString)
                Dim CommandText_1 As String = _
                    CommandText.Replace("EPRODUCTENC", eProductTableName)
                SqlHelper.ExecuteNonQuery(CommandText_1, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
            Catch ex As Exception
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_SalidasXTraspaso: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub

        ''' <summary>
        ''' The procedure is dropped under spExistenciaXGrupo, whose value is SP_GeneraKardexXGrupo,
        ''' and rebuilt from the resource of that same name on the next line.
        ''' </summary>
        Private Sub ExecuteScript_SP_ExistenciaXGrupo()
            Try
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spExistenciaXGrupo), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
                Dim CommandText As String = My.Resources.SP_GeneraKardexXGrupo
                Dim eProductTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", [GLOBAL].CONFIG.SystemConnectionString)
                Dim CommandText_1 As String = _
                    CommandText.Replace("EPRODUCTENC", eProductTableName)
                SqlHelper.ExecuteNonQuery(CommandText_1, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
            Catch ex As Exception
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_ExistenciaXGrupo: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub


        ''' <summary>
        ''' Reinstalls SP_FormatoInventarioFisico with the eProduct header table name substituted.
        ''' </summary>
        Private Sub ExecuteScript_SP_FormatoInventarioFisico()
            Try
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spFormatoInventarioFisico), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
                Dim CommandText As String = My.Resources.SP_FormatoInventarioFisico
                Dim eProductTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", [GLOBAL].CONFIG.SystemConnectionString)
                Dim CommandText_1 As String = _
                    CommandText.Replace("EPRODUCTENC", eProductTableName)
                SqlHelper.ExecuteNonQuery(CommandText_1, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
            Catch ex As Exception
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_FormatoInventarioFisico: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub

        ''' <summary>
        ''' Reinstalls SP_CostoXProveedor in two passes: the product table name goes into
        ''' CommandText_0, then the supplier table name goes into CommandText_1.
        ''' </summary>
        Private Sub ExecuteScript_SP_CostoXProveedor()
            Try
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spCostoXProveedor), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
                Dim CommandText As String = My.Resources.SP_CostoXProveedor
                Dim eProductTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", [GLOBAL].CONFIG.SystemConnectionString)
                ' If the eSupplier lookup below throws, this partly substituted text is thrown
                ' away and nothing is executed, but the procedure has already been dropped.
                Dim CommandText_0 As String = CommandText.Replace("EPRODUCTENC", eProductTableName)
                Dim eSupplierTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eSupplier", [GLOBAL].CONFIG.SystemConnectionString)
                ' Because the tokens do not overlap, the two separate passes produce the same text
                ' as a single chained Replace would.
                Dim CommandText_1 As String = _
                    CommandText_0.Replace("ESUPPLIERENC", eSupplierTableName)
                SqlHelper.ExecuteNonQuery(CommandText_1, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_CostoXProveedor: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub

        ''' <summary>
        ''' Reinstalls SP_ArticulosLentoMovimiento with the eProduct header table name substituted.
        ''' </summary>
        Private Sub ExecuteScript_SP_ArticulosLentoMovimiento()
            Try
                SqlHelper.ExecuteNonQuery( _
                    String.Format( _
                        "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " & _
                        "DROP PROCEDURE [dbo].[{0}]", spArticulosLentoMovimiento), [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
                Dim CommandText As String = My.Resources.SP_ArticulosLentoMovimiento
                Dim eProductTableName As String = _
                    CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", [GLOBAL].CONFIG.SystemConnectionString)
                Dim CommandText_1 As String = _
                    CommandText.Replace("EPRODUCTENC", eProductTableName)
                ' As in the other methods, the drop and this install run as two separate calls
                ' with no transaction around them, so a failure here leaves no procedure under
                ' this name.
                SqlHelper.ExecuteNonQuery(CommandText_1, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                ' The error text names this method, which tells the caller which of the reinstalls
                ' failed.
                Dim errMsg As String = _
                    String.Format("CLS_BasicReportDAL.ExecuteScript_SP_ArticulosLentoMovimiento: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Sub


    End Class

End Namespace

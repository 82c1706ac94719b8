' Installs the inventory report stored procedures, registers report definitions in the eBook
' report catalog, and turns a warehouse transfer into paired exit and entry documents held in two
' databases. Each script routine drops a named procedure if it exists, then runs an embedded SQL
' resource against the system connection. Most of these routines first swap the EPRODUCTENC
' placeholder for the product header table name. The report functions look up a report by name,
' overwrite its definition and filter question, and persist only when the record's
' ActualizarPorChk flag is set. GeneraTraspasoAlmacen saves both transfer documents only when the
' origin and destination system dates fall on the same day. The script routines and the transfer
' routine log failures to the console and rethrow them with a class and routine label.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects

Namespace InventCore.DataLayer

    Partial Public Class CLS_BasicReportDAL

#Region "Reportes"

#End Region

#Region "Scripts"

        ''' <summary>
        ''' Recreates the procedure named by spCostoArtXDeptoXGrupo. The steps are drop, load
        ''' script, resolve table name, execute, and every later script routine repeats them.
        ''' </summary>
        Private Sub ExecuteScript_SP_CostoArtXDeptoXGrupo()

            Try
                ' The procedure name fills both {0} slots. The DROP runs only when sys.objects
                ' lists a SQL (P) or CLR (PC) procedure with that name, so this statement succeeds
                ' whether or not the procedure exists yet.
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spCostoArtXDeptoXGrupo), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)
                Dim strSQL As String = My.Resources.SP_CostoArtXDeptoXGrupo
                ' The physical header table behind the logical "eProduct" entity is looked up at
                ' install time. The script therefore targets whatever table name this database
                ' uses.
                Dim HeaderTableName As String = CoreFoundation.eBOOK.DataLayer.GetHeaderTableName("eProduct", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                ' Every literal EPRODUCTENC in the script text is replaced before execution.
                ' Because the drop above already ran, a failure in the lookup or here leaves the
                ' procedure absent until the routine is rerun.
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL.Replace("EPRODUCTENC", HeaderTableName), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                ' The new exception carries only the message text, not the original exception as
                ' inner exception, so callers see the label and message but not the original type
                ' or stack.
                Dim msg As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_CostoArtXDepto: {0}", ex.Message)
                System.Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Sub

        ''' <summary>
        ''' Recreates the detail procedure named by spCostoArtXDeptoXGrupoDet with the same
        ''' placeholder substitution as the group version above.
        ''' </summary>
        Private Sub ExecuteScript_SP_CostoArtXDeptoXGrupoDet()

            Try
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spCostoArtXDeptoXGrupoDet), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)
                Dim strSQL As String = My.Resources.SP_CostoArtXDeptoXGrupoDet
                Dim HeaderTableName As String = CoreFoundation.eBOOK.DataLayer.GetHeaderTableName("eProduct", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL.Replace("EPRODUCTENC", HeaderTableName), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_CostoArtXDeptoDet: {0}", ex.Message)
                System.Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Sub

        ''' <summary>
        ''' Recreates the article catalog procedure named by spCatalogoArticulos. Its script gets
        ''' the same EPRODUCTENC substitution.
        ''' </summary>
        Private Sub ExecuteScript_SP_CatalogoArticulos()

            Try
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spCatalogoArticulos), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)
                Dim strSQL As String = My.Resources.SP_CatalogoArticulos
                Dim HeaderTableName As String = CoreFoundation.eBOOK.DataLayer.GetHeaderTableName("eProduct", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL.Replace("EPRODUCTENC", HeaderTableName), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_CatalogoArticulos: {0}", ex.Message)
                System.Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Sub

        ''' <summary>
        ''' Recreates the per-group article catalog procedure named by spCatalogoArticulosXGrupo.
        ''' </summary>
        Private Sub ExecuteScript_SP_CatalogoArticulosXGrupo()

            Try
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spCatalogoArticulosXGrupo), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)
                Dim strSQL As String = My.Resources.SP_CatalogoArticulosXGrupo
                Dim HeaderTableName As String = CoreFoundation.eBOOK.DataLayer.GetHeaderTableName("eProduct", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL.Replace("EPRODUCTENC", HeaderTableName), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_CatalogoArticulosXGrupo: {0}", ex.Message)
                System.Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Sub

        ''' <summary>
        ''' Recreates the final stock procedure named by spExistenciaFinal from its resource script.
        ''' </summary>
        Private Sub ExecuteScript_SP_ExistenciaFinal()

            Try
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spExistenciaFinal), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)
                Dim strSQL As String = My.Resources.SP_ExistenciaFinal
                Dim HeaderTableName As String = CoreFoundation.eBOOK.DataLayer.GetHeaderTableName("eProduct", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL.Replace("EPRODUCTENC", HeaderTableName), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_ExistenciaFinal: {0}", ex.Message)
                System.Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Sub

        ''' <summary>
        ''' Recreates the price change procedure named by spCambioPrecios. Its resource property is
        ''' spelled in upper case, unlike the field holding the procedure name.
        ''' </summary>
        Private Sub ExecuteScript_SP_CambioPrecios()

            Try
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spCambioPrecios), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)
                Dim strSQL As String = My.Resources.SP_CAMBIOPRECIOS
                Dim HeaderTableName As String = CoreFoundation.eBOOK.DataLayer.GetHeaderTableName("eProduct", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL.Replace("EPRODUCTENC", HeaderTableName), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_CambioPrecios: {0}", ex.Message)
                System.Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Sub

        ''' <summary>
        ''' Recreates the cost per department procedure named by spCostoXDepto.
        ''' </summary>
        Private Sub ExecuteScript_SP_CostoXDepto()

            Try
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spCostoXDepto), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)
                Dim strSQL As String = My.Resources.SP_CostoXDepto
                Dim HeaderTableName As String = CoreFoundation.eBOOK.DataLayer.GetHeaderTableName("eProduct", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL.Replace("EPRODUCTENC", HeaderTableName), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_CostoXDepto: {0}", ex.Message)
                System.Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Sub
        ''' <summary>
        ''' Recreates the procedure named by spGeneraKardexEx with the usual header table
        ''' substitution.
        ''' </summary>
        Private Sub ExecuteScript_SP_GeneraKardexEx()

            Try
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spGeneraKardexEx), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)
                Dim strSQL As String = My.Resources.SP_GeneraKardexEx
                Dim HeaderTableName As String = CoreFoundation.eBOOK.DataLayer.GetHeaderTableName("eProduct", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL.Replace("EPRODUCTENC", HeaderTableName), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_GeneraKardexEx: {0}", ex.Message)
                System.Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Sub
        ''' <summary>
        ''' Recreates the procedure named by spEntradasySalidasDoc, even though the routine name
        ''' ends in Det. The error label also says Doc.
        ''' </summary>
        Private Sub ExecuteScript_SP_EntradasySalidasDet()

            Try
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spEntradasySalidasDoc), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)
                Dim strSQL As String = My.Resources.SP_EntradasySalidasDoc
                Dim HeaderTableName As String = CoreFoundation.eBOOK.DataLayer.GetHeaderTableName("eProduct", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                ' The script text is executed exactly as stored, without the EPRODUCTENC
                ' substitution the earlier scripts get. Any placeholder left in this resource
                ' would reach SQL Server unchanged.
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_EntradasySalidasDoc: {0}", ex.Message)
                System.Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Sub
        ''' <summary>
        ''' Recreates the procedure named by spEntradasySalidasID. Like the Doc routine, it executes
        ''' its resource text without placeholder substitution.
        ''' </summary>
        Private Sub ExecuteScript_SP_EntradasySalidasID()

            Try
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spEntradasySalidasID), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)
                Dim strSQL As String = My.Resources.SP_EntradasySalidasID
                Dim HeaderTableName As String = CoreFoundation.eBOOK.DataLayer.GetHeaderTableName("eProduct", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_EntradasySalidasID: {0}", ex.Message)
                System.Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Sub

#End Region

#Region "Lista de Report eBook"

        ''' <summary>
        ''' Registers the physical inventory report and returns its catalog id. The id comes from
        ''' Save when the flag allows saving, and is overridden by the record's own Id whenever that
        ''' Id is positive.
        ''' </summary>
        Public Function InventarioFisico() As Integer

            ' Stays 0 when the report is new and ActualizarPorChk is false, because neither Save
            ' nor the Id override then assigns it.
            Dim rptId As Integer = 0

            Dim rptSQL As String = My.Resources.RPT_InventarioFisico
            Dim rptName As String = rptInventarioFisico
            Dim rptDesc As String = "Reporte Inventario Fisico"

            Dim dalReport As New eBook.BusinessLayer.CLS_ReportBAL
            ' An existing report found by name keeps its Id, so Save can update it in place. A
            ' missing report, or one with Id zero or below, is replaced by a fresh object, which
            ' Save then treats as new.
            Dim RptIn As eBook.EntityObjects.CLS_ReportInfo = dalReport.GetReport(rptName)
            If RptIn Is Nothing OrElse RptIn.Id <= 0 Then RptIn = New eBook.EntityObjects.CLS_ReportInfo
            ' Name, description, type and SQL are overwritten every time, even on an existing
            ' record. The catalog therefore always reflects the embedded resource once a save
            ' happens.
            With RptIn
                .Name = rptName
                .Description = rptDesc
                .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.Table
                .SQLStatement = rptSQL
            End With

            ' The single filter question maps the @NUM_DOC parameter to a text prompt compared
            ' with "=". The report is therefore run for one document folio at a time.
            Dim rpqu As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)

            Dim rpqui As eBook.EntityObjects.CLS_ReportQuestionInfo

            rpqui = New eBook.EntityObjects.CLS_ReportQuestionInfo
            With rpqui
                .FilterName = "@NUM_DOC"
                .FilterPrompt = "Folio"
                .FieldType = "TEXTO"
                .CompareOperator = "="
            End With
            rpqu.Add(rpqui)

            ' ActualizarPorChk is read from the looked-up record, or from a fresh object's initial
            ' value. When it is false, nothing is written to the catalog and the existing
            ' definition stays as it was.
            If RptIn.ActualizarPorChk Then
                rptId = dalReport.Save(RptIn, rpqu)
            End If

            ' A positive Id wins over the value returned by Save. For example, an existing report
            ' with Id 12 returns 12 whether or not Save ran.
            If RptIn.Id > 0 Then
                rptId = RptIn.Id
            End If

            ' The compiled report layout is attached only under the same flag as the definition.
            ' This keeps the layout file in step with the saved SQL.
            If RptIn.ActualizarPorChk Then

                Dim rptData As Byte() = My.Resources.INV_RPT_InventarioFisico

                Dim BalFile As New eBook.BusinessLayer.CLS_FileAttach
                Dim fila As New eBook.EntityObjects.CLS_FileAttachInfo
                ' The attachment is keyed by the section "dbCONF_REPORTES" plus the report id. The
                ' file therefore belongs to the catalog row resolved above.
                fila.ProgramSec = "dbCONF_REPORTES"
                fila.IdSec = rptId
                fila.AttachDate = Now
                fila.FileName = "INV_RPT_InventarioFisico.rpt"
                fila.FileData = rptData
                BalFile.Save(fila)
            End If

            ' A caller receives 0 when nothing was saved and no existing positive Id was found.
            Return rptId

        End Function

        Public Function TraspasoAlmacen() As Integer

            Dim rptId As Integer = 0

            Dim rptSQL As String = My.Resources.RPT_TraspasoAlmacen
            ' The name is a literal here rather than a field, so GetReport matches on exactly this
            ' string.
            Dim rptName As String = "inv_TraspasoAlmacen"
            Dim rptDesc As String = "Reporte Traspaso de Almacén"

            Dim dalReport As New eBook.BusinessLayer.CLS_ReportBAL
            Dim RptIn As eBook.EntityObjects.CLS_ReportInfo = dalReport.GetReport(rptName)
            If RptIn Is Nothing OrElse RptIn.Id <= 0 Then RptIn = New eBook.EntityObjects.CLS_ReportInfo
            With RptIn
                .Name = rptName
                .Description = rptDesc
                .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.Table
                .SQLStatement = rptSQL
            End With

            Dim rpqu As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)

            Dim rpqui As eBook.EntityObjects.CLS_ReportQuestionInfo

            rpqui = New eBook.EntityObjects.CLS_ReportQuestionInfo
            With rpqui
                .FilterName = "@NUM_DOC"
                .FilterPrompt = "Folio"
                .FieldType = "TEXTO"
                .CompareOperator = "="
            End With
            rpqu.Add(rpqui)

            ' The same rule applies: save only when ActualizarPorChk is set, then prefer the
            ' record's positive Id over the Save result.
            If RptIn.ActualizarPorChk Then
                rptId = dalReport.Save(RptIn, rpqu)
            End If

            If RptIn.Id > 0 Then
                rptId = RptIn.Id
            End If


            Return rptId

        End Function

        ''' <summary>
        ''' Turns transfer Num_Doc into an exit document in the origin database and an entry
        ''' document in the destination project's database. It returns -1 when both are saved, and 0
        ''' when dates differ or no project matches.
        ''' </summary>
        Public Function GeneraTraspasoAlmacen(ByVal Num_Doc As Integer) As Integer
            Dim rslt As Integer
            Try


                Dim _configgeneral As New BusinessLayer.CLS_ConfigGeneralBAL
                Dim _configgeneralinfosalida As New EntityObjects.CLS_ConfigGeneralInfo
                Dim _configgeneralinfoentrada As New EntityObjects.CLS_ConfigGeneralInfo

                Dim _reports As New BusinessLayer.CLS_BasicReportBAL

                Dim _businessTraspasoCab As New BusinessLayer.CLS_TraspasoAlmacenBAL
                Dim _traspasosalida As New EntityObjects.CLS_TraspasoAlmacenInfo

                Dim _almacen As New BusinessLayer.CLS_AlmacenBAL
                Dim _AlmacenInfo As New EntityObjects.CLS_AlmacenInfo
                Dim _DocGeneralCab As New BusinessLayer.CLS_DocumentoGeneralBAL
                Dim _DocGeneralinfoCab As New EntityObjects.CLS_DocumentoGeneralInfo

                Dim _Proyectos As New BusinessLayer.CLS_ProyectosBAL
                Dim _proyectoInfo As New EntityObjects.CLS_ProyectosInfo


                ' The origin configuration is the row with num_doc = 1 on the default connection.
                ' Its system date sets the document dates and the recalculation period.
                _configgeneralinfosalida = _configgeneral.GetEntityObject("num_doc = 1")

                ' The recalculation call is built from origin data but only executed later against
                ' the destination. For example, a system date in month 3 of year Y yields "EXEC
                ' <procedure> 3,Y".
                Dim sqlexec As String = "EXEC {0} {1},{2}"
                Dim rslt2 As String = String.Format(sqlexec,
                                                   spGeneraRecalculoExistencia,
                                                   _configgeneralinfosalida.fhaSistema.Month.ToString,
                                                   _configgeneralinfosalida.fhaSistema.Year.ToString)

                ' The transfer's Almacen value is used three ways. It is the project key for
                ' CLS_ProyectosBAL, the ProyectoID filter for the warehouse, and the Almacen of
                ' both documents.
                _traspasosalida = _businessTraspasoCab.GetEntityObject(Num_Doc)
                _proyectoInfo = _Proyectos.GetEntityObject(_traspasosalida.Almacen)
                _AlmacenInfo = _almacen.GetEntityObject($"ProyectoID={_traspasosalida.Almacen}")

                _DocGeneralinfoCab.Almacen = _traspasosalida.Almacen
                _DocGeneralinfoCab.Estatus = "N" 'programa
                ' The exit document type comes from the origin configuration's ID_ST. The entry
                ' document type comes from the warehouse's EntradaTraspaso instead.
                _DocGeneralinfoCab.TipodeDocumento = _configgeneralinfosalida.ID_ST
                _DocGeneralinfoCab.FechaDocumento = _configgeneralinfosalida.fhaSistema
                _DocGeneralinfoCab.TipodeIVA = "1"
                _DocGeneralinfoCab.TipoDescuento = "0"

                _DocGeneralinfoCab.Descuento = 0
                _DocGeneralinfoCab.TotalSubTotal = 0
                _DocGeneralinfoCab.RetIVA = 0
                _DocGeneralinfoCab.RetISR = 0
                _DocGeneralinfoCab.RetFlete = 0
                _DocGeneralinfoCab.RetIVAxArren = 0

                _DocGeneralinfoCab.RetISRxArren = 0
                _DocGeneralinfoCab.TotalGeneral = 0
                _DocGeneralinfoCab.GranTotal = 0
                _DocGeneralinfoCab.REF1 = 0
                ' REF2 holds the transfer Id on both documents. This links each generated document
                ' back to its transfer.
                _DocGeneralinfoCab.REF2 = _traspasosalida.Id
                _DocGeneralinfoCab.Observaciones1 =
                    _traspasosalida.Observaciones1
                _DocGeneralinfoCab.Observaciones2 =
                    _traspasosalida.Observaciones2

                ' Each transfer row becomes one detail line, and its SubTotal is added to the
                ' header's TotalSubTotal. An empty detail leaves all totals at 0.
                For Each row In _traspasosalida.Detalle
                    Dim detinfo = New EntityObjects.CLS_DocumentoGeneralDETInfo

                    detinfo.Codigo = row.Articulo
                    detinfo.Descripcion = row.Descripcion
                    detinfo.Cantidad = row.Unidades
                    detinfo.PrecioUnitario = row.PrecioPromedio
                    ' Line value is units times average price. For example, 4 units at 2.5 give
                    ' 10, and rows of 10 and 6 bring TotalSubTotal to 16.
                    detinfo.SubTotal = row.Unidades * row.PrecioPromedio
                    _DocGeneralinfoCab.Detalle.Add(detinfo)
                    _DocGeneralinfoCab.TotalSubTotal = _DocGeneralinfoCab.TotalSubTotal + detinfo.SubTotal
                Next
                ' No discount or withholding is applied, so TotalGeneral and GranTotal both equal
                ' the detail sum.
                _DocGeneralinfoCab.TotalGeneral = _DocGeneralinfoCab.TotalSubTotal
                _DocGeneralinfoCab.GranTotal = _DocGeneralinfoCab.TotalSubTotal

                Dim _proyectos1 As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                ' The configured project list is scanned for the entry whose Id equals the
                ' warehouse project's Clave. That project supplies the destination connection
                ' strings.
                Dim _proyectosdes = _proyectos1.DeserializeProjects

                ' Both branches inside a match return, so only the first matching project is ever
                ' processed.
                For Each proyecto In _proyectosdes
                    If proyecto.Id = _proyectoInfo.Clave Then


                        ' The destination connection set is used for article validation, the
                        ' destination configuration read, the entry save and the stock
                        ' recalculation.
                        Dim _configDestino = _proyectos1.GetConnectionStringsObject(proyecto)
                        Dim _Docgeneralent As New BusinessLayer.CLS_DocumentoGeneralBAL
                        Dim _DocGeneralinfoent As New EntityObjects.CLS_DocumentoGeneralInfo

                        _DocGeneralinfoent.Almacen = _traspasosalida.Almacen
                        _DocGeneralinfoent.Estatus = "N" 'programa
                        ' Almacen is copied from the transfer just as on the exit document. Only
                        ' the document type differs between the two headers.
                        _DocGeneralinfoent.TipodeDocumento = _AlmacenInfo.EntradaTraspaso
                        _DocGeneralinfoent.FechaDocumento = _configgeneralinfosalida.fhaSistema
                        _DocGeneralinfoent.TipodeIVA = "1"
                        _DocGeneralinfoent.TipoDescuento = "0"

                        _DocGeneralinfoent.Descuento = 0
                        _DocGeneralinfoent.TotalSubTotal = 0
                        _DocGeneralinfoent.RetIVA = 0
                        _DocGeneralinfoent.RetISR = 0
                        _DocGeneralinfoent.RetFlete = 0
                        _DocGeneralinfoent.RetIVAxArren = 0

                        _DocGeneralinfoent.RetISRxArren = 0
                        _DocGeneralinfoent.TotalGeneral = 0
                        _DocGeneralinfoent.GranTotal = 0
                        _DocGeneralinfoent.REF1 = 0
                        _DocGeneralinfoent.REF2 = _traspasosalida.Id
                        _DocGeneralinfoent.Observaciones1 =
                            _traspasosalida.Observaciones1
                        _DocGeneralinfoent.Observaciones2 =
                            _traspasosalida.Observaciones2

                        ' ValidaArticulo receives each article code and the destination connection
                        ' before its line is added. An exception it raises ends the method in the
                        ' catch before anything is saved.
                        For Each row In _traspasosalida.Detalle
                            'probar si estan los articulos
                            ValidaArticulo(row.Articulo, _configDestino.SystemConnectionString)

                            Dim detinfo = New EntityObjects.CLS_DocumentoGeneralDETInfo

                            detinfo.Codigo = row.Articulo
                            detinfo.Descripcion = row.Descripcion
                            detinfo.Cantidad = row.Unidades
                            detinfo.PrecioUnitario = row.PrecioPromedio
                            detinfo.SubTotal = row.Unidades * row.PrecioPromedio
                            _DocGeneralinfoent.Detalle.Add(detinfo)
                            _DocGeneralinfoent.TotalSubTotal = _DocGeneralinfoent.TotalSubTotal + detinfo.SubTotal
                        Next
                        _DocGeneralinfoent.TotalGeneral = _DocGeneralinfoent.TotalSubTotal
                        _DocGeneralinfoent.GranTotal = _DocGeneralinfoent.TotalSubTotal


                        ' The destination's own num_doc = 1 configuration supplies its system date
                        ' for the comparison below.
                        _configgeneralinfoentrada = _configgeneral.GetEntityObject("num_doc = 1", _configDestino.SystemConnectionString)



                        ' Only year, month and day are compared, so times of day on the two system
                        ' dates do not matter. For example, 10:00 and 18:00 on the same day pass.
                        If _configgeneralinfosalida.fhaSistema.Year = _configgeneralinfoentrada.fhaSistema.Year And
                            _configgeneralinfosalida.fhaSistema.Month = _configgeneralinfoentrada.fhaSistema.Month And
                            _configgeneralinfosalida.fhaSistema.Day = _configgeneralinfoentrada.fhaSistema.Day Then

                            Dim _numdocentrada As Integer

                            ' The destination entry document is saved before the origin exit
                            ' document, so a failed destination save leaves the origin as it was.
                            ' Both use the same detail rows and totals, and both carry the
                            ' transfer Id in REF2.
                            _numdocentrada = _Docgeneralent.Save(_DocGeneralinfoent, _configDestino.SystemConnectionString)

                            ' The exit document goes to the default connection. Its returned
                            ' number is shown to the user but is not the method's return value.
                            rslt = _DocGeneralCab.Save(_DocGeneralinfoCab)

                            ' The transfer is marked with status 1 and saved only after both
                            ' documents are saved.
                            _traspasosalida.Estatus = 1 'autorizado

                            _businessTraspasoCab.Save(_traspasosalida)
                            ' The recalculation runs only against the destination connection,
                            ' using the origin's month and year. An exception here leaves both
                            ' documents and the transfer status already saved, because the catch
                            ' undoes nothing.
                            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(rslt2,
                                                                          _configDestino.SystemConnectionString,
                                                                          _Timeout)
                            ' A message box reports both document numbers, so this path blocks
                            ' until the user closes it.
                            MsgBox($"Se generon documentos de traspaso Salida : {rslt.ToString}" &
                                   $" y Entrada : {_numdocentrada.ToString}", MsgBoxStyle.Information,
                                   "Traspaso de Articulos")
                            ' -1 signals success and cannot be confused with a document number or
                            ' with the 0 returned on refusal.
                            Return -1
                        Else

                            ' On a date mismatch, nothing is saved and the transfer status is
                            ' unchanged. The user sees both dates in dd/MM/yyyy form.
                            MsgBox($"La fecha de Inventario Origen y destino difieren" &
                                   $" Origen: {_configgeneralinfosalida.fhaSistema.ToString("dd/MM/yyyy")}" &
                                   $" Destino: {_configgeneralinfoentrada.fhaSistema.ToString("dd/MM/yyyy")}",
                                   MsgBoxStyle.Information,
                                   "Traspaso de Articulos")
                            Return 0
                        End If
                    End If
                Next

                ' This point is reached when no deserialized project has an Id equal to the
                ' warehouse project's Clave. No document is saved, the transfer status does not
                ' change, and 0 is returned.
                Return 0
            Catch ex As Exception
                ' Any failure, including the saves above, is logged and rethrown with only its
                ' message text.
                Dim msg As String = String.Format("CLS_BasicReportDAL.GeneraTraspasoAlmacen: {0}", ex.Message)
                System.Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

#End Region

    End Class

End Namespace

' Turns a physical inventory's count differences into stock documents, and registers report
' definitions in the report catalog. GeneraPolizaAjuste reads the general configuration and one
' physical inventory. Positive differences go into one document, typed ID_EA and addressed to the
' adjustment supplier. Negative differences go into a second document, typed ID_SA and addressed
' to the adjustment department. It then closes the inventory, recalculates stock and reports the
' new document numbers in a message box. Each report method follows the same sequence: create its
' stored procedure script, build an EXEC statement with named placeholders, load or create the
' report record by name, and describe one prompt per placeholder. When ActualizarPorChk is set, it
' saves the record and, in most cases, attaches the embedded .rpt layout keyed by the returned
' report id.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects

Namespace InventCore.DataLayer
    Partial Public Class CLS_BasicReportDAL

        ''' <summary>
        ''' Builds and saves the adjustment documents for the physical inventory whose key is
        ''' Num_doc, then marks that inventory as processed. The documents are built from the
        ''' inventory's detail lines, priced at each line's PrecioPromedio.
        ''' </summary>
        Public Function GeneraPolizaAjuste(Num_doc As Integer) As Integer

            Try
                Dim oBAL As New CLS_ConfigGeneralBAL
                Dim oInfo As New CLS_ConfigGeneralInfo
                Dim oInventarioFisicoBal As New CLS_InventarioFisicoBAL
                Dim oInventarioFisicoInfo As New CLS_InventarioFisicoInfo
                Dim oDSBAL As CLS_DocumentoGeneralBAL
                Dim oDSInfo As CLS_DocumentoGeneralInfo
                Dim oDEBAL As CLS_DocumentoGeneralBAL
                Dim oDEInfo As CLS_DocumentoGeneralInfo
                Dim oDETInfo As CLS_DocumentoGeneralDETInfo
                Dim num_d_r As Integer
                Dim num_s_r As Integer

                ' Loads the configuration row matched by the filter text "num_doc = 1". Its
                ' ProvAjuste, DeptoAjustes, ID_EA, ID_SA and fhaSistema values supply the party,
                ' the document type and the date for both documents below.
                oInfo = oBAL.GetEntityObject("num_doc = 1")
                ' The inventory's Detalle lines carry Articulo, Descripcion, Diferencia and
                ' PrecioPromedio, and both passes below read them.
                oInventarioFisicoInfo = oInventarioFisicoBal.GetEntityObject(Num_doc)
                oDSBAL = New CLS_DocumentoGeneralBAL
                oDSInfo = New CLS_DocumentoGeneralInfo
                oDEBAL = New CLS_DocumentoGeneralBAL
                oDEInfo = New CLS_DocumentoGeneralInfo
                ' Each counter keeps 0 unless its document is actually saved; the closing message
                ' picks its text from these two values.
                num_d_r = 0 : num_s_r = 0

                ' The first document collects surplus lines. Header amounts start at 0 and only
                ' TotalSubTotal is accumulated from the lines; REF2 ties the document to the
                ' inventory Id.
                With oDSInfo
                    .ClaveProveedor = oInfo.ProvAjuste
                    .NombreProveedor = oInfo.NombreProveedor
                    .Estatus = "N"
                    .TipodeDocumento = oInfo.ID_EA
                    .FechaDocumento = oInfo.fhaSistema
                    .TipodeIVA = "1"
                    .TipoDescuento = "0"
                    .Descuento = 0
                    .TotalSubTotal = 0
                    .RetIVA = 0
                    .RetISR = 0
                    .RetFlete = 0
                    .RetIVAxArren = 0
                    .RetISRxArren = 0
                    .TotalGeneral = 0
                    .GranTotal = 0
                    .REF1 = 0
                    .REF2 = oInventarioFisicoInfo.Id

                    For Each inf As CLS_InventarioFisicoDETInfo In oInventarioFisicoInfo.Detalle
                        ' Only positive differences land here, negatives go to the second document
                        ' and a zero difference goes to neither. Example: Diferencia 3 at
                        ' PrecioPromedio 10.5 gives Cantidad 3 and SubTotal 31.5, which is added
                        ' to TotalSubTotal.
                        If inf.Diferencia > 0 Then

                            oDETInfo = New CLS_DocumentoGeneralDETInfo
                            oDETInfo.Codigo = inf.Articulo
                            oDETInfo.Descripcion = inf.Descripcion
                            oDETInfo.Cantidad = inf.Diferencia
                            oDETInfo.PrecioUnitario = inf.PrecioPromedio
                            oDETInfo.SubTotal = oDETInfo.Cantidad * inf.PrecioPromedio
                            oDSInfo.Detalle.Add(oDETInfo)

                            oDSInfo.TotalSubTotal += oDETInfo.SubTotal
                        End If
                    Next

                    ' With no positive difference nothing is saved and num_d_r stays 0. No
                    ' discount or withholding is applied, so TotalGeneral and GranTotal simply
                    ' copy the subtotal.
                    If oDSInfo.Detalle.Count > 0 Then
                        oDSInfo.TotalGeneral = oDSInfo.TotalSubTotal
                        oDSInfo.GranTotal = oDSInfo.TotalSubTotal

                        ' The value returned by Save is kept as the document number later shown to
                        ' the user.
                        num_d_r = oDSBAL.Save(oDSInfo)
                    End If

                End With
                oDSInfo = Nothing
                oDSBAL = Nothing

                ' The second document mirrors the first, but it names the adjustments department
                ' instead of a supplier and uses type ID_SA.
                With oDEInfo
                    .ClaveDepartamen = oInfo.DeptoAjustes
                    .NombreDepartame = oInfo.NombreDepto
                    .Estatus = "N"
                    .TipodeDocumento = oInfo.ID_SA
                    .FechaDocumento = oInfo.fhaSistema
                    .TipodeIVA = "1"
                    .TipoDescuento = "0"
                    .Descuento = 0
                    .TotalSubTotal = 0
                    .RetIVA = 0
                    .RetISR = 0
                    .RetFlete = 0
                    .RetIVAxArren = 0
                    .RetISRxArren = 0
                    .TotalGeneral = 0
                    .GranTotal = 0
                    .REF1 = 0
                    .REF2 = oInventarioFisicoInfo.Id

                    For Each inf As CLS_InventarioFisicoDETInfo In oInventarioFisicoInfo.Detalle
                        ' Negative differences are flipped to positive quantities, so this
                        ' document lists amounts to remove. Example: Diferencia -2 at
                        ' PrecioPromedio 8 gives Cantidad 2 and SubTotal 16.
                        If inf.Diferencia < 0 Then

                            oDETInfo = New CLS_DocumentoGeneralDETInfo
                            oDETInfo.Codigo = inf.Articulo
                            oDETInfo.Descripcion = inf.Descripcion
                            oDETInfo.Cantidad = (inf.Diferencia * (-1))
                            oDETInfo.PrecioUnitario = inf.PrecioPromedio
                            oDETInfo.SubTotal = oDETInfo.Cantidad * (inf.PrecioPromedio)
                            oDEInfo.Detalle.Add(oDETInfo)

                            oDEInfo.TotalSubTotal += oDETInfo.SubTotal
                        End If
                    Next

                    ' The same empty rule applies as for the first document: if no line has a
                    ' negative difference, num_s_r remains 0 and nothing is saved.
                    If oDEInfo.Detalle.Count > 0 Then
                        oDEInfo.TotalGeneral = oDEInfo.TotalSubTotal
                        oDEInfo.GranTotal = oDEInfo.TotalSubTotal
                        num_s_r = oDEBAL.Save(oDEInfo)
                    End If

                End With
                oDEInfo = Nothing
                oDEBAL = Nothing

                ' The inventory is set to Estatus 1 and saved only after both documents are
                ' handled. This happens even when neither document was created, for example when
                ' every difference is zero.
                oInventarioFisicoInfo.Estatus = 1
                oInventarioFisicoBal.Save(oInventarioFisicoInfo)

                Dim BAL_reportecongelado As New CLS_BasicReportBAL
                ' Stock is recalculated from fhaSistema, the same date stamped on both new
                ' documents.
                BAL_reportecongelado.RecalculoExistencias(oInfo.fhaSistema)


                ' The branches show either both numbers, only the entry number or only the exit
                ' number; no message appears when both counters are 0. Example: num_d_r 0 and
                ' num_s_r 57 shows only the exit message with 57.
                If num_d_r > 0 And num_s_r > 0 Then
                    MsgBox(String.Format("Se generon documentos de Salida : {0} y Entrada : {1}", num_s_r.ToString, num_d_r.ToString), MsgBoxStyle.Information, "Inventario Fisico")
                ElseIf num_d_r > 0 Then
                    MsgBox(String.Format("Se generon documento de Entrada : {0}", num_d_r.ToString), MsgBoxStyle.Information, "Inventario Fisico")
                ElseIf num_s_r > 0 Then
                    MsgBox(String.Format("Se generon documento de salida : {0}", num_s_r.ToString), MsgBoxStyle.Information, "Inventario Fisico")
                End If

                ' The method returns -1 on every path that finishes without an exception; the
                ' document numbers reach the user only through the message box.
                Return -1

            Catch ex As Exception
                ' Any failure is prefixed with the method name, written to the console and
                ' rethrown as a new Exception that carries only this text.
                Dim msg As String = String.Format("CLS_BasicReportDAL.GeneraPolizaAjuste: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


        ''' <summary>
        ''' Registers the article catalog report and returns its report id. The stored procedure
        ''' takes no parameters, so the report gets no prompts.
        ''' </summary>
        Public Function CatalogodeArticulos() As Integer

            Try
                Dim liAnswer As Integer = 0
                Dim lsRptNom As String = rptCatalogodeArticulos
                Dim lsRptDesc As String = "Reporte Catálogo de Artículos"

                'Create the stored procedure if it does not exists
                'This common code must be placed in all functions
                Dim oDAL As New CLS_BasicReportDAL
                ' Runs the procedure creation script through a separate instance of this class,
                ' before the statement that calls the procedure is stored.
                oDAL.ExecuteScript_SP_CatalogoArticulos()

                'Create the report statement
                Dim lsSQL As String = String.Format("EXEC {0}", DataLayer.CLS_BasicReportDAL.spCatalogoArticulos)


                Dim oRptBus As New eBook.BusinessLayer.CLS_ReportBAL
                ' Looks the report up by its name. A missing result, or one with Id <= 0, is
                ' replaced by a fresh empty record, so an existing definition is reused when one
                ' is found.
                Dim oRptInfo As eBook.EntityObjects.CLS_ReportInfo = oRptBus.GetReport(lsRptNom)
                If oRptInfo Is Nothing OrElse oRptInfo.Id <= 0 Then
                    oRptInfo = New eBook.EntityObjects.CLS_ReportInfo
                End If
                ' Name, description, type and statement are overwritten on every call, but they
                ' are only persisted below when ActualizarPorChk is true.
                With oRptInfo
                    .Name = lsRptNom
                    .Description = lsRptDesc
                    .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.CrystalReport
                    .SQLStatement = lsSQL
                End With

                ' The prompt list is empty because the EXEC statement has no placeholders.
                Dim oQuestionLst As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)
                ' Save runs only when ActualizarPorChk is true, and its return becomes the
                ' fallback id.
                If oRptInfo.ActualizarPorChk Then liAnswer = oRptBus.Save(oRptInfo, oQuestionLst)
                ' The record's own Id wins whenever it is positive. If the flag is off and no
                ' stored record was found, the result stays 0.
                If oRptInfo.Id > 0 Then liAnswer = oRptInfo.Id Else liAnswer = liAnswer
                ' The layout file is attached in the same case that saved the report. It is keyed
                ' by liAnswer under program section "dbCONF_REPORTES", so the attachment points at
                ' the id this method returns.
                If oRptInfo.ActualizarPorChk Then

                    Dim FileData As Byte()
                    ' The .rpt layout comes from the assembly's embedded resources; the stored
                    ' file name is set separately on the next line.
                    FileData = My.Resources.INV_RPT_CatalogoArticulos
                    Dim lsFileName As String = "INV_RPT_CatalogoArticulos.rpt"
                    Dim fileBus As New eBook.BusinessLayer.CLS_FileAttach
                    Dim fileInfo As New eBook.EntityObjects.CLS_FileAttachInfo
                    With fileInfo
                        .ProgramSec = "dbCONF_REPORTES"
                        .IdSec = liAnswer
                        ' AttachDate takes the local clock from Now(), not the configured system
                        ' date.
                        .AttachDate = Now()
                        .FileName = lsFileName
                        .FileData = FileData
                    End With
                    fileBus.Save(fileInfo)
                End If

                ' Returns 0 when ActualizarPorChk is off and no record with a positive Id existed.
                Return liAnswer
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.CatalogodeArticulos: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function


        Public Function CatalogodeArticulosXGrupo() As Integer

            Try
                Dim liAnswer As Integer = 0
                Dim lsRptNom As String = rptCatalogodeArticulosXGrupos
                Dim lsRptDesc As String = "Reporte Catálogo de Artículos por Grupos"

                'Create the stored procedure if it does not exists
                'This common code must be placed in all functions
                Dim oDAL As New CLS_BasicReportDAL
                oDAL.ExecuteScript_SP_CatalogoArticulosXGrupo()

                'Create the report statement
                Dim lsSQL As String = String.Format("EXEC {0} {1},{2}", _
                                                    DataLayer.CLS_BasicReportDAL.spCatalogoArticulosXGrupo, _
                                                    "@GRP", _
                                                    "@ORDENARX")


                Dim oRptBus As New eBook.BusinessLayer.CLS_ReportBAL
                Dim oRptInfo As eBook.EntityObjects.CLS_ReportInfo = oRptBus.GetReport(lsRptNom)
                If oRptInfo Is Nothing OrElse oRptInfo.Id <= 0 Then
                    oRptInfo = New eBook.EntityObjects.CLS_ReportInfo
                End If
                With oRptInfo
                    .Name = lsRptNom
                    .Description = lsRptDesc
                    .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.CrystalReport
                    .SQLStatement = lsSQL
                End With

                Dim oQuestionLst As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)

                ' Each prompt's FilterName repeats one placeholder of the statement, in the same
                ' order. When renaming a placeholder, keep both in step.
                Dim BplGpoArt As New CLS_GrupoArticuloBAL
                Dim oQuestion As New eBook.EntityObjects.CLS_ReportQuestionInfo
                With oQuestion
                    .FilterName = "@GRP"
                    .FilterPrompt = "Grupo de Artículos"
                    .FieldType = "TEXTO"
                    ' The group prompt gets its lookup help from the article group layer. It has
                    ' no default and is not marked mandatory, so it may be left blank.
                    .HelpId = BplGpoArt.GetHelp_GrupoArticulo
                    .CompareOperator = "="
                End With
                oQuestionLst.Add(oQuestion)

                Dim BplOrdenacion As New CLS_TipoOrdenacionBAL
                Dim oQuestion2 As New eBook.EntityObjects.CLS_ReportQuestionInfo
                With oQuestion2
                    .FilterName = "@ORDENARX"
                    .FilterPrompt = "Tipo de Ordenación"
                    .FieldType = "TEXTO"
                    .HelpId = BplOrdenacion.GetHelp_TipoOrdenacion
                    ' The ordering prompt is mandatory and starts at "N", with choices offered by
                    ' the ordering-type lookup.
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                oQuestionLst.Add(oQuestion2)

                ' As in the catalog report, the save runs only under ActualizarPorChk, and a
                ' positive record Id takes precedence over Save's return.
                If oRptInfo.ActualizarPorChk Then liAnswer = oRptBus.Save(oRptInfo, oQuestionLst)
                If oRptInfo.Id > 0 Then liAnswer = oRptInfo.Id Else liAnswer = liAnswer
                If oRptInfo.ActualizarPorChk Then

                    Dim FileData As Byte()
                    ' The attached layout comes from its own embedded resource and is stored under
                    ' the same section name as the other reports.
                    FileData = My.Resources.INV_RPT_ArticulosXGrupo
                    Dim lsFileName As String = "INV_RPT_ArticulosXGrupo.rpt"
                    Dim fileBus As New eBook.BusinessLayer.CLS_FileAttach
                    Dim fileInfo As New eBook.EntityObjects.CLS_FileAttachInfo
                    With fileInfo
                        .ProgramSec = "dbCONF_REPORTES"
                        .IdSec = liAnswer
                        .AttachDate = Now()
                        .FileName = lsFileName
                        .FileData = FileData
                    End With
                    fileBus.Save(fileInfo)
                End If

                Return liAnswer
            Catch ex As Exception
                ' The failure is wrapped with the method name prefix, logged to the console and
                ' rethrown.
                Dim msg As String = String.Format("CLS_BasicReportDAL.CatalogodeArticulosxGrupo: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

        ''' <summary>
        ''' Registers the price change report with five placeholders. Unlike the other report
        ''' methods here, it attaches no layout file.
        ''' </summary>
        Public Function CambioDePrecios() As Integer

            Try
                Dim liAnswer As Integer = 0
                Dim lsRptNom As String = rptCambioPrecios
                Dim lsRptDesc As String = "Reporte de Aumento de Precios"

                'Create the stored procedure if it does not exists
                'This common code must be placed in all functions
                Dim oDAL As New CLS_BasicReportDAL
                ' Creates the price change procedure script before the statement that calls it is
                ' stored.
                oDAL.ExecuteScript_SP_CambioPrecios()


                'Create the report statement
                Dim lsSQL As String = String.Format("EXEC {0} {1},{2},{3},{4},{5}", DataLayer.CLS_BasicReportDAL.spCambioPrecios, _
                                                    "@TPO", "@FHAINI", "@FHAFIN", "@GRP", "@ORDENARX")


                Dim oRptBus As New eBook.BusinessLayer.CLS_ReportBAL
                Dim oRptInfo As eBook.EntityObjects.CLS_ReportInfo = oRptBus.GetReport(lsRptNom)
                If oRptInfo Is Nothing OrElse oRptInfo.Id <= 0 Then
                    oRptInfo = New eBook.EntityObjects.CLS_ReportInfo
                End If
                With oRptInfo
                    .Name = lsRptNom
                    .Description = lsRptDesc
                    .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.CrystalReport
                    .SQLStatement = lsSQL
                End With

                Dim oQuestionLst As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)

                ' The period type prompt is mandatory and defaults to "M"; its prompt text offers
                ' M for month or S for week.
                Dim oQuestion As New eBook.EntityObjects.CLS_ReportQuestionInfo
                With oQuestion
                    .FilterName = "@TPO"
                    .FilterPrompt = "(M) Mes / (S) Semana " 'Mensual o Semanal
                    .FieldType = "TEXTO"
                    .DefaultValue = "M"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                oQuestionLst.Add(oQuestion)

                Dim oQuestion2 As New eBook.EntityObjects.CLS_ReportQuestionInfo
                With oQuestion2
                    .FilterName = "@FHAINI"
                    .FilterPrompt = "Fecha Inicial"
                    .FieldType = "FECHA"
                    ' The start date is prefilled from the StartOfMonth environment variable.
                    .EnvironmentVariable = eBook.EntityObjects.CLS_ReportQuestionInfo.eEnvironmentVariable.StartOfMonth
                    .CompareOperator = "="
                End With
                oQuestionLst.Add(oQuestion2)

                Dim oQuestion3 As New eBook.EntityObjects.CLS_ReportQuestionInfo
                With oQuestion3
                    .FilterName = "@FHAFIN"
                    .FilterPrompt = "Fecha Final"
                    .FieldType = "FECHA"
                    ' The end date uses the same StartOfMonth variable, so both dates begin equal
                    ' until the user changes one.
                    .EnvironmentVariable = eBook.EntityObjects.CLS_ReportQuestionInfo.eEnvironmentVariable.StartOfMonth
                    .CompareOperator = "="
                End With
                oQuestionLst.Add(oQuestion3)

                Dim BplGpoArt As New CLS_GrupoArticuloBAL
                Dim oQuestion4 As New eBook.EntityObjects.CLS_ReportQuestionInfo
                With oQuestion4
                    .FilterName = "@GRP"
                    .FilterPrompt = "Grupo de Artículos"
                    .FieldType = "TEXTO"
                    ' Uses the same group lookup and optional, blank-allowed behaviour as the
                    ' grouped catalog report.
                    .HelpId = BplGpoArt.GetHelp_GrupoArticulo
                    .CompareOperator = "="
                End With
                oQuestionLst.Add(oQuestion4)

                Dim BplOrdenacion As New CLS_TipoOrdenacionBAL
                Dim oQuestion5 As New eBook.EntityObjects.CLS_ReportQuestionInfo
                With oQuestion5
                    .FilterName = "@ORDENARX"
                    .FilterPrompt = "Tipo de Ordenación"
                    .FieldType = "TEXTO"
                    .HelpId = BplOrdenacion.GetHelp_TipoOrdenacion
                    ' The ordering prompt repeats the mandatory "N" default used in the grouped
                    ' catalog report.
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                oQuestionLst.Add(oQuestion5)

                ' Saves the definition and its five prompts only under ActualizarPorChk; a
                ' positive record Id takes precedence over Save's return.
                If oRptInfo.ActualizarPorChk Then liAnswer = oRptBus.Save(oRptInfo, oQuestionLst)
                If oRptInfo.Id > 0 Then liAnswer = oRptInfo.Id Else liAnswer = liAnswer

                ' Returns the report id, or 0 when nothing was stored and no record existed.
                Return liAnswer
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.CambiodePrecios: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function


        Public Function ArtFaltaCapturar() As Integer

            Try
                Dim liAnswer As Integer = 0
                Dim lsRptNom As String = rptArtFaltaCapturar
                Dim lsRptDesc As String = "Reporte de Arts que faltan Capturar"

                'Create the stored procedure if it does not exists
                'This common code must be placed in all functions
                Dim oDAL As New CLS_BasicReportDAL
                ' Creates the procedure script for this report before its statement is stored.
                oDAL.ExecuteScript_SP_Inv_ArtFaltaCapturar()

                'Create the report statement
                Dim lsSQL As String = String.Format("EXEC {0} {1}", _
                                                    DataLayer.CLS_BasicReportDAL.spArtFaltaCapturar, _
                                                    "@FTRO1")

                Dim oRptBus As New eBook.BusinessLayer.CLS_ReportBAL
                Dim oRptInfo As eBook.EntityObjects.CLS_ReportInfo = oRptBus.GetReport(lsRptNom)
                If oRptInfo Is Nothing OrElse oRptInfo.Id <= 0 Then
                    oRptInfo = New eBook.EntityObjects.CLS_ReportInfo
                End If
                With oRptInfo
                    .Name = lsRptNom
                    .Description = lsRptDesc
                    .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.CrystalReport
                    .SQLStatement = lsSQL
                End With

                Dim oQuestionLst As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)

                Dim BplInvFis As New CLS_InventarioFisicoDAL
                Dim oQuestion As New eBook.EntityObjects.CLS_ReportQuestionInfo
                ' The folio prompt is free text, with no lookup help, no default and no mandatory
                ' flag.
                With oQuestion
                    .FilterName = "@FTRO1"
                    .FilterPrompt = "Folio de Inv. Físico"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="

                End With
                oQuestionLst.Add(oQuestion)


                ' Saving happens only when ActualizarPorChk is true, together with the single
                ' folio prompt.
                If oRptInfo.ActualizarPorChk Then liAnswer = oRptBus.Save(oRptInfo, oQuestionLst)

                If oRptInfo.Id > 0 Then liAnswer = oRptInfo.Id Else liAnswer = liAnswer
                ' The attachment follows the same rule and section key as in the catalog reports,
                ' using this report's own layout resource.
                If oRptInfo.ActualizarPorChk Then

                    Dim FileData As Byte()
                    FileData = My.Resources.INV_RPT_ArtFaltaCapturar
                    Dim lsFileName As String = "INV_RPT_ArtFaltaCapturar.rpt"
                    Dim fileBus As New eBook.BusinessLayer.CLS_FileAttach
                    Dim fileInfo As New eBook.EntityObjects.CLS_FileAttachInfo
                    With fileInfo
                        .ProgramSec = "dbCONF_REPORTES"
                        .IdSec = liAnswer
                        .AttachDate = Now()
                        .FileName = lsFileName
                        .FileData = FileData
                    End With
                    fileBus.Save(fileInfo)
                End If

                Return liAnswer
            Catch ex As Exception
                ' Wraps the failure with this method's name, logs it to the console and rethrows
                ' it.
                Dim msg As String = String.Format("CLS_BasicReportDAL.ArtFaltaCapturar: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function


        ''' <summary>
        ''' Registers the final stock report. Its five placeholders cover the cut-off date, the
        ''' group, showing zero-stock articles, showing subgroups and the ordering.
        ''' </summary>
        Public Function ExistenciaFinal() As Integer

            Try
                Dim liAnswer As Integer = 0
                Dim lsRptNom As String = rptExistenciaFinal
                Dim lsRptDesc As String = "Reporte Final de Existencias"

                'Create the stored procedure if it does not exists
                'This common code must be placed in all functions
                Dim oDAL As New CLS_BasicReportDAL
                ' Creates the final stock procedure script before the statement that calls it is
                ' stored.
                oDAL.ExecuteScript_SP_ExistenciaFinal()


                'Create the report statement
                Dim lsSQL As String = String.Format("EXEC {0} {1},{2},{3},{4},{5}", DataLayer.CLS_BasicReportDAL.spExistenciaFinal, _
                "@FHA", "@GRP", "@SHOWENCERO", "@SHOWGRUPOS", "@ORDENARX")


                Dim oRptBus As New eBook.BusinessLayer.CLS_ReportBAL
                Dim oRptInfo As eBook.EntityObjects.CLS_ReportInfo = oRptBus.GetReport(lsRptNom)
                If oRptInfo Is Nothing OrElse oRptInfo.Id <= 0 Then
                    oRptInfo = New eBook.EntityObjects.CLS_ReportInfo
                End If
                With oRptInfo
                    .Name = lsRptNom
                    .Description = lsRptDesc
                    .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.CrystalReport
                    .SQLStatement = lsSQL
                End With

                Dim oQuestionLst As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)

                ' The cut-off date prompt is prefilled from the StartOfMonth environment variable.
                Dim oQuestion1 As New eBook.EntityObjects.CLS_ReportQuestionInfo
                With oQuestion1
                    .FilterName = "@FHA"
                    .FilterPrompt = "Fecha de Corte"
                    .FieldType = "FECHA"
                    .EnvironmentVariable = eBook.EntityObjects.CLS_ReportQuestionInfo.eEnvironmentVariable.StartOfMonth
                    .CompareOperator = "="
                End With
                oQuestionLst.Add(oQuestion1)

                Dim BplGpoArt As New CLS_GrupoArticuloBAL
                Dim oQuestion4 As New eBook.EntityObjects.CLS_ReportQuestionInfo
                ' The group filter is optional and uses the article group lookup, as in the other
                ' grouped reports.
                With oQuestion4
                    .FilterName = "@GRP"
                    .FilterPrompt = "Grupo de Artículos"
                    .FieldType = "TEXTO"
                    .HelpId = BplGpoArt.GetHelp_GrupoArticulo
                    .CompareOperator = "="
                End With
                oQuestionLst.Add(oQuestion4)

                ' One yes/no lookup object serves both flag prompts. Each flag is mandatory and
                ' defaults to "N".
                Dim BplSiNo As New CLS_SiNoBAL
                Dim oQuestion5 As New eBook.EntityObjects.CLS_ReportQuestionInfo
                With oQuestion5
                    .FilterName = "@SHOWENCERO"
                    .FilterPrompt = "¿Mostrar Artículos Sin Existencia?"
                    .FieldType = "TEXTO"
                    .HelpId = BplSiNo.GetHelp_SiNo
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                oQuestionLst.Add(oQuestion5)

                Dim oQuestion6 As New eBook.EntityObjects.CLS_ReportQuestionInfo
                With oQuestion6
                    .FilterName = "@SHOWGRUPOS"
                    .FilterPrompt = "¿Mostrar por Sub-Grupos?"
                    .FieldType = "TEXTO"
                    .HelpId = BplSiNo.GetHelp_SiNo
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                oQuestionLst.Add(oQuestion6)

                Dim BplOrdenacion As New CLS_TipoOrdenacionBAL
                Dim oQuestion7 As New eBook.EntityObjects.CLS_ReportQuestionInfo
                ' The ordering prompt is mandatory and defaults to "N", matching the other
                ' reports.
                With oQuestion7
                    .FilterName = "@ORDENARX"
                    .FilterPrompt = "Tipo de Ordenación"
                    .FieldType = "TEXTO"
                    .HelpId = BplOrdenacion.GetHelp_TipoOrdenacion
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                oQuestionLst.Add(oQuestion7)


                ' Saves the definition and its five prompts only when ActualizarPorChk is true.
                If oRptInfo.ActualizarPorChk Then liAnswer = oRptBus.Save(oRptInfo, oQuestionLst)

                ' A positive record Id takes precedence over the value returned by Save.
                If oRptInfo.Id > 0 Then liAnswer = oRptInfo.Id Else liAnswer = liAnswer

                ' The layout file is attached only in the case where the report itself was saved.
                If oRptInfo.ActualizarPorChk Then

                    Dim FileData As Byte()
                    ' The final stock layout is read from its embedded resource and stored under
                    ' "dbCONF_REPORTES", keyed by the returned id.
                    FileData = My.Resources.INV_RPT_ExistenciaFinal
                    Dim lsFileName As String = "INV_RPT_ExistenciaFinal.rpt"
                    Dim fileBus As New eBook.BusinessLayer.CLS_FileAttach
                    Dim fileInfo As New eBook.EntityObjects.CLS_FileAttachInfo
                    With fileInfo
                        .ProgramSec = "dbCONF_REPORTES"
                        .IdSec = liAnswer
                        .AttachDate = Now()
                        .FileName = lsFileName
                        .FileData = FileData
                    End With
                    fileBus.Save(fileInfo)
                End If

                Return liAnswer
            Catch ex As Exception
                ' The failure is prefixed with the method name, written to the console and
                ' rethrown as a new Exception.
                Dim msg As String = String.Format("CLS_BasicReportDAL.ExistenciaFinal: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function


    End Class

End Namespace

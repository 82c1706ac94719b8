' Registers inventory report definitions in the report catalogue and returns the Id of each
' definition. Each method first runs its own ExecuteScript_SP_* routine. It then builds an EXEC
' statement whose named placeholders repeat the FilterName of the prompts it creates. Next it
' loads the CLS_ReportInfo by report name, or starts a new one, and hands the definition and
' prompt list to CLS_ReportBAL.Save when ActualizarPorChk is set. Most methods then store an
' embedded .rpt layout under "dbCONF_REPORTES", keyed by the Id just obtained, so Save must come
' before the attachment. The methods share no fields: each creates its own DAL and BAL instances,
' and every failure is rethrown as a plain Exception prefixed with the class and method name.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.InventCore
Imports LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer

Namespace InventCore.DataLayer

    Partial Public Class CLS_BasicReportDAL


#Region "Constantes"

        'Procedimientos Almacenados

#End Region

#Region "Métodos Generador"

        ''' <summary>
        ''' Registra la definición del reporte Inv_CostoXProveedor 'Reporte Costo de Artículos Por Proveedor' y regresa su Id
        ''' </summary>
        Public Function CostoXProveedor() As Integer
            ' Everything below runs inside one Try, so a failure in the script run, a help lookup,
            ' Save or the attachment ends the method; steps that already completed are not rolled
            ' back here.
            Try
                ' _result stays 0 unless Save runs or the loaded definition already carries a
                ' positive Id.
                Dim _result As Integer = 0

                'Consulta
                Dim rptName As String = rptCostoXProveedor
                Dim rptDescription As String = "Reporte Costo de Artículos Por Proveedor"

                ' The script runs on a new instance of this class, before the ActualizarPorChk
                ' check further down and independently of it, so it executes on every call even
                ' when nothing is saved afterwards.
                Dim layDAL As New CLS_BasicReportDAL
                layDAL.ExecuteScript_SP_CostoXProveedor()

                Dim _sqlStament As String
                ' EXEC passes arguments by position, so the six placeholders must stay in the
                ' procedure's parameter order. The result looks like "EXEC <spCostoXProveedor>
                ' @FHAINI,@FHAFIN,@RFC,@GRP,@ORDENARX,@SINMOV", and each placeholder equals the
                ' FilterName of one question built below.
                _sqlStament = String.Format("EXEC {0} {1},{2},{3},{4},{5},{6}", _
                                            spCostoXProveedor, _
                                            "@FHAINI", _
                                            "@FHAFIN", _
                                            "@RFC", _
                                            "@GRP", _
                                            "@ORDENARX", _
                                            "@SINMOV" _
                                            )

                ' ''Preguntas
                Dim rptBAL As New CLS_ReportBAL
                ' Lookup is by report name, so a repeated call works on the stored definition and
                ' keeps its Id. A Nothing result, or an Id of 0 or less, is treated as not
                ' registered and replaced by an empty CLS_ReportInfo.
                Dim repIDef As CLS_ReportInfo = rptBAL.GetReport(rptName)
                If repIDef Is Nothing OrElse repIDef.Id <= 0 Then
                    repIDef = New CLS_ReportInfo
                End If
                ' Name, description, type and SQL text are overwritten even on a definition loaded
                ' from storage, so the statement built above replaces the stored one in memory.
                With repIDef
                    .Name = rptName
                    .Description = rptDescription
                    .ReportType = CLS_ReportInfo.eReportType.SQL
                    .SQLStatement = _sqlStament

                End With

                ' Questions are added in the same order as the EXEC placeholders, and each
                ' FilterName repeats its placeholder text character for character.
                Dim rptIQuest As New List(Of CLS_ReportQuestionInfo)
                ' ''Filtro FHAINI
                Dim filterInitDate As New CLS_ReportQuestionInfo
                ' The start and end dates are built the same way apart from name and prompt. Both
                ' are mandatory FECHA fields with the same environment value and operator "=".
                With filterInitDate
                    .FilterName = "@FHAINI"
                    .FilterPrompt = "Fecha Inicial"
                    .FieldType = "FECHA"
                    .EnvironmentVariable = 3 ' hoy
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                rptIQuest.Add(filterInitDate)

                ' ''Filtro FHAFIN
                Dim filterEndDate As New CLS_ReportQuestionInfo
                With filterEndDate
                    .FilterName = "@FHAFIN"
                    .FilterPrompt = "Fecha Final"
                    .FieldType = "FECHA"
                    .EnvironmentVariable = 3 ' hoy
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                rptIQuest.Add(filterEndDate)

                ' ''Filtro RFC de PROVEEDOR
                Dim rpBAL As New CLS_SupplierBAL
                ' Obligatorio is not set here, unlike the date prompts, so this question keeps
                ' whatever default CLS_ReportQuestionInfo gives it. Its choice list comes from the
                ' supplier help configuration.
                Dim filterRFC As New CLS_ReportQuestionInfo
                With filterRFC
                    .FilterName = "@RFC"
                    .FilterPrompt = "RFC de Proveedor"
                    .FieldType = "TEXTO"
                    .HelpId = rpBAL.GetSupplierHelpConfiguration
                    .CompareOperator = "="
                End With
                rptIQuest.Add(filterRFC)

                ' ''Filtro Grupo de Articulos
                Dim gpoAlmacenDA As New CLS_GrupoArticuloBAL
                Dim filterGpo As New CLS_ReportQuestionInfo
                ' The article-group question takes its lookup from GetHelp_GrupoArticulo and, like
                ' the supplier question, leaves Obligatorio at its default.
                With filterGpo
                    .FilterName = "@GRP"
                    .FilterPrompt = "Grupo de Artículos"
                    .FieldType = "TEXTO"
                    .HelpId = gpoAlmacenDA.GetHelp_GrupoArticulo()
                    .CompareOperator = "="
                End With
                rptIQuest.Add(filterGpo)

                ' ''Filtro Tipo de Ordenación 
                Dim ordenOrdenarxDA As New CLS_TipoOrdenacionBAL
                Dim filterTOrdenadoPor As New CLS_ReportQuestionInfo
                ' Sort order is mandatory and preset to "N", and its choices come from the
                ' ordering-type help. The same question appears in every report in this file.
                With filterTOrdenadoPor
                    .FilterName = "@ORDENARX"
                    .FilterPrompt = "Tipo de Ordenación"
                    .FieldType = "TEXTO"
                    .HelpId = ordenOrdenarxDA.GetHelp_TipoOrdenacion()
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                rptIQuest.Add(filterTOrdenadoPor)


                ' ''Filtro Artículos sin Movimientod 
                Dim articulosNoMov As New CLS_SiNoBAL
                Dim filterArtNoMov As New CLS_ReportQuestionInfo
                ' This yes/no question is mandatory and preset to "N". It is also flagged
                ' SoloLectura, which no other question in this file sets.
                With filterArtNoMov
                    .FilterName = "@SINMOV"
                    .FilterPrompt = "Articulos sin Movimientos"
                    .FieldType = "TEXTO"
                    .HelpId = articulosNoMov.GetHelp_SiNo()
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                    .SoloLectura = True
                End With
                rptIQuest.Add(filterArtNoMov)

                ' Save runs only when the definition's ActualizarPorChk flag is set. When the flag
                ' is off, the question list built above is never used and nothing is written.
                If repIDef.ActualizarPorChk Then
                    _result = rptBAL.Save(repIDef, rptIQuest)
                End If

                ' Traced: a stored definition with Id 12 gives _result 12, whatever Save returned.
                ' A definition whose Id is still 0 after Save, with Save returning 15, gives 15. A
                ' new definition with ActualizarPorChk off gives 0.
                If repIDef.Id > 0 Then
                    _result = repIDef.Id
                Else
                    _result = _result
                End If

                ' The layout is attached under the same flag and only after Save, because IdSec
                ' takes _result. If both Save and Id yielded 0, the attachment is stored with
                ' IdSec 0.
                If repIDef.ActualizarPorChk Then
                    ' The .rpt bytes come from the assembly's embedded resources, so changing the
                    ' layout means replacing the resource rather than a file on disk.
                    Dim NECReportStream As Byte() = My.Resources.INV_RPT_CostoXProveedor
                    Dim NECAtachedFile As New CLS_FileAttach
                    Dim NECAtachedFileInfo As New CLS_FileAttachInfo
                    With NECAtachedFileInfo
                        ' ProgramSec and IdSec together link the stored file to this report's
                        ' record in the report configuration section.
                        .ProgramSec = "dbCONF_REPORTES"
                        .IdSec = _result
                        .AttachDate = Now
                        .FileName = "INV_RPT_CostoXProveedor.rpt"
                        .FileData = NECReportStream
                    End With
                    NECAtachedFile.Save(NECAtachedFileInfo)
                End If

                Return _result

            Catch ex As Exception
                Dim message As String
                message = String.Format("{0}.{1}: {2}", "CLS_BasicReportDAL", "CostoXProveedor", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function


        ''' <summary>
        ''' Registra la definición del reporte EntXProveedor y regresa su Id
        ''' </summary>
        Public Function EntradaXProveedor() As Integer
            ' Same registration path as CostoXProveedor, but with three questions and no attached
            ' layout.
            Try
                Dim _result As Integer = 0

                'Consulta
                Dim rptName As String = rptEntradaXProveedor
                Dim rptDescription As String = "Reporte de Entrada X Proveedor"

                Dim layDAL As New CLS_BasicReportDAL
                ' The matching script for this report runs first, on every call, whatever the
                ' ActualizarPorChk flag says later.
                layDAL.ExecuteScript_SP_EntXProveedor()

                Dim _sqlStament As String
                ' Three positional placeholders; the supplier argument is named @CVEPROV here, not
                ' @RFC as in the cost report.
                _sqlStament = String.Format("EXEC {0} {1},{2},{3}", _
                                            spEntradaXProveedor, _
                                            "@FHAINI", _
                                            "@FHAFIN", _
                                            "@CVEPROV" _
                                            )

                ' ''Preguntas
                Dim rptBAL As New CLS_ReportBAL
                ' A Nothing or non-positive Id again means the definition is rebuilt from an empty
                ' CLS_ReportInfo.
                Dim repIDef As CLS_ReportInfo = rptBAL.GetReport(rptName)
                If repIDef Is Nothing OrElse repIDef.Id <= 0 Then
                    repIDef = New CLS_ReportInfo
                End If
                With repIDef
                    .Name = rptName
                    .Description = rptDescription
                    .ReportType = CLS_ReportInfo.eReportType.SQL
                    .SQLStatement = _sqlStament

                End With

                Dim rptIQuest As New List(Of CLS_ReportQuestionInfo)
                ' ''Filtro FHAINI
                Dim filterInitDate As New CLS_ReportQuestionInfo
                With filterInitDate
                    .FilterName = "@FHAINI"
                    .FilterPrompt = "Fecha Inicial"
                    .FieldType = "FECHA"
                    .EnvironmentVariable = 3 ' hoy
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                rptIQuest.Add(filterInitDate)

                ' ''Filtro FHAFIN
                Dim filterEndDate As New CLS_ReportQuestionInfo
                With filterEndDate
                    .FilterName = "@FHAFIN"
                    .FilterPrompt = "Fecha Final"
                    .FieldType = "FECHA"
                    .EnvironmentVariable = 3 ' hoy
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                rptIQuest.Add(filterEndDate)

                ' ''Filtro RFC de PROVEEDOR
                Dim rpBAL As New CLS_SupplierBAL
                Dim filterRFC As New CLS_ReportQuestionInfo
                With filterRFC
                    ' FilterName is @CVEPROV so that it matches the EXEC text, while the prompt
                    ' shown to the user still reads "RFC de Proveedor".
                    .FilterName = "@CVEPROV"
                    .FilterPrompt = "RFC de Proveedor"
                    .FieldType = "TEXTO"
                    .HelpId = rpBAL.GetSupplierHelpConfiguration
                    .CompareOperator = "="
                End With
                rptIQuest.Add(filterRFC)

                ' Save is gated by ActualizarPorChk as in the other methods. For this report no
                ' .rpt file is stored afterwards, even when the flag is set.
                If repIDef.ActualizarPorChk Then
                    _result = rptBAL.Save(repIDef, rptIQuest)
                End If

                ' Same selection as the other methods: a positive Id wins over Save's return
                ' value; otherwise Save's value, or 0, is returned.
                If repIDef.Id > 0 Then
                    _result = repIDef.Id
                Else
                    _result = _result
                End If

                If repIDef.ActualizarPorChk Then
                End If

                Return _result

            Catch ex As Exception
                Dim message As String
                ' Failures are logged and rethrown as a plain Exception prefixed
                ' "CLS_BasicReportDAL.EntradaXProveedor: ", without the original attached.
                message = String.Format("{0}.{1}: {2}", "CLS_BasicReportDAL", "EntradaXProveedor", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Registra la definición del reporte Inv_ArticulosLentoMovimiento 'Reporte de Artículos de Lento Movimiento' y regresa su Id
        ''' </summary>
        Public Function ArticulosLentoMovimiento() As Integer
            Try
                Dim _result As Integer = 0

                'Consulta
                Dim rptName As String = rptArticulosLentoMovimiento
                Dim rptDescription As String = "Reporte Artículos de Lento Movimiento"

                Dim layDAL As New CLS_BasicReportDAL
                ' The slow-moving script runs before the definition is built, on every call.
                layDAL.ExecuteScript_SP_ArticulosLentoMovimiento()

                Dim _sqlStament As String
                ' Five placeholders with no start date. The procedure receives a reference date
                ' (@FHAFIN) and a day count (@NUMDIAS), followed by group, sort order and the
                ' no-stock switch.
                _sqlStament = String.Format("EXEC {0} {1},{2},{3},{4},{5}", _
                                            spArticulosLentoMovimiento, _
                                            "@FHAFIN", _
                                            "@NUMDIAS", _
                                            "@GRP", _
                                            "@ORDENARX", _
                                            "@SINEXIS" _
                                            )

                ' ''Preguntas
                Dim rptBAL As New CLS_ReportBAL
                ' Lookup by name; a missing or non-positive Id leads to a fresh definition object.
                Dim repIDef As CLS_ReportInfo = rptBAL.GetReport(rptName)
                If repIDef Is Nothing OrElse repIDef.Id <= 0 Then
                    repIDef = New CLS_ReportInfo
                End If
                With repIDef
                    .Name = rptName
                    .Description = rptDescription
                    .ReportType = CLS_ReportInfo.eReportType.SQL
                    .SQLStatement = _sqlStament

                End With

                Dim rptIQuest As New List(Of CLS_ReportQuestionInfo)

                ' ''Filtro FHAFIN
                Dim filterEndDate As New CLS_ReportQuestionInfo
                ' This is the only date question in this report. Its prompt presents it as the
                ' date from which the day count is measured, and it is mandatory.
                With filterEndDate
                    .FilterName = "@FHAFIN"
                    .FilterPrompt = "Fecha Actual (A partir de)"
                    .FieldType = "FECHA"
                    .EnvironmentVariable = 3 ' hoy
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                rptIQuest.Add(filterEndDate)

                ' ''Filtro NUMERO DE DIAS
                Dim filterNumeroDias As New CLS_ReportQuestionInfo
                ' NUMERO question, mandatory and preset to 30 days. DefaultValue receives the
                ' integer 30 here, while the other defaults in this file are the string "N".
                With filterNumeroDias
                    .FilterName = "@NUMDIAS"
                    .FilterPrompt = "Número de Días Sin Movimiento"
                    .FieldType = "NUMERO"
                    .Obligatorio = True
                    .DefaultValue = 30
                    .CompareOperator = "="
                End With
                rptIQuest.Add(filterNumeroDias)


                ' ''Filtro Grupo de Articulos
                Dim gpoAlmacenDA As New CLS_GrupoArticuloBAL
                Dim filterGpo As New CLS_ReportQuestionInfo
                ' Optional group filter, built exactly as in the cost report, with the same @GRP
                ' name.
                With filterGpo
                    .FilterName = "@GRP"
                    .FilterPrompt = "Grupo de Artículos"
                    .FieldType = "TEXTO"
                    .HelpId = gpoAlmacenDA.GetHelp_GrupoArticulo()
                    .CompareOperator = "="
                End With
                rptIQuest.Add(filterGpo)

                ' ''Filtro Tipo de Ordenación 
                Dim ordenOrdenarxDA As New CLS_TipoOrdenacionBAL
                Dim filterTOrdenadoPor As New CLS_ReportQuestionInfo
                ' Mandatory sort order with default "N", matching @ORDENARX in the EXEC text.
                With filterTOrdenadoPor
                    .FilterName = "@ORDENARX"
                    .FilterPrompt = "Tipo de Ordenación"
                    .FieldType = "TEXTO"
                    .HelpId = ordenOrdenarxDA.GetHelp_TipoOrdenacion()
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                rptIQuest.Add(filterTOrdenadoPor)


                ' ''Filtro Artículos sin Existencia 
                Dim articulosSinEx As New CLS_SiNoBAL
                Dim filterArtSinEx As New CLS_ReportQuestionInfo
                ' Mandatory yes/no question preset to "N" for @SINEXIS. Unlike @SINMOV in the cost
                ' report, it is not flagged SoloLectura, so the user may change it.
                With filterArtSinEx
                    .FilterName = "@SINEXIS"
                    .FilterPrompt = "Mostrar Articulos sin Existencia"
                    .FieldType = "TEXTO"
                    .HelpId = articulosSinEx.GetHelp_SiNo()
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                rptIQuest.Add(filterArtSinEx)

                ' The definition and its five questions are written only when ActualizarPorChk is
                ' set.
                If repIDef.ActualizarPorChk Then
                    _result = rptBAL.Save(repIDef, rptIQuest)
                End If

                ' Example: a stored Id of 7 yields 7; a new definition that Save returns as 20
                ' while Id stays 0 yields 20.
                If repIDef.Id > 0 Then
                    _result = repIDef.Id
                Else
                    _result = _result
                End If

                If repIDef.ActualizarPorChk Then
                    ' The slow-moving layout is read from embedded resources and attached under
                    ' the Id chosen above.
                    Dim NECReportStream As Byte() = My.Resources.INV_RPT_ArticulosLentoMovimiento
                    Dim NECAtachedFile As New CLS_FileAttach
                    Dim NECAtachedFileInfo As New CLS_FileAttachInfo
                    With NECAtachedFileInfo
                        .ProgramSec = "dbCONF_REPORTES"
                        .IdSec = _result
                        .AttachDate = Now
                        .FileName = "INV_RPT_ArticulosLentoMovimiento.rpt"
                        .FileData = NECReportStream
                    End With
                    NECAtachedFile.Save(NECAtachedFileInfo)
                End If

                Return _result

            Catch ex As Exception
                Dim message As String
                ' Failures are logged and rethrown with the prefix
                ' "CLS_BasicReportDAL.ArticulosLentoMovimiento: ".
                message = String.Format("{0}.{1}: {2}", "CLS_BasicReportDAL", "ArticulosLentoMovimiento", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Registra la definición del reporte inv_ReposicionStock 'Reposición de Stock' y regresa su Id
        ''' </summary>
        Public Function ReposicionStock() As Integer
            Try
                Dim _result As Integer = 0

                'Consulta
                Dim rptName As String = rptReposicionStock
                Dim rptDescription As String = "Reporte Reposición de Stock"

                Dim layDAL As New CLS_BasicReportDAL
                ' The replenishment script runs on every call, before the definition is built.
                layDAL.ExecuteScript_SP_ReposicionStock()

                Dim _sqlStament As String
                ' Two positional placeholders. The group argument is named @CVEGRP here, and the
                ' procedure constant is used under the name spReposicionStrock as declared.
                _sqlStament = String.Format("EXEC {0} {1},{2}", _
                                            spReposicionStrock, _
                                            "@CVEGRP", _
                                            "@ORDENARX" _
                                            )
                ' ''Preguntas
                Dim rptBAL As New CLS_ReportBAL
                ' Lookup by report name; Nothing or an Id of 0 or less starts from an empty
                ' definition.
                Dim repIDef As CLS_ReportInfo = rptBAL.GetReport(rptName)
                If repIDef Is Nothing OrElse repIDef.Id <= 0 Then
                    repIDef = New CLS_ReportInfo
                End If
                With repIDef
                    .Name = rptName
                    .Description = rptDescription
                    .ReportType = CLS_ReportInfo.eReportType.SQL
                    .SQLStatement = _sqlStament

                End With

                Dim rptIQuest As New List(Of CLS_ReportQuestionInfo)

                ' ''Filtro Grupo de Articulos
                Dim gpoAlmacenDA As New CLS_GrupoArticuloBAL
                Dim filterGpo As New CLS_ReportQuestionInfo
                With filterGpo
                    ' FilterName must follow this report's EXEC text, so it is @CVEGRP here rather
                    ' than the @GRP used by other reports in this file.
                    .FilterName = "@CVEGRP"
                    .FilterPrompt = "Grupo de Artículos"
                    .FieldType = "TEXTO"
                    .HelpId = gpoAlmacenDA.GetHelp_GrupoArticulo()
                    .CompareOperator = "="
                End With
                rptIQuest.Add(filterGpo)

                ' ''Filtro Tipo de Ordenación 
                Dim ordenOrdenarxDA As New CLS_TipoOrdenacionBAL
                Dim filterTOrdenadoPor As New CLS_ReportQuestionInfo
                ' Mandatory sort order preset to "N", the same as in every other report here.
                With filterTOrdenadoPor
                    .FilterName = "@ORDENARX"
                    .FilterPrompt = "Tipo de Ordenación"
                    .FieldType = "TEXTO"
                    .HelpId = ordenOrdenarxDA.GetHelp_TipoOrdenacion()
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                rptIQuest.Add(filterTOrdenadoPor)

                ' Nothing is persisted unless ActualizarPorChk is set on the definition.
                If repIDef.ActualizarPorChk Then
                    _result = rptBAL.Save(repIDef, rptIQuest)
                End If

                If repIDef.Id > 0 Then
                    _result = repIDef.Id
                Else
                    _result = _result
                End If

                If repIDef.ActualizarPorChk Then
                    ' The layout attached to this report is the INV_RPT_MaxYMinStock01 resource,
                    ' saved under the file name INV_RPT_MaxYMinStock01.rpt.
                    Dim NECReportStream As Byte() = My.Resources.INV_RPT_MaxYMinStock01
                    Dim NECAtachedFile As New CLS_FileAttach
                    Dim NECAtachedFileInfo As New CLS_FileAttachInfo
                    With NECAtachedFileInfo
                        .ProgramSec = "dbCONF_REPORTES"
                        .IdSec = _result
                        .AttachDate = Now
                        .FileName = "INV_RPT_MaxYMinStock01.rpt"
                        .FileData = NECReportStream
                    End With
                    NECAtachedFile.Save(NECAtachedFileInfo)
                End If

                Return _result

            Catch ex As Exception
                Dim message As String
                ' Failures are logged and rethrown with the prefix
                ' "CLS_BasicReportDAL.ReposicionStock: ".
                message = String.Format("{0}.{1}: {2}", "CLS_BasicReportDAL", "ReposicionStock", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Registra la definición del reporte inv_MaximosYMinimos 'Máximos y Mínimos' y regresa su Id
        ''' </summary>
        Public Function MaximosYMinimos() As Integer
            Try
                Dim _result As Integer = 0

                'Consulta
                Dim rptName As String = rptMaximosYMinimos
                Dim rptDescription As String = "Reporte de Máximos y Mínimos"

                Dim layDAL As New CLS_BasicReportDAL
                ' The max/min script runs first, on every call.
                layDAL.ExecuteScript_SP_MaximosYMinimos()

                Dim _sqlStament As String
                ' Same two placeholders as the replenishment report (@CVEGRP, @ORDENARX), passed
                ' to spMaximosYMinimos.
                _sqlStament = String.Format("EXEC {0} {1},{2}", _
                                            spMaximosYMinimos, _
                                            "@CVEGRP", _
                                            "@ORDENARX" _
                                            )
                ' ''Preguntas
                Dim rptBAL As New CLS_ReportBAL
                ' A missing definition, or one with an Id of 0 or less, is replaced by a new
                ' CLS_ReportInfo before its fields are set.
                Dim repIDef As CLS_ReportInfo = rptBAL.GetReport(rptName)
                If repIDef Is Nothing OrElse repIDef.Id <= 0 Then
                    repIDef = New CLS_ReportInfo
                End If
                With repIDef
                    .Name = rptName
                    .Description = rptDescription
                    .ReportType = CLS_ReportInfo.eReportType.SQL
                    .SQLStatement = _sqlStament

                End With

                Dim rptIQuest As New List(Of CLS_ReportQuestionInfo)

                ' ''Filtro Grupo de Articulos
                Dim gpoAlmacenDA As New CLS_GrupoArticuloBAL
                Dim filterGpo As New CLS_ReportQuestionInfo
                With filterGpo
                    ' The group question uses @CVEGRP to match this report's EXEC text; it is
                    ' optional, like the other group filters.
                    .FilterName = "@CVEGRP"
                    .FilterPrompt = "Grupo de Artículos"
                    .FieldType = "TEXTO"
                    .HelpId = gpoAlmacenDA.GetHelp_GrupoArticulo()
                    .CompareOperator = "="
                End With
                rptIQuest.Add(filterGpo)

                ' ''Filtro Tipo de Ordenación 
                Dim ordenOrdenarxDA As New CLS_TipoOrdenacionBAL
                Dim filterTOrdenadoPor As New CLS_ReportQuestionInfo
                With filterTOrdenadoPor
                    .FilterName = "@ORDENARX"
                    .FilterPrompt = "Tipo de Ordenación"
                    .FieldType = "TEXTO"
                    .HelpId = ordenOrdenarxDA.GetHelp_TipoOrdenacion()
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                rptIQuest.Add(filterTOrdenadoPor)

                ' Save stores the definition and both questions only when ActualizarPorChk is set.
                If repIDef.ActualizarPorChk Then
                    _result = rptBAL.Save(repIDef, rptIQuest)
                End If

                If repIDef.Id > 0 Then
                    _result = repIDef.Id
                Else
                    _result = _result
                End If

                If repIDef.ActualizarPorChk Then
                    ' The INV_RPT_MaximosYMinimos resource is attached after Save, so IdSec
                    ' receives the final _result.
                    Dim NECReportStream As Byte() = My.Resources.INV_RPT_MaximosYMinimos
                    Dim NECAtachedFile As New CLS_FileAttach
                    Dim NECAtachedFileInfo As New CLS_FileAttachInfo
                    With NECAtachedFileInfo
                        .ProgramSec = "dbCONF_REPORTES"
                        .IdSec = _result
                        .AttachDate = Now
                        .FileName = "INV_RPT_MaximosYMinimos.rpt"
                        .FileData = NECReportStream
                    End With
                    NECAtachedFile.Save(NECAtachedFileInfo)
                End If

                Return _result

            Catch ex As Exception
                Dim message As String
                ' Failures are logged and rethrown with the prefix
                ' "CLS_BasicReportDAL.MaximosYMinimos: ".
                message = String.Format("{0}.{1}: {2}", "CLS_BasicReportDAL", "MaximosYMinimos", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Registra la definición del reporte inv_FormatoInventarioFisico 'Formato de Inventario Físico' y regresa su Id
        ''' </summary>
        Public Function FormatoInventarioFisico() As Integer
            Try
                Dim _result As Integer = 0

                'Consulta
                Dim rptName As String = rptFormatoInventarioFisico
                Dim rptDescription As String = "Reporte de Formato de Inventario Físico Filtra Por Grupos"

                Dim layDAL As New CLS_BasicReportDAL
                ' The physical-inventory script runs on every call, before the definition is
                ' built.
                layDAL.ExecuteScript_SP_FormatoInventarioFisico()

                Dim _sqlStament As String
                ' Two positional placeholders. This report names its group argument @GRP, not
                ' @CVEGRP as the stock reports above do.
                _sqlStament = String.Format("EXEC {0} {1},{2}", _
                                            spFormatoInventarioFisico, _
                                            "@GRP", _
                                            "@ORDENARX" _
                                            )

                ' ''Preguntas
                Dim rptBAL As New CLS_ReportBAL
                ' Lookup by name; a missing or non-positive Id means a fresh definition is built.
                Dim repIDef As CLS_ReportInfo = rptBAL.GetReport(rptName)
                If repIDef Is Nothing OrElse repIDef.Id <= 0 Then
                    repIDef = New CLS_ReportInfo
                End If
                With repIDef
                    .Name = rptName
                    .Description = rptDescription
                    .ReportType = CLS_ReportInfo.eReportType.SQL
                    .SQLStatement = _sqlStament

                End With

                Dim rptIQuest As New List(Of CLS_ReportQuestionInfo)

                ' ''Filtro Grupo de Articulos
                Dim gpoAlmacenDA As New CLS_GrupoArticuloBAL
                Dim filterGpo As New CLS_ReportQuestionInfo
                With filterGpo
                    ' FilterName @GRP matches this report's EXEC text; the question is optional
                    ' and uses the article-group help.
                    .FilterName = "@GRP"
                    .FilterPrompt = "Grupo de Artículos"
                    .FieldType = "TEXTO"
                    .HelpId = gpoAlmacenDA.GetHelp_GrupoArticulo()
                    .CompareOperator = "="
                End With
                rptIQuest.Add(filterGpo)

                ' ''Filtro Tipo de Ordenación 
                Dim ordenOrdenarxDA As New CLS_TipoOrdenacionBAL
                Dim filterTOrdenadoPor As New CLS_ReportQuestionInfo
                ' Mandatory sort order defaulting to "N" for @ORDENARX.
                With filterTOrdenadoPor
                    .FilterName = "@ORDENARX"
                    .FilterPrompt = "Tipo de Ordenación"
                    .FieldType = "TEXTO"
                    .HelpId = ordenOrdenarxDA.GetHelp_TipoOrdenacion()
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                rptIQuest.Add(filterTOrdenadoPor)

                If repIDef.ActualizarPorChk Then
                    ' Written only when ActualizarPorChk is set; otherwise the two questions are
                    ' dropped.
                    _result = rptBAL.Save(repIDef, rptIQuest)
                End If

                ' A positive stored Id takes precedence over Save's return value; otherwise Save's
                ' value, or 0, is returned.
                If repIDef.Id > 0 Then
                    _result = repIDef.Id
                Else
                    _result = _result
                End If

                If repIDef.ActualizarPorChk Then
                    ' The physical-inventory layout comes from embedded resources and is attached
                    ' under the Id chosen above.
                    Dim NECReportStream As Byte() = My.Resources.INV_RPT_FormatoInventarioFisico
                    Dim NECAtachedFile As New CLS_FileAttach
                    Dim NECAtachedFileInfo As New CLS_FileAttachInfo
                    With NECAtachedFileInfo
                        .ProgramSec = "dbCONF_REPORTES"
                        .IdSec = _result
                        .AttachDate = Now
                        .FileName = "INV_RPT_FormatoInventarioFisico.rpt"
                        .FileData = NECReportStream
                    End With
                    NECAtachedFile.Save(NECAtachedFileInfo)
                End If

                Return _result

            Catch ex As Exception
                Dim message As String
                ' Failures are logged and rethrown with the prefix
                ' "CLS_BasicReportDAL.FormatoInventarioFisico: ", without the original exception
                ' attached.
                message = String.Format("{0}.{1}: {2}", "CLS_BasicReportDAL", "FormatoInventarioFisico", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function

#End Region

    End Class

End Namespace

' Registers inventory reports in the report catalog. Each is a stored-procedure report whose SQL
' text carries named placeholders that are filled later from prompt answers. Every method follows
' the same path: it runs any companion script, builds the EXEC string, loads the catalog entry by
' name or starts a blank one, and overwrites its header. It then builds the ordered prompt list,
' saves only when ActualizarPorChk is set, and resolves the id to return. The four stock report
' methods then attach an embedded report layout under "dbCONF_REPORTES" and that id, so the
' attachment must follow id resolution. The three day-process methods attach nothing and do not
' wrap errors.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace InventCore.DataLayer
    Partial Public Class CLS_BasicReportDAL

#Region "Claves de Reportes"
#End Region

#Region "Scripts StoreProcedures"


#End Region

#Region "Generar Reportes"
        ' Reporte de costo estandar XDepto

        Public Function CostoXDepto() As Integer
            ' Returns the catalog id of the cost-by-department report, or 0 when nothing was saved
            ' and no stored entry exists. The value is assigned only at the end of the Try, so a
            ' failure never reaches the Return and leaves through the Catch instead.
            Dim resultValue As Integer

            Try
                ' Stays 0 unless Save runs or the loaded entry already has a positive Id; the
                ' attachment below uses it as its link key.
                Dim reporteId As Integer = 0
                Dim rptName As String = rptCostoXDepto
                Dim rptDesc As String = "Reporte Costo por Departamento"

                ' The companion script runs on a separate instance before the catalog is touched.
                ' If it throws, the Catch wraps the error and no catalog entry or attachment is
                ' written.
                Dim sqlScriptDAL As New CLS_BasicReportDAL
                sqlScriptDAL.ExecuteScript_SP_CostoXDepto()

                ' Produces "EXEC ", the procedure name, then " @FHAINI,@FHAFIN,@DEP". The three
                ' placeholders are positional arguments, and each must equal the FilterName of one
                ' prompt below, so renaming one side alone breaks the link.
                Dim sqlStatement As String = String.Format("EXEC {0} {1},{2},{3}", spCostoXDepto, "@FHAINI", "@FHAFIN", "@DEP")

                Dim rptBAL As New CLS_ReportBAL
                ' Looks up the definition by name, so running this again updates the same entry
                ' rather than adding a second one.
                Dim rptInfo As CLS_ReportInfo = rptBAL.GetReport(rptName)

                ' A missing entry or one with a non-positive Id is treated as new. The fresh
                ' object gets the header below but keeps its constructor defaults for everything
                ' else, ActualizarPorChk included.
                If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then
                    rptInfo = New CLS_ReportInfo()
                End If

                ' Inside this block a leading dot means rptInfo, so the .Id read further down is
                ' on the same object that was just filled and possibly saved.
                With rptInfo
                    .Name = rptName
                    .Description = rptDesc
                    .ReportType = CLS_ReportInfo.eReportType.SQL_StoreProcedure
                    .SQLStatement = sqlStatement

                    'forma de desplegar lista de valrores
                    Dim rptQuestList As New List(Of CLS_ReportQuestionInfo)

                    'Fecha Inicial
                    Dim questionInfo As New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@FHAINI"
                        .FilterPrompt = "Fecha Inicial"
                        .FieldType = "FECHA"
                        ' The start date is prefilled from the current period's start through the
                        ' environment variable rather than from a fixed default.
                        .EnvironmentVariable = CLS_ReportQuestionInfo.eEnvironmentVariable.PeriodoFechaInicial
                        .CompareOperator = "="

                    End With
                    ' Prompts are collected in the same order as the placeholders in the EXEC
                    ' string.
                    rptQuestList.Add(questionInfo)

                    'Fecha Final
                    questionInfo = New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@FHAFIN"
                        .FilterPrompt = "Fecha Final"
                        .FieldType = "FECHA"
                        .EnvironmentVariable = CLS_ReportQuestionInfo.eEnvironmentVariable.PeriodoFechaFinal
                        .CompareOperator = "="

                    End With
                    rptQuestList.Add(questionInfo)

                    ' The department prompt offers the lookup returned by this object instead of
                    ' free text.
                    Dim deptBAL As New BusinessLayer.CLS_DepartamentoBAL

                    'Departamento
                    questionInfo = New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@DEP"
                        .FilterPrompt = "Departamento"
                        .FieldType = "TEXTO"
                        ' HelpId ties the prompt to a lookup list; GetHelp_Departamento is
                        ' evaluated once here, while the definition is built.
                        .HelpId = deptBAL.GetHelp_Departamento
                        .CompareOperator = "="

                    End With
                    rptQuestList.Add(questionInfo)

                    ' Saves only when the entry has ActualizarPorChk set. Otherwise the catalog is
                    ' left unchanged, and the prompt list built above is dropped with the method's
                    ' locals.
                    If rptInfo.ActualizarPorChk Then
                        reporteId = rptBAL.Save(rptInfo, rptQuestList)
                    End If

                    ' A positive Id on the object wins; otherwise the value returned by Save is
                    ' kept, or 0 if Save did not run. Example: a stored entry with Id 15 and
                    ' ActualizarPorChk false returns 15 without saving. A new entry whose Save
                    ' returns 42 while its Id stays 0 returns 42.
                    If .Id > 0 Then
                        reporteId = .Id
                    Else
                        reporteId = reporteId
                    End If
                End With

                ' Se relaciona el archivo Reporte para Administrador de Archivos
                If rptInfo.ActualizarPorChk Then
                    ' Uses the same ActualizarPorChk test as the save, so the layout file is
                    ' attached only in runs that also saved the definition.
                    Dim rptData As Byte() = My.Resources.INV_RPT_CostoXDepto_01

                    Dim attachBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                    Dim fileInfo As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                    With fileInfo
                        ' ProgramSec and IdSec together link the attachment to the catalog entry.
                        ' IdSec takes the resolved id, so this block must stay after the id step.
                        .ProgramSec = "dbCONF_REPORTES"
                        .IdSec = reporteId
                        ' Each save stamps the current local time as the attachment date.
                        .AttachDate = Now
                        .FileName = "INV_RPT_CostoXDepto.rpt"
                        .FileData = rptData
                    End With
                    attachBAL.Save(fileInfo)
                End If

                resultValue = reporteId
            Catch ex As Exception
                ' Only the original message survives, prefixed with the class and method name. It
                ' is written to the console, and callers receive a plain Exception without the
                ' original type or stack trace.
                Dim strError As String = String.Format("CLS_BasicReportDAL.CostoXDepto: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try

            Return resultValue
        End Function



        ' Reporte de Movimientos
        Public Function GeneraExistencia() As Integer
            ' Builds or refreshes the movements report with the same steps as CostoXDepto and
            ' returns its catalog id or 0. No companion script runs before the catalog is touched.
            Dim resultValue As Integer

            Try
                Dim reporteId As Integer = 0
                Dim rptName As String = rptExistencia
                Dim rptDesc As String = "Reporte de Movimientos"

                ' Yields the procedure name followed by "
                ' @FHAINI,@FHAFIN,@CVEINI,@CVEFIN,@SINMOV". Each of the five names has a matching
                ' prompt below, added in the same order.
                Dim sqlStatement As String = String.Format("EXEC {0} {1},{2},{3},{4},{5}",
                                                           spGeneraKardex, "@FHAINI", "@FHAFIN", "@CVEINI", "@CVEFIN", "@SINMOV")


                Dim rptBAL As New CLS_ReportBAL
                Dim rptInfo As CLS_ReportInfo = rptBAL.GetReport(rptName)

                If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then
                    rptInfo = New CLS_ReportInfo()
                End If

                With rptInfo
                    .Name = rptName
                    .Description = rptDesc
                    .ReportType = CLS_ReportInfo.eReportType.SQL_StoreProcedure
                    .SQLStatement = sqlStatement

                    'forma de desplegar lista de valrores
                    Dim rptQuestList As New List(Of CLS_ReportQuestionInfo)

                    'Fecha Inicial
                    Dim questionInfo As New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@FHAINI"
                        .FilterPrompt = "Fecha Inicial"
                        .FieldType = "FECHA"
                        .EnvironmentVariable = CLS_ReportQuestionInfo.eEnvironmentVariable.PeriodoFechaInicial
                        .CompareOperator = "="

                    End With
                    rptQuestList.Add(questionInfo)

                    'Fecha Final
                    questionInfo = New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@FHAFIN"
                        .FilterPrompt = "Fecha Final"
                        .FieldType = "FECHA"
                        .EnvironmentVariable = CLS_ReportQuestionInfo.eEnvironmentVariable.PeriodoFechaFinal
                        .CompareOperator = "="

                    End With
                    rptQuestList.Add(questionInfo)

                    ' The same item lookup serves both code prompts, so the start and end codes
                    ' are chosen from one list and bound a range.
                    Dim docGralBAL As New BusinessLayer.CLS_DocumentoGeneralBAL

                    'Clave Inicial
                    questionInfo = New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@CVEINI"
                        .FilterPrompt = "Clave Inicial"
                        .FieldType = "TEXTO"
                        .HelpId = docGralBAL.GetHelp_Articulo
                        .CompareOperator = "="

                    End With
                    rptQuestList.Add(questionInfo)

                    'Clave Final
                    questionInfo = New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@CVEFIN"
                        .FilterPrompt = "Clave Final"
                        .FieldType = "TEXTO"
                        .HelpId = docGralBAL.GetHelp_Articulo
                        .CompareOperator = "="

                    End With
                    rptQuestList.Add(questionInfo)

                    ' The yes/no lookup object is shared by nothing else here and only supplies
                    ' the HelpId for the last prompt.
                    Dim SiNoBAL As New BusinessLayer.CLS_SiNoBAL
                    'Articulos sin Movimientos
                    questionInfo = New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@SINMOV"
                        .FilterPrompt = "Articulos sin Movimientos"
                        .FieldType = "TEXTO"
                        .HelpId = SiNoBAL.GetHelp_SiNo
                        ' The prompt preselects "S", unlike the "N" default of the similar prompt
                        ' in GeneraExistenciaEx.
                        .DefaultValue = "S"
                        .CompareOperator = "="

                    End With
                    rptQuestList.Add(questionInfo)

                    ' Same rule as the other reports: the definition is written only when
                    ' ActualizarPorChk is set.
                    If rptInfo.ActualizarPorChk Then
                        reporteId = rptBAL.Save(rptInfo, rptQuestList)
                    End If

                    ' Same id resolution as CostoXDepto: the object's positive Id first, then
                    ' Save's result, then 0.
                    If .Id > 0 Then
                        reporteId = .Id
                    Else
                        reporteId = reporteId
                    End If
                End With

                ' Se relaciona el archivo Reporte para Administrador de Archivos
                If rptInfo.ActualizarPorChk Then
                    ' Attaches the INV_RPT_Existencia01 resource, which is separate from the
                    ' INV_RPT_Existencia resource that GeneraExistenciaEx attaches.
                    Dim rptData As Byte() = My.Resources.INV_RPT_Existencia01

                    Dim attachBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                    Dim fileInfo As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                    With fileInfo
                        .ProgramSec = "dbCONF_REPORTES"
                        ' The attachment is keyed by the id resolved above, so it follows the
                        ' catalog entry across reruns.
                        .IdSec = reporteId
                        .AttachDate = Now
                        .FileName = "INV_RPT_Existencia01.rpt"
                        .FileData = rptData
                    End With
                    attachBAL.Save(fileInfo)
                End If

                resultValue = reporteId
            Catch ex As Exception
                ' Wraps the failure with this method's name, writes it to the console and
                ' rethrows, matching the other stock reports.
                Dim strError As String = String.Format("CLS_BasicReportDAL.GeneraExistencia: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try

            Return resultValue
        End Function

        ' Reporte de Existencias por Grupo de Articulos
        Public Function ExistenciaXGrupo() As Integer
            ' Builds or refreshes the stock-by-group report and returns its catalog id or 0. It
            ' defines six prompts, two of them mandatory.
            Dim resultValue As Integer

            Try
                Dim reporteId As Integer = 0
                Dim rptName As String = rptExistenciaXGrupo
                Dim rptDesc As String = "Reporte de Existencias Por Grupo"

                Dim sqlScriptDAL As New CLS_BasicReportDAL
                ' The companion script runs before the catalog lookup; a failure here stops the
                ' method before anything is saved or attached.
                sqlScriptDAL.ExecuteScript_SP_ExistenciaXGrupo()
                ' Produces the procedure name followed by "
                ' @FHAINI,@FHAFIN,@GRPINI,@GRPFIN,@SINEXIS,@ORDENARX". Six positional arguments
                ' each pair with one prompt below, in the same order.
                Dim sqlStatement As String = String.Format("EXEC {0} {1},{2},{3},{4},{5},{6}", spExistenciaXGrupo, "@FHAINI", "@FHAFIN", "@GRPINI", "@GRPFIN", "@SINEXIS", "@ORDENARX")


                Dim rptBAL As New CLS_ReportBAL
                Dim rptInfo As CLS_ReportInfo = rptBAL.GetReport(rptName)

                If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then
                    rptInfo = New CLS_ReportInfo()
                End If

                With rptInfo
                    .Name = rptName
                    .Description = rptDesc
                    .ReportType = CLS_ReportInfo.eReportType.SQL_StoreProcedure
                    .SQLStatement = sqlStatement

                    'forma de desplegar lista de valrores
                    Dim rptQuestList As New List(Of CLS_ReportQuestionInfo)

                    'Fecha Inicial
                    Dim questionInfo As New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@FHAINI"
                        .FilterPrompt = "Fecha Inicial"
                        .FieldType = "FECHA"
                        .EnvironmentVariable = CLS_ReportQuestionInfo.eEnvironmentVariable.PeriodoFechaInicial
                        .CompareOperator = "="

                    End With
                    rptQuestList.Add(questionInfo)

                    'Fecha Final
                    questionInfo = New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@FHAFIN"
                        .FilterPrompt = "Fecha Final"
                        .FieldType = "FECHA"
                        .EnvironmentVariable = CLS_ReportQuestionInfo.eEnvironmentVariable.PeriodoFechaFinal
                        .CompareOperator = "="

                    End With
                    rptQuestList.Add(questionInfo)

                    ' One group lookup object feeds both group bounds, so start and end come from
                    ' the same list.
                    Dim grupoBAL As New BusinessLayer.CLS_GrupoArticuloBAL

                    'CveGrupoInicial
                    questionInfo = New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@GRPINI"
                        .FilterPrompt = "Clave de Agrupación Inicial"
                        .FieldType = "TEXTO"
                        .HelpId = grupoBAL.GetHelp_GrupoArticulo
                        .CompareOperator = "="

                    End With
                    rptQuestList.Add(questionInfo)

                    'CveGrupoFinal
                    questionInfo = New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@GRPFIN"
                        .FilterPrompt = "Clave de Agrupación Final"
                        .FieldType = "TEXTO"
                        .HelpId = grupoBAL.GetHelp_GrupoArticulo
                        .CompareOperator = "="

                    End With
                    rptQuestList.Add(questionInfo)

                    Dim SiNoBAL As New BusinessLayer.CLS_SiNoBAL
                    ' Articulos Sin Existencia
                    questionInfo = New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@SINEXIS"
                        .FilterPrompt = "¿Mostrar Artículos Sin Existencia?"
                        .FieldType = "TEXTO"
                        .HelpId = SiNoBAL.GetHelp_SiNo
                        ' The prompt starts at "N", and Obligatorio marks it as required.
                        .DefaultValue = "N"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    rptQuestList.Add(questionInfo)

                    Dim ordenBAL As New BusinessLayer.CLS_TipoOrdenacionBAL
                    ' Tipo de Ordenación
                    questionInfo = New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@ORDENARX"
                        .FilterPrompt = "Tipo de Ordenación"
                        .FieldType = "TEXTO"
                        ' The sort-order prompt draws its choices from this lookup, starts at "N"
                        ' and is required, like the previous prompt.
                        .HelpId = ordenBAL.GetHelp_TipoOrdenacion
                        .CompareOperator = "="
                        .DefaultValue = "N"
                        .Obligatorio = True

                    End With
                    rptQuestList.Add(questionInfo)

                    ' The six prompts are written only when ActualizarPorChk is set; otherwise any
                    ' stored prompt set is left as it was.
                    If rptInfo.ActualizarPorChk Then
                        reporteId = rptBAL.Save(rptInfo, rptQuestList)
                    End If

                    ' Same id resolution as the other reports, so this may still be 0 for an
                    ' unsaved new entry.
                    If .Id > 0 Then
                        reporteId = .Id
                    Else
                        reporteId = reporteId
                    End If
                End With

                ' Se relaciona el archivo Reporte para Administrador de Archivos
                If rptInfo.ActualizarPorChk Then
                    ' The embedded INV_RPT_ExistenciaXGrupo resource is stored as the layout file
                    ' for this entry.
                    Dim rptData As Byte() = My.Resources.INV_RPT_ExistenciaXGrupo

                    Dim attachBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                    Dim fileInfo As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                    With fileInfo
                        .ProgramSec = "dbCONF_REPORTES"
                        .IdSec = reporteId
                        .AttachDate = Now
                        .FileName = "INV_RPT_ExistenciaXGrupo.rpt"
                        .FileData = rptData
                    End With
                    attachBAL.Save(fileInfo)
                End If

                resultValue = reporteId
            Catch ex As Exception
                ' Errors from the script, the lookup, the save or the attachment all arrive here
                ' and are rethrown with this method's name.
                Dim strError As String = String.Format("CLS_BasicReportDAL.ExistenciaXGrupo: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try

            Return resultValue
        End Function

        ' Reporte de Existencias
        Public Function GeneraExistenciaEx() As Integer
            ' Builds or refreshes the stock report and returns its catalog id or 0. Its steps and
            ' prompts match GeneraExistencia, apart from the script call, the last flag and the
            ' attached layout.
            Dim resultValue As Integer

            Try
                Dim reporteId As Integer = 0
                Dim rptName As String = rptExistenciaEx
                Dim rptDesc As String = "Reporte de Existencias"
                ' GENERACION DE SCRIPTS SQL QUE USA EL SP ********************************************************************************
                Dim sqlScriptDAL As New CLS_BasicReportDAL
                ' Runs the companion script before the EXEC string is built; if it throws, no
                ' catalog changes follow.
                sqlScriptDAL.ExecuteScript_SP_GeneraKardexEx()

                ' Produces the procedure name followed by "
                ' @FHAINI,@FHAFIN,@CVEINI,@CVEFIN,@SINEXIST". The last placeholder is spelled with
                ' a trailing T and must match the FilterName below exactly.
                Dim sqlStatement As String = String.Format("EXEC {0} {1},{2},{3},{4},{5}", spGeneraKardexEx, "@FHAINI", "@FHAFIN", "@CVEINI", "@CVEFIN", "@SINEXIST")


                Dim rptBAL As New CLS_ReportBAL
                Dim rptInfo As CLS_ReportInfo = rptBAL.GetReport(rptName)

                If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then
                    rptInfo = New CLS_ReportInfo()
                End If

                With rptInfo
                    .Name = rptName
                    .Description = rptDesc
                    .ReportType = CLS_ReportInfo.eReportType.SQL_StoreProcedure
                    .SQLStatement = sqlStatement

                    'forma de desplegar lista de valrores
                    Dim rptQuestList As New List(Of CLS_ReportQuestionInfo)

                    'Fecha Inicial
                    Dim questionInfo As New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@FHAINI"
                        .FilterPrompt = "Fecha Inicial"
                        .FieldType = "FECHA"
                        .EnvironmentVariable = CLS_ReportQuestionInfo.eEnvironmentVariable.PeriodoFechaInicial
                        .CompareOperator = "="

                    End With
                    rptQuestList.Add(questionInfo)

                    'Fecha Final
                    questionInfo = New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@FHAFIN"
                        .FilterPrompt = "Fecha Final"
                        .FieldType = "FECHA"
                        .EnvironmentVariable = CLS_ReportQuestionInfo.eEnvironmentVariable.PeriodoFechaFinal
                        .CompareOperator = "="

                    End With
                    rptQuestList.Add(questionInfo)

                    Dim docGralBAL As New BusinessLayer.CLS_DocumentoGeneralBAL

                    'Clave Inicial
                    questionInfo = New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@CVEINI"
                        .FilterPrompt = "Clave Inicial"
                        .FieldType = "TEXTO"
                        .HelpId = docGralBAL.GetHelp_Articulo
                        .CompareOperator = "="

                    End With
                    rptQuestList.Add(questionInfo)

                    'Clave Final
                    questionInfo = New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@CVEFIN"
                        .FilterPrompt = "Clave Final"
                        .FieldType = "TEXTO"
                        .HelpId = docGralBAL.GetHelp_Articulo
                        .CompareOperator = "="

                    End With
                    rptQuestList.Add(questionInfo)

                    Dim SiNoBAL As New BusinessLayer.CLS_SiNoBAL
                    ' Articulos sin Existencia
                    questionInfo = New CLS_ReportQuestionInfo
                    With questionInfo
                        .FilterName = "@SINEXIST"
                        .FilterPrompt = "Articulos sin Existencia"
                        .FieldType = "TEXTO"
                        .HelpId = SiNoBAL.GetHelp_SiNo
                        ' Starts at "N" but is not marked required, unlike the similar prompt in
                        ' ExistenciaXGrupo.
                        .DefaultValue = "N"
                        .CompareOperator = "="

                    End With
                    rptQuestList.Add(questionInfo)

                    ' The definition is saved only when ActualizarPorChk is set.
                    If rptInfo.ActualizarPorChk Then
                        reporteId = rptBAL.Save(rptInfo, rptQuestList)
                    End If

                    If .Id > 0 Then
                        reporteId = .Id
                    Else
                        reporteId = reporteId
                    End If
                End With

                ' Se relaciona el archivo Reporte para Administrador de Archivos
                If rptInfo.ActualizarPorChk Then
                    ' Attaches the INV_RPT_Existencia resource under the resolved id, as in the
                    ' other stock reports.
                    Dim rptData As Byte() = My.Resources.INV_RPT_Existencia

                    Dim attachBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                    Dim fileInfo As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                    With fileInfo
                        .ProgramSec = "dbCONF_REPORTES"
                        .IdSec = reporteId
                        .AttachDate = Now
                        .FileName = "INV_RPT_Existencia.rpt"
                        .FileData = rptData
                    End With
                    attachBAL.Save(fileInfo)
                End If

                resultValue = reporteId
            Catch ex As Exception
                Dim strError As String = String.Format("CLS_BasicReportDAL.GeneraKardex: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try

            Return resultValue
        End Function

        ' Reporte de Cierre de Día
        ''' <summary>
        ''' Genera el Reporte de Cierre del Día
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GeneraCierreDia() As Integer
            ' Returns the catalog id of the day-close definition, or 0. No Try block surrounds
            ' this method, so exceptions from the script, lookup or save reach the caller
            ' unchanged, and no layout file is attached.
            Dim reporteId As Integer = 0

            Dim rptName As String = rptGeneraCierreDia
            Dim rptDesc As String = "Reporte Genera Cierre de Día"

            Dim sqlStatement As String

            Dim sqlScriptDAL As New CLS_BasicReportDAL
            ' The companion script runs first, as in the stock reports.
            sqlScriptDAL.ExecuteScript_SP_GeneraCierreDia()
            ' No placeholders are appended, so the procedure is called with no arguments; the
            ' trailing space in the format string is kept in the stored text.
            sqlStatement = String.Format("EXEC {0} ", spGeneraCierreDia)

            Dim rptBAL As New CLS_ReportBAL
            Dim rptInfo As CLS_ReportInfo = rptBAL.GetReport(rptName)

            If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then
                rptInfo = New CLS_ReportInfo()
            End If

            With rptInfo
                .Name = rptName
                .Description = rptDesc
                .ReportType = CLS_ReportInfo.eReportType.SQL_StoreProcedure
                .SQLStatement = sqlStatement

                'forma de desplegar lista de valrores
                Dim rptQuestList As New List(Of CLS_ReportQuestionInfo)

                ' When ActualizarPorChk is set, the definition is saved with an empty prompt list.
                If rptInfo.ActualizarPorChk Then

                    reporteId = rptBAL.Save(rptInfo, rptQuestList)
                End If

                ' Same resolution: the object's positive Id first, then Save's result, then 0.
                If .Id > 0 Then
                    reporteId = .Id
                Else
                    reporteId = reporteId
                End If
            End With

            Return reporteId
        End Function

        ' Reporte de Apertura de Día
        ''' <summary>
        ''' Genera el Reporte de Apertura del Día
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GeneraAperturaDia() As Integer
            ' Returns the catalog id of the day-open definition, or 0. It has no error wrapping
            ' and no attachment, so failures propagate unchanged.
            Dim reporteId As Integer = 0
            Dim rptName As String = rptGeneraApertura
            Dim rptDesc As String = "Reporte Genera Apertura de Día"

            Dim sqlStatement As String

            Dim sqlScriptDAL As New CLS_BasicReportDAL
            sqlScriptDAL.ExecuteScript_SP_GeneraApertura()

            ' Produces "EXEC ", the procedure name, " @Fecha" and a trailing space; the single
            ' placeholder pairs with the one prompt below.
            sqlStatement = String.Format("EXEC {0} {1} ", spGeneraApertura, "@Fecha")

            Dim rptBAL As New CLS_ReportBAL
            Dim rptInfo As CLS_ReportInfo = rptBAL.GetReport(rptName)

            If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then
                rptInfo = New CLS_ReportInfo()
            End If

            With rptInfo
                .Name = rptName
                .Description = rptDesc
                .ReportType = CLS_ReportInfo.eReportType.SQL_StoreProcedure
                .SQLStatement = sqlStatement

                'forma de desplegar lista de valrores
                Dim rptQuestList As New List(Of CLS_ReportQuestionInfo)

                'Fecha
                Dim questionInfo As New CLS_ReportQuestionInfo
                With questionInfo
                    .FilterName = "@Fecha"
                    .FilterPrompt = "Fecha"
                    .FieldType = "FECHA"
                    ' The single date is prefilled from the period start, the same variable the
                    ' range reports use for their start dates.
                    .EnvironmentVariable = CLS_ReportQuestionInfo.eEnvironmentVariable.PeriodoFechaInicial
                    .CompareOperator = "="

                End With
                rptQuestList.Add(questionInfo)

                If rptInfo.ActualizarPorChk Then

                    ' Saves the header and the one prompt only when ActualizarPorChk is set.
                    reporteId = rptBAL.Save(rptInfo, rptQuestList)

                End If

                ' Same resolution: the object's positive Id first, then Save's result, then 0.
                If .Id > 0 Then
                    reporteId = .Id
                Else
                    reporteId = reporteId
                End If
            End With

            Return reporteId
        End Function

        ' Reporte de ReCalculo de Existencia
        ''' <summary>
        ''' Genera el Reporte de Recalculo de la Existencia
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GeneraRecalculoExistancia() As Integer
            ' Returns the catalog id of the stock recalculation definition, or 0. Like the other
            ' day processes, it neither wraps errors nor attaches a layout.
            Dim reporteId As Integer = 0
            Dim rptName As String = rptGeneraRecalculoExistencia
            Dim rptDesc As String = "Reporte Genera Recalculo de Existencia"

            Dim sqlStatement As String

            Dim sqlScriptDAL As New CLS_BasicReportDAL
            ' The companion script runs before the statement is built; any exception from it
            ' propagates to the caller.
            sqlScriptDAL.ExecuteScript_SP_GeneraReCalculoExistencia()

            ' Produces the procedure name followed by " @Mes,@Anio"; month comes first and year
            ' second, matching the prompt order below.
            sqlStatement = String.Format("EXEC {0} {1},{2}", spGeneraRecalculoExistencia, "@Mes", "@Anio")

            Dim rptBAL As New CLS_ReportBAL
            Dim rptInfo As CLS_ReportInfo = rptBAL.GetReport(rptName)

            If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then
                rptInfo = New CLS_ReportInfo()
            End If

            With rptInfo
                .Name = rptName
                .Description = rptDesc
                .ReportType = CLS_ReportInfo.eReportType.SQL_StoreProcedure
                .SQLStatement = sqlStatement

                'forma de desplegar lista de valrores
                Dim rptQuestList As New List(Of CLS_ReportQuestionInfo)

                'Mes
                Dim questionInfo As New CLS_ReportQuestionInfo
                With questionInfo
                    .FilterName = "@Mes"
                    .FilterPrompt = "Mes"
                    ' Both prompts are numeric with no environment variable or default, so this
                    ' definition prefills neither value.
                    .FieldType = "NUMERO"
                    .CompareOperator = "="

                End With
                rptQuestList.Add(questionInfo)

                questionInfo = New CLS_ReportQuestionInfo
                With questionInfo
                    .FilterName = "@Anio"
                    .FilterPrompt = "Año"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="

                End With
                rptQuestList.Add(questionInfo)

                If rptInfo.ActualizarPorChk Then

                    ' Saves the two numeric prompts only when ActualizarPorChk is set.
                    reporteId = rptBAL.Save(rptInfo, rptQuestList)

                End If

                ' Same resolution: the object's positive Id first, then Save's result, then 0.
                If .Id > 0 Then
                    reporteId = .Id
                Else
                    reporteId = reporteId
                End If
            End With

            Return reporteId
        End Function

#End Region

    End Class
End Namespace

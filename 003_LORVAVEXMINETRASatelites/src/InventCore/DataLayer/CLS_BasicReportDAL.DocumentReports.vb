' Registers a fixed set of report definitions in the report catalog, one public function per
' report, and each function returns that report's catalog Id. Every function looks up its report
' by name through CLS_ReportBAL and falls back to a fresh CLS_ReportInfo when none with a positive
' Id comes back. It then overwrites the name, description, ADOCommand type and SQL, and builds the
' prompt questions. Only when the record's ActualizarPorChk flag is set does it save the
' definition and, for most reports, store an embedded .rpt file as an attachment keyed by
' "dbCONF_REPORTES" and the report Id. Reports built on stored procedures first run a script
' method of this same class and then store an EXEC statement whose parameter tokens match the
' question FilterName values.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA

Namespace InventCore.DataLayer

    Partial Public Class CLS_BasicReportDAL

        ''' <summary>
        ''' Registers the physical-inventory format report from an embedded SQL resource with one
        ''' required prompt, and returns its Id from the Id rule applied after the save step.
        ''' </summary>
        Public Function FormatoInvFisico() As Integer
            Try
                ' Stays 0 as the result only when the record has no positive Id and Save is not
                ' called.
                Dim rptId As Integer = 0

                'Sentencia SQL
                Dim rptSQL As String = My.Resources.RPT_FormatoInvFisico
                Dim rptName As String = rptFormatoInvFisico
                Dim rptDescription As String = "Reporte Fotmato para Inventario Fisico"

                'Reemplaza tabla temporal 
                Dim EPRODUCTENC As String = Functions.GetHeaderTableName("eProduct", [GLOBAL].CONFIG.SystemConnectionString)
                ' String.Replace swaps every case-sensitive occurrence of the literal token
                ' EPRODUCTENC in the resource SQL for the header table name resolved for
                ' "eProduct" on the system connection. The stored statement therefore names a
                ' concrete table, and the token in the resource must be spelled exactly as it is
                ' here.
                rptSQL = rptSQL.Replace("EPRODUCTENC", EPRODUCTENC)


                'Guarda el reporte       
                Dim rptBAL As New CLS_ReportBAL
                ' The lookup is by name, so repeated calls work on the same catalog record. A
                ' Nothing result, or an Id of 0 or less, starts instead from an empty
                ' CLS_ReportInfo.
                Dim rptInfo As CLS_ReportInfo = rptBAL.GetReport(rptName)
                If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then rptInfo = New CLS_ReportInfo

                ' The With block overwrites these four fields on both a found record and a new
                ' one, so whatever the catalog held for them is replaced by the values here when a
                ' save happens.
                With rptInfo
                    .Name = rptName
                    .Description = rptDescription
                    .ReportType = CLS_ReportInfo.eReportType.ADOCommand
                    .SQLStatement = rptSQL
                End With

                'Preguntas
                Dim rptQuestLst As New List(Of CLS_ReportQuestionInfo)

                Dim SiNoBAL As New InventCore.BusinessLayer.CLS_SiNoBAL
                Dim rptQuestionInfo As New CLS_ReportQuestionInfo

                ' The FilterName is the parameter token the report's SQL receives. This prompt is
                ' required, offers the yes/no help lookup and defaults to "S".
                rptQuestionInfo.FilterName = "@ENCERO"
                rptQuestionInfo.FilterPrompt = "¿Mostrar Articulos en 0?"
                rptQuestionInfo.FieldType = "TEXTO"
                rptQuestionInfo.HelpId = SiNoBAL.GetHelp_SiNo
                rptQuestionInfo.CompareOperator = "="
                rptQuestionInfo.DefaultValue = "S"
                rptQuestionInfo.Obligatorio = True
                rptQuestLst.Add(rptQuestionInfo)

                ' Save runs only when ActualizarPorChk is True on the record as read or created.
                ' Otherwise nothing is written and rptId stays 0 until the Id check below.
                If rptInfo.ActualizarPorChk Then
                    rptId = rptBAL.Save(rptInfo, rptQuestLst)
                End If

                ' A positive Id on rptInfo wins over Save's return value. For example, an existing
                ' record with Id 12 returns 12 whatever Save returned. A record whose Id is not
                ' positive returns Save's value, or 0 if Save did not run.
                If rptInfo.Id > 0 Then
                    rptId = rptInfo.Id
                Else
                    rptId = rptId
                End If

                'RPT conteniendo el reporte en crystal
                If rptInfo.ActualizarPorChk Then
                    ' The attachment uses the same ActualizarPorChk test, so the .rpt bytes are
                    ' written only in a run that also saved the definition. They are tied to the
                    ' rptId settled just above.
                    Dim rptrpt As Byte() = My.Resources.INV_RPT_FormatoInvFisico02

                    'Guarda el RPT en la carpeta de datos del programa            
                    Dim FileAttachBAL As New CLS_FileAttach
                    ' ProgramSec "dbCONF_REPORTES" together with IdSec equal to the report Id is
                    ' what links the stored file to its catalog entry. AttachDate takes the local
                    ' clock at save time.
                    FileAttachBAL.Save(New CLS_FileAttachInfo With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = rptId,
                        .AttachDate = Now,
                        .FileName = "INV_RPT_FormatoInvFisico02.rpt",
                        .FileData = rptrpt
                    })
                End If
                Return rptId

            Catch ex As Exception
                ' The message is prefixed with a class and method label and written to the
                ' console. The new Exception carries only this text, not the original exception
                ' object.
                Dim msg As String = String.Format("CLS_BasicReportDAL.FormatoInvFisico: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Registers the general-configuration report from an embedded SQL resource. It has no
        ''' prompts and no .rpt attachment, and its result follows the same Id rule as the other
        ''' reports.
        ''' </summary>
        Public Function ConfigGeneral() As Integer
            Try
                Dim rptId As Integer = 0

                'Sentencia SQL
                Dim rptSQL As String = My.Resources.RPT_ConfigGeneral
                Dim rptName As String = rptConfigGeneral
                Dim rptDescription As String = "Reporte Para Obtener Informacion de la Configuracion General"

                'Guarda el reporte       
                Dim rptBAL As New CLS_ReportBAL
                ' Found and new records are handled as in FormatoInvFisico: a missing record or
                ' one with a non-positive Id is replaced by a new CLS_ReportInfo.
                Dim rptInfo As CLS_ReportInfo = rptBAL.GetReport(rptName)
                If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then rptInfo = New CLS_ReportInfo

                With rptInfo
                    .Name = rptName
                    .Description = rptDescription
                    .ReportType = CLS_ReportInfo.eReportType.ADOCommand
                    .SQLStatement = rptSQL
                End With

                'Preguntas
                Dim rptQuestLst As New List(Of CLS_ReportQuestionInfo)

                ' Save receives an empty question list, so this report is stored without any
                ' prompts.
                If rptInfo.ActualizarPorChk Then
                    rptId = rptBAL.Save(rptInfo, rptQuestLst)
                End If

                ' A positive Id on the record takes precedence over Save's return, as in the other
                ' functions.
                If rptInfo.Id > 0 Then
                    rptId = rptInfo.Id
                Else
                    rptId = rptId
                End If

                rptInfo = Nothing

                Return rptId

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.FormatoInvFisico: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


        ''' <summary>
        ''' Registers the document-type report from embedded SQL with a single numeric prompt. It
        ''' adds no .rpt attachment, so the catalog holds only the definition.
        ''' </summary>
        Public Function TipoDocumento() As Integer
            Try
                Dim rptId As Integer = 0

                Dim rptSQL As String = My.Resources.RPT_TipoDocumento
                Dim rptName As String = rptTipoDocumento
                Dim rptdescription As String = "Reporte Para Obtener Informacion del Tipo de Documento"

                'Guarda el reporte       
                Dim rptBAL As New CLS_ReportBAL
                Dim rptInfo As CLS_ReportInfo = rptBAL.GetReport(rptName)
                If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then rptInfo = New CLS_ReportInfo

                With rptInfo
                    .Name = rptName
                    .Description = rptdescription
                    .ReportType = CLS_ReportInfo.eReportType.ADOCommand
                    .SQLStatement = rptSQL
                End With

                Dim rptQuestionLst As New List(Of CLS_ReportQuestionInfo)

                ' The @TPODOC prompt sets no HelpId and does not set Obligatorio, unlike the
                ' @TPODOC prompts in the stored-procedure reports below.
                Dim rptInfoQuestn As New CLS_ReportQuestionInfo With {
                    .FilterName = "@TPODOC",
                    .FilterPrompt = "Tipo de Documento",
                    .FieldType = "NUMERO",
                    .CompareOperator = "="
                }
                rptQuestionLst.Add(rptInfoQuestn)

                ' Save runs only under ActualizarPorChk, and the following Id check decides the
                ' returned value.
                If rptInfo.ActualizarPorChk Then
                    rptId = rptBAL.Save(rptInfo, rptQuestionLst)
                End If

                If rptInfo.Id > 0 Then
                    rptId = rptInfo.Id
                Else
                    rptId = rptId
                End If


                rptInfo = Nothing

                Return rptId

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.FormatoInvFisico: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Registers the entries-and-exits-by-document report, which runs a stored procedure over a
        ''' document type and a folio range. Three prompts feed the procedure's parameters, and a
        ''' .rpt file is attached.
        ''' </summary>
        Public Function EntradasySalidasDet() As Integer
            Try
                Dim rptId As Integer = 0

                'Sentencia SQL
                Dim rptName As String = rptEntradasySalidasDoc
                Dim rptdescription As String = "Reporte de E-S x Documento"

                ' A new instance of this class runs ExecuteScript_SP_EntradasySalidasDet before
                ' the report is read or saved. If that call throws, the catch below reports it and
                ' nothing is registered.
                Dim rptDAL As New DataLayer.CLS_BasicReportDAL()
                rptDAL.ExecuteScript_SP_EntradasySalidasDet()
                ' Produces "EXEC " followed by the value of spEntradasySalidasDoc and "
                ' @TPODOC,@DOCINI,@DOCFIN". The three tokens are the FilterName values of the
                ' questions below, in the same order, so renaming one means renaming the other.
                Dim rptSQL As String = String.Format("EXEC {0} {1},{2},{3}", spEntradasySalidasDoc, "@TPODOC", "@DOCINI", "@DOCFIN")

                'Guarda el reporte       
                Dim rptBAL As New CLS_ReportBAL
                Dim rptInfo As CLS_ReportInfo = rptBAL.GetReport(rptName)
                If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then rptInfo = New CLS_ReportInfo

                With rptInfo
                    .Name = rptName
                    .Description = rptdescription
                    .ReportType = CLS_ReportInfo.eReportType.ADOCommand
                    .SQLStatement = rptSQL
                End With

                'Preguntas
                Dim rptQuestionLst As New List(Of CLS_ReportQuestionInfo)

                ' Supplies the document-type help lookup that is attached to the @TPODOC question.
                Dim TipoDocumentoBAL As New InventCore.BusinessLayer.CLS_TipoDocumentoBAL

                ' Only the document type is required and offers the help lookup. The two folio
                ' prompts set neither HelpId nor Obligatorio.
                Dim rptInfoQuestn0 As New CLS_ReportQuestionInfo With {
                    .FilterName = "@TPODOC",
                    .FilterPrompt = "Tipo de Documento",
                    .FieldType = "NUMERO",
                    .HelpId = TipoDocumentoBAL.GetHelp_TipoDocumento,
                    .CompareOperator = "=",
                    .Obligatorio = True
                }
                rptQuestionLst.Add(rptInfoQuestn0)


                Dim rptInfoQuestn1 As New CLS_ReportQuestionInfo With {
                    .FilterName = "@DOCINI",
                    .FilterPrompt = "Folio de Documento Inicial",
                    .FieldType = "NUMERO",
                    .CompareOperator = "="
                }
                rptQuestionLst.Add(rptInfoQuestn1)

                Dim rptInfoQuestn2 As New CLS_ReportQuestionInfo With {
                    .FilterName = "@DOCFIN",
                    .FilterPrompt = "Folio de Documento Final",
                    .FieldType = "NUMERO",
                    .CompareOperator = "="
                }
                rptQuestionLst.Add(rptInfoQuestn2)

                ' Save is called with all three questions only when ActualizarPorChk is True.
                If rptInfo.ActualizarPorChk Then
                    rptId = rptBAL.Save(rptInfo, rptQuestionLst)
                End If

                ' The returned Id follows the rule that a positive record Id wins over Save's
                ' value.
                If rptInfo.Id > 0 Then
                    rptId = rptInfo.Id
                Else
                    rptId = rptId
                End If

                'RPT conteniendo el reporte en crystal
                If rptInfo.ActualizarPorChk Then
                    ' The embedded .rpt is stored under the report Id with the same attachment key
                    ' used by the other reports.
                    Dim rptrpt As Byte() = My.Resources.INV_RPT_EntradasySalidasDoc

                    'Guarda el RPT en la carpeta de datos del programa            
                    Dim FileAttachBAL As New CLS_FileAttach
                    FileAttachBAL.Save(New CLS_FileAttachInfo With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = rptId,
                        .AttachDate = Now,
                        .FileName = "INV_RPT_EntradasySalidasDoc.rpt",
                        .FileData = rptrpt
                    })
                End If
                Return rptId
            Catch ex As Exception
                ' Failures are reported and rethrown with a prefixed message, as in the other
                ' functions.
                Dim msg As String = String.Format("CLS_BasicReportDAL.EntradasySalidas: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Registers the general document report as a stored-procedure call with one required
        ''' document-number prompt. It attaches its own .rpt file.
        ''' </summary>
        Public Function EntradasySalidasID() As Integer
            Try
                Dim rptId As Integer = 0

                'Sentencia SQL
                Dim rptName As String = rptEntradasySalidasID
                Dim rptdescription As String = "Reporte Documento General"

                Dim rptDAL As New DataLayer.CLS_BasicReportDAL()
                ' The procedure script runs on a new instance of this class before the EXEC
                ' statement that calls spEntradasySalidasID is built and stored.
                rptDAL.ExecuteScript_SP_EntradasySalidasID()
                ' Produces "EXEC " followed by the value of spEntradasySalidasID and " @NUM_DOC".
                ' The token matches the single question's FilterName.
                Dim rptSQL As String = String.Format("EXEC {0} {1}", spEntradasySalidasID, "@NUM_DOC")

                'Guarda el reporte       
                Dim rptBAL As New CLS_ReportBAL
                Dim rptInfo As CLS_ReportInfo = rptBAL.GetReport(rptName)
                If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then rptInfo = New CLS_ReportInfo

                With rptInfo
                    .Name = rptName
                    .Description = rptdescription
                    .ReportType = CLS_ReportInfo.eReportType.ADOCommand
                    .SQLStatement = rptSQL
                End With

                'Preguntas
                Dim rptQuestionLst As New List(Of CLS_ReportQuestionInfo)

                ' The prompt is numeric and required, and it has no help lookup.
                Dim rptInfoQuestn As New CLS_ReportQuestionInfo With {
                    .FilterName = "@NUM_DOC",
                    .FilterPrompt = "Número de Documento",
                    .FieldType = "NUMERO",
                    .Obligatorio = True,
                    .CompareOperator = "="
                }
                rptQuestionLst.Add(rptInfoQuestn)

                If rptInfo.ActualizarPorChk Then
                    rptId = rptBAL.Save(rptInfo, rptQuestionLst)
                End If

                ' A positive record Id again overrides the value returned by Save.
                If rptInfo.Id > 0 Then
                    rptId = rptInfo.Id
                Else
                    rptId = rptId
                End If

                'RPT conteniendo el reporte en crystal
                If rptInfo.ActualizarPorChk Then
                    ' The attachment is written only under ActualizarPorChk, keyed by the Id
                    ' settled above.
                    Dim rptrpt As Byte() = My.Resources.INV_RPT_EntradasySalidasID

                    'Guarda el RPT en la carpeta de datos del programa            
                    Dim FileAttachBAL As New CLS_FileAttach
                    FileAttachBAL.Save(New CLS_FileAttachInfo With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = rptId,
                        .AttachDate = Now,
                        .FileName = "INV_RPT_EntradasySalidasID.rpt",
                        .FileData = rptrpt
                    })
                End If

                Return rptId
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.EntradasySalidasID: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Registers the entries-and-exits report over a document type and a date range. The stored
        ''' procedure is called with three parameters, and a .rpt file is attached.
        ''' </summary>
        Public Function EntradasySalidas() As Integer
            Try
                Dim rptId As Integer = 0

                'Sentencia SQL
                Dim rptName As String = rptEntradasySalidas
                Dim rptdescription As String = "Reporte de Entradas y Salidas"

                Dim rptDAL As New DataLayer.CLS_BasicReportDAL()
                ' The script method is called without parentheses, which Visual Basic allows for a
                ' call with no arguments. It runs before the statement naming spEntradasYSalidas
                ' is built.
                rptDAL.ExecuteScript_SP_EntradasYSalidas
                ' Produces "EXEC " followed by the value of spEntradasYSalidas and "
                ' @TPODOC,@FHAINI,@FHAFIN". The order of the tokens matches the order of the three
                ' questions added below.
                Dim rptSQL As String = String.Format("EXEC {0} {1},{2},{3}", spEntradasYSalidas, "@TPODOC", "@FHAINI", "@FHAFIN")

                'Guarda el reporte       
                Dim rptBAL As New CLS_ReportBAL
                Dim rptInfo As CLS_ReportInfo = rptBAL.GetReport(rptName)
                If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then rptInfo = New CLS_ReportInfo

                With rptInfo
                    .Name = rptName
                    .Description = rptdescription
                    .ReportType = CLS_ReportInfo.eReportType.ADOCommand
                    .SQLStatement = rptSQL
                End With

                'Preguntas
                Dim rptQuestionLst As New List(Of CLS_ReportQuestionInfo)

                Dim TipoDocumentoBAL As New InventCore.BusinessLayer.CLS_TipoDocumentoBAL

                ' The document type is required and offers the document-type help lookup, as in
                ' EntradasySalidasDet.
                Dim rptInfoQuestn0 As New CLS_ReportQuestionInfo With {
                    .FilterName = "@TPODOC",
                    .FilterPrompt = "Tipo de Documento",
                    .FieldType = "NUMERO",
                    .HelpId = TipoDocumentoBAL.GetHelp_TipoDocumento,
                    .CompareOperator = "=",
                    .Obligatorio = True
                }
                rptQuestionLst.Add(rptInfoQuestn0)

                ' Both date prompts set EnvironmentVariable to FechaActual, the enum member for
                ' the current date. They set neither HelpId nor Obligatorio.
                Dim rptInfoQuestn1 As New CLS_ReportQuestionInfo With {
                    .FilterName = "@FHAINI",
                    .FilterPrompt = "Fecha Inicial",
                    .FieldType = "FECHA",
                    .EnvironmentVariable = CLS_ReportQuestionInfo.eEnvironmentVariable.FechaActual,
                    .CompareOperator = "="
                }
                rptQuestionLst.Add(rptInfoQuestn1)

                Dim rptInfoQuestn2 As New CLS_ReportQuestionInfo With {
                    .FilterName = "@FHAFIN",
                    .FilterPrompt = "Fecha Final",
                    .FieldType = "FECHA",
                    .EnvironmentVariable = CLS_ReportQuestionInfo.eEnvironmentVariable.FechaActual,
                    .CompareOperator = "="
                }
                rptQuestionLst.Add(rptInfoQuestn2)

                ' Save receives the three questions only when ActualizarPorChk is True.
                If rptInfo.ActualizarPorChk Then
                    rptId = rptBAL.Save(rptInfo, rptQuestionLst)
                End If

                If rptInfo.Id > 0 Then
                    rptId = rptInfo.Id
                Else
                    rptId = rptId
                End If

                'RPT conteniendo el reporte en crystal
                If rptInfo.ActualizarPorChk Then
                    ' The attachment is stored only in the same run that saved the definition.
                    Dim rptrpt As Byte() = My.Resources.INV_RPT_EntradasySalidas

                    'Guarda el RPT en la carpeta de datos del programa            
                    Dim FileAttachBAL As New CLS_FileAttach
                    FileAttachBAL.Save(New CLS_FileAttachInfo With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = rptId,
                        .AttachDate = Now,
                        .FileName = "INV_RPT_EntradasySalidas.rpt",
                        .FileData = rptrpt
                    })
                End If

                Return rptId
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.EntradasySalidas: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Registers the CXP analytic report as a stored-procedure call over two date prompts. It
        ''' attaches its own .rpt file.
        ''' </summary>
        Public Function AnaliticoCXP() As Integer
            Try
                Dim rptId As Integer = 0

                'Sentencia SQL
                Dim rptName As String = rptInvAnaliticoCXP
                Dim rptdescription As String = "Reporte Analítico CXP"

                Dim rptDAL As New DataLayer.CLS_BasicReportDAL()
                ' The procedure script runs on a new instance of this class first, then the EXEC
                ' naming spInvAnaliticoCXP is built.
                rptDAL.ExecuteScript_SP_AnaliticoCXP()
                ' Produces "EXEC " followed by the value of spInvAnaliticoCXP and "
                ' @FTRO3,@FTRO4". The tokens match the two date questions in order.
                Dim rptSQL As String = String.Format("EXEC {0} {1},{2}", spInvAnaliticoCXP, "@FTRO3", "@FTRO4")

                'Guarda el reporte       
                Dim rptBAL As New CLS_ReportBAL
                Dim rptInfo As CLS_ReportInfo = rptBAL.GetReport(rptName)
                If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then rptInfo = New CLS_ReportInfo

                With rptInfo
                    .Name = rptName
                    .Description = rptdescription
                    .ReportType = CLS_ReportInfo.eReportType.ADOCommand
                    .SQLStatement = rptSQL
                End With

                'Preguntas
                Dim rptQuestionLst As New List(Of CLS_ReportQuestionInfo)

                Dim TipoDocumentoBAL As New InventCore.BusinessLayer.CLS_TipoDocumentoBAL

                ' The date prompts set no EnvironmentVariable, HelpId or Obligatorio, unlike the
                ' date prompts in EntradasySalidas.
                Dim rptInfoQuestn1 As New CLS_ReportQuestionInfo With {
                    .FilterName = "@FTRO3",
                    .FilterPrompt = "Fecha Inicial",
                    .FieldType = "FECHA",
                    .CompareOperator = "="
                }
                rptQuestionLst.Add(rptInfoQuestn1)

                Dim rptInfoQuestn2 As New CLS_ReportQuestionInfo With {
                    .FilterName = "@FTRO4",
                    .FilterPrompt = "Fecha Final",
                    .FieldType = "FECHA",
                    .CompareOperator = "="
                }
                rptQuestionLst.Add(rptInfoQuestn2)

                ' Save runs only under ActualizarPorChk, and the Id check that follows decides the
                ' result.
                If rptInfo.ActualizarPorChk Then
                    rptId = rptBAL.Save(rptInfo, rptQuestionLst)
                End If

                If rptInfo.Id > 0 Then
                    rptId = rptInfo.Id
                Else
                    rptId = rptId
                End If

                'RPT conteniendo el reporte en crystal
                If rptInfo.ActualizarPorChk Then
                    ' The .rpt bytes are attached under the report Id only in a run that also
                    ' saved the definition.
                    Dim rptrpt As Byte() = My.Resources.INV_RPT_AnaliticoCXP

                    'Guarda el RPT en la carpeta de datos del programa            
                    Dim FileAttachBAL As New CLS_FileAttach
                    FileAttachBAL.Save(New CLS_FileAttachInfo With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = rptId,
                        .AttachDate = Now,
                        .FileName = "INV_RPT_AnaliticoCXP.rpt",
                        .FileData = rptrpt
                    })
                End If

                Return rptId
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.EntradasySalidas: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Registers the general-document report from an embedded SQL resource with one numeric
        ''' document-number prompt. It attaches its own .rpt file.
        ''' </summary>
        Public Function DocumentoGeneral() As Integer
            Try
                Dim rptId As Integer = 0

                Dim rptSQL As String = My.Resources.RPT_DocumentoGeneral
                Dim rptName As String = rptDocumentoGeneral
                Dim rptdescription As String = "Reporte Informacion de un Documento General"

                'Guarda el reporte       
                Dim rptBAL As New CLS_ReportBAL
                Dim rptInfo As CLS_ReportInfo = rptBAL.GetReport(rptName)
                If rptInfo Is Nothing OrElse rptInfo.Id <= 0 Then rptInfo = New CLS_ReportInfo

                With rptInfo
                    .Name = rptName
                    .Description = rptdescription
                    .ReportType = CLS_ReportInfo.eReportType.ADOCommand
                    .SQLStatement = rptSQL
                End With

                Dim rptQuestionLst As New List(Of CLS_ReportQuestionInfo)

                Dim TipoDocumentoBAL As New InventCore.BusinessLayer.CLS_TipoDocumentoBAL

                ' This @NUM_DOC prompt does not set Obligatorio, unlike the one in
                ' EntradasySalidasID.
                Dim rptInfoQuestn As New CLS_ReportQuestionInfo With {
                    .FilterName = "@NUM_DOC",
                    .FilterPrompt = "Numero de Documento",
                    .FieldType = "NUMERO",
                    .CompareOperator = "="
                }
                rptQuestionLst.Add(rptInfoQuestn)

                ' Save runs only when ActualizarPorChk is True on the record.
                If rptInfo.ActualizarPorChk Then
                    rptId = rptBAL.Save(rptInfo, rptQuestionLst)
                End If

                ' A positive record Id takes precedence over the value returned by Save.
                If rptInfo.Id > 0 Then
                    rptId = rptInfo.Id
                Else
                    rptId = rptId
                End If

                'RPT conteniendo el reporte en crystal
                If rptInfo.ActualizarPorChk Then
                    ' The embedded .rpt is attached under the settled report Id and the
                    ' "dbCONF_REPORTES" key.
                    Dim rptrpt As Byte() = My.Resources.INV_RPT_DocumentoGeneral

                    'Guarda el RPT en la carpeta de datos del programa            
                    Dim FileAttachBAL As New CLS_FileAttach
                    FileAttachBAL.Save(New CLS_FileAttachInfo With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = rptId,
                        .AttachDate = Now,
                        .FileName = "INV_RPT_DocumentoGeneral.rpt",
                        .FileData = rptrpt
                    })
                End If

                Return rptId
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportDAL.EntradasySalidas: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


    End Class

End Namespace

' Registers four inventory reports in the report catalog: a warehouse kardex, article cost by
' department and group, a detailed form of that cost report, and outputs by transfer. Each public
' function first runs a procedure script on a fresh instance of this class. It then builds an EXEC
' statement whose arguments are filter-name tokens and loads the catalog record by alias, or
' starts a blank one. It fills that record with a question per token and, only when the record's
' ActualizarPorChk is set, saves the record, its questions and the embedded .rpt layout as an
' attachment keyed by the report id. Any failure is written to the console and rethrown as a plain
' Exception prefixed with a method label.
Imports LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Framework.DataLayer

Namespace InventCore.DataLayer
Partial Public Class CLS_BasicReportDAL

#Region "Plantillas de reportes"

#End Region

#Region "Nomre de Store procedures"

#End Region

#Region "Reportes RepCartera"

#Region "Kardex Almacén"

    ''' <summary>
    ''' Returns a report id: a positive Id on the catalog record wins; otherwise it is the value
    ''' Save returned, or 0 when nothing was saved.
    ''' </summary>
    Public Function GeneraKardex() As Integer

        Try
            Dim ReportId As Integer = 0

            Dim AliasRpt As String = rptKardex
            Dim Desc As String = "Reporte Kardex de Almacén"

            ' The script runs before the catalog is read or written. If it throws, control goes
            ' straight to the Catch, so no record or file is saved.
            With New CLS_BasicReportDAL
                .ExecuteScript_SP_GeneraKardex()
            End With

            ' The statement stores tokens, not values, e.g. "EXEC <procedure>
            ' @FHAINI,@FHAFIN,@CVEINI,@CVEFIN,@SINMOV"; each token has a question below with the
            ' same FilterName, so renaming one side requires renaming the other.
            Dim Sql As String = String.Format("EXEC {0} {1},{2},{3},{4},{5}", spGeneraKardex, _
                                              "@FHAINI", "@FHAFIN", "@CVEINI", "@CVEFIN", "@SINMOV")

            '--------------------------
            'Guardar Reporte
            '--------------------------
            Dim BRP As New CLS_ReportBAL
            ' A lookup that returns Nothing, or a record whose Id is not positive, is replaced
            ' with a blank CLS_ReportInfo, so the With block below always works on a real object.
            Dim RPI As CLS_ReportInfo = BRP.GetReport(AliasRpt)

            If RPI Is Nothing OrElse RPI.Id <= 0 Then
                RPI = New CLS_ReportInfo
            End If

            ' Name, description, type and statement are overwritten on an existing record as well,
            ' so editing Sql here replaces the stored statement the next time the record is saved.
            With RPI
                .Name = AliasRpt
                .Description = Desc
                .ReportType = CLS_ReportInfo.eReportType.Report
                .SQLStatement = Sql

                ' Questions are added in the same order as the tokens in Sql: start date, end
                ' date, start key, end key, no-movement flag.
                Dim RQCol As New List(Of CLS_ReportQuestionInfo)

                '****
                'Fecha Inicial
                '****
                Dim RQFHAINI As New CLS_ReportQuestionInfo
                ' Unlike the three cost reports, no kardex question sets Obligatorio, so every
                ' prompt here keeps the default CLS_ReportQuestionInfo gives it.
                With RQFHAINI
                    .FilterName = "@FHAINI"
                    .FilterPrompt = "Fecha Inicial"
                    .FieldType = "FECHA"
                    .EnvironmentVariable = 3
                    .CompareOperator = "="
                    RQCol.Add(RQFHAINI)
                End With

                Dim RQFHAFIN As New CLS_ReportQuestionInfo
                With RQFHAFIN
                    .FilterName = "@FHAFIN"
                    .FilterPrompt = "Fecha Final"
                    .FieldType = "FECHA"
                    .EnvironmentVariable = 3
                    .CompareOperator = "="
                    RQCol.Add(RQFHAFIN)
                End With

                '****
                'Articulo Inicial
                '****

                Dim ArticulIBAL As New CLS_DocumentoGeneralBAL
                Dim RQCVEINI As New CLS_ReportQuestionInfo
                With RQCVEINI
                    .FilterName = "@CVEINI"
                    .FilterPrompt = "Clave Inicial"
                    .FieldType = "TEXTO"
                    ' The single ArticulIBAL instance supplies the same help id to both key
                    ' bounds, so the start and end prompts offer the same article lookup.
                    .HelpId = ArticulIBAL.GetHelp_Articulo
                    .CompareOperator = "="
                    RQCol.Add(RQCVEINI)
                End With


                '****
                'Articulo Final
                '****

                Dim RQCVEFIN As New CLS_ReportQuestionInfo
                With RQCVEFIN
                    .FilterName = "@CVEFIN"
                    .FilterPrompt = "Clave Final"
                    .FieldType = "TEXTO"
                    .HelpId = ArticulIBAL.GetHelp_Articulo
                    .CompareOperator = "="
                    RQCol.Add(RQCVEFIN)
                End With

                '****
                'SinMov
                '****

                Dim SiNoBAL As New CLS_SiNoBAL
                Dim RQSinMov As New CLS_ReportQuestionInfo
                With RQSinMov
                    .FilterName = "@SINMOV"
                    .FilterPrompt = "Articulos sin Movimientos"
                    .FieldType = "TEXTO"
                    ' The yes/no prompt takes its options from the CLS_SiNoBAL help and starts at
                    ' "N".
                    .HelpId = SiNoBAL.GetHelp_SiNo
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    RQCol.Add(RQSinMov)
                End With

                ' Record and questions are saved only when the record's ActualizarPorChk is true;
                ' otherwise ReportId stays 0 here and the stored catalog entry is left as it was.
                If RPI.ActualizarPorChk Then ReportId = BRP.Save(RPI, RQCol)

                ' Traced: existing record with Id 15 returns 15 even when Save returned something
                ' else; a blank record with the flag set and Save returning 42, Id still 0,
                ' returns 42; a blank record without the flag returns 0.
                If RPI.Id > 0 Then
                    ReportId = RPI.Id
                Else
                    ReportId = ReportId
                End If

            End With

            '---
            'Guardar Archivo Reporte
            '---
            If RPI.ActualizarPorChk Then

                ' The same flag as the record save decides this step, so the catalog entry and its
                ' layout file are written together or not at all.
                Dim ObjReport As Byte() = My.Resources.INV_RPT_Kardex
                Dim BFL As New CLS_FileAttach
                Dim FLI As New CLS_FileAttachInfo
                With FLI
                    .ProgramSec = "dbCONF_REPORTES"
                    ' IdSec links the attachment to the report saved above, under the
                    ' "dbCONF_REPORTES" program section.
                    .IdSec = ReportId
                    ' AttachDate takes the local clock time at the moment of saving.
                    .AttachDate = Now
                    .FileName = "INV_RPT_Kardex.rpt"
                    .FileData = ObjReport
                End With
                BFL.Save(FLI)

            End If

            '---
            'Return
            '---
            Return ReportId

        Catch ex As Exception
            ' Callers receive a new Exception that carries only this prefixed message, e.g.
            ' "CLS_BasicReportDAL.GeneraKardex: <original message>"; the original exception is not
            ' attached as inner exception.
            Dim msg As String = String.Format("CLS_BasicReportDAL.GeneraKardex: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

#End Region

#Region "Costo de Articulos por Departamento, por Grupo"

    ''' <summary>
    ''' Same flow as GeneraKardex, but with department, article group and sort-type filters. Start
    ''' date, end date, sort type and no-movement are required; department and group stay optional.
    ''' </summary>
    Public Function CostoArtXDepto() As Integer

        Try
            Dim ReportId As Integer = 0

            Dim AliasRpt As String = rptCostoArtXDepto
            Dim Desc As String = "Reporte Costo Articulo Por Departamento"

            With New CLS_BasicReportDAL
                .ExecuteScript_SP_CostoArtXDeptoXGrupo()
            End With

            ' Six tokens in a fixed order: "EXEC <procedure>
            ' @FHAINI,@FHAFIN,@DEP,@GRP,@ORDENARX,@SINMOV"; each one is matched by the FilterName
            ' of a question built below.
            Dim Sql As String = String.Format("EXEC {0} {1},{2},{3},{4},{5},{6}", spCostoArtXDeptoXGrupo, _
                                              "@FHAINI", "@FHAFIN", "@DEP", "@GRP", "@ORDENARX", "@SINMOV")

            '--------------------------
            'Guardar Reporte
            '--------------------------
            Dim BRP As New CLS_ReportBAL
            Dim RPI As CLS_ReportInfo = BRP.GetReport(AliasRpt)

            ' A missing record or a non-positive Id starts a fresh CLS_ReportInfo, exactly as in
            ' the kardex report.
            If RPI Is Nothing OrElse RPI.Id <= 0 Then
                RPI = New CLS_ReportInfo
            End If

            With RPI
                .Name = AliasRpt
                .Description = Desc
                .ReportType = CLS_ReportInfo.eReportType.Report
                .SQLStatement = Sql

                Dim RQCol As New List(Of CLS_ReportQuestionInfo)

                '****
                'Fecha Inicial
                '****
                Dim RQFHAINI As New CLS_ReportQuestionInfo
                With RQFHAINI
                    .FilterName = "@FHAINI"
                    .FilterPrompt = "Fecha Inicial"
                    .FieldType = "FECHA"
                    .EnvironmentVariable = 3
                    .CompareOperator = "="
                    ' Obligatorio marks the prompt as required, which the kardex dates do not set.
                    .Obligatorio = True
                    RQCol.Add(RQFHAINI)
                End With

                Dim RQFHAFIN As New CLS_ReportQuestionInfo
                With RQFHAFIN
                    .FilterName = "@FHAFIN"
                    .FilterPrompt = "Fecha Final"
                    .FieldType = "FECHA"
                    .EnvironmentVariable = 3
                    .CompareOperator = "="
                    .Obligatorio = True
                    RQCol.Add(RQFHAFIN)
                End With

                '****
                'Departamento
                '****

                Dim DepartamentoIBAL As New CLS_DepartamentoBAL
                ' Department has no Obligatorio and no default, so it is the optional filter whose
                ' lookup comes from the department help.
                Dim RQDEP As New CLS_ReportQuestionInfo
                With RQDEP
                    .FilterName = "@DEP"
                    .FilterPrompt = "Departamento"
                    .FieldType = "TEXTO"
                    .HelpId = DepartamentoIBAL.GetHelp_Departamento
                    .CompareOperator = "="
                    RQCol.Add(RQDEP)
                End With

                '****
                'Grupo Articulo
                '****

                Dim GrupoArtIBAL As New CLS_GrupoArticuloBAL
                ' Article group is optional too; its lookup comes from the group help id.
                Dim RQGRP As New CLS_ReportQuestionInfo
                With RQGRP
                    .FilterName = "@GRP"
                    .FilterPrompt = "Grupo de Artículos"
                    .FieldType = "TEXTO"
                    .HelpId = GrupoArtIBAL.GetHelp_GrupoArticulo
                    .CompareOperator = "="
                    RQCol.Add(RQGRP)
                End With

                '****
                'Ordenar x
                '****
                Dim TOIBAL As New CLS_TipoOrdenacionBAL
                ' Sort type is required and starts at "N", with options taken from the sort-type
                ' help.
                Dim RQOrdXCVE As New CLS_ReportQuestionInfo
                With RQOrdXCVE
                    .FilterName = "@ORDENARX"
                    .FilterPrompt = "Tipo de Ordenación"
                    .FieldType = "TEXTO"
                    .HelpId = TOIBAL.GetHelp_TipoOrdenacion
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                    RQCol.Add(RQOrdXCVE)
                End With

                '****
                'SinMov
                '****

                Dim SiNoBAL As New CLS_SiNoBAL
                ' This report makes the no-movement prompt required, while the kardex version does
                ' not.
                Dim RQSinMov As New CLS_ReportQuestionInfo
                With RQSinMov
                    .FilterName = "@SINMOV"
                    .FilterPrompt = "Articulos sin Movimientos"
                    .FieldType = "TEXTO"
                    .HelpId = SiNoBAL.GetHelp_SiNo
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                    RQCol.Add(RQSinMov)
                End With

                ' As in the kardex report, nothing is written unless ActualizarPorChk is set on
                ' the record.
                If RPI.ActualizarPorChk Then ReportId = BRP.Save(RPI, RQCol)

                ' A positive record Id takes precedence over Save's return value; a blank record
                ' that is not saved yields 0.
                If RPI.Id > 0 Then
                    ReportId = RPI.Id
                Else
                    ReportId = ReportId
                End If

            End With

            '---
            'Guardar Archivo Reporte
            '---
            If RPI.ActualizarPorChk Then

                ' The layout bytes come from the embedded INV_RPT_CostoArtXDeptoXGrupo resource
                ' and are stored under the matching .rpt file name.
                Dim ObjReport As Byte() = My.Resources.INV_RPT_CostoArtXDeptoXGrupo
                Dim BFL As New CLS_FileAttach
                Dim FLI As New CLS_FileAttachInfo
                With FLI
                    .ProgramSec = "dbCONF_REPORTES"
                    .IdSec = ReportId
                    .AttachDate = Now
                    .FileName = "INV_RPT_CostoArtXDeptoXGrupo.rpt"
                    .FileData = ObjReport
                End With
                BFL.Save(FLI)

            End If

            '---
            'Return
            '---
            Return ReportId

        Catch ex As Exception
            ' The log prefix reads "CostoArtXDeptosXGrupos", not the method name, so search logs
            ' for that text.
            Dim msg As String = String.Format("CLS_BasicReportDAL.CostoArtXDeptosXGrupos: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    Public Function CostoArtXDeptoXGrupoDet() As Integer

        Try
            Dim ReportId As Integer = 0

            Dim AliasRpt As String = rptCostoArtXDeptoDet
            Dim Desc As String = "Reporte Costo Articulo Por Departamento Detallado"

            With New CLS_BasicReportDAL
                .ExecuteScript_SP_CostoArtXDeptoXGrupoDet()
            End With

            ' The detailed variant runs its own procedure, with @DET inserted between @ORDENARX and
            ' @SINMOV. Arguments are positional, so this order must follow the procedure's parameter list.
            Dim Sql As String = String.Format("EXEC {0} {1},{2},{3},{4},{5},{6},{7}", spCostoArtXDeptoXGrupoDet, _
                                              "@FHAINI", "@FHAFIN", "@DEP", "@GRP", "@ORDENARX", "@DET", "@SINMOV")

            '--------------------------
            'Guardar Reporte
            '--------------------------
            Dim BRP As New CLS_ReportBAL
            ' The record is looked up by the detailed alias, so it is kept apart from the summary
            ' cost report's catalog entry.
            Dim RPI As CLS_ReportInfo = BRP.GetReport(AliasRpt)

            If RPI Is Nothing OrElse RPI.Id <= 0 Then
                RPI = New CLS_ReportInfo
            End If

            With RPI
                .Name = AliasRpt
                .Description = Desc
                .ReportType = CLS_ReportInfo.eReportType.Report
                .SQLStatement = Sql

                Dim RQCol As New List(Of CLS_ReportQuestionInfo)

                '****
                'Fecha Inicial
                '****
                Dim RQFHAINI As New CLS_ReportQuestionInfo
                ' Both date prompts are required here, as in the summary cost report.
                With RQFHAINI
                    .FilterName = "@FHAINI"
                    .FilterPrompt = "Fecha Inicial"
                    .FieldType = "FECHA"
                    .EnvironmentVariable = 3
                    .CompareOperator = "="
                    .Obligatorio = True
                    RQCol.Add(RQFHAINI)
                End With

                Dim RQFHAFIN As New CLS_ReportQuestionInfo
                With RQFHAFIN
                    .FilterName = "@FHAFIN"
                    .FilterPrompt = "Fecha Final"
                    .FieldType = "FECHA"
                    .EnvironmentVariable = 3
                    .CompareOperator = "="
                    .Obligatorio = True
                    RQCol.Add(RQFHAFIN)
                End With

                '****
                'Departamento
                '****

                Dim DepartamentoIBAL As New CLS_DepartamentoBAL
                ' Department and group stay optional in the detailed variant as well.
                Dim RQDEP As New CLS_ReportQuestionInfo
                With RQDEP
                    .FilterName = "@DEP"
                    .FilterPrompt = "Departamento"
                    .FieldType = "TEXTO"
                    .HelpId = DepartamentoIBAL.GetHelp_Departamento
                    .CompareOperator = "="
                    RQCol.Add(RQDEP)
                End With

                '****
                'Grupo Articulo
                '****

                Dim GrupoArtIBAL As New CLS_GrupoArticuloBAL
                Dim RQGRP As New CLS_ReportQuestionInfo
                With RQGRP
                    .FilterName = "@GRP"
                    .FilterPrompt = "Grupo de Artículos"
                    .FieldType = "TEXTO"
                    .HelpId = GrupoArtIBAL.GetHelp_GrupoArticulo
                    .CompareOperator = "="
                    RQCol.Add(RQGRP)
                End With

                '****
                'Ordenar x
                '****
                Dim TOIBAL As New CLS_TipoOrdenacionBAL
                Dim RQOrdXCVE As New CLS_ReportQuestionInfo
                With RQOrdXCVE
                    .FilterName = "@ORDENARX"
                    .FilterPrompt = "Tipo de Ordenación"
                    .FieldType = "TEXTO"
                    .HelpId = TOIBAL.GetHelp_TipoOrdenacion
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                    RQCol.Add(RQOrdXCVE)
                End With

                '****
                'Detallado
                '****

                Dim SiNoBAL As New CLS_SiNoBAL
                ' One SiNoBAL instance supplies the yes/no help for both @DET and @SINMOV; both
                ' prompts start at "N" and are required.
                Dim RQDet As New CLS_ReportQuestionInfo
                With RQDet
                    .FilterName = "@DET"
                    .FilterPrompt = "¿Mostrar Detallado?"
                    .FieldType = "TEXTO"
                    .HelpId = SiNoBAL.GetHelp_SiNo
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                    RQCol.Add(RQDet)
                End With

                '****
                'SinMov
                '****

                Dim RQSinMov As New CLS_ReportQuestionInfo
                With RQSinMov
                    .FilterName = "@SINMOV"
                    .FilterPrompt = "Articulos sin Movimientos"
                    .FieldType = "TEXTO"
                    .HelpId = SiNoBAL.GetHelp_SiNo
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                    RQCol.Add(RQSinMov)
                End With

                ' Save runs only when ActualizarPorChk is set; the id resolution below follows the
                ' same rule as the other reports.
                If RPI.ActualizarPorChk Then ReportId = BRP.Save(RPI, RQCol)

                If RPI.Id > 0 Then
                    ReportId = RPI.Id
                Else
                    ReportId = ReportId
                End If

            End With

            '---
            'Guardar Archivo Reporte
            '---
            If RPI.ActualizarPorChk Then

                ' The layout resource and its stored file name use INV_RPT_COSTODEPTODET, so
                ' changing one without the other breaks the link between resource and file name.
                Dim ObjReport As Byte() = My.Resources.INV_RPT_COSTODEPTODET
                Dim BFL As New CLS_FileAttach
                Dim FLI As New CLS_FileAttachInfo
                With FLI
                    .ProgramSec = "dbCONF_REPORTES"
                    ' The attachment is keyed by ReportId, so it follows whichever id was resolved
                    ' above.
                    .IdSec = ReportId
                    .AttachDate = Now
                    .FileName = "INV_RPT_COSTODEPTODET.rpt"
                    .FileData = ObjReport
                End With
                BFL.Save(FLI)

            End If

            '---
            'Return
            '---
            Return ReportId

        Catch ex As Exception
            ' The log prefix reads "CostoArtXDeptosXGruposDet", which differs from the method
            ' name.
            Dim msg As String = String.Format("CLS_BasicReportDAL.CostoArtXDeptosXGruposDet: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    Public Function CostoSalidasXTraspaso() As Integer

        Try
            Dim ReportId As Integer = 0

            Dim AliasRpt As String = rptSalidasXTraspaso
            Dim Desc As String = "Reporte Salidas Por Traspaso"

            With New CLS_BasicReportDAL
                .ExecuteScript_SP_SalidasXTraspaso()
            End With

            ' Token order: "EXEC <procedure> @FHAINI,@FHAFIN,@ALM,@GRP,@ORDENARX,@SINMOV"; @ALM
            ' sits where the cost reports have @DEP.
            Dim Sql As String = String.Format("EXEC {0} {1},{2},{3},{4},{5},{6}", spSalidasXTraspaso, _
                                              "@FHAINI", "@FHAFIN", "@ALM", "@GRP", "@ORDENARX", "@SINMOV")

            '--------------------------
            'Guardar Reporte
            '--------------------------
            Dim BRP As New CLS_ReportBAL
            Dim RPI As CLS_ReportInfo = BRP.GetReport(AliasRpt)

            ' A missing or non-positive record is replaced with a blank one before the fields are
            ' set.
            If RPI Is Nothing OrElse RPI.Id <= 0 Then
                RPI = New CLS_ReportInfo
            End If

            With RPI
                .Name = AliasRpt
                .Description = Desc
                .ReportType = CLS_ReportInfo.eReportType.Report
                .SQLStatement = Sql

                Dim RQCol As New List(Of CLS_ReportQuestionInfo)

                '****
                'Fecha Inicial
                '****
                Dim RQFHAINI As New CLS_ReportQuestionInfo
                With RQFHAINI
                    .FilterName = "@FHAINI"
                    .FilterPrompt = "Fecha Inicial"
                    .FieldType = "FECHA"
                    .EnvironmentVariable = 3
                    .CompareOperator = "="
                    .Obligatorio = True
                    RQCol.Add(RQFHAINI)
                End With

                Dim RQFHAFIN As New CLS_ReportQuestionInfo
                With RQFHAFIN
                    .FilterName = "@FHAFIN"
                    .FilterPrompt = "Fecha Final"
                    .FieldType = "FECHA"
                    .EnvironmentVariable = 3
                    .CompareOperator = "="
                    .Obligatorio = True
                    RQCol.Add(RQFHAFIN)
                End With

                '****
                'Almacen
                '****

                Dim AlmacenIBAL As New CLS_AlmacenBAL
                ' The warehouse lookup comes from the CLS_AlmacenBAL help; with no Obligatorio
                ' set, the prompt may be left empty.
                Dim RQALM As New CLS_ReportQuestionInfo
                With RQALM
                    .FilterName = "@ALM"
                    .FilterPrompt = "Almacen"
                    .FieldType = "TEXTO"
                    .HelpId = AlmacenIBAL.GetHelp_Almacen
                    .CompareOperator = "="
                    RQCol.Add(RQALM)
                End With

                '****
                'Grupo Articulo
                '****

                Dim GrupoArtIBAL As New CLS_GrupoArticuloBAL
                Dim RQGRP As New CLS_ReportQuestionInfo
                With RQGRP
                    .FilterName = "@GRP"
                    .FilterPrompt = "Grupo de Artículos"
                    .FieldType = "TEXTO"
                    .HelpId = GrupoArtIBAL.GetHelp_GrupoArticulo
                    .CompareOperator = "="
                    RQCol.Add(RQGRP)
                End With

                '****
                'Ordenar x
                '****
                Dim TOIBAL As New CLS_TipoOrdenacionBAL
                ' Sort type is required and starts at "N", the same as in the cost reports.
                Dim RQOrdXCVE As New CLS_ReportQuestionInfo
                With RQOrdXCVE
                    .FilterName = "@ORDENARX"
                    .FilterPrompt = "Tipo de Ordenación"
                    .FieldType = "TEXTO"
                    .HelpId = TOIBAL.GetHelp_TipoOrdenacion
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                    RQCol.Add(RQOrdXCVE)
                End With

                '****
                'SinMov
                '****

                Dim SiNoBAL As New CLS_SiNoBAL
                ' The no-movement flag is required and starts at "N", with options from the yes/no
                ' help.
                Dim RQSinMov As New CLS_ReportQuestionInfo
                With RQSinMov
                    .FilterName = "@SINMOV"
                    .FilterPrompt = "Articulos sin Movimientos"
                    .FieldType = "TEXTO"
                    .HelpId = SiNoBAL.GetHelp_SiNo
                    .DefaultValue = "N"
                    .CompareOperator = "="
                    .Obligatorio = True
                    RQCol.Add(RQSinMov)
                End With

                ' Only a record with ActualizarPorChk set is saved together with these six
                ' questions.
                If RPI.ActualizarPorChk Then ReportId = BRP.Save(RPI, RQCol)

                ' A positive Id on the record wins; otherwise the Save result, or 0, is returned.
                If RPI.Id > 0 Then
                    ReportId = RPI.Id
                Else
                    ReportId = ReportId
                End If

            End With

            '---
            'Guardar Archivo Reporte
            '---
            If RPI.ActualizarPorChk Then

                ' The INV_RPT_SalidasXTraspaso resource is stored as INV_RPT_SalidasXTraspaso.rpt,
                ' under the same flag as the record save.
                Dim ObjReport As Byte() = My.Resources.INV_RPT_SalidasXTraspaso
                Dim BFL As New CLS_FileAttach
                Dim FLI As New CLS_FileAttachInfo
                With FLI
                    .ProgramSec = "dbCONF_REPORTES"
                    .IdSec = ReportId
                    .AttachDate = Now
                    .FileName = "INV_RPT_SalidasXTraspaso.rpt"
                    .FileData = ObjReport
                End With
                BFL.Save(FLI)

            End If

            '---
            'Return
            '---
            Return ReportId

        Catch ex As Exception
            ' The log prefix is "SalidasXTraspaso", without the "Costo" of the method name; the
            ' caller receives only this message, not the original exception object.
            Dim msg As String = String.Format("CLS_BasicReportDAL.SalidasXTraspaso: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

#End Region

#End Region

End Class
End Namespace

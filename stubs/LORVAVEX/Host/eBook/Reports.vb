' Stand-in for the maker's report registry (CoreFoundation.eBook CLS_ReportBAL, CLS_ReportInfo, CLS_ReportQuestionInfo,
' CLS_FileAttach, CLS_FileAttachInfo; not available here): plain storage in MariaDB (dbreports, dbreport_questions,
' dbfile_attach), only the members the project calls. A report is found again by its name. The saved layout files are
' kept but never drawn (WinForms.eBook.CLS_Report previews the SQL's rows instead).
Imports LORVAVEX.HostStandIn
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

    ''' <summary>A report: the SQL it runs (its questions' FilterNames are the SQL's @parameters).</summary>
    Public Class CLS_ReportInfo

        Public Enum eReportType
            Query = 0
            Report = 1
            SQL = 2
            SQL_StoreProcedure = 3
            ADOCommand = 4
            CrystalReport = 5
            Table = 6
        End Enum

        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property ReportType As eReportType
        Public Property SQLStatement As String = ""
        ''' <summary>Whether a CHK run may write this report again (True for a new report).</summary>
        Public Property ActualizarPorChk As Boolean = True
    End Class

    ''' <summary>One question the report asks before it runs.</summary>
    Public Class CLS_ReportQuestionInfo

        ''' <summary>Where an unanswered question's value comes from (1 the user's login, 3 today's date).</summary>
        Public Enum eEnvironmentVariable
            Usuario = 1
            FechaActual = 3
            StartOfMonth = 4
            PeriodoFechaInicial = 5
            PeriodoFechaFinal = 6
        End Enum

        Public Property FilterName As String = ""
        Public Property FilterPrompt As String = ""
        ''' <summary>TEXTO, NUMERO or FECHA.</summary>
        Public Property FieldType As String = ""
        Public Property Obligatorio As Boolean
        Public Property CompareOperator As String = ""
        Public Property HelpId As Integer
        Public Property DefaultValue As String = ""
        Public Property EnvironmentVariable As Integer
        Public Property SoloLectura As Boolean
    End Class

    ''' <summary>A file kept with a framework record (e.g. a report's layout, ProgramSec "dbCONF_REPORTES").</summary>
    Public Class CLS_FileAttachInfo
        Public Property Id As Integer
        Public Property ProgramSec As String = ""
        Public Property IdSec As Integer
        Public Property AttachDate As DateTime
        Public Property FileName As String = ""
        Public Property FileData As Byte()
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    Public Class CLS_ReportBAL

        ''' <summary>Id of the report with this name, 0 when there is none.</summary>
        Public Function GetId(ByVal ReportName As String) As Integer
            Dim info As CLS_ReportInfo = GetReport(ReportName)
            If info Is Nothing Then Return 0
            Return info.Id
        End Function

        ''' <summary>The report with this name, or Nothing.</summary>
        Public Function GetReport(ByVal ReportName As String) As CLS_ReportInfo
            Db.Ensure("dbreports", "dbreport_questions")
            Return ToInfo(Db.Table("SELECT * FROM dbreports WHERE name = @n ORDER BY id LIMIT 1", "@n", ReportName))
        End Function

        ''' <summary>The report with this Id, or Nothing.</summary>
        Friend Function GetReport(ByVal ReportId As Integer) As CLS_ReportInfo
            Db.Ensure("dbreports", "dbreport_questions")
            Return ToInfo(Db.Table("SELECT * FROM dbreports WHERE id = @id", "@id", ReportId))
        End Function

        Private Shared Function ToInfo(ByVal dt As DataTable) As CLS_ReportInfo
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r As DataRow = dt.Rows(0)
            Return New CLS_ReportInfo With {
                .Id = Db.AsInt(r("id")), .Name = Db.AsStr(r("name")), .Description = Db.AsStr(r("description")),
                .ReportType = CType(Db.AsInt(r("report_type")), CLS_ReportInfo.eReportType),
                .SQLStatement = Db.AsStr(r("sql_statement")), .ActualizarPorChk = Db.AsBool(r("actualizar_por_chk"))}
        End Function

        ''' <summary>The report's questions in the order they were saved.</summary>
        Friend Function GetQuestions(ByVal ReportId As Integer) As List(Of CLS_ReportQuestionInfo)
            Db.Ensure("dbreports", "dbreport_questions")
            Dim result As New List(Of CLS_ReportQuestionInfo)
            For Each r As DataRow In Db.Table("SELECT * FROM dbreport_questions WHERE report_id = @id ORDER BY order_index, id", "@id", ReportId).Rows
                result.Add(New CLS_ReportQuestionInfo With {
                    .FilterName = Db.AsStr(r("filter_name")), .FilterPrompt = Db.AsStr(r("filter_prompt")),
                    .FieldType = Db.AsStr(r("field_type")), .Obligatorio = Db.AsBool(r("obligatorio")),
                    .CompareOperator = Db.AsStr(r("compare_operator")), .HelpId = Db.AsInt(r("help_id")),
                    .DefaultValue = Db.AsStr(r("default_value")), .EnvironmentVariable = Db.AsInt(r("environment_variable")),
                    .SoloLectura = Db.AsBool(r("solo_lectura"))})
            Next
            Return result
        End Function

        ''' <summary>Writes the report (new when Id is 0) and replaces its questions; returns its Id.</summary>
        Public Function Save(ByVal Info As CLS_ReportInfo, ByVal Questions As List(Of CLS_ReportQuestionInfo)) As Integer
            Db.Ensure("dbreports", "dbreport_questions")
            Dim args As Object() = {"@n", Info.Name, "@d", Info.Description, "@t", CInt(Info.ReportType), "@sql", Info.SQLStatement,
                                    "@chk", Info.ActualizarPorChk, "@id", Info.Id}
            If Info.Id > 0 Then
                Db.NonQuery("UPDATE dbreports SET name = @n, description = @d, report_type = @t, sql_statement = @sql, " &
                            "actualizar_por_chk = @chk WHERE id = @id", args)
            Else
                Info.Id = Db.Insert("INSERT INTO dbreports (name, description, report_type, sql_statement, actualizar_por_chk) " &
                                    "VALUES (@n, @d, @t, @sql, @chk)", args)
            End If
            Db.NonQuery("DELETE FROM dbreport_questions WHERE report_id = @id", "@id", Info.Id)
            If Questions IsNot Nothing Then
                For i As Integer = 0 To Questions.Count - 1
                    Dim q As CLS_ReportQuestionInfo = Questions(i)
                    Db.NonQuery("INSERT INTO dbreport_questions (report_id, order_index, filter_name, filter_prompt, field_type, obligatorio, " &
                                "compare_operator, help_id, default_value, environment_variable, solo_lectura) VALUES (@id, @o, @fn, @fp, " &
                                "@ft, @ob, @co, @h, @dv, @ev, @ro)",
                                "@id", Info.Id, "@o", i, "@fn", q.FilterName, "@fp", q.FilterPrompt, "@ft", q.FieldType,
                                "@ob", q.Obligatorio, "@co", q.CompareOperator, "@h", q.HelpId, "@dv", q.DefaultValue,
                                "@ev", q.EnvironmentVariable, "@ro", q.SoloLectura)
                Next
            End If
            Return Info.Id
        End Function

    End Class

    Public Class CLS_FileAttach

        ''' <summary>Keeps the file with its record; the same record's file of the same name is replaced.</summary>
        Public Function Save(ByVal Info As CLS_FileAttachInfo) As Integer
            Db.Ensure("dbfile_attach")
            Dim args As Object() = {"@ps", Info.ProgramSec, "@ids", Info.IdSec, "@dt", Info.AttachDate, "@fn", Info.FileName, "@data", Info.FileData}
            Db.NonQuery("DELETE FROM dbfile_attach WHERE program_sec = @ps AND id_sec = @ids AND file_name = @fn", args)
            Info.Id = Db.Insert("INSERT INTO dbfile_attach (program_sec, id_sec, attach_date, file_name, file_data) VALUES (@ps, @ids, @dt, @fn, @data)", args)
            Return Info.Id
        End Function

    End Class

End Namespace

' Stand-in for the maker's report runner (LORVAVEX.MINETRA.WinForms.eBook.CLS_Report; not available here): runs a
' registered report's SQLStatement through SqlHelper with the answers to its questions as the SQL's @parameters and
' previews the rows in a plain window. The saved report layout is not drawn (no renderer here).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.WinForms.eBook

    Public Class CLS_Report

        ''' <summary>
        ''' Runs the report and shows its rows. Parameters answer the report's questions in order; questions left
        ''' unanswered are asked in a window (prefilled with their defaults). Modo is accepted and not used.
        ''' </summary>
        Public Sub PerformReport(ByVal ReportId As Integer, ByVal Parameters As ArrayList, ByVal Modo As Integer)
            Dim bal As New CLS_ReportBAL
            Dim info As CLS_ReportInfo = bal.GetReport(ReportId)
            If info Is Nothing Then Throw New Exception(String.Format("CLS_Report.PerformReport: no existe el reporte {0}.", ReportId))
            Dim answers As New ArrayList
            If Parameters IsNot Nothing Then answers.AddRange(Parameters)
            Dim questions As List(Of CLS_ReportQuestionInfo) = bal.GetQuestions(ReportId)
            If answers.Count < questions.Count Then
                If Not AskQuestions(info, questions, answers) Then Return
            End If
            Dim rows As DataTable = GetReportData(ReportId, answers)
            ShowPreview(If(String.IsNullOrEmpty(info.Description), info.Name, info.Description), rows)
        End Sub

        ''' <summary>
        ''' The rows PerformReport previews: the report's SQLStatement run with each question's FilterName bound to the
        ''' answer in the same position (FECHA as a date, NUMERO as a number, others as text; a missing or empty answer
        ''' is the question's default).
        ''' </summary>
        Public Function GetReportData(ByVal ReportId As Integer, ByVal Parameters As ArrayList) As DataTable
            Dim bal As New CLS_ReportBAL
            Dim info As CLS_ReportInfo = bal.GetReport(ReportId)
            If info Is Nothing Then Throw New Exception(String.Format("CLS_Report.GetReportData: no existe el reporte {0}.", ReportId))
            Dim questions As List(Of CLS_ReportQuestionInfo) = bal.GetQuestions(ReportId)
            Dim values As New Dictionary(Of String, Object)
            For i As Integer = 0 To questions.Count - 1
                Dim q As CLS_ReportQuestionInfo = questions(i)
                Dim answer As Object = Nothing
                If Parameters IsNot Nothing AndAlso i < Parameters.Count Then answer = Parameters(i)
                If answer Is Nothing OrElse IsDBNull(answer) OrElse answer.ToString = "" Then answer = DefaultAnswer(q)
                values(q.FilterName) = TypedValue(q, answer)
            Next
            Return SqlHelper.ExecuteDatatable(info.SQLStatement, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, values)
        End Function

        ' The default of a question: its DefaultValue, else what its environment variable names.
        Private Shared Function DefaultAnswer(ByVal q As CLS_ReportQuestionInfo) As Object
            If Not String.IsNullOrEmpty(q.DefaultValue) Then Return q.DefaultValue
            Select Case q.EnvironmentVariable
                Case CLS_ReportQuestionInfo.eEnvironmentVariable.Usuario
                    Return LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login
                Case CLS_ReportQuestionInfo.eEnvironmentVariable.FechaActual
                    Return Date.Today
                Case CLS_ReportQuestionInfo.eEnvironmentVariable.StartOfMonth, CLS_ReportQuestionInfo.eEnvironmentVariable.PeriodoFechaInicial
                    Return New Date(Date.Today.Year, Date.Today.Month, 1)
                Case CLS_ReportQuestionInfo.eEnvironmentVariable.PeriodoFechaFinal
                    Return New Date(Date.Today.Year, Date.Today.Month, 1).AddMonths(1).AddDays(-1)
            End Select
            If String.Equals(q.FieldType, "FECHA", StringComparison.OrdinalIgnoreCase) Then Return Date.Today
            Return ""
        End Function

        Private Shared Function TypedValue(ByVal q As CLS_ReportQuestionInfo, ByVal answer As Object) As Object
            Select Case If(q.FieldType, "").ToUpperInvariant
                Case "FECHA"
                    If TypeOf answer Is Date Then Return CDate(answer).Date
                    Dim d As Date
                    If Date.TryParse(answer.ToString, d) Then Return d.Date
                    Return DBNull.Value
                Case "NUMERO"
                    Dim n As Decimal
                    If Decimal.TryParse(answer.ToString, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, n) Then Return n
                    If Decimal.TryParse(answer.ToString, n) Then Return n
                    Return DBNull.Value
                Case Else
                    Return answer.ToString
            End Select
        End Function

        ' Asks the questions that have no answer yet; False when the user cancels.
        Private Shared Function AskQuestions(ByVal info As CLS_ReportInfo, ByVal questions As List(Of CLS_ReportQuestionInfo), ByVal answers As ArrayList) As Boolean
            Using frm As New Form With {.Text = If(String.IsNullOrEmpty(info.Description), info.Name, info.Description),
                                        .StartPosition = FormStartPosition.CenterScreen, .FormBorderStyle = FormBorderStyle.FixedDialog,
                                        .MinimizeBox = False, .MaximizeBox = False, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
                Dim table As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True, .Dock = DockStyle.Fill, .Padding = New Padding(8)}
                Dim inputs As New List(Of Control)
                For i As Integer = answers.Count To questions.Count - 1
                    Dim q As CLS_ReportQuestionInfo = questions(i)
                    Dim def As Object = DefaultAnswer(q)
                    Dim input As Control
                    If String.Equals(q.FieldType, "FECHA", StringComparison.OrdinalIgnoreCase) Then
                        Dim picker As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Width = 200}
                        Dim d As Date
                        If TypeOf def Is Date Then
                            picker.Value = CDate(def)
                        ElseIf Date.TryParse(def.ToString, d) Then
                            picker.Value = d
                        End If
                        input = picker
                    Else
                        input = New TextBox With {.Text = def.ToString, .Width = 200}
                    End If
                    input.Enabled = Not q.SoloLectura
                    table.Controls.Add(New Label With {.Text = q.FilterPrompt & If(q.Obligatorio, " *", ""), .AutoSize = True, .Anchor = AnchorStyles.Left})
                    table.Controls.Add(input)
                    inputs.Add(input)
                Next
                Dim ok As New Button With {.Text = "Aceptar", .DialogResult = DialogResult.OK}
                Dim cancel As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}
                table.Controls.Add(ok)
                table.Controls.Add(cancel)
                frm.Controls.Add(table)
                frm.AcceptButton = ok
                frm.CancelButton = cancel
                If frm.ShowDialog() <> DialogResult.OK Then Return False
                For Each input As Control In inputs
                    If TypeOf input Is DateTimePicker Then
                        answers.Add(CType(input, DateTimePicker).Value.Date)
                    Else
                        answers.Add(input.Text)
                    End If
                Next
                Return True
            End Using
        End Function

        Private Shared Sub ShowPreview(ByVal Title As String, ByVal Rows As DataTable)
            Using frm As New Form With {.Text = Title, .StartPosition = FormStartPosition.CenterScreen, .Size = New Size(900, 560), .KeyPreview = True}
                AddHandler frm.KeyDown, Sub(s, e)
                                            If e.KeyCode = Keys.Escape Then frm.Close()
                                        End Sub
                Dim grid As New DataGridView With {
                    .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
                    .DataSource = Rows, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells}
                Dim status As New StatusStrip
                status.Items.Add(New ToolStripStatusLabel(String.Format("{0} registro(s)", Rows.Rows.Count)))
                frm.Controls.Add(grid)
                frm.Controls.Add(status)
                frm.ShowDialog()
            End Using
        End Sub

    End Class

End Namespace

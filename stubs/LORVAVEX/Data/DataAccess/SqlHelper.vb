' Stand-in for LORVAVEX.PROCNASA.DataAccess (SqlHelper, CLS_CHKConnections, SQL.SQLDisconectedSchema) of the maker's
' framework (not available here): hands the module's SQL to MariaDB through MySqlConnector, only the members the project calls.
Imports System.Text.RegularExpressions
Imports MySqlConnector

Namespace LORVAVEX.PROCNASA.DataAccess

    ''' <summary>
    ''' Runs SQL on MariaDB. Every new connection gets the session sql_mode 'MSSQL,NO_BACKSLASH_ESCAPES', and the
    ''' T-SQL forms the module sends are rewritten in one place (RewriteTSql). While CHKConnections holds an open
    ''' connection to the same database, every call runs on that connection and its transaction.
    ''' </summary>
    Public Class SqlHelper

        Private Const SessionSqlMode As String = "MSSQL,NO_BACKSLASH_ESCAPES"
        Private Const DefaultTimeout As Integer = 600

        Public Shared Property CHKConnections As CLS_CHKConnections

#Region "T-SQL rewrite list"

        Private Shared ReadOnly DropGuard As New Regex(
            "IF\s+EXISTS\s*\(\s*SELECT\s+\*\s+FROM\s+sys\.\w+\s+WHERE\s+object_id\s*=\s*OBJECT_ID\s*\(\s*N?'(?:\[?dbo\]?\.)?\[?(?<name>[\w]+)\]?'\s*\)[^()]*(?:\([^()]*\))?[^()]*\)\s*DROP\s+(?<kind>PROCEDURE|TRIGGER|VIEW|FUNCTION|TABLE)\s+(?:\[?dbo\]?\.)?\[?[\w]+\]?",
            RegexOptions.IgnoreCase)
        Private Shared ReadOnly DboPrefix As New Regex("(\[dbo\]|\bdbo)\s*\.\s*", RegexOptions.IgnoreCase)
        Private Shared ReadOnly ExecCall As New Regex("^\s*EXEC(UTE)?\s+(?<name>[\w\[\]\.]+)(?<args>[^;]*?)\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private Shared ReadOnly RowCount As New Regex("@@ROWCOUNT", RegexOptions.IgnoreCase)
        Private Shared ReadOnly GetDateFn As New Regex("\bGETDATE\s*\(\s*\)", RegexOptions.IgnoreCase)
        Private Shared ReadOnly SelectTop As New Regex("\bSELECT\s+TOP\s*(\(\s*(?<n>\d+)\s*\)|(?<n>\d+))\s*", RegexOptions.IgnoreCase)

        ''' <summary>
        ''' The short list of T-SQL forms the given code sends, turned into MariaDB:
        ''' IF EXISTS (SELECT * FROM sys.objects|sys.triggers WHERE object_id = OBJECT_ID(N'[dbo].[x]') ...) DROP PROCEDURE|TRIGGER [dbo].[x]
        ''' -> DROP PROCEDURE|TRIGGER IF EXISTS x; [dbo]. / dbo. prefixes dropped; EXEC name a,b -> CALL name(a,b);
        ''' @@RowCount -> ROW_COUNT(); SELECT TOP(n) ... -> SELECT ... LIMIT n; GETDATE() -> NOW().
        ''' Whole CREATE PROCEDURE / CREATE TRIGGER texts are sent as they are.
        ''' </summary>
        Friend Shared Function RewriteTSql(ByVal Sql As String) As String
            If String.IsNullOrEmpty(Sql) Then Return Sql
            Dim s As String = DropGuard.Replace(Sql, Function(m) String.Format("DROP {0} IF EXISTS {1}", m.Groups("kind").Value.ToUpper, m.Groups("name").Value))
            s = DboPrefix.Replace(s, "")
            If Regex.IsMatch(s, "^\s*CREATE\s", RegexOptions.IgnoreCase) Then Return s
            Dim ex As Match = ExecCall.Match(s)
            If ex.Success Then
                s = String.Format("CALL {0}({1})", ex.Groups("name").Value.Replace("[", "").Replace("]", ""), ex.Groups("args").Value.Trim)
            End If
            s = RowCount.Replace(s, "ROW_COUNT()")
            s = GetDateFn.Replace(s, "NOW()")
            s = RewriteTop(s)
            Return s
        End Function

        ' SELECT TOP(n) ... becomes SELECT ... LIMIT n, the LIMIT going at the end of that SELECT (before the
        ' parenthesis that closes a sub-query, a ';' or the end of the text).
        Private Shared Function RewriteTop(ByVal s As String) As String
            Dim m As Match = SelectTop.Match(s)
            While m.Success
                Dim n As String = m.Groups("n").Value
                Dim head As String = s.Substring(0, m.Index) & "SELECT "
                Dim rest As String = s.Substring(m.Index + m.Length)
                Dim depth As Integer = 0, i As Integer = 0, inStr As Boolean = False
                While i < rest.Length
                    Dim c As Char = rest(i)
                    If c = "'"c Then
                        inStr = Not inStr
                    ElseIf Not inStr Then
                        If c = "("c Then
                            depth += 1
                        ElseIf c = ")"c Then
                            If depth = 0 Then Exit While
                            depth -= 1
                        ElseIf c = ";"c AndAlso depth = 0 Then
                            Exit While
                        End If
                    End If
                    i += 1
                End While
                s = head & rest.Substring(0, i).TrimEnd() & " LIMIT " & n & If(i < rest.Length, rest.Substring(i), "")
                m = SelectTop.Match(s)
            End While
            Return s
        End Function

#End Region

#Region "Connections"

        ''' <summary>
        ''' Builds the MySqlConnector connection string from a setting's value: multi-statement batches, user
        ''' variables allowed, strings escaped for NO_BACKSLASH_ESCAPES, booleans read back as Boolean.
        ''' </summary>
        Friend Shared Function NormalizeConnectionString(ByVal ConnString As String) As String
            Dim b As New MySqlConnectionStringBuilder(ConnString)
            b.AllowUserVariables = True
            b.NoBackslashEscapes = True
            b.TreatTinyAsBoolean = True
            b.AllowZeroDateTime = False
            b.ConvertZeroDateTime = True
            b.CharacterSet = "utf8mb4"
            Return b.ConnectionString
        End Function

        Friend Shared Function SameDatabase(ByVal a As String, ByVal b As String) As Boolean
            Try
                Dim x As New MySqlConnectionStringBuilder(a), y As New MySqlConnectionStringBuilder(b)
                Return String.Equals(x.Server, y.Server, StringComparison.OrdinalIgnoreCase) AndAlso x.Port = y.Port AndAlso
                       String.Equals(x.Database, y.Database, StringComparison.OrdinalIgnoreCase) AndAlso
                       String.Equals(x.UserID, y.UserID, StringComparison.OrdinalIgnoreCase)
            Catch
                Return False
            End Try
        End Function

        Friend Shared Function OpenConnection(ByVal ConnString As String) As MySqlConnection
            Dim cn As New MySqlConnection(NormalizeConnectionString(ConnString))
            cn.Open()
            Using cmd As New MySqlCommand("SET SESSION sql_mode = '" & SessionSqlMode & "'", cn)
                cmd.ExecuteNonQuery()
            End Using
            Return cn
        End Function

        ' Runs work on the CHK connection and transaction when they are open on the same database, otherwise on a
        ' connection of its own that is closed afterwards.
        Private Shared Function Run(Of T)(ByVal ConnString As String, ByVal work As Func(Of MySqlConnection, MySqlTransaction, T)) As T
            For Each s As CLS_CHKConnections In New CLS_CHKConnections() {Ambient, CHKConnections}
                If s IsNot Nothing AndAlso s.IsOpen AndAlso SameDatabase(s.ConnectionString, ConnString) Then Return work(s.Connection, s.Transaction)
            Next
            Using cn As MySqlConnection = OpenConnection(ConnString)
                Return work(cn, Nothing)
            End Using
        End Function

        <ThreadStatic> Private Shared Ambient As CLS_CHKConnections

        ''' <summary>
        ''' Runs several statements of the stand-in as one unit: on the CHK transaction when one is open on that
        ''' database, otherwise on a connection and transaction of their own, committed at the end.
        ''' </summary>
        Friend Shared Function Atomic(Of T)(ByVal ConnString As String, ByVal work As Func(Of T)) As T
            For Each s As CLS_CHKConnections In New CLS_CHKConnections() {Ambient, CHKConnections}
                If s IsNot Nothing AndAlso s.IsOpen AndAlso SameDatabase(s.ConnectionString, ConnString) Then Return work()
            Next
            Dim own As New CLS_CHKConnections With {.ConnectionString = ConnString}
            own.Connection = OpenConnection(ConnString)
            own.Transaction = own.Connection.BeginTransaction()
            Ambient = own
            Try
                Dim result As T = work()
                Ambient = Nothing
                own.CloseWithCommit()
                Return result
            Catch
                Ambient = Nothing
                own.CloseWithRollBack()
                Throw
            End Try
        End Function

        Private Shared Function NewCommand(ByVal Sql As String, ByVal cn As MySqlConnection, ByVal tx As MySqlTransaction, ByVal Timeout As Integer) As MySqlCommand
            Dim cmd As New MySqlCommand(RewriteTSql(Sql), cn, tx)
            cmd.CommandTimeout = Timeout
            Return cmd
        End Function

        ''' <summary>
        ''' Reads the first result set that has columns into a plain DataTable (no keys or constraints). Duplicate
        ''' column names get a number; BIT columns become Boolean.
        ''' </summary>
        Friend Shared Function ReadTable(ByVal cmd As MySqlCommand) As DataTable
            Dim dt As New DataTable
            Using rd As MySqlDataReader = cmd.ExecuteReader()
                Do While rd.FieldCount = 0
                    If Not rd.NextResult() Then Return dt
                Loop
                Dim isBit(rd.FieldCount - 1) As Boolean
                For i As Integer = 0 To rd.FieldCount - 1
                    Dim name As String = rd.GetName(i)
                    If String.IsNullOrEmpty(name) Then name = "Column" & (i + 1).ToString
                    Dim unique As String = name, k As Integer = 1
                    While dt.Columns.Contains(unique)
                        unique = name & k.ToString
                        k += 1
                    End While
                    Dim t As Type = rd.GetFieldType(i)
                    isBit(i) = String.Equals(rd.GetDataTypeName(i), "BIT", StringComparison.OrdinalIgnoreCase) AndAlso t IsNot GetType(Boolean)
                    dt.Columns.Add(unique, If(isBit(i), GetType(Boolean), t))
                Next
                Dim values(rd.FieldCount - 1) As Object
                While rd.Read()
                    rd.GetValues(values)
                    For i As Integer = 0 To values.Length - 1
                        If isBit(i) AndAlso Not IsDBNull(values(i)) Then values(i) = Convert.ToUInt64(values(i)) <> 0UL
                    Next
                    dt.Rows.Add(values)
                End While
                ' The rest of the batch still runs (and raises its errors) before the reader closes.
                While rd.NextResult()
                End While
            End Using
            dt.AcceptChanges()
            Return dt
        End Function

#End Region

#Region "Called members"

        Public Shared Function ExecuteDatatable(ByVal Sql As String, ByVal ConnString As String) As DataTable
            Return ExecuteDatatable(Sql, ConnString, DefaultTimeout)
        End Function

        Public Shared Function ExecuteDatatable(ByVal Sql As String, ByVal ConnString As String, ByVal Timeout As Integer) As DataTable
            Return Run(ConnString, Function(cn, tx)
                                       Using cmd As MySqlCommand = NewCommand(Sql, cn, tx, Timeout)
                                           Return ReadTable(cmd)
                                       End Using
                                   End Function)
        End Function

        Public Shared Function ExecuteNonQuery(ByVal Sql As String, ByVal ConnString As String) As Integer
            Return ExecuteNonQuery(Sql, ConnString, DefaultTimeout)
        End Function

        Public Shared Function ExecuteNonQuery(ByVal Sql As String, ByVal ConnString As String, ByVal Timeout As Integer) As Integer
            Return Run(ConnString, Function(cn, tx)
                                       Using cmd As MySqlCommand = NewCommand(Sql, cn, tx, Timeout)
                                           Return cmd.ExecuteNonQuery()
                                       End Using
                                   End Function)
        End Function

        Public Shared Function ExecuteScalar(ByVal Sql As String, ByVal ConnString As String) As Object
            Return ExecuteScalar(Sql, ConnString, DefaultTimeout)
        End Function

        Public Shared Function ExecuteScalar(ByVal Sql As String, ByVal ConnString As String, ByVal Timeout As Integer) As Object
            Dim dt As DataTable = ExecuteDatatable(Sql, ConnString, Timeout)
            If dt.Columns.Count = 0 OrElse dt.Rows.Count = 0 Then Return Nothing
            Return dt.Rows(0)(0)
        End Function

        ''' <summary>
        ''' Calls a stored procedure by name; the Hashtable's keys are its @parameters (matched by name by MySqlConnector).
        ''' </summary>
        Public Shared Function GetTableFromStoredProcedure(ByVal ProcedureName As String, ByVal Parameters As Hashtable, ByVal ConnString As String) As DataTable
            Return Run(ConnString, Function(cn, tx)
                                       Using cmd As New MySqlCommand(DboPrefix.Replace(ProcedureName, "").Replace("[", "").Replace("]", ""), cn, tx)
                                           cmd.CommandType = CommandType.StoredProcedure
                                           cmd.CommandTimeout = DefaultTimeout
                                           If Parameters IsNot Nothing Then
                                               For Each key As Object In Parameters.Keys
                                                   Dim name As String = CStr(key)
                                                   If Not name.StartsWith("@") Then name = "@" & name
                                                   cmd.Parameters.AddWithValue(name, If(Parameters(key), DBNull.Value))
                                               Next
                                           End If
                                           Return ReadTable(cmd)
                                       End Using
                                   End Function)
        End Function

        ''' <summary>Connection string of a project's database (a MariaDB database on this machine).</summary>
        Public Shared Function BuildSQLConnectionString(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As String
            Dim b As New MySqlConnectionStringBuilder()
            Dim host As String = If(Server, "").Trim
            Dim port As UInteger = 3306
            ' "host,port" (SQL Server style) or "host:port"
            Dim sep As Integer = host.IndexOfAny(New Char() {","c, ":"c})
            If sep > 0 Then
                UInteger.TryParse(host.Substring(sep + 1), port)
                host = host.Substring(0, sep)
            End If
            b.Server = host
            b.Port = port
            b.UserID = User
            b.Password = Password
            b.Database = Database
            Return b.ConnectionString
        End Function

#End Region

#Region "Parameterised forms for the stand-in's own SQL (values never go into the text)"

        Public Shared Function ExecuteDatatable(ByVal Sql As String, ByVal ConnString As String, ByVal Parameters As IDictionary(Of String, Object)) As DataTable
            Return Run(ConnString, Function(cn, tx)
                                       Using cmd As MySqlCommand = NewCommand(Sql, cn, tx, DefaultTimeout)
                                           AddParameters(cmd, Parameters)
                                           Return ReadTable(cmd)
                                       End Using
                                   End Function)
        End Function

        Public Shared Function ExecuteNonQuery(ByVal Sql As String, ByVal ConnString As String, ByVal Parameters As IDictionary(Of String, Object)) As Integer
            Return Run(ConnString, Function(cn, tx)
                                       Using cmd As MySqlCommand = NewCommand(Sql, cn, tx, DefaultTimeout)
                                           AddParameters(cmd, Parameters)
                                           Return cmd.ExecuteNonQuery()
                                       End Using
                                   End Function)
        End Function

        Public Shared Function ExecuteScalar(ByVal Sql As String, ByVal ConnString As String, ByVal Parameters As IDictionary(Of String, Object)) As Object
            Dim dt As DataTable = ExecuteDatatable(Sql, ConnString, Parameters)
            If dt.Columns.Count = 0 OrElse dt.Rows.Count = 0 Then Return Nothing
            Return dt.Rows(0)(0)
        End Function

        Private Shared Sub AddParameters(ByVal cmd As MySqlCommand, ByVal Parameters As IDictionary(Of String, Object))
            If Parameters Is Nothing Then Return
            For Each p As KeyValuePair(Of String, Object) In Parameters
                Dim name As String = If(p.Key.StartsWith("@"), p.Key, "@" & p.Key)
                cmd.Parameters.AddWithValue(name, If(p.Value, DBNull.Value))
            Next
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' One connection and one transaction for a whole CHK run. While SqlHelper.CHKConnections points to an open
    ''' instance, SqlHelper runs every statement for the same database on it. (MariaDB commits DDL implicitly.)
    ''' </summary>
    Public Class CLS_CHKConnections

        Public Property ConnectionString As String
        Public Property Connection As MySqlConnection
        Public Property Transaction As MySqlTransaction

        Friend ReadOnly Property IsOpen As Boolean
            Get
                Return Connection IsNot Nothing AndAlso Transaction IsNot Nothing AndAlso Connection.State = ConnectionState.Open
            End Get
        End Property

        Public Sub StartConnectionsAndTransactions()
            ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            Connection = SqlHelper.OpenConnection(ConnectionString)
            Transaction = Connection.BeginTransaction()
        End Sub

        Public Sub CloseWithCommit()
            Try
                If Transaction IsNot Nothing Then Transaction.Commit()
            Finally
                Close()
            End Try
        End Sub

        Public Sub CloseWithRollBack()
            Try
                If Transaction IsNot Nothing AndAlso Connection IsNot Nothing AndAlso Connection.State = ConnectionState.Open Then Transaction.Rollback()
            Finally
                Close()
            End Try
        End Sub

        Private Sub Close()
            If Transaction IsNot Nothing Then Transaction.Dispose()
            Transaction = Nothing
            If Connection IsNot Nothing Then Connection.Dispose()
            Connection = Nothing
            If SqlHelper.CHKConnections Is Me Then SqlHelper.CHKConnections = Nothing
        End Sub

    End Class

End Namespace

Namespace LORVAVEX.PROCNASA.DataAccess.SQL

    ''' <summary>Disconnected read of a query into a DataTable (same engine as SqlHelper).</summary>
    Public Class SQLDisconectedSchema
        Public Shared Function ExecuteDatatable(ByVal Sql As String, ByVal ConnString As String) As DataTable
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Sql, ConnString)
        End Function
    End Class

End Namespace

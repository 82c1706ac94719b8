' Stand-in for the book engine inside LORVAVEX.MINETRA.CoreFoundation.eBook of the maker's framework (not available
' here): the framework's registration tables and the physical book tables on MariaDB (see /work/notes/schema.md).
Imports System.Globalization
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

    ''' <summary>A registered book: its Id (dbconf_bloq.cve_bloq) and table names (dbmaestra).</summary>
    Friend Class BookRegistration
        Public Id As Integer
        Public Name As String
        Public HeaderTable As String
        Public DetailTable As String
    End Class

    ''' <summary>
    ''' The engine behind Functions, CLS_Book, CLS_BookDataset and CLS_AssemblyStructure. Every statement goes
    ''' through SqlHelper (so it joins the CHK transaction) and every value goes as a parameter.
    ''' </summary>
    Friend Module BookEngine

        Friend ReadOnly KeyColumns As String() = {"CVE_ENC", "num_doc", "idDet"}

        Private ReadOnly RegistryDdl As String() = {
            "CREATE TABLE IF NOT EXISTS dbconf_bloq (cve_bloq INT NOT NULL AUTO_INCREMENT PRIMARY KEY, des_bloq VARCHAR(100) NOT NULL, " &
                "descripcion VARCHAR(255) NULL, estatus CHAR(1) NOT NULL DEFAULT 'A', fol_init INT NOT NULL DEFAULT 1, fol_act INT NOT NULL DEFAULT 1, " &
                "modulo VARCHAR(50) NULL, is_for_module BOOLEAN NOT NULL DEFAULT 0, template_id INT NOT NULL DEFAULT 0, last_user VARCHAR(50) NULL, " &
                "mandatory_process VARCHAR(255) NULL, mandatory_parameters VARCHAR(255) NULL, report1 VARCHAR(100) NULL, UNIQUE KEY ux_dbconf_bloq_des (des_bloq))",
            "CREATE TABLE IF NOT EXISTS dbmaestra (cve_bloq INT NOT NULL PRIMARY KEY, tab_enc VARCHAR(100) NOT NULL, tab_det VARCHAR(100) NULL)",
            "CREATE TABLE IF NOT EXISTS dbsatellites (id INT NOT NULL AUTO_INCREMENT PRIMARY KEY, programcode VARCHAR(50) NOT NULL, " &
                "description VARCHAR(255) NULL, url VARCHAR(255) NULL, installed DATETIME NULL)",
            "CREATE TABLE IF NOT EXISTS dbtemplates (id INT NOT NULL AUTO_INCREMENT PRIMARY KEY, name VARCHAR(255) NOT NULL, description VARCHAR(255) NULL, " &
                "book_id INT NOT NULL DEFAULT 0, parent_template INT NOT NULL DEFAULT 0, version VARCHAR(20) NULL, KEY ix_dbtemplates_name (name))",
            "CREATE TABLE IF NOT EXISTS dbtemplate_fields (id INT NOT NULL AUTO_INCREMENT PRIMARY KEY, template_id INT NOT NULL, fieldname VARCHAR(100) NOT NULL, " &
                "sectiontype CHAR(1) NOT NULL DEFAULT 'E', fieldtype VARCHAR(20) NULL, description VARCHAR(255) NULL, length INT NOT NULL DEFAULT 0, " &
                "width INT NOT NULL DEFAULT 0, coord_x INT NOT NULL DEFAULT 0, coord_y INT NOT NULL DEFAULT 0, tabindex INT NOT NULL DEFAULT 0, " &
                "basefield INT NOT NULL DEFAULT 0, letter VARCHAR(10) NULL, hide BOOLEAN NOT NULL DEFAULT 0, read_only BOOLEAN NOT NULL DEFAULT 0, " &
                "ismandatory BOOLEAN NOT NULL DEFAULT 0, is_unique BOOLEAN NOT NULL DEFAULT 0, defaultvalue VARCHAR(255) NULL, helpid INT NOT NULL DEFAULT 0, " &
                "bindingfield VARCHAR(100) NULL, bindingtable INT NOT NULL DEFAULT 0, iskeyfield BOOLEAN NOT NULL DEFAULT 0, specialvalidation VARCHAR(255) NULL, " &
                "specialfunction VARCHAR(255) NULL, automaticspecialfunction BOOLEAN NOT NULL DEFAULT 0, formula VARCHAR(255) NULL, " &
                "calculationorder INT NOT NULL DEFAULT 0, istotalizable BOOLEAN NOT NULL DEFAULT 0, definitive BOOLEAN NOT NULL DEFAULT 0, " &
                "actualizachecka BOOLEAN NOT NULL DEFAULT 0, KEY ix_dbtemplate_fields_tpl (template_id))"}

        Private ReadOnly RegistryReady As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly ColumnCache As New Dictionary(Of String, Dictionary(Of String, Type))(StringComparer.OrdinalIgnoreCase)

        Friend Function P(ParamArray pairs() As Object) As Dictionary(Of String, Object)
            Dim d As New Dictionary(Of String, Object)
            For i As Integer = 0 To pairs.Length - 2 Step 2
                d(CStr(pairs(i))) = If(pairs(i + 1), DBNull.Value)
            Next
            Return d
        End Function

        Friend Function DefaultConn(ByVal ConnString As String) As String
            Return If(String.IsNullOrEmpty(ConnString), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, ConnString)
        End Function

        ''' <summary>Creates the framework's registration tables on that database once per process.</summary>
        Friend Sub EnsureRegistry(ByVal ConnString As String)
            SyncLock RegistryReady
                If RegistryReady.Contains(ConnString) Then Return
            End SyncLock
            For Each ddl As String In RegistryDdl
                SqlHelper.ExecuteNonQuery(ddl, ConnString)
            Next
            SyncLock RegistryReady
                RegistryReady.Add(ConnString)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Runs a read or write of the registration tables; when they are gone (database dropped and made again while
        ''' the process runs) they are created again and the work is retried once.
        ''' </summary>
        Friend Function WithRegistry(Of T)(ByVal ConnString As String, ByVal work As Func(Of T)) As T
            EnsureRegistry(ConnString)
            Try
                Return work()
            Catch ex As MySqlConnector.MySqlException When ex.Number = 1146
                ForgetRegistry(ConnString)
                EnsureRegistry(ConnString)
                Return work()
            End Try
        End Function

        Friend Sub ForgetRegistry(ByVal ConnString As String)
            SyncLock RegistryReady
                RegistryReady.Remove(ConnString)
            End SyncLock
        End Sub

        Friend Sub ForgetColumns(ByVal ConnString As String, ByVal Table As String)
            SyncLock ColumnCache
                ColumnCache.Remove(ConnString & "|" & Table)
            End SyncLock
        End Sub

        ''' <summary>Columns of a table and the .NET type each reads back as.</summary>
        Friend Function GetColumns(ByVal ConnString As String, ByVal Table As String) As Dictionary(Of String, Type)
            Dim key As String = ConnString & "|" & Table
            SyncLock ColumnCache
                If ColumnCache.ContainsKey(key) Then Return ColumnCache(key)
            End SyncLock
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} LIMIT 0", Quote(Table)), ConnString)
            Dim cols As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)
            For Each c As DataColumn In dt.Columns
                cols(c.ColumnName) = c.DataType
            Next
            SyncLock ColumnCache
                ColumnCache(key) = cols
            End SyncLock
            Return cols
        End Function

        Friend Function Quote(ByVal Identifier As String) As String
            Return "`" & Identifier.Replace("`", "") & "`"
        End Function

        ''' <summary>The book registered under that name (case-insensitive), or Nothing.</summary>
        Friend Function FindBook(ByVal BookName As String, ByVal ConnString As String) As BookRegistration
            Dim cs As String = DefaultConn(ConnString)
            Return WithRegistry(cs, Function() ToRegistration(SqlHelper.ExecuteDatatable(
                "SELECT b.cve_bloq, b.des_bloq, m.tab_enc, m.tab_det FROM dbconf_bloq b INNER JOIN dbmaestra m ON m.cve_bloq = b.cve_bloq WHERE b.des_bloq = @name",
                cs, P("@name", If(BookName, "").Trim))))
        End Function

        Friend Function FindBook(ByVal BookId As Integer, ByVal ConnString As String) As BookRegistration
            Dim cs As String = DefaultConn(ConnString)
            Return WithRegistry(cs, Function() ToRegistration(SqlHelper.ExecuteDatatable(
                "SELECT b.cve_bloq, b.des_bloq, m.tab_enc, m.tab_det FROM dbconf_bloq b INNER JOIN dbmaestra m ON m.cve_bloq = b.cve_bloq WHERE b.cve_bloq = @id",
                cs, P("@id", BookId))))
        End Function

        Private Function ToRegistration(ByVal dt As DataTable) As BookRegistration
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Dim r As DataRow = dt.Rows(0)
            Return New BookRegistration With {.Id = CInt(r("cve_bloq")), .Name = CStr(r("des_bloq")),
                .HeaderTable = CStr(r("tab_enc")), .DetailTable = If(IsDBNull(r("tab_det")), "", CStr(r("tab_det")))}
        End Function

        Friend Function RequireBook(ByVal BookName As String, ByVal ConnString As String) As BookRegistration
            Dim b As BookRegistration = FindBook(BookName, ConnString)
            If b Is Nothing Then Throw New Exception(String.Format("El book {0} no existe.", BookName))
            Return b
        End Function

#Region "Table creation"

        ''' <summary>Column DDL for a template field type (schema.md): TEXTO/CLAVE VARCHAR, NUMERO DECIMAL, FECHA DATETIME, SINO BOOLEAN.</summary>
        Friend Function ColumnDefinition(ByVal FieldType As String, ByVal Length As Integer, ByVal DefaultValue As String) As String
            Dim dv As String = If(DefaultValue, "").Trim
            Select Case If(FieldType, "").Trim.ToUpperInvariant
                Case "NUMERO", "NUMERIC", "NUMERICO", "NUMBER", "DECIMAL", "ENTERO", "INTEGER"
                    Dim d As Decimal = 0
                    Decimal.TryParse(dv, NumberStyles.Any, CultureInfo.InvariantCulture, d)
                    Return "DECIMAL(18,6) NULL DEFAULT " & d.ToString(CultureInfo.InvariantCulture)
                Case "FECHA", "DATE", "DATETIME"
                    Return "DATETIME NULL"
                Case "SINO", "BOOLEAN", "LOGIC", "CHECKBOX"
                    Dim b As Boolean = dv = "1" OrElse dv = "-1" OrElse dv.Equals("True", StringComparison.OrdinalIgnoreCase) OrElse dv.Equals("S", StringComparison.OrdinalIgnoreCase)
                    Return "BOOLEAN NULL DEFAULT " & If(b, "1", "0")
                Case Else
                    Dim len As Integer = Math.Max(Length, 255)
                    If len > 4000 Then Return "TEXT NULL"
                    Return String.Format("VARCHAR({0}) NULL{1}", len, If(dv.Length > 0, " DEFAULT '" & dv.Replace("'", "''") & "'", ""))
            End Select
        End Function

        ''' <summary>Creates the table when missing, otherwise adds the columns it lacks (never drops or retypes).</summary>
        Friend Sub EnsureTable(ByVal ConnString As String, ByVal Table As String, ByVal IsDetail As Boolean, ByVal Columns As List(Of KeyValuePair(Of String, String)))
            Dim exists As Boolean = CInt(SqlHelper.ExecuteScalar(
                "SELECT COUNT(*) FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() AND LOWER(TABLE_NAME) = LOWER(@t)", ConnString, P("@t", Table))) > 0
            If Not exists Then
                Dim sb As New StringBuilder
                sb.AppendFormat("CREATE TABLE {0} (", Quote(Table))
                If IsDetail Then
                    sb.Append("idDet INT NOT NULL AUTO_INCREMENT PRIMARY KEY, CVE_ENC INT NOT NULL DEFAULT 0, num_doc INT NOT NULL DEFAULT 0")
                Else
                    sb.Append("CVE_ENC INT NOT NULL AUTO_INCREMENT PRIMARY KEY, num_doc INT NOT NULL DEFAULT 0")
                End If
                For Each c As KeyValuePair(Of String, String) In Columns
                    sb.AppendFormat(", {0} {1}", Quote(c.Key), c.Value)
                Next
                If IsDetail Then sb.Append(", KEY ix_cve_enc (CVE_ENC)")
                sb.Append(", KEY ix_num_doc (num_doc))")
                SqlHelper.ExecuteNonQuery(sb.ToString, ConnString)
            Else
                Dim have As Dictionary(Of String, Type) = GetColumnsFresh(ConnString, Table)
                For Each c As KeyValuePair(Of String, String) In Columns
                    If Not have.ContainsKey(c.Key) Then
                        SqlHelper.ExecuteNonQuery(String.Format("ALTER TABLE {0} ADD COLUMN {1} {2}", Quote(Table), Quote(c.Key), c.Value), ConnString)
                    End If
                Next
            End If
            ForgetColumns(ConnString, Table)
        End Sub

        Private Function GetColumnsFresh(ByVal ConnString As String, ByVal Table As String) As Dictionary(Of String, Type)
            ForgetColumns(ConnString, Table)
            Return GetColumns(ConnString, Table)
        End Function

#End Region

#Region "Values"

        ''' <summary>Converts a caller's value to what the column holds (schema.md); DBNull for "no value".</summary>
        Friend Function ToColumnValue(ByVal Value As Object, ByVal ColumnType As Type) As Object
            If Value Is Nothing OrElse IsDBNull(Value) Then Return DBNull.Value
            If ColumnType Is GetType(String) Then
                If TypeOf Value Is Date Then Return CDate(Value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                Return Convert.ToString(Value, CultureInfo.InvariantCulture)
            End If
            If ColumnType Is GetType(Boolean) Then
                If TypeOf Value Is Boolean Then Return Value
                Dim s As String = Convert.ToString(Value, CultureInfo.InvariantCulture).Trim
                If s.Length = 0 Then Return DBNull.Value
                Select Case s.ToUpperInvariant
                    Case "TRUE", "S", "SI", "SÍ", "Y", "YES", "VERDADERO" : Return True
                    Case "FALSE", "N", "NO", "FALSO" : Return False
                End Select
                Dim d As Double
                If Double.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, d) Then Return d <> 0
                Return False
            End If
            If ColumnType Is GetType(Date) OrElse ColumnType Is GetType(DateTimeOffset) Then
                Dim dt As Date
                If TypeOf Value Is Date Then
                    dt = CDate(Value)
                Else
                    Dim s As String = Convert.ToString(Value, CultureInfo.InvariantCulture).Trim
                    If s.Length = 0 Then Return DBNull.Value
                    If Not Date.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, dt) AndAlso Not Date.TryParse(s, dt) Then Return DBNull.Value
                End If
                If dt.Year < 1000 Then Return DBNull.Value
                Return dt
            End If
            ' numbers
            If TypeOf Value Is Boolean Then Return If(CBool(Value), 1, 0)
            If TypeOf Value Is Date Then Return DBNull.Value
            Dim num As Decimal
            If TypeOf Value Is String Then
                Dim s As String = CStr(Value).Trim
                If s.Length = 0 Then Return 0D
                If Not Decimal.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, num) AndAlso Not Decimal.TryParse(s, NumberStyles.Any, CultureInfo.CurrentCulture, num) Then
                    Throw New Exception(String.Format("El valor '{0}' no es numérico.", s))
                End If
            Else
                num = Convert.ToDecimal(Value, CultureInfo.InvariantCulture)
            End If
            If ColumnType Is GetType(Integer) OrElse ColumnType Is GetType(Long) OrElse ColumnType Is GetType(Short) OrElse ColumnType Is GetType(SByte) OrElse
               ColumnType Is GetType(UInteger) OrElse ColumnType Is GetType(ULong) Then Return CLng(Math.Round(num))
            Return num
        End Function

        Private Function IsKey(ByVal Name As String) As Boolean
            For Each k As String In KeyColumns
                If String.Equals(k, Name, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        ''' <summary>Column name and value pairs of a field list, keys left out, each checked against the table.</summary>
        Friend Function ColumnValues(ByVal ConnString As String, ByVal Table As String, ByVal Fields As IEnumerable(Of KeyValuePair(Of String, Object))) As List(Of KeyValuePair(Of String, Object))
            Dim cols As Dictionary(Of String, Type) = GetColumns(ConnString, Table)
            Dim result As New List(Of KeyValuePair(Of String, Object))
            Dim seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            If Fields Is Nothing Then Return result
            For Each f As KeyValuePair(Of String, Object) In Fields
                Dim name As String = If(f.Key, "").Trim
                If name.Length = 0 OrElse IsKey(name) Then Continue For
                If Not cols.ContainsKey(name) Then Throw New Exception(String.Format("La columna {0} no existe en {1}.", name, Table))
                If Not seen.Add(name) Then result.RemoveAll(Function(x) String.Equals(x.Key, name, StringComparison.OrdinalIgnoreCase))
                result.Add(New KeyValuePair(Of String, Object)(name, ToColumnValue(f.Value, cols(name))))
            Next
            Return result
        End Function

#End Region

#Region "Rows"

        ''' <summary>Next document number of the book (dbconf_bloq.fol_act, then advanced by one).</summary>
        Friend Function NextFolio(ByVal ConnString As String, ByVal BookId As Integer) As Integer
            Dim v As Object = SqlHelper.ExecuteScalar(
                "UPDATE dbconf_bloq SET fol_act = LAST_INSERT_ID(fol_act) + 1 WHERE cve_bloq = @id; SELECT LAST_INSERT_ID();", ConnString, P("@id", BookId))
            Return CInt(v)
        End Function

        Friend Function InsertRow(ByVal ConnString As String, ByVal Table As String, ByVal Values As List(Of KeyValuePair(Of String, Object)), ByVal Keys As Dictionary(Of String, Object)) As Integer
            Dim names As New List(Of String), pars As New List(Of String)
            Dim prm As New Dictionary(Of String, Object)
            Dim i As Integer = 0
            For Each k As KeyValuePair(Of String, Object) In Keys
                names.Add(Quote(k.Key)) : pars.Add("@k" & i) : prm("@k" & i) = k.Value : i += 1
            Next
            i = 0
            For Each v As KeyValuePair(Of String, Object) In Values
                names.Add(Quote(v.Key)) : pars.Add("@v" & i) : prm("@v" & i) = v.Value : i += 1
            Next
            Dim sql As String = String.Format("INSERT INTO {0} ({1}) VALUES ({2}); SELECT LAST_INSERT_ID();", Quote(Table), String.Join(", ", names), String.Join(", ", pars))
            Return CInt(SqlHelper.ExecuteScalar(sql, ConnString, prm))
        End Function

        Friend Function UpdateRow(ByVal ConnString As String, ByVal Table As String, ByVal Values As List(Of KeyValuePair(Of String, Object)), ByVal KeyColumn As String, ByVal KeyValue As Object) As Integer
            If Values.Count = 0 Then Return 0
            Dim sets As New List(Of String)
            Dim prm As New Dictionary(Of String, Object)
            Dim i As Integer = 0
            For Each v As KeyValuePair(Of String, Object) In Values
                sets.Add(String.Format("{0} = @v{1}", Quote(v.Key), i)) : prm("@v" & i) = v.Value : i += 1
            Next
            prm("@key") = KeyValue
            Return SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET {1} WHERE {2} = @key", Quote(Table), String.Join(", ", sets), Quote(KeyColumn)), ConnString, prm)
        End Function

        Friend Function Pairs(ByVal Fields As IEnumerable(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)) As IEnumerable(Of KeyValuePair(Of String, Object))
            Dim l As New List(Of KeyValuePair(Of String, Object))
            If Fields IsNot Nothing Then
                For Each f In Fields
                    If f IsNot Nothing Then l.Add(New KeyValuePair(Of String, Object)(f.FieldName, f.Value))
                Next
            End If
            Return l
        End Function

        ''' <summary>Inserts the detail lines of a document.</summary>
        Friend Sub InsertDetails(ByVal ConnString As String, ByVal Book As BookRegistration, ByVal CveEnc As Integer, ByVal NumDoc As Integer, ByVal Details As List(Of List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)))
            If Details Is Nothing Then Return
            For Each line In Details
                If line Is Nothing Then Continue For
                Dim values = ColumnValues(ConnString, Book.DetailTable, Pairs(line))
                InsertRow(ConnString, Book.DetailTable, values, P("CVE_ENC", CveEnc, "num_doc", NumDoc))
            Next
        End Sub

#End Region

    End Module

End Namespace

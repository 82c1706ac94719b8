' Stand-in helper (no maker's type): the plain MariaDB storage behind the host-part stand-ins (subsets, views' filters,
' helps, menus, ribbons, reports, ...). Every statement goes through SqlHelper's parameterised forms, so a CHK run's
' connection and transaction cover these writes too. Tables are created on first use (CREATE TABLE IF NOT EXISTS).
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.HostStandIn

    Friend Module Db

        Private ReadOnly m_Created As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_Lock As New Object

        ''' <summary>Column lists of the host tables (id is always INT AUTO_INCREMENT PRIMARY KEY).</summary>
        Private ReadOnly m_Tables As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"dbsubsets", "code VARCHAR(255) NOT NULL DEFAULT '', title VARCHAR(255) NULL, source_type INT NOT NULL DEFAULT 0, source_id INT NOT NULL DEFAULT 0, filter_id INT NOT NULL DEFAULT 0, allow_new BOOLEAN NOT NULL DEFAULT 0, allow_edit BOOLEAN NOT NULL DEFAULT 0, read_only BOOLEAN NOT NULL DEFAULT 0, display_email BOOLEAN NOT NULL DEFAULT 0, display_excel BOOLEAN NOT NULL DEFAULT 0, display_preview BOOLEAN NOT NULL DEFAULT 0, KEY ix_code (code)"},
            {"dbsubset_process", "subset_id INT NOT NULL DEFAULT 0, process_name VARCHAR(255) NULL, full_path VARCHAR(255) NULL, parameters VARCHAR(255) NULL, update_after BOOLEAN NOT NULL DEFAULT 0, visible BOOLEAN NOT NULL DEFAULT 0, KEY ix_subset (subset_id)"},
            {"dbtemplate_filters", "template_id INT NOT NULL DEFAULT 0, description VARCHAR(255) NOT NULL DEFAULT '', selection TEXT NULL, KEY ix_description (description)"},
            {"dbtemplate_filters_det", "filter_id INT NOT NULL DEFAULT 0, variable_name VARCHAR(100) NULL, concatena VARCHAR(20) NULL, field_name VARCHAR(100) NULL, field_description VARCHAR(255) NULL, field_book_type VARCHAR(20) NULL, section_type VARCHAR(20) NULL, operator VARCHAR(20) NULL, def_value VARCHAR(255) NULL, KEY ix_filter (filter_id)"},
            {"dbbuttons", "program_name VARCHAR(100) NULL, program_section_name VARCHAR(100) NULL, id_configuracion INT NOT NULL DEFAULT 0, process_type INT NOT NULL DEFAULT 0, minetra_option_type INT NOT NULL DEFAULT 0, option_type_id VARCHAR(100) NULL, minetra_parameters VARCHAR(255) NULL, prompt VARCHAR(255) NULL, description VARCHAR(255) NULL, order_index INT NOT NULL DEFAULT 0, icon_path VARCHAR(255) NULL, icon LONGBLOB NULL, icon_user VARCHAR(50) NULL"},
            {"dbtab_est", "code VARCHAR(255) NULL, description VARCHAR(255) NULL, table_name VARCHAR(255) NULL, field1 VARCHAR(100) NULL, field2 VARCHAR(100) NULL, field3 VARCHAR(100) NULL, field4 VARCHAR(100) NULL, field5 VARCHAR(100) NULL, header1 VARCHAR(255) NULL, header2 VARCHAR(255) NULL, header3 VARCHAR(255) NULL, header4 VARCHAR(255) NULL, header5 VARCHAR(255) NULL, filter_id INT NOT NULL DEFAULT 0, status INT NOT NULL DEFAULT 0, KEY ix_description (description)"},
            {"dbalertas", "titulo VARCHAR(255) NOT NULL DEFAULT '', activo INT NOT NULL DEFAULT 0, valor VARCHAR(255) NULL, id_proceso INT NOT NULL DEFAULT 0"},
            {"dbintegradores", "clave VARCHAR(255) NOT NULL DEFAULT '', nombre VARCHAR(255) NULL, descripcion VARCHAR(255) NULL, book_id INT NOT NULL DEFAULT 0, schedule_id INT NOT NULL DEFAULT 0, usar_agenda BOOLEAN NOT NULL DEFAULT 0"},
            {"dbintegrador_pestanas", "id_configuracion INT NOT NULL DEFAULT 0, book_id INT NOT NULL DEFAULT 0, order_index INT NOT NULL DEFAULT 0, page_name VARCHAR(255) NULL, page_description VARCHAR(255) NULL, relation_field_name VARCHAR(100) NULL, relation_type INT NOT NULL DEFAULT 0"},
            {"dbintegrador_subconjuntos", "integrador_id INT NOT NULL DEFAULT 0, subconjunto_id INT NOT NULL DEFAULT 0, subconjunto_name VARCHAR(255) NULL"},
            {"dbschedules", "code VARCHAR(255) NOT NULL DEFAULT '', name VARCHAR(255) NULL, description VARCHAR(255) NULL, book_id INT NOT NULL DEFAULT 0, help1_id INT NOT NULL DEFAULT 0"},
            {"dbmenu", "parent_id INT NOT NULL DEFAULT 0, option_name VARCHAR(255) NULL, description VARCHAR(255) NULL, option_type VARCHAR(50) NULL, option_type_id VARCHAR(255) NULL, parameters VARCHAR(255) NULL, image LONGBLOB NULL, tooltip VARCHAR(255) NULL, program_code VARCHAR(50) NULL, comment VARCHAR(255) NULL, KEY ix_program (program_code, parent_id)"},
            {"dbribbon", "parent_id INT NOT NULL DEFAULT 0, description VARCHAR(255) NULL, order_index INT NOT NULL DEFAULT 0, item_type INT NOT NULL DEFAULT 0, menu_option_id INT NOT NULL DEFAULT 0, program_code VARCHAR(50) NULL"},
            {"dbclient_config", "smtp_server VARCHAR(255) NULL, smtp_port INT NOT NULL DEFAULT 25, smtp_login VARCHAR(255) NULL, smtp_pass VARCHAR(255) NULL, smtp_ssl BOOLEAN NOT NULL DEFAULT 0, background_image VARCHAR(500) NULL"},
            {"dbreports", "name VARCHAR(255) NOT NULL DEFAULT '', description VARCHAR(255) NULL, report_type INT NOT NULL DEFAULT 0, sql_statement TEXT NULL, actualizar_por_chk BOOLEAN NOT NULL DEFAULT 1, KEY ix_name (name)"},
            {"dbreport_questions", "report_id INT NOT NULL DEFAULT 0, order_index INT NOT NULL DEFAULT 0, filter_name VARCHAR(100) NULL, filter_prompt VARCHAR(255) NULL, field_type VARCHAR(20) NULL, obligatorio BOOLEAN NOT NULL DEFAULT 0, compare_operator VARCHAR(20) NULL, help_id INT NOT NULL DEFAULT 0, default_value VARCHAR(255) NULL, environment_variable INT NOT NULL DEFAULT 0, solo_lectura BOOLEAN NOT NULL DEFAULT 0, KEY ix_report (report_id)"},
            {"dbfile_attach", "program_sec VARCHAR(100) NULL, id_sec INT NOT NULL DEFAULT 0, attach_date DATETIME NULL, file_name VARCHAR(255) NULL, file_data LONGBLOB NULL, KEY ix_sec (program_sec, id_sec)"},
            {"dbactive_users", "usuario VARCHAR(100) NULL, fecha_inicio DATETIME NULL"}
        }

        Private ReadOnly Property ConnString As String
            Get
                Return LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End Get
        End Property

        ''' <summary>Creates each named host table once per process and database when it is missing.</summary>
        Public Sub Ensure(ByVal ParamArray TableNames() As String)
            Dim cs As String = ConnString
            For Each t As String In TableNames
                Dim key As String = cs & "|" & t
                SyncLock m_Lock
                    If m_Created.Contains(key) Then Continue For
                End SyncLock
                SqlHelper.ExecuteNonQuery(String.Format("CREATE TABLE IF NOT EXISTS {0} (id INT AUTO_INCREMENT PRIMARY KEY, {1})", t, m_Tables(t)), cs)
                SyncLock m_Lock
                    m_Created.Add(key)
                End SyncLock
            Next
        End Sub

        ''' <summary>Parameters as name/value pairs: "@a", 1, "@b", "x".</summary>
        Private Function Params(ByVal pairs() As Object) As Dictionary(Of String, Object)
            Dim d As New Dictionary(Of String, Object)
            For i As Integer = 0 To pairs.Length - 2 Step 2
                d(CStr(pairs(i))) = If(pairs(i + 1), DBNull.Value)
            Next
            Return d
        End Function

        Public Function Table(ByVal Sql As String, ByVal ParamArray pairs() As Object) As DataTable
            Return SqlHelper.ExecuteDatatable(Sql, ConnString, Params(pairs))
        End Function

        Public Function NonQuery(ByVal Sql As String, ByVal ParamArray pairs() As Object) As Integer
            Return SqlHelper.ExecuteNonQuery(Sql, ConnString, Params(pairs))
        End Function

        Public Function Scalar(ByVal Sql As String, ByVal ParamArray pairs() As Object) As Object
            Return SqlHelper.ExecuteScalar(Sql, ConnString, Params(pairs))
        End Function

        ''' <summary>Runs an INSERT and returns the new row's id.</summary>
        Public Function Insert(ByVal Sql As String, ByVal ParamArray pairs() As Object) As Integer
            Return CInt(SqlHelper.ExecuteScalar(Sql & "; SELECT LAST_INSERT_ID()", ConnString, Params(pairs)))
        End Function

        ' Plain readers for DataRow values (NULL -> default).
        Public Function AsStr(ByVal v As Object) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            Return v.ToString
        End Function

        Public Function AsInt(ByVal v As Object) As Integer
            If v Is Nothing OrElse IsDBNull(v) Then Return 0
            Return Convert.ToInt32(v)
        End Function

        Public Function AsBool(ByVal v As Object) As Boolean
            If v Is Nothing OrElse IsDBNull(v) Then Return False
            Return Convert.ToBoolean(v)
        End Function

        ''' <summary>A where clause "AND col = @p" for every criterion that is set (query by example).</summary>
        Public Sub AddCriterion(ByVal where As System.Text.StringBuilder, ByVal args As List(Of Object), ByVal column As String, ByVal value As Object)
            If value Is Nothing Then Return
            If TypeOf value Is String AndAlso String.IsNullOrEmpty(CStr(value)) Then Return
            If TypeOf value Is Integer AndAlso CInt(value) = 0 Then Return
            Dim p As String = "@p" & (args.Count \ 2).ToString
            where.AppendFormat(" AND {0} = {1}", column, p)
            args.Add(p)
            args.Add(value)
        End Sub

    End Module

End Namespace

' Stand-in for LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure of the maker's framework (not
' available here): the base of a module's CHK that creates and registers its books, only the members the project calls.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    Public MustInherit Class CLS_AssemblyStructure

        ''' <summary>One row per step of the check (Paso, Estado), for the host's progress window.</summary>
        Public ReadOnly Property ProgressTable As DataTable

        Public Sub New()
            ProgressTable = New DataTable("Progreso")
            ProgressTable.Columns.Add("Paso", GetType(String))
            ProgressTable.Columns.Add("Estado", GetType(String))
        End Sub

        Public Overridable Function GetAssemblyName() As String
            Return Me.GetType.Name
        End Function

        Public Overridable Function GetAssemblyDescription() As String
            Return ""
        End Function

        Public Overridable Function GetAssemblyIcon() As System.Drawing.Image
            Return Nothing
        End Function

        Public Overridable Function GetAssemblyUrl() As String
            Return ""
        End Function

        Public Overridable Function GetDefaultBookStruct() As List(Of CLS_BookStructure)
            Return New List(Of CLS_BookStructure)
        End Function

        ''' <summary>
        ''' Registers the assembly in dbsatellites, creates the framework's own books when missing (eAviso,
        ''' eCuentaContable, eDepartamento, BookSpecialEvent) and every book GetDefaultBookStruct returns: its row in
        ''' dbconf_bloq / dbmaestra, its template (dbtemplates / dbtemplate_fields, missing fields added) and its header
        ''' and detail tables (missing columns added). Returns the number of books checked.
        ''' </summary>
        Public Overridable Function ExecuteAssemblyBookStructure() As Integer
            Dim cs As String = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            BookEngine.ForgetRegistry(cs)
            BookEngine.EnsureRegistry(cs)
            RegisterSatellite(cs)
            Dim count As Integer = 0
            Dim books As New List(Of CLS_BookStructure)(DefaultBooks.FrameworkBooks.GetStructures(GetAssemblyName()))
            Dim own As List(Of CLS_BookStructure) = GetDefaultBookStruct()
            If own IsNot Nothing Then books.AddRange(own)
            For Each s As CLS_BookStructure In books
                If s Is Nothing OrElse s.Book Is Nothing Then Continue For
                AddProgress(s.Book.Name, "Verificando")
                CreateBook(cs, s)
                ProgressTable.Rows(ProgressTable.Rows.Count - 1)("Estado") = "Correcto"
                count += 1
            Next
            Return count
        End Function

        Private Sub AddProgress(ByVal Paso As String, ByVal Estado As String)
            ProgressTable.Rows.Add(Paso, Estado)
        End Sub

        Private Sub RegisterSatellite(ByVal cs As String)
            Dim prm = BookEngine.P("@p", GetAssemblyName(), "@d", GetAssemblyDescription(), "@u", GetAssemblyUrl())
            If SqlHelper.ExecuteNonQuery("UPDATE dbsatellites SET description = @d, url = @u WHERE programcode = @p", cs, prm) = 0 Then
                SqlHelper.ExecuteNonQuery("INSERT INTO dbsatellites (programcode, description, url, installed) VALUES (@p, @d, @u, NOW())", cs, prm)
            End If
        End Sub

        ''' <summary>Creates or completes one book (schema.md).</summary>
        Friend Shared Sub CreateBook(ByVal cs As String, ByVal s As CLS_BookStructure)
            Dim info = s.Book
            Dim name As String = info.Name.Trim
            Dim reg As BookRegistration = BookEngine.FindBook(name, cs)
            If reg Is Nothing Then
                Dim header As String = If(String.IsNullOrEmpty(info.HeaderTableName), name & "ENC", info.HeaderTableName.Trim)
                Dim detail As String = If(String.IsNullOrEmpty(info.DetailTableName), name & "DET", info.DetailTableName.Trim)
                Dim id As Integer = CInt(SqlHelper.ExecuteScalar(
                    "INSERT INTO dbconf_bloq (des_bloq, descripcion, estatus, fol_init, fol_act, modulo, is_for_module, last_user) " &
                    "VALUES (@n, @d, 'A', @fi, @fa, @m, @f, @u); SELECT LAST_INSERT_ID();", cs,
                    BookEngine.P("@n", name, "@d", If(String.IsNullOrEmpty(info.Description), s.Description, info.Description),
                                 "@fi", Math.Max(info.InitialFolio, 1), "@fa", Math.Max(info.ActualFolio, 1),
                                 "@m", If(String.IsNullOrEmpty(info.ModuleName), s.AssemblyName, info.ModuleName), "@f", info.IsForModule,
                                 "@u", If(String.IsNullOrEmpty(info.LastUser), LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login, info.LastUser))))
                SqlHelper.ExecuteNonQuery("INSERT INTO dbmaestra (cve_bloq, tab_enc, tab_det) VALUES (@id, @e, @t)", cs, BookEngine.P("@id", id, "@e", header, "@t", detail))
                reg = New BookRegistration With {.Id = id, .Name = name, .HeaderTable = header, .DetailTable = detail}
            End If

            ' main template, named like the book
            Dim tplId As Integer = CInt(SqlHelper.ExecuteScalar("SELECT template_id FROM dbconf_bloq WHERE cve_bloq = @id", cs, BookEngine.P("@id", reg.Id)))
            If tplId <= 0 OrElse CLS_TemplateStore.GetTemplate(tplId) Is Nothing Then
                tplId = CLS_TemplateStore.SaveTemplate(0, name, s.TemplateDescription, reg.Id, 0, s.TemplateVersion)
                SqlHelper.ExecuteNonQuery("UPDATE dbconf_bloq SET template_id = @t WHERE cve_bloq = @id", cs, BookEngine.P("@t", tplId, "@id", reg.Id))
            End If
            Dim stored As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.TemplateId = tplId})
            For Each f As CLS_Template_Fields In s.Fields
                If f Is Nothing OrElse String.IsNullOrEmpty(f.FieldName) Then Continue For
                Dim section As String = If(String.IsNullOrEmpty(f.SectionType), "E", f.SectionType)
                If stored.GetField(f.FieldName, section) Is Nothing Then
                    Dim copy As CLS_Template_Fields = f.Copy()
                    copy.Id = 0
                    copy.TemplateId = tplId
                    copy.SectionType = section
                    copy.Save()
                    stored.Add(copy)
                End If
            Next

            ' tables
            Dim headerCols As New List(Of KeyValuePair(Of String, String))
            Dim detailCols As New List(Of KeyValuePair(Of String, String))
            Dim seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each f As CLS_Template_Fields In stored
                If Array.Exists(BookEngine.KeyColumns, Function(k) String.Equals(k, f.FieldName, StringComparison.OrdinalIgnoreCase)) Then Continue For
                Dim isDetail As Boolean = f.SectionType = "D"
                If Not seen.Add(If(isDetail, "D:", "E:") & f.FieldName) Then Continue For
                Dim col As New KeyValuePair(Of String, String)(f.FieldName, BookEngine.ColumnDefinition(f.FieldType, f.Length, f.DefaultValue))
                If isDetail Then detailCols.Add(col) Else headerCols.Add(col)
            Next
            BookEngine.EnsureTable(cs, reg.HeaderTable, False, headerCols)
            BookEngine.EnsureTable(cs, reg.DetailTable, True, detailCols)
        End Sub

    End Class

End Namespace

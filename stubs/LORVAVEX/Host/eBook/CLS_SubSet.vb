' Stand-in for the maker's eBook subsets (CoreFoundation.eBook InternalBooks CLS_SubSet, CLS_SubsetInfo,
' CLS_SubsetProcessInfo; not available here): plain storage in MariaDB (dbsubsets, dbsubset_process), only the members
' the project calls. A subset is found again by its Code.
Imports LORVAVEX.HostStandIn
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    ''' <summary>A browse window's definition over a book, catalogue or view (template).</summary>
    Public Class CLS_SubsetInfo

        ''' <summary>Where the rows come from. The module names the same two kinds several ways.</summary>
        Public Enum eSubSetSourceType
            Book = 0
            eBook = 0
            Libro = 0
            Maestra = 0
            catalogo = 0
            View = 1
            ByTemplate = 1
        End Enum

        Public Property Id As Integer
        Public Property Code As String = ""
        Public Property Title As String = ""
        Public Property SourceType As eSubSetSourceType
        Public Property SourceId As Integer
        Public Property FilterId As Integer
        Public Property AllowNew As Boolean
        Public Property AllowEdit As Boolean
        Public Property [ReadOnly] As Boolean
        Public Property DisplayEmailButton As Boolean
        Public Property DisplayExcelButton As Boolean
        Public Property DisplayPreviewButton As Boolean
        Public Property Processes As New List(Of CLS_SubsetProcessInfo)
    End Class

    ''' <summary>A program the subset's window can run on the selected document.</summary>
    Public Class CLS_SubsetProcessInfo
        Public Property ProcessName As String = ""
        Public Property FullPath As String = ""
        Public Property Parameters As String = ""
        Public Property UpdateAfterExecution As Boolean
        Public Property Visible As Boolean
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    Public Class CLS_SubSet

        ''' <summary>The subset with this code, or Nothing.</summary>
        Public Function GetSubSetConfiguration(ByVal Code As String) As CLS_SubsetInfo
            Db.Ensure("dbsubsets", "dbsubset_process")
            Dim dt As DataTable = Db.Table("SELECT * FROM dbsubsets WHERE code = @code ORDER BY id", "@code", Code)
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r As DataRow = dt.Rows(0)
            Dim info As New CLS_SubsetInfo With {
                .Id = Db.AsInt(r("id")),
                .Code = Db.AsStr(r("code")),
                .Title = Db.AsStr(r("title")),
                .SourceType = CType(Db.AsInt(r("source_type")), CLS_SubsetInfo.eSubSetSourceType),
                .SourceId = Db.AsInt(r("source_id")),
                .FilterId = Db.AsInt(r("filter_id")),
                .AllowNew = Db.AsBool(r("allow_new")),
                .AllowEdit = Db.AsBool(r("allow_edit")),
                .ReadOnly = Db.AsBool(r("read_only")),
                .DisplayEmailButton = Db.AsBool(r("display_email")),
                .DisplayExcelButton = Db.AsBool(r("display_excel")),
                .DisplayPreviewButton = Db.AsBool(r("display_preview"))}
            For Each p As DataRow In Db.Table("SELECT * FROM dbsubset_process WHERE subset_id = @id ORDER BY id", "@id", info.Id).Rows
                info.Processes.Add(New CLS_SubsetProcessInfo With {
                    .ProcessName = Db.AsStr(p("process_name")),
                    .FullPath = Db.AsStr(p("full_path")),
                    .Parameters = Db.AsStr(p("parameters")),
                    .UpdateAfterExecution = Db.AsBool(p("update_after")),
                    .Visible = Db.AsBool(p("visible"))})
            Next
            Return info
        End Function

        ''' <summary>Inserts the subset (Id 0) or updates it, with its processes; returns its Id.</summary>
        Public Function Save(ByVal Info As CLS_SubsetInfo) As Integer
            Db.Ensure("dbsubsets", "dbsubset_process")
            Dim args As Object() = {"@code", Info.Code, "@title", Info.Title, "@stype", CInt(Info.SourceType), "@sid", Info.SourceId,
                                    "@fid", Info.FilterId, "@anew", Info.AllowNew, "@aedit", Info.AllowEdit, "@ro", Info.ReadOnly,
                                    "@mail", Info.DisplayEmailButton, "@xls", Info.DisplayExcelButton, "@prev", Info.DisplayPreviewButton,
                                    "@id", Info.Id}
            If Info.Id > 0 Then
                Db.NonQuery("UPDATE dbsubsets SET code = @code, title = @title, source_type = @stype, source_id = @sid, filter_id = @fid, " &
                         "allow_new = @anew, allow_edit = @aedit, read_only = @ro, display_email = @mail, display_excel = @xls, " &
                         "display_preview = @prev WHERE id = @id", args)
            Else
                Info.Id = Db.Insert("INSERT INTO dbsubsets (code, title, source_type, source_id, filter_id, allow_new, allow_edit, read_only, " &
                                 "display_email, display_excel, display_preview) VALUES (@code, @title, @stype, @sid, @fid, @anew, @aedit, " &
                                 "@ro, @mail, @xls, @prev)", args)
            End If
            Db.NonQuery("DELETE FROM dbsubset_process WHERE subset_id = @id", "@id", Info.Id)
            If Info.Processes IsNot Nothing Then
                For Each p As CLS_SubsetProcessInfo In Info.Processes
                    Db.NonQuery("INSERT INTO dbsubset_process (subset_id, process_name, full_path, parameters, update_after, visible) " &
                             "VALUES (@id, @name, @path, @params, @upd, @vis)",
                             "@id", Info.Id, "@name", p.ProcessName, "@path", p.FullPath, "@params", p.Parameters,
                             "@upd", p.UpdateAfterExecution, "@vis", p.Visible)
                Next
            End If
            Return Info.Id
        End Function

    End Class

End Namespace

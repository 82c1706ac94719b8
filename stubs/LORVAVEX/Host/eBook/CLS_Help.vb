' Stand-in for the maker's eBook helps and bindings (CoreFoundation.eBook CLS_TabEstInfo, BusinessLayer.CLS_HELP,
' DataLayer.CLS_TAB_EST; not available here): plain storage in MariaDB (dbtab_est), only the members the project calls.
' A help ("AYUDA-...") or binding ("Binding-...") is found again by the criteria its caller sets.
Imports LORVAVEX.HostStandIn
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

    ''' <summary>A lookup (F4 help) or field binding: the table, up to five columns with their headers, an optional filter.</summary>
    Public Class CLS_TabEstInfo

        Public Enum eStatus
            Activo = 1
            Active = 1
        End Enum

        Public Property Id As Integer
        Public Property Code As String = ""
        Public Property Description As String = ""
        Public Property TableName As String = ""
        Public Property Field1 As String = ""
        Public Property Field2 As String = ""
        Public Property Field3 As String = ""
        Public Property Field4 As String = ""
        Public Property Field5 As String = ""
        Public Property Header1 As String = ""
        Public Property Header2 As String = ""
        Public Property Header3 As String = ""
        Public Property Header4 As String = ""
        Public Property Header5 As String = ""
        Public Property FilterId As Integer
        Public Property Status As eStatus
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

    ''' <summary>Reads and writes dbtab_est, the table behind helps and bindings.</summary>
    Public Class CLS_TAB_EST

        ''' <summary>Rows matching every criterion that is set (non-empty text, non-zero Id/FilterId).</summary>
        Public Function FindBy(ByVal Criteria As CLS_TabEstInfo) As List(Of CLS_TabEstInfo)
            Db.Ensure("dbtab_est")
            Dim where As New System.Text.StringBuilder("WHERE 1 = 1")
            Dim args As New List(Of Object)
            With Criteria
                Db.AddCriterion(where, args, "id", .Id)
                Db.AddCriterion(where, args, "code", .Code)
                Db.AddCriterion(where, args, "description", .Description)
                Db.AddCriterion(where, args, "table_name", .TableName)
                Db.AddCriterion(where, args, "field1", .Field1)
                Db.AddCriterion(where, args, "field2", .Field2)
                Db.AddCriterion(where, args, "field3", .Field3)
                Db.AddCriterion(where, args, "field4", .Field4)
                Db.AddCriterion(where, args, "field5", .Field5)
                Db.AddCriterion(where, args, "header1", .Header1)
                Db.AddCriterion(where, args, "header2", .Header2)
                Db.AddCriterion(where, args, "header3", .Header3)
                Db.AddCriterion(where, args, "header4", .Header4)
                Db.AddCriterion(where, args, "header5", .Header5)
                Db.AddCriterion(where, args, "filter_id", .FilterId)
            End With
            Dim result As New List(Of CLS_TabEstInfo)
            For Each r As DataRow In Db.Table("SELECT * FROM dbtab_est " & where.ToString & " ORDER BY id", args.ToArray).Rows
                result.Add(New CLS_TabEstInfo With {
                    .Id = Db.AsInt(r("id")), .Code = Db.AsStr(r("code")), .Description = Db.AsStr(r("description")),
                    .TableName = Db.AsStr(r("table_name")),
                    .Field1 = Db.AsStr(r("field1")), .Field2 = Db.AsStr(r("field2")), .Field3 = Db.AsStr(r("field3")),
                    .Field4 = Db.AsStr(r("field4")), .Field5 = Db.AsStr(r("field5")),
                    .Header1 = Db.AsStr(r("header1")), .Header2 = Db.AsStr(r("header2")), .Header3 = Db.AsStr(r("header3")),
                    .Header4 = Db.AsStr(r("header4")), .Header5 = Db.AsStr(r("header5")),
                    .FilterId = Db.AsInt(r("filter_id")), .Status = CType(Db.AsInt(r("status")), CLS_TabEstInfo.eStatus)})
            Next
            Return result
        End Function

        ''' <summary>Adds the row and returns its Id.</summary>
        Public Function Insert(ByVal Info As CLS_TabEstInfo) As Integer
            Db.Ensure("dbtab_est")
            Info.Id = Db.Insert("INSERT INTO dbtab_est (code, description, table_name, field1, field2, field3, field4, field5, " &
                                "header1, header2, header3, header4, header5, filter_id, status) VALUES (@code, @desc, @tbl, " &
                                "@f1, @f2, @f3, @f4, @f5, @h1, @h2, @h3, @h4, @h5, @fid, @st)", Args(Info))
            Return Info.Id
        End Function

        ''' <summary>Changes an existing row (by Id).</summary>
        Friend Sub Update(ByVal Info As CLS_TabEstInfo)
            Db.Ensure("dbtab_est")
            Db.NonQuery("UPDATE dbtab_est SET code = @code, description = @desc, table_name = @tbl, field1 = @f1, field2 = @f2, " &
                        "field3 = @f3, field4 = @f4, field5 = @f5, header1 = @h1, header2 = @h2, header3 = @h3, header4 = @h4, " &
                        "header5 = @h5, filter_id = @fid, status = @st WHERE id = @id", Args(Info))
        End Sub

        Private Shared Function Args(ByVal i As CLS_TabEstInfo) As Object()
            Return {"@code", i.Code, "@desc", i.Description, "@tbl", i.TableName,
                    "@f1", i.Field1, "@f2", i.Field2, "@f3", i.Field3, "@f4", i.Field4, "@f5", i.Field5,
                    "@h1", i.Header1, "@h2", i.Header2, "@h3", i.Header3, "@h4", i.Header4, "@h5", i.Header5,
                    "@fid", i.FilterId, "@st", CInt(i.Status), "@id", i.Id}
        End Function

    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    ''' <summary>The helps (F4 lookups) a field or report question points to by Id.</summary>
    Public Class CLS_HELP

        Public Function FindBy(ByVal Criteria As CLS_TabEstInfo) As List(Of CLS_TabEstInfo)
            Return New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_TAB_EST().FindBy(Criteria)
        End Function

        ''' <summary>Adds the help (Id 0) or changes it; returns its Id.</summary>
        Public Function Save(ByVal Info As CLS_TabEstInfo) As Integer
            Dim dal As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_TAB_EST()
            If Info.Id > 0 Then
                dal.Update(Info)
                Return Info.Id
            End If
            Return dal.Insert(Info)
        End Function

    End Class

End Namespace

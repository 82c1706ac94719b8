' Stand-in for the maker's template filters (CoreFoundation.eBook InternalBooks CLS_TemplateFilters and
' eBook.BusinessLayer CLS_TemplateFilters_Detail; not available here): plain storage in MariaDB (dbtemplate_filters,
' dbtemplate_filters_det), only the members the project calls. A filter is found again by its description.
Imports LORVAVEX.HostStandIn
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    ''' <summary>
    ''' One condition of a filter. Concatena, FieldBookType, SectionType and Operator take the module's letters
    ''' ("Y", "NUMERO", "E", "=") or the eBook.CoreFoundation.Enums values; they are stored as text.
    ''' </summary>
    Public Class CLS_TemplateFilters_Detail
        Public Property VariableName As String = ""
        Public Property Concatena As Object
        Public Property FieldName As String = ""
        Public Property FieldDescription As String = ""
        Public Property FieldBookType As Object
        Public Property SectionType As Object
        Public Property [Operator] As Object
        Public Property DefValue As String = ""
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>A saved selection over a template (FilterSelection is the condition's text, e.g. "[TipodeDocumento] = 3").</summary>
    Public Class CLS_TemplateFilters

        Public Property FilterId As Integer
        Public Property TemplateId As Integer
        Public Property FilterDescription As String = ""
        Public Property FilterSelection As String = ""
        Public Property FilterCollection As New List(Of CLS_TemplateFilters_Detail)

        ''' <summary>The saved filters matching the criteria that are set (description, template).</summary>
        Public Shared Function FindBy(ByVal Criteria As CLS_TemplateFilters) As List(Of CLS_TemplateFilters)
            Db.Ensure("dbtemplate_filters", "dbtemplate_filters_det")
            Dim where As New System.Text.StringBuilder("WHERE 1 = 1")
            Dim args As New List(Of Object)
            Db.AddCriterion(where, args, "id", Criteria.FilterId)
            Db.AddCriterion(where, args, "template_id", Criteria.TemplateId)
            Db.AddCriterion(where, args, "description", Criteria.FilterDescription)
            Db.AddCriterion(where, args, "selection", Criteria.FilterSelection)
            Dim result As New List(Of CLS_TemplateFilters)
            For Each r As DataRow In Db.Table("SELECT * FROM dbtemplate_filters " & where.ToString & " ORDER BY id", args.ToArray).Rows
                Dim f As New CLS_TemplateFilters With {
                    .FilterId = Db.AsInt(r("id")),
                    .TemplateId = Db.AsInt(r("template_id")),
                    .FilterDescription = Db.AsStr(r("description")),
                    .FilterSelection = Db.AsStr(r("selection"))}
                For Each d As DataRow In Db.Table("SELECT * FROM dbtemplate_filters_det WHERE filter_id = @id ORDER BY id", "@id", f.FilterId).Rows
                    f.FilterCollection.Add(New CLS_TemplateFilters_Detail With {
                        .VariableName = Db.AsStr(d("variable_name")),
                        .Concatena = Db.AsStr(d("concatena")),
                        .FieldName = Db.AsStr(d("field_name")),
                        .FieldDescription = Db.AsStr(d("field_description")),
                        .FieldBookType = Db.AsStr(d("field_book_type")),
                        .SectionType = Db.AsStr(d("section_type")),
                        .Operator = Db.AsStr(d("operator")),
                        .DefValue = Db.AsStr(d("def_value"))})
                Next
                result.Add(f)
            Next
            Return result
        End Function

        ''' <summary>Inserts the filter (FilterId 0) or updates it, with its details; returns its Id.</summary>
        Public Function Save() As Integer
            Db.Ensure("dbtemplate_filters", "dbtemplate_filters_det")
            If FilterId > 0 Then
                Db.NonQuery("UPDATE dbtemplate_filters SET template_id = @tid, description = @desc, selection = @sel WHERE id = @id",
                            "@tid", TemplateId, "@desc", FilterDescription, "@sel", FilterSelection, "@id", FilterId)
            Else
                FilterId = Db.Insert("INSERT INTO dbtemplate_filters (template_id, description, selection) VALUES (@tid, @desc, @sel)",
                                     "@tid", TemplateId, "@desc", FilterDescription, "@sel", FilterSelection)
            End If
            Db.NonQuery("DELETE FROM dbtemplate_filters_det WHERE filter_id = @id", "@id", FilterId)
            If FilterCollection IsNot Nothing Then
                For Each d As CLS_TemplateFilters_Detail In FilterCollection
                    Db.NonQuery("INSERT INTO dbtemplate_filters_det (filter_id, variable_name, concatena, field_name, field_description, " &
                                "field_book_type, section_type, operator, def_value) VALUES (@id, @var, @conc, @fname, @fdesc, @ftype, @sect, @op, @def)",
                                "@id", FilterId, "@var", d.VariableName, "@conc", AsText(d.Concatena), "@fname", d.FieldName,
                                "@fdesc", d.FieldDescription, "@ftype", AsText(d.FieldBookType), "@sect", AsText(d.SectionType),
                                "@op", AsText(d.Operator), "@def", d.DefValue)
                Next
            End If
            Return FilterId
        End Function

        ' An enumeration value is kept by its name ("NUMERO"), a letter as it is.
        Private Shared Function AsText(ByVal v As Object) As String
            If v Is Nothing Then Return ""
            Return v.ToString
        End Function

    End Class

End Namespace

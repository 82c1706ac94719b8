' Stand-in for the maker's eBook templates and views (CoreFoundation.eBook.BusinessLayer CLS_Template, CLS_View; not
' available here): the book engine's dbtemplates rows (schema.md, through the data half's CLS_TemplateStore) with their
' fields in dbtemplate_fields through CLS_Template_Fields, only the members the project calls. A template is found by
' its name (a book's main template is named like the book, a view like its description) or by its Id.
Imports LORVAVEX.HostStandIn
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    ''' <summary>A capture layout: its fields with position, visibility, help and defaults.</summary>
    Public Class CLS_Template

        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property BookId As Integer
        Public Property ParentTemplate As Integer
        Public Property Version As String = ""
        Public Property PnlHeight As Integer
        Public Property Fields As New CLS_Template_Field_Collection

        Public Sub New()
        End Sub

        ''' <summary>The template with this name; Id stays 0 when there is none.</summary>
        Public Sub New(ByVal TemplateName As String)
            Load(CLS_TemplateStore.GetTemplateId(TemplateName))
        End Sub

        ''' <summary>The template with this Id; Id stays 0 when there is none.</summary>
        Public Sub New(ByVal TemplateId As Integer)
            Load(TemplateId)
        End Sub

        Private Sub Load(ByVal TemplateId As Integer)
            If TemplateId <= 0 Then Return
            Dim r As DataRow = CLS_TemplateStore.GetTemplate(TemplateId)
            If r Is Nothing Then Return
            Id = Db.AsInt(r("id"))
            Name = Db.AsStr(r("name"))
            Description = Db.AsStr(r("description"))
            BookId = Db.AsInt(r("book_id"))
            ParentTemplate = Db.AsInt(r("parent_template"))
            Version = Db.AsStr(r("version"))
            Fields = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.TemplateId = Id})
        End Sub

        ''' <summary>
        ''' Writes the template (a new row when Id is 0; the name is the description when none was given) and replaces
        ''' its fields with the ones in Fields, each saved as a new row of this template. Returns the Id.
        ''' </summary>
        Public Function Save() As Integer
            If String.IsNullOrEmpty(Name) Then Name = Description
            Id = CLS_TemplateStore.SaveTemplate(Id, Name, Description, BookId, ParentTemplate, Version)
            Db.NonQuery("DELETE FROM dbtemplate_fields WHERE template_id = @id", "@id", Id)
            If Fields IsNot Nothing Then
                For Each f As CLS_Template_Fields In Fields
                    f.Id = 0
                    f.TemplateId = Id
                    f.Save()
                Next
            End If
            Return Id
        End Function

    End Class

    ''' <summary>A view: a template of a book made from (a copy of) the book's template fields.</summary>
    Public Class CLS_View
        Inherits CLS_Template
    End Class

End Namespace

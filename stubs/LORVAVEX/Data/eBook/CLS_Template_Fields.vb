' Stand-in for LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields / CLS_Template_Field_Collection
' of the maker's framework (not available here): template fields kept in dbtemplate_fields, only the members the
' project calls.
Imports System.Globalization
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    ''' <summary>One field of a template (a book's or a view's).</summary>
    Public Class CLS_Template_Fields

        Public Property Id As Integer
        Public Property TemplateId As Integer
        Public Property FieldName As String = ""
        Public Property Description As String = ""
        Public Property Length As Integer
        Public Property Width As Integer
        Public Property Coord_X As Integer
        Public Property Coord_Y As Integer
        Public Property TabIndex As Integer
        Public Property BaseField As Integer
        Public Property Letter As String = ""
        Public Property Hide As Boolean
        Public Property Read_Only As Boolean
        Public Property isMandatory As Boolean
        Public Property Unique As Boolean
        Public Property DefaultValue As String = ""
        Public Property HelpId As Integer
        Public Property BindingField As String = ""
        Public Property BindingTable As Integer
        Public Property isKeyField As Boolean
        Public Property SpecialValidation As String = ""
        Public Property SpecialFunction As String = ""
        Public Property AutomaticSpecialFunction As Boolean
        Public Property Formula As String = ""
        Public Property CalculationOrder As Integer
        Public Property isTotalizable As Boolean
        Public Property Definitive As Boolean
        Public Property ActualizaChecka As Boolean

        Private m_SectionType As String = ""
        Private m_FieldType As String = ""

        ''' <summary>"E" (header) or "D" (detail). Accepts "E"c, "E", or an enumSectionType / SectionType value.</summary>
        Public Property SectionType As String
            Get
                Return m_SectionType
            End Get
            Set(value As String)
                Dim s As String = If(value, "").Trim
                Dim code As Integer
                If s.Length > 1 AndAlso Integer.TryParse(s, code) Then s = ChrW(code)
                m_SectionType = s.ToUpperInvariant
            End Set
        End Property

        ''' <summary>TEXTO, NUMERO, FECHA, SINO, CLAVE. Accepts the names or an enumFieldType value.</summary>
        Public Property FieldType As String
            Get
                Return m_FieldType
            End Get
            Set(value As String)
                Dim s As String = If(value, "").Trim
                Dim code As Integer
                If Integer.TryParse(s, code) AndAlso [Enum].IsDefined(GetType(ModEnums.enumFieldType), code) Then s = CType(code, ModEnums.enumFieldType).ToString
                m_FieldType = s.ToUpperInvariant
            End Set
        End Property

        Friend Function Copy() As CLS_Template_Fields
            Return CType(Me.MemberwiseClone(), CLS_Template_Fields)
        End Function

        ''' <summary>Stored fields matching every property of Criteria that is set (Id, TemplateId, FieldName, SectionType).</summary>
        Public Shared Function FindBy(ByVal Criteria As CLS_Template_Fields) As CLS_Template_Field_Collection
            Dim cs As String = BookEngine.DefaultConn(Nothing)
            Dim where As New List(Of String)
            Dim prm As New Dictionary(Of String, Object)
            If Criteria IsNot Nothing Then
                If Criteria.Id > 0 Then where.Add("id = @id") : prm("@id") = Criteria.Id
                If Criteria.TemplateId > 0 Then where.Add("template_id = @t") : prm("@t") = Criteria.TemplateId
                If Not String.IsNullOrEmpty(Criteria.FieldName) Then where.Add("fieldname = @f") : prm("@f") = Criteria.FieldName
                If Not String.IsNullOrEmpty(Criteria.SectionType) Then where.Add("sectiontype = @s") : prm("@s") = Criteria.SectionType
            End If
            Dim sql As String = "SELECT * FROM dbtemplate_fields" & If(where.Count > 0, " WHERE " & String.Join(" AND ", where), "") & " ORDER BY template_id, sectiontype DESC, tabindex, id"
            Dim result As New CLS_Template_Field_Collection
            For Each r As DataRow In BookEngine.WithRegistry(cs, Function() SqlHelper.ExecuteDatatable(sql, cs, prm)).Rows
                result.Add(FromRow(r))
            Next
            Return result
        End Function

        Private Shared Function FromRow(ByVal r As DataRow) As CLS_Template_Fields
            Dim S = Function(c As String) If(IsDBNull(r(c)), "", CStr(r(c)))
            Dim I = Function(c As String) If(IsDBNull(r(c)), 0, Convert.ToInt32(r(c)))
            Dim B = Function(c As String) Not IsDBNull(r(c)) AndAlso Convert.ToBoolean(r(c))
            Return New CLS_Template_Fields With {
                .Id = I("id"), .TemplateId = I("template_id"), .FieldName = S("fieldname"), .SectionType = S("sectiontype"),
                .FieldType = S("fieldtype"), .Description = S("description"), .Length = I("length"), .Width = I("width"),
                .Coord_X = I("coord_x"), .Coord_Y = I("coord_y"), .TabIndex = I("tabindex"), .BaseField = I("basefield"),
                .Letter = S("letter"), .Hide = B("hide"), .Read_Only = B("read_only"), .isMandatory = B("ismandatory"),
                .Unique = B("is_unique"), .DefaultValue = S("defaultvalue"), .HelpId = I("helpid"), .BindingField = S("bindingfield"),
                .BindingTable = I("bindingtable"), .isKeyField = B("iskeyfield"), .SpecialValidation = S("specialvalidation"),
                .SpecialFunction = S("specialfunction"), .AutomaticSpecialFunction = B("automaticspecialfunction"),
                .Formula = S("formula"), .CalculationOrder = I("calculationorder"), .isTotalizable = B("istotalizable"),
                .Definitive = B("definitive"), .ActualizaChecka = B("actualizachecka")}
        End Function

        ''' <summary>Inserts the field (Id = 0, TemplateId required) or updates it; returns its Id.</summary>
        Public Function Save() As Integer
            If Id = 0 AndAlso TemplateId <= 0 Then Throw New Exception(String.Format("CLS_Template_Fields.Save: el campo {0} no tiene plantilla.", FieldName))
            Dim cs As String = BookEngine.DefaultConn(Nothing)
            BookEngine.EnsureRegistry(cs)
            Dim prm As New Dictionary(Of String, Object) From {
                {"@id", Id}, {"@template_id", TemplateId}, {"@fieldname", If(FieldName, "")}, {"@sectiontype", If(String.IsNullOrEmpty(SectionType), "E", SectionType)},
                {"@fieldtype", FieldType}, {"@description", Description}, {"@length", Length}, {"@width", Width}, {"@coord_x", Coord_X},
                {"@coord_y", Coord_Y}, {"@tabindex", TabIndex}, {"@basefield", BaseField}, {"@letter", Letter}, {"@hide", Hide},
                {"@read_only", Read_Only}, {"@ismandatory", isMandatory}, {"@is_unique", Unique}, {"@defaultvalue", DefaultValue},
                {"@helpid", HelpId}, {"@bindingfield", BindingField}, {"@bindingtable", BindingTable}, {"@iskeyfield", isKeyField},
                {"@specialvalidation", SpecialValidation}, {"@specialfunction", SpecialFunction},
                {"@automaticspecialfunction", AutomaticSpecialFunction}, {"@formula", Formula}, {"@calculationorder", CalculationOrder},
                {"@istotalizable", isTotalizable}, {"@definitive", Definitive}, {"@actualizachecka", ActualizaChecka}}
            Dim cols As New List(Of String)
            For Each k As String In prm.Keys
                If k <> "@id" Then cols.Add(k.Substring(1))
            Next
            If Id > 0 Then
                Dim sets As New List(Of String)
                For Each c As String In cols
                    sets.Add(c & " = @" & c)
                Next
                SqlHelper.ExecuteNonQuery("UPDATE dbtemplate_fields SET " & String.Join(", ", sets) & " WHERE id = @id", cs, prm)
            Else
                Id = CInt(SqlHelper.ExecuteScalar(String.Format("INSERT INTO dbtemplate_fields ({0}) VALUES (@{1}); SELECT LAST_INSERT_ID();",
                                                                String.Join(", ", cols), String.Join(", @", cols)), cs, prm))
            End If
            Return Id
        End Function

    End Class

    ''' <summary>The fields of a template.</summary>
    Public Class CLS_Template_Field_Collection
        Inherits List(Of CLS_Template_Fields)

        ''' <summary>The field with that name in that section ("E"c, "E", enumSectionType); Nothing when absent.</summary>
        Public Function GetField(ByVal FieldName As String, ByVal SectionType As Object) As CLS_Template_Fields
            Dim probe As New CLS_Template_Fields With {.SectionType = Convert.ToString(If(TypeOf SectionType Is [Enum], CInt(SectionType), SectionType), CultureInfo.InvariantCulture)}
            For Each f As CLS_Template_Fields In Me
                If String.Equals(f.FieldName, FieldName, StringComparison.OrdinalIgnoreCase) AndAlso
                   (String.IsNullOrEmpty(probe.SectionType) OrElse String.Equals(If(String.IsNullOrEmpty(f.SectionType), "E", f.SectionType), probe.SectionType, StringComparison.OrdinalIgnoreCase)) Then Return f
            Next
            Return Nothing
        End Function
    End Class

End Namespace

' Stand-in for LORVAVEX.MINETRA.CoreFoundation.eBook (EntityObjects.CLS_BookInfo, BusinessLayer.CLS_Book,
' CLS_BookDataset, CLS_BookStructure) of the maker's framework (not available here): books registered in dbconf_bloq /
' dbmaestra and their tables, only the members the project calls.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

    ''' <summary>A book's registration.</summary>
    Public Class CLS_BookInfo
        Public Enum eStatus
            Inactive = 0
            Active = 1
        End Enum

        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property HeaderTableName As String = ""
        Public Property DetailTableName As String = ""
        Public Property IsForModule As Boolean
        Public Property ModuleName As String = ""
        Public Property TemplateId As Integer
        Public Property ActualFolio As Integer = 1
        Public Property InitialFolio As Integer = 1
        Public Property LastUser As String = ""
        Public Property Status As eStatus = eStatus.Active
        Public Property MandatoryProcess As String = ""
        Public Property MandatoryParameters As String = ""
        Public Property Report1 As String = ""
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    ''' <summary>Reads and saves book registrations.</summary>
    Public Class CLS_Book

        Private Const BookSelect As String =
            "SELECT b.cve_bloq, b.des_bloq, b.descripcion, b.estatus, b.fol_init, b.fol_act, b.modulo, b.is_for_module, b.template_id, b.last_user, " &
            "b.mandatory_process, b.mandatory_parameters, b.report1, m.tab_enc, m.tab_det FROM dbconf_bloq b INNER JOIN dbmaestra m ON m.cve_bloq = b.cve_bloq "

        Public Function GetBook(ByVal BookName As String) As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            Return Read("WHERE b.des_bloq = @k", If(BookName, "").Trim)
        End Function

        Public Function GetBook(ByVal BookId As Integer) As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            Return Read("WHERE b.cve_bloq = @k", BookId)
        End Function

        ''' <summary>Id of the book; 0 when it is not registered.</summary>
        Public Function GetId(ByVal BookName As String) As Integer
            Dim b = GetBook(BookName)
            Return If(b Is Nothing, 0, b.Id)
        End Function

        ''' <summary>Saves the registration data of an existing book; returns its Id.</summary>
        Public Function Save(ByVal Book As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo) As Integer
            If Book Is Nothing OrElse Book.Id <= 0 Then Throw New Exception("CLS_Book.Save: el book no está registrado.")
            Dim cs As String = BookEngine.DefaultConn(Nothing)
            SqlHelper.ExecuteNonQuery("UPDATE dbconf_bloq SET descripcion = @d, estatus = @e, modulo = @m, is_for_module = @f, last_user = @u, " &
                                      "mandatory_process = @mp, mandatory_parameters = @mpa, report1 = @r WHERE cve_bloq = @id", cs,
                                      BookEngine.P("@d", Book.Description, "@e", If(Book.Status = EntityObjects.CLS_BookInfo.eStatus.Active, "A", "I"),
                                                   "@m", Book.ModuleName, "@f", Book.IsForModule, "@u", Book.LastUser, "@mp", Book.MandatoryProcess,
                                                   "@mpa", Book.MandatoryParameters, "@r", Book.Report1, "@id", Book.Id))
            Return Book.Id
        End Function

        Private Function Read(ByVal Where As String, ByVal Key As Object) As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            Dim cs As String = BookEngine.DefaultConn(Nothing)
            Dim dt As DataTable = BookEngine.WithRegistry(cs, Function() SqlHelper.ExecuteDatatable(BookSelect & Where, cs, BookEngine.P("@k", Key)))
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r As DataRow = dt.Rows(0)
            Dim S = Function(c As String) If(IsDBNull(r(c)), "", CStr(r(c)))
            Return New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo With {
                .Id = CInt(r("cve_bloq")), .Name = S("des_bloq"), .Description = S("descripcion"),
                .Status = If(S("estatus") = "A", EntityObjects.CLS_BookInfo.eStatus.Active, EntityObjects.CLS_BookInfo.eStatus.Inactive),
                .InitialFolio = CInt(r("fol_init")), .ActualFolio = CInt(r("fol_act")), .ModuleName = S("modulo"),
                .IsForModule = Not IsDBNull(r("is_for_module")) AndAlso CBool(r("is_for_module")), .TemplateId = CInt(r("template_id")),
                .LastUser = S("last_user"), .MandatoryProcess = S("mandatory_process"), .MandatoryParameters = S("mandatory_parameters"),
                .Report1 = S("report1"), .HeaderTableName = S("tab_enc"), .DetailTableName = S("tab_det")}
        End Function

    End Class

    ''' <summary>
    ''' The header rows of a book that match a filter, for adding rows (HeaderTable.NewRow / Rows.Add) and writing them
    ''' back with Update. HeaderTable is Nothing when the book is not registered.
    ''' </summary>
    Public Class CLS_BookDataset

        Private ReadOnly m_Book As BookRegistration
        Private ReadOnly m_ConnString As String

        Public Property HeaderTable As DataTable

        Public Sub New(ByVal BookName As String, ByVal Filter As String)
            m_ConnString = BookEngine.DefaultConn(Nothing)
            m_Book = BookEngine.FindBook(BookName, m_ConnString)
            Load(Filter)
        End Sub

        Public Sub New(ByVal BookId As Integer, ByVal Filter As String)
            m_ConnString = BookEngine.DefaultConn(Nothing)
            m_Book = BookEngine.FindBook(BookId, m_ConnString)
            Load(Filter)
        End Sub

        Private Sub Load(ByVal Filter As String)
            If m_Book Is Nothing Then Return
            Dim sql As String = String.Format("SELECT * FROM {0}", BookEngine.Quote(m_Book.HeaderTable))
            If Not String.IsNullOrEmpty(Filter) AndAlso Filter.Trim.Length > 0 Then sql &= " WHERE " & Filter
            HeaderTable = SqlHelper.ExecuteDatatable(sql, m_ConnString)
            HeaderTable.TableName = m_Book.HeaderTable
        End Sub

        ''' <summary>Writes added (with the book's next num_doc), changed and deleted header rows.</summary>
        Public Function Update() As Integer
            If HeaderTable Is Nothing Then Return 0
            Dim cs As String = m_ConnString
            Dim book As BookRegistration = m_Book
            Dim count As Integer = SqlHelper.Atomic(cs, Function()
                Dim n As Integer = 0
                For Each row As DataRow In HeaderTable.Rows
                    Select Case row.RowState
                        Case DataRowState.Added
                            Dim values = BookEngine.ColumnValues(cs, book.HeaderTable, RowPairs(row, DataRowVersion.Current))
                            Dim numDoc As Integer = BookEngine.NextFolio(cs, book.Id)
                            Dim cve As Integer = BookEngine.InsertRow(cs, book.HeaderTable, values, BookEngine.P("num_doc", numDoc))
                            If HeaderTable.Columns.Contains("num_doc") Then row("num_doc") = numDoc
                            If HeaderTable.Columns.Contains("CVE_ENC") Then row("CVE_ENC") = cve
                            n += 1
                        Case DataRowState.Modified
                            Dim values = BookEngine.ColumnValues(cs, book.HeaderTable, RowPairs(row, DataRowVersion.Current))
                            n += BookEngine.UpdateRow(cs, book.HeaderTable, values, "CVE_ENC", row("CVE_ENC", DataRowVersion.Original))
                        Case DataRowState.Deleted
                            n += SqlHelper.ExecuteNonQuery(String.Format("DELETE FROM {0} WHERE CVE_ENC = @c", BookEngine.Quote(book.HeaderTable)), cs,
                                                           BookEngine.P("@c", row("CVE_ENC", DataRowVersion.Original)))
                    End Select
                Next
                Return n
            End Function)
            HeaderTable.AcceptChanges()
            Return count
        End Function

        Private Function RowPairs(ByVal row As DataRow, ByVal version As DataRowVersion) As IEnumerable(Of KeyValuePair(Of String, Object))
            Dim l As New List(Of KeyValuePair(Of String, Object))
            For Each c As DataColumn In HeaderTable.Columns
                Dim v As Object = row(c, version)
                If row.RowState = DataRowState.Added AndAlso IsDBNull(v) Then Continue For
                l.Add(New KeyValuePair(Of String, Object)(c.ColumnName, v))
            Next
            Return l
        End Function

    End Class

    ''' <summary>
    ''' What a module declares for one book: its registration data, description and template (the host's CLS_Template,
    ''' read late-bound here: Description, Version, Fields).
    ''' </summary>
    Public Class CLS_BookStructure

        Public ReadOnly Property AssemblyName As String
        Public ReadOnly Property Book As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
        Public ReadOnly Property Description As String
        Public ReadOnly Property Template As Object
        Friend ReadOnly Property TemplateDescription As String
        Friend ReadOnly Property TemplateVersion As String
        Friend ReadOnly Property Fields As CLS_Template_Field_Collection

        Public Sub New(ByVal AssemblyName As String, ByVal Book As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo, ByVal Description As String, ByVal Template As Object)
            Me.AssemblyName = AssemblyName
            Me.Book = Book
            Me.Description = Description
            Me.Template = Template
            If Template IsNot Nothing Then
                Me.TemplateDescription = CStr(If(Template.Description, ""))
                Me.TemplateVersion = CStr(If(Template.Version, ""))
                Me.Fields = CType(Template.Fields, CLS_Template_Field_Collection)
            End If
            If Me.Fields Is Nothing Then Me.Fields = New CLS_Template_Field_Collection
        End Sub

        ''' <summary>For the framework's own default books, which carry their field list directly.</summary>
        Friend Sub New(ByVal AssemblyName As String, ByVal Book As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo, ByVal Description As String,
                       ByVal TemplateDescription As String, ByVal Fields As CLS_Template_Field_Collection)
            Me.AssemblyName = AssemblyName
            Me.Book = Book
            Me.Description = Description
            Me.TemplateDescription = TemplateDescription
            Me.TemplateVersion = "1.0"
            Me.Fields = If(Fields, New CLS_Template_Field_Collection)
        End Sub

    End Class

End Namespace

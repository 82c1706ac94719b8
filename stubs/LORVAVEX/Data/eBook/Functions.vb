' Stand-in for LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer (Functions, CLS_MAESTRA, CLS_Conf_Bloq) of the maker's
' framework (not available here): book table names and record writes on MariaDB, only the members the project calls.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

    Public Module Functions

        ''' <summary>Physical header table of a book ("" when the book is not registered).</summary>
        Public Function GetHeaderTableName(ByVal BookName As String, Optional ByVal ConnString As String = Nothing) As String
            Dim b As BookRegistration = BookEngine.FindBook(BookName, ConnString)
            Return If(b Is Nothing, "", b.HeaderTable)
        End Function

        ''' <summary>Physical detail table of a book ("" when the book is not registered).</summary>
        Public Function GetDetailTableName(ByVal BookName As String, Optional ByVal ConnString As String = Nothing) As String
            Dim b As BookRegistration = BookEngine.FindBook(BookName, ConnString)
            Return If(b Is Nothing, "", b.DetailTable)
        End Function

        ''' <summary>
        ''' Writes a new record: the header gets the book's next num_doc, each detail line the header's CVE_ENC and
        ''' num_doc. Returns the new num_doc.
        ''' </summary>
        Public Function InsertinBook(ByVal BookName As String, ByVal HeaderValues As List(Of CLS_FieldValues), ByVal DetailValues As List(Of List(Of CLS_FieldValues)), ByVal ConnString As String) As Integer
            ConnString = BookEngine.DefaultConn(ConnString)
            Dim cs As String = ConnString
            Dim book As BookRegistration = BookEngine.RequireBook(BookName, cs)
            Return SqlHelper.Atomic(cs, Function()
                                            Dim values = BookEngine.ColumnValues(cs, book.HeaderTable, BookEngine.Pairs(HeaderValues))
                                            Dim numDoc As Integer = BookEngine.NextFolio(cs, book.Id)
                                            Dim cveEnc As Integer = BookEngine.InsertRow(cs, book.HeaderTable, values, BookEngine.P("num_doc", numDoc))
                                            BookEngine.InsertDetails(cs, book, cveEnc, numDoc, DetailValues)
                                            Return numDoc
                                        End Function)
        End Function

        ''' <summary>
        ''' Updates the header of record num_doc = Num_Doc. When DetailValues is given, that record's detail lines
        ''' are replaced by them (deleted, then inserted). Returns Num_Doc.
        ''' </summary>
        Public Function UpdateinBook(ByVal BookName As String, ByVal HeaderValues As List(Of CLS_FieldValues), ByVal DetailValues As List(Of List(Of CLS_FieldValues)), ByVal Num_Doc As Long, ByVal ConnString As String) As Integer
            ConnString = BookEngine.DefaultConn(ConnString)
            Dim cs As String = ConnString
            Dim book As BookRegistration = BookEngine.RequireBook(BookName, cs)
            Return SqlHelper.Atomic(cs, Function()
                                            Dim values = BookEngine.ColumnValues(cs, book.HeaderTable, BookEngine.Pairs(HeaderValues))
                                            BookEngine.UpdateRow(cs, book.HeaderTable, values, "num_doc", Num_Doc)
                                            If DetailValues IsNot Nothing Then
                                                Dim cve As Object = SqlHelper.ExecuteScalar(String.Format("SELECT CVE_ENC FROM {0} WHERE num_doc = @n LIMIT 1", BookEngine.Quote(book.HeaderTable)), cs, BookEngine.P("@n", Num_Doc))
                                                If cve IsNot Nothing AndAlso Not IsDBNull(cve) Then
                                                    SqlHelper.ExecuteNonQuery(String.Format("DELETE FROM {0} WHERE CVE_ENC = @c", BookEngine.Quote(book.DetailTable)), cs, BookEngine.P("@c", cve))
                                                    BookEngine.InsertDetails(cs, book, CInt(cve), CInt(Num_Doc), DetailValues)
                                                End If
                                            End If
                                            Return CInt(Num_Doc)
                                        End Function)
        End Function

    End Module

    ''' <summary>Table names of the books (dbmaestra).</summary>
    Public Class CLS_MAESTRA
        Public Property ConnectionString As String

        Public Function GetHeaderTableName(ByVal BookName As String) As String
            Return Functions.GetHeaderTableName(BookName, ConnectionString)
        End Function

        Public Function GetDetailTableName(ByVal BookName As String) As String
            Return Functions.GetDetailTableName(BookName, ConnectionString)
        End Function
    End Class

    ''' <summary>Book registrations (dbconf_bloq).</summary>
    Public Class CLS_Conf_Bloq
        ''' <summary>Id (cve_bloq) of the book; 0 when it is not registered.</summary>
        Public Function GetBookId(ByVal BookName As String) As Integer
            Dim b As BookRegistration = BookEngine.FindBook(BookName, Nothing)
            Return If(b Is Nothing, 0, b.Id)
        End Function
    End Class

    ''' <summary>
    ''' Template rows (dbtemplates, shared with the host half's CLS_Template / CLS_View); the fields are CLS_Template_Fields.
    ''' A book's main template is named like the book.
    ''' </summary>
    Public Class CLS_TemplateStore

        ''' <summary>Id of the template with that name; 0 when there is none.</summary>
        Public Shared Function GetTemplateId(ByVal Name As String) As Integer
            Dim cs As String = BookEngine.DefaultConn(Nothing)
            Dim v As Object = BookEngine.WithRegistry(cs, Function() SqlHelper.ExecuteScalar("SELECT id FROM dbtemplates WHERE name = @n ORDER BY id LIMIT 1", cs, BookEngine.P("@n", If(Name, ""))))
            Return If(v Is Nothing OrElse IsDBNull(v), 0, CInt(v))
        End Function

        ''' <summary>Row (id, name, description, book_id, parent_template, version) of a template; Nothing when there is none.</summary>
        Public Shared Function GetTemplate(ByVal Id As Integer) As DataRow
            Dim cs As String = BookEngine.DefaultConn(Nothing)
            Dim dt As DataTable = BookEngine.WithRegistry(cs, Function() SqlHelper.ExecuteDatatable("SELECT id, name, description, book_id, parent_template, version FROM dbtemplates WHERE id = @id", cs, BookEngine.P("@id", Id)))
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
        End Function

        ''' <summary>Inserts (Id = 0) or updates a template; returns its id.</summary>
        Public Shared Function SaveTemplate(ByVal Id As Integer, ByVal Name As String, ByVal Description As String, ByVal BookId As Integer, ByVal ParentTemplate As Integer, ByVal Version As String) As Integer
            Dim cs As String = BookEngine.DefaultConn(Nothing)
            BookEngine.EnsureRegistry(cs)
            Dim prm = BookEngine.P("@id", Id, "@n", If(Name, ""), "@d", Description, "@b", BookId, "@p", ParentTemplate, "@v", Version)
            If Id > 0 Then
                SqlHelper.ExecuteNonQuery("UPDATE dbtemplates SET name = @n, description = @d, book_id = @b, parent_template = @p, version = @v WHERE id = @id", cs, prm)
                Return Id
            End If
            Return CInt(SqlHelper.ExecuteScalar("INSERT INTO dbtemplates (name, description, book_id, parent_template, version) VALUES (@n, @d, @b, @p, @v); SELECT LAST_INSERT_ID();", cs, prm))
        End Function

    End Class

End Namespace

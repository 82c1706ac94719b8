Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects

Namespace ComprasCore.DataLayer
''' <summary>
''' Reads and writes price-list records, each holding a supplier key, an article key, a price and a
''' purchase date, in a book-based store. The read methods run a SELECT through SqlHelper and copy
''' the columns into CLS_ListaPreciosInfo objects: the GetEntityObject overloads take the first row,
''' and GetListaPrecios takes every row. The write methods put the entity's values into a list of
''' CLS_FieldValues and pass it, with BookName, to Functions.InsertinBook or Functions.UpdateinBook.
''' Each Insert and Update overload that takes ConnString sends the call to that database, while the
''' other overloads use CONFIG.SystemConnectionString. Every method catches any exception, writes a
''' message prefixed with the class and method name to the console, and throws a new Exception that
''' carries only that message text.
''' </summary>
Public Class CLS_ListaPreciosDAL
    ''' <summary>
    ''' Names the book. The reads pass it to GetHeaderTableName to find the physical table, and the
    ''' writes pass it to InsertinBook and UpdateinBook.
    ''' </summary>
    Public Const BookName As String = "COM_ListaPrecios"
    ''' <summary>
    ''' Used only by GetListaPrecios, which queries this literal name instead of resolving the table
    ''' from BookName.
    ''' </summary>
    Public Const HeaderTableName As String = "COM_ListaPreciosENC"
    Public Const DetailTableName As String = "COM_ListaPreciosDET"
    Public Const BindingName As String = "Binding-COM_ListaPrecios"
    Public Const SubSetName As String = "SubSet-COM_ListaPrecios"

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Looks up one record by document number. When no row matches, it returns a new, unfilled
    ''' CLS_ListaPreciosInfo instead of Nothing, so a caller cannot test for Nothing to detect a
    ''' miss.
    ''' </summary>
    Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_ListaPreciosInfo
        Try
            ' Resolves the header table from the book on every call, always through the system
            ' connection.
            Dim TableName As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
            ' The integer goes straight into the query text. For example, 42 gives "Select * from
            ' <table> where num_doc = 42".
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", TableName, Num_Doc), CONFIG.SystemConnectionString)
            Dim oObject As New CLS_ListaPreciosInfo
            ' Only row 0 is read, and any further matching rows are ignored. A DBNull in any of
            ' the five columns makes its CType throw, which the Catch below then wraps.
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                oObject.Id = CType(dt.Rows(0)("Num_Doc"), Integer)
                oObject.ClaveProveedor = CType(dt.Rows(0)("ClaveProveedor"), String)
                oObject.ClaveArticulo = CType(dt.Rows(0)("ClaveArticulo"), String)
                oObject.PrecioArticulo = CType(dt.Rows(0)("PrecioArticulo"), Double)
                oObject.FechaCompra = CType(dt.Rows(0)("FechaCompra"), Date)
            End If

            GetEntityObject = oObject

        Catch ex As Exception
            ' The wrapped message keeps the original text after the prefix, for example
            ' "CLS_ListaPreciosDAL.GetEntityObject: <original message>".
            Dim msg As String = String.Format("CLS_ListaPreciosDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Filtro is placed verbatim after WHERE, so it must be a valid SQL condition on the header
    ''' table's columns. For example, "ClaveProveedor = 'P01'" becomes "Select * from &lt;table&gt;
    ''' where ClaveProveedor = 'P01'".
    ''' </summary>
    Public Function GetEntityObject(ByVal Filtro As String) As CLS_ListaPreciosInfo
        Try
            Dim TableName As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where {1}", TableName, Filtro), CONFIG.SystemConnectionString)
            Dim oObject As New CLS_ListaPreciosInfo
            ' Follows the same first-row-only rule as the Num_Doc overload, and also returns an
            ' unfilled object when nothing matches.
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                oObject.Id = CType(dt.Rows(0)("Num_Doc"), Integer)
                oObject.ClaveProveedor = CType(dt.Rows(0)("ClaveProveedor"), String)
                oObject.ClaveArticulo = CType(dt.Rows(0)("ClaveArticulo"), String)
                oObject.PrecioArticulo = CType(dt.Rows(0)("PrecioArticulo"), Double)
                oObject.FechaCompra = CType(dt.Rows(0)("FechaCompra"), Date)

            End If

            GetEntityObject = oObject

        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ListaPreciosDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Loads every row of the header table into a list. An empty table gives an empty list, not
    ''' Nothing.
    ''' </summary>
    Public Function GetListaPrecios() As List(Of CLS_ListaPreciosInfo)
        Dim oListaPrecios As New List(Of CLS_ListaPreciosInfo)
        Try
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0}", HeaderTableName), CONFIG.SystemConnectionString)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                Dim i As Integer
                For i = 0 To dt.Rows.Count - 1
                    Dim oObject As New CLS_ListaPreciosInfo

                    ' Uses the same column-to-property mapping as GetEntityObject. A single row
                    ' with a null in any of these columns aborts the whole load through the Catch,
                    ' so no partial list is returned.
                    oObject.Id = CType(dt.Rows(i)("Num_Doc"), Integer)
                    oObject.ClaveProveedor = CType(dt.Rows(i)("ClaveProveedor"), String)
                    oObject.ClaveArticulo = CType(dt.Rows(i)("ClaveArticulo"), String)
                    oObject.PrecioArticulo = CType(dt.Rows(i)("PrecioArticulo"), Double)
                    oObject.FechaCompra = CType(dt.Rows(i)("FechaCompra"), Date)

                    oListaPrecios.Add(oObject)
                Next
            End If

            GetListaPrecios = oListaPrecios

        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ListaPreciosDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Sends only the four data columns and no Num_Doc value. The Integer returned is whatever
    ''' InsertinBook returns.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As CLS_ListaPreciosInfo) As Integer
        Try
            ' A Nothing entity raises an exception inside this Try, so the caller receives it
            ' already wrapped with the "CLS_ListaPreciosDAL.Insert:" prefix.
            If Not EntityObject Is Nothing Then

                Dim Columns As New List(Of CLS_FieldValues)
                With EntityObject
                    Columns.Add(New CLS_FieldValues("ClaveProveedor", .ClaveProveedor, ModEnums.FieldType.Text))
                    Columns.Add(New CLS_FieldValues("ClaveArticulo", .ClaveArticulo, ModEnums.FieldType.Text))
                    Columns.Add(New CLS_FieldValues("PrecioArticulo", .PrecioArticulo, ModEnums.FieldType.Number))
                    ' FieldType tags each value (Text, Number, Fecha) so InsertinBook receives the
                    ' kind of each column along with its name.
                    Columns.Add(New CLS_FieldValues("FechaCompra", .FechaCompra, ModEnums.FieldType.Fecha))
                End With

                Insert = Functions.InsertinBook(BookName, Columns, Nothing, CONFIG.SystemConnectionString)
            Else
                Throw New Exception("No recibí el parámetro de Estatus.")
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ListaPreciosDAL.Insert: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Works the same as the Insert above, except that the book insert goes to the database given
    ''' by ConnString.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As CLS_ListaPreciosInfo, ByVal ConnString As String) As Integer
        Try
            If Not EntityObject Is Nothing Then

                Dim Columns As New List(Of CLS_FieldValues)
                With EntityObject
                    Columns.Add(New CLS_FieldValues("ClaveProveedor", .ClaveProveedor, ModEnums.FieldType.Text))
                    Columns.Add(New CLS_FieldValues("ClaveArticulo", .ClaveArticulo, ModEnums.FieldType.Text))
                    Columns.Add(New CLS_FieldValues("PrecioArticulo", .PrecioArticulo, ModEnums.FieldType.Number))
                    Columns.Add(New CLS_FieldValues("FechaCompra", .FechaCompra, ModEnums.FieldType.Fecha))
                End With

                Insert = Functions.InsertinBook(BookName, Columns, Nothing, ConnString)
            Else
                Throw New Exception("No recibí el parámetro de Estatus.")
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ListaPreciosDAL.Insert: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Unlike Insert, this adds Num_Doc to the columns and also passes the same Id as the key of
    ''' the record to change.
    ''' </summary>
    Public Function Update(ByVal EntityObject As CLS_ListaPreciosInfo) As Integer
        Try
            If Not EntityObject Is Nothing Then
                ' The outer and inner With blocks both refer to EntityObject, so .Id below is the
                ' entity's Id.
                With EntityObject
                    Dim Columns As New List(Of CLS_FieldValues)
                    With EntityObject
                        Columns.Add(New CLS_FieldValues("Num_Doc", .Id, ModEnums.FieldType.Number))
                        Columns.Add(New CLS_FieldValues("ClaveProveedor", .ClaveProveedor, ModEnums.FieldType.Text))
                        Columns.Add(New CLS_FieldValues("ClaveArticulo", .ClaveArticulo, ModEnums.FieldType.Text))
                        Columns.Add(New CLS_FieldValues("PrecioArticulo", .PrecioArticulo, ModEnums.FieldType.Number))
                        Columns.Add(New CLS_FieldValues("FechaCompra", .FechaCompra, ModEnums.FieldType.Fecha))
                    End With
                    ' The record is chosen by .Id. An entity that GetEntityObject returned
                    ' unfilled has no Id set from the database.
                    Update = Functions.UpdateinBook(BookName, Columns, Nothing, .Id, CONFIG.SystemConnectionString)
                End With
            Else
                Throw New Exception("No recibí el parámetro de Estatus.")
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ListaPreciosDAL.Update: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Works the same as the Update above, except that the book update goes to the database given
    ''' by ConnString.
    ''' </summary>
    Public Function Update(ByVal EntityObject As CLS_ListaPreciosInfo, ByVal ConnString As String) As Integer
        Try
            If Not EntityObject Is Nothing Then
                With EntityObject
                    Dim Columns As New List(Of CLS_FieldValues)
                    With EntityObject
                        Columns.Add(New CLS_FieldValues("Num_Doc", .Id, ModEnums.FieldType.Number))
                        Columns.Add(New CLS_FieldValues("ClaveProveedor", .ClaveProveedor, ModEnums.FieldType.Text))
                        Columns.Add(New CLS_FieldValues("ClaveArticulo", .ClaveArticulo, ModEnums.FieldType.Text))
                        Columns.Add(New CLS_FieldValues("PrecioArticulo", .PrecioArticulo, ModEnums.FieldType.Number))
                        Columns.Add(New CLS_FieldValues("FechaCompra", .FechaCompra, ModEnums.FieldType.Fecha))
                    End With
                    ' Uses the same key and column list as the system-connection overload. Only
                    ' the target database differs.
                    Update = Functions.UpdateinBook(BookName, Columns, Nothing, .Id, ConnString)
                End With
            Else
                Throw New Exception("No recibí el parámetro de Estatus.")
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ListaPreciosDAL.Update: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

End Class
End Namespace

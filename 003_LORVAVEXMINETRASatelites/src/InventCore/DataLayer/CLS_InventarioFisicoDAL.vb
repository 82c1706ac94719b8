' Reads, writes and replicates physical inventory documents, each made of one header row and any
' number of detail rows. GetEntityObject builds a CLS_InventarioFisicoInfo from the header and
' detail tables that GetHeaderTableName and GetDetailTableName resolve for BookName. Insert and
' Update go the other way, turning the entity into lists of CLS_FieldValues and handing them to
' InsertinBook or UpdateinBook. Each has one overload on CONFIG.SystemConnectionString and one on
' a caller-supplied connection string. Replicate uses the second pair to copy a document into
' another database, updating or inserting depending on whether its header already exists there.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace InventCore.DataLayer
Public Class CLS_InventarioFisicoDAL


    ''' <summary>
    ''' BookName is the single key passed to every book helper in this class, so the table names
    ''' used in queries are looked up from it at run time rather than taken from the constants
    ''' below.
    ''' </summary>
    Public Const BookName As String = "INV_InventarioFisico"
    Public Const HeaderTableName As String = "INV_InventarioFisicoENC"
    Public Const DetailTableName As String = "INV_InventarioFisicoDET"
    Public Const BindingName As String = "Binding-INV_InventarioFisico"
    Public Const SubSetName As String = "SubSet-INV_InventarioFisico"
#Region "Constructores"
    Public Sub New()
    End Sub
#End Region
#Region "Metodos Generador"

    ''' <summary>
    ''' Returns a new entity even when no header row matches Num_Doc; in that case the header
    ''' properties keep their defaults and only detail rows, if any, are added.
    ''' </summary>
    Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_InventarioFisicoInfo
        Try
            Dim vNumDoc As Integer = Num_Doc
            'Variable para trabajar con la entidad general
            Dim vHeaderTableName As String = GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
            Dim vDetailTableName As String = GetDetailTableName(BookName, CONFIG.SystemConnectionString)
            Dim vConsulta As String = ""
            Dim vDataTable As DataTable
            'Obtenemos la entidad para enc
            vConsulta = String.Format("Select * from {0} where num_doc = {1}", vHeaderTableName, Num_Doc)
            vDataTable = SqlHelper.ExecuteDatatable(vConsulta, CONFIG.SystemConnectionString)
            Dim vResult As New CLS_InventarioFisicoInfo
            ' Header columns are copied directly from the first matching row without DBNull
            ' checks, unlike the detail columns below.
            If Not vDataTable Is Nothing AndAlso vDataTable.Rows.Count > 0 Then
                vResult.Id = vDataTable.Rows(0)("num_doc")
                vResult.FechaCaptura = vDataTable.Rows(0)("FechaCaptura")
                vResult.Estatus = vDataTable.Rows(0)("Estatus")
            End If
            'Obtenemos la entidad para det
            vConsulta = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", vDetailTableName, vNumDoc)
            vDataTable = SqlHelper.ExecuteDatatable(vConsulta, CONFIG.SystemConnectionString)
            Dim vDetailList As New List(Of CLS_InventarioFisicoDETInfo)
            Dim vDet As CLS_InventarioFisicoDETInfo
            If Not vDataTable Is Nothing AndAlso vDataTable.Rows.Count > 0 Then
                For Each vRow In vDataTable.Rows
                    vDet = New CLS_InventarioFisicoDETInfo
                    ' Each nullable detail column is mapped to a neutral value on DBNull: numbers
                    ' become 0 and text becomes an empty string, so a row with every column null
                    ' still produces a detail entry.
                    If IsDBNull(vRow("num_doc")) Then
                        vDet.Id = 0
                    Else
                        vDet.Id = vRow("num_doc")
                    End If
                    If IsDBNull(vRow("Articulo")) Then
                        vDet.Articulo = ""
                    Else
                        vDet.Articulo = vRow("Articulo")
                    End If
                    If IsDBNull(vRow("Descripcion")) Then
                        vDet.Descripcion = ""
                    Else
                        vDet.Descripcion = vRow("Descripcion")
                    End If
                    If IsDBNull(vRow("Existencia")) Then
                        vDet.Existencia = 0
                    Else
                        vDet.Existencia = vRow("Existencia")
                    End If
                    If IsDBNull(vRow("PrecioPromedio")) Then
                        vDet.PrecioPromedio = 0
                    Else
                        vDet.PrecioPromedio = vRow("PrecioPromedio")
                    End If
                    If IsDBNull(vRow("Unidades")) Then
                        vDet.Unidades = 0
                    Else
                        vDet.Unidades = vRow("Unidades")
                    End If
                    If IsDBNull(vRow("Diferencia")) Then
                        vDet.Diferencia = 0
                    Else
                        vDet.Diferencia = vRow("Diferencia")
                    End If

                    ' Detail items are appended to vResult.Detalle in the order the query returns
                    ' rows, since no ORDER BY is given.
                    vResult.Detalle.Add(vDet)
                Next
            End If
            Return vResult
        Catch ex As Exception
            Dim MsgError As String = String.Format("CLS_InventarioFisicoDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(MsgError)
            Throw New Exception(MsgError)
        End Try
    End Function

    ''' <summary>
    ''' Builds one header field list and one field list per detail item, then returns whatever
    ''' Integer InsertinBook returns for them.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As CLS_InventarioFisicoInfo) As Integer
        Try
            If Not EntityObject Is Nothing Then
                Dim ConnectionString As String = CONFIG.SystemConnectionString
                Dim HeaderDictionary As New List(Of CLS_FieldValues)
                Dim DetailDictionary As List(Of CLS_FieldValues)
                With EntityObject
                    ' The header list carries no num_doc field, so the document number is not
                    ' taken from EntityObject.Id on insert; the detail lists also carry none,
                    ' leaving the header-detail link to InsertinBook.
                    HeaderDictionary.Add(New CLS_FieldValues("FechaCaptura", .FechaCaptura, FieldType.DateTime))
                    HeaderDictionary.Add(New CLS_FieldValues("Estatus", .Estatus, FieldType.NumberT))
                End With
                Dim DetailsDictionary As New List(Of List(Of CLS_FieldValues))
                For Each vItem In EntityObject.Detalle
                    DetailDictionary = New List(Of CLS_FieldValues)
                    With vItem
                        DetailDictionary.Add(New CLS_FieldValues("Unidades", .Unidades, FieldType.NumberT))
                        ' Articulo and Descripcion use the two-argument CLS_FieldValues
                        ' constructor, with no FieldType, unlike the numeric and date fields.
                        DetailDictionary.Add(New CLS_FieldValues("Articulo", .Articulo))
                        DetailDictionary.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                        DetailDictionary.Add(New CLS_FieldValues("Existencia", .Existencia, FieldType.NumberT))
                        DetailDictionary.Add(New CLS_FieldValues("PrecioPromedio", .PrecioPromedio, FieldType.NumberT))
                        DetailDictionary.Add(New CLS_FieldValues("Diferencia", .Diferencia, FieldType.NumberT))
                    End With
                    ' One inner list per detail item, in the same order as EntityObject.Detalle;
                    ' an empty Detalle sends an empty outer list with the header.
                    DetailsDictionary.Add(DetailDictionary)
                Next
                Return InsertinBook(BookName, HeaderDictionary, DetailsDictionary, ConnectionString)
            Else
                ' This exception is raised inside the Try, so the caller receives it wrapped as
                ' "CLS_InventarioFisicoDAL.Insert: No recibí el parámetro de Inventario Fisico."
                Throw New Exception("No recibí el parámetro de Inventario Fisico.")
            End If
        Catch ex As Exception
            Dim MsgError As String = String.Format("CLS_InventarioFisicoDAL.Insert: {0}", ex.Message)
            Console.WriteLine(MsgError)
            Throw New Exception(MsgError)
        End Try
    End Function
    ''' <summary>
    ''' Same field mapping as the overload above, but writes through ConnString instead of the
    ''' system connection; Replicate depends on this overload to target another database.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As CLS_InventarioFisicoInfo, ByVal ConnString As String) As Integer
        Try
            If Not EntityObject Is Nothing Then
                Dim ConnectionString As String = ConnString
                Dim HeaderDictionary As New List(Of CLS_FieldValues)
                Dim DetailDictionary As List(Of CLS_FieldValues)
                With EntityObject
                    HeaderDictionary.Add(New CLS_FieldValues("FechaCaptura", .FechaCaptura, FieldType.DateTime))
                    HeaderDictionary.Add(New CLS_FieldValues("Estatus", .Estatus, FieldType.NumberT))
                End With
                Dim DetailsDictionary As New List(Of List(Of CLS_FieldValues))
                For Each vItem In EntityObject.Detalle
                    DetailDictionary = New List(Of CLS_FieldValues)
                    With vItem
                        DetailDictionary.Add(New CLS_FieldValues("Unidades", .Unidades, FieldType.NumberT))
                        DetailDictionary.Add(New CLS_FieldValues("Articulo", .Articulo))
                        DetailDictionary.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                        DetailDictionary.Add(New CLS_FieldValues("Existencia", .Existencia, FieldType.NumberT))
                        DetailDictionary.Add(New CLS_FieldValues("PrecioPromedio", .PrecioPromedio, FieldType.NumberT))
                        DetailDictionary.Add(New CLS_FieldValues("Diferencia", .Diferencia, FieldType.NumberT))
                    End With
                    DetailsDictionary.Add(DetailDictionary)
                Next
                Return InsertinBook(BookName, HeaderDictionary, DetailsDictionary, ConnectionString)
            Else
                Throw New Exception("No recibí el parámetro de Inventario Fisico.")
            End If
        Catch ex As Exception
            Dim MsgError As String = String.Format("CLS_InventarioFisicoDAL.Insert: {0}", ex.Message)
            Console.WriteLine(MsgError)
            Throw New Exception(MsgError)
        End Try
    End Function

    ''' <summary>
    ''' Unlike Insert, the header list starts with num_doc taken from EntityObject.Id, and the same
    ''' Id is also passed to UpdateinBook as a separate argument.
    ''' </summary>
    Public Function Update(ByVal EntityObject As CLS_InventarioFisicoInfo) As Integer
        Try
            If Not EntityObject Is Nothing Then
                With EntityObject
                    Dim ConnectionString As String = CONFIG.SystemConnectionString
                    Dim HeaderDictionary As New List(Of CLS_FieldValues)
                    Dim DetailDictionary As List(Of CLS_FieldValues)
                    ' This inner With refers to the same EntityObject as the outer one; the outer
                    ' block is what supplies .Id in the UpdateinBook call.
                    With EntityObject
                        HeaderDictionary.Add(New CLS_FieldValues("num_doc", .Id, FieldType.NumberT))
                        HeaderDictionary.Add(New CLS_FieldValues("FechaCaptura", .FechaCaptura, FieldType.DateTime))
                        HeaderDictionary.Add(New CLS_FieldValues("Estatus", .Estatus, FieldType.NumberT))
                    End With
                    Dim DetailsDictionary As New List(Of List(Of CLS_FieldValues))
                    ' Each detail list is built from the current Detalle collection, so the item
                    ' field order and mapping match Insert exactly.
                    For Each vItem In EntityObject.Detalle
                        DetailDictionary = New List(Of CLS_FieldValues)
                        With vItem
                            DetailDictionary.Add(New CLS_FieldValues("Unidades", .Unidades, FieldType.NumberT))
                            DetailDictionary.Add(New CLS_FieldValues("Articulo", .Articulo))
                            DetailDictionary.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                            DetailDictionary.Add(New CLS_FieldValues("Existencia", .Existencia, FieldType.NumberT))
                            DetailDictionary.Add(New CLS_FieldValues("PrecioPromedio", .PrecioPromedio, FieldType.NumberT))
                            DetailDictionary.Add(New CLS_FieldValues("Diferencia", .Diferencia, FieldType.NumberT))
                        End With
                        DetailsDictionary.Add(DetailDictionary)
                    Next
                    ' The Integer returned is whatever UpdateinBook returns for BookName and this
                    ' Id.
                    Return UpdateinBook(BookName, HeaderDictionary, DetailsDictionary, .Id, ConnectionString)
                End With
            Else
                Throw New Exception("No recibí el parámetro de Inventario Fisico.")
            End If
        Catch ex As Exception
            Dim MsgError As String = String.Format("CLS_InventarioFisicoDAL.Update: {0}", ex.Message)
            Console.WriteLine(MsgError)
            Throw New Exception(MsgError)
        End Try
    End Function

    ''' <summary>
    ''' Same mapping as the Update above, but runs on ConnString, which lets Replicate update a
    ''' document in another database.
    ''' </summary>
    Public Function Update(ByVal EntityObject As CLS_InventarioFisicoInfo, ByVal ConnString As String) As Integer
        Try
            If Not EntityObject Is Nothing Then
                With EntityObject
                    Dim ConnectionString As String = ConnString
                    Dim HeaderDictionary As New List(Of CLS_FieldValues)
                    Dim DetailDictionary As List(Of CLS_FieldValues)
                    With EntityObject
                        HeaderDictionary.Add(New CLS_FieldValues("num_doc", .Id, FieldType.NumberT))
                        HeaderDictionary.Add(New CLS_FieldValues("FechaCaptura", .FechaCaptura, FieldType.DateTime))
                        HeaderDictionary.Add(New CLS_FieldValues("Estatus", .Estatus, FieldType.NumberT))
                    End With
                    Dim DetailsDictionary As New List(Of List(Of CLS_FieldValues))
                    For Each vItem In EntityObject.Detalle
                        DetailDictionary = New List(Of CLS_FieldValues)
                        With vItem
                            DetailDictionary.Add(New CLS_FieldValues("Unidades", .Unidades, FieldType.NumberT))
                            DetailDictionary.Add(New CLS_FieldValues("Articulo", .Articulo))
                            DetailDictionary.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                            DetailDictionary.Add(New CLS_FieldValues("Existencia", .Existencia, FieldType.NumberT))
                            DetailDictionary.Add(New CLS_FieldValues("PrecioPromedio", .PrecioPromedio, FieldType.NumberT))
                            DetailDictionary.Add(New CLS_FieldValues("Diferencia", .Diferencia, FieldType.NumberT))
                        End With
                        DetailsDictionary.Add(DetailDictionary)
                    Next
                    Return UpdateinBook(BookName, HeaderDictionary, DetailsDictionary, .Id, ConnectionString)
                End With
            Else
                Throw New Exception("No recibí el parámetro de Inventario Fisico.")
            End If
        Catch ex As Exception
            Dim MsgError As String = String.Format("CLS_InventarioFisicoDAL.Update: {0}", ex.Message)
            Console.WriteLine(MsgError)
            Throw New Exception(MsgError)
        End Try
    End Function

    ''' <summary>
    ''' Copies a document into the database behind ConnString: it looks up the header there by
    ''' EntityObject.Id and sends the document to Update when a row exists, or to Insert otherwise.
    ''' </summary>
    Public Function Replicate(ByVal EntityObject As CLS_InventarioFisicoInfo, ByVal ConnString As String) As Integer
        Dim vResult As Integer = 0
        Try
            ' The header table name is resolved against ConnString, not the system connection, so
            ' the existence check looks at the target database.
            Dim vHeaderTableName As String = GetHeaderTableName(BookName, ConnString)
            ' A Nothing EntityObject fails here when .Id is read, before Insert or Update can run
            ' their own null check, and the error surfaces with the Replicate prefix.
            Dim vDataTable As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", vHeaderTableName, EntityObject.Id), ConnString)
            If Not vDataTable Is Nothing AndAlso vDataTable.Rows.Count > 0 Then
                vResult = Update(EntityObject, ConnString)
            Else
                ' Because Insert does not send num_doc, the row created on the target is not given
                ' EntityObject.Id by this class.
                vResult = Insert(EntityObject, ConnString)
            End If
            Return vResult
        Catch ex As Exception
            ' Errors from Update or Insert are wrapped again here, so a failure reads, for
            ' example, "CLS_InventarioFisicoDAL.Replicate: CLS_InventarioFisicoDAL.Update: "
            ' followed by the underlying message.
            Dim MsgError As String = String.Format("CLS_InventarioFisicoDAL.Replicate: {0}", ex.Message)
            Console.WriteLine(MsgError)
            Throw New Exception(MsgError)
        End Try
    End Function
#End Region
End Class
End Namespace

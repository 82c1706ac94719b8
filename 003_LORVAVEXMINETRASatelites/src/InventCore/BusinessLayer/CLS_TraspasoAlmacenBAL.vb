' Defines the business layer for warehouse transfer documents. It describes the book's template
' fields and structure, saves and loads transfer records through a data-access object, and creates
' on demand the stored subsets, status filters and field help links the book uses.
' GetTemplateFieldCollection feeds GetBookStructure, which adds the header and detail table names
' around those fields. GetOrCreateSubsetActivos and GetOrCreateSubsetHistoricos each look up a
' subset by code and build one only when none exists, taking its filter from GetFilter_Estatus
' with status 0 or 1. Those methods and AyudaTraspasoAlmacen read the book by BookName, so they
' depend on the book already being registered under that name.
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports System.Reflection.Assembly
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Namespace InventCore.BusinessLayer
Public Class CLS_TraspasoAlmacenBAL

    ''' <summary>
    ''' Book name shared by every lookup in this class. The binding and subset names are built from
    ''' it, giving for example "SubSet-INV_TraspasoAlmacen", to which the subset methods append
    ''' "-Activo" or "-Historico" to form their codes.
    ''' </summary>
    Public Const BookName As String = "INV_TraspasoAlmacen"
    Public Const BindingName As String = "Binding-" & BookName
    Public Const SubSetName As String = "SubSet-" & BookName

    ''' <summary>
    ''' Data-access object created once per instance in the constructor and used by Save and
    ''' GetEntityObject.
    ''' </summary>
    Private m_EntityObjectDAL As CLS_TraspasoAlmacenDAL
    '(Requerido para Generación de Versionamiento)
    Public Const TemplateVersion As String = "4.0.5.6"
    '(Requerido para Generación de Versionamiento)

    Public Sub New()
        m_EntityObjectDAL = New CLS_TraspasoAlmacenDAL()

    End Sub

    ''' <summary>
    ''' Builds the template fields in display order. First come five header fields placed down one
    ''' column at X 5, with Y stepping by 20 from 25 to 105. Then come five detail fields that are
    ''' given no coordinates. A new collection and new field objects are built on every call.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Dim Result As New CLS_Template_Field_Collection

        'Campos base del biblioteca
        Dim tplf As New eBook.BusinessLayer.CLS_Template_Fields

        tplf = New eBook.BusinessLayer.CLS_Template_Fields()
        'SectionType, Número de Campo, GroupName, Description, Length, Letter, Read_Only, Hide, isMandatory, TabIndex, Width
        tplf.BaseField = 1
        tplf.Coord_X = 5 : tplf.Coord_Y = 25
        ' Almacen is the only mandatory header field, and the only field whose section is set
        ' through the Section enumeration rather than the letter codes used below.
        tplf.Description = "Almacén" : tplf.FieldName = "Almacen"
        tplf.FieldType = "TEXTO" : tplf.Hide = False : tplf.isMandatory = True
        tplf.Length = 50  : tplf.Letter = "" : tplf.Read_Only = False
        tplf.SectionType = Section.Encabezado : tplf.TabIndex = 5 : tplf.Unique = False : tplf.Width = 112
        Result.Add(tplf)

        tplf = New eBook.BusinessLayer.CLS_Template_Fields()
        'SectionType, Número de Campo, Description, Length, Letter, DefaultValue, TabIndex, Width
        tplf.BaseField = 2
        tplf.Coord_X = 5 : tplf.Coord_Y = 45
        tplf.Description = "Documento Entrada" : tplf.FieldName = "DocEntrada"
        tplf.FieldType = "NUMERO" : tplf.Hide = False : tplf.isMandatory = False
        tplf.Length = 50 : tplf.Letter = "A" : tplf.Read_Only = False
        ' DocEntrada runs its special function automatically. The function is referenced here only
        ' by its name string.
        tplf.DefaultValue = "" : tplf.SectionType = "E" : tplf.TabIndex = 10
        tplf.Width = 112
        tplf.SpecialValidation = ""
        tplf.SpecialFunction = "Inventarios_ValidaEntradaTraspaso"
        tplf.AutomaticSpecialFunction = True
        Result.Add(tplf)

        tplf = New eBook.BusinessLayer.CLS_Template_Fields()
        'SectionType, Número de Campo, Description, Length, Letter, DefaultValue, TabIndex, Width
        tplf.Coord_X = 5 : tplf.Coord_Y = 65
        tplf.Description = "Estatus"
        tplf.FieldName = "Estatus"
        tplf.FieldType = "NUMERO"
        ' Estatus is hidden and defaults to "0", the same value the active subset's filter
        ' selects. A new document with the default status therefore matches that subset rather
        ' than the historic one, which filters on 1.
        tplf.Hide = True
        tplf.isMandatory = False
        tplf.Length = 50
        tplf.Letter = "B"
        tplf.Read_Only = False
        tplf.DefaultValue = "0"
        tplf.SectionType = "E"
        tplf.TabIndex = 15
        tplf.Width = 112
        Result.Add(tplf)

        tplf = New eBook.BusinessLayer.CLS_Template_Fields()
        'SectionType, Número de Campo, Description, Length, Letter, DefaultValue, TabIndex, Width
        tplf.Coord_X = 5 : tplf.Coord_Y = 85
        tplf.Description = "Observaciones 1"
        tplf.FieldName = "Observaciones1"
        tplf.FieldType = "TEXTO"
        tplf.Hide = False
        tplf.isMandatory = False
        tplf.Length = 400
        tplf.Read_Only = False
        tplf.DefaultValue = ""
        tplf.SectionType = "E"
        tplf.TabIndex = 20
        tplf.Width = 400
        Result.Add(tplf)

        tplf = New eBook.BusinessLayer.CLS_Template_Fields()
        'SectionType, Número de Campo, Description, Length, Letter, DefaultValue, TabIndex, Width
        tplf.Coord_X = 5 : tplf.Coord_Y = 105
        tplf.Description = "Observaciones 2"
        tplf.FieldName = "Observaciones2"
        tplf.FieldType = "TEXTO"
        tplf.Hide = False
        tplf.isMandatory = False
        tplf.Length = 400
        tplf.Read_Only = False
        tplf.DefaultValue = ""
        tplf.SectionType = "E"
        tplf.TabIndex = 25
        tplf.Width = 400
        Result.Add(tplf)

        'EncabezadoAuxiliar (sin declaraciones)

        'DetallesCampos
        tplf = New eBook.BusinessLayer.CLS_Template_Fields()
        ' Detail section starts here. Its tab indexes run from 20 to 40, so 20 and 25 repeat
        ' values already given to the two observation fields in the header.
        tplf.Description = "Artículo"
        tplf.FieldName = "Articulo"
        tplf.FieldType = "TEXTO"
        tplf.Hide = False
        tplf.isMandatory = True
        tplf.Length = 50
        tplf.Letter = ""
        tplf.Read_Only = False
        tplf.SectionType = "D"

        tplf.TabIndex = 20
        tplf.Width = 112
        ' Articulo and Unidades are checked by named special validations. Descripcion, Existencia
        ' and PrecioPromedio are read-only, so the user does not type them.
        tplf.SpecialValidation = "Inventarios_ValidaClaveTraspaso"
        Result.Add(tplf)

        tplf = New eBook.BusinessLayer.CLS_Template_Fields()
        tplf.Description = "Unidades"
        tplf.FieldName = "Unidades"
        tplf.FieldType = "NUMERO"
        tplf.Hide = False
        tplf.isMandatory = False
        tplf.Length = 50
        tplf.Letter = "C"
        tplf.Read_Only = False
        tplf.SectionType = "D"

        tplf.TabIndex = 25
        tplf.SpecialValidation = "Inventarios_ValidaUnidadTraspaso"
        tplf.Width = 110
        Result.Add(tplf)

        tplf = New eBook.BusinessLayer.CLS_Template_Fields()
        tplf.Description = "Descripción"
        tplf.FieldName = "Descripcion"
        tplf.FieldType = "TEXTO"
        tplf.Hide = False
        tplf.isMandatory = False
        tplf.Length = 200
        tplf.Letter = ""
        tplf.Read_Only = True
        tplf.SectionType = "D"
        tplf.TabIndex = 30
        tplf.Width = 200
        Result.Add(tplf)

        tplf = New eBook.BusinessLayer.CLS_Template_Fields()
        tplf.Description = "Existencia Actual"
        tplf.FieldName = "Existencia"
        tplf.FieldType = "NUMERO"
        tplf.Hide = False
        tplf.isMandatory = False
        tplf.Length = 50
        tplf.Letter = "D"
        tplf.Read_Only = True
        tplf.SectionType = "D"
        tplf.TabIndex = 35
        tplf.Width = 110
        Result.Add(tplf)

        tplf = New eBook.BusinessLayer.CLS_Template_Fields()
        tplf.Description = "Precio Promedio"
        tplf.FieldName = "PrecioPromedio"
        tplf.FieldType = "NUMERO"
        tplf.Hide = False
        tplf.isMandatory = False
        tplf.Length = 50
        tplf.Letter = "E"
        tplf.Read_Only = True
        tplf.SectionType = "D"
        tplf.TabIndex = 40
        tplf.Width = 110
        Result.Add(tplf)

        Return Result
    End Function

    '==========================================================================================================
    'Obtiene las Caracteristicas del Libro de CLS_TraspasoAlmacen
    '==========================================================================================================
    Public Function GetBookStructure(ByVal AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure

        ' Starts as Nothing. A failure below is rethrown with the method name prefixed and the
        ' original kept as the inner exception, so a caught error never turns into a Nothing
        ' return.
        GetBookStructure = Nothing
        Try

            Dim BI As New eBook.EntityObjects.CLS_BookInfo
            With BI
                .Description = "Traspaso entre Almacenes"
                .HeaderTableName = "INV_TraspasoAlmacenENC"
                .DetailTableName = "INV_TraspasoAlmacenDET"
                .Name = BookName
            End With

            Dim TMP As New eBook.BusinessLayer.CLS_Template
            TMP.Description = "Traspaso entre Almacenes"
            TMP.Fields = GetTemplateFieldCollection()
            TMP.PnlHeight = 160

            Dim BS As New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BI, "Book para el traspaco de articulos entre almacenes de Inventarios.", TMP)
            GetBookStructure = BS
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_TraspasoAlmacenBAL.GetBookStructure: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Inserts when Id is 0 and returns the value Insert yields; otherwise it updates and returns
    ''' the existing Id. A Nothing argument raises an exception that the Catch below also handles.
    ''' Every failure is written to the console and reaches the caller as a new Exception whose
    ''' message is prefixed with the method name; only the message of the original is carried over.
    ''' </summary>
    Public Function Save(ByVal EntityObject As CLS_TraspasoAlmacenInfo) As Integer
        Dim Result As Integer = 0
        Try
            If Not EntityObject Is Nothing Then
                With EntityObject
                    If .Id = 0 Then 'insert
                        Result = m_EntityObjectDAL.Insert(EntityObject)
                    Else 'Update
                        m_EntityObjectDAL.Update(EntityObject)
                        Result = .Id
                    End If
                End With
                Return Result
            Else
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_TraspasoAlmacenBAL.Save: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Loads a transfer document by number through the data-access object. Whatever the data layer
    ''' returns is passed through unchanged, and errors are logged and rethrown the same way as in
    ''' Save.
    ''' </summary>
    Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_TraspasoAlmacenInfo
        Try
            Return m_EntityObjectDAL.GetEntityObject(Num_Doc)
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_TraspasoAlmacenBAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Returns the stored active subset for this book, creating and saving it the first time. The
    ''' lookup by code runs before the Try, so its own errors are not wrapped. When the subset is
    ''' missing and the book id is not positive, nothing is created and Nothing is returned.
    ''' </summary>
    Function GetOrCreateSubsetActivos() As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
        Dim resg As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing
        Dim bal As New eBook.BusinessLayer.InternalBooks.CLS_SubSet
        Dim res As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = bal.GetSubSetConfiguration(SubSetName & "-Activo")
        Try

            If res IsNot Nothing Then
                resg = res
            Else
                Dim template As New eBook.BusinessLayer.CLS_Book
                Dim BI As CLS_BookInfo = template.GetBook(BookName)
                Dim BookId As Integer = template.GetId(BookName)

                If BookId > 0 Then

                    Dim cp1 As eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo
                    Dim cp2 As eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo
                    Dim processList As New List(Of eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo)

                    ' Used only to fetch the report id placed into the first process's parameters.
                    Dim rbal As New eBook.BusinessLayer.CLS_ReportBAL
                    'definir los procesos asociados al libro.

                    res = New eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

                    cp1 = New eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo
                    cp1.ProcessName = "Reporte Traspaso de Almacén"
                    cp1.FullPath = "reportesx.exe"
                    ' With a report id of, say, 12 the parameters read "&USR &PWD 12 &NUM_DOC".
                    ' The ampersand tokens stay in the string literally.
                    cp1.Parameters = String.Format("&USR &PWD {0} &NUM_DOC", rbal.GetId("inv_traspasoAlmacen"))
                    cp1.UpdateAfterExecution = True
                    cp1.Visible = True
                    processList.Add(cp1)

                    cp2 = New eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo
                    cp2.ProcessName = "Generar Poliza de Traspaso"
                    cp2.FullPath = "invent.exe"
                    ' Same pattern, with the literal TRASPASO in place of a report id.
                    cp2.Parameters = String.Format("&USR &PWD {0} &NUM_DOC", "TRASPASO")
                    cp2.UpdateAfterExecution = True
                    cp2.Visible = True
                    processList.Add(cp2)

                    res.AllowEdit = True
                    res.AllowNew = True
                    res.Code = SubSetName & "-Activo"
                    res.DisplayEmailButton = False
                    res.DisplayExcelButton = False
                    res.DisplayPreviewButton = False
                    res.SourceId = BookId
                    res.SourceType = eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Libro
                    res.Title = "Salida por Traspaso Activos"
                    ' The filter is keyed on the book's template id and selects status 0.
                    ' GetFilter_Estatus reuses a stored filter with the same description instead
                    ' of creating another.
                    res.FilterId = GetFilter_Estatus(BI.TemplateId, 0)
                    res.Processes = processList
                    ' The id returned by Save is stored on the subset before it is returned, so
                    ' callers receive the persisted identity.
                    res.Id = bal.Save(res)
                    resg = res
                End If

            End If

            Return resg

        Catch ex As Exception
            Dim msg As String = String.Format("CLS_InventarioFisicoBAL.GetOrCreateSubsetActivos: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function

    ''' <summary>
    ''' Same find-or-create as the active subset, but for status 1. This subset is read-only, allows
    ''' no new rows, shows the Excel and preview buttons, and has no processes. It has no Try, so
    ''' errors from the lookups and Save reach the caller unchanged. When the book id is not
    ''' positive, Nothing is returned.
    ''' </summary>
    Function GetOrCreateSubsetHistoricos() As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
        Dim bal As New eBook.BusinessLayer.InternalBooks.CLS_SubSet
        Dim res As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = bal.GetSubSetConfiguration(SubSetName & "-Historico")
        GetOrCreateSubsetHistoricos = Nothing
        If res IsNot Nothing Then
            GetOrCreateSubsetHistoricos = res
        Else
            Dim template As New eBook.BusinessLayer.CLS_Book
            Dim BI As CLS_BookInfo = template.GetBook(BookName)
            Dim BookId As Integer = template.GetId(BookName)

            If BookId > 0 Then
                res = New eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                res.AllowEdit = True
                res.AllowNew = False
                res.ReadOnly = True
                res.Code = SubSetName & "-Historico"
                res.DisplayEmailButton = False
                res.DisplayExcelButton = True
                res.DisplayPreviewButton = True
                res.SourceId = BookId
                res.SourceType = eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Libro
                res.Title = "Salida por Traspaso Historico"
                res.FilterId = GetFilter_Estatus(BI.TemplateId, 1)

                res.Id = bal.Save(res)
                GetOrCreateSubsetHistoricos = res
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the id of the filter described as "Salida por Traspaso : &lt;status&gt; Book:
    ''' &lt;id&gt;", building it on first use. For Estatus 1 and id 7 the description is "Salida por
    ''' Traspaso : 1 Book: 7". A new filter then gets the selection "[Estatus] = 1" and one detail
    ''' row comparing header field Estatus with 1. Matching is by description alone, so changing
    ''' that text would create new filters instead of reusing the stored ones.
    ''' </summary>
    Function GetFilter_Estatus(ByVal BookId As Integer, ByVal Estatus As Integer) As Integer
        Try
            Dim ftroColl As New eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters
            ftroColl.FilterDescription = "Salida por Traspaso : " & Estatus.ToString & " Book: " & BookId.ToString

            ' Only the description is set when searching, and the first match wins if several
            ' share it.
            Dim lista As List(Of eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters) = eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(ftroColl)
            If lista IsNot Nothing AndAlso lista.Count > 0 Then
                GetFilter_Estatus = lista(0).FilterId
            Else
                ftroColl.FilterDescription = "Salida por Traspaso : " & Estatus.ToString & " Book: " & BookId.ToString
                ftroColl.TemplateId = BookId
                ftroColl.FilterSelection = "[Estatus] = " & Estatus.ToString

                Dim ftro As New eBook.BusinessLayer.CLS_TemplateFilters_Detail
                ftro.VariableName = "@ftro1"
                ftro.Concatena = "Y"
                ftro.FieldName = "Estatus"
                ftro.FieldDescription = "Estatus"
                ftro.FieldBookType = "NUMERO"
                ftro.SectionType = "E"
                ftro.Operator = "="
                ftro.DefValue = Estatus.ToString

                ftroColl.FilterCollection = New List(Of eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                ftroColl.FilterCollection.Add(ftro)
                ' The new filter's id is whatever Save returns.
                GetFilter_Estatus = ftroColl.Save()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    '#############################################################################################
    Public Sub AyudaTraspasoAlmacen()
        ' Reads the book before the Try. The template id it carries scopes every field search
        ' below.
        Dim Book As CLS_BookInfo = New CLS_Book().GetBook(BookName)
        Try
            Dim Almacen As New CLS_AlmacenBAL
            ' Each block gets a help id from a related business class, finds the template field by
            ' name, section and template id, stores the help id on it and saves it. Only the first
            ' match is updated, and when nothing matches that field is left as it was.
            Dim AyudaId_Almacen As Integer = Almacen.GetHelp_Almacen()

            Dim TCol_Almacen As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "Almacen", .SectionType = eBOOK.Section.Encabezado, .TemplateId = Book.TemplateId})
            If TCol_Almacen IsNot Nothing AndAlso TCol_Almacen.Count > 0 Then
                Dim TF As CLS_Template_Fields = TCol_Almacen.Item(0)
                With TF
                    .HelpId = AyudaId_Almacen
                    .Save()
                End With
            End If


            Dim Articulo As New CLS_DocumentoGeneralBAL
            Dim AyudaId_Articulo As Integer = Articulo.GetHelp_Articulo()

            Dim TColArt As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "Articulo", .SectionType = eBOOK.Section.Detalle, .TemplateId = Book.TemplateId})
            If TColArt IsNot Nothing AndAlso TColArt.Count > 0 Then
                Dim TF As CLS_Template_Fields = TColArt.Item(0)
                With TF
                    .HelpId = AyudaId_Articulo
                    .Save()
                End With
            End If

            ' DocEntrada gets the general-document help requested with the argument "1".
            Dim DOC As New CLS_DocumentoGeneralBAL
            Dim AyudaId_DocEntrada As Integer = DOC.GetHelp_DocumentoGeneral("1")

            Dim TColD As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "DocEntrada", .SectionType = eBOOK.Section.Encabezado, .TemplateId = Book.TemplateId})
            If TColD IsNot Nothing AndAlso TColD.Count > 0 Then
                Dim TF As CLS_Template_Fields = TColD.Item(0)
                With TF
                    .HelpId = AyudaId_DocEntrada
                    .Save()
                End With
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
End Namespace

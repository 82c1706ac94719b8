Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace InventCore.BusinessLayer
    ''' <summary>
    ''' Business layer for the physical counts (book INV_InventarioFisico): one line per article with
    ''' its stock, average price, counted units and difference. Estatus 0 is a count being captured
    ''' (active subset); GeneraPolizaAjuste turns it into adjustment documents and sets 1 (historic).
    ''' </summary>
    Public Class CLS_InventarioFisicoBAL
        ''' <summary>
        ''' The book and subset names come from the data layer, so the subsets built below use the
        ''' same codes the data layer knows.
        ''' </summary>
        Public Const BookName As String = CLS_InventarioFisicoDAL.BookName
        Public Const SubSetName As String = CLS_InventarioFisicoDAL.SubSetName

        Private m_EntityObjectDAL As New CLS_InventarioFisicoDAL

#Region "eBook"
        ''' <summary>
        ''' The fields are added in a fixed sequence, and the formula setup below addresses them by
        ''' position. Their order numbers run 1, 2, 4…9, with 3 unused.
        ''' </summary>
        Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Dim Fields As New CLS_Template_Field_Collection
            Fields.Add(Campo("FechaCaptura", "Fecha de Captura", "FECHA", 1))
            Dim Estatus As CLS_Template_Fields = Campo("Estatus", "Estatus", "NUMERO", 2, False)
            ' Hidden; new counts start at 0, the value the active subset filters on.
            Estatus.Hide = True
            Estatus.DefaultValue = "0"
            Fields.Add(Estatus)
            ' The fields passed "D"c are detail columns, giving one row per counted article.
            Fields.Add(Campo("Articulo", "Artículo", "TEXTO", 4, True, False, 50, 112, "D"c))
            Fields.Add(Campo("Descripcion", "Descripción", "TEXTO", 5, False, False, 200, 200, "D"c))
            Fields.Add(Campo("Existencia", "Existencia", "NUMERO", 6, False, False, 50, 110, "D"c))
            Fields.Add(Campo("PrecioPromedio", "Precio Promedio", "NUMERO", 7, False, False, 50, 110, "D"c))
            Fields.Add(Campo("Unidades", "Unidades Contadas", "NUMERO", 8, False, False, 50, 110, "D"c))
            Fields.Add(Campo("Diferencia", "Diferencia", "NUMERO", 9, False, False, 50, 110, "D"c))
            ' Stock and price come from the article; the difference is counted minus stock.
            For Each Field As CLS_Template_Fields In Fields
                ' In the detail section, only Articulo and Unidades stay editable, and every other
                ' detail column is made read-only. Fields in any other section are not changed by
                ' this loop.
                If Field.SectionType = "D"c AndAlso Field.FieldName <> "Articulo" AndAlso Field.FieldName <> "Unidades" Then Field.Read_Only = True
            Next
            ' The indices follow the Add order: 6 is Unidades and 4 is Existencia. Adding or
            ' moving a field above them would point these letters at the wrong columns.
            Fields(6).Letter = "C"
            Fields(4).Letter = "D"
            ' Diferencia, at index 7, is computed as Unidades minus Existencia. For example, 12
            ' counted against 10 in stock gives 2, and 8 counted gives -2.
            Fields(7).Formula = "C-D"
            Fields(7).CalculationOrder = 1
            Return Fields
        End Function

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                ' The same field collection that GetTemplateFieldCollection returns is registered
                ' under the title "Inventario Físico".
                Return Estructura(AssemblyName, BookName, "Inventario Físico", GetTemplateFieldCollection())
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_InventarioFisicoBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function
#End Region

#Region "Operaciones basicas"
        Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_InventarioFisicoInfo
            Try
                Return m_EntityObjectDAL.GetEntityObject(Num_Doc)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_InventarioFisicoBAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Function Save(ByVal EntityObject As CLS_InventarioFisicoInfo) As Integer
            Try
                If EntityObject Is Nothing Then Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                ' An Id of 0 is inserted and the method returns Insert's result. Otherwise the
                ' count is updated and its existing Id is returned, while Update's return value is
                ' ignored.
                If EntityObject.Id = 0 Then Return m_EntityObjectDAL.Insert(EntityObject)
                m_EntityObjectDAL.Update(EntityObject)
                Return EntityObject.Id
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_InventarioFisicoBAL.Save: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
#End Region

#Region "Ayudas, reporte y subsets"
        ''' <summary>
        ''' The article help on the detail Articulo column.
        ''' </summary>
        Public Sub AyudaInventarioFisico()
            Dim Book As CLS_BookInfo = New CLS_Book().GetBook(BookName)
            ' Only the detail-section Articulo field gets the article help. If the field is
            ' missing, nothing happens.
            Dim Found As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "Articulo", .SectionType = "D", .TemplateId = Book.TemplateId})
            If Found IsNot Nothing AndAlso Found.Count > 0 Then
                Found(0).HelpId = New CLS_DocumentoGeneralBAL().GetHelp_Articulo()
                Found(0).Save()
            End If
        End Sub

        ''' <summary>
        ''' Binds the detail columns to the article: Articulo (key) to Clave, Descripcion,
        ''' Existencia and PrecioPromedio to the article's description, unit stock and last price.
        ''' </summary>
        Public Sub ImportInventarioFisico()
            Dim Book As CLS_BookInfo = New CLS_Book().GetBook(BookName)
            Dim Articulo As New CLS_DocumentoGeneralBAL
            ' Each pair maps a detail field to an article column. Position 0 is the key pair, and
            ' the loop relies on that order.
            Dim Bindings As String(,) = {{"Articulo", "Clave"}, {"Descripcion", "Descripcion"}, {"Existencia", "Exis_TeorU"}, {"PrecioPromedio", "Ult_Prec"}}
            For i As Integer = 0 To Bindings.GetUpperBound(0)
                Dim Found As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = Bindings(i, 0), .SectionType = "D", .TemplateId = Book.TemplateId})
                If Found IsNot Nothing AndAlso Found.Count > 0 Then
                    ' The binding table comes from the article BAL for that column, labelled with
                    ' the field's description. Only i = 0, Articulo, is marked as the key field.
                    Found(0).BindingTable = Articulo.GetBinding_Articulo(Bindings(i, 1), Found(0).Description)
                    Found(0).BindingField = Bindings(i, 1)
                    Found(0).isKeyField = (i = 0)
                    Found(0).Save()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Links the count report (inv_InventarioFisico) to the book.
        ''' </summary>
        Public Sub InsertarReporteInventarioFisico()
            Dim BookBAL As New CLS_Book
            Dim Book As CLS_BookInfo = BookBAL.GetBook(BookName)
            ' The report id is stored as text in the book's Report1 slot and saved with the book.
            Book.Report1 = CStr(New CLS_ReportBAL().GetId(CLS_BasicReportDAL.rptInventarioFisico))
            BookBAL.Save(Book)
        End Sub

        ''' <summary>
        ''' Counts being captured (Estatus 0), with the count report and the adjustment process
        ''' (INVENT.EXE POLIZAAJUSTE) for the selected count.
        ''' </summary>
        Public Function GetOrCreateSubsetActivos() As CLS_SubsetInfo
            Dim Processes As New List(Of CLS_SubsetProcessInfo)
            Dim Reporte As New CLS_SubsetProcessInfo
            Reporte.ProcessName = "Reporte Inventario Fisico"
            Reporte.FullPath = "reportesx.exe"
            ' The report id is formatted into the parameters, and the &USR, &PWD and &NUM_DOC
            ' tokens are passed as written. The same report id is linked to the book by
            ' InsertarReporteInventarioFisico.
            Reporte.Parameters = String.Format("&USR &PWD {0} &NUM_DOC", New CLS_ReportBAL().GetId(CLS_BasicReportDAL.rptInventarioFisico))
            Reporte.UpdateAfterExecution = True
            Reporte.Visible = True
            Processes.Add(Reporte)
            Dim Poliza As New CLS_SubsetProcessInfo
            Poliza.ProcessName = "Generar Poliza de Ajuste"
            Poliza.FullPath = "invent.exe"
            ' The selected count's number is passed to invent.exe with POLIZAAJUSTE.
            ' UpdateAfterExecution refreshes the subset after the process runs, so an applied
            ' count can leave the active list once its Estatus changes to 1.
            Poliza.Parameters = "&USR &PWD POLIZAAJUSTE &NUM_DOC"
            Poliza.UpdateAfterExecution = True
            Poliza.Visible = True
            Processes.Add(Poliza)
            ' The active subset is built with suffix "-Activo", Estatus 0 and both processes.
            Return GetOrCreateSubset("-Activo", "Inventario Fisico Activos", 0, Processes)
        End Function

        Public Function GetOrCreateSubsetHistoricos() As CLS_SubsetInfo
            ' The historic subset is built with Estatus 1 and no processes.
            Return GetOrCreateSubset("-Historico", "Inventario Fisico Historico", 1, Nothing)
        End Function

        Private Function GetOrCreateSubset(ByVal Suffix As String, ByVal Title As String, ByVal Estatus As Integer, ByVal Processes As List(Of CLS_SubsetProcessInfo)) As CLS_SubsetInfo
            Dim SubSetBAL As New CLS_SubSet
            ' A subset already saved under this code is returned as it is, so later changes to the
            ' title, processes or filter here never reach it.
            Dim Subset As CLS_SubsetInfo = SubSetBAL.GetSubSetConfiguration(SubSetName & Suffix)
            If Subset IsNot Nothing Then Return Subset
            Dim BookBAL As New CLS_Book
            Dim BookId As Integer = BookBAL.GetId(BookName)
            ' If the book is not registered yet, Nothing is returned and no subset is saved.
            If BookId <= 0 Then Return Nothing
            Subset = New CLS_SubsetInfo
            Subset.AllowEdit = True
            ' Applied counts are read-only; new counts are captured in the active subset.
            Subset.AllowNew = (Estatus = 0)
            ' With Estatus 0 the subset allows new records and is editable; with any other Estatus
            ' it is read-only and allows no new records.
            Subset.ReadOnly = (Estatus <> 0)
            Subset.Code = SubSetName & Suffix
            Subset.DisplayEmailButton = False
            Subset.DisplayExcelButton = True
            Subset.DisplayPreviewButton = True
            Subset.SourceId = BookId
            Subset.SourceType = CLS_SubsetInfo.eSubSetSourceType.Libro
            Subset.Title = Title
            ' The filter is looked up or created for this template and Estatus, so both subsets
            ' share one filter per status value.
            Subset.FilterId = GetFilter_Estatus(BookBAL.GetBook(BookName).TemplateId, Estatus)
            ' When Processes is Nothing, Subset.Processes keeps its default from the constructor.
            If Processes IsNot Nothing Then Subset.Processes = Processes
            ' The Id returned by Save is stored on the object before it is returned.
            Subset.Id = SubSetBAL.Save(Subset)
            Return Subset
        End Function

        ''' <summary>
        ''' Filter "[Estatus] = n" on the template, found again by its description.
        ''' </summary>
        Private Function GetFilter_Estatus(ByVal TemplateId As Integer, ByVal Estatus As Integer) As Integer
            Dim Filter As New CLS_TemplateFilters
            ' The description is the lookup key and embeds both numbers, for example "Inventario
            ' Fisico Estatus: 1 Book: 15". A filter with the same description is reused rather
            ' than duplicated.
            Filter.FilterDescription = "Inventario Fisico Estatus: " & Estatus.ToString & " Book: " & TemplateId.ToString
            Dim Found As List(Of CLS_TemplateFilters) = CLS_TemplateFilters.FindBy(Filter)
            If Found IsNot Nothing AndAlso Found.Count > 0 Then Return Found(0).FilterId
            ' The template and selection are set only after the lookup has failed, so the search
            ' matched on the description alone.
            Filter.TemplateId = TemplateId
            ' The selection text for Estatus 1 reads "[Estatus] = 1".
            Filter.FilterSelection = "[Estatus] = " & Estatus.ToString
            Dim Detail As New CLS_TemplateFilters_Detail
            ' This single condition compares the numeric header field Estatus with "=" against the
            ' status value, which is held in DefValue as text.
            Detail.VariableName = "@ftro1"
            Detail.Concatena = "Y"
            Detail.FieldName = "Estatus"
            Detail.FieldDescription = "Estatus"
            Detail.FieldBookType = "NUMERO"
            Detail.SectionType = "E"
            Detail.Operator = "="
            Detail.DefValue = Estatus.ToString
            Filter.FilterCollection = New List(Of CLS_TemplateFilters_Detail)
            Filter.FilterCollection.Add(Detail)
            ' The Integer returned by Save becomes the subset's FilterId.
            Return Filter.Save()
        End Function
#End Region

    End Class
End Namespace

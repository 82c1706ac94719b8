' Manages the inventory credit-days catalogue as a configurable book. It describes the book's
' tables and two capture fields, and saves records through the data layer. It also registers, on
' demand, the help lookup, field binding and default subset the book needs, reusing any that
' already exist. These helpers look things up by strings built from BookName, and they return 0 or
' Nothing while the book is not yet registered. Separately, it can seed default rows into an empty
' header table and copy one record into the system database of each project that owns a warehouse.
Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Namespace InventCore.BusinessLayer
    Public Class CLS_DiasCreditoBAL
        ''' <summary>
        ''' BookName is the key for every lookup in this class; the two constants below prefix it,
        ''' giving "Binding-INV_DiasCredito" and "SubSet-INV_DiasCredito".
        ''' </summary>
        Public Const BookName As String = "INV_DiasCredito"
        Public Const BindingName As String = "Binding-" & CLS_DiasCreditoBAL.BookName
        Public Const SubSetName As String = "SubSet-" & CLS_DiasCreditoBAL.BookName
        ''' <summary>
        ''' Created once per instance in the constructor and used only by Save; ReplicateToInvet
        ''' builds its own data-layer instance instead.
        ''' </summary>
        Private m_EntityObjectDAL As CLS_DiasCreditoDAL
        Public Const TemplateVersion As String = "4.0.5.6"

        Public Sub New()
            Me.m_EntityObjectDAL = New CLS_DiasCreditoDAL()
        End Sub

        ''' <summary>
        ''' Both fields sit in the header section ("E") at the same X position, stacked at Y 25 and
        ''' 45; TabIndex 5 then 10 moves focus from the days field to the description.
        ''' </summary>
        Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Dim obTemplate_Field_Collection As CLS_Template_Field_Collection = New CLS_Template_Field_Collection()
            Dim oTemplate_Field As CLS_Template_Fields = New CLS_Template_Fields()
            oTemplate_Field = New CLS_Template_Fields()
            ' BaseField numbers the fields 1 and 2 in the order they are added; the Dias field is
            ' numeric, mandatory and is the one carrying letter "A".
            oTemplate_Field.BaseField = 1
            oTemplate_Field.Coord_X = 5
            oTemplate_Field.Coord_Y = 25
            oTemplate_Field.Description = "Clave"
            oTemplate_Field.FieldName = "Dias"
            oTemplate_Field.FieldType = "NUMERO"
            oTemplate_Field.Hide = False
            oTemplate_Field.isMandatory = True
            oTemplate_Field.Length = 50
            oTemplate_Field.Letter = "A"
            oTemplate_Field.Read_Only = False
            oTemplate_Field.SectionType = "E"c
            oTemplate_Field.TabIndex = 5
            oTemplate_Field.Width = 112
            obTemplate_Field_Collection.Add(oTemplate_Field)
            oTemplate_Field = New CLS_Template_Fields()
            oTemplate_Field.BaseField = 2
            oTemplate_Field.Coord_X = 5
            oTemplate_Field.Coord_Y = 45
            oTemplate_Field.Description = "Descripción"
            oTemplate_Field.FieldName = "Descripcion"
            oTemplate_Field.FieldType = "TEXTO"
            oTemplate_Field.Hide = False
            oTemplate_Field.isMandatory = True
            oTemplate_Field.Length = 50
            oTemplate_Field.Letter = ""
            oTemplate_Field.Read_Only = False
            oTemplate_Field.SectionType = "E"c
            oTemplate_Field.TabIndex = 10
            oTemplate_Field.Width = 400
            obTemplate_Field_Collection.Add(oTemplate_Field)
            Return obTemplate_Field_Collection
        End Function

        ''' <summary>
        ''' Pairs header table INV_DiasCreditoENC and detail table INV_DiasCreditoDET with the
        ''' template from GetTemplateFieldCollection; AssemblyName is passed unchanged to the
        ''' structure constructor.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim obBookStructure As CLS_BookStructure = Nothing

            Try
                Dim oBookInfo As CLS_BookInfo = New CLS_BookInfo()
                oBookInfo.Description = "Dias de credito Inventarios"
                oBookInfo.HeaderTableName = "INV_DiasCreditoENC"
                oBookInfo.DetailTableName = "INV_DiasCreditoDET"
                oBookInfo.Name = CLS_DiasCreditoBAL.BookName
                Dim oTemplate As CLS_Template = New CLS_Template()
                oTemplate.Description = "Días de crédito Inventario"
                oTemplate.Fields = GetTemplateFieldCollection()
                obBookStructure = New CLS_BookStructure(AssemblyName, oBookInfo, "Book para la captura de los Dias de Credito de Inventarios.", oTemplate)
            Catch ex As Exception
                ' Wraps any failure with the method name while keeping the original exception as
                ' the inner one.
                Throw New Exception(String.Format("CLS_DiasCreditoBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try

            Return obBookStructure
        End Function

        ''' <summary>
        ''' An Id of 0 marks a new record, and the value returned by Insert is passed back; any
        ''' other Id updates in place and returns that same Id. A Nothing argument is rejected with
        ''' an exception.
        ''' </summary>
        Public Function Save(ByVal EntityObject As CLS_DiasCreditoInfo) As Integer
            Dim lngReturn As Integer = 0

            Try

                If (EntityObject IsNot Nothing) Then
                    With EntityObject

                        If (.Id = 0) Then
                            lngReturn = Me.m_EntityObjectDAL.Insert(EntityObject)
                        Else
                            Me.m_EntityObjectDAL.Update(EntityObject)
                            lngReturn = .Id
                        End If

                    End With
                Else
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                End If

            Catch ex As Exception
                ' The message is written to the console and rethrown as a new exception without
                ' the original attached, so callers receive only the text.
                Dim message As String = String.Format("CLS_DiasCreditoBAL.Save: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try

            Return lngReturn
        End Function

        ''' <summary>
        ''' Returns the Id of the help structure described as "AYUDA-INV_DiasCredito", creating it
        ''' when none exists. If the book is not found or its Id is not positive, execution reaches
        ''' Return Nothing, which yields 0 for an Integer.
        ''' </summary>
        Public Function GetHelpId() As Integer

            Try
                Dim objBook As CLS_BookInfo = New CLS_Book().GetBook(CLS_DiasCreditoBAL.BookName)

                If (objBook IsNot Nothing AndAlso objBook.Id > 0) Then
                    Dim objEstructura As CLS_TabEstInfo = New CLS_TabEstInfo()
                    Dim BN As CLS_HELP = New CLS_HELP()
                    objEstructura.Description = String.Format("AYUDA-{0}", CLS_DiasCreditoBAL.BookName)
                    ' Only the description is set when searching; the other fields are filled
                    ' afterwards, so they do not narrow the lookup.
                    Dim list As List(Of CLS_TabEstInfo) = BN.FindBy(objEstructura)

                    If (list IsNot Nothing AndAlso list.Count > 0) Then
                        Return list(0).Id
                    Else
                        objEstructura.Field1 = "Dias"
                        objEstructura.Field2 = "Descripcion"
                        objEstructura.Header1 = "Dias"
                        objEstructura.Header2 = "Descripcion"
                        objEstructura.TableName = objBook.HeaderTableName
                        ' The code joins "AF4-" with the book Id; for example, book Id 12 gives
                        ' "AF4-12". TableName points the lookup at the book's header table.
                        objEstructura.Code = String.Concat("AF4-", objBook.Id.ToString())
                        objEstructura.Status = CLS_TabEstInfo.eStatus.Activo
                        Return BN.Save(objEstructura)
                    End If
                End If

            Catch ex As Exception
                Throw ex
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Get-or-create for the binding entry of one field. Its code joins the book Id and field
        ''' name; for example, Id 7 and "Dias" give "7-Dias". Returns the existing entry's Id,
        ''' otherwise the value from Insert, or 0 when the book is not registered.
        ''' </summary>
        Public Function GetBinding(ByVal FieldName As String, ByVal FieldDescription As String) As Integer
            Dim objTabEstInfo As CLS_TabEstInfo = New CLS_TabEstInfo()
            Dim lst As List(Of CLS_TabEstInfo)
            Dim oTabEstDAL As CLS_TAB_EST = New CLS_TAB_EST()

            Try
                ' The book Id here comes from CLS_Conf_Bloq.GetBookId, whereas GetHelpId and
                ' GetOrCreateDefaultSubset obtain it through CLS_Book.
                Dim intBookId As Integer = (New CLS_Conf_Bloq()).GetBookId(CLS_DiasCreditoBAL.BookName)

                If (intBookId > 0) Then
                    Dim oMaestra As CLS_MAESTRA = New CLS_MAESTRA()
                    objTabEstInfo.Code = String.Format("{0}-{1}", intBookId, FieldName)
                    objTabEstInfo.Description = CLS_DiasCreditoBAL.BindingName
                    objTabEstInfo.TableName = oMaestra.GetHeaderTableName(CLS_DiasCreditoBAL.BookName)
                    objTabEstInfo.Field1 = FieldName
                    objTabEstInfo.Header1 = FieldDescription
                    lst = oTabEstDAL.FindBy(objTabEstInfo)

                    If (lst IsNot Nothing AndAlso lst.Count > 0) Then
                        Return lst(0).Id
                    End If

                    Return oTabEstDAL.Insert(objTabEstInfo)
                Else
                    Return 0
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim objSubSet As CLS_SubsetInfo = Nothing
            Dim objSubSetBAL As CLS_SubSet = New CLS_SubSet()
            Dim subsetActual As CLS_SubsetInfo = objSubSetBAL.GetSubSetConfiguration(CLS_DiasCreditoBAL.SubSetName)

            If (subsetActual IsNot Nothing) Then
                objSubSet = subsetActual
            Else
                Dim IntBookId As Integer = (New CLS_Book()).GetId(CLS_DiasCreditoBAL.BookName)

                If (IntBookId > 0) Then
                    subsetActual = New CLS_SubsetInfo()
                    subsetActual.AllowEdit = True
                    subsetActual.AllowNew = True
                    subsetActual.ReadOnly = False
                    subsetActual.Code = CLS_DiasCreditoBAL.SubSetName
                    subsetActual.DisplayEmailButton = False
                    subsetActual.DisplayExcelButton = True
                    subsetActual.DisplayPreviewButton = True
                    subsetActual.SourceId = IntBookId
                    subsetActual.SourceType = CLS_SubsetInfo.eSubSetSourceType.Book
                    subsetActual.Title = "Todos los Registros"
                    Dim IntSubSetId As Integer = objSubSetBAL.Save(subsetActual)
                    ' The value returned by Save is copied into Id so the caller receives a usable
                    ' subset without reloading it.
                    subsetActual.Id = IntSubSetId
                    objSubSet = subsetActual
                End If
            End If

            Return objSubSet
        End Function

        Public Sub InsertaRegistrosDefault()

            Try
                ' Loads rows matching "num_doc > 0"; seeding runs only when this returns no rows,
                ' so repeated calls after seeding add nothing, and a Nothing header table skips
                ' seeding entirely.
                Dim objSet As CLS_BookDataset = New CLS_BookDataset(CLS_DiasCreditoBAL.BookName, "num_doc > 0")

                If (objSet.HeaderTable IsNot Nothing AndAlso objSet.HeaderTable.Rows.Count = 0) Then
                    'Si la tabla esta vacia la llena con los días default
                    Dim row As DataRow = objSet.HeaderTable.NewRow()
                    row("Dias") = "5"
                    row("Descripcion") = "5 días"
                    objSet.HeaderTable.Rows.Add(row)
                    row = objSet.HeaderTable.NewRow()
                    row("Dias") = "10"
                    row("Descripcion") = "10 días"
                    objSet.HeaderTable.Rows.Add(row)
                    row = objSet.HeaderTable.NewRow()
                    row("Dias") = "15"
                    row("Descripcion") = "15 días"
                    objSet.HeaderTable.Rows.Add(row)
                    row = objSet.HeaderTable.NewRow()
                    row("Dias") = "20"
                    row("Descripcion") = "20 días"
                    objSet.HeaderTable.Rows.Add(row)
                    row = objSet.HeaderTable.NewRow()
                    row("Dias") = "25"
                    row("Descripcion") = "25 días"
                    objSet.HeaderTable.Rows.Add(row)
                    row = objSet.HeaderTable.NewRow()
                    row("Dias") = "30"
                    row("Descripcion") = "30 días"
                    objSet.HeaderTable.Rows.Add(row)
                    ' The six rows, 5 to 30 days in steps of 5, exist only in the in-memory table
                    ' until Update writes them.
                    objSet.Update()
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Acts only when the general configuration row Num_Doc = 1 has TipoAlmacen equal to 1. For
        ''' every warehouse row, each project whose Id matches its ProyectoID gets the record
        ''' replicated to that project's system connection string. Returns 0 whenever it completes.
        ''' </summary>
        Public Function ReplicateToInvet(ByVal Num_Doc As Integer) As Integer
            Dim lngReturn As Integer = 0

            Try
                Dim oCnfGral = New CLS_ConfigGeneralBAL()
                ' TipoAlmacen is converted with CDbl before being compared with 1; any other value
                ' skips replication.
                Dim tipoAlmacen As Double = CDbl(oCnfGral.GetEntityObject("Num_Doc = 1").TipoAlmacen)

                If tipoAlmacen = 1 Then
                    Dim oDiasCreditoDAL As CLS_DiasCreditoDAL = New CLS_DiasCreditoDAL()
                    Dim oAlmacenDAL As CLS_AlmacenDAL = New CLS_AlmacenDAL()
                    Dim objProjectBAL As CLS_Project = New CLS_Project()
                    ' The project list is read once and scanned in full for every warehouse row,
                    ' so a project shared by several warehouses receives the record once per
                    ' warehouse.
                    Dim projects As List(Of CLS_ProjectInfo) = objProjectBAL.DeserializeProjects()
                    Dim rws As DataTable = oAlmacenDAL.GetEntity()

                    For Each rw As DataRow In rws.Rows
                        Dim intProjectId As Integer = CInt(rw("ProyectoID"))

                        For Each item As CLS_ProjectInfo In projects

                            If item.Id = intProjectId Then
                                Dim oCnn99 As LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 = objProjectBAL.GetConnectionStringsObject(item)
                                ' The record is read again for each match; when Num_Doc finds
                                ' nothing, that project is skipped without error.
                                Dim objEntity As CLS_DiasCreditoInfo = oDiasCreditoDAL.GetEntityObject(Num_Doc)

                                If objEntity IsNot Nothing Then
                                    oDiasCreditoDAL.Replicate(objEntity, oCnn99.SystemConnectionString)
                                End If
                            End If
                        Next
                    Next
                End If
            Catch ex As Exception
                ' Same console logging and message-only rethrow as in Save.
                Dim message As String = String.Format("CLS_DiasCreditoBAL.ReplicateToInvet: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try

            Return lngReturn
        End Function
    End Class
End Namespace

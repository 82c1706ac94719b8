' Defines an inventory document-status catalog and keeps it registered with the eBook framework.
' GetBookStructure and GetTemplateFieldCollection describe the header/detail tables and the
' Clave/Descripcion capture form. GetHelp_Estatus, GetBinding and GetOrCreateDefaultSubset each
' look up a framework record by a fixed name or code and create it only when the lookup finds
' nothing, so repeated calls reuse the same Id. InsertaRegistrosDefault seeds the catalog once,
' Save and GetEstatus read and write single statuses, and ReplicateToInvet copies one status into
' per-project system databases.
Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace InventCore.BusinessLayer
Public Class CLS_EstatusBAL
    ''' <summary>
    ''' Key shared by every lookup in this class: book lookups, the help description, the binding
    ''' table-name lookup and the dataset load all pass this value.
    ''' </summary>
    Public Const BookName As String = "INV_Estatus"
    ''' <summary>
    ''' Stored as the Description of binding records, so every binding this class creates shares it
    ''' and is told apart only by its Code.
    ''' </summary>
    Public Const BindingName As String = "Binding-INV_Estatus"
    ''' <summary>
    ''' Used both to find the default subset and as the Code of the subset created when none is
    ''' found.
    ''' </summary>
    Public Const SubSetName As String = "SubSet-INV_Estatus"
    ''' <summary>
    ''' Only Save uses this instance; GetEstatus and ReplicateToInvet create their own DAL objects.
    ''' </summary>
    Private m_EntityObjectDAL As CLS_EstatusDAL
    Public Const TemplateVersion As String = "4.0.5.6"
    Public Sub New()
        m_EntityObjectDAL = New CLS_EstatusDAL
    End Sub
    ''' <summary>
    ''' Builds the two capture fields in display order; the FieldName values match the column names
    ''' written by InsertaRegistrosDefault and the Field1/Field2 names of the help record.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Dim ltFields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

        Dim tempFields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

        tempFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        ' BaseField numbers 1 and 2 with TabIndex 5 and 10 and Coord_Y 25 and 45 put Clave above
        ' Descripcion and give it focus first.
        tempFields.BaseField = 1
        tempFields.Coord_X = 5
        tempFields.Coord_Y = 25
        tempFields.Description = "Clave"
        tempFields.FieldName = "Clave"
        tempFields.FieldType = "TEXTO"
        tempFields.Hide = False
        tempFields.isMandatory = True
        tempFields.Length = 50
        tempFields.Letter = ""
        tempFields.Read_Only = False
        tempFields.SectionType = "E"c
        tempFields.TabIndex = 5
        tempFields.Width = 112
        ltFields.Add(tempFields)

        tempFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        tempFields.BaseField = 2
        tempFields.Coord_X = 5
        tempFields.Coord_Y = 45
        tempFields.Description = "Descripción"
        tempFields.FieldName = "Descripcion"
        tempFields.FieldType = "TEXTO"
        tempFields.Hide = False
        tempFields.isMandatory = True
        tempFields.Length = 50
        tempFields.Letter = ""
        tempFields.Read_Only = False
        tempFields.SectionType = "E"c
        tempFields.TabIndex = 10
        tempFields.Width = 400
        ltFields.Add(tempFields)

        Return ltFields
    End Function
    ''' <summary>
    ''' Any failure while building the structure is wrapped with the method name, and the original
    ''' exception is kept as the inner exception.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Dim oBookStructure As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing
        Try
            Dim oBookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            oBookInfo.Description = "Estatus Documento Inventarios"
            oBookInfo.HeaderTableName = "INV_EstatusENC"
            oBookInfo.DetailTableName = "INV_EstatusDET"
            oBookInfo.Name = BookName

            Dim oTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template
            oTemplate.Description = "Estatus Documento Inventario"
            oTemplate.Fields = Me.GetTemplateFieldCollection

            ' Called only after the book info and template have been fully filled in above.
            oBookStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, oBookInfo, "Book para la captura de los Estatus de los Documentos de Inventarios.", oTemplate)
        Catch ex As Exception
            Throw New System.Exception(String.Format("CLS_EstatusBAL.GetBookStructure: {0}", ex.Message), ex)
        End Try
        Return oBookStructure
    End Function
    ''' <summary>
    ''' Id 0 means a new status and routes to Insert, whose returned Id is passed back; any other Id
    ''' is updated in place and returned unchanged.
    ''' </summary>
    Public Function Save(ByVal EntityObject As CLS_EstatusInfo) As Integer
        Dim newEntityObjectId As Integer = 0

        Try
            If Not EntityObject Is Nothing Then
                With EntityObject
                    If .Id = 0 Then
                        newEntityObjectId = m_EntityObjectDAL.Insert(EntityObject)
                    Else
                        m_EntityObjectDAL.Update(EntityObject)
                        newEntityObjectId = CType(.Id, Integer)
                    End If
                End With

                Return newEntityObjectId

            Else
                ' This exception is caught by the handler below, so callers see
                ' "CLS_EstatusBAL.Save: " followed by this text.
                Throw New System.Exception("No recibí el parámetro correcto para guardar los datos.")
            End If
        Catch ex As Exception
            Dim message__1 As String = String.Format("CLS_EstatusBAL.Save: {0}", ex.Message)
            Console.WriteLine(message__1)
            ' The rethrown exception carries only the prefixed message text; the caught exception
            ' is not attached to it.
            Throw New System.Exception(message__1)
        End Try
    End Function
    Public Function GetEstatus() As List(Of CLS_EstatusInfo)
        Try
            Dim LsEntityObject As New CLS_EstatusDAL
            Return LsEntityObject.GetEstatus
        Catch ex As Exception
            Dim message__1 As String = String.Format("CLS_EstatusBAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(message__1)
            Throw New System.Exception(message__1)
        End Try
    End Function
    ''' <summary>
    ''' Returns 0 when the book is not found or has Id 0, because oHelpId is never assigned on that
    ''' path.
    ''' </summary>
    Public Function GetHelp_Estatus() As Integer
        Try
            Dim oBookInfo As CLS_BookInfo = New CLS_Book().GetBook(CLS_EstatusBAL.BookName)
            Dim oHelpId As Integer
            If Not oBookInfo Is Nothing AndAlso oBookInfo.Id > 0 Then
                Dim oHelpInfo As New CLS_TabEstInfo
                Dim oHelpBAL As New CLS_HELP
                ' The description "AYUDA-INV_Estatus" is the lookup key, so a help record created
                ' earlier is found again and reused instead of duplicated.
                oHelpInfo.Description = String.Format("AYUDA-{0}", CLS_EstatusBAL.BookName)
                Dim oHelp As List(Of CLS_TabEstInfo) = oHelpBAL.FindBy(oHelpInfo)
                If Not oHelp Is Nothing AndAlso oHelp.Count > 0 Then
                    ' When several records match, the first one returned is used.
                    oHelpId = oHelp(0).Id
                Else
                    oHelpInfo.Field1 = "Clave"
                    oHelpInfo.Field2 = "Descripcion"
                    oHelpInfo.Header1 = "Clave"
                    oHelpInfo.Header2 = "Descripcion"
                    oHelpInfo.TableName = oBookInfo.HeaderTableName
                    ' The code combines a fixed prefix with the book Id; a book with Id 12 gives
                    ' "AF4-12".
                    oHelpInfo.Code = "AF4-" & oBookInfo.Id.ToString
                    oHelpInfo.Status = CLS_TabEstInfo.eStatus.Activo
                    oHelpId = oHelpBAL.Save(oHelpInfo)
                End If
            End If
            Return oHelpId

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns 0 when the book Id is not positive; otherwise it returns the Id of the existing or
    ''' newly inserted binding for this field.
    ''' </summary>
    Public Function GetBinding(ByVal FieldName As String, ByVal FieldDescription As String) As Integer
        Dim oBindingOBJ As New CLS_TabEstInfo
        Dim oBindingLS As List(Of CLS_TabEstInfo)
        Dim oBindingDAL As New CLS_TAB_EST
        Dim oBookId As Integer

        Try
            oBookId = New CLS_Conf_Bloq().GetBookId(BookName)
            If oBookId > 0 Then
                Dim oMaestraBAL As New CLS_MAESTRA


                ' The code joins book Id and field name, e.g. book 7 and field "Clave" give
                ' "7-Clave", so each field of the book gets its own binding.
                oBindingOBJ.Code = String.Format("{0}-{1}", oBookId, FieldName)
                oBindingOBJ.Description = CLS_EstatusBAL.BindingName
                oBindingOBJ.TableName = oMaestraBAL.GetHeaderTableName(CLS_EstatusBAL.BookName)
                oBindingOBJ.Field1 = FieldName
                oBindingOBJ.Header1 = FieldDescription

                ' FindBy receives the fully populated object, so the Code, Description, table and
                ' field values set above all take part in the search.
                oBindingLS = oBindingDAL.FindBy(oBindingOBJ)
                If Not oBindingLS Is Nothing AndAlso oBindingLS.Count > 0 Then
                    Return oBindingLS(0).Id
                Else
                    Return oBindingDAL.Insert(oBindingOBJ)
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' No exception handling here: failures from the subset or book lookups go straight to the
    ''' caller. Returns Nothing when no configuration exists and the book Id is not positive.
    ''' </summary>
    Public Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
        Dim oDefaultSubset As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing
        Dim oSubsetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        Dim oSubSetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
        oSubSetInfo = oSubsetBAL.GetSubSetConfiguration(SubSetName)

        If Not oSubSetInfo Is Nothing Then
            oDefaultSubset = oSubSetInfo
        Else
            Dim iBookId As Integer
            iBookId = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetId(CLS_EstatusBAL.BookName)
            If iBookId > 0 Then
                oSubSetInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                oSubSetInfo.AllowEdit = True
                ' The subset is read-only and cannot add rows, but it still offers Excel export
                ' and preview.
                oSubSetInfo.AllowNew = False
                oSubSetInfo.ReadOnly = True
                oSubSetInfo.Code = CLS_EstatusBAL.SubSetName
                oSubSetInfo.DisplayEmailButton = False
                oSubSetInfo.DisplayExcelButton = True
                oSubSetInfo.DisplayPreviewButton = True
                oSubSetInfo.SourceId = iBookId
                oSubSetInfo.SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Maestra
                oSubSetInfo.Title = "Todos los Estatus"
                ' The Id returned by Save is stored back on the object so the returned subset
                ' matches the saved record.
                oSubSetInfo.Id = oSubsetBAL.Save(oSubSetInfo)
                oDefaultSubset = oSubSetInfo
            End If
        End If

        Return oDefaultSubset
    End Function
    ''' <summary>
    ''' Seeds the catalog only when the header table loads and is empty, so running it again after
    ''' the rows exist adds nothing.
    ''' </summary>
    Public Sub InsertaRegistrosDefault()
        Try
            Dim oBookDatSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
            ' The "num_doc > 0" filter selects rows with a positive num_doc; if any such row
            ' exists the seeding below is skipped.
            oBookDatSet = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BookName, "num_doc > 0")
            If Not oBookDatSet.HeaderTable Is Nothing AndAlso oBookDatSet.HeaderTable.Rows.Count = 0 Then
                Dim oRow As System.Data.DataRow

                oRow = oBookDatSet.HeaderTable.NewRow
                oRow("Clave") = "A"
                oRow("Descripcion") = "AFECTADO"
                ' Rows are only added to the in-memory table here; nothing is written until Update
                ' runs after all seven rows.
                oBookDatSet.HeaderTable.Rows.Add(oRow)

                oRow = oBookDatSet.HeaderTable.NewRow
                oRow("Clave") = "C"
                oRow("Descripcion") = "CANCELADO"
                oBookDatSet.HeaderTable.Rows.Add(oRow)

                oRow = oBookDatSet.HeaderTable.NewRow
                oRow("Clave") = "N"
                oRow("Descripcion") = "NORMAL"
                oBookDatSet.HeaderTable.Rows.Add(oRow)

                oRow = oBookDatSet.HeaderTable.NewRow
                oRow("Clave") = "I"
                oRow("Descripcion") = "IMPRESO"
                oBookDatSet.HeaderTable.Rows.Add(oRow)

                oRow = oBookDatSet.HeaderTable.NewRow
                oRow("Clave") = "P"
                oRow("Descripcion") = "P"
                oBookDatSet.HeaderTable.Rows.Add(oRow)

                oRow = oBookDatSet.HeaderTable.NewRow
                oRow("Clave") = "R"
                oRow("Descripcion") = "T"
                oBookDatSet.HeaderTable.Rows.Add(oRow)

                oRow = oBookDatSet.HeaderTable.NewRow
                oRow("Clave") = "S"
                oRow("Descripcion") = "S"
                oBookDatSet.HeaderTable.Rows.Add(oRow)

                ' One Update call persists all seven seeded rows together.
                oBookDatSet.Update()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when the TipoAlmacen setting of configuration record Num_Doc = 1 equals 1. The
    ''' status with this Num_Doc is then pushed to the system database of every project that a
    ''' warehouse row names. Returns 0 on every path that completes; a failure comes back as an
    ''' exception carrying the prefixed message.
    ''' </summary>
    Public Function ReplicateToInvet(Num_Doc As Integer) As Integer
        Dim iRes As Integer = 0
        Try
            Dim oConfigBAL As New CLS_ConfigGeneralBAL
            ' CDbl runs on the value read from the configuration record; if that value cannot be
            ' converted, the exception goes to the handler below.
            Dim TipoAlm As Double = CDbl(oConfigBAL.GetEntityObject("Num_Doc = 1").TipoAlmacen)
            If TipoAlm = 1 Then

                Dim oEstatusDAL As New CLS_EstatusDAL
                Dim oAlmDAL As New CLS_AlmacenDAL
                Dim oProjBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                ' Projects are deserialized once, before the loop, and the same list is searched
                ' for every warehouse row.
                Dim oProjectLS As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = oProjBAL.DeserializeProjects
                Dim dtAlm As DataTable = oAlmDAL.GetEntity
                For Each dr As DataRow In dtAlm.Rows
                    Dim IdProyecto As Integer = CInt(dr.Item("ProyectoID"))
                    Dim oConnSE As PROCNASA.BusinessLayer.CLS_Config99

                    ' A project named by several warehouse rows receives the status once per
                    ' row. Warehouses whose ProyectoID matches no deserialized project are
                    ' skipped.
                    For Each proyObj As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In oProjectLS
                        If proyObj.Id = IdProyecto Then
                            ' Each matching project supplies its own connection strings, and only
                            ' the system connection string is used below.
                            oConnSE = oProjBAL.GetConnectionStringsObject(proyObj)

                            ' The status is read again from the local database for each matching
                            ' project instead of once before the loops.
                            Dim oEstatus As CLS_EstatusInfo = oEstatusDAL.GetEntityObject(Num_Doc)
                            ' A missing status is skipped without error.
                            If Not oEstatus Is Nothing Then
                                oEstatusDAL.Replicate(oEstatus, oConnSE.SystemConnectionString)
                            End If

                        End If
                    Next
                Next
            End If

            Return iRes
        Catch ex As Exception
            Dim message__1 As String = String.Format("CLS_EstatusBAL.ReplicateToInvet: {0}", ex.Message)
            System.Console.WriteLine(message__1)
            ' The rethrown exception carries only the prefixed message; the caught exception is
            ' not attached as an inner exception.
            Throw New Exception(message__1)
        End Try
    End Function

End Class
End Namespace

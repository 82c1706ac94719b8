Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace InventCore.BusinessLayer
    ''' <summary>
    ''' Requisition book (sc_DocumentoGeneral): the fields of the inventory general document plus the
    ''' authorization fields, with the requisition views that vistas/VistasCompras.vb builds and a
    ''' subset per view.
    ''' </summary>
    Public Class CLS_sc_DocumentoGeneral
        Public Const BookName As String = "sc_DocumentoGeneral"

        ''' <summary>
        ''' The general document fields plus the header ProcesadaOc, Autorizada and QuienAutoriza and
        ''' the detail CantAutorizada and DocProveedor, the fields the requisition and purchase order
        ''' views read.
        ''' </summary>
        Public Shared Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Dim Fields As CLS_Template_Field_Collection = New CLS_DocumentoGeneralBAL().GetTemplateFieldCollection()
            For Each Field As CLS_Template_Fields In {Campo("ProcesadaOc", "Procesada OC", "TEXTO", 40, False, False, 1, 50),
                                                       Campo("Autorizada", "Autorizada", "TEXTO", 41, False, False, 1, 50),
                                                       Campo("QuienAutoriza", "Quién Autoriza", "TEXTO", 42, False),
                                                       Campo("CantAutorizada", "Cant. Autorizada", "NUMERO", 43, False, False, 50, 110, "D"c),
                                                       Campo("DocProveedor", "Doc. Proveedor", "TEXTO", 44, False, False, 50, 110, "D"c)}
                Field.Hide = True
                Fields.Add(Field)
            Next
            Return Fields
        End Function

        ''' <summary>
        ''' The template is named as the book, which is how the views find it.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Return Estructura(AssemblyName, BookName, BookName, GetTemplateFieldCollection())
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_sc_DocumentoGeneral.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        Public Function GetOrCreateViewReq(ByVal ViewName As String) As Integer
            Dim Vistas As New vistas.VistasCompras
            Select Case ViewName
                Case "sc_ReqAutorizada"
                    Return Vistas.GetOrCreateVieweReqAutorizada(ViewName)
                Case "sc_ReqAsignada"
                    Return Vistas.GetOrCreateVieweReqAsignada(ViewName)
                Case Else
                    Return Vistas.GetOrCreateVieweReq(ViewName)
            End Select
        End Function

        Public Function GetOrCreateDefaultSubGR() As CLS_SubsetInfo
            Return SubsetCatalogo(BookName, "Requisiciones")
        End Function

        Public Function GetOrCreateSubset(ByVal ViewName As String) As CLS_SubsetInfo
            Return SubsetVista(ViewName)
        End Function
    End Class
End Namespace

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace InventCore.BusinessLayer
    ''' <summary>
    ''' Purchase order book (DocumentoGeneralOC) with the fields of the requisition book, the purchase
    ''' order views that vistas/VistasCompras.vb builds and a subset per view.
    ''' </summary>
    Public Class CLS_DocumentoGeneralOCBal
        Public Const BookName As String = "DocumentoGeneralOC"

        ''' <summary>
        ''' The template is named as the book, which is how the views find it.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Return Estructura(AssemblyName, BookName, BookName, CLS_sc_DocumentoGeneral.GetTemplateFieldCollection())
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_DocumentoGeneralOCBal.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        Public Function GetOrCreateViewOC(ByVal ViewName As String) As Integer
            Dim Vistas As New vistas.VistasCompras
            If ViewName = "OCDepartamento" Then Return Vistas.GetOrCreateVieweOCDepartamento(ViewName)
            Return Vistas.GetOrCreateVieweOCEntramcia(ViewName)
        End Function

        Public Function GetOrCreateDefaultSubOC() As CLS_SubsetInfo
            Return SubsetCatalogo(BookName, "Ordenes de Compra")
        End Function

        Public Function GetOrCreateSubset(ByVal ViewName As String) As CLS_SubsetInfo
            Return SubsetVista(ViewName)
        End Function
    End Class
End Namespace

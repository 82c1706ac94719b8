Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace ComprasCore.BusinessLayer

    ''' <summary>
    ''' Contratos (libro COM_Contratos), con los campos de CLS_ContratosInfo.
    ''' </summary>
    Public Class CLS_ContratosBAL

        ''' <summary>
        ''' Used by both methods below, so the structure and the default subset are tied to one
        ''' book.
        ''' </summary>
        Public Const BookName As String = "COM_Contratos"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Campos As New CLS_Template_Field_Collection
                ' Header fields Clave and Contrato carry the "!" marker; Descripcion is added
                ' without it.
                AgregaCampos(Campos, "E"c, "Clave!", "Contrato!", "Descripcion")
                Return InventCore.BusinessLayer.ModCatalogos.Estructura(AssemblyName, BookName, "Contratos", Campos)
            Catch ex As Exception
                ' The prefix names the class and method, while the original exception stays
                ' attached as InnerException.
                Throw New Exception(String.Format("CLS_ContratosBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        Public Function GetOrCreateDefaultSubSet() As CLS_SubsetInfo
            ' The subset title "Contratos" matches the book title used in GetBookStructure.
            Return InventCore.BusinessLayer.ModCatalogos.SubsetCatalogo(BookName, "Contratos")
        End Function

    End Class

End Namespace

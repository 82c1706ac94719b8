Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace ComprasCore.BusinessLayer

    ''' <summary>
    ''' Centros de costo (libro COM_CentrosCostos), con los campos de CLS_CentroCosto_Info.
    ''' </summary>
    Public Class CLS_CentrosCostos_BAL

        ''' <summary>
        ''' GetBookStructure and GetOrCreateDefaultSubSet both pass this name to ModCatalogos, so
        ''' the structure and the subset belong to the same book.
        ''' </summary>
        Public Const BookName As String = "COM_CentrosCostos"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Campos As New CLS_Template_Field_Collection
                ' Three header fields ("E"c section) in this order: Clave and CentroCosto with the
                ' "!" marker, CtaContable without it.
                AgregaCampos(Campos, "E"c, "Clave!", "CentroCosto!", "CtaContable")
                Return InventCore.BusinessLayer.ModCatalogos.Estructura(AssemblyName, BookName, "Centros de Costo", Campos)
            Catch ex As Exception
                ' The original exception is kept as InnerException, so its stack trace survives
                ' the added class and method prefix.
                Throw New Exception(String.Format("CLS_CentrosCostos_BAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        Public Function GetOrCreateDefaultSubSet() As CLS_SubsetInfo
            ' The subset title "Centros de Costo" is the same text used as the book title above.
            Return InventCore.BusinessLayer.ModCatalogos.SubsetCatalogo(BookName, "Centros de Costo")
        End Function

    End Class

End Namespace

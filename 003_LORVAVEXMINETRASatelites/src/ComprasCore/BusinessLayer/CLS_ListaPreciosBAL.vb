Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.DataLayer

Namespace ComprasCore.BusinessLayer

    ''' <summary>
    ''' Lista de precios de compra (libro COM_ListaPrecios): precio de un artículo con un proveedor
    ''' a una fecha de compra.
    ''' </summary>
    Public Class CLS_ListaPreciosBAL

        ''' <summary>
        ''' Taken from CLS_ListaPreciosDAL.BookName, so the business and data layers name the same
        ''' book.
        ''' </summary>
        Public Const BookName As String = CLS_ListaPreciosDAL.BookName

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Campos As New CLS_Template_Field_Collection
                ' Supplier, article and price carry the "!" marker; the price field has the NUMERO
                ' suffix and FechaCompra has FECHA with no marker.
                AgregaCampos(Campos, "E"c, "ClaveProveedor!", "ClaveArticulo!", "PrecioArticulo:NUMERO!", "FechaCompra:FECHA")
                Return InventCore.BusinessLayer.ModCatalogos.Estructura(AssemblyName, BookName, "Lista de Precios Compras", Campos)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_ListaPreciosBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        Public Function GetHelp_ListaPrecios() As Integer
            ' The help over this book lists ClaveArticulo first, then ClaveProveedor and
            ' PrecioArticulo, and returns the id that Ayuda gives.
            Return InventCore.BusinessLayer.ModCatalogos.Ayuda(BookName, "ClaveArticulo", "ClaveProveedor", "PrecioArticulo")
        End Function

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            ' The subset title "Lista de Precios Compra" differs by one letter from the structure
            ' title "Lista de Precios Compras".
            Return InventCore.BusinessLayer.ModCatalogos.SubsetCatalogo(BookName, "Lista de Precios Compra")
        End Function

    End Class

End Namespace

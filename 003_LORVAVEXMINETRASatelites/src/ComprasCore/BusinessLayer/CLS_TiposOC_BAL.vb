Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace ComprasCore.BusinessLayer

    ''' <summary>
    ''' Tipos de orden de compra (libro COM_TiposOC), con los campos de CLS_TiposOC_Info.
    ''' </summary>
    Public Class CLS_TiposOC_BAL

        Public Const BookName As String = "COM_TiposOC"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Campos As New CLS_Template_Field_Collection
                ' Adds three TEXTO fields to section "E": Clave and TipoOrden are mandatory
                ' because of the trailing "!", and Descripcion is optional; they get BaseField 1,
                ' 2, 3 and Coord_Y 25, 45, 65.
                AgregaCampos(Campos, "E"c, "Clave!", "TipoOrden!", "Descripcion")
                Return InventCore.BusinessLayer.ModCatalogos.Estructura(AssemblyName, BookName, "Tipos de Orden de Compra", Campos)
            Catch ex As Exception
                ' The original exception is kept as InnerException, and the message gets the class
                ' and method prefix.
                Throw New Exception(String.Format("CLS_TiposOC_BAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

    End Class

End Namespace

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace ComprasCore.BusinessLayer

    ''' <summary>
    ''' Conceptos de gasto (libro COM_ConceptosGastos), con los campos de CLS_ConceptoGasto_Info.
    ''' </summary>
    Public Class CLS_ConceptosGastos_BAL

        ''' <summary>
        ''' Both the structure and the default subset are built from this one name, so the two refer
        ''' to the same book.
        ''' </summary>
        Public Const BookName As String = "COM_ConceptosGastos"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Campos As New CLS_Template_Field_Collection
                ' Four header fields: Descripcion with the "!" marker, then the expense account
                ' and the two withholding accounts (IVA and ISR) without it.
                AgregaCampos(Campos, "E"c, "Descripcion!", "CuentaContable", "CtaContableRetIVA", "CtaContableRetISR")
                Return InventCore.BusinessLayer.ModCatalogos.Estructura(AssemblyName, BookName, "Conceptos de Gasto", Campos)
            Catch ex As Exception
                ' The caught exception is passed as InnerException, so the underlying error and
                ' its stack are still available to the caller.
                Throw New Exception(String.Format("CLS_ConceptosGastos_BAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        Public Function GetOrCreateDefaultSubSet() As CLS_SubsetInfo
            ' The subset title "Conceptos de Gasto" matches the book title given to Estructura.
            Return InventCore.BusinessLayer.ModCatalogos.SubsetCatalogo(BookName, "Conceptos de Gasto")
        End Function

    End Class

End Namespace

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace InventCore.BusinessLayer
    ''' <summary>
    ''' Book of the accounting lines of entries (INV_Invsae15) the entry voucher procedure writes,
    ''' with the columns of INV_Invsas16.
    ''' </summary>
    Public Class CLS_Invsae15BAL
        Public Const BookName As String = "INV_Invsae15"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Return Estructura(AssemblyName, BookName, "Pólizas de Entradas Inventario", New CLS_Invsas16BAL().GetTemplateFieldCollection())
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_Invsae15BAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function
    End Class
End Namespace

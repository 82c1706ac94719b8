Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace InventCore.BusinessLayer
    ''' <summary>
    ''' Book of stock balances per article and date (INV_Saldos), kept by the day-close procedure.
    ''' </summary>
    Public Class CLS_DBSaldoBAL
        ''' <summary>
        ''' The structure has four fields: article, date, stock and amount. The day-close procedure
        ''' fills these columns by name.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Fields As New CLS_Template_Field_Collection
                Fields.Add(Campo("Articulo", "Artículo", "TEXTO", 1))
                Fields.Add(Campo("Fecha", "Fecha", "FECHA", 2))
                Fields.Add(Campo("Existencia", "Existencia", "NUMERO", 3, False))
                Fields.Add(Campo("Importe", "Importe", "NUMERO", 4, False))
                ' The book name is taken from CLS_DBSaldoDAL, so the structure is registered under
                ' the same name the data layer uses.
                Return Estructura(AssemblyName, DataLayer.CLS_DBSaldoDAL.BookName, "Saldos de Inventario", Fields)
            Catch ex As Exception
                ' The failure is rewrapped with the method name, and the original exception is
                ' kept as the inner exception.
                Throw New Exception(String.Format("CLS_DBSaldoBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function
    End Class
End Namespace

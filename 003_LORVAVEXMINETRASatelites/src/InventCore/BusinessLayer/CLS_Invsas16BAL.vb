Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace InventCore.BusinessLayer
    ''' <summary>
    ''' Book of the accounting lines of exits (INV_Invsas16) the exit voucher procedure writes; the
    ''' entry book INV_Invsae15 has the same columns.
    ''' </summary>
    Public Class CLS_Invsas16BAL
        ''' <summary>
        ''' Builds the column list from the Columns table; CLS_Invsae15BAL calls this same method,
        ''' so the entry book and this exit book get identical columns in the same order.
        ''' </summary>
        Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Dim Fields As New CLS_Template_Field_Collection
            ' The columns CLS_Invsas16DAL reads and writes (CLS_InvsaInfo).
            Dim Columns As String(,) = {{"Fecha", "FECHA"}, {"Cuenta", "NUMERO"}, {"Cargos", "NUMERO"}, {"Creditos", "NUMERO"},
                                        {"Depto", "TEXTO"}, {"Origen", "TEXTO"}, {"Refern", "NUMERO"}, {"FhaPago", "FECHA"},
                                        {"referc", "TEXTO"}, {"MonIVA", "NUMERO"}, {"TotFac", "NUMERO"}, {"TipoDoc", "NUMERO"},
                                        {"NoDoc", "NUMERO"}, {"IdSupplier", "NUMERO"}, {"SerieReferencia", "TEXTO"}}
            For i As Integer = 0 To Columns.GetUpperBound(0)
                ' Each row passes its column name as both name and caption, and its second entry
                ' as the type. The position is 1-based, so row 0 "Fecha" becomes position 1 and
                ' the last row, index 14, becomes position 15.
                Fields.Add(Campo(Columns(i, 0), Columns(i, 0), Columns(i, 1), i + 1, False))
            Next
            Return Fields
        End Function

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                ' The book name comes from CLS_Invsas16DAL.BookName, so the DAL and the book
                ' always use the same name.
                Return Estructura(AssemblyName, DataLayer.CLS_Invsas16DAL.BookName, "Pólizas de Salidas Inventario", GetTemplateFieldCollection())
            Catch ex As Exception
                ' Prefixes the method name to the message and keeps the original exception as the
                ' inner one.
                Throw New Exception(String.Format("CLS_Invsas16BAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function
    End Class
End Namespace

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace InventCore.BusinessLayer
    ''' <summary>
    ''' Business layer for the price controls a document type uses (ControldePrecio): the price is
    ''' captured, or the average price is taken.
    ''' </summary>
    Public Class CLS_ControlPrecioBAL
        ''' <summary>
        ''' The book name is a literal here, unlike the warehouse BAL, which copies its name from a
        ''' data layer constant.
        ''' </summary>
        Public Const BookName As String = "INV_ControlPrecio"
        Public Const SubSetName As String = "SubSet-INV_ControlPrecio"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Fields As New CLS_Template_Field_Collection
                ' Clave and Descripcion are the only fields. InsertaRegistrosDefault fills them by
                ' these exact names, so renaming either one here breaks the default rows.
                Fields.Add(Campo("Clave", "Clave", "TEXTO", 1, True, True))
                Fields.Add(Campo("Descripcion", "Descripción", "TEXTO", 2, True, False, 50, 400))
                Return Estructura(AssemblyName, BookName, "Control de Precio Inventario", Fields)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_ControlPrecioBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            ' The default subset is found or created under the title "Control de Precio".
            Return SubsetCatalogo(BookName, "Control de Precio")
        End Function

        Public Sub InsertaRegistrosDefault()
            ' Each inner pair follows the column order {"Clave","Descripcion"}. This gives two
            ' rows, C for captured price and P for average price, which document types can then
            ' refer to by Clave.
            RegistrosDefault(BookName, {"Clave", "Descripcion"}, {{"C", "Captura de Precio"}, {"P", "Precio Promedio"}})
        End Sub
    End Class
End Namespace

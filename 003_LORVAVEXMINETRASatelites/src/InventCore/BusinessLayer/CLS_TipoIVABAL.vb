Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace InventCore.BusinessLayer
    ''' <summary>
    ''' Business layer for the VAT types (book INV_TipoIVA). Documents store Tipo in TipodeIVA, which
    ''' defaults to "2".
    ''' </summary>
    Public Class CLS_TipoIVABAL
        Public Const BookName As String = "INV_TipoIVA"
        Public Const SubSetName As String = "SubSet-INV_TipoIVA"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Fields As New CLS_Template_Field_Collection
                ' Tipo is the key field and passes 1 as its seventh argument. The codes seeded
                ' below are all one character long.
                Fields.Add(Campo("Tipo", "Tipo", "TEXTO", 1, True, True, 1))
                Fields.Add(Campo("Descripcion", "Descripción", "TEXTO", 2, True, False, 50, 400))
                Return Estructura(AssemblyName, BookName, "Tipos de IVA Inventario", Fields)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_TipoIVABAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        Public Function GetHelp_TipoIVA() As Integer
            ' The help value is Tipo, which is the code documents store in TipodeIVA.
            Return Ayuda(BookName, "Tipo", "Descripcion")
        End Function

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Return SubsetCatalogo(BookName, "Tipos de IVA")
        End Function

        Public Sub InsertaRegistrosDefault()
            ' Seeds "0" Sin IVA, "1" IVA Incluido and "2" Más IVA. "2" is the TipodeIVA default
            ' named in the class summary, so dropping it would leave that default without a
            ' catalog row.
            RegistrosDefault(BookName, {"Tipo", "Descripcion"}, {{"0", "Sin IVA"}, {"1", "IVA Incluido"}, {"2", "Más IVA"}})
        End Sub
    End Class
End Namespace

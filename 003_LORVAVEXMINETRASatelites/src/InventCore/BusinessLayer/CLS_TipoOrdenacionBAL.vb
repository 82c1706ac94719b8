Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace InventCore.BusinessLayer
    ''' <summary>
    ''' Business layer for the sort orders the reports ask for (@ORDENARX, default "N").
    ''' </summary>
    Public Class CLS_TipoOrdenacionBAL
        Public Const BookName As String = "INV_TipoOrdenacion"
        Public Const SubSetName As String = "SubSet-INV_TipoOrdenacion"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Fields As New CLS_Template_Field_Collection
                ' Clave is the key field and Descripcion is the text shown; this is the same
                ' two-field shape as the other catalogs.
                Fields.Add(Campo("Clave", "Clave", "TEXTO", 1, True, True))
                Fields.Add(Campo("Descripcion", "Descripción", "TEXTO", 2, True, False, 50, 400))
                Return Estructura(AssemblyName, BookName, "Tipos de Ordenación Inventario", Fields)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_TipoOrdenacionBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        Public Function GetHelp_TipoOrdenacion() As Integer
            ' The help hands back Clave, so a report's @ORDENARX gets "C" or "N", not the
            ' description.
            Return Ayuda(BookName, "Clave", "Descripcion")
        End Function

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Return SubsetCatalogo(BookName, "Tipos de Ordenación")
        End Function

        Public Sub InsertaRegistrosDefault()
            ' Seeds "C" to sort by key and "N" to sort by name. "N" is the report default, so
            ' removing that row would leave the default without a matching entry in the help.
            RegistrosDefault(BookName, {"Clave", "Descripcion"}, {{"C", "Por Clave"}, {"N", "Por Nombre"}})
        End Sub
    End Class
End Namespace

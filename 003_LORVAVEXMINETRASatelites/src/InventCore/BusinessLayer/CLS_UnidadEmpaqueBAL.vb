Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace InventCore.BusinessLayer
    ''' <summary>
    ''' Business layer for the units and packages (book INV_UnidadEmpaque) the article fields
    ''' Medida and Empaque pick from.
    ''' </summary>
    Public Class CLS_UnidadEmpaqueBAL
        Public Const BookName As String = "INV_UnidadEmpaque"
        Public Const SubSetName As String = "SubSet-INV_UnidadEmpaque"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Fields As New CLS_Template_Field_Collection
                ' Clave is the key field; article fields Medida and Empaque store this code.
                Fields.Add(Campo("Clave", "Clave", "TEXTO", 1, True, True))
                Fields.Add(Campo("Descripcion", "Descripción", "TEXTO", 2, True, False, 50, 400))
                Return Estructura(AssemblyName, BookName, "Unidades y Empaques Inventario", Fields)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_UnidadEmpaqueBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        Public Function GetHelp_UnidadEmpaque() As Integer
            ' The help value is Clave. For example, picking "Pieza" stores "PZA" in Medida or
            ' Empaque.
            Return Ayuda(BookName, "Clave", "Descripcion")
        End Function

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Return SubsetCatalogo(BookName, "Unidades y Empaques")
        End Function

        Public Sub InsertaRegistrosDefault()
            ' Seeds five codes: PZA, CJA, KG, LT and MT.
            RegistrosDefault(BookName, {"Clave", "Descripcion"}, {{"PZA", "Pieza"}, {"CJA", "Caja"}, {"KG", "Kilogramo"}, {"LT", "Litro"}, {"MT", "Metro"}})
        End Sub

        ''' <summary>
        ''' Copies unit Num_Doc into the database of every warehouse project (TipoAlmacen 1); a
        ''' missing unit copies nothing.
        ''' </summary>
        Public Function ReplicateToInvet(ByVal Num_Doc As Integer) As Integer
            Try
                ' One DAL instance reads the unit and writes it to each warehouse connection.
                Dim MiDataLayer As New CLS_UnidadEmpaqueDAL
                For Each ConnString As String In ConexionesAlmacenes()
                    ' The unit is read again on every pass, so N warehouse connections mean N
                    ' reads. With no connections nothing is read and 0 is still returned.
                    Dim Unidad As CLS_UnidadEmpaqueInfo = MiDataLayer.GetEntityObject(Num_Doc)
                    ' Id 0 or less counts as missing, the same as Nothing.
                    If Unidad IsNot Nothing AndAlso Unidad.Id > 0 Then MiDataLayer.Replicate(Unidad, ConnString)
                Next
                ' Success always returns 0; errors show up only as the exception below.
                Return 0
            Catch ex As Exception
                Dim texto As String = String.Format("CLS_UnidadEmpaqueBAL.ReplicateToInvet: {0}", ex.Message)
                Console.WriteLine(texto)
                ' The console gets the message first. The new exception keeps only the text, not
                ' the original exception.
                Throw New Exception(texto)
            End Try
        End Function
    End Class
End Namespace

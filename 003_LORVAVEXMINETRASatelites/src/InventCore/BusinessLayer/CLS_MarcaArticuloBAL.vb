Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace InventCore.BusinessLayer
    ''' <summary>
    ''' Business layer for the article brands (book INV_Marcas).
    ''' </summary>
    Public Class CLS_MarcaArticuloBAL
        Public Const BookName As String = "INV_Marcas"
        Public Const SubSetName As String = "SubSet-INV_Marcas"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Fields As New CLS_Template_Field_Collection
                ' Clave is field 1 and passes True as its sixth argument, while Nombre passes
                ' False. CLS_TipoDocumentoBAL uses the same split for its unique type number.
                Fields.Add(Campo("Clave", "Clave", "TEXTO", 1, True, True))
                Fields.Add(Campo("Nombre", "Nombre", "TEXTO", 2, True, False, 50, 400))
                Return Estructura(AssemblyName, BookName, "Marcas de Artículos Inventario", Fields)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_MarcaArticuloBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Return SubsetCatalogo(BookName, "Marcas de Artículos")
        End Function

        Public Sub InsertaRegistrosDefault()
            ' Seeds the single row Clave "0", "Sin Marca", which gives articles a brand value to
            ' hold before any real brand exists.
            RegistrosDefault(BookName, {"Clave", "Nombre"}, {{"0", "Sin Marca"}})
        End Sub

        ''' <summary>
        ''' Copies brand Num_Doc into the database of every warehouse project (TipoAlmacen 1);
        ''' a missing brand copies nothing.
        ''' </summary>
        Public Function ReplicateToInvet(ByVal Num_Doc As Integer) As Integer
            Try
                ' One DAL instance does both jobs: it reads the brand and writes it to each
                ' warehouse connection.
                Dim MiDataLayer As New CLS_MarcaArticuloDAL
                For Each ConnString As String In ConexionesAlmacenes()
                    ' The brand is read again on every pass of the loop, so N warehouse
                    ' connections mean N reads. With no connections nothing is read and the method
                    ' still returns 0.
                    Dim Marca As CLS_MarcaArticuloInfo = MiDataLayer.GetEntityObject(Num_Doc)
                    ' An Id of 0 or less is treated like Nothing, so no row is replicated.
                    If Marca IsNot Nothing AndAlso Marca.Id > 0 Then MiDataLayer.Replicate(Marca, ConnString)
                Next
                ' Success always returns 0; failures show up only as exceptions.
                Return 0
            Catch ex As Exception
                Dim texto As String = String.Format("CLS_MarcaArticuloBAL.ReplicateToInvet: {0}", ex.Message)
                Console.WriteLine(texto)
                ' The message is written to the console first. The rethrown exception carries only
                ' the text, with no inner exception, unlike GetBookStructure.
                Throw New Exception(texto)
            End Try
        End Function
    End Class
End Namespace

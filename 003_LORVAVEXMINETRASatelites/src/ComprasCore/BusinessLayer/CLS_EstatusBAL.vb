Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.DataLayer

Namespace ComprasCore.BusinessLayer

    ''' <summary>
    ''' Estatus de los documentos de Compras (libro COM_Estatus): Clave y Descripción.
    ''' </summary>
    Public Class CLS_EstatusBAL

        ''' <summary>
        ''' Taken from CLS_EstatusDAL.BookName, so this class and the data layer always name the
        ''' same book.
        ''' </summary>
        Public Const BookName As String = CLS_EstatusDAL.BookName

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Campos As New CLS_Template_Field_Collection
                ' Both fields are marked with "!"; GetHelp_Estatus later shows them in the same
                ' order.
                AgregaCampos(Campos, "E"c, "Clave!", "Descripcion!")
                Return InventCore.BusinessLayer.ModCatalogos.Estructura(AssemblyName, BookName, "Estatus Documento Compras", Campos)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_EstatusBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' Solo se llena cuando el libro no tiene ningún estatus.
        ''' </summary>
        Public Sub InsertaRegistrosDefault()
            Try
                ' Loads every row with num_doc > 0, so an empty HeaderTable means the book has no
                ' estatus yet.
                Dim BookDS As New CLS_BookDataset(BookName, "num_doc > 0")
                ' When HeaderTable is Nothing nothing is inserted; when rows already exist a
                ' second call adds nothing, so repeated runs don't duplicate the nine defaults.
                If BookDS.HeaderTable IsNot Nothing AndAlso BookDS.HeaderTable.Rows.Count = 0 Then
                    ' Nine key/description pairs, each turned into one new header row; the order
                    ' here is the order the rows are added.
                    For Each Estatus As String() In {New String() {"N", "NUEVO"}, New String() {"PS", "POR SURTIR"},
                                                     New String() {"SP", "SURTIDO PARCIAL"}, New String() {"ST", "SURTIDO TOTAL"},
                                                     New String() {"AC", "AUTORIZADO PARA COMPRA"}, New String() {"F", "SURTIDO PARCIALMENTE"},
                                                     New String() {"A", "AFECTADO"}, New String() {"T", "TERMINADO"},
                                                     New String() {"C", "CANCELADO"}}
                        Dim Row As DataRow = BookDS.HeaderTable.NewRow
                        Row("Clave") = Estatus(0)
                        Row("Descripcion") = Estatus(1)
                        BookDS.HeaderTable.Rows.Add(Row)
                    Next
                    ' The rows are only added in memory inside the loop; this single Update writes
                    ' all nine, and without it nothing reaches the book.
                    BookDS.Update()
                End If
            Catch ex As Exception
                ' Unlike GetBookStructure, this wrapper keeps only the message and does not attach
                ' the original exception.
                Throw New Exception(String.Format("CLS_EstatusBAL.InsertaRegistrosDefault: {0}", ex.Message))
            End Try
        End Sub

        Public Function GetHelp_Estatus() As Integer
            ' Returns the Integer id that ModCatalogos.Ayuda gives for a help over this book
            ' listing Clave followed by Descripcion.
            Return InventCore.BusinessLayer.ModCatalogos.Ayuda(BookName, "Clave", "Descripcion")
        End Function

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            ' The extra False argument is passed to SubsetCatalogo here, while the CentrosCostos,
            ' Contratos and ConceptosGastos classes call it without one.
            Return InventCore.BusinessLayer.ModCatalogos.SubsetCatalogo(BookName, "Todos los Estatus", False)
        End Function

    End Class

End Namespace

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.DataLayer

Namespace ComprasCore.BusinessLayer

    ''' <summary>
    ''' Prioridades de los documentos de Compras (libro COM_Prioridad): Clave y Descripción.
    ''' </summary>
    Public Class CLS_PrioridadBAL

        ''' <summary>
        ''' Taken from CLS_PrioridadDAL.BookName, so both layers work on the same book.
        ''' </summary>
        Public Const BookName As String = CLS_PrioridadDAL.BookName

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Campos As New CLS_Template_Field_Collection
                ' Clave and Descripcion both carry the "!" marker, in the same order that
                ' GetHelp_Prioridad shows them.
                AgregaCampos(Campos, "E"c, "Clave!", "Descripcion!")
                Return InventCore.BusinessLayer.ModCatalogos.Estructura(AssemblyName, BookName, "Prioridad Documento Compras", Campos)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_PrioridadBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' Solo se llena cuando el libro no tiene ninguna prioridad. "E" es la de las requisiciones
        ''' especiales (reporte COM_ReqEspeciales) y "N" la que lleva una requisición normal.
        ''' </summary>
        Public Sub InsertaRegistrosDefault()
            Try
                ' Reads every row with num_doc > 0; an empty HeaderTable means the book has no
                ' prioridades yet.
                Dim BookDS As New CLS_BookDataset(BookName, "num_doc > 0")
                ' Nothing is inserted when HeaderTable is Nothing or already has rows, so running
                ' the method again never duplicates the three defaults.
                If BookDS.HeaderTable IsNot Nothing AndAlso BookDS.HeaderTable.Rows.Count = 0 Then
                    ' Three pairs, NORMAL, URGENTE and ESPECIAL, each added as one header row in
                    ' that order.
                    For Each Prioridad As String() In {New String() {"N", "NORMAL"}, New String() {"U", "URGENTE"}, New String() {"E", "ESPECIAL"}}
                        Dim Row As DataRow = BookDS.HeaderTable.NewRow
                        Row("Clave") = Prioridad(0)
                        Row("Descripcion") = Prioridad(1)
                        BookDS.HeaderTable.Rows.Add(Row)
                    Next
                    ' The rows exist only in memory until this single Update writes all three;
                    ' without it the book stays empty.
                    BookDS.Update()
                End If
            Catch ex As Exception
                ' Only the message is kept; the original exception isn't attached, unlike the
                ' GetBookStructure wrapper.
                Throw New Exception(String.Format("CLS_PrioridadBAL.InsertaRegistrosDefault: {0}", ex.Message))
            End Try
        End Sub

        Public Function GetHelp_Prioridad() As Integer
            ' Returns the id that Ayuda gives for a help over this book listing Clave and then
            ' Descripcion.
            Return InventCore.BusinessLayer.ModCatalogos.Ayuda(BookName, "Clave", "Descripcion")
        End Function

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            ' The subset is requested with the title "Todas las Prioridades" and the extra False
            ' argument, as in CLS_EstatusBAL.
            Return InventCore.BusinessLayer.ModCatalogos.SubsetCatalogo(BookName, "Todas las Prioridades", False)
        End Function

    End Class

End Namespace

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.DataLayer

Namespace ComprasCore.BusinessLayer

    ''' <summary>
    ''' Tipos de documento de Compras (libro COM_TipoDocumento). TipodeDocumento es el número que
    ''' guardan los documentos y que la configuración general nombra en ID_REQ, ID_OC, ID_SUR,
    ''' ID_RA, ID_RC, ID_OCS, ID_OCF e ID_OCD; NextFolio es el siguiente folio del tipo.
    ''' </summary>
    Public Class CLS_TipoDocumentoBAL

        Public Const BookName As String = CLS_TipoDocumentoDAL.BookName

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Campos As New CLS_Template_Field_Collection
                AgregaCampos(Campos, "E"c, "Nombre!", "Modificable", "ControldePrecio", "TipodeDocumento:NUMERO!",
                             "Relacion1:NUMERO", "Relacion2:NUMERO", "NextFolio:NUMERO!", "GeneraPoliza")
                Return InventCore.BusinessLayer.ModCatalogos.Estructura(AssemblyName, BookName, "Tipo de Documento Compras", Campos)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_TipoDocumentoBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' Solo se llena cuando el libro no tiene ningún tipo. Los números son los que
        ''' CLS_ConfigGeneralBAL.InsertaRegistrosDefault pone en ID_REQ (1), ID_OC (2), ID_SUR (3),
        ''' ID_RA (4), ID_RC (5), ID_OCS (6), ID_OCF (7) e ID_OCD (8).
        ''' </summary>
        Public Sub InsertaRegistrosDefault()
            Try
                Dim BookDS As New CLS_BookDataset(BookName, "num_doc > 0")
                If BookDS.HeaderTable IsNot Nothing AndAlso BookDS.HeaderTable.Rows.Count = 0 Then
                    Dim Nombres() As String = {CLS_DocumentoGeneralBAL.ViewNameREQ, CLS_DocumentoGeneralBAL.ViewNameOC, CLS_DocumentoGeneralBAL.ViewNameSUR,
                                               CLS_DocumentoGeneralBAL.ViewNameRA, CLS_DocumentoGeneralBAL.ViewNameRC, CLS_DocumentoGeneralBAL.ViewNameOCS,
                                               CLS_DocumentoGeneralBAL.ViewNameOCF, CLS_DocumentoGeneralBAL.ViewNameOCD}
                    For i As Integer = 0 To Nombres.Length - 1
                        Dim Row As DataRow = BookDS.HeaderTable.NewRow
                        Row("Nombre") = Nombres(i)
                        Row("Modificable") = "S"
                        Row("ControldePrecio") = "N"
                        Row("TipodeDocumento") = i + 1
                        Row("Relacion1") = 0
                        Row("Relacion2") = 0
                        Row("NextFolio") = 1
                        Row("GeneraPoliza") = "N"
                        BookDS.HeaderTable.Rows.Add(Row)
                    Next
                    BookDS.Update()
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_TipoDocumentoBAL.InsertaRegistrosDefault: {0}", ex.Message))
            End Try
        End Sub

        Public Function GetHelp_TipoDocumento() As Integer
            Return InventCore.BusinessLayer.ModCatalogos.Ayuda(BookName, "TipodeDocumento", "Nombre")
        End Function

        ''' <summary>
        ''' Relacion1 y Relacion2 apuntan a otros tipos de documento; Modificable y GeneraPoliza son
        ''' S/N. Un campo que no esté en la plantilla se deja como está.
        ''' </summary>
        Public Sub AyudaTipoDocumento()
            Try
                Dim BookInfo As CLS_BookInfo = New CLS_Book().GetBook(BookName)
                Dim IdAyudaTipo As Integer = GetHelp_TipoDocumento()
                Dim IdAyudaSiNo As Integer = New InventCore.BusinessLayer.CLS_SiNoBAL().GetHelp_SiNo()
                For Each Campo As String In {"Relacion1", "Relacion2", "Modificable", "GeneraPoliza"}
                    Dim Fields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = Campo, .SectionType = "E"c, .TemplateId = BookInfo.TemplateId})
                    If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                        Fields(0).HelpId = If(Campo.StartsWith("Relacion"), IdAyudaTipo, IdAyudaSiNo)
                        Fields(0).Save()
                    End If
                Next
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_TipoDocumentoBAL.AyudaTipoDocumento: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Filtro "solo documentos de este tipo" sobre la plantilla del libro BookName (el de
        ''' documentos), el mismo que arma CLS_DocumentoGeneralBAL para sus vistas.
        ''' </summary>
        Public Function GetFilter_TipoDocumento(ByVal BookName As String, ByVal TipoDoc As String) As Integer
            Return New CLS_DocumentoGeneralBAL().GetFilter_TipoDocumento(BookName, TipoDoc)
        End Function

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Return InventCore.BusinessLayer.ModCatalogos.SubsetCatalogo(BookName, "Todos los Tipos de Documento", False)
        End Function

    End Class

End Namespace

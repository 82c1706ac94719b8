Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.DataLayer

Namespace ComprasCore.BusinessLayer

    ''' <summary>
    ''' Órdenes de compra (libro COM_OrdenesCompra): los campos que lee y escribe
    ''' CLS_OrdenesCompra_DAL, y el integrador que las muestra con sus partidas.
    ''' </summary>
    Public Class CLS_OrdenesCompra_BAL

        ''' <summary>
        ''' Shared with CLS_OrdenesCompra_DAL, so the structure built here matches the book the DAL
        ''' reads and writes.
        ''' </summary>
        Public Const BookName As String = CLS_OrdenesCompra_DAL.BookName
        ''' <summary>
        ''' Built from BookName, e.g. "Integrador-" joined to the order book's name;
        ''' GetOrCreateIntegratorOC both looks it up and saves it as Clave, so lookup and creation
        ''' always use the same key.
        ''' </summary>
        Public Const IntegradorName As String = "Integrador-" & BookName

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Campos As New CLS_Template_Field_Collection
                ' Header ("E"c) fields: order data, supplier, totals and taxes, related document
                ' numbers and the Partida1 to partida7 counters; only OrdenCompra carries the "!"
                ' marker.
                AgregaCampos(Campos, "E"c, "OrdenCompra!", "NumRequisicion", "NumReqCompra", "FueFaltante", "ClaveProveedor", "NombreProveedor",
                             "Factura", "Observaciones1", "ClaveDepartamen", "TiempoEntrega", "FechaEntrega:FECHA", "CondicionesPago",
                             "DescripcionOrde", "NombreDepartame", "Observaciones2", "Prioridad", "Autorizada", "QuienAutoriza", "ProcesadaOC",
                             "Uso", "TipoIVA", "PorcTotalIVA:NUMERO", "TipoDescuento", "Descuento:NUMERO", "TotalSubTotal:NUMERO",
                             "TotalDescuentos:NUMERO", "TotalIVA:NUMERO", "IEPS:NUMERO", "TotalGeneral:NUMERO", "RetIVA:NUMERO", "RetISR:NUMERO",
                             "RetFlete:NUMERO", "RetIVAxArren:NUMERO", "RetISRxArren:NUMERO", "GranTotal:NUMERO", "TipoDocumento:NUMERO",
                             "Estatus", "Documento:NUMERO", "REF1:NUMERO", "REF2:NUMERO", "FechaDocumento:FECHA", "DoctoSD:NUMERO",
                             "DoctoRC:NUMERO", "DoctoRA:NUMERO", "DoctoOrigen:NUMERO", "Definitiva:SINO", "NoContrato", "TipoOrden:NUMERO",
                             "Partida1:NUMERO", "Partida2:NUMERO", "Partida3:NUMERO", "partida4:NUMERO", "partida5:NUMERO", "partida6:NUMERO",
                             "partida7:NUMERO", "TOT_SubTotal:NUMERO", "Activo:SINO", "NumProveedor:NUMERO", "Fecha_OC:FECHA",
                             "ConceptoGasto", "CentroCosto", "CentroCostoMultiple:SINO", "Justificacion", "Moneda", "TipoCambio:NUMERO")
                ' Detail ("D"c) fields for each line of the order: quantities, price, tax
                ' percentages and amounts, and the numbers of the related exit, requisition and
                ' warehouse documents.
                AgregaCampos(Campos, "D"c, "Cantidad:NUMERO", "CantFaltante:NUMERO", "Codigo", "Descripcion", "PrecioUnitario:NUMERO",
                             "PorcIVA:NUMERO", "ValorIVA:NUMERO", "PorcIEPS:NUMERO", "ValorIEPS:NUMERO", "SubTotal:NUMERO", "Notas",
                             "REFDET1:NUMERO", "CantSurtir:NUMERO", "Existencia:NUMERO", "CantCompra:NUMERO", "Minimo:NUMERO", "Maximo:NUMERO",
                             "CantSalidas:NUMERO", "CantReqCompra:NUMERO", "DocSalida:NUMERO", "DocReqCompra:NUMERO", "DocReqAlmacen:NUMERO",
                             "CantReqAlmacen:NUMERO", "CantAutCompra:NUMERO", "FolioProveedor:NUMERO", "Autorizado:SINO")
                ' Header and detail fields travel together in the single Campos collection handed
                ' to Estructura.
                Return InventCore.BusinessLayer.ModCatalogos.Estructura(AssemblyName, BookName, "Órdenes de Compra", Campos)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_OrdenesCompra_BAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' Regresa el integrador de las órdenes de compra, creándolo la primera vez con el subset
        ''' del libro y la pestaña de sus partidas (COM_Partidas, ligadas por NumeroOrdenCompra).
        ''' Regresa Nothing mientras el libro no esté registrado.
        ''' </summary>
        Public Function GetOrCreateIntegratorOC() As CLS_IntegradorConfigInfo
            Try
                Dim IntegradorBAL As New CLS_IntegradorConfigBAL
                ' The lookup by IntegradorName may give back Nothing or an object whose Id is 0 or
                ' less.
                Dim Integrador As CLS_IntegradorConfigInfo = IntegradorBAL.GetEntityObject(IntegradorName)
                ' An integrador already saved is returned at once, so its subset link and Partidas
                ' tab are not added a second time.
                If Integrador IsNot Nothing AndAlso Integrador.Id > 0 Then Return Integrador

                Dim BookBAL As New CLS_Book
                Dim IdBook As Integer = BookBAL.GetId(BookName)
                ' If the order book isn't registered yet, nothing is saved and Nothing is
                ' returned; callers must handle that.
                If IdBook <= 0 Then Return Nothing

                ' An object returned with Id <= 0 is reused and its fields overwritten; a new
                ' instance is made only when the lookup gave Nothing.
                If Integrador Is Nothing Then Integrador = New CLS_IntegradorConfigInfo
                Integrador.BookId = IdBook
                Integrador.Clave = IntegradorName
                Integrador.Descripcion = "Integrador para ver las Órdenes de Compra con sus Partidas."
                Integrador.Nombre = "Integrador Órdenes de Compra"
                Integrador.UsarAgenda = False
                ' The Id returned by Save is stored on Integrador because the subset link and the
                ' tab below need it as IntegradorId and IdConfiguracion.
                Integrador.Id = IntegradorBAL.Save(Integrador)

                ' The subset "ORDENES DE COMPRA" of this book is linked to the integrador by its
                ' Id and Title.
                Dim Subset As CLS_SubsetInfo = InventCore.BusinessLayer.ModCatalogos.SubsetCatalogo(BookName, "ORDENES DE COMPRA")
                Dim SubConjunto As New CLS_SubConjuntosIntegradorInfo With {.IntegradorId = Integrador.Id, .SubconjuntoId = Subset.Id, .SubconjuntoName = Subset.Title}
                Dim SubConjuntoBAL As New CLS_SubConjuntosIntegradorBAL
                SubConjuntoBAL.Save(SubConjunto)

                ' The tab is added only if COM_Partidas is registered. If it isn't, the integrador
                ' is still saved and returned, and later calls leave at the Id check above, so the
                ' tab is never added afterwards.
                Dim IdPartidas As Integer = BookBAL.GetId(CLS_Partidas_BAL.BookName)
                If IdPartidas > 0 Then
                    Dim Pestana As New CLS_IntegradorPestanasInfo
                    Pestana.BookId = IdPartidas
                    Pestana.IdConfiguracion = Integrador.Id
                    Pestana.OrderIndex = 1
                    Pestana.PageName = "Partidas"
                    Pestana.PageDescription = "Partidas de la orden de compra."
                    ' NumeroOrdenCompra must match the header field of that name in
                    ' CLS_Partidas_BAL, because ParentSon links each partida to its order by it.
                    Pestana.RelationFieldName = "NumeroOrdenCompra"
                    Pestana.RelationType = CLS_IntegradorPestanasInfo.eRelationType.ParentSon
                    Dim PestanaBAL As New CLS_IntegradorPestanasBAL
                    PestanaBAL.Save(Pestana)
                End If

                Return Integrador
            Catch ex As Exception
                ' Keeps the original exception as InnerException behind the class and method
                ' prefix.
                Throw New Exception(String.Format("CLS_OrdenesCompra_BAL.GetOrCreateIntegratorOC: {0}", ex.Message), ex)
            End Try
        End Function

    End Class

End Namespace

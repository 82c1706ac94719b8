Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.DataLayer

Namespace ComprasCore.BusinessLayer

    ''' <summary>
    ''' Partidas de las órdenes de compra (libro COM_Partidas): encabezado con los campos que lee y
    ''' escribe CLS_Partidas_DAL y detalle con los de CLS_PartidaDET_Info. NumeroOrdenCompra liga
    ''' cada partida con su orden.
    ''' </summary>
    Public Class CLS_Partidas_BAL

        ''' <summary>
        ''' Taken from CLS_Partidas_DAL.BookName; CLS_OrdenesCompra_BAL also uses this constant to
        ''' find the book of its Partidas tab.
        ''' </summary>
        Public Const BookName As String = CLS_Partidas_DAL.BookName

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Campos As New CLS_Template_Field_Collection
                ' NumeroPartida is the only header field with "!". NumeroOrdenCompra is the
                ' RelationFieldName of the order integrator's Partidas tab, so it must keep this
                ' exact name for partidas to show under their order.
                AgregaCampos(Campos, "E"c, "NumeroPartida!", "NumeroAceptacion", "FechaAceptacion:FECHA", "RFCProveedor", "DescripcionPartida",
                             "Estatus", "Motivo", "CentroCosto", "UUIDFactura", "UUIDPago", "FechaPago:FECHA", "Tipocambio:NUMERO", "Moneda",
                             "Origen", "TipoIVA", "PorcTotalIVA:NUMERO", "TipoDescuento", "Descuento:NUMERO", "TotalSubTotal:NUMERO",
                             "TotalDescuentos:NUMERO", "TotalIVA:NUMERO", "IEPS:NUMERO", "TotalGeneral:NUMERO", "RetIVA:NUMERO", "RetISR:NUMERO",
                             "RetFlete:NUMERO", "RetIVAxArren:NUMERO", "RetISRxArren:NUMERO", "GranTotal:NUMERO", "NumeroOrdenCompra",
                             "CtaContable", "ConGasto", "Rechazado:SINO", "MotivoRechazo")
                ' Each detail line has quantity, code, description, unit, unit price, IVA and IEPS
                ' percentages and amounts, and subtotal.
                AgregaCampos(Campos, "D"c, "Cantidad:NUMERO", "Codigo", "Descripcion", "Unidad", "PrecioUnitario:NUMERO", "PorcIVA:NUMERO",
                             "ValorIVA:NUMERO", "PorcIEPS:NUMERO", "ValorIEPS:NUMERO", "SubTotal:NUMERO")
                ' Both sections go to Estructura in one collection under the title "Partidas de
                ' Orden de Compra".
                Return InventCore.BusinessLayer.ModCatalogos.Estructura(AssemblyName, BookName, "Partidas de Orden de Compra", Campos)
            Catch ex As Exception
                ' The prefix names the class and method; the cause stays as InnerException.
                Throw New Exception(String.Format("CLS_Partidas_BAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

    End Class

End Namespace

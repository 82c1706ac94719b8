Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.DataLayer

Namespace ComprasCore.BusinessLayer

    ''' <summary>
    ''' Órdenes de pedido (libro Pedido_OrdenTerra): los campos que escribe CLS_OrdenesPedidosDAL,
    ''' con sus nombres de columna cortos (por ejemplo "NumeroOrdendeCo").
    ''' </summary>
    Public Class CLS_OrdenesPedidosBAL

        ''' <summary>
        ''' Taken from CLS_OrdenesPedidosDAL._BookName, so the structure is created for the book
        ''' that the DAL writes.
        ''' </summary>
        Public Const BookName As String = CLS_OrdenesPedidosDAL._BookName

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Campos As New CLS_Template_Field_Collection
                ' Only NumeroOrdendeCo carries the "!" marker; dates, including the upper-case FHA
                ' fields, have the FECHA suffix, amounts and exchange rates have NUMERO, and
                ' serviciosParcia is SINO.
                AgregaCampos(Campos, "E"c, "NumeroOrdendeCo!", "NumeroOrdendeAc", "FechadeAceptaci:FECHA", "Descripcion", "Monto:NUMERO",
                             "Moneda", "TipodeCambio:NUMERO", "Estatus", "Motivo", "CentrodeCosto", "FechadePago:FECHA", "NumeroTransacci",
                             "MontodePago:NUMERO", "MonedadePago", "TipodeCambioPag:NUMERO", "UUID", "metodoPago", "serviciosParcia:SINO",
                             "Origen", "USERRECHAZO", "USERAUTORIZA", "FHACARGAFACTURA:FECHA", "FHAAUTORIZA:FECHA", "FHARECHAZO:FECHA",
                             "FechaProgramada:FECHA", "FHAPAGADA:FECHA", "FHACARGACOMPLEMENTO:FECHA", "Devolucion", "Cancelacion_Orden_Pedido",
                             "Serv_Parciales_Construccion", "Indicado_Documento", "SO", "HBL", "NombreEjecutivo", "OtraReferencia", "CteGasto")
                ' Detail fields for each line: supplier RFC, order numbers, quantity, code,
                ' description, unit and price. IVA and Total are passed without a type suffix.
                AgregaCampos(Campos, "D"c, "RFCProveedor", "NoOC", "NoOP", "Cantidad:NUMERO", "Clave", "DescripcionD", "Unidad",
                             "Precio:NUMERO", "IVA", "Total")
                ' Header and detail fields go together to Estructura under the title "Órdenes de
                ' Pedido".
                Return InventCore.BusinessLayer.ModCatalogos.Estructura(AssemblyName, BookName, "Órdenes de Pedido", Campos)
            Catch ex As Exception
                ' The original exception stays attached as InnerException.
                Throw New Exception(String.Format("CLS_OrdenesPedidosBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

    End Class

End Namespace

' Holds one purchase order record as a flat set of properties, with a nested FieldName class
' giving the column name for each property. Apart from Id, every property is a String, so amounts,
' exchange rates and dates are carried as text and nothing here parses or checks them. Line-level
' fields such as Cantidad, Precio, IVA and Total sit on the same object as the order header
' fields.
Namespace EntityObjects


Public Class CLS_OrdenPedidoInfo


    ''' <summary>
    ''' Sets nothing, so after construction every String property is Nothing and Id is 0 until a
    ''' caller fills them.
    ''' </summary>
    Public Sub New()

    End Sub

#Region "Properties"

    ''' <summary>
    ''' The only non-String property; its column name is NUM_DOC (see FieldName.Id), not Id.
    ''' </summary>
    Public Property Id As Integer
    Public Property NumeroOrdendeCompra As String
    Public Property NumeroOrdendeAceptacion As String
    Public Property FechadeAceptacion As String

    Public Property Descripcion As String
    ''' <summary>
    ''' Monto and the other amounts and exchange rates are strings, so converting them to numbers
    ''' and handling empty or malformed text falls to whoever reads them.
    ''' </summary>
    Public Property Monto As String

    Public Property Moneda As String
    Public Property TipodeCambio As String
    Public Property Estatus As String
    Public Property Motivo As String
    Public Property CentrodeCosto As String
    Public Property FechadePago As String
    Public Property NumeroTransaccionPago As String
    Public Property MontodePago As String
    Public Property MonedadePago As String
    Public Property TipodeCambioPago As String
    Public Property UUID As String
    Public Property metodoPago As String
    Public Property serviciosParciales As String
    Public Property Origen As String
    Public Property USERRECHAZO As String
    ''' <summary>
    ''' The FHA-prefixed and Fecha properties hold dates as text, so their format is whatever the
    ''' source supplies.
    ''' </summary>
    Public Property FHACARGAFACTURA As String
    Public Property FHAAUTORIZA As String
    Public Property FHARECHAZO As String
    Public Property FechaProgramada As String
    Public Property FHAPAGADA As String
    Public Property FHACARGACOMPLEMENTO As String
    Public Property Devolucion As String
    Public Property Cancelacion_Orden_Pedido As String
    Public Property Serv_Parciales_Construccion As String
    Public Property Indicado_Documento As String
    Public Property SO As String
    Public Property HBL As String
    Public Property NombreEjecutivo As String
    Public Property OtraReferencia As String
    Public Property RFCProveedor As String
    Public Property NoOC As String
    Public Property NoOP As String
    Public Property Cantidad As String
    Public Property Clave As String
    Public Property DescripcionD As String
    Public Property Unidad As String
    Public Property Precio As String
    Public Property IVA As String
    Public Property Total As String

    Public Property CteGasto As String
#End Region

    ''' <summary>
    ''' Pairs each property with a constant of the same name holding its column name; adding a
    ''' property means adding its constant here too.
    ''' </summary>
    Public Class FieldName

        Public Const Id As String = "NUM_DOC"
        ''' <summary>
        ''' Some names differ from their property. NumeroOrdendeCo is NumeroOrdendeCompra cut to its
        ''' first 15 characters, and the same cut gives NumeroOrdendeAc, FechadeAceptaci,
        ''' NumeroTransacci, TipodeCambioPag and serviciosParcia, so the property name cannot be
        ''' used in place of these constants.
        ''' </summary>
        Public Const NumeroOrdendeCompra As String = "NumeroOrdendeCo"
        Public Const NumeroOrdendeAceptacion As String = "NumeroOrdendeAc"
        Public Const FechadeAceptacion As String = "FechadeAceptaci"
        Public Const Descripcion As String = "Descripcion"
        Public Const Monto As String = "Monto"
        Public Const Moneda As String = "Moneda"
        Public Const TipodeCambio As String = "TipodeCambio"
        Public Const Estatus As String = "Estatus"
        Public Const Motivo As String = "Motivo"
        Public Const CentrodeCosto As String = "CentrodeCosto"
        Public Const FechadePago As String = "FechadePago"
        Public Const NumeroTransaccionPago As String = "NumeroTransacci"
        Public Const MontodePago As String = "MontodePago"
        Public Const MonedadePago As String = "MonedadePago"
        Public Const TipodeCambioPago As String = "TipodeCambioPag"
        Public Const UUID As String = "UUID"
        Public Const metodoPago As String = "metodoPago"
        Public Const serviciosParciales As String = "serviciosParcia"
        Public Const Origen As String = "Origen"
        Public Const USERRECHAZO As String = "USERRECHAZO"
        Public Const FHACARGAFACTURA As String = "FHACARGAFACTURA"
        Public Const FHAAUTORIZA As String = "FHAAUTORIZA"
        Public Const FHARECHAZO As String = "FHARECHAZO"
        Public Const FechaProgramada As String = "FechaProgramada"
        Public Const FHAPAGADA As String = "FHAPAGADA"
        ''' <summary>
        ''' This name is longer than 15 characters but is not cut, as is also true of
        ''' Cancelacion_Orden_Pedido and Serv_Parciales_Construccion.
        ''' </summary>
        Public Const FHACARGACOMPLEMENTO As String = "FHACARGACOMPLEMENTO"
        Public Const Devolucion As String = "Devolucion"
        Public Const Cancelacion_Orden_Pedido As String = "Cancelacion_Orden_Pedido"
        Public Const Serv_Parciales_Construccion As String = "Serv_Parciales_Construccion"
        Public Const Indicado_Documento As String = "Indicado_Documento"
        Public Const SO As String = "SO"
        Public Const HBL As String = "HBL"
        Public Const NombreEjecutivo As String = "NombreEjecutivo"
        Public Const OtraReferencia As String = "OtraReferencia"
        Public Const RFCProveedor As String = "RFCProveedor"
        Public Const NoOC As String = "NoOC"
        Public Const NoOP As String = "NoOP"
        Public Const Cantidad As String = "Cantidad"
        Public Const Clave As String = "Clave"
        Public Const DescripcionD As String = "DescripcionD"
        Public Const Unidad As String = "Unidad"
        Public Const Precio As String = "Precio"
        Public Const IVA As String = "IVA"
        Public Const Total As String = "Total"
        Public Const CteGasto As String = "CteGasto"

    End Class

End Class
End Namespace

' Holds one record of identifying numbers, acceptance and payment dates, supplier and invoice
' references, currency data, several tax, discount and withholding totals, a rejection flag and
' reason, and a list of CLS_PartidaDET_Info detail objects. Every property is a direct get/set
' over a private field, so totals such as TotalGeneral and GranTotal are computed neither from
' each other nor from the detail list, and whoever fills the object must keep them consistent. The
' nested FieldNames class gives the column name for each scalar property, while Detalles has no
' column and must be filled separately. Properties can be set in any order.
Option Strict On
Option Explicit On

Namespace ComprasCore.EntityObjects
	Public Class CLS_Partida_Info
        ''' <summary>
        ''' Scalar fields default to 0, Nothing or DateTime.MinValue, so FechaAceptacion and
        ''' FechaPago read DateTime.MinValue, not Nothing, when no date was set.
        ''' </summary>
        Private _Id As Int32
        Private _NumeroPartida As String
        Private _NumeroAceptacion As String
        Private _FechaAceptacion As DateTime
        ''' <summary>
        ''' RFCProveedor, UUIDFactura and UUIDPago are plain strings with no format or length check
        ''' here, so any text, including Nothing, is stored as given.
        ''' </summary>
        Private _RFCProveedor As String
        Private _Descripcion As String
        Private _Estatus As String
        Private _Motivo As String
        Private _CentroCosto As String
        Private _UUIDFactura As String
        Private _UUIDPago As String
        Private _FechaPago As DateTime
        ''' <summary>
        ''' Tipocambio is a plain Double with no link to Moneda, and nothing here converts amounts
        ''' by it, so values of 1 and 0 are both stored as given.
        ''' </summary>
        Private _Tipocambio As Double
        Private _Moneda As String
        Private _Origen As String
        Private _TipoIVA As String
        Private _PorcTotalIVA As Double
        Private _TipoDescuento As String
        Private _Descuento As Double
        ''' <summary>
        ''' The totals below are independent stored values. With TotalSubTotal 100, TotalDescuentos
        ''' 10 and TotalIVA 14.4, TotalGeneral stays 0 until it is assigned, because no property
        ''' adds them up.
        ''' </summary>
        Private _TotalSubTotal As Double
        Private _TotalDescuentos As Double
        Private _TotalIVA As Double
        Private _IEPS As Double
        Private _TotalGeneral As Double
        ''' <summary>
        ''' Withholding amounts are stored as assigned, and this class does not subtract them from
        ''' GranTotal.
        ''' </summary>
        Private _RetIVA As Double
        Private _RetISR As Double
        Private _RetFlete As Double
        Private _RetIVAxArren As Double
        Private _RetISRxArren As Double
        Private _GranTotal As Double
        Private _NumeroOrdenCompra As String
        Private _CtaContable As String
        Private _ConGasto As String
        ''' <summary>
        ''' Rechazado is a String, not a Boolean; the values it may take are decided by the code
        ''' that writes it, and this class compares nothing against it.
        ''' </summary>
        Private _Rechazado As String
        Private _MotivoRechazo As String

        ''' <summary>
        ''' Starts as Nothing because it has no initializer, so code must assign a list to Detalles
        ''' before calling Add on it, or a NullReferenceException follows.
        ''' </summary>
        Private _Detalles As List(Of CLS_PartidaDET_Info)

        Public Property Id() As Int32
            Get
                Return _Id
            End Get
            Set(ByVal Value As Int32)
                _Id = Value
            End Set
        End Property
        Public Property NumeroPartida() As String
            Get
                Return _NumeroPartida
            End Get
            Set(ByVal Value As String)
                _NumeroPartida = Value
            End Set
        End Property
        Public Property NumeroAceptacion() As String
            Get
                Return _NumeroAceptacion
            End Get
            Set(ByVal Value As String)
                _NumeroAceptacion = Value
            End Set
        End Property
        Public Property FechaAceptacion() As DateTime
            Get
                Return _FechaAceptacion
            End Get
            Set(ByVal Value As DateTime)
                _FechaAceptacion = Value
            End Set
        End Property
        Public Property RFCProveedor() As String
            Get
                Return _RFCProveedor
            End Get
            Set(ByVal Value As String)
                _RFCProveedor = Value
            End Set
        End Property
        Public Property Descripcion() As String
            Get
                Return _Descripcion
            End Get
            Set(ByVal Value As String)
                _Descripcion = Value
            End Set
        End Property
        Public Property Estatus() As String
            Get
                Return _Estatus
            End Get
            Set(ByVal Value As String)
                _Estatus = Value
            End Set
        End Property
        Public Property Motivo() As String
            Get
                Return _Motivo
            End Get
            Set(ByVal Value As String)
                _Motivo = Value
            End Set
        End Property
        Public Property CentroCosto() As String
            Get
                Return _CentroCosto
            End Get
            Set(ByVal Value As String)
                _CentroCosto = Value
            End Set
        End Property
        Public Property UUIDFactura() As String
            Get
                Return _UUIDFactura
            End Get
            Set(ByVal Value As String)
                _UUIDFactura = Value
            End Set
        End Property
        Public Property UUIDPago() As String
            Get
                Return _UUIDPago
            End Get
            Set(ByVal Value As String)
                _UUIDPago = Value
            End Set
        End Property
        Public Property FechaPago() As DateTime
            Get
                Return _FechaPago
            End Get
            Set(ByVal Value As DateTime)
                _FechaPago = Value
            End Set
        End Property
        Public Property Tipocambio() As Double
            Get
                Return _Tipocambio
            End Get
            Set(ByVal Value As Double)
                _Tipocambio = Value
            End Set
        End Property
        Public Property Moneda() As String
            Get
                Return _Moneda
            End Get
            Set(ByVal Value As String)
                _Moneda = Value
            End Set
        End Property
        Public Property Origen() As String
            Get
                Return _Origen
            End Get
            Set(ByVal Value As String)
                _Origen = Value
            End Set
        End Property
        Public Property TipoIVA() As String
            Get
                Return _TipoIVA
            End Get
            Set(ByVal Value As String)
                _TipoIVA = Value
            End Set
        End Property
        Public Property PorcTotalIVA() As Double
            Get
                Return _PorcTotalIVA
            End Get
            Set(ByVal Value As Double)
                _PorcTotalIVA = Value
            End Set
        End Property
        Public Property TipoDescuento() As String
            Get
                Return _TipoDescuento
            End Get
            Set(ByVal Value As String)
                _TipoDescuento = Value
            End Set
        End Property
        Public Property Descuento() As Double
            Get
                Return _Descuento
            End Get
            Set(ByVal Value As Double)
                _Descuento = Value
            End Set
        End Property
        Public Property TotalSubTotal() As Double
            Get
                Return _TotalSubTotal
            End Get
            Set(ByVal Value As Double)
                _TotalSubTotal = Value
            End Set
        End Property
        Public Property TotalDescuentos() As Double
            Get
                Return _TotalDescuentos
            End Get
            Set(ByVal Value As Double)
                _TotalDescuentos = Value
            End Set
        End Property
        Public Property TotalIVA() As Double
            Get
                Return _TotalIVA
            End Get
            Set(ByVal Value As Double)
                _TotalIVA = Value
            End Set
        End Property
        Public Property IEPS() As Double
            Get
                Return _IEPS
            End Get
            Set(ByVal Value As Double)
                _IEPS = Value
            End Set
        End Property
        Public Property TotalGeneral() As Double
            Get
                Return _TotalGeneral
            End Get
            Set(ByVal Value As Double)
                _TotalGeneral = Value
            End Set
        End Property
        Public Property RetIVA() As Double
            Get
                Return _RetIVA
            End Get
            Set(ByVal Value As Double)
                _RetIVA = Value
            End Set
        End Property
        Public Property RetISR() As Double
            Get
                Return _RetISR
            End Get

            Set(ByVal Value As Double)
                _RetISR = Value
            End Set
        End Property
        Public Property RetFlete() As Double
            Get
                Return _RetFlete
            End Get
            Set(ByVal Value As Double)
                _RetFlete = Value
            End Set
        End Property
        Public Property RetIVAxArren() As Double
            Get
                Return _RetIVAxArren
            End Get
            Set(ByVal Value As Double)
                _RetIVAxArren = Value
            End Set
        End Property
        Public Property RetISRxArren() As Double
            Get
                Return _RetISRxArren
            End Get
            Set(ByVal Value As Double)
                _RetISRxArren = Value
            End Set
        End Property
        Public Property GranTotal() As Double
            Get
                Return _GranTotal
            End Get
            Set(ByVal Value As Double)
                _GranTotal = Value
            End Set
        End Property
        Public Property NumeroOrdenCompra() As String
            Get
                Return _NumeroOrdenCompra
            End Get
            Set(ByVal Value As String)
                _NumeroOrdenCompra = Value
            End Set
        End Property
        Public Property CtaContable() As String
            Get
                Return _CtaContable
            End Get
            Set(ByVal Value As String)
                _CtaContable = Value
            End Set
        End Property
        Public Property ConGasto() As String
            Get
                Return _ConGasto
            End Get
            Set(ByVal Value As String)
                _ConGasto = Value
            End Set
        End Property
        Public Property Rechazado() As String
            Get
                Return _Rechazado
            End Get
            Set(ByVal Value As String)
                _Rechazado = Value
            End Set
        End Property
        Public Property MotivoRechazo() As String
            Get
                Return _MotivoRechazo
            End Get
            Set(ByVal Value As String)
                _MotivoRechazo = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the list reference itself and the setter stores the caller's
        ''' reference, so items added or removed on either side change the same list this instance
        ''' holds. Assigning Nothing is accepted, and later reads then return Nothing.
        ''' </summary>
        Public Property Detalles() As List(Of CLS_PartidaDET_Info)
            Get
                Return _Detalles
            End Get
            Set(ByVal value As List(Of CLS_PartidaDET_Info))
                _Detalles = value
            End Set
        End Property

        ''' <summary>
        ''' Names the column for every property except Detalles, which a data reader must fill from
        ''' another source.
        ''' </summary>
        Public Class FieldNames
            ''' <summary>
            ''' Id maps to "Num_Doc", so its column name differs from the property name.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            Public Const NumeroPartida As String = "NumeroPartida"
            Public Const NumeroAceptacion As String = "NumeroAceptacion"
            Public Const FechaAceptacion As String = "FechaAceptacion"
            Public Const RFCProveedor As String = "RFCProveedor"
            ''' <summary>
            ''' The Descripcion property's column is under the constant DescripcionPartida, whose
            ''' value "DescripcionPartida" also differs from the property name.
            ''' FieldNames.Descripcion therefore does not exist, and name-based mapping must treat
            ''' this property as a special case.
            ''' </summary>
            Public Const DescripcionPartida As String = "DescripcionPartida"
            Public Const Estatus As String = "Estatus"
            Public Const Motivo As String = "Motivo"
            Public Const CentroCosto As String = "CentroCosto"
            Public Const UUIDFactura As String = "UUIDFactura"
            Public Const UUIDPago As String = "UUIDPago"
            Public Const FechaPago As String = "FechaPago"
            Public Const Tipocambio As String = "Tipocambio"
            Public Const Moneda As String = "Moneda"
            Public Const Origen As String = "Origen"
            Public Const TipoIVA As String = "TipoIVA"
            Public Const PorcTotalIVA As String = "PorcTotalIVA"
            Public Const TipoDescuento As String = "TipoDescuento"
            Public Const Descuento As String = "Descuento"
            Public Const TotalSubTotal As String = "TotalSubTotal"
            Public Const TotalDescuentos As String = "TotalDescuentos"
            Public Const TotalIVA As String = "TotalIVA"
            Public Const IEPS As String = "IEPS"
            Public Const TotalGeneral As String = "TotalGeneral"
            Public Const RetIVA As String = "RetIVA"
            Public Const RetISR As String = "RetISR"
            Public Const RetFlete As String = "RetFlete"
            Public Const RetIVAxArren As String = "RetIVAxArren"
            Public Const RetISRxArren As String = "RetISRxArren"
            Public Const GranTotal As String = "GranTotal"
            Public Const NumeroOrdenCompra As String = "NumeroOrdenCompra"
            Public Const CtaContable As String = "CtaContable"
            Public Const ConGasto As String = "ConGasto"
            Public Const Rechazado As String = "Rechazado"
            Public Const MotivoRechazo As String = "MotivoRechazo"

        End Class
    End Class
End Namespace

Namespace ComprasCore.EntityObjects
''' <summary>
''' Plain data holder with no validation or behaviour. Every setter stores the value exactly as
''' given, so null, empty or malformed text passes through unchanged, and any checks belong to the
''' caller.
''' </summary>
Public Class CLS_OrdenPedidoInfo
    ''' <summary>
    ''' Id is the only non-string field. It starts at 0 until set, while every string field starts
    ''' as Nothing, so code reading a partly filled record must handle null as well as empty
    ''' strings.
    ''' </summary>
    Private _Id As Integer
    ''' <summary>
    ''' Order numbers are held as text, so leading zeros and letters keep the form they were given
    ''' in. "0012" stays "0012" and does not become 12.
    ''' </summary>
    Private _NumeroOrdendeCompra As String
    Private _NumeroOrdendeAceptacion As String
    ''' <summary>
    ''' Day-first date text compares by its first characters, so string order puts day before month
    ''' and year. Sorting on this field therefore does not give calendar order unless the supplied
    ''' format starts with the year.
    ''' </summary>
    Private _FechadeAceptacion As String
    Private _Descripcion As String
    ''' <summary>
    ''' Amounts, exchange rates and dates are all kept as text. Nothing here parses them, so their
    ''' format is whatever the source supplied. Arithmetic or sorting on these properties works on
    ''' strings: with two String operands, "100" + "5" gives "1005", and "9" sorts after "10".
    ''' </summary>
    Private _Monto As String
    ''' <summary>
    ''' _Moneda and _TipodeCambio sit beside _Monto, but nothing here ties the three together or
    ''' converts between currencies. A caller that needs an amount in another currency must parse
    ''' the amount and the rate and do the arithmetic itself.
    ''' </summary>
    Private _Moneda As String
    Private _TipodeCambio As String
    Private _Estatus As String
    Private _Motivo As String
    Private _CentrodeCosto As String
    ''' <summary>
    ''' _FechadePago and _FHAPAGADA are two distinct fields. No setter copies one into the other, so
    ''' either can be filled while the other stays Nothing.
    ''' </summary>
    Private _FechadePago As String
    Private _NumeroTransaccionPago As String
    ''' <summary>
    ''' The payment amount, currency and rate form a second group, separate from _Monto, _Moneda and
    ''' _TipodeCambio. Setting one group leaves the other untouched, and nothing checks that they
    ''' agree.
    ''' </summary>
    Private _MontodePago As String
    Private _MonedadePago As String
    Private _TipodeCambioPago As String
    Private _UUID As String
    ''' <summary>
    ''' Visual Basic identifiers are not case-sensitive. A new member spelled MetodoPago in this
    ''' class would clash with this name rather than sit beside it.
    ''' </summary>
    Private _metodoPago As String
    Private _serviciosParciales As String
    Private _Origen As String
    ''' <summary>
    ''' The rejecting user and the rejection timestamp live in separate fields that are set
    ''' independently, so one may be filled while the other stays Nothing. _USERAUTORIZA and
    ''' _FHAAUTORIZA behave the same way.
    ''' </summary>
    Private _USERRECHAZO As String
    Private _FHACARGAFACTURA As String
    Private _FHAAUTORIZA As String
    Private _FHARECHAZO As String
    Private _FechaProgramada As String
    Private _FHAPAGADA As String
    Private _FHACARGACOMPLEMENTO As String
    Private _Devolucion As String
    Private _Cancelacion_Orden_Pedido As String
    Private _Serv_Parciales_Construccion As String
    Private _Indicado_Documento As String
    Private _SO As String
    Private _HBL As String
    Private _NombreEjecutivo As String
    Private _OtraReferencia As String
    Private _RFCProveedor As String
    Private _NoOC As String
    Private _NoOP As String
    ''' <summary>
    ''' The fields from _Cantidad to _Total repeat line-level data that CLS_PartidaDET_Info holds
    ''' with numeric types. Here they are text, and nothing keeps them in step with any line object.
    ''' </summary>
    Private _Cantidad As String
    Private _Clave As String
    Private _DescripcionD As String
    Private _Unidad As String
    Private _Precio As String
    ''' <summary>
    ''' _IVA and _Total are stored, not computed. Changing _Precio or _Cantidad leaves _Total as it
    ''' was, so a record can hold a total that does not match its price, quantity and tax.
    ''' </summary>
    Private _IVA As String
    Private _Total As String
    Private _CteGasto As String
    ''' <summary>
    ''' Declared after the line-level block but not part of it. It has no link to _FHAAUTORIZA
    ''' beyond the name, and the two are assigned separately.
    ''' </summary>
    Private _USERAUTORIZA As String

    ''' <summary>
    ''' A value of 0 cannot be told apart from an Id that was never assigned.
    ''' </summary>
    Public Property Id As Integer
        Get
            ' Returns 0 for a record whose Id was never assigned, because Integer fields start at
            ' zero rather than Nothing.
            Return _Id
        End Get
        Set(ByVal value As Integer)
            ' Any Integer is accepted, including negatives. No range or uniqueness check is made,
            ' so two records may carry the same Id.
            _Id = value
        End Set
    End Property

    ''' <summary>
    ''' Each property follows the same pattern: the getter returns its own field and the setter
    ''' overwrites it. No property reads or writes another property's field, so the order in which
    ''' properties are assigned never changes the result.
    ''' </summary>
    Public Property NumeroOrdendeCompra As String
        Get
            Return _NumeroOrdendeCompra
        End Get
        Set(ByVal value As String)
            ' No change notification is raised when a value is set, because the class implements
            ' no interface. A data-bound view will not refresh when a property is changed after
            ' binding.
            _NumeroOrdendeCompra = value
        End Set
    End Property

    Public Property NumeroOrdendeAceptacion As String
        Get
            Return _NumeroOrdendeAceptacion
        End Get
        Set(ByVal value As String)
            _NumeroOrdendeAceptacion = value
        End Set
    End Property

    Public Property FechadeAceptacion As String
        Get
            Return _FechadeAceptacion
        End Get
        Set(ByVal value As String)
            _FechadeAceptacion = value
        End Set
    End Property

    Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property

    ''' <summary>
    ''' Reading Monto gives back exactly the text that was stored. Callers that parse it must supply
    ''' their own number format and handle Nothing and empty strings, since a parse of either fails.
    ''' </summary>
    Public Property Monto As String
        Get
            Return _Monto
        End Get
        Set(ByVal value As String)
            _Monto = value
        End Set
    End Property

    Public Property Moneda As String
        Get
            Return _Moneda
        End Get
        Set(ByVal value As String)
            _Moneda = value
        End Set
    End Property

    Public Property TipodeCambio As String
        Get
            Return _TipodeCambio
        End Get
        Set(ByVal value As String)
            _TipodeCambio = value
        End Set
    End Property

    ''' <summary>
    ''' Estatus is free text with no list of allowed values. Under the default binary comparison,
    ''' "a" = "A" is False, so status checks must match the stored casing exactly.
    ''' </summary>
    Public Property Estatus As String
        Get
            Return _Estatus
        End Get
        Set(ByVal value As String)
            _Estatus = value
        End Set
    End Property

    Public Property Motivo As String
        Get
            Return _Motivo
        End Get
        Set(ByVal value As String)
            _Motivo = value
        End Set
    End Property

    Public Property CentrodeCosto As String
        Get
            Return _CentrodeCosto
        End Get
        Set(ByVal value As String)
            _CentrodeCosto = value
        End Set
    End Property

    ''' <summary>
    ''' Reading this property never falls back to FHAPAGADA, or the reverse. A caller that wants
    ''' whichever date is present must test both.
    ''' </summary>
    Public Property FechadePago As String
        Get
            Return _FechadePago
        End Get
        Set(ByVal value As String)
            _FechadePago = value
        End Set
    End Property

    Public Property NumeroTransaccionPago As String
        Get
            Return _NumeroTransaccionPago
        End Get
        Set(ByVal value As String)
            _NumeroTransaccionPago = value
        End Set
    End Property

    Public Property MontodePago As String
        Get
            Return _MontodePago
        End Get
        Set(ByVal value As String)
            _MontodePago = value
        End Set
    End Property

    Public Property MonedadePago As String
        Get
            Return _MonedadePago
        End Get
        Set(ByVal value As String)
            _MonedadePago = value
        End Set
    End Property

    Public Property TipodeCambioPago As String
        Get
            Return _TipodeCambioPago
        End Get
        Set(ByVal value As String)
            _TipodeCambioPago = value
        End Set
    End Property

    ''' <summary>
    ''' The UUID is kept as a String rather than System.Guid, so braces, hyphens and letter case
    ''' survive as supplied. Two spellings of the same identifier that differ only in case compare
    ''' as unequal strings.
    ''' </summary>
    Public Property UUID As String
        Get
            Return _UUID
        End Get
        Set(ByVal value As String)
            _UUID = value
        End Set
    End Property

    ''' <summary>
    ''' The property keeps the lower-case first letter of its field and its FieldName constant. Code
    ''' that builds property names by capitalising column names would not find it by reflection
    ''' unless the lookup ignores case.
    ''' </summary>
    Public Property metodoPago As String
        Get
            Return _metodoPago
        End Get
        Set(ByVal value As String)
            _metodoPago = value
        End Set
    End Property

    Public Property serviciosParciales As String
        Get
            Return _serviciosParciales
        End Get
        Set(ByVal value As String)
            _serviciosParciales = value
        End Set
    End Property

    Public Property Origen As String
        Get
            Return _Origen
        End Get
        Set(ByVal value As String)
            _Origen = value
        End Set
    End Property

    Public Property USERRECHAZO As String
        Get
            Return _USERRECHAZO
        End Get
        Set(ByVal value As String)
            _USERRECHAZO = value
        End Set
    End Property

    Public Property FHACARGAFACTURA As String
        Get
            Return _FHACARGAFACTURA
        End Get
        Set(ByVal value As String)
            _FHACARGAFACTURA = value
        End Set
    End Property

    Public Property FHAAUTORIZA As String
        Get
            Return _FHAAUTORIZA
        End Get
        Set(ByVal value As String)
            _FHAAUTORIZA = value
        End Set
    End Property

    Public Property FHARECHAZO As String
        Get
            Return _FHARECHAZO
        End Get
        Set(ByVal value As String)
            _FHARECHAZO = value
        End Set
    End Property

    Public Property FechaProgramada As String
        Get
            Return _FechaProgramada
        End Get
        Set(ByVal value As String)
            _FechaProgramada = value
        End Set
    End Property

    Public Property FHAPAGADA As String
        Get
            Return _FHAPAGADA
        End Get
        Set(ByVal value As String)
            _FHAPAGADA = value
        End Set
    End Property

    Public Property FHACARGACOMPLEMENTO As String
        Get
            Return _FHACARGACOMPLEMENTO
        End Get
        Set(ByVal value As String)
            _FHACARGACOMPLEMENTO = value
        End Set
    End Property

    Public Property Devolucion As String
        Get
            Return _Devolucion
        End Get
        Set(ByVal value As String)
            _Devolucion = value
        End Set
    End Property

    Public Property Cancelacion_Orden_Pedido As String
        Get
            Return _Cancelacion_Orden_Pedido
        End Get
        Set(ByVal value As String)
            _Cancelacion_Orden_Pedido = value
        End Set
    End Property

    Public Property Serv_Parciales_Construccion As String
        Get
            Return _Serv_Parciales_Construccion
        End Get
        Set(ByVal value As String)
            _Serv_Parciales_Construccion = value
        End Set
    End Property

    Public Property Indicado_Documento As String
        Get
            Return _Indicado_Documento
        End Get
        Set(ByVal value As String)
            _Indicado_Documento = value
        End Set
    End Property

    Public Property SO As String
        Get
            Return _SO
        End Get
        Set(ByVal value As String)
            _SO = value
        End Set
    End Property

    Public Property HBL As String
        Get
            Return _HBL
        End Get
        Set(ByVal value As String)
            _HBL = value
        End Set
    End Property

    Public Property NombreEjecutivo As String
        Get
            Return _NombreEjecutivo
        End Get
        Set(ByVal value As String)
            _NombreEjecutivo = value
        End Set
    End Property

    Public Property OtraReferencia As String
        Get
            Return _OtraReferencia
        End Get
        Set(ByVal value As String)
            _OtraReferencia = value
        End Set
    End Property

    Public Property RFCProveedor As String
        Get
            Return _RFCProveedor
        End Get
        Set(ByVal value As String)
            _RFCProveedor = value
        End Set
    End Property

    Public Property NoOC As String
        Get
            Return _NoOC
        End Get
        Set(ByVal value As String)
            _NoOC = value
        End Set
    End Property

    Public Property NoOP As String
        Get
            Return _NoOP
        End Get
        Set(ByVal value As String)
            _NoOP = value
        End Set
    End Property

    Public Property Cantidad As String
        Get
            Return _Cantidad
        End Get
        Set(ByVal value As String)
            _Cantidad = value
        End Set
    End Property

    Public Property Clave As String
        Get
            Return _Clave
        End Get
        Set(ByVal value As String)
            _Clave = value
        End Set
    End Property

    Public Property DescripcionD As String
        Get
            Return _DescripcionD
        End Get
        Set(ByVal value As String)
            _DescripcionD = value
        End Set
    End Property

    Public Property Unidad As String
        Get
            Return _Unidad
        End Get
        Set(ByVal value As String)
            _Unidad = value
        End Set
    End Property

    Public Property Precio As String
        Get
            Return _Precio
        End Get
        Set(ByVal value As String)
            _Precio = value
        End Set
    End Property

    Public Property IVA As String
        Get
            Return _IVA
        End Get
        Set(ByVal value As String)
            _IVA = value
        End Set
    End Property

    ''' <summary>
    ''' Total returns whatever was last assigned. It is never recalculated from Precio, Cantidad or
    ''' IVA, even when those are set later.
    ''' </summary>
    Public Property Total As String
        Get
            Return _Total
        End Get
        Set(ByVal value As String)
            _Total = value
        End Set
    End Property

    Public Property CteGasto As String
        Get
            Return _CteGasto
        End Get
        Set(ByVal value As String)
            _CteGasto = value
        End Set
    End Property

    Public Property USERAUTORIZA As String
        Get
            Return _USERAUTORIZA
        End Get
        Set(ByVal value As String)
            _USERAUTORIZA = value
        End Set
    End Property

    ''' <summary>
    ''' Column names for this record. Several values differ from their property names: Id maps to
    ''' NUM_DOC, and some names are cut to their first 15 characters. Look columns up through these
    ''' constants rather than through the property name, and renaming a property does not change its
    ''' column.
    ''' </summary>
    Public Class FieldName
        ''' <summary>
        ''' Const values are copied into calling code at compile time. Changing a column string here
        ''' takes effect in another assembly only after that assembly is rebuilt.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        ''' <summary>
        ''' Cut to 15 characters, as are FechadeAceptaci, NumeroTransacci, TipodeCambioPag and
        ''' serviciosParcia. Other names are not cut; FHACARGACOMPLEMENTO keeps all 19 characters.
        ''' Each constant must therefore be copied exactly, not derived by a length rule.
        ''' </summary>
        Public Const NumeroOrdendeCompra As String = "NumeroOrdendeCo"
        ''' <summary>
        ''' "NumeroOrdendeCo" and "NumeroOrdendeAc" share their first 13 characters and differ only
        ''' at the 14th. A cut at 13 characters would give both properties the same column name.
        ''' </summary>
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
        ''' <summary>
        ''' FHACARGAFACTURA is exactly 15 characters, so it is stored in full even under the
        ''' 15-character cut.
        ''' </summary>
        Public Const FHACARGAFACTURA As String = "FHACARGAFACTURA"
        Public Const FHAAUTORIZA As String = "FHAAUTORIZA"
        Public Const FHARECHAZO As String = "FHARECHAZO"
        ''' <summary>
        ''' FechaProgramada is also exactly 15 characters, which is why its constant matches the
        ''' property name with nothing removed.
        ''' </summary>
        Public Const FechaProgramada As String = "FechaProgramada"
        Public Const FHAPAGADA As String = "FHAPAGADA"
        ''' <summary>
        ''' Full-length name, unlike the 15-character columns above.
        ''' </summary>
        Public Const FHACARGACOMPLEMENTO As String = "FHACARGACOMPLEMENTO"
        Public Const Devolucion As String = "Devolucion"
        ''' <summary>
        ''' At 24 characters this name is longer than the cut names above, yet it is kept whole.
        ''' Length alone cannot predict whether a column name was shortened.
        ''' </summary>
        Public Const Cancelacion_Orden_Pedido As String = "Cancelacion_Orden_Pedido"
        ''' <summary>
        ''' Serv_Parciales_Construccion is 27 characters and, like Cancelacion_Orden_Pedido, is not
        ''' shortened. It differs from the cut serviciosParcia column, so the two refer to separate
        ''' values.
        ''' </summary>
        Public Const Serv_Parciales_Construccion As String = "Serv_Parciales_Construccion"
        Public Const Indicado_Documento As String = "Indicado_Documento"
        Public Const SO As String = "SO"
        Public Const HBL As String = "HBL"
        ''' <summary>
        ''' NombreEjecutivo is exactly 15 characters, so its constant equals the property name.
        ''' </summary>
        Public Const NombreEjecutivo As String = "NombreEjecutivo"
        Public Const OtraReferencia As String = "OtraReferencia"
        Public Const RFCProveedor As String = "RFCProveedor"
        Public Const NoOC As String = "NoOC"
        Public Const NoOP As String = "NoOP"
        Public Const Cantidad As String = "Cantidad"
        Public Const Clave As String = "Clave"
        ''' <summary>
        ''' This is a separate column from Descripcion. Mapping one property to the other column
        ''' would read or overwrite a different value.
        ''' </summary>
        Public Const DescripcionD As String = "DescripcionD"
        Public Const Unidad As String = "Unidad"
        Public Const Precio As String = "Precio"
        Public Const IVA As String = "IVA"
        Public Const Total As String = "Total"
        Public Const CteGasto As String = "CteGasto"
        ''' <summary>
        ''' The last constant has a matching property declared last as well. Adding a column means
        ''' adding a field, a property and a constant here, since nothing derives one from another.
        ''' </summary>
        Public Const USERAUTORIZA As String = "USERAUTORIZA"
    End Class
End Class
End Namespace

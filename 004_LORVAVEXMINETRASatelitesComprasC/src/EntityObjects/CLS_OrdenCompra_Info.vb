' Holds one order header as typed properties, with its detail lines kept in Detalle as a list of
' CLS_OrdenCompraDET_Info. The nested FieldNames class gives a string key for each scalar
' property, so other code can read or write these values by name without typing literals. The
' class has no logic: nothing is computed, validated or kept in sync between properties. Every
' value is whatever the caller last assigned.
Namespace EntityObjects
''' <summary>
''' All members are auto-implemented properties with no checks. A new instance starts with Nothing
''' in every String and in Detalle, 0 in every Double, False in every Boolean, and Date.MinValue in
''' every Date.
''' </summary>
Public Class CLS_OrdenCompra_Info
    ''' <summary>
    ''' The key for this property is "Num_Doc", not "Id" (see FieldNames.Id), so matching keys to
    ''' property names by text would miss this pair.
    ''' </summary>
    Public Property Id As Integer
    Public Property OrdenCompra As String
    Public Property NumRequisicion As String
    Public Property NumReqCompra As String
    Public Property FueFaltante As String
    Public Property ClaveProveedor As String
    Public Property NombreProveedor As String
    Public Property Factura As String
    Public Property Observaciones1 As String
    Public Property ClaveDepartamen As String
    Public Property TiempoEntrega As String
    ''' <summary>
    ''' Date is a value type and cannot be Nothing, so an unset delivery date reads as Date.MinValue
    ''' (year 1) rather than as empty. FechaDocumento and FechaOC behave the same way.
    ''' </summary>
    Public Property FechaEntrega As Date
    Public Property CondicionesPago As String
    Public Property DescripcionOrde As String
    Public Property NombreDepartame As String
    Public Property Observaciones2 As String
    Public Property Prioridad As String
    Public Property Autorizada As String
    Public Property QuienAutoriza As String
    Public Property ProcesadaOC As String
    Public Property Uso As String
    Public Property TipoIVA As String
    ''' <summary>
    ''' These Double amounts are stored separately and are not derived from each other. For example,
    ''' setting TotalSubTotal to 100 and TotalIVA to 16 leaves TotalGeneral and GranTotal at 0 until
    ''' they are assigned too.
    ''' </summary>
    Public Property PorcTotalIVA As Double
    Public Property TipoDescuento As String
    Public Property Descuento As Double
    Public Property TotalSubTotal As Double
    Public Property TotalDescuentos As Double
    Public Property TotalIVA As Double
    Public Property IEPS As Double
    Public Property TotalGeneral As Double
    Public Property RetIVA As Double
    Public Property RetISR As Double
    Public Property RetFlete As Double
    Public Property RetIVAxArren As Double
    Public Property RetISRxArren As Double
    Public Property GranTotal As Double
    Public Property TipoDocumento As Double
    Public Property Estatus As String
    Public Property Documento As Double
    Public Property REF1 As Double
    Public Property REF2 As Double
    Public Property FechaDocumento As Date
    Public Property DoctoSD As Double
    Public Property DoctoRC As Double
    Public Property DoctoRA As Double
    Public Property DoctoOrigen As Double
    ''' <summary>
    ''' Definitiva and Activo default to False, so an unset flag cannot be told apart from one that
    ''' was set to False.
    ''' </summary>
    Public Property Definitiva As Boolean
    Public Property NoContrato As String
    Public Property TipoOrden As String
    Public Property Partida1 As String
    Public Property Partida2 As String
    Public Property Partida3 As String
    ''' <summary>
    ''' partida4 to partida7 start with a lowercase p, unlike Partida1 to Partida3. VB ignores case
    ''' in member names, but the matching FieldNames strings keep the lowercase letter, which
    ''' matters wherever keys are compared case-sensitively.
    ''' </summary>
    Public Property partida4 As String
    Public Property partida5 As String
    Public Property partida6 As String
    Public Property partida7 As String
    Public Property TOT_SubTotal As Double
    Public Property Activo As Boolean
    Public Property NumProveedor As String
    Public Property FechaOC As Date
    ''' <summary>
    ''' Detalle starts as Nothing, so callers must assign a list before adding lines. It is the only
    ''' property with no FieldNames entry.
    ''' </summary>
    Public Property Detalle As List(Of CLS_OrdenCompraDET_Info)
    Public Property ConceptoGasto As String
    Public Property CentroCosto As String
    Public Property CentroCostoMultiple As Boolean
    Public Property Justificacion As String
    Public Property Moneda As String
    Public Property TipoCambio As Double

    ''' <summary>
    ''' These are Const values, so the compiler copies them into any code that uses them. Changing a
    ''' string here takes effect elsewhere only after that code is recompiled. Every constant except
    ''' Id and FechaOC equals its property's name.
    ''' </summary>
    Public Class FieldNames
        Public Const Id As String = "Num_Doc"
        Public Const OrdenCompra As String = "OrdenCompra"
        Public Const NumRequisicion As String = "NumRequisicion"
        Public Const NumReqCompra As String = "NumReqCompra"
        Public Const FueFaltante As String = "FueFaltante"
        Public Const ClaveProveedor As String = "ClaveProveedor"
        Public Const NombreProveedor As String = "NombreProveedor"
        Public Const Factura As String = "Factura"
        Public Const Observaciones1 As String = "Observaciones1"
        Public Const ClaveDepartamen As String = "ClaveDepartamen"
        Public Const TiempoEntrega As String = "TiempoEntrega"
        Public Const FechaEntrega As String = "FechaEntrega"
        Public Const CondicionesPago As String = "CondicionesPago"
        Public Const DescripcionOrde As String = "DescripcionOrde"
        Public Const NombreDepartame As String = "NombreDepartame"
        Public Const Observaciones2 As String = "Observaciones2"
        Public Const Prioridad As String = "Prioridad"
        Public Const Autorizada As String = "Autorizada"
        Public Const QuienAutoriza As String = "QuienAutoriza"
        Public Const ProcesadaOC As String = "ProcesadaOC"
        Public Const Uso As String = "Uso"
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
        Public Const TipoDocumento As String = "TipoDocumento"
        Public Const Estatus As String = "Estatus"
        Public Const Documento As String = "Documento"
        Public Const REF1 As String = "REF1"
        Public Const REF2 As String = "REF2"
        Public Const FechaDocumento As String = "FechaDocumento"
        Public Const DoctoSD As String = "DoctoSD"
        Public Const DoctoRC As String = "DoctoRC"
        Public Const DoctoRA As String = "DoctoRA"
        Public Const DoctoOrigen As String = "DoctoOrigen"
        Public Const Definitiva As String = "Definitiva"
        Public Const NoContrato As String = "NoContrato"
        Public Const TipoOrden As String = "TipoOrden"
        Public Const Partida1 As String = "Partida1"
        Public Const Partida2 As String = "Partida2"
        Public Const Partida3 As String = "Partida3"
        ''' <summary>
        ''' The lowercase spelling matches the property name exactly. It must be kept if keys are
        ''' looked up case-sensitively.
        ''' </summary>
        Public Const partida4 As String = "partida4"
        Public Const partida5 As String = "partida5"
        Public Const partida6 As String = "partida6"
        Public Const partida7 As String = "partida7"
        Public Const TOT_SubTotal As String = "TOT_SubTotal"
        Public Const Activo As String = "Activo"
        Public Const NumProveedor As String = "NumProveedor"
        ''' <summary>
        ''' Unlike the property name FechaOC, this key contains an underscore. Code that builds keys
        ''' from property names would produce "FechaOC" and fail to find it.
        ''' </summary>
        Public Const FechaOC As String = "Fecha_OC"
        Public Const ConceptoGasto As String = "ConceptoGasto"
        Public Const CentroCosto As String = "CentroCosto"
        Public Const CentroCostoMultiple As String = "CentroCostoMultiple"
        Public Const Justificacion As String = "Justificacion"
        Public Const Moneda As String = "Moneda"
        Public Const TipoCambio As String = "TipoCambio"

    End Class

End Class
End Namespace

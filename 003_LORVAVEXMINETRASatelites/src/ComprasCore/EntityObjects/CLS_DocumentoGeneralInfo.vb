' Holds one purchasing document as a plain in-memory record: a header of supplier, department,
' status, reference, date and amount values, plus a list of detail lines of type
' CLS_DocumentoGeneralDETInfo. Each property passes its value straight to its own backing field
' with no validation or calculation. Definitiva is the one exception, converting between Boolean
' and text. The nested FieldNames class supplies a column name for each header value, so
' data-access code can map record fields to properties by constant instead of literal text. The
' constructor sets up the only starting state: an empty detail list, so a new instance can take
' lines at once.
Namespace ComprasCore.EntityObjects
'''/ <remarks>Use esta entidad de negocios para realizar las operacions de negocios con almacenes de datos tabulares, las propiedades 
'''/ publicas de esta entidad corresponden uno a uno a los campos de un registro fisico con la excepcion de los campos que son 
'''/ llaves privadas que se auto-generan 
'''/ </remarks>
Public Class CLS_DocumentoGeneralInfo
    
    ''' <summary>
    ''' Detail lines of the document, created empty by the constructor and handed out by reference
    ''' through Detalle, so changing the returned list changes this document's lines.
    ''' </summary>
    Private m_DETALLE As List(Of CLS_DocumentoGeneralDETInfo)
    ''' <summary>
    ''' Exposed as Id but mapped to the column "num_doc" in FieldNames, the only FieldNames entry
    ''' whose text differs from its property name.
    ''' </summary>
    Private m_Id As Integer
    ''' <summary>
    ''' Document type kept as a Double, the same type CLS_TipoDocumentoInfo uses for its
    ''' TipodeDocumento, so the two can be compared without conversion.
    ''' </summary>
    Private m_TipodeDocumento As Double
    Private m_FueFaltante As String
    Private m_ClaveProveedor As String
    Private m_NombreProveedor As String
    Private m_ClaveDepartamen As String
    Private m_NombreDepartame As String
    Private m_Uso As String
    Private m_Estatus As String
    Private m_TipoDescuento As String
    Private m_Descuento As Double
    ''' <summary>
    ''' The amount fields are independent: no property recomputes another. After changing a
    ''' subtotal, discount or tax rate, the caller must also set TotalIVA, TotalDescuentos,
    ''' TotalGeneral and GranTotal itself. Unset amounts read as 0.
    ''' </summary>
    Private m_TotalSubTotal As Double
    Private m_PorcTotalIVA As Double
    Private m_TotalIVA As Double
    Private m_TotalDescuentos As Double
    Private m_TotalGeneral As Double
    Private m_TipodeIVA As String
    Private m_Factura As String
    Private m_OrdendeCompra As String
    Private m_NumRequisicion As String
    Private m_NumReqCompra As String
    Private m_Observaciones1 As String
    Private m_Observaciones2 As String
    Private m_TiempoEntrega As String
    ''' <summary>
    ''' Left at DateTime.MinValue when never assigned, so a missing delivery date reads as that
    ''' value, not as Nothing.
    ''' </summary>
    Private m_FechaEntrega As DateTime
    Private m_CondicionesPago As String
    Private m_Documento As Double
    Private m_REF1 As Double
    Private m_REF2 As Double
    Private m_FechaDocumento As DateTime
    Private m_RetIVA As Double
    Private m_RetISR As Double
    Private m_RetFlete As Double
    Private m_RetIVAxArren As Double
    Private m_RetISRxArren As Double
    Private m_IEPS As Double
    Private m_GranTotal As Double
    Private m_Autorizada As String
    Private m_QuienAutoriza As String
    Private m_ProcesadaOC As String
    Private m_DoctoSD As Double
    Private m_DoctoRA As Double
    Private m_DoctoRC As Double
    Private m_DoctoOrigen As Double
    Private m_Prioridad As String
    ''' <summary>
    ''' Stored as text and initialised with CStr(False), so a new instance reports Definitiva as
    ''' False before anything is assigned; the Boolean property converts to and from this text.
    ''' </summary>
    Private m_Definitiva As String = CStr(False)
    Private m_ClaveProveedSAP As String
    Private m_CentroDeCosto As String
    ''' <summary>
    ''' Public, unlike the other fields, so code can read or replace the value directly without
    ''' going through the TotalOC property; both routes share this one field.
    ''' </summary>
    Public m_TotalOC As String
    Private m_DescripcionOrde As String
    Private m_Moneda As String
    Private m_NumerodeProveed As String
    ''' <summary>
    ''' Monto, TipodeCambio and FechaOrdendeCom are held as strings, unlike the Double amounts and
    ''' DateTime dates above, so any parsing or formatting is up to the caller.
    ''' </summary>
    Private m_Monto As String
    Private m_TipodeCambio As String
    Private m_FechaOrdendeCom As String

    ''' <summary>
    ''' Column names for the header values, one constant per persisted property; Detalle has no
    ''' entry because the detail list is not a header column.
    ''' </summary>
    Public Class FieldNames
        Public Const Id As String = "num_doc"
        Public Const Documento As String = "Documento"
        Public Const TipodeDocumento As String = "TipodeDocumento"
        Public Const OrdendeCompra As String = "OrdendeCompra"
        Public Const NumRequisicion As String = "NumRequisicion"
        Public Const NumReqCompra As String = "NumReqCompra"
        Public Const FechaDocumento As String = "FechaDocumento"
        Public Const Factura As String = "Factura"
        Public Const Estatus As String = "Estatus"
        Public Const ClaveProveedor As String = "ClaveProveedor"
        Public Const NombreProveedor As String = "NombreProveedor"
        Public Const ClaveDepartamen As String = "ClaveDepartamen"
        Public Const NombreDepartame As String = "NombreDepartame"
        Public Const TotalSubTotal As String = "TotalSubTotal"
        Public Const TipoDescuento As String = "TipoDescuento"
        Public Const Descuento As String = "Descuento"
        Public Const TotalDescuentos As String = "TotalDescuentos"
        Public Const TipodeIVA As String = "TipodeIVA"
        Public Const PorcTotalIVA As String = "PorcTotalIVA"
        Public Const TotalIVA As String = "TotalIVA"
        Public Const TotalGeneral As String = "TotalGeneral"
        Public Const RetIVA As String = "RetIVA"
        Public Const RetISR As String = "RetISR"
        Public Const RetFlete As String = "RetFlete"
        Public Const RetIVAxArren As String = "RetIVAxArren"
        Public Const RetISRxArren As String = "RetISRxArren"
        Public Const IEPS As String = "IEPS"
        Public Const GranTotal As String = "GranTotal"
        Public Const Autorizada As String = "Autorizada"
        Public Const QuienAutoriza As String = "QuienAutoriza"
        Public Const ProcesadaOC As String = "ProcesadaOC"
        Public Const REF1 As String = "REF1"
        Public Const REF2 As String = "REF2"
        Public Const Observaciones1 As String = "Observaciones1"
        Public Const Observaciones2 As String = "Observaciones2"
        Public Const TiempoEntrega As String = "TiempoEntrega"
        Public Const FechaEntrega As String = "FechaEntrega"
        Public Const CondicionesPago As String = "CondicionesPago"
        Public Const Uso As String = "Uso"
        Public Const DoctoSD As String = "DoctoSD"
        Public Const DoctoRA As String = "DoctoRA"
        Public Const DoctoRC As String = "DoctoRC"
        Public Const DoctoOrigen As String = "DoctoOrigen"
        Public Const Prioridad As String = "Prioridad"
        Public Const Definitiva As String = "Definitiva"
        Public Const FueFaltante As String = "FueFaltante"
        Public Const ClaveProveedSAP As String = "ClaveProveedSAP"
        Public Const CentroDeCosto As String = "CentroDeCosto"
        Public Const TotalOC As String = "TotalOC"
        Public Const Monto As String = "Monto"
        Public Const TipodeCambio As String = "TipodeCambio"
        Public Const DescripcionOrde As String = "DescripcionOrde"
        Public Const Moneda As String = "Moneda"
        Public Const NumerodeProveed As String = "NumerodeProveed"
        Public Const FechaOrdendeCom As String = "FechaOrdendeCom"

        ''' <summary>
        ''' Every other member is a constant reached through the type name, so no instance is needed
        ''' to use them.
        ''' </summary>
        Public Sub New()
            'Empty implementation
        End Sub
    End Class

    Public Sub New()
        ' Starting with an empty list instead of Nothing lets callers add lines to Detalle right
        ' after construction without a null check.
        m_DETALLE = New List(Of CLS_DocumentoGeneralDETInfo)
    End Sub

    ''' <summary>
    ''' Returns the stored list itself, not a copy, so items added or removed through the result
    ''' change this document.
    ''' </summary>
    Public Property Detalle() As List(Of CLS_DocumentoGeneralDETInfo)
        Get
            Return (Me.m_DETALLE)
        End Get
        Set(ByVal value As List(Of CLS_DocumentoGeneralDETInfo))
            ' Replaces the whole list; Nothing is accepted, after which Detalle returns Nothing
            ' until another list is set.
            Me.m_DETALLE = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the value mapped to the "num_doc" column; nothing here assigns it, so a new instance
    ''' reports 0.
    ''' </summary>
    Public Property Id() As Integer
            Get
                Return (Me.m_Id)
            End Get
            Set(ByVal value As Integer)
                Me.m_Id = value
            End Set
        End Property

        Public Property TipodeDocumento() As Double
            Get
                Return (Me.m_TipodeDocumento)
            End Get
            Set(ByVal value As Double)
                Me.m_TipodeDocumento = value
            End Set
        End Property

    Public Property FueFaltante() As String
        Get
            Return (Me.m_FueFaltante)
        End Get
        Set(ByVal value As String)
            Me.m_FueFaltante = value
        End Set
    End Property

    Public Property ClaveProveedor() As String
        Get
            Return (Me.m_ClaveProveedor)

        End Get
        Set(ByVal value As String)
            Me.m_ClaveProveedor = value

        End Set
    End Property

    Public Property NombreProveedor() As String
        Get
            Return (Me.m_NombreProveedor)
        End Get
        Set(ByVal value As String)
            Me.m_NombreProveedor = value
        End Set
    End Property

    Public Property ClaveDepartamen() As String
        Get
            Return (Me.m_ClaveDepartamen)
        End Get
        Set(ByVal value As String)
            Me.m_ClaveDepartamen = value
        End Set
    End Property

    Public Property NombreDepartame() As String
        Get
            Return (Me.m_NombreDepartame)
        End Get
        Set(ByVal value As String)
            Me.m_NombreDepartame = value
        End Set
    End Property

    Public Property Uso() As String
        Get
            Return (Me.m_Uso)
        End Get
        Set(ByVal value As String)
            Me.m_Uso = value
        End Set
    End Property

    Public Property Estatus() As String
        Get
            Return (Me.m_Estatus)
        End Get
        Set(ByVal value As String)
            Me.m_Estatus = value
        End Set
    End Property

    Public Property TipoDescuento() As String
        Get
            Return (Me.m_TipoDescuento)
        End Get
        Set(ByVal value As String)
            Me.m_TipoDescuento = value
        End Set
    End Property

    ''' <summary>
    ''' Discount value whose meaning depends on TipoDescuento, which this class stores as text
    ''' without interpreting, so nothing here decides whether it is a rate or a fixed amount.
    ''' </summary>
    Public Property Descuento() As Double
        Get
            Return (Me.m_Descuento)
        End Get
        Set(ByVal value As Double)
            Me.m_Descuento = value
        End Set
    End Property

    Public Property TotalSubTotal() As Double
        Get
            Return (Me.m_TotalSubTotal)
        End Get
        Set(ByVal value As Double)
            Me.m_TotalSubTotal = value
        End Set
    End Property

    ''' <summary>
    ''' Tax rate kept beside the tax amount TotalIVA; setting one does not update the other.
    ''' </summary>
    Public Property PorcTotalIVA() As Double
        Get
            Return (Me.m_PorcTotalIVA)
        End Get
        Set(ByVal value As Double)
            Me.m_PorcTotalIVA = value
        End Set
    End Property

    Public Property TotalIVA() As Double
        Get
            Return (Me.m_TotalIVA)
        End Get
        Set(ByVal value As Double)
            Me.m_TotalIVA = value
        End Set
    End Property

    Public Property TotalDescuentos() As Double
        Get
            Return (Me.m_TotalDescuentos)
        End Get
        Set(ByVal value As Double)
            Me.m_TotalDescuentos = value
        End Set
    End Property

    ''' <summary>
    ''' TotalGeneral and GranTotal are separate stored values; retentions and IEPS are neither added
    ''' nor subtracted here, so any relation between them must be set by the caller.
    ''' </summary>
    Public Property TotalGeneral() As Double
        Get
            Return (Me.m_TotalGeneral)
        End Get
        Set(ByVal value As Double)
            Me.m_TotalGeneral = value
        End Set
    End Property

    Public Property TipodeIVA() As String
        Get
            Return (Me.m_TipodeIVA)
        End Get
        Set(ByVal value As String)
            Me.m_TipodeIVA = value
        End Set
    End Property

    Public Property Factura() As String
        Get
            Return (Me.m_Factura)
        End Get
        Set(ByVal value As String)
            Me.m_Factura = value
        End Set
    End Property

    Public Property OrdendeCompra() As String
        Get
            Return (Me.m_OrdendeCompra)
        End Get
        Set(ByVal value As String)
            Me.m_OrdendeCompra = value
        End Set
    End Property

    Public Property NumRequisicion() As String
        Get
            Return (Me.m_NumRequisicion)
        End Get
        Set(ByVal value As String)
            Me.m_NumRequisicion = value
        End Set
    End Property

    Public Property NumReqCompra() As String
        Get
            Return (Me.m_NumReqCompra)
        End Get
        Set(ByVal value As String)
            Me.m_NumReqCompra = value
        End Set
    End Property

    Public Property Observaciones1() As String
        Get
            Return (Me.m_Observaciones1)
        End Get
        Set(ByVal value As String)
            Me.m_Observaciones1 = value
        End Set
    End Property

    Public Property Observaciones2() As String
        Get
            Return (Me.m_Observaciones2)
        End Get
        Set(ByVal value As String)
            Me.m_Observaciones2 = value
        End Set
    End Property

    ''' <summary>
    ''' Delivery time as free text, kept apart from the DateTime FechaEntrega; the two are not
    ''' cross-checked.
    ''' </summary>
    Public Property TiempoEntrega() As String
        Get
            Return (Me.m_TiempoEntrega)
        End Get
        Set(ByVal value As String)
            Me.m_TiempoEntrega = value
        End Set
    End Property

    Public Property FechaEntrega() As DateTime
        Get
            Return (Me.m_FechaEntrega)
        End Get
        Set(ByVal value As DateTime)
            Me.m_FechaEntrega = value
        End Set
    End Property

    Public Property CondicionesPago() As String
        Get
            Return (Me.m_CondicionesPago)
        End Get
        Set(ByVal value As String)
            Me.m_CondicionesPago = value
        End Set
    End Property

    ''' <summary>
    ''' Document number as Double, like REF1, REF2 and the Docto values below; it defaults to 0 when
    ''' unset.
    ''' </summary>
    Public Property Documento() As Double
        Get
            Return (Me.m_Documento)
        End Get
        Set(ByVal value As Double)
            Me.m_Documento = value
        End Set
    End Property

    Public Property REF1() As Double
        Get
            Return (Me.m_REF1)
        End Get
        Set(ByVal value As Double)
            Me.m_REF1 = value
        End Set
    End Property

    Public Property REF2() As Double
        Get
            Return (Me.m_REF2)
        End Get
        Set(ByVal value As Double)
            Me.m_REF2 = value
        End Set
    End Property

    Public Property FechaDocumento() As DateTime
        Get
            Return (Me.m_FechaDocumento)
        End Get
        Set(ByVal value As DateTime)
            Me.m_FechaDocumento = value
        End Set
    End Property

    ''' <summary>
    ''' Retention amounts are stored exactly as given; no rate or sign is applied, so callers supply
    ''' final amounts.
    ''' </summary>
    Public Property RetIVA() As Double
        Get
            Return (Me.m_RetIVA)
        End Get
        Set(ByVal value As Double)
            Me.m_RetIVA = value
        End Set
    End Property

    Public Property RetISR() As Double
        Get
            Return (Me.m_RetISR)
        End Get
        Set(ByVal value As Double)
            Me.m_RetISR = value
        End Set
    End Property

    Public Property RetFlete() As Double
        Get
            Return (Me.m_RetFlete)
        End Get
        Set(ByVal value As Double)
            Me.m_RetFlete = value
        End Set
    End Property

    Public Property RetIVAxArren() As Double
        Get
            Return (Me.m_RetIVAxArren)
        End Get
        Set(ByVal value As Double)
            Me.m_RetIVAxArren = value
        End Set
    End Property

    Public Property RetISRxArren() As Double
        Get
            Return (Me.m_RetISRxArren)
        End Get
        Set(ByVal value As Double)
            Me.m_RetISRxArren = value
        End Set
    End Property

    Public Property IEPS() As Double
        Get
            Return (Me.m_IEPS)
        End Get
        Set(ByVal value As Double)
            Me.m_IEPS = value
        End Set
    End Property

    Public Property GranTotal() As Double
        Get
            Return (Me.m_GranTotal)
        End Get
        Set(ByVal value As Double)
            Me.m_GranTotal = value
        End Set
    End Property

    ''' <summary>
    ''' Authorisation flag kept as a String, unlike Definitiva, so it has no default and reads as
    ''' Nothing until set.
    ''' </summary>
    Public Property Autorizada() As String
        Get
            Return (Me.m_Autorizada)
        End Get
        Set(ByVal value As String)
            Me.m_Autorizada = value
        End Set
    End Property

    Public Property QuienAutoriza() As String
        Get
            Return (Me.m_QuienAutoriza)
        End Get
        Set(ByVal value As String)
            Me.m_QuienAutoriza = value
        End Set
    End Property

    Public Property ProcesadaOC() As String
        Get
            Return (Me.m_ProcesadaOC)
        End Get
        Set(ByVal value As String)
            Me.m_ProcesadaOC = value
        End Set
    End Property

    ''' <summary>
    ''' DoctoSD, DoctoRA, DoctoRC and DoctoOrigen default to 0 when unset, which callers cannot tell
    ''' apart from an explicit 0.
    ''' </summary>
    Public Property DoctoSD() As Double
        Get
            Return (Me.m_DoctoSD)
        End Get
        Set(ByVal value As Double)
            Me.m_DoctoSD = value
        End Set
    End Property

    Public Property DoctoRA() As Double
        Get
            Return (Me.m_DoctoRA)
        End Get
        Set(ByVal value As Double)
            Me.m_DoctoRA = value
        End Set
    End Property

    Public Property DoctoRC() As Double
        Get
            Return (Me.m_DoctoRC)
        End Get
        Set(ByVal value As Double)
            Me.m_DoctoRC = value
        End Set
    End Property

    Public Property DoctoOrigen() As Double
        Get
            Return (Me.m_DoctoOrigen)
        End Get
        Set(ByVal value As Double)
            Me.m_DoctoOrigen = value
        End Set
    End Property

    Public Property Prioridad() As String
        Get
            Return (Me.m_Prioridad)
        End Get
        Set(ByVal value As String)
            Me.m_Prioridad = value
        End Set
    End Property

    ''' <summary>
    ''' Boolean view over the text field. A new instance holds "False" and returns False; assigning
    ''' True stores "True", which reads back as True.
    ''' </summary>
    Public Property Definitiva() As Boolean
            Get
                ' Converts the stored text to Boolean on each read.
                Return (Me.m_Definitiva)
            End Get
            Set(ByVal value As Boolean)
                ' Converts the Boolean to its text form before storing it.
                Me.m_Definitiva = value
            End Set
        End Property

        ''' <summary>
        ''' Second supplier key, stored independently of ClaveProveedor and NumerodeProveed; none is
        ''' derived from another.
        ''' </summary>
        Public Property ClaveProveedSAP() As String
            Get
                Return (Me.m_ClaveProveedSAP)
            End Get
            Set(ByVal value As String)
                Me.m_ClaveProveedSAP = value
            End Set
        End Property

        Public Property CentroDeCosto() As String
            Get
                Return (Me.m_CentroDeCosto)
            End Get
            Set(ByVal value As String)
                Me.m_CentroDeCosto = value
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes the same field as the public m_TotalOC, so a direct assignment to that
        ''' field shows up here.
        ''' </summary>
        Public Property TotalOC() As String
            Get
                Return (Me.m_TotalOC)
            End Get
            Set(ByVal value As String)
                Me.m_TotalOC = value
            End Set
        End Property

        Public Property DescripcionOrde() As String
            Get
                Return (Me.m_DescripcionOrde)
            End Get
            Set(ByVal value As String)
                Me.m_DescripcionOrde = value
            End Set
        End Property

        Public Property Moneda() As String
            Get
                Return (Me.m_Moneda)
            End Get
            Set(ByVal value As String)
                Me.m_Moneda = value
            End Set
        End Property

        Public Property NumerodeProveed() As String
            Get
                Return (Me.m_NumerodeProveed)
            End Get
            Set(ByVal value As String)
                Me.m_NumerodeProveed = value
            End Set
        End Property

        ''' <summary>
        ''' Amount held as text; setting it does not affect any Double total.
        ''' </summary>
        Public Property Monto() As String
            Get
                Return (Me.m_Monto)
            End Get
            Set(ByVal value As String)
                Me.m_Monto = value
            End Set
        End Property

        ''' <summary>
        ''' Exchange rate as text, paired with Moneda; no amount is converted with it here.
        ''' </summary>
        Public Property TipodeCambio() As String
            Get
                Return (Me.m_TipodeCambio)
            End Get
            Set(ByVal value As String)
                Me.m_TipodeCambio = value
            End Set
        End Property

        ''' <summary>
        ''' Order date kept as text, so its format is whatever the caller stored, unlike the
        ''' DateTime values FechaDocumento and FechaEntrega.
        ''' </summary>
        Public Property FechaOrdendeCom() As String
            Get
                Return (Me.m_FechaOrdendeCom)
            End Get
            Set(ByVal value As String)
                Me.m_FechaOrdendeCom = value
            End Set
        End Property
End Class
End Namespace

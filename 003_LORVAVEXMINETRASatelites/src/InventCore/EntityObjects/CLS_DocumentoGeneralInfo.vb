Namespace InventCore.EntityObjects

    ''' <summary>
    ''' One inventory document (header of the INV_DocumentoGeneral book). Its lines are in Detalle,
    ''' which starts as an empty list.
    ''' </summary>
    Public Class CLS_DocumentoGeneralInfo

#Region "Attributes"
        ''' <summary>
        ''' Id defaults to 0 and is only carried here; nothing ties it to the Documento number
        ''' below.
        ''' </summary>
        Private m_Id As Integer
        ''' <summary>
        ''' TipodeDocumento and Documento are Doubles; whole numbers up to 9,007,199,254,740,992 are
        ''' held exactly, so integer document numbers round-trip without loss, but values produced
        ''' by arithmetic should be rounded before they are compared.
        ''' </summary>
        Private m_TipodeDocumento As Double
        Private m_Documento As Double
        ''' <summary>
        ''' Estatus is free text; the setter enforces no set of allowed values.
        ''' </summary>
        Private m_Estatus As String
        ''' <summary>
        ''' FechaDocumento is a value type, so an unset document reports DateTime.MinValue rather
        ''' than Nothing, and code that checks for a missing date must test against that value.
        ''' </summary>
        Private m_FechaDocumento As DateTime
        ''' <summary>
        ''' ClaveProveedor and NombreProveedor are independent fields; setting the key does not look
        ''' up or change the name.
        ''' </summary>
        Private m_ClaveProveedor As String
        Private m_NombreProveedor As String
        ''' <summary>
        ''' RFCCliente and RSCliente are plain strings with no check on length, characters or
        ''' format.
        ''' </summary>
        Private m_RFCCliente As String
        Private m_RSCliente As String
        ''' <summary>
        ''' ClaveDepartamen and NombreDepartame are also stored separately, so keeping them matched
        ''' is up to the caller.
        ''' </summary>
        Private m_ClaveDepartamen As String
        Private m_NombreDepartame As String
        ''' <summary>
        ''' Factura and OrdendeCompra are strings, so values such as "A-0012" keep their letters and
        ''' leading zeros.
        ''' </summary>
        Private m_Factura As String
        Private m_OrdendeCompra As String
        ''' <summary>
        ''' DocDevolucion and DocumentoEntrad default to 0 until set, so 0 is what an unassigned
        ''' value reads as.
        ''' </summary>
        Private m_DocDevolucion As Double
        Private m_DocumentoEntrad As Double
        ''' <summary>
        ''' Almacen and both Observaciones fields are free strings that default to Nothing.
        ''' </summary>
        Private m_Almacen As String
        Private m_Observaciones1 As String
        Private m_Observaciones2 As String
        ''' <summary>
        ''' TipodeIVA and TipoDescuento are plain strings; no code here reads them to decide how any
        ''' amount is calculated.
        ''' </summary>
        Private m_TipodeIVA As String
        Private m_TipoDescuento As String
        ''' <summary>
        ''' Descuento is stored alone; nothing here applies it to TotalSubTotal.
        ''' </summary>
        Private m_Descuento As Double
        ''' <summary>
        ''' PorImpuestos is kept on its own, and TotalImpuestos is not computed from it.
        ''' </summary>
        Private m_PorImpuestos As Double
        ''' <summary>
        ''' The totals are stored values, not sums over Detalle: adding a line with SubTotal 100 to
        ''' Detalle leaves TotalSubTotal unchanged until the caller recomputes and sets it.
        ''' </summary>
        Private m_TotalSubTotal As Double
        Private m_TotalDescuentos As Double
        Private m_TotalImpuestos As Double
        ''' <summary>
        ''' IEPS is a header-level Double kept apart from the lines' ValorIEPS values; this class
        ''' does not maintain their sum.
        ''' </summary>
        Private m_IEPS As Double
        Private m_TotalGeneral As Double
        ''' <summary>
        ''' The Ret fields are independent Doubles, and this class subtracts none of them from any
        ''' total.
        ''' </summary>
        Private m_RetIVA As Double
        Private m_RetISR As Double
        Private m_RetFlete As Double
        Private m_RetIVAxArren As Double
        Private m_RetISRxArren As Double
        ''' <summary>
        ''' GranTotal is likewise a stored figure; the class never derives it from TotalGeneral or
        ''' the Ret fields.
        ''' </summary>
        Private m_GranTotal As Double
        ''' <summary>
        ''' REF1 and REF2 are Doubles that the class carries without using.
        ''' </summary>
        Private m_REF1 As Double
        Private m_REF2 As Double
        ''' <summary>
        ''' Detalle holds the document's lines; the constructor fills it with an empty list so lines
        ''' can be added to a new header without a null check.
        ''' </summary>
        Private m_Detalle As List(Of CLS_DocumentoGeneralDETInfo)
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Only Detalle is initialised here; every other field keeps its default: numbers 0,
        ''' strings Nothing and FechaDocumento DateTime.MinValue.
        ''' </summary>
        Public Sub New()
            m_Detalle = New List(Of CLS_DocumentoGeneralDETInfo)
        End Sub
#End Region

#Region "Properties"
        Public Property Id() As Integer
            Get
                Return m_Id
            End Get
            Set(ByVal Value As Integer)
                m_Id = Value
            End Set
        End Property

        Public Property TipodeDocumento() As Double
            Get
                Return m_TipodeDocumento
            End Get
            Set(ByVal Value As Double)
                m_TipodeDocumento = Value
            End Set
        End Property

        Public Property Documento() As Double
            Get
                Return m_Documento
            End Get
            Set(ByVal Value As Double)
                m_Documento = Value
            End Set
        End Property

        Public Property Estatus() As String
            Get
                Return m_Estatus
            End Get
            Set(ByVal Value As String)
                m_Estatus = Value
            End Set
        End Property

        ''' <summary>
        ''' DateTime is a structure, so the getter hands back a value rather than a reference shared
        ''' with this object.
        ''' </summary>
        Public Property FechaDocumento() As DateTime
            Get
                Return m_FechaDocumento
            End Get
            Set(ByVal Value As DateTime)
                m_FechaDocumento = Value
            End Set
        End Property

        Public Property ClaveProveedor() As String
            Get
                Return m_ClaveProveedor
            End Get
            Set(ByVal Value As String)
                m_ClaveProveedor = Value
            End Set
        End Property

        Public Property NombreProveedor() As String
            Get
                Return m_NombreProveedor
            End Get
            Set(ByVal Value As String)
                m_NombreProveedor = Value
            End Set
        End Property

        Public Property RFCCliente() As String
            Get
                Return m_RFCCliente
            End Get
            Set(ByVal Value As String)
                m_RFCCliente = Value
            End Set
        End Property

        Public Property RSCliente() As String
            Get
                Return m_RSCliente
            End Get
            Set(ByVal Value As String)
                m_RSCliente = Value
            End Set
        End Property

        Public Property ClaveDepartamen() As String
            Get
                Return m_ClaveDepartamen
            End Get
            Set(ByVal Value As String)
                m_ClaveDepartamen = Value
            End Set
        End Property

        Public Property NombreDepartame() As String
            Get
                Return m_NombreDepartame
            End Get
            Set(ByVal Value As String)
                m_NombreDepartame = Value
            End Set
        End Property

        Public Property Factura() As String
            Get
                Return m_Factura
            End Get
            Set(ByVal Value As String)
                m_Factura = Value
            End Set
        End Property

        Public Property OrdendeCompra() As String
            Get
                Return m_OrdendeCompra
            End Get
            Set(ByVal Value As String)
                m_OrdendeCompra = Value
            End Set
        End Property

        Public Property DocDevolucion() As Double
            Get
                Return m_DocDevolucion
            End Get
            Set(ByVal Value As Double)
                m_DocDevolucion = Value
            End Set
        End Property

        Public Property DocumentoEntrad() As Double
            Get
                Return m_DocumentoEntrad
            End Get
            Set(ByVal Value As Double)
                m_DocumentoEntrad = Value
            End Set
        End Property

        Public Property Almacen() As String
            Get
                Return m_Almacen
            End Get
            Set(ByVal Value As String)
                m_Almacen = Value
            End Set
        End Property

        Public Property Observaciones1() As String
            Get
                Return m_Observaciones1
            End Get
            Set(ByVal Value As String)
                m_Observaciones1 = Value
            End Set
        End Property

        Public Property Observaciones2() As String
            Get
                Return m_Observaciones2
            End Get
            Set(ByVal Value As String)
                m_Observaciones2 = Value
            End Set
        End Property

        Public Property TipodeIVA() As String
            Get
                Return m_TipodeIVA
            End Get
            Set(ByVal Value As String)
                m_TipodeIVA = Value
            End Set
        End Property

        Public Property TipoDescuento() As String
            Get
                Return m_TipoDescuento
            End Get
            Set(ByVal Value As String)
                m_TipoDescuento = Value
            End Set
        End Property

        Public Property Descuento() As Double
            Get
                Return m_Descuento
            End Get
            Set(ByVal Value As Double)
                m_Descuento = Value
            End Set
        End Property

        Public Property PorImpuestos() As Double
            Get
                Return m_PorImpuestos
            End Get
            Set(ByVal Value As Double)
                m_PorImpuestos = Value
            End Set
        End Property

        Public Property TotalSubTotal() As Double
            Get
                Return m_TotalSubTotal
            End Get
            Set(ByVal Value As Double)
                m_TotalSubTotal = Value
            End Set
        End Property

        Public Property TotalDescuentos() As Double
            Get
                Return m_TotalDescuentos
            End Get
            Set(ByVal Value As Double)
                m_TotalDescuentos = Value
            End Set
        End Property

        Public Property TotalImpuestos() As Double
            Get
                Return m_TotalImpuestos
            End Get
            Set(ByVal Value As Double)
                m_TotalImpuestos = Value
            End Set
        End Property

        Public Property IEPS() As Double
            Get
                Return m_IEPS
            End Get
            Set(ByVal Value As Double)
                m_IEPS = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter accepts any Double, including negative values, without checking.
        ''' </summary>
        Public Property TotalGeneral() As Double
            Get
                Return m_TotalGeneral
            End Get
            Set(ByVal Value As Double)
                m_TotalGeneral = Value
            End Set
        End Property

        Public Property RetIVA() As Double
            Get
                Return m_RetIVA
            End Get
            Set(ByVal Value As Double)
                m_RetIVA = Value
            End Set
        End Property

        Public Property RetISR() As Double
            Get
                Return m_RetISR
            End Get
            Set(ByVal Value As Double)
                m_RetISR = Value
            End Set
        End Property

        Public Property RetFlete() As Double
            Get
                Return m_RetFlete
            End Get
            Set(ByVal Value As Double)
                m_RetFlete = Value
            End Set
        End Property

        Public Property RetIVAxArren() As Double
            Get
                Return m_RetIVAxArren
            End Get
            Set(ByVal Value As Double)
                m_RetIVAxArren = Value
            End Set
        End Property

        Public Property RetISRxArren() As Double
            Get
                Return m_RetISRxArren
            End Get
            Set(ByVal Value As Double)
                m_RetISRxArren = Value
            End Set
        End Property

        Public Property GranTotal() As Double
            Get
                Return m_GranTotal
            End Get
            Set(ByVal Value As Double)
                m_GranTotal = Value
            End Set
        End Property

        Public Property REF1() As Double
            Get
                Return m_REF1
            End Get
            Set(ByVal Value As Double)
                m_REF1 = Value
            End Set
        End Property

        Public Property REF2() As Double
            Get
                Return m_REF2
            End Get
            Set(ByVal Value As Double)
                m_REF2 = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the stored list itself, so callers that Add or Remove lines change
        ''' this document directly.
        ''' </summary>
        Public Property Detalle() As List(Of CLS_DocumentoGeneralDETInfo)
            Get
                Return m_Detalle
            End Get
            Set(ByVal Value As List(Of CLS_DocumentoGeneralDETInfo))
                ' The setter replaces the list wholesale and accepts Nothing; after Detalle is set
                ' to Nothing, a call to Detalle.Add throws NullReferenceException.
                m_Detalle = Value
            End Set
        End Property
#End Region

    End Class

End Namespace

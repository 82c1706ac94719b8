' Carries one detail line of a purchase order as a plain data object: item code and description,
' quantities, unit price, IVA and IEPS percentages and amounts, subtotal, notes, plus a second
' group of fields used for purchase requisitions. No property computes or checks anything; every
' getter returns its field and every setter overwrites it. ValorIVA, ValorIEPS and SubTotal are
' therefore only as consistent with Cantidad, PrecioUnitario and the percentages as the code that
' fills them makes them. The nested FieldNames class supplies the column name for each property,
' matching the property name in every case but Id.
Namespace ComprasCore.EntityObjects
Public Class CLS_OrdenCompraDET_Info

#Region "Propiedades"
    ''' <summary>
    ''' Starts at 0, and its column name is "Num_Doc", not "Id".
    ''' </summary>
    Private _Id As Integer
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as Double, so fractional quantities are kept. No setter rejects negative values or
    ''' NaN.
    ''' </summary>
    Private _Cantidad As Double
    Public Property Cantidad() As Double
        Get
            Return _Cantidad
        End Get
        Set(ByVal value As Double)
            _Cantidad = value
        End Set
    End Property

    ''' <summary>
    ''' Kept independently of Cantidad and CantSurtir; nothing here derives one quantity from the
    ''' others.
    ''' </summary>
    Private _CantFaltante As Double
    Public Property CantFaltante() As Double
        Get
            Return _CantFaltante
        End Get
        Set(ByVal value As Double)
            _CantFaltante = value
        End Set
    End Property

    Private _Codigo As String
    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal value As String)
            _Codigo = value
        End Set
    End Property

    Private _Descripcion As String
    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property

    Private _PrecioUnitario As Double
    Public Property PrecioUnitario() As Double
        Get
            Return _PrecioUnitario
        End Get
        Set(ByVal value As Double)
            _PrecioUnitario = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the number as given, so this class does not fix whether a rate is held as
    ''' a whole percentage or as a fraction.
    ''' </summary>
    Private _PorcIVA As Double
    Public Property PorcIVA() As Double
        Get
            Return _PorcIVA
        End Get
        Set(ByVal value As Double)
            _PorcIVA = value
        End Set
    End Property

    ''' <summary>
    ''' Not calculated from PorcIVA. With Cantidad 3, PrecioUnitario 10 and PorcIVA 16, ValorIVA
    ''' still reads 0 until something assigns it.
    ''' </summary>
    Private _ValorIVA As Double
    Public Property ValorIVA() As Double
        Get
            Return _ValorIVA
        End Get
        Set(ByVal value As Double)
            _ValorIVA = value
        End Set
    End Property

    ''' <summary>
    ''' Like PorcIVA, this rate is stored untouched and has no link to ValorIEPS.
    ''' </summary>
    Private _PorcIEPS As Double
    Public Property PorcIEPS() As Double
        Get
            Return _PorcIEPS
        End Get
        Set(ByVal value As Double)
            _PorcIEPS = value
        End Set
    End Property

    Private _ValorIEPS As Double
    Public Property ValorIEPS() As Double
        Get
            Return _ValorIEPS
        End Get
        Set(ByVal value As Double)
            _ValorIEPS = value
        End Set
    End Property

    ''' <summary>
    ''' A plain stored value. It is not recomputed when the quantity, price or tax values change, so
    ''' updating those alone leaves it stale.
    ''' </summary>
    Private _SubTotal As Double
    Public Property SubTotal() As Double
        Get
            Return _SubTotal
        End Get
        Set(ByVal value As Double)
            _SubTotal = value
        End Set
    End Property

    Private _Notas As String
    Public Property Notas() As String
        Get
            Return _Notas
        End Get
        Set(ByVal value As String)
            _Notas = value
        End Set
    End Property

    ''' <summary>
    ''' A Double defaulting to 0. Its column name is the same text as the property name.
    ''' </summary>
    Private _REFDET1 As Double
    Public Property REFDET1() As Double
        Get
            Return _REFDET1
        End Get
        Set(ByVal value As Double)
            _REFDET1 = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of CantFaltante and Cantidad, with no bound check against either.
    ''' </summary>
    Private _CantSurtir As Double
    Public Property CantSurtir() As Double
        Get
            Return _CantSurtir
        End Get
        Set(ByVal value As Double)
            _CantSurtir = value
        End Set
    End Property

#Region "REQUISICIÓN DE COMPRA"

    ''' <summary>
    ''' The fields from here to Autorizado form the requisition group. They live on the same object
    ''' and default to 0 or False when a caller fills only the order fields.
    ''' </summary>
    Private _Existencia As Double
    Public Property Existencia() As Double
        Get
            Return _Existencia
        End Get
        Set(ByVal value As Double)
            _Existencia = value
        End Set
    End Property

    Private _CantCompra As Double
    Public Property CantCompra() As Double
        Get
            Return _CantCompra
        End Get
        Set(ByVal value As Double)
            _CantCompra = value
        End Set
    End Property

    ''' <summary>
    ''' Minimo and Maximo are separate values; nothing enforces Minimo not exceeding Maximo.
    ''' </summary>
    Private _Minimo As Double
    Public Property Minimo() As Double
        Get
            Return _Minimo
        End Get
        Set(ByVal value As Double)
            _Minimo = value
        End Set
    End Property

    Private _Maximo As Double
    Public Property Maximo() As Double
        Get
            Return _Maximo
        End Get
        Set(ByVal value As Double)
            _Maximo = value
        End Set
    End Property

    Private _CantSalidas As Double
    Public Property CantSalidas() As Double
        Get
            Return _CantSalidas
        End Get
        Set(ByVal value As Double)
            _CantSalidas = value
        End Set
    End Property

    Private _CantReqCompra As Double
    Public Property CantReqCompra() As Double
        Get
            Return _CantReqCompra
        End Get
        Set(ByVal value As Double)
            _CantReqCompra = value
        End Set
    End Property

    ''' <summary>
    ''' The document number fields below are held as Double and start at 0, so callers compare or
    ''' format them as floating values.
    ''' </summary>
    Private _DocSalida As Double
    Public Property DocSalida() As Double
        Get
            Return _DocSalida
        End Get
        Set(ByVal value As Double)
            _DocSalida = value
        End Set
    End Property

    Private _DocReqCompra As Double
    Public Property DocReqCompra() As Double
        Get
            Return _DocReqCompra
        End Get
        Set(ByVal value As Double)
            _DocReqCompra = value
        End Set
    End Property

    Private _DocReqAlmacen As Double
    Public Property DocReqAlmacen() As Double
        Get
            Return _DocReqAlmacen
        End Get
        Set(ByVal value As Double)
            _DocReqAlmacen = value
        End Set
    End Property

    Private _CantReqAlmacen As Double
    Public Property CantReqAlmacen() As Double
        Get
            Return _CantReqAlmacen
        End Get
        Set(ByVal value As Double)
            _CantReqAlmacen = value
        End Set
    End Property

    Private _CantAutCompra As Double
    Public Property CantAutCompra() As Double
        Get
            Return _CantAutCompra
        End Get
        Set(ByVal value As Double)
            _CantAutCompra = value
        End Set
    End Property

    ''' <summary>
    ''' Held as Double like the document numbers, and defaults to 0.
    ''' </summary>
    Private _FolioProveedor As Double
    Public Property FolioProveedor() As Double
        Get
            Return _FolioProveedor
        End Get
        Set(ByVal value As Double)
            _FolioProveedor = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False, so an object whose caller never sets it reads as not authorized.
    ''' </summary>
    Private _Autorizado As Boolean
    Public Property Autorizado() As Boolean
        Get
            Return _Autorizado
        End Get
        Set(ByVal value As Boolean)
            _Autorizado = value
        End Set
    End Property

#End Region

#End Region

#Region "Metodos"
#End Region

#Region "Tipo Enumerados"

    ''' <summary>
    ''' Gives one column name per property, including every field in the requisition group.
    ''' </summary>
    Public Class FieldNames
        ''' <summary>
        ''' Maps Id to "Num_Doc", the same column name the expense concept entity uses for its Id.
        ''' </summary>
        Public Const Id As String = "Num_Doc"

        Public Const Cantidad As String = "Cantidad"
        Public Const CantFaltante As String = "CantFaltante"
        Public Const Codigo As String = "Codigo"
        Public Const Descripcion As String = "Descripcion"
        Public Const PrecioUnitario As String = "PrecioUnitario"
        Public Const PorcIVA As String = "PorcIVA"
        Public Const ValorIVA As String = "ValorIVA"
        Public Const PorcIEPS As String = "PorcIEPS"
        Public Const ValorIEPS As String = "ValorIEPS"
        Public Const SubTotal As String = "SubTotal"
        Public Const Notas As String = "Notas"
        Public Const REFDET1 As String = "REFDET1"
        Public Const CantSurtir As String = "CantSurtir"

        ''' <summary>
        ''' These names cover the requisition group and match their property names exactly.
        ''' </summary>
        Public Const Existencia As String = "Existencia"
        Public Const CantCompra As String = "CantCompra"
        Public Const Minimo As String = "Minimo"
        Public Const Maximo As String = "Maximo"
        Public Const CantSalidas As String = "CantSalidas"
        Public Const CantReqCompra As String = "CantReqCompra"
        Public Const DocSalida As String = "DocSalida"
        Public Const DocReqCompra As String = "DocReqCompra"
        Public Const DocReqAlmacen As String = "DocReqAlmacen"
        Public Const CantReqAlmacen As String = "CantReqAlmacen"
        Public Const CantAutCompra As String = "CantAutCompra"
        Public Const FolioProveedor As String = "FolioProveedor"
        Public Const Autorizado As String = "Autorizado"
    End Class

#End Region


End Class
End Namespace

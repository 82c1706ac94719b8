' Stores one detail line as plain values: quantity, code, description, unit, unit price, two
' percentage/value pairs (IVA and IEPS) and a subtotal. A nested class of string constants gives a
' name for each property. No member computes anything: each property only reads or writes its own
' backing field, so no call order is required. Callers must keep the tax values and subtotal
' consistent with the other fields themselves.
Namespace ComprasCore.EntityObjects
Public Class CLS_PartidaDET_Info

    ''' <summary>
    ''' Until set, numeric fields hold 0 and string fields hold Nothing, the Visual Basic defaults.
    ''' </summary>
    Private _Id As Integer
    Private _Cantidad As Double
    Private _Codigo As String
    Private _Descripcion As String
    Private _Unidad As String
    Private _PrecioUnitario As Double
    Private _PorcIVA As Double
    ''' <summary>
    ''' ValorIVA is stored as given and is never recalculated when PorcIVA, Cantidad or
    ''' PrecioUnitario change.
    ''' </summary>
    Private _ValorIVA As Double
    Private _PorcIEPS As Double
    ''' <summary>
    ''' ValorIEPS is likewise independent of PorcIEPS and the other amounts.
    ''' </summary>
    Private _ValorIEPS As Double
    ''' <summary>
    ''' SubTotal is not derived here; whatever a caller assigns is kept, even if it disagrees with
    ''' quantity times price.
    ''' </summary>
    Private _SubTotal As Double


    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(ByVal value As Integer)
            Me._Id = value
        End Set
    End Property
    Public Property Cantidad() As Double
        Get
            Return Me._Cantidad
        End Get
        Set(ByVal value As Double)
            Me._Cantidad = value
        End Set
    End Property

    Public Property Codigo() As String
        Get
            Return Me._Codigo
        End Get
        Set(ByVal value As String)
            Me._Codigo = value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return Me._Descripcion
        End Get
        Set(ByVal value As String)
            Me._Descripcion = value
        End Set
    End Property

    Public Property Unidad() As String
        Get
            Return Me._Unidad
        End Get
        Set(ByVal value As String)
            Me._Unidad = value
        End Set
    End Property

    Public Property PrecioUnitario() As Double
        Get
            Return Me._PrecioUnitario
        End Get
        Set(ByVal value As Double)
            Me._PrecioUnitario = value
        End Set
    End Property
    Public Property PorcIVA() As Double
        Get
            Return Me._PorcIVA
        End Get
        Set(ByVal value As Double)
            Me._PorcIVA = value
        End Set
    End Property

    Public Property ValorIVA() As Double
        Get
            Return Me._ValorIVA
        End Get
        Set(ByVal value As Double)
            Me._ValorIVA = value
        End Set
    End Property

    Public Property PorcIEPS() As Double
        Get
            Return Me._PorcIEPS
        End Get
        Set(ByVal value As Double)
            Me._PorcIEPS = value
        End Set
    End Property

    Public Property ValorIEPS() As Double
        Get
            Return Me._ValorIEPS
        End Get
        Set(ByVal value As Double)
            Me._ValorIEPS = value
        End Set
    End Property

    Public Property SubTotal() As Double
        Get
            Return Me._SubTotal
        End Get
        Set(ByVal value As Double)
            Me._SubTotal = value
        End Set
    End Property
    ''' <summary>
    ''' Each constant pairs a property with a field-name string, so code can refer to fields without
    ''' repeating literals.
    ''' </summary>
    Public Class FieldNames
        ''' <summary>
        ''' Unlike every other constant here, Id does not match its property name: it maps to
        ''' "Num_Doc".
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const Cantidad As String = "Cantidad"
        Public Const Codigo As String = "Codigo"
        Public Const Descripcion As String = "Descripcion"
        Public Const Unidad As String = "Unidad"
        Public Const PrecioUnitario As String = "PrecioUnitario"
        Public Const PorcIVA As String = "PorcIVA"
        Public Const ValorIVA As String = "ValorIVA"
        Public Const PorcIEPS As String = "PorcIEPS"
        Public Const ValorIEPS As String = "ValorIEPS"
        Public Const SubTotal As String = "SubTotal"

    End Class

End Class
End Namespace

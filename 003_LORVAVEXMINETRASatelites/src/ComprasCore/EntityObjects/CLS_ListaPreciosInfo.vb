Namespace ComprasCore.EntityObjects
'''/ <remarks>Use esta entidad de negocios para realizar las operacions de negocios con almacenes de datos tabulares, las propiedades 
'''/ publicas de esta entidad corresponden uno a uno a los campos de un registro fisico con la excepcion de los campos que son 
'''/ llaves privadas que se auto-generan 
'''/ </remarks>
Public Class CLS_ListaPreciosInfo
    
    ''' <summary>
    ''' One price for one article from one supplier, along with the purchase date. PrecioArticulo
    ''' reads 0 and FechaCompra reads DateTime.MinValue until assigned.
    ''' </summary>
    Private m_Id As Integer
    Private m_ClaveProveedor As String
    Private m_ClaveArticulo As String
    Private m_PrecioArticulo As Double
    Private m_FechaCompra As DateTime

    Public Class FieldNames
        ''' <summary>
        ''' Spelled "Num_Doc" here but "num_doc" in the other records. Code that matches column
        ''' names case-sensitively will treat the two differently.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const ClaveProveedor As String = "ClaveProveedor"
        Public Const ClaveArticulo As String = "ClaveArticulo"
        Public Const PrecioArticulo As String = "PrecioArticulo"
        Public Const FechaCompra As String = "FechaCompra"
        Public Sub New()
            'empty implementation
        End Sub
    End Class

    Public Sub New()
        'empty implementation
    End Sub

    Public Property Id() As Integer
        Get
            Return (Me.m_Id)
        End Get
        Set(ByVal value As Integer)
            Me.m_Id = value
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

    Public Property ClaveArticulo() As String
        Get
            Return (Me.m_ClaveArticulo)

        End Get
        Set(ByVal value As String)
            Me.m_ClaveArticulo = value
        End Set
    End Property

    Public Property PrecioArticulo() As Double
        Get
            Return (Me.m_PrecioArticulo)

        End Get
        Set(ByVal value As Double)
            Me.m_PrecioArticulo = value
        End Set
    End Property

    Public Property FechaCompra() As DateTime
        Get
            Return (Me.m_FechaCompra)
        End Get
        Set(ByVal value As DateTime)
            Me.m_FechaCompra = value
        End Set
    End Property
 
End Class
End Namespace

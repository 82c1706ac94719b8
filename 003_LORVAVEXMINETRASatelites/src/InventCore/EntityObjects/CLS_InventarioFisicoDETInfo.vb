Namespace InventCore.EntityObjects

    ''' <summary>
    ''' One counted article of a physical count: counted Unidades against Existencia; Diferencia is
    ''' Unidades less Existencia.
    ''' </summary>
    Public Class CLS_InventarioFisicoDETInfo

#Region "Attributes"
        ''' <summary>
        ''' Id defaults to 0 and is carried without checks.
        ''' </summary>
        Private m_Id As Integer
        Private m_Articulo As String
        Private m_Descripcion As String
        ''' <summary>
        ''' Existencia, PrecioPromedio, Unidades and Diferencia are Doubles, so fractional
        ''' quantities such as 2.5 are allowed.
        ''' </summary>
        Private m_Existencia As Double
        ''' <summary>
        ''' PrecioPromedio is carried as given; nothing here multiplies it by Diferencia or by any
        ''' other quantity.
        ''' </summary>
        Private m_PrecioPromedio As Double
        ''' <summary>
        ''' Setting Unidades does not update Diferencia, so the two must be set together.
        ''' </summary>
        Private m_Unidades As Double
        ''' <summary>
        ''' Diferencia is stored, not computed: with Existencia 10 and Unidades 8 it holds -2 only
        ''' if the caller sets it, and changing Unidades to 12 afterwards leaves it at -2 instead of
        ''' 2.
        ''' </summary>
        Private m_Diferencia As Double
#End Region

#Region "Constructors"
        Public Sub New()
            'Empty implementation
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

        Public Property Articulo() As String
            Get
                Return m_Articulo
            End Get
            Set(ByVal Value As String)
                m_Articulo = Value
            End Set
        End Property

        Public Property Descripcion() As String
            Get
                Return m_Descripcion
            End Get
            Set(ByVal Value As String)
                m_Descripcion = Value
            End Set
        End Property

        Public Property Existencia() As Double
            Get
                Return m_Existencia
            End Get
            Set(ByVal Value As Double)
                m_Existencia = Value
            End Set
        End Property

        Public Property PrecioPromedio() As Double
            Get
                Return m_PrecioPromedio
            End Get
            Set(ByVal Value As Double)
                m_PrecioPromedio = Value
            End Set
        End Property

        Public Property Unidades() As Double
            Get
                Return m_Unidades
            End Get
            Set(ByVal Value As Double)
                m_Unidades = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter accepts any value, so a Diferencia that does not match Unidades less
        ''' Existencia is stored without complaint.
        ''' </summary>
        Public Property Diferencia() As Double
            Get
                Return m_Diferencia
            End Get
            Set(ByVal Value As Double)
                m_Diferencia = Value
            End Set
        End Property
#End Region

    End Class

End Namespace

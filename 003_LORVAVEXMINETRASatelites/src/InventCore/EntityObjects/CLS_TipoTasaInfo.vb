Namespace InventCore.EntityObjects

    ''' <summary>
    ''' One tax rate of the INV_TipoTasa book.
    ''' </summary>
    Public Class CLS_TipoTasaInfo

#Region "Attributes"
        ''' <summary>
        ''' Holds 0 until set, because the constructor assigns nothing.
        ''' </summary>
        Private m_Id As Integer
        Private m_Descripcion As String
        ''' <summary>
        ''' Is a Double that starts at 0, and no range check runs, so negative or very large rates
        ''' are stored as given.
        ''' </summary>
        Private m_Tasa As Double
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Assigns nothing, so a fresh instance has Id 0, Tasa 0 and Descripcion Nothing.
        ''' </summary>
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

        Public Property Descripcion() As String
            Get
                Return m_Descripcion
            End Get
            Set(ByVal Value As String)
                m_Descripcion = Value
            End Set
        End Property

        ''' <summary>
        ''' Passes the Double through unchanged, so a fractional rate is kept exactly as binary
        ''' floating point can represent it.
        ''' </summary>
        Public Property Tasa() As Double
            Get
                Return m_Tasa
            End Get
            Set(ByVal Value As Double)
                m_Tasa = Value
            End Set
        End Property
#End Region

    End Class

End Namespace

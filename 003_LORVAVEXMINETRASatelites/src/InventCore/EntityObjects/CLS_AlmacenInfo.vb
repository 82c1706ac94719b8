Namespace InventCore.EntityObjects

    ''' <summary>
    ''' One warehouse (INV_Almacenes book): the project it lives in and the entry document type its
    ''' transfers use.
    ''' </summary>
    Public Class CLS_AlmacenInfo

#Region "Attributes"
        ''' <summary>
        ''' Id defaults to 0 until set; the class does no validation or lookup, it only holds what a
        ''' caller assigns.
        ''' </summary>
        Private m_Id As Integer
        Private m_Descripcion As String
        ''' <summary>
        ''' ProyectoID is an Integer, while CLS_ConfigGeneralInfo keeps IdProyectoCompras as text,
        ''' so comparing the two needs a conversion.
        ''' </summary>
        Private m_ProyectoID As Integer
        ''' <summary>
        ''' EntradaTraspaso holds a number, not a name, and defaults to 0 when never assigned.
        ''' </summary>
        Private m_EntradaTraspaso As Integer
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

        Public Property Descripcion() As String
            Get
                Return m_Descripcion
            End Get
            Set(ByVal Value As String)
                m_Descripcion = Value
            End Set
        End Property

        Public Property ProyectoID() As Integer
            Get
                Return m_ProyectoID
            End Get
            Set(ByVal Value As Integer)
                m_ProyectoID = Value
            End Set
        End Property

        Public Property EntradaTraspaso() As Integer
            Get
                Return m_EntradaTraspaso
            End Get
            Set(ByVal Value As Integer)
                m_EntradaTraspaso = Value
            End Set
        End Property
#End Region

    End Class

End Namespace

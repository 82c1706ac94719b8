Namespace InventCore.EntityObjects

    ''' <summary>
    ''' One warehouse transfer (INV_TraspasoAlmacen book). Almacen is the destination warehouse project;
    ''' Estatus 1 marks a transfer already carried out. Its lines are in Detalle, which starts as an empty list.
    ''' </summary>
    Public Class CLS_TraspasoAlmacenInfo

#Region "Attributes"
        ''' <summary>
        ''' Holds 0 until set, because the constructor fills only Detalle.
        ''' </summary>
        Private m_Id As Integer
        ''' <summary>
        ''' Has no initialiser, so it is Nothing until set, and no check ties it to a project Clave.
        ''' </summary>
        Private m_Almacen As String
        ''' <summary>
        ''' Starts at 0, and any integer is accepted, because the setter does not limit the status
        ''' to known values.
        ''' </summary>
        Private m_Estatus As Integer
        ''' <summary>
        ''' Is a Double that starts at 0, so 0 means the same as never set.
        ''' </summary>
        Private m_DocEntrada As Double
        Private m_Observaciones1 As String
        Private m_Observaciones2 As String
        ''' <summary>
        ''' Is the only field with an object value, and the constructor is the only place that
        ''' creates the list.
        ''' </summary>
        Private m_Detalle As List(Of CLS_TraspasoAlmacenDETInfo)
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Creates the list here so that a new transfer can have lines added without first
        ''' assigning Detalle.
        ''' </summary>
        Public Sub New()
            m_Detalle = New List(Of CLS_TraspasoAlmacenDETInfo)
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

        Public Property Almacen() As String
            Get
                Return m_Almacen
            End Get
            Set(ByVal Value As String)
                m_Almacen = Value
            End Set
        End Property

        Public Property Estatus() As Integer
            Get
                Return m_Estatus
            End Get
            Set(ByVal Value As Integer)
                m_Estatus = Value
            End Set
        End Property

        Public Property DocEntrada() As Double
            Get
                Return m_DocEntrada
            End Get
            Set(ByVal Value As Double)
                m_DocEntrada = Value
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

        ''' <summary>
        ''' Get returns the stored list itself, not a copy, so a caller that adds or removes items
        ''' changes this transfer's lines directly.
        ''' </summary>
        Public Property Detalle() As List(Of CLS_TraspasoAlmacenDETInfo)
            Get
                Return m_Detalle
            End Get
            Set(ByVal Value As List(Of CLS_TraspasoAlmacenDETInfo))
                ' Replaces the whole list and accepts Nothing, after which Detalle returns Nothing
                ' until a new list is assigned.
                m_Detalle = Value
            End Set
        End Property
#End Region

    End Class

End Namespace

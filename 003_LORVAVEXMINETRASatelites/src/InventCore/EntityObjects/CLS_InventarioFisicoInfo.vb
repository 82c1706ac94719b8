Namespace InventCore.EntityObjects

    ''' <summary>
    ''' One physical count (INV_InventarioFisico book). Estatus 0 is open, 1 is closed by the adjustment.
    ''' Its lines are in Detalle, which starts as an empty list.
    ''' </summary>
    Public Class CLS_InventarioFisicoInfo

#Region "Attributes"
        Private m_Id As Integer
        ''' <summary>
        ''' FechaCaptura is a DateTime structure, so before assignment it reads DateTime.MinValue,
        ''' not Nothing.
        ''' </summary>
        Private m_FechaCaptura As DateTime
        ''' <summary>
        ''' Estatus is a plain Integer; the setter accepts values other than 0 and 1, and a new
        ''' object starts at 0.
        ''' </summary>
        Private m_Estatus As Integer
        ''' <summary>
        ''' Detalle is created in the constructor, so a new count can take lines at once.
        ''' </summary>
        Private m_Detalle As List(Of CLS_InventarioFisicoDETInfo)
#End Region

#Region "Constructors"
        Public Sub New()
            m_Detalle = New List(Of CLS_InventarioFisicoDETInfo)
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

        Public Property FechaCaptura() As DateTime
            Get
                Return m_FechaCaptura
            End Get
            Set(ByVal Value As DateTime)
                m_FechaCaptura = Value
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

        ''' <summary>
        ''' The getter hands out the stored list itself; the setter replaces it and accepts Nothing,
        ''' after which Detalle.Add throws NullReferenceException.
        ''' </summary>
        Public Property Detalle() As List(Of CLS_InventarioFisicoDETInfo)
            Get
                Return m_Detalle
            End Get
            Set(ByVal Value As List(Of CLS_InventarioFisicoDETInfo))
                m_Detalle = Value
            End Set
        End Property
#End Region

    End Class

End Namespace

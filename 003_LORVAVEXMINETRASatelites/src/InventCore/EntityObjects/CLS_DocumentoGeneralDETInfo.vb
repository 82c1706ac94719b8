Namespace InventCore.EntityObjects

    ''' <summary>
    ''' One line of an inventory document (detail of the INV_DocumentoGeneral book). Id is the row's idDet.
    ''' </summary>
    Public Class CLS_DocumentoGeneralDETInfo

#Region "Attributes"
        ''' <summary>
        ''' Id defaults to 0; the object only carries the value and neither generates nor checks it.
        ''' </summary>
        Private m_Id As Integer
        Private m_Codigo As String
        Private m_Descripcion As String
        ''' <summary>
        ''' Cantidad and the money fields are Doubles, so amounts are binary floating point: 0.1 +
        ''' 0.2 gives 0.30000000000000004, and callers that compare or total them should round
        ''' first.
        ''' </summary>
        Private m_Cantidad As Double
        Private m_PrecioUnitario As Double
        ''' <summary>
        ''' PorcIVA and ValorIVA are stored independently; setting the percentage does not recompute
        ''' the amount, and nothing here derives one from the other.
        ''' </summary>
        Private m_PorcIVA As Double
        Private m_ValorIVA As Double
        ''' <summary>
        ''' PorcIEPS and ValorIEPS follow the same rule: neither property recalculates the other.
        ''' </summary>
        Private m_PorcIEPS As Double
        Private m_ValorIEPS As Double
        ''' <summary>
        ''' SubTotal is a stored value and is not computed from Cantidad times PrecioUnitario;
        ''' changing Cantidad from 2 to 3 leaves SubTotal as it was until the caller sets it again.
        ''' </summary>
        Private m_SubTotal As Double
        ''' <summary>
        ''' REFDET1 is a Double with no behaviour attached; the class only carries it.
        ''' </summary>
        Private m_REFDET1 As Double
#End Region

#Region "Constructors"
        ''' <summary>
        ''' All numeric fields start at 0, and Codigo and Descripcion start at Nothing.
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

        Public Property Codigo() As String
            Get
                Return m_Codigo
            End Get
            Set(ByVal Value As String)
                m_Codigo = Value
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

        Public Property Cantidad() As Double
            Get
                Return m_Cantidad
            End Get
            Set(ByVal Value As Double)
                m_Cantidad = Value
            End Set
        End Property

        Public Property PrecioUnitario() As Double
            Get
                Return m_PrecioUnitario
            End Get
            Set(ByVal Value As Double)
                m_PrecioUnitario = Value
            End Set
        End Property

        Public Property PorcIVA() As Double
            Get
                Return m_PorcIVA
            End Get
            Set(ByVal Value As Double)
                m_PorcIVA = Value
            End Set
        End Property

        Public Property ValorIVA() As Double
            Get
                Return m_ValorIVA
            End Get
            Set(ByVal Value As Double)
                m_ValorIVA = Value
            End Set
        End Property

        Public Property PorcIEPS() As Double
            Get
                Return m_PorcIEPS
            End Get
            Set(ByVal Value As Double)
                m_PorcIEPS = Value
            End Set
        End Property

        Public Property ValorIEPS() As Double
            Get
                Return m_ValorIEPS
            End Get
            Set(ByVal Value As Double)
                m_ValorIEPS = Value
            End Set
        End Property

        Public Property SubTotal() As Double
            Get
                Return m_SubTotal
            End Get
            Set(ByVal Value As Double)
                m_SubTotal = Value
            End Set
        End Property

        Public Property REFDET1() As Double
            Get
                Return m_REFDET1
            End Get
            Set(ByVal Value As Double)
                m_REFDET1 = Value
            End Set
        End Property
#End Region

    End Class

End Namespace

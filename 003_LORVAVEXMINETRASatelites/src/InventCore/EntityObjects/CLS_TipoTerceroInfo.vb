Namespace InventCore.EntityObjects

    ''' <summary>
    ''' One third-party type of the INV_TipoTercero book.
    ''' </summary>
    Public Class CLS_TipoTerceroInfo

#Region "Attributes"
        ''' <summary>
        ''' Holds 0 until set, the Integer default.
        ''' </summary>
        Private m_Id As Integer
        ''' <summary>
        ''' Has no initialiser, so it is Nothing on a fresh instance.
        ''' </summary>
        Private m_Descripcion As String
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Does nothing, so both fields keep their defaults until set.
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

        ''' <summary>
        ''' Accepts any string, including Nothing.
        ''' </summary>
        Public Property Descripcion() As String
            Get
                Return m_Descripcion
            End Get
            Set(ByVal Value As String)
                m_Descripcion = Value
            End Set
        End Property
#End Region

    End Class

End Namespace

Namespace InventCore.EntityObjects

    ''' <summary>
    ''' One department line of an article group, with its account.
    ''' </summary>
    Public Class CLS_GrupoArticuloDETInfo

#Region "Attributes"
        ''' <summary>
        ''' Id defaults to 0 and is not checked by the class.
        ''' </summary>
        Private m_Id As Integer
        ''' <summary>
        ''' CveDepto and Departamento are independent strings; setting one does not look up or
        ''' update the other, so keeping them in step falls to the caller.
        ''' </summary>
        Private m_CveDepto As String
        Private m_Departamento As String
        ''' <summary>
        ''' CuentaContable is a String, so an account such as "0101-001" keeps its leading zero and
        ''' separators exactly as entered.
        ''' </summary>
        Private m_CuentaContable As String
#End Region

#Region "Constructors"
        ''' <summary>
        ''' All four fields keep their defaults until set: Id is 0 and the strings are Nothing.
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

        Public Property CveDepto() As String
            Get
                Return m_CveDepto
            End Get
            Set(ByVal Value As String)
                m_CveDepto = Value
            End Set
        End Property

        Public Property Departamento() As String
            Get
                Return m_Departamento
            End Get
            Set(ByVal Value As String)
                m_Departamento = Value
            End Set
        End Property

        Public Property CuentaContable() As String
            Get
                Return m_CuentaContable
            End Get
            Set(ByVal Value As String)
                m_CuentaContable = Value
            End Set
        End Property
#End Region

    End Class

End Namespace

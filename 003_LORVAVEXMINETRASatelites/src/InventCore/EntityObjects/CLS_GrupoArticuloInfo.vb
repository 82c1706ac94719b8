Namespace InventCore.EntityObjects

    ''' <summary>
    ''' One article group (INV_Grupos book) with its accounts; its department lines are in Detalle,
    ''' which starts as an empty list.
    ''' </summary>
    Public Class CLS_GrupoArticuloInfo

#Region "Attributes"
        ''' <summary>
        ''' Id defaults to 0 and is carried alone, without checks.
        ''' </summary>
        Private m_Id As Integer
        ''' <summary>
        ''' Tipo is an unchecked Integer; any value is accepted, and it reads 0 before assignment.
        ''' </summary>
        Private m_Tipo As Integer
        Private m_Clave As String
        Private m_Descripcion As String
        ''' <summary>
        ''' CveCon36, CveGas36, CveIng36 and CveCos36 are independent of each other and of Detalle;
        ''' no property copies one into another or into the lines.
        ''' </summary>
        Private m_CveCon36 As String
        Private m_CveGas36 As String
        Private m_CveIng36 As String
        Private m_CveCos36 As String
        ''' <summary>
        ''' Detalle holds this group's department lines and is the list callers add them to.
        ''' </summary>
        Private m_Detalle As List(Of CLS_GrupoArticuloDETInfo)
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Creating the list here means a new group can take lines with Detalle.Add straight away,
        ''' without a null check.
        ''' </summary>
        Public Sub New()
            m_Detalle = New List(Of CLS_GrupoArticuloDETInfo)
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

        Public Property Tipo() As Integer
            Get
                Return m_Tipo
            End Get
            Set(ByVal Value As Integer)
                m_Tipo = Value
            End Set
        End Property

        Public Property Clave() As String
            Get
                Return m_Clave
            End Get
            Set(ByVal Value As String)
                m_Clave = Value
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

        Public Property CveCon36() As String
            Get
                Return m_CveCon36
            End Get
            Set(ByVal Value As String)
                m_CveCon36 = Value
            End Set
        End Property

        Public Property CveGas36() As String
            Get
                Return m_CveGas36
            End Get
            Set(ByVal Value As String)
                m_CveGas36 = Value
            End Set
        End Property

        Public Property CveIng36() As String
            Get
                Return m_CveIng36
            End Get
            Set(ByVal Value As String)
                m_CveIng36 = Value
            End Set
        End Property

        Public Property CveCos36() As String
            Get
                Return m_CveCos36
            End Get
            Set(ByVal Value As String)
                m_CveCos36 = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the same list instance each time, so changes made through it are seen
        ''' by every holder of this object.
        ''' </summary>
        Public Property Detalle() As List(Of CLS_GrupoArticuloDETInfo)
            Get
                Return m_Detalle
            End Get
            Set(ByVal Value As List(Of CLS_GrupoArticuloDETInfo))
                ' Assigning a new list replaces the lines entirely; assigning Nothing leaves
                ' Detalle as Nothing, and a later Detalle.Add then throws NullReferenceException.
                m_Detalle = Value
            End Set
        End Property
#End Region

    End Class

End Namespace

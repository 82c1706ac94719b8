Namespace ComprasCore.EntityObjects
'''/ <remarks>Use esta entidad de negocios para realizar las operacions de negocios con almacenes de datos tabulares, las propiedades 
'''/ publicas de esta entidad corresponden uno a uno a los campos de un registro fisico con la excepcion de los campos que son 
'''/ llaves privadas que se auto-generan 
'''/ </remarks>
Public Class CLS_PrioridadInfo
    
    ''' <summary>
    ''' One priority entry: a key in Clave and its Descripcion. Same shape as CLS_EstatusInfo.
    ''' </summary>
    Private m_Id As Integer
    Private m_Clave As String
    Private m_Descripcion As String

    Public Class FieldNames
        ''' <summary>
        ''' Id maps to the column num_doc, not to a column named Id.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"

        Public Sub New()
            'Empty implementation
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

        Public Property Clave() As String
            Get
                Return (Me.m_Clave)

            End Get
            Set(ByVal value As String)
                Me.m_Clave = value
            End Set
        End Property

        Public Property Descripcion() As String
            Get
                Return (Me.m_Descripcion)
            End Get
            Set(ByVal value As String)
                Me.m_Descripcion = value
            End Set
        End Property
 
End Class
End Namespace

Namespace ComprasCore.EntityObjects
''' <summary>
''' Representa un Contrato de la aplicación
''' </summary>
Public Class CLS_ContratosInfo
#Region "Variables privadas"
    ''' <summary>
    ''' The backing fields are reached only through the matching properties. The String fields stay
    ''' Nothing until set.
    ''' </summary>
    Dim _Id As Integer
    Dim _Clave As String
    Dim _Contrato As String
    Dim _Descripcion As String
#End Region

#Region "Propiedades públicas"

    ''' <summary>
    ''' The accessors store and return values unchanged, so any range checks on Id or text length
    ''' have to be done by the callers.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property Clave() As String
        Get
            Return _Clave
        End Get
        Set(ByVal value As String)
            _Clave = value
        End Set
    End Property

    Public Property Contrato() As String
        Get
            Return _Contrato
        End Get
        Set(ByVal value As String)
            _Contrato = value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property

#End Region 'Propiedades públicas

#Region "Nombres de campos"
    ''' <summary>
    ''' Column names for each property. Id corresponds to the column "Num_Doc", while Clave,
    ''' Contrato and Descripcion keep their property names.
    ''' </summary>
    Public Class FieldNames
        Public Const Id As String = "Num_Doc"
        Public Const Clave As String = "Clave"
        Public Const Contrato As String = "Contrato"
        Public Const Descripcion As String = "Descripcion"
    End Class 'FieldNames
#End Region

End Class 'CLS_ContratosInfo

End Namespace

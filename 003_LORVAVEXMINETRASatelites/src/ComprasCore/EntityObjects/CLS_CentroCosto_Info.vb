Namespace ComprasCore.EntityObjects
''' <summary>
''' Representa un Centro de Costo de la aplicación
''' </summary>
Public Class CLS_CentroCosto_Info
#Region "Variables privadas"
    ''' <summary>
    ''' The backing fields are read and written only through the public properties below. The three
    ''' String fields remain Nothing until they are assigned.
    ''' </summary>
    Dim _Id As Integer
    Dim _Clave As String
    Dim _CentroCosto As String
    Dim _CtaContable As String
#End Region

#Region "Propiedades públicas"

    ''' <summary>
    ''' Each property is a plain pass-through with no validation, so any integer, including 0 or a
    ''' negative value, is accepted as Id.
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

    Public Property CentroCosto() As String
        Get
            Return _CentroCosto
        End Get
        Set(ByVal value As String)
            _CentroCosto = value
        End Set
    End Property

    Public Property CtaContable() As String
        Get
            Return _CtaContable
        End Get
        Set(ByVal value As String)
            _CtaContable = value
        End Set
    End Property

#End Region 'Propiedades públicas

#Region "Nombres de campos"
    ''' <summary>
    ''' Column names for the properties. Id maps to the column "Num_Doc"; the other three names
    ''' match their property names exactly.
    ''' </summary>
    Public Class FieldNames
        Public Const Id As String = "Num_Doc"
        Public Const Clave As String = "Clave"
        Public Const CentroCosto As String = "CentroCosto"
        Public Const CtaContable As String = "CtaContable"
    End Class 'FieldNames
#End Region

End Class 'CLS_CentroCosto_Info

End Namespace

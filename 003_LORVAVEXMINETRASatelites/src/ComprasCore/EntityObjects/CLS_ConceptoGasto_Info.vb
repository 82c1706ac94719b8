' Holds one expense concept as a plain data carrier: an integer key, a description and three
' account code strings held in CuentaContable, CtaContableRetIVA and CtaContableRetISR. Each
' property just reads or writes its private field with no checks. The nested FieldNames class
' gives the column name used for each property.
Namespace ComprasCore.EntityObjects
Public Class CLS_ConceptoGasto_Info

#Region "Propiedades"
    ''' <summary>
    ''' Defaults to 0 until set, and the setter accepts any integer, including negatives.
    ''' </summary>
    Private _Id As Integer
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    ''' <summary>
    ''' The string fields start as Nothing, and the setters store whatever is passed, including
    ''' Nothing.
    ''' </summary>
    Private _Descripcion As String
    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property

    Private _CuentaContable As String
    Public Property CuentaContable() As String
        Get
            Return _CuentaContable
        End Get
        Set(ByVal value As String)
            _CuentaContable = value
        End Set
    End Property

    Private _CtaContableRetIVA As String
        Public Property CtaContableRetIVA() As String
        Get
            Return _CtaContableRetIVA
        End Get
        Set(ByVal value As String)
            _CtaContableRetIVA = value
        End Set
    End Property

    Private _CtaContableRetISR As String
    Public Property CtaContableRetISR() As String
        Get
            Return _CtaContableRetISR
        End Get
        Set(ByVal value As String)
            _CtaContableRetISR = value
        End Set
    End Property


#End Region

#Region "Metodos"
#End Region

#Region "Tipo Enumerados"

    ''' <summary>
    ''' Gives one column name per property, and all of them match their property names except Id.
    ''' </summary>
    Public Class FieldNames
        ''' <summary>
        ''' Id is read from and written to the "Num_Doc" column, so code that builds column names
        ''' from property names would miss this one.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const Descripcion As String = "Descripcion"
        Public Const CuentaContable As String = "CuentaContable"
        Public Const CtaContableRetIVA As String = "CtaContableRetIVA"
        Public Const CtaContableRetISR As String = "CtaContableRetISR"
    End Class

#End Region

End Class
End Namespace

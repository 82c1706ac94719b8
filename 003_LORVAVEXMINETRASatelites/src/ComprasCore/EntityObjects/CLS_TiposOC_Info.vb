' Holds one entry with an integer Id and three strings, TipoOrden, Descripcion and Clave, as plain
' properties with no validation. The nested FieldNames class gives the column name for each one,
' so a data layer can fill instances by name.
Option Strict On
Option Explicit On

Namespace ComprasCore.EntityObjects
	Public Class CLS_TiposOC_Info

        Private _Id As Int32
        Private _TipoOrden As String
        Private _Descripcion As String
        Private _Clave As String

        Public Property Id() As Int32
            Get
                Return _Id
            End Get
            Set(ByVal Value As Int32)
                _Id = Value
            End Set
        End Property
        Public Property TipoOrden() As String
            Get
                Return _TipoOrden
            End Get
            Set(ByVal Value As String)
                _TipoOrden = Value
            End Set
        End Property
        Public Property Descripcion() As String
            Get
                Return _Descripcion
            End Get
            Set(ByVal Value As String)
                _Descripcion = Value
            End Set
        End Property
        Public Property Clave() As String
            Get
                Return _Clave
            End Get
            Set(ByVal Value As String)
                _Clave = Value
            End Set
        End Property

        Public Class FieldNames
            ''' <summary>
            ''' Id is read from the column "Num_Doc", while the other three constants equal their
            ''' property names.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            Public Const TipoOrden As String = "TipoOrden"
            Public Const Descripcion As String = "Descripcion"
            Public Const Clave As String = "Clave"

        End Class
    End Class
End Namespace

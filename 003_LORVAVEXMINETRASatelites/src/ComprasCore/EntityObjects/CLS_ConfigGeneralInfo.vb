' Holds one record of general configuration values as plain fields behind get/set properties, with
' no validation and no derived values. The nested FieldNames class supplies the column name for
' each property, so a data layer can fill or read an instance by those names. Every property
' stores and returns its value unchanged except PorcTolerancia, which converts between a String
' surface and a Double field. Callers create an instance, set properties in any order and read
' them back; nothing here needs a particular call sequence.
Option Strict On
Option Explicit On

Namespace ComprasCore.EntityObjects

    Public Class CLS_ConfigGeneralInfo

#Region "Attributes"
        ''' <summary>
        ''' Numeric fields start at 0, String fields at Nothing and m_fhaSistema at
        ''' DateTime.MinValue until a setter runs, so a reader cannot tell an unset value from a
        ''' stored zero or minimum date.
        ''' </summary>
        Private m_Id As Integer
        Private m_TopeDePrecios As String
        Private m_NomEmpresa As String
        Private m_ProvAjuste As String
        Private m_DeptoAjustes As String
        Private m_ID_OC As String
        Private m_ID_REQ As String
        Private m_ID_SUR As String
        Private m_ID_RA As String
        Private m_ID_RC As String
        ''' <summary>
        ''' Kept as Double even though the public property is String; PorcTolerancia does the
        ''' conversions that cross this boundary.
        ''' </summary>
        Private m_PorcTolerancia As Double
        Private m_NombreProveedor As String
        Private m_NombreDepto As String
        Private m_fhaSistema As DateTime
        Private m_Contabilizar As String
        Private m_PreciosConFecha As String
        ''' <summary>
        ''' These three fields use an underscore prefix instead of m_, but each one still backs
        ''' exactly one property with a direct get and set, like the others.
        ''' </summary>
        Private _ID_OCS As String
        Private _ID_OCF As String
        Private _ID_OCD As String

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

        Public Property TopeDePrecios() As String
            Get
                Return m_TopeDePrecios
            End Get
            Set(ByVal Value As String)
                m_TopeDePrecios = Value
            End Set
        End Property

        Public Property NomEmpresa() As String
            Get
                Return m_NomEmpresa
            End Get
            Set(ByVal Value As String)
                m_NomEmpresa = Value
            End Set
        End Property

        Public Property ProvAjuste() As String
            Get
                Return m_ProvAjuste
            End Get
            Set(ByVal Value As String)
                m_ProvAjuste = Value
            End Set
        End Property

        Public Property DeptoAjustes() As String
            Get
                Return m_DeptoAjustes
            End Get
            Set(ByVal Value As String)
                m_DeptoAjustes = Value
            End Set
        End Property

        Public Property ID_OC() As String
            Get
                Return m_ID_OC
            End Get
            Set(ByVal Value As String)
                m_ID_OC = Value
            End Set
        End Property

        Public Property ID_REQ() As String
            Get
                Return m_ID_REQ
            End Get
            Set(ByVal Value As String)
                m_ID_REQ = Value
            End Set
        End Property

        Public Property ID_SUR() As String
            Get
                Return m_ID_SUR
            End Get
            Set(ByVal Value As String)
                m_ID_SUR = Value
            End Set
        End Property

        Public Property ID_RA() As String
            Get
                Return m_ID_RA
            End Get
            Set(ByVal Value As String)
                m_ID_RA = Value
            End Set
        End Property

        Public Property ID_RC() As String
            Get
                Return m_ID_RC
            End Get
            Set(ByVal Value As String)
                m_ID_RC = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter formats the stored Double with CStr and the setter parses with CDbl, and both
        ''' use the current culture, so the text form can differ with the machine's locale. The
        ''' round trip does not keep the caller's formatting: setting "2.50" stores 2.5, and the
        ''' getter then returns "2.5". CDbl raises InvalidCastException for text that is not a
        ''' number, such as an empty string, and in that case the field keeps its previous value.
        ''' </summary>
        Public Property PorcTolerancia() As String
            Get
                Return CStr(m_PorcTolerancia)
            End Get
            Set(ByVal Value As String)
                m_PorcTolerancia = CDbl(Value)
            End Set
        End Property

        Public Property NombreProveedor() As String
            Get
                Return m_NombreProveedor
            End Get
            Set(ByVal Value As String)
                m_NombreProveedor = Value
            End Set
        End Property

        Public Property NombreDepto() As String
            Get
                Return m_NombreDepto
            End Get
            Set(ByVal Value As String)
                m_NombreDepto = Value
            End Set
        End Property

        ''' <summary>
        ''' DateTime is a value type, so an unset instance reports DateTime.MinValue here rather
        ''' than Nothing.
        ''' </summary>
        Public Property fhaSistema() As DateTime
            Get
                Return m_fhaSistema
            End Get
            Set(ByVal Value As DateTime)
                m_fhaSistema = Value
            End Set
        End Property

        Public Property Contabilizar() As String
            Get
                Return m_Contabilizar
            End Get
            Set(ByVal Value As String)
                m_Contabilizar = Value
            End Set
        End Property

        Public Property PreciosConFecha() As String
            Get
                Return m_PreciosConFecha
            End Get
            Set(ByVal Value As String)
                m_PreciosConFecha = Value
            End Set
        End Property

        Public Property ID_OCS() As String
            Get
                Return _ID_OCS
            End Get
            Set(ByVal value As String)
                _ID_OCS = value
            End Set
        End Property
        Public Property ID_OCF() As String
            Get
                Return _ID_OCF
            End Get
            Set(ByVal value As String)
                _ID_OCF = value
            End Set
        End Property
        Public Property ID_OCD() As String
            Get
                Return _ID_OCD
            End Get
            Set(ByVal value As String)
                _ID_OCD = value
            End Set
        End Property

#End Region

#Region "Class FieldNames"

        ''' <summary>
        ''' Maps each property to its column name as compile-time string constants, so renaming a
        ''' column means changing only the value here. Renaming a property does not change the
        ''' column it maps to.
        ''' </summary>
        Public Class FieldNames

            ''' <summary>
            ''' The Id property maps to the column "Num_Doc", not "Id", so code that looks up
            ''' columns by property name would miss it and should use this constant instead.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            Public Const NomEmpresa As String = "NomEmpresa"
            Public Const ProvAjuste As String = "ProvAjuste"
            Public Const DeptoAjustes As String = "DeptoAjustes"
            Public Const NombreProveedor As String = "NombreProveedor"
            Public Const NombreDepto As String = "NombreDepto"
            Public Const ID_OC As String = "ID_OC"
            Public Const ID_REQ As String = "ID_REQ"
            Public Const ID_SUR As String = "ID_SUR"
            Public Const ID_RA As String = "ID_RA"
            Public Const ID_RC As String = "ID_RC"
            Public Const ID_OCS As String = "ID_OCS"
            Public Const ID_OCF As String = "ID_OCF"
            Public Const ID_OCD As String = "ID_OCD"
            Public Const Contabilizar As String = "Contabilizar"
            Public Const PreciosConFecha As String = "PreciosConFecha"
            Public Const PorcTolerancia As String = "PorcTolerancia"
            Public Const TopeDePrecios As String = "TopeDePrecios"
            Public Const fhaSistema As String = "fhaSistema"

        End Class

#End Region

    End Class

End Namespace

Namespace InventCore.EntityObjects

    ''' <summary>
    ''' One supplier of the eSupplier book. Text fields start as empty strings: CLS_SupplierDAL.FindBy
    ''' compares every field with a new instance.
    ''' </summary>
    Public Class CLS_SupplierInfo

#Region "Attributes"
        ''' <summary>
        ''' Holds 0 until set, which is the same value a new instance carries, so 0 cannot be told
        ''' apart from an unset id.
        ''' </summary>
        Private m_Id As Integer
        ''' <summary>
        ''' Every text field from here on is initialised, so its getter returns String.Empty rather
        ''' than Nothing until a caller assigns something else. The setters accept Nothing, so this
        ''' holds only for fields that have never been set.
        ''' </summary>
        Private m_Clave As String = String.Empty
        Private m_RFC As String = String.Empty
        ''' <summary>
        ''' Has no initialiser, so it starts at 0, and any integer is accepted because no set of
        ''' allowed values is checked here.
        ''' </summary>
        Private m_RFCType As Integer
        Private m_RazonSocial As String = String.Empty
        Private m_NombreComercial As String = String.Empty
        Private m_Calle As String = String.Empty
        Private m_NoExterior As String = String.Empty
        Private m_NoInterior As String = String.Empty
        Private m_Colonia As String = String.Empty
        Private m_CodigoPostal As String = String.Empty
        Private m_Localidad As String = String.Empty
        Private m_Municipio As String = String.Empty
        Private m_Estado As String = String.Empty
        ''' <summary>
        ''' Is kept apart from the Estado text, and setting one never updates the other, so the two
        ''' can disagree.
        ''' </summary>
        Private m_IdEstado As Integer
        Private m_Pais As String = String.Empty
        Private m_Referencia As String = String.Empty
        Private m_Telefono As String = String.Empty
        Private m_Telefono2 As String = String.Empty
        Private m_Fax As String = String.Empty
        Private m_Email As String = String.Empty
        Private m_Web As String = String.Empty
        ''' <summary>
        ''' Is held as text, not as a number, so no parsing happens and any characters are kept. A
        ''' fresh instance holds the empty string, which does not convert to a number.
        ''' </summary>
        Private m_DiasCredito As String = String.Empty
        ''' <summary>
        ''' Has no initialiser, like the other id fields below, so it starts at 0, the same as on a
        ''' new instance.
        ''' </summary>
        Private m_CoreBusinessId As Integer
        Private m_ExecutiveId As Integer
        Private m_MarketSegmentId As Integer
        ''' <summary>
        ''' Starts at 0, and no check stops it from pointing to this supplier's own Id.
        ''' </summary>
        Private m_ParentId As Integer
        ''' <summary>
        ''' Is typed Integer rather than Boolean, so values other than 0 and 1 are stored as given.
        ''' It starts at 0 on a new instance.
        ''' </summary>
        Private m_IsActive As Integer
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Does nothing itself, because the String.Empty defaults come from the field initialisers,
        ''' which run before this body.
        ''' </summary>
        Public Sub New()
            'Empty implementation
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' Get returns the stored value and Set replaces it, without validation.
        ''' </summary>
        Public Property Id() As Integer
            Get
                Return m_Id
            End Get
            Set(ByVal Value As Integer)
                m_Id = Value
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

        ''' <summary>
        ''' Keeps the text as given, without format or length check and without trimming, so
        ''' surrounding spaces stay in the value.
        ''' </summary>
        Public Property RFC() As String
            Get
                Return m_RFC
            End Get
            Set(ByVal Value As String)
                m_RFC = Value
            End Set
        End Property

        ''' <summary>
        ''' Is not tied to the RFC text, so changing RFC leaves RFCType as it was.
        ''' </summary>
        Public Property RFCType() As Integer
            Get
                Return m_RFCType
            End Get
            Set(ByVal Value As Integer)
                m_RFCType = Value
            End Set
        End Property

        Public Property RazonSocial() As String
            Get
                Return m_RazonSocial
            End Get
            Set(ByVal Value As String)
                m_RazonSocial = Value
            End Set
        End Property

        Public Property NombreComercial() As String
            Get
                Return m_NombreComercial
            End Get
            Set(ByVal Value As String)
                m_NombreComercial = Value
            End Set
        End Property

        Public Property Calle() As String
            Get
                Return m_Calle
            End Get
            Set(ByVal Value As String)
                m_Calle = Value
            End Set
        End Property

        Public Property NoExterior() As String
            Get
                Return m_NoExterior
            End Get
            Set(ByVal Value As String)
                m_NoExterior = Value
            End Set
        End Property

        Public Property NoInterior() As String
            Get
                Return m_NoInterior
            End Get
            Set(ByVal Value As String)
                m_NoInterior = Value
            End Set
        End Property

        Public Property Colonia() As String
            Get
                Return m_Colonia
            End Get
            Set(ByVal Value As String)
                m_Colonia = Value
            End Set
        End Property

        Public Property CodigoPostal() As String
            Get
                Return m_CodigoPostal
            End Get
            Set(ByVal Value As String)
                m_CodigoPostal = Value
            End Set
        End Property

        Public Property Localidad() As String
            Get
                Return m_Localidad
            End Get
            Set(ByVal Value As String)
                m_Localidad = Value
            End Set
        End Property

        Public Property Municipio() As String
            Get
                Return m_Municipio
            End Get
            Set(ByVal Value As String)
                m_Municipio = Value
            End Set
        End Property

        ''' <summary>
        ''' Setting this text leaves IdEstado unchanged, and the reverse is also true.
        ''' </summary>
        Public Property Estado() As String
            Get
                Return m_Estado
            End Get
            Set(ByVal Value As String)
                m_Estado = Value
            End Set
        End Property

        Public Property IdEstado() As Integer
            Get
                Return m_IdEstado
            End Get
            Set(ByVal Value As Integer)
                m_IdEstado = Value
            End Set
        End Property

        Public Property Pais() As String
            Get
                Return m_Pais
            End Get
            Set(ByVal Value As String)
                m_Pais = Value
            End Set
        End Property

        Public Property Referencia() As String
            Get
                Return m_Referencia
            End Get
            Set(ByVal Value As String)
                m_Referencia = Value
            End Set
        End Property

        Public Property Telefono() As String
            Get
                Return m_Telefono
            End Get
            Set(ByVal Value As String)
                m_Telefono = Value
            End Set
        End Property

        Public Property Telefono2() As String
            Get
                Return m_Telefono2
            End Get
            Set(ByVal Value As String)
                m_Telefono2 = Value
            End Set
        End Property

        Public Property Fax() As String
            Get
                Return m_Fax
            End Get
            Set(ByVal Value As String)
                m_Fax = Value
            End Set
        End Property

        ''' <summary>
        ''' Is stored without any address check, so malformed text is kept.
        ''' </summary>
        Public Property Email() As String
            Get
                Return m_Email
            End Get
            Set(ByVal Value As String)
                m_Email = Value
            End Set
        End Property

        Public Property Web() As String
            Get
                Return m_Web
            End Get
            Set(ByVal Value As String)
                m_Web = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns text, so callers that do arithmetic must convert it themselves.
        ''' </summary>
        Public Property DiasCredito() As String
            Get
                Return m_DiasCredito
            End Get
            Set(ByVal Value As String)
                m_DiasCredito = Value
            End Set
        End Property

        Public Property CoreBusinessId() As Integer
            Get
                Return m_CoreBusinessId
            End Get
            Set(ByVal Value As Integer)
                m_CoreBusinessId = Value
            End Set
        End Property

        Public Property ExecutiveId() As Integer
            Get
                Return m_ExecutiveId
            End Get
            Set(ByVal Value As Integer)
                m_ExecutiveId = Value
            End Set
        End Property

        Public Property MarketSegmentId() As Integer
            Get
                Return m_MarketSegmentId
            End Get
            Set(ByVal Value As Integer)
                m_MarketSegmentId = Value
            End Set
        End Property

        ''' <summary>
        ''' Accepts any integer, and 0 is what a new instance holds.
        ''' </summary>
        Public Property ParentId() As Integer
            Get
                Return m_ParentId
            End Get
            Set(ByVal Value As Integer)
                m_ParentId = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the raw integer, so a test such as IsActive = 1 misses other non-zero values
        ''' stored through the setter.
        ''' </summary>
        Public Property IsActive() As Integer
            Get
                Return m_IsActive
            End Get
            Set(ByVal Value As Integer)
                m_IsActive = Value
            End Set
        End Property
#End Region

    End Class

End Namespace

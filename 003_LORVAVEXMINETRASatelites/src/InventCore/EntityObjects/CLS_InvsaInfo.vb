Namespace InventCore.EntityObjects

    ''' <summary>
    ''' One entry of the INV_Invsas16 book.
    ''' </summary>
    Public Class CLS_InvsaInfo

#Region "Attributes"
        ''' <summary>
        ''' Id defaults to 0 and is only carried.
        ''' </summary>
        Private m_Id As Integer
        ''' <summary>
        ''' Fecha and FhaPago are DateTime structures, so unset values read DateTime.MinValue rather
        ''' than Nothing.
        ''' </summary>
        Private m_Fecha As DateTime
        ''' <summary>
        ''' Cuenta is a Double; whole numbers up to 2^53 are exact, but a leading zero of an entered
        ''' value cannot be kept.
        ''' </summary>
        Private m_Cuenta As Double
        ''' <summary>
        ''' Cargos and Creditos are separate values; the class never nets one against the other.
        ''' </summary>
        Private m_Cargos As Double
        Private m_Creditos As Double
        ''' <summary>
        ''' Depto and Origen are unchecked strings that default to Nothing.
        ''' </summary>
        Private m_Depto As String
        Private m_Origen As String
        ''' <summary>
        ''' Refern is numeric while Referc is a String; the two are stored independently and neither
        ''' is derived from the other.
        ''' </summary>
        Private m_Refern As Double
        Private m_FhaPago As DateTime
        Private m_Referc As String
        ''' <summary>
        ''' MonIVA and TotFac are stored figures; the class does not compute MonIVA from TotFac or
        ''' check how they compare.
        ''' </summary>
        Private m_MonIVA As Double
        Private m_TotFac As Double
        ''' <summary>
        ''' TipoDoc and NoDoc are Doubles; a pair that has not been set reads 0 and 0.
        ''' </summary>
        Private m_TipoDoc As Double
        Private m_NoDoc As Double
        ''' <summary>
        ''' IdSupplier is held as a Double, so an Integer key such as 42 is widened to 42.0 without
        ''' loss.
        ''' </summary>
        Private m_IdSupplier As Double
        ''' <summary>
        ''' SerieReferencia is free text, and no link to Referc or Refern is enforced.
        ''' </summary>
        Private m_SerieReferencia As String
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Every field keeps its type's default until set: 0 for numbers, Nothing for strings and
        ''' DateTime.MinValue for both dates.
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

        Public Property Fecha() As DateTime
            Get
                Return m_Fecha
            End Get
            Set(ByVal Value As DateTime)
                m_Fecha = Value
            End Set
        End Property

        Public Property Cuenta() As Double
            Get
                Return m_Cuenta
            End Get
            Set(ByVal Value As Double)
                m_Cuenta = Value
            End Set
        End Property

        Public Property Cargos() As Double
            Get
                Return m_Cargos
            End Get
            Set(ByVal Value As Double)
                m_Cargos = Value
            End Set
        End Property

        Public Property Creditos() As Double
            Get
                Return m_Creditos
            End Get
            Set(ByVal Value As Double)
                m_Creditos = Value
            End Set
        End Property

        Public Property Depto() As String
            Get
                Return m_Depto
            End Get
            Set(ByVal Value As String)
                m_Depto = Value
            End Set
        End Property

        Public Property Origen() As String
            Get
                Return m_Origen
            End Get
            Set(ByVal Value As String)
                m_Origen = Value
            End Set
        End Property

        Public Property Refern() As Double
            Get
                Return m_Refern
            End Get
            Set(ByVal Value As Double)
                m_Refern = Value
            End Set
        End Property

        ''' <summary>
        ''' FhaPago is independent of Fecha, and nothing checks which of the two dates comes first.
        ''' </summary>
        Public Property FhaPago() As DateTime
            Get
                Return m_FhaPago
            End Get
            Set(ByVal Value As DateTime)
                m_FhaPago = Value
            End Set
        End Property

        Public Property Referc() As String
            Get
                Return m_Referc
            End Get
            Set(ByVal Value As String)
                m_Referc = Value
            End Set
        End Property

        Public Property MonIVA() As Double
            Get
                Return m_MonIVA
            End Get
            Set(ByVal Value As Double)
                m_MonIVA = Value
            End Set
        End Property

        Public Property TotFac() As Double
            Get
                Return m_TotFac
            End Get
            Set(ByVal Value As Double)
                m_TotFac = Value
            End Set
        End Property

        Public Property TipoDoc() As Double
            Get
                Return m_TipoDoc
            End Get
            Set(ByVal Value As Double)
                m_TipoDoc = Value
            End Set
        End Property

        Public Property NoDoc() As Double
            Get
                Return m_NoDoc
            End Get
            Set(ByVal Value As Double)
                m_NoDoc = Value
            End Set
        End Property

        Public Property IdSupplier() As Double
            Get
                Return m_IdSupplier
            End Get
            Set(ByVal Value As Double)
                m_IdSupplier = Value
            End Set
        End Property

        Public Property SerieReferencia() As String
            Get
                Return m_SerieReferencia
            End Get
            Set(ByVal Value As String)
                m_SerieReferencia = Value
            End Set
        End Property
#End Region

    End Class

End Namespace

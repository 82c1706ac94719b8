Namespace InventCore.EntityObjects

    ''' <summary>
    ''' One inventory document type (INV_TipoDocumento book), keyed by TipodeDocumento. NextFolio is the
    ''' folio the next document of this type takes.
    ''' </summary>
    Public Class CLS_TipoDocumentoInfo

#Region "Attributes"
        ''' <summary>
        ''' Holds 0 until set, because the constructor assigns no field.
        ''' </summary>
        Private m_Id As Integer
        Private m_Nombre As String
        ''' <summary>
        ''' This flag and the four after it are free text with no initialiser. They start as
        ''' Nothing, and any string is accepted because no allowed values are enforced here.
        ''' </summary>
        Private m_EntradaSalida As String
        Private m_AfectaExistenci As String
        Private m_GeneraSalida As String
        Private m_Modificable As String
        Private m_ControldePrecio As String
        ''' <summary>
        ''' Is a Double, so whole-number type codes round-trip exactly up to 2^53. For example, 12
        ''' set here reads back as 12.0 and compares equal to 12.
        ''' </summary>
        Private m_TipodeDocumento As Double
        ''' <summary>
        ''' Relacion1 and Relacion2 are Doubles that start at 0, and nothing here checks that they
        ''' match any other document type.
        ''' </summary>
        Private m_Relacion1 As Double
        Private m_Relacion2 As Double
        ''' <summary>
        ''' Is only stored and returned, so advancing the folio after a document is issued is left
        ''' to the caller. Adding 1 to a Double stays exact for whole numbers below 2^53, so 41 plus
        ''' 1 gives 42.
        ''' </summary>
        Private m_NextFolio As Double
        ''' <summary>
        ''' Is free text like the other flags and is Nothing until set.
        ''' </summary>
        Private m_GeneraPoliza As String
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Assigns nothing, so numeric fields start at 0 and text fields at Nothing.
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

        Public Property Nombre() As String
            Get
                Return m_Nombre
            End Get
            Set(ByVal Value As String)
                m_Nombre = Value
            End Set
        End Property

        Public Property EntradaSalida() As String
            Get
                Return m_EntradaSalida
            End Get
            Set(ByVal Value As String)
                m_EntradaSalida = Value
            End Set
        End Property

        Public Property AfectaExistenci() As String
            Get
                Return m_AfectaExistenci
            End Get
            Set(ByVal Value As String)
                m_AfectaExistenci = Value
            End Set
        End Property

        Public Property GeneraSalida() As String
            Get
                Return m_GeneraSalida
            End Get
            Set(ByVal Value As String)
                m_GeneraSalida = Value
            End Set
        End Property

        Public Property Modificable() As String
            Get
                Return m_Modificable
            End Get
            Set(ByVal Value As String)
                m_Modificable = Value
            End Set
        End Property

        Public Property ControldePrecio() As String
            Get
                Return m_ControldePrecio
            End Get
            Set(ByVal Value As String)
                m_ControldePrecio = Value
            End Set
        End Property

        ''' <summary>
        ''' Get and Set pass the Double through unchanged, so a fractional value such as 3.5 is kept
        ''' and not rounded.
        ''' </summary>
        Public Property TipodeDocumento() As Double
            Get
                Return m_TipodeDocumento
            End Get
            Set(ByVal Value As Double)
                m_TipodeDocumento = Value
            End Set
        End Property

        Public Property Relacion1() As Double
            Get
                Return m_Relacion1
            End Get
            Set(ByVal Value As Double)
                m_Relacion1 = Value
            End Set
        End Property

        Public Property Relacion2() As Double
            Get
                Return m_Relacion2
            End Get
            Set(ByVal Value As Double)
                m_Relacion2 = Value
            End Set
        End Property

        ''' <summary>
        ''' Setting this does not change any stored document, because the property only replaces the
        ''' field.
        ''' </summary>
        Public Property NextFolio() As Double
            Get
                Return m_NextFolio
            End Get
            Set(ByVal Value As Double)
                m_NextFolio = Value
            End Set
        End Property

        Public Property GeneraPoliza() As String
            Get
                Return m_GeneraPoliza
            End Get
            Set(ByVal Value As String)
                m_GeneraPoliza = Value
            End Set
        End Property
#End Region

    End Class

End Namespace

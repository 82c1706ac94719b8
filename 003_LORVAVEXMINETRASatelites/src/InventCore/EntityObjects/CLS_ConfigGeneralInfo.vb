Namespace InventCore.EntityObjects

    ''' <summary>
    ''' General settings of the inventory module, one record (num_doc = 1) of the INV_Config_General book.
    ''' The settings are kept as text, as CLS_ConfigGeneralDAL reads them; fhaSistema is the system date.
    ''' </summary>
    Public Class CLS_ConfigGeneralInfo

#Region "Attributes"
        ''' <summary>
        ''' The setter accepts any number; nothing in this class holds Id to the single record 1
        ''' that the settings live in.
        ''' </summary>
        Private m_Id As Integer
        ''' <summary>
        ''' Every String field starts as Nothing, not "". An instance built without reading the book
        ''' therefore returns Nothing from these properties.
        ''' </summary>
        Private m_NomEmpresa As String
        Private m_ProvAjuste As String
        Private m_DeptoAjustes As String
        ''' <summary>
        ''' The ID_ settings are kept as text, so code that uses them as numbers must convert them
        ''' first.
        ''' </summary>
        Private m_ID_EC As String
        Private m_ID_ED As String
        Private m_ID_EDI As String
        Private m_ID_EA As String
        Private m_ID_SC As String
        Private m_ID_SD As String
        Private m_ID_SA As String
        Private m_ID_ST As String
        Private m_ID_ET As String
        ''' <summary>
        ''' PorcTolerancia is text. Arithmetic on it needs a conversion, and CDec or CDbl on "" or
        ''' Nothing throws InvalidCastException.
        ''' </summary>
        Private m_PorcTolerancia As String
        ''' <summary>
        ''' TipoAlmacen is stored as text, whatever kind of value the setting holds.
        ''' </summary>
        Private m_TipoAlmacen As String
        Private m_NombreProveedor As String
        Private m_NombreDepto As String
        ''' <summary>
        ''' fhaSistema is a DateTime value type, so it is never Nothing and holds DateTime.MinValue
        ''' when never set.
        ''' </summary>
        Private m_fhaSistema As DateTime
        Private m_NombreAlmacen As String
        ''' <summary>
        ''' The CC and CD settings are plain strings, stored exactly as set, with no format check.
        ''' </summary>
        Private m_CCtIvaAcre As String
        Private m_CCRetIVA As String
        Private m_CCRetISR As String
        Private m_CCRetFlete As String
        Private m_CCRetIVAxArr As String
        Private m_CCRetISRxArr As String
        Private m_CDBalance As String
        ''' <summary>
        ''' TopeDePrecios is also text, so any comparison against a price needs a conversion first.
        ''' </summary>
        Private m_TopeDePrecios As String
        Private m_CCIEPS As String
        Private m_CCTraspaso As String
        ''' <summary>
        ''' IdProyectoCompras is text, while CLS_AlmacenInfo.ProyectoID is an Integer. Matching a
        ''' warehouse against it needs a conversion, such as CInt, which throws on "".
        ''' </summary>
        Private m_IdProyectoCompras As String
#End Region

#Region "Constructors"
        Public Sub New()
            'Empty implementation
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' Properties only read and write their backing fields, with no side effects, so setting
        ''' one never changes another.
        ''' </summary>
        Public Property Id() As Integer
            Get
                Return m_Id
            End Get
            Set(ByVal Value As Integer)
                m_Id = Value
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

        Public Property ID_EC() As String
            Get
                Return m_ID_EC
            End Get
            Set(ByVal Value As String)
                m_ID_EC = Value
            End Set
        End Property

        Public Property ID_ED() As String
            Get
                Return m_ID_ED
            End Get
            Set(ByVal Value As String)
                m_ID_ED = Value
            End Set
        End Property

        Public Property ID_EDI() As String
            Get
                Return m_ID_EDI
            End Get
            Set(ByVal Value As String)
                m_ID_EDI = Value
            End Set
        End Property

        Public Property ID_EA() As String
            Get
                Return m_ID_EA
            End Get
            Set(ByVal Value As String)
                m_ID_EA = Value
            End Set
        End Property

        Public Property ID_SC() As String
            Get
                Return m_ID_SC
            End Get
            Set(ByVal Value As String)
                m_ID_SC = Value
            End Set
        End Property

        Public Property ID_SD() As String
            Get
                Return m_ID_SD
            End Get
            Set(ByVal Value As String)
                m_ID_SD = Value
            End Set
        End Property

        Public Property ID_SA() As String
            Get
                Return m_ID_SA
            End Get
            Set(ByVal Value As String)
                m_ID_SA = Value
            End Set
        End Property

        Public Property ID_ST() As String
            Get
                Return m_ID_ST
            End Get
            Set(ByVal Value As String)
                m_ID_ST = Value
            End Set
        End Property

        Public Property ID_ET() As String
            Get
                Return m_ID_ET
            End Get
            Set(ByVal Value As String)
                m_ID_ET = Value
            End Set
        End Property

        Public Property PorcTolerancia() As String
            Get
                Return m_PorcTolerancia
            End Get
            Set(ByVal Value As String)
                m_PorcTolerancia = Value
            End Set
        End Property

        Public Property TipoAlmacen() As String
            Get
                Return m_TipoAlmacen
            End Get
            Set(ByVal Value As String)
                m_TipoAlmacen = Value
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
        ''' This is the only property whose default is not Nothing or 0; see its field.
        ''' </summary>
        Public Property fhaSistema() As DateTime
            Get
                Return m_fhaSistema
            End Get
            Set(ByVal Value As DateTime)
                m_fhaSistema = Value
            End Set
        End Property

        Public Property NombreAlmacen() As String
            Get
                Return m_NombreAlmacen
            End Get
            Set(ByVal Value As String)
                m_NombreAlmacen = Value
            End Set
        End Property

        Public Property CCtIvaAcre() As String
            Get
                Return m_CCtIvaAcre
            End Get
            Set(ByVal Value As String)
                m_CCtIvaAcre = Value
            End Set
        End Property

        Public Property CCRetIVA() As String
            Get
                Return m_CCRetIVA
            End Get
            Set(ByVal Value As String)
                m_CCRetIVA = Value
            End Set
        End Property

        Public Property CCRetISR() As String
            Get
                Return m_CCRetISR
            End Get
            Set(ByVal Value As String)
                m_CCRetISR = Value
            End Set
        End Property

        Public Property CCRetFlete() As String
            Get
                Return m_CCRetFlete
            End Get
            Set(ByVal Value As String)
                m_CCRetFlete = Value
            End Set
        End Property

        Public Property CCRetIVAxArr() As String
            Get
                Return m_CCRetIVAxArr
            End Get
            Set(ByVal Value As String)
                m_CCRetIVAxArr = Value
            End Set
        End Property

        Public Property CCRetISRxArr() As String
            Get
                Return m_CCRetISRxArr
            End Get
            Set(ByVal Value As String)
                m_CCRetISRxArr = Value
            End Set
        End Property

        Public Property CDBalance() As String
            Get
                Return m_CDBalance
            End Get
            Set(ByVal Value As String)
                m_CDBalance = Value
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

        Public Property CCIEPS() As String
            Get
                Return m_CCIEPS
            End Get
            Set(ByVal Value As String)
                m_CCIEPS = Value
            End Set
        End Property

        Public Property CCTraspaso() As String
            Get
                Return m_CCTraspaso
            End Get
            Set(ByVal Value As String)
                m_CCTraspaso = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the string exactly as stored, and Nothing if never set.
        ''' </summary>
        Public Property IdProyectoCompras() As String
            Get
                Return m_IdProyectoCompras
            End Get
            Set(ByVal Value As String)
                m_IdProyectoCompras = Value
            End Set
        End Property
#End Region

    End Class

End Namespace

' Carries one detail line of a document: an item code and description, quantities, a unit price,
' tax percentages and amounts, and several stock and requisition quantities, each exposed by a
' plain property over a private field. No property computes anything from another, so SubTotal,
' ValorIVA and ValorIEPS hold whatever the caller assigned and stay unchanged when Cantidad or
' PrecioUnitario change. The nested FieldNames class names the column for each property, so a data
' layer can move values between rows and instances by those names. Properties can be set in any
' order.
Option Strict On
Option Explicit On 

Namespace ComprasCore.EntityObjects
    Public Class CLS_DocumentoGeneralDETInfo
#Region "Attributes"
        ''' <summary>
        ''' Every numeric field starts at 0 and each String field at Nothing, so a line that was
        ''' never filled reads as quantity 0 and price 0 rather than as missing.
        ''' </summary>
        Private m_Id As Int32
        Private m_FolioProveedor As Int32
        Private m_Codigo As String
        Private m_Descripcion As String
        ''' <summary>
        ''' Quantities and amounts are Double, which is binary floating point: values such as 0.1
        ''' are not stored exactly, so a sum over many lines can differ from a decimal total in the
        ''' last digits.
        ''' </summary>
        Private m_Cantidad As Double
        ''' <summary>
        ''' This class does not fix the scale of the tax percentages; whether 16 or 0.16 is stored
        ''' depends on the code that fills it, and ValorIVA is not derived from it here.
        ''' </summary>
        Private m_PorcIVA As Double
        Private m_PorcIEPS As Double
        Private m_ValorIVA As Double
        Private m_ValorIEPS As Double
        ''' <summary>
        ''' Stored independently of the amounts that depend on it. For Cantidad 3 and PrecioUnitario
        ''' 10, SubTotal reads 30 only if the caller assigns 30, and it keeps its old value if
        ''' either input changes later.
        ''' </summary>
        Private m_PrecioUnitario As Double
        Private m_SubTotal As Double
        Private m_REFDET1 As Double
        Private m_Notas As String
        ''' <summary>
        ''' The stock and requisition quantities from here on are separate stored values; nothing
        ''' here ties CantFaltante, CantSurtir or Existencia to one another.
        ''' </summary>
        Private m_CantSurtir As Double
        Private m_Existencia As Double
        Private m_CantCompra As Double
        Private m_Minimo As Double
        Private m_Maximo As Double
        Private m_CantSalidas As Double
        Private m_CantReqCompra As Double
        ''' <summary>
        ''' Declared as Double like the quantities, so under Option Strict these values need an
        ''' explicit conversion before they can be used as an Integer.
        ''' </summary>
        Private m_DocSalida As Double
        Private m_DocReqCompra As Double
        Private m_DocReqAlmacen As Double
        Private m_CantReqAlmacen As Double
        Private m_CantAutCompra As Double
        Private m_CantFaltante As Double
        ''' <summary>
        ''' Int32, unlike the Double quantities; the class imposes no range, so any integer is kept
        ''' as assigned.
        ''' </summary>
        Private m_Autorizado As Int32
#End Region

#Region "Properties"

        Public Property Id() As Int32
            Get
                Return m_Id
            End Get
            Set(ByVal Value As Int32)
                m_Id = Value
            End Set
        End Property

        Public Property FolioProveedor() As Int32
            Get
                Return m_FolioProveedor
            End Get
            Set(ByVal Value As Int32)
                m_FolioProveedor = Value
            End Set
        End Property

        Public Property Codigo() As String
            Get
                Return m_Codigo
            End Get
            Set(ByVal Value As String)
                m_Codigo = Value
            End Set
        End Property

        Public Property Descripcion() As String
            Get
                Return m_Descripcion
            End Get
            Set(ByVal Value As String)
                m_Descripcion = Value
            End Set
        End Property

        Public Property Cantidad() As Double
            Get
                Return m_Cantidad
            End Get
            Set(ByVal Value As Double)
                m_Cantidad = Value
            End Set
        End Property

        Public Property PorcIVA() As Double
            Get
                Return m_PorcIVA
            End Get
            Set(ByVal Value As Double)
                m_PorcIVA = Value
            End Set
        End Property

        Public Property PorcIEPS() As Double
            Get
                Return m_PorcIEPS
            End Get
            Set(ByVal Value As Double)
                m_PorcIEPS = Value
            End Set
        End Property

        Public Property ValorIVA() As Double
            Get
                Return m_ValorIVA
            End Get
            Set(ByVal Value As Double)
                m_ValorIVA = Value
            End Set
        End Property

        Public Property ValorIEPS() As Double
            Get
                Return m_ValorIEPS
            End Get
            Set(ByVal Value As Double)
                m_ValorIEPS = Value
            End Set
        End Property

        Public Property PrecioUnitario() As Double
            Get
                Return m_PrecioUnitario
            End Get
            Set(ByVal Value As Double)
                m_PrecioUnitario = Value
            End Set
        End Property

        Public Property SubTotal() As Double
            Get
                Return m_SubTotal
            End Get
            Set(ByVal Value As Double)
                m_SubTotal = Value
            End Set
        End Property

        Public Property REFDET1() As Double
            Get
                Return m_REFDET1
            End Get
            Set(ByVal Value As Double)
                m_REFDET1 = Value
            End Set
        End Property

        Public Property Notas() As String
            Get
                Return m_Notas
            End Get
            Set(ByVal Value As String)
                m_Notas = Value
            End Set
        End Property

        Public Property CantSurtir() As Double
            Get
                Return m_CantSurtir
            End Get
            Set(ByVal Value As Double)
                m_CantSurtir = Value
            End Set
        End Property

        Public Property Existencia() As Double
            Get
                Return m_Existencia
            End Get
            Set(ByVal Value As Double)
                m_Existencia = Value
            End Set
        End Property

        Public Property CantCompra() As Double
            Get
                Return m_CantCompra
            End Get
            Set(ByVal Value As Double)
                m_CantCompra = Value
            End Set
        End Property

        ''' <summary>
        ''' The setters for Minimo and Maximo accept any pair of values. Nothing here requires
        ''' Minimo to be at most Maximo, or either to be non-negative.
        ''' </summary>
        Public Property Minimo() As Double
            Get
                Return m_Minimo
            End Get
            Set(ByVal Value As Double)
                m_Minimo = Value
            End Set
        End Property

        Public Property Maximo() As Double
            Get
                Return m_Maximo
            End Get
            Set(ByVal Value As Double)
                m_Maximo = Value
            End Set
        End Property

        Public Property CantSalidas() As Double
            Get
                Return m_CantSalidas
            End Get
            Set(ByVal Value As Double)
                m_CantSalidas = Value
            End Set
        End Property

        Public Property CantReqCompra() As Double
            Get
                Return m_CantReqCompra
            End Get
            Set(ByVal Value As Double)
                m_CantReqCompra = Value
            End Set
        End Property

        Public Property DocSalida() As Double
            Get
                Return m_DocSalida
            End Get
            Set(ByVal Value As Double)
                m_DocSalida = Value
            End Set
        End Property

        Public Property DocReqCompra() As Double
            Get
                Return m_DocReqCompra
            End Get
            Set(ByVal Value As Double)
                m_DocReqCompra = Value
            End Set
        End Property

        Public Property DocReqAlmacen() As Double
            Get
                Return m_DocReqAlmacen
            End Get
            Set(ByVal Value As Double)
                m_DocReqAlmacen = Value
            End Set
        End Property

        Public Property CantReqAlmacen() As Double
            Get
                Return m_CantReqAlmacen
            End Get
            Set(ByVal Value As Double)
                m_CantReqAlmacen = Value
            End Set
        End Property

        Public Property CantAutCompra() As Double
            Get
                Return m_CantAutCompra
            End Get
            Set(ByVal Value As Double)
                m_CantAutCompra = Value
            End Set
        End Property

        Public Property CantFaltante() As Double
            Get
                Return m_CantFaltante
            End Get
            Set(ByVal Value As Double)
                m_CantFaltante = Value
            End Set
        End Property

        ''' <summary>
        ''' Stores any Int32 unchanged; which values are meaningful is decided by the code that
        ''' reads and writes it.
        ''' </summary>
        Public Property Autorizado() As Int32
            Get
                Return m_Autorizado
            End Get
            Set(ByVal Value As Int32)
                m_Autorizado = Value
            End Set
        End Property


#End Region

#Region "Class FieldNames"

        ''' <summary>
        ''' Lists the column name for each detail property; every constant's value matches its
        ''' property name except Id.
        ''' </summary>
        Public Class FieldNames

            ''' <summary>
            ''' Id reads from and writes to the column "idDet", while the other classes here use
            ''' "Num_Doc" for Id, so the two Id values come from differently named columns.
            ''' </summary>
            Public Const Id As String = "idDet"
            Public Const Codigo As String = "Codigo"
            Public Const Descripcion As String = "Descripcion"
            Public Const Cantidad As String = "Cantidad"
            Public Const PrecioUnitario As String = "PrecioUnitario"
            Public Const SubTotal As String = "SubTotal"
            Public Const PorcIVA As String = "PorcIVA"
            Public Const PorcIEPS As String = "PorcIEPS"
            Public Const ValorIVA As String = "ValorIVA"
            Public Const ValorIEPS As String = "ValorIEPS"
            Public Const REFDET1 As String = "REFDET1"
            Public Const Notas As String = "Notas"
            Public Const CantSurtir As String = "CantSurtir"
            Public Const Existencia As String = "Existencia"
            Public Const CantCompra As String = "CantCompra"
            Public Const Minimo As String = "Minimo"
            Public Const Maximo As String = "Maximo"
            Public Const CantSalidas As String = "CantSalidas"
            Public Const CantReqCompra As String = "CantReqCompra"
            Public Const DocSalida As String = "DocSalida"
            Public Const DocReqCompra As String = "DocReqCompra"
            Public Const DocReqAlmacen As String = "DocReqAlmacen"
            Public Const CantReqAlmacen As String = "CantReqAlmacen"
            Public Const CantAutCompra As String = "CantAutCompra"
            Public Const CantFaltante As String = "CantFaltante"
            Public Const FolioProveedor As String = "FolioProveedor"
            Public Const Autorizado As String = "Autorizado"

        End Class

#End Region
    End Class
End Namespace

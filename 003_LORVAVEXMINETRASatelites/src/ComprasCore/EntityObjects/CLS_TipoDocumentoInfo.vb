' Holds one document-type record as a plain in-memory object. Each property reads and writes a
' single backing field, and the nested FieldNames class gives the matching column names, with Id
' mapped to "num_doc".
Namespace ComprasCore.EntityObjects
'''/ <remarks>Use esta entidad de negocios para realizar las operacions de negocios con almacenes de datos tabulares, las propiedades 
'''/ publicas de esta entidad corresponden uno a uno a los campos de un registro fisico con la excepcion de los campos que son 
'''/ llaves privadas que se auto-generan 
'''/ </remarks>
Public Class CLS_TipoDocumentoInfo
    
    Private m_Id As Integer
    Private m_Nombre As String
    ''' <summary>
    ''' Declared without a type, so the field is Object; the String property stores text into it and
    ''' converts it back to String on each read, returning Nothing until set. m_ControldePrecio and
    ''' m_GeneraPoliza work the same way.
    ''' </summary>
    Private m_Modificable
    Private m_ControldePrecio
    ''' <summary>
    ''' Same Double type as TipodeDocumento on CLS_DocumentoGeneralInfo.
    ''' </summary>
    Private m_TipodeDocumento As Double
    ''' <summary>
    ''' Relacion1 and Relacion2 are plain Double values defaulting to 0; nothing here resolves them
    ''' against other records.
    ''' </summary>
    Private m_Relacion1 As Double
    Private m_Relacion2 As Double
    ''' <summary>
    ''' The next folio is stored, not advanced: reading NextFolio does not increment it, so whoever
    ''' issues a folio must write the new value back.
    ''' </summary>
    Private m_NextFolio As Double
    Private m_GeneraPoliza

    Public Class FieldNames
        ''' <summary>
        ''' Id maps to "num_doc", not to a column named Id.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const Nombre As String = "Nombre"
        Public Const Modificable As String = "Modificable"
        Public Const ControldePrecio As String = "ControldePrecio"
        Public Const TipodeDocumento As String = "TipodeDocumento"
        Public Const Relacion1 As String = "Relacion1"
        Public Const Relacion2 As String = "Relacion2"
        Public Const NextFolio As String = "NextFolio"
        Public Const GeneraPoliza As String = "GeneraPoliza"

        Public Sub New()
            'Empty implementation
        End Sub
    End Class

    Public Sub New()
        'empty implementation
    End Sub

        Public Property Id() As Integer
            Get
                Return (Me.m_Id)
            End Get
            Set(ByVal value As Integer)
                Me.m_Id = value
            End Set
        End Property

        Public Property Nombre() As String
            Get
                Return (Me.m_Nombre)

            End Get
            Set(ByVal value As String)
                Me.m_Nombre = value
            End Set
        End Property

        ''' <summary>
        ''' Exposes the untyped field as String; any string assigned comes back unchanged.
        ''' </summary>
        Public Property Modificable() As String
            Get
                Return (Me.m_Modificable)
            End Get
            Set(ByVal value As String)
                Me.m_Modificable = value
            End Set
        End Property

        Public Property ControldePrecio() As String
            Get
                Return (Me.m_ControldePrecio)
            End Get
            Set(ByVal value As String)
                Me.m_ControldePrecio = value
            End Set
        End Property

        Public Property TipodeDocumento() As Double
            Get
                Return (Me.m_TipodeDocumento)
            End Get
            Set(ByVal value As Double)
                Me.m_TipodeDocumento = value
            End Set
        End Property

        Public Property Relacion1() As Double
            Get
                Return (Me.m_Relacion1)
            End Get
            Set(ByVal value As Double)
                Me.m_Relacion1 = value
            End Set
        End Property

        Public Property Relacion2() As Double
            Get
                Return (Me.m_Relacion2)
            End Get
            Set(ByVal value As Double)
                Me.m_Relacion2 = value
            End Set
        End Property

        Public Property NextFolio() As Double
            Get
                Return (Me.m_NextFolio)
            End Get
            Set(ByVal value As Double)
                Me.m_NextFolio = value
            End Set
        End Property

        Public Property GeneraPoliza() As String
            Get
                Return (Me.m_GeneraPoliza)
            End Get
            Set(ByVal value As String)
                Me.m_GeneraPoliza = value
            End Set
        End Property
 
End Class
End Namespace

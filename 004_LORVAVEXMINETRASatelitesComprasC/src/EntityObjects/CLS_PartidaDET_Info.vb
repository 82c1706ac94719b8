' Describes one document line, with quantity, code, unit, unit price and tax percentages and
' amounts held as Double, and FieldNames giving each property's column name.
Namespace EntityObjects
Public Class CLS_PartidaDET_Info
    Public Sub New()
    End Sub

#Region " Properties "
    Public Property Id As Integer
    Public Property Cantidad As Double
    Public Property Codigo As String
    Public Property Descripcion As String
    Public Property Unidad As String
    Public Property PrecioUnitario As Double
    ''' <summary>
    ''' The percentage and amount pairs for IVA and IEPS are stored separately, and nothing here
    ''' derives one from the other or totals them into SubTotal.
    ''' </summary>
    Public Property PorcIVA As Double
    Public Property ValorIVA As Double
    Public Property PorcIEPS As Double
    Public Property ValorIEPS As Double
    Public Property SubTotal As Double
#End Region

    Class FieldNames
        ''' <summary>
        ''' Spelled Num_Doc here but NUM_DOC in CLS_OrdenPedidoInfo.FieldName, so a case-sensitive
        ''' lookup treats the two as different names.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const Cantidad As String = "Cantidad"
        Public Const Codigo As String = "Codigo"
        Public Const Descripcion As String = "Descripcion"
        Public Const Unidad As String = "Unidad"
        Public Const PrecioUnitario As String = "PrecioUnitario"
        Public Const PorcIVA As String = "PorcIVA"
        Public Const ValorIVA As String = "ValorIVA"
        Public Const PorcIEPS As String = "PorcIEPS"
        Public Const ValorIEPS As String = "ValorIEPS"
        Public Const SubTotal As String = "SubTotal"

    End Class
End Class
End Namespace

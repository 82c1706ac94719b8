Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace ComprasCore.BusinessLayer

    ''' <summary>
    ''' Los campos de la plantilla de los libros de Compras (la estructura, la ayuda y el subset de
    ''' cada libro los da InventCore ModCatalogos). Cada campo se da como "Nombre", "Nombre:TIPO"
    ''' (TEXTO si no se dice) y termina en "!" cuando es obligatorio.
    ''' </summary>
    Friend Module ModLibrosCompras

        Friend Sub AgregaCampos(ByVal Campos As CLS_Template_Field_Collection, ByVal Seccion As Char, ByVal ParamArray Definiciones() As String)
            For Each Definicion As String In Definiciones
                Dim Partes() As String = Definicion.TrimEnd("!"c).Split(":"c)
                Dim Campo As New CLS_Template_Fields
                Campo.BaseField = Campos.Count + 1
                Campo.Coord_X = 5
                Campo.Coord_Y = 25 + 20 * Campos.Count
                Campo.Description = Partes(0)
                Campo.FieldName = Partes(0)
                Campo.FieldType = If(Partes.Length > 1, Partes(1), "TEXTO")
                Campo.Hide = False
                Campo.isMandatory = Definicion.EndsWith("!")
                Campo.Length = If(Campo.FieldType = "TEXTO", 250, 50)
                Campo.Letter = ""
                Campo.Read_Only = False
                Campo.SectionType = Seccion
                Campo.TabIndex = 5 * (Campos.Count + 1)
                Campo.Width = If(Campo.FieldType = "TEXTO", 400, 112)
                Campos.Add(Campo)
            Next
        End Sub

    End Module

End Namespace

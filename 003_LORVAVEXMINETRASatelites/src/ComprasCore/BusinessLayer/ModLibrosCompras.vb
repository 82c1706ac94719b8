Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace ComprasCore.BusinessLayer

    ''' <summary>
    ''' Lo que comparten los libros de Compras: los campos de la plantilla, la estructura del libro
    ''' (tablas BookName &amp; "ENC" / "DET"), la ayuda "AYUDA-" &amp; BookName y el subset
    ''' "SubSet-" &amp; BookName. Cada campo se da como "Nombre", "Nombre:TIPO" (TEXTO si no se dice)
    ''' y termina en "!" cuando es obligatorio.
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

        Friend Function EstructuraLibro(ByVal AssemblyName As String, ByVal BookName As String, ByVal Descripcion As String, ByVal Campos As CLS_Template_Field_Collection) As CLS_BookStructure
            Dim BookInfo As New CLS_BookInfo
            BookInfo.Description = Descripcion
            BookInfo.HeaderTableName = BookName & "ENC"
            BookInfo.DetailTableName = BookName & "DET"
            BookInfo.Name = BookName

            Dim Template As New CLS_Template
            Template.Description = Descripcion
            Template.Fields = Campos

            Return New CLS_BookStructure(AssemblyName, BookInfo, String.Format("Book para la captura de {0}.", Descripcion), Template)
        End Function

        ''' <summary>
        ''' Regresa 0 cuando el libro no está registrado.
        ''' </summary>
        Friend Function AyudaLibro(ByVal BookName As String, ByVal Campo1 As String, ByVal Campo2 As String, Optional ByVal Campo3 As String = "") As Integer
            Dim BookInfo As CLS_BookInfo = New CLS_Book().GetBook(BookName)
            If BookInfo Is Nothing OrElse BookInfo.Id <= 0 Then Return 0

            Dim HelpBAL As New CLS_HELP
            Dim HelpInfo As New CLS_TabEstInfo
            HelpInfo.Description = String.Format("AYUDA-{0}", BookName)
            Dim Ayudas As List(Of CLS_TabEstInfo) = HelpBAL.FindBy(HelpInfo)
            If Ayudas IsNot Nothing AndAlso Ayudas.Count > 0 Then Return Ayudas(0).Id

            HelpInfo.Field1 = Campo1
            HelpInfo.Header1 = Campo1
            HelpInfo.Field2 = Campo2
            HelpInfo.Header2 = Campo2
            If Campo3 <> "" Then
                HelpInfo.Field3 = Campo3
                HelpInfo.Header3 = Campo3
            End If
            HelpInfo.TableName = BookInfo.HeaderTableName
            HelpInfo.Code = "AF4-" & BookInfo.Id.ToString
            HelpInfo.Status = CLS_TabEstInfo.eStatus.Activo
            Return HelpBAL.Save(HelpInfo)
        End Function

        ''' <summary>
        ''' Regresa Nothing cuando no existe el subset ni el libro.
        ''' </summary>
        Friend Function SubsetLibro(ByVal BookName As String, ByVal Titulo As String, ByVal AllowNew As Boolean) As CLS_SubsetInfo
            Dim SubSetBAL As New eBook.BusinessLayer.InternalBooks.CLS_SubSet
            Dim SubSetInfo As CLS_SubsetInfo = SubSetBAL.GetSubSetConfiguration("SubSet-" & BookName)
            If SubSetInfo IsNot Nothing Then Return SubSetInfo

            Dim IdBook As Integer = New CLS_Book().GetId(BookName)
            If IdBook <= 0 Then Return Nothing

            SubSetInfo = New CLS_SubsetInfo
            With SubSetInfo
                .AllowEdit = True
                .AllowNew = AllowNew
                .ReadOnly = False
                .Code = "SubSet-" & BookName
                .DisplayEmailButton = False
                .DisplayExcelButton = True
                .DisplayPreviewButton = True
                .SourceId = IdBook
                .SourceType = CLS_SubsetInfo.eSubSetSourceType.Book
                .Title = Titulo
                .Id = SubSetBAL.Save(SubSetInfo)
            End With
            Return SubSetInfo
        End Function

    End Module

End Namespace

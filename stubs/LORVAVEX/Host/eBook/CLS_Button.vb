' Stand-in for the maker's subset buttons (CoreFoundation.eBook InternalBooks CLS_Button, CLS_ButtonInfo) and
' Estuder CLS_OptionTypeInfo (not available here): plain storage in MariaDB (dbbuttons), only the members the project calls.
Imports LORVAVEX.HostStandIn
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

    ''' <summary>Kinds of host option a button or menu entry runs.</summary>
    Public Class CLS_OptionTypeInfo
        Public Enum eMinetraElement
            GENERADOR_EBOOK = 1
        End Enum
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    ''' <summary>A button added to a subset's window (e.g. print the selected document's report).</summary>
    Public Class CLS_ButtonInfo

        Public Enum eProgramName
            INVENTARIO = 1
        End Enum

        Public Enum eSectionProgramName
            SEL_DOCUMENTOS = 1
        End Enum

        Public Enum eType
            Impresion = 1
        End Enum

        Public Property Id As Integer
        Public Property ProgramName As String = ""
        Public Property ProgramSectionName As String = ""
        Public Property IdConfiguracion As Integer
        Public Property ProcessType As eType
        Public Property MinetraOptionType As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement
        Public Property OptionTypeId As String = ""
        Public Property MinetraParameters As String = ""
        Public Property Prompt As String = ""
        Public Property Description As String = ""
        Public Property Order As Integer
        Public Property IconPath As String = ""
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    Public Class CLS_Button

        Public Function Save(ByVal Info As CLS_ButtonInfo) As Integer
            Db.Ensure("dbbuttons")
            Dim args As Object() = {"@pn", Info.ProgramName, "@ps", Info.ProgramSectionName, "@cfg", Info.IdConfiguracion,
                                    "@pt", CInt(Info.ProcessType), "@mot", CInt(Info.MinetraOptionType), "@oid", Info.OptionTypeId,
                                    "@mp", Info.MinetraParameters, "@pr", Info.Prompt, "@d", Info.Description, "@o", Info.Order,
                                    "@ip", Info.IconPath, "@id", Info.Id}
            If Info.Id > 0 Then
                Db.NonQuery("UPDATE dbbuttons SET program_name = @pn, program_section_name = @ps, id_configuracion = @cfg, process_type = @pt, " &
                            "minetra_option_type = @mot, option_type_id = @oid, minetra_parameters = @mp, prompt = @pr, description = @d, " &
                            "order_index = @o, icon_path = @ip WHERE id = @id", args)
            Else
                Info.Id = Db.Insert("INSERT INTO dbbuttons (program_name, program_section_name, id_configuracion, process_type, minetra_option_type, " &
                                    "option_type_id, minetra_parameters, prompt, description, order_index, icon_path) VALUES (@pn, @ps, @cfg, @pt, " &
                                    "@mot, @oid, @mp, @pr, @d, @o, @ip)", args)
            End If
            Return Info.Id
        End Function

        ''' <summary>Stores the icon file's bytes with the button, and who uploaded it.</summary>
        Public Sub UploadIconImageFile(ByVal ButtonId As Integer, ByVal FilePath As String, ByVal Usuario As String)
            Db.Ensure("dbbuttons")
            Db.NonQuery("UPDATE dbbuttons SET icon = @icon, icon_user = @u WHERE id = @id",
                        "@icon", IO.File.ReadAllBytes(FilePath), "@u", Usuario, "@id", ButtonId)
        End Sub

    End Class

End Namespace
